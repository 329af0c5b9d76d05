''' <summary>
''' Sort keys are compared as numbers (0) or as strings (1).
''' </summary>
Public Enum SortType
    ByNumber = 0
    ByString = 1
End Enum
