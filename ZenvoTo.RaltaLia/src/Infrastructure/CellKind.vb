' Tells whether a setting belongs to a row, column, single cell or default cell.
Namespace Infrastructure
Friend Enum CellKind
    Row = 0
    Column = 1
    Cell = 2
    DefaultCell = 3
End Enum
End Namespace
