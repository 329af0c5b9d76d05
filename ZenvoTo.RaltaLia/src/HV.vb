''' <summary>
''' Orientation switch, Horizontal (0) or Vertical (1).
''' </summary>
Public Enum HV
    Horizontal = 0
    Vertical = 1
End Enum
