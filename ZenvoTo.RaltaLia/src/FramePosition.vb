''' <summary>
''' Side of a frame, numbered 0 to 4, with NotFrame (0) meaning no side.
''' </summary>
Public Enum FramePosition
    NotFrame = 0
    Top = 1
    Left = 2
    Right = 3
    Bottom = 4
End Enum
