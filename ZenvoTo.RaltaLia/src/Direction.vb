''' <summary>
''' Two-valued direction switch, Normal (0) or Reverse (1).
''' </summary>
Public Enum Direction
    Normal = 0
    Reverse = 1
End Enum
