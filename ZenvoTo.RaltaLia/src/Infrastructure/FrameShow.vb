' Four flags, one per side, saying which frame edges are shown.
Namespace Infrastructure
Friend Structure FrameShow
    Friend FTop As Boolean
    Friend FBottom As Boolean
    Friend FLeft As Boolean
    Friend FRight As Boolean
End Structure
End Namespace
