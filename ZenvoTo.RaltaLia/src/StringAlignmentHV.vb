''' <summary>
''' Value is the first part plus three times the second part, with Near 0, Center 1 and Far 2; for
''' example, FarCenter is 2 + 3 = 5.
''' </summary>
Public Enum StringAlignmentHV
    NearNear = 0
    CenterNear = 1
    FarNear = 2
    NearCenter = 3
    CenterCenter = 4
    FarCenter = 5
    NearFar = 6
    CenterFar = 7
    FarFar = 8
End Enum
