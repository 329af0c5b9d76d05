' Start point (x1, y1) and end point (x2, y2) of one line, as Single coordinates.
Namespace Infrastructure
Friend Structure LinePoints
    Friend x1 As Single
    Friend y1 As Single
    Friend x2 As Single
    Friend y2 As Single
End Structure
End Namespace
