''' <summary>
''' Name, text, image and image transparent colour for one context menu entry.
''' </summary>
Public Structure ContextMenuItem
    Dim Name As String
    Dim Text As String
    Dim BitMap As Image
    Dim ImageTransparentColor As Color
End Structure
