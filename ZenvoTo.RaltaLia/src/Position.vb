''' <summary>
''' Four sides plus All, numbered 0 to 4 rather than as bit values.
''' </summary>
Public Enum Position
    Top = 0
    Left = 1
    Right = 2
    Bottom = 3 'ロケーション未使用
    All = 4 'ロケーション未使用
End Enum
