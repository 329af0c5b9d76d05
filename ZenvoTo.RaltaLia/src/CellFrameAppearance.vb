''' <summary>
''' Three appearances for a cell frame, numbered 0 to 2.
''' </summary>
Public Enum CellFrameAppearance
    Flat = 0
    Sunken = 1
    Rise = 2
End Enum
