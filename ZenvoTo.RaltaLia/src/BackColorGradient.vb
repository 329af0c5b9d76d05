''' <summary>
''' Sides that get a gradient back colour, as bit values; All (15) is Top, Left, Right and Bottom
''' combined.
''' </summary>
Public Enum BackColorGradient
    None = 0
    Top = 1
    Left = 2
    Right = 4
    Bottom = 8
    All = 15
End Enum
