''' <summary>
''' Directions in which sorting by mouse is allowed; none is 3, not zero.
''' </summary>
Public Enum SortByMouseMethods
    Horizontal = 0
    Vertical = 1
    Both = 2
    none = 3
End Enum
