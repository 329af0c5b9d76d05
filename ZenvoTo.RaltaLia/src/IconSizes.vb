'''<summary>
'''It defines the icon size to show icons drawn by MeMOrigin.
'''</summary>
'''<remarks>
'''Usually RaltaLia uses FixOriginSize. If you set another options as resize, then RaltaLia draws the icon in resizing.<br/>
'''But if Resize72-Resize256 is specified and the icons are drawn with the specified size when they are resized, then the drawing quality is high compared to native draw function of Windows.<br/>
'''So if you want to input separately different icon size, use FixOriginSize, Fix16, Fix24, Fix32, Fix48, Fix72, Fix96, Fix128, Fix192, Fix256.
'''</remarks>
Public Enum IconSizes

    ''' <summary>
    ''' Members have no explicit values, so each takes its position number. ResizeOriginSize is 0
    ''' and the default, and Resize72 is 10, after Fix48. Inserting a member renumbers every later
    ''' one.
    ''' </summary>
    ResizeOriginSize

    Resize16
    Resize24
    Resize32
    Resize48
    FixOriginSize
    Fix16
    Fix24
    Fix32
    Fix48

    Resize72
    Resize96
    Resize128
    Resize192
    Resize256

    Fix72
    Fix96
    Fix128
    Fix192
    Fix256

End Enum
