''' <summary>
''' Which scroll bars are enabled; None is 3, not zero.
''' </summary>
Public Enum Scroll
    Horizontal = 0
    Vertical = 1
    Both = 2
    None = 3
End Enum
