''' <summary>
''' Ascending (0) or descending (1) sort order.
''' </summary>
Public Enum SortOrder
    Ascending = 0
    Descending = 1
End Enum
