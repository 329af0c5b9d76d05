''' <summary>
''' Where a position falls against a rectangle: inside, past one of four edges, or Hidden.
''' </summary>
Public Enum OutOfRangePos
    InRect = 0
    TopOver = 1
    LeftOver = 2
    RightOver = 3
    BottomOver = 4
    Hidden = 5
End Enum
