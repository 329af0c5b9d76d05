' Sixteen values naming each non-empty mix of top, left, right and bottom lines; All is 14 and
' NoLine is 15, so the values are not bit flags.
Namespace Infrastructure
Friend Enum HasLineResult
    TopLeft = 0
    TopLeftRight = 1
    TopLeftBottom = 2
    Top = 3
    TopRight = 4
    TopBottom = 5
    TopRightBottom = 6
    Left = 7
    LeftRight = 8
    LeftBottom = 9
    LeftRightBottom = 10
    Right = 11
    RightBottom = 12
    Bottom = 13
    All = 14
    NoLine = 15
End Enum
End Namespace
