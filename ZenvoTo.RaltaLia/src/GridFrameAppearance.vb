''' <summary>
''' Two grid frame styles, matching the first two cell frame values.
''' </summary>
Public Enum GridFrameAppearance
    Flat = 0
    Sunken = 1
End Enum
