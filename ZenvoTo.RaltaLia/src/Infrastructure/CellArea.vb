' Assembly-internal block of cells given by two corners, Row1/Col1 and Row2/Col2.
Namespace Infrastructure
Friend Structure CellArea
    Friend Row1 As Integer
    Friend Col1 As Integer
    Friend Row2 As Integer
    Friend Col2 As Integer
End Structure
End Namespace
