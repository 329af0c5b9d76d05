' Row and column position, with a MergeInfo and an OutOfRangePos for rows and for columns.
Namespace Infrastructure
Friend Structure PositionInfo
    Friend RowPos As Integer
    Friend ColPos As Integer
    Friend Merge As MergeInfo
    Friend OutOfRow As OutOfRangePos
    Friend OutOfCol As OutOfRangePos
End Structure
End Namespace
