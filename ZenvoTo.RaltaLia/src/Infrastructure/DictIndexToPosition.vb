' Translates a grid cell's row and column into its drawn position. It answers from a cache of
' known positions and, on a miss, classifies the cell against the visible drawing area. Add fills
' the cache for non-fixed cells and Clear empties it. GetValue first checks row and column
' visibility and merged ranges through the owner's visibility and merge stores, then looks up the
' cache; on a miss it scans the owner's drawn cell arrays for the visible row and column bounds.
' The cache, keyed by the owner's key function with CellKind.Cell, is the only state kept here.
Namespace Infrastructure
    Friend Class DictIndexToPosition
        Private CKG As RaltaLia
        Private CkgKsFunc As ZenneRen
        ''' <summary>
        ''' Cached positions keyed by KeyInt64(row, col, CellKind.Cell); only cells at or beyond the
        ''' fixed rows and columns are ever added.
        ''' </summary>
        Private DictionaryA As Dictionary(Of Int64, PositionInfo)

        ''' <summary>
        ''' Returns a position whose OutOfRow and OutOfCol say whether the cell is hidden, inside
        ''' the drawn area, or past one of its edges; RowPos and ColPos are -1 when the cell is
        ''' hidden or beyond that edge.
        ''' </summary>
        Friend Function GetValue(row As Integer, col As Integer) As PositionInfo
            Dim result As New PositionInfo
            Dim isMerge As Boolean = False
            If Not CKG.DicVisible.GetValue(row, -1, CellKind.Row) Then
                result.RowPos = -1
                result.ColPos = -1
                result.OutOfRow = OutOfRangePos.Hidden
            End If
            If Not CKG.DicVisible.GetValue(-1, col, CellKind.Column) Then
                result.RowPos = -1
                result.ColPos = -1
                result.OutOfCol = OutOfRangePos.Hidden
            End If

            '探しているセルが非表示だった場合、隠れているかを調べる
            If result.OutOfRow = OutOfRangePos.Hidden OrElse result.OutOfCol = OutOfRangePos.Hidden Then
                ' A hidden cell still gets a position when it starts a merged range with at least
                ' one visible row and one visible column. For example, a cell in a hidden column
                ' with MergeRight 2 in a visible row passes when column col+1 or col+2 is visible.
                ' A cell that is not a merge origin keeps isMerge False and is returned as hidden.
                Dim m As MergeInfo
                Dim r, c As Integer
                isMerge = False
                m = CKG.DicMerge.GetValue(row, col)
                If m.IsMerge Then
                    For r = row To row + m.MergeDown
                        If CKG.DicVisible.GetValue(r, -1, CellKind.Row) Then
                            isMerge = True
                            Exit For
                        End If
                    Next
                End If

                If isMerge Then
                    isMerge = False
                    For c = col To col + m.MergeRight
                        If CKG.DicVisible.GetValue(-1, c, CellKind.Column) Then
                            isMerge = True
                            Exit For
                        End If
                    Next
                End If
                If Not isMerge Then Return result
            End If

            Try
                ' A cache hit is treated as fully inside the drawn area, overriding any Hidden
                ' flag set above.
                result = DictionaryA(CkgKsFunc.KeyInt64(row, col, CellKind.Cell))
                result.OutOfRow = OutOfRangePos.InRect
                result.OutOfCol = OutOfRangePos.InRect
            Catch ex As Exception

                ' Only a missing key falls through to the range scan; any other exception is
                ' rethrown.
                If Not ex.GetType.Name = "KeyNotFoundException" Then
                    Throw (ex)
                End If

                Dim bscRIdx, bscCIdx As Integer
                Dim topRowIndex, btmRowIndex, lftColIndex, rgtColIndex As Integer

                bscRIdx = CKG.DrawingA.DAT_ArrayCell.GetUpperBound(0)
                bscCIdx = CKG.DrawingA.DAT_ArrayCell.GetUpperBound(1)

                ' The row bounds are narrowed over the drawn columns: top ends as the largest
                ' RowIndex seen at the top edge and bottom as the smallest at the last array row,
                ' so a row drawn in only some columns counts as outside.
                topRowIndex = CKG.DrawingA.DAT_ArrayCell(CKG.DicGrid.FixedRows, CKG.DicGrid.FixedCols).RowIndex
                btmRowIndex = CKG.DrawingA.DAT_ArrayCell(bscRIdx, CKG.DicGrid.FixedCols).RowIndex
                For c = CKG.DicGrid.FixedCols To bscCIdx
                    If topRowIndex < CKG.DrawingA.DAT_ArrayCell(0, c).RowIndex Then topRowIndex = CKG.DrawingA.DAT_ArrayCell(0, c).RowIndex
                    If btmRowIndex > CKG.DrawingA.DAT_ArrayCell(bscRIdx, c).RowIndex Then btmRowIndex = CKG.DrawingA.DAT_ArrayCell(bscRIdx, c).RowIndex
                Next


                ' Same narrowing for columns: left ends as the largest ColIndex at the left edge
                ' and right as the smallest at the last array column, over all non-fixed drawn
                ' rows.
                lftColIndex = CKG.DrawingA.DAT_ArrayCell(CKG.DicGrid.FixedRows, CKG.DicGrid.FixedCols).ColIndex
                rgtColIndex = CKG.DrawingA.DAT_ArrayCell(CKG.DicGrid.FixedRows, bscCIdx).ColIndex
                For r = CKG.DicGrid.FixedRows To bscRIdx
                    If lftColIndex < CKG.DrawingA.DAT_ArrayCell(r, 0).ColIndex Then lftColIndex = CKG.DrawingA.DAT_ArrayCell(r, 0).ColIndex
                    If rgtColIndex > CKG.DrawingA.DAT_ArrayCell(r, bscCIdx).ColIndex Then rgtColIndex = CKG.DrawingA.DAT_ArrayCell(r, bscCIdx).ColIndex
                Next


                ' Rows outside the bounds get TopOver or BottomOver with RowPos -1; inside, RowPos
                ' is the drawn row slot whose Index equals row, found by a linear search from the
                ' first non-fixed slot, and keeps its earlier value if no slot matches.
                Select Case row
                    Case Is < topRowIndex
                        result.RowPos = -1
                        result.OutOfRow = OutOfRangePos.TopOver
                    Case Is > btmRowIndex
                        result.RowPos = -1
                        result.OutOfRow = OutOfRangePos.BottomOver
                    Case Else
                        result.OutOfRow = OutOfRangePos.InRect
                        For r = CKG.DicGrid.FixedRows To bscRIdx
                            If CKG.DrawingA.DAT_ArrayRow(r).Index = row Then
                                result.RowPos = r
                                Exit For
                            End If
                        Next
                End Select

                ' Same classification for columns, giving LeftOver or RightOver, or the matching
                ' drawn column slot.
                Select Case col
                    Case Is < lftColIndex
                        result.ColPos = -1
                        result.OutOfCol = OutOfRangePos.LeftOver
                    Case Is > rgtColIndex
                        result.ColPos = -1
                        result.OutOfCol = OutOfRangePos.RightOver
                    Case Else
                        result.OutOfCol = OutOfRangePos.InRect
                        For c = CKG.DicGrid.FixedCols To bscCIdx
                            If CKG.DrawingA.DAT_ArrayCol(c).Index = col Then
                                result.ColPos = c
                                Exit For
                            End If
                        Next
                End Select

            End Try
            Return result
        End Function
        Friend Sub Clear()
            DictionaryA.Clear()
        End Sub
        ''' <summary>
        ''' Stores a position only for non-fixed cells; a second Add for the same cell is ignored,
        ''' so the first stored position stays until Clear.
        ''' </summary>
        Friend Sub Add(row As Integer, col As Integer, indexToPositionA As PositionInfo)
            If CKG.DicGrid.FixedRows <= row _
            AndAlso CKG.DicGrid.FixedCols <= col Then
                Dim key As Int64
                key = CkgKsFunc.KeyInt64(row, col, CellKind.Cell)

                If DictionaryA.ContainsKey(key) = False Then
                    DictionaryA.Add(key, indexToPositionA)
                End If
            End If
        End Sub
        Public Sub New(RaltaLiaA As RaltaLia)
            CKG = RaltaLiaA
            CkgKsFunc = RaltaLiaA.ZenneRen
            DictionaryA = New Dictionary(Of Int64, PositionInfo)
        End Sub
    End Class
End Namespace
