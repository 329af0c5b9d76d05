''' <summary>
''' Shadow drawn in colour (0) or in mono (1).
''' </summary>
Public Enum ShadowStyles
    Color = 0
    Mono = 1
End Enum
