' Keeps string-array values for a grid at three levels (single cells, whole rows or columns, and
' one default) and resolves which one applies to a cell. Edit writes values and reports each
' change to the owner's grid store through a bit flag belonging to this instance. Delete and
' DelByDicIndex remove values, and Add and Remove shift stored entries when rows or columns are
' inserted or deleted. Row and column values carry a priority order taken from the owner when
' written, and GetValue uses it to choose between a row and a column value for a cell that has
' none of its own.
Namespace Infrastructure
    Friend Class DictStringArray
        Private CKG As RaltaLia
        Private CkgKsFunc As ZenneRen
        '添え字にRowやColの時は優先順位を持っているので
        Private DictionaryA As New Dictionary(Of Int64, String())
        ''' <summary>
        ''' Row and column values keyed by KeyInt64 with CellKind.Row or CellKind.Column; per-cell
        ''' values live in DictionaryA.
        ''' </summary>
        Private DictionaryRC As New Dictionary(Of Int64, RCValue) '行、列
        ''' <summary>
        ''' Pairs a row or column value with the priority taken from CKG.SeqPriorityOrder at its
        ''' last Edit.
        ''' </summary>
        Private Structure RCValue
            Friend Value() As String
            Friend PriorityOrder As Integer
        End Structure

        ''' <summary>
        ''' Single-bit mask set to 2^bitFlg in the constructor and passed to the grid's EditBitFLG
        ''' and DeleteBitFLG; for example bitFlg 3 gives 8.
        ''' </summary>
        Private BitFlgA As Int64
        Friend ReadOnly Property BitFlg As Int64
            Get
                Return BitFlgA
            End Get
        End Property
        ''' <summary>
        ''' Returned whenever no cell, row or column value applies; it stays Nothing until a
        ''' DefaultCell Edit sets it.
        ''' </summary>
        Private TemplateVal() As String = Nothing
        Private FramePosA As FramePosition
        ''' <summary>
        ''' Reads only the row-level entry and its priority; on False the ByRef arguments are left
        ''' as passed.
        ''' </summary>
        Friend Function TryGetRowValue(row As Integer,
                                       ByRef value() As String,
                                       ByRef priorityOrder As Integer
                                      ) As Boolean

            Dim rcVal As RCValue = Nothing
            If DictionaryRC.TryGetValue(CkgKsFunc.KeyInt64(row, -1, CellKind.Row), rcVal) Then
                value = rcVal.Value
                priorityOrder = rcVal.PriorityOrder
                Return True
            Else
                Return False
            End If
        End Function

        Friend Function TryGetColValue(col As Integer,
                                       ByRef value() As String,
                                       ByRef priorityOrder As Integer
                                      ) As Boolean

            Dim rcVal As RCValue = Nothing
            If DictionaryRC.TryGetValue(CkgKsFunc.KeyInt64(-1, col, CellKind.Column), rcVal) Then
                value = rcVal.Value
                priorityOrder = rcVal.PriorityOrder
                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' Reads only the cell's own entry, with no fallback to its row, column or the default.
        ''' </summary>
        Friend Function TryGetCellValue(row As Integer,
                                        col As Integer,
                                        ByRef value() As String
                                       ) As Boolean
            Return DictionaryA.TryGetValue(CkgKsFunc.KeyInt64(row, col, CellKind.Cell), value)
        End Function

        ''' <summary>
        ''' For Row or Column the stored entry or the default is returned. For Cell the cell's own
        ''' entry wins; otherwise the row and column entries compete by PriorityOrder, a missing one
        ''' counting as -1.
        ''' </summary>
        Friend Function GetValue(row As Integer, col As Integer, cellTypeA As CellKind) As String()
            Select Case cellTypeA
                Case CellKind.Row, CellKind.Column
                    Dim rcVal As RCValue = Nothing
                    If DictionaryRC.TryGetValue(CkgKsFunc.KeyInt64(row, col, cellTypeA), rcVal) Then
                        Return rcVal.Value
                    Else
                        Return TemplateVal
                    End If
                Case CellKind.Cell
                    Dim value() As String = Nothing
                    If DictionaryA.TryGetValue(CkgKsFunc.KeyInt64(row, col, cellTypeA), value) Then
                        Return value
                    Else
                        Dim v1 As RCValue = Nothing
                        Dim v2 As RCValue = Nothing
                        If Not DictionaryRC.TryGetValue(CkgKsFunc.KeyInt64(row, col, CellKind.Row), v1) Then v1.PriorityOrder = -1
                        If Not DictionaryRC.TryGetValue(CkgKsFunc.KeyInt64(row, col, CellKind.Column), v2) Then v2.PriorityOrder = -1
                        ' The higher priority wins; for example a row value with priority 5 beats
                        ' a column value with priority 3. Equal priorities, including both missing
                        ' at -1, fall back to TemplateVal.
                        If v1.PriorityOrder > v2.PriorityOrder Then
                            Return v1.Value
                        ElseIf v2.PriorityOrder > v1.PriorityOrder Then
                            Return v2.Value
                        Else
                            Return TemplateVal
                        End If
                    End If
                Case CellKind.DefaultCell
                    Return TemplateVal
                Case Else
                    Return TemplateVal
            End Select
        End Function

        Friend Sub Edit(row As Integer, col As Integer, cellTypeA As CellKind, newValue() As String)
            Select Case cellTypeA
                Case CellKind.Row, CellKind.Column
                    Dim key As Int64
                    Dim rcVal As RCValue

                    key = CkgKsFunc.KeyInt64(row, col, cellTypeA)
                    ' Each row or column write takes a new priority from the owner, which GetValue
                    ' later compares against the crossing column or row.
                    rcVal.PriorityOrder = CKG.SeqPriorityOrder()
                    rcVal.Value = newValue
                    DictionaryRC(key) = rcVal
                    ' The grid records that a value exists at this key under this instance's bit.
                    CKG.DicGrid.EditBitFLG(key, cellTypeA, BitFlgA)
                    ' After a row or column value is written, every cell entry in that row or
                    ' column is deleted so the new value shows through GetValue; this is skipped
                    ' while the grid has no rows or no columns.
                    If CKG.DicGrid.Cols > 0 AndAlso CKG.DicGrid.Rows > 0 Then
                        Select Case cellTypeA
                            Case CellKind.Row
                                Delete(row, 0, row, CKG.DicGrid.Cols, CellKind.Cell)
                            Case CellKind.Column
                                Delete(0, col, CKG.DicGrid.Rows, col, CellKind.Cell)
                        End Select
                    End If
                ' A cell write overwrites any earlier cell value and leaves row and column entries
                ' alone.
                Case CellKind.Cell
                    Dim key As Int64
                    key = CkgKsFunc.KeyInt64(row, col, cellTypeA)
                    DictionaryA(key) = newValue
                    CKG.DicGrid.EditBitFLG(key, cellTypeA, BitFlgA)
                ' The default is replaced in place, with no key and no bit flag change.
                Case CellKind.DefaultCell
                    TemplateVal = newValue
            End Select
        End Sub
        ''' <summary>
        ''' Routes a key to the dictionary holding it: keys at or above the threshold go to the row
        ''' and column dictionary, the rest to the cell dictionary, so KeyInt64 must give row and
        ''' column keys at or above it and cell keys below.
        ''' </summary>
        Friend Sub DelByDicIndex(key As Int64)
            If key >= &HDE0B6B3A7640000& Then '大きい順にしておく
                DictionaryRC.Remove(key)
            Else
                DictionaryA.Remove(key)
            End If
        End Sub

        ''' <summary>
        ''' Removes the entry and clears this instance's bit for the key on the grid, keeping the
        ''' grid's flags in step with the stored values.
        ''' </summary>
        Private Sub Delete(key As Int64, cellTypeA As CellKind)
            DelByDicIndex(key)
            CKG.DicGrid.DeleteBitFLG(key, cellTypeA, BitFlgA)
        End Sub
        Friend Sub Delete(row As Integer, col As Integer, cellTypeA As CellKind)
            Delete(CkgKsFunc.KeyInt64(row, col, cellTypeA), cellTypeA)
        End Sub
        ''' <summary>
        ''' Deletes every entry of the given kind in the inclusive rectangle. For Column the row
        ''' bounds become -1 and for Row the column bounds do, matching how those kinds are keyed.
        ''' DefaultCell reduces to a single-key delete at (0, 0) and returns.
        ''' </summary>
        Friend Sub Delete(row1 As Integer, col1 As Integer, row2 As Integer, col2 As Integer, cellTypeA As CellKind)
            Dim arrKey() As Int64 = {}
            Select Case cellTypeA
                Case CellKind.Column
                    row1 = -1
                    row2 = -1
                Case CellKind.Row
                    col1 = -1
                    col2 = -1
                Case CellKind.DefaultCell
                    Delete(0, 0, cellTypeA)
                    Return
            End Select

            ' Chooses between visiting every coordinate in the range and testing every stored cell
            ' key. The area is (row2 - row1) * (col2 - col1); for example, rows 2..5 and cols 0..3
            ' give 9. The forced -1 bounds make the area 0 for a row or column delete, so those
            ' kinds always visit every coordinate in their range.
            If cellTypeA = CellKind.Row OrElse cellTypeA = CellKind.Column OrElse DictionaryA.Count * CKG.DeleteRatio < (row2 - row1) * (col2 - col1) Then
                For row = row1 To row2
                    For col = col1 To col2
                        Delete(row, col, cellTypeA)
                    Next
                Next
            Else
                ' The keys are copied to an array first because removing entries while enumerating
                ' the dictionary's key collection would throw; each copied key is then tested
                ' against the rectangle with IsInKeyInt64.
                ReDim arrKey(DictionaryA.Count)
                DictionaryA.Keys.CopyTo(arrKey, 0)
                For index = 0 To arrKey.GetUpperBound(0)
                    Dim rowIndex As Integer = -1
                    Dim colIndex As Integer = -1
                    If CkgKsFunc.IsInKeyInt64(arrKey(index), row1, col1, row2, col2, cellTypeA, rowIndex, colIndex) Then
                        Delete(arrKey(index), cellTypeA)
                    End If
                Next
            End If
        End Sub

        ''' <summary>
        ''' Empties only the cell dictionary; row and column values and TemplateVal are kept.
        ''' </summary>
        Private Sub Clear()
            DictionaryA.Clear()
        End Sub
        ''' <summary>
        ''' Makes room for counts new rows or columns at firstIndex by moving stored cell entries
        ''' and row or column entries at or after firstIndex forward by counts. Any other kind
        ''' throws InvalidOperationException with the Err029 resource message.
        ''' </summary>
        Friend Sub Add(firstIndex As Integer, counts As Integer, cellTypeA As CellKind)

            Dim key1, key2 As Int64
            Dim colIndex, rowIndex, ix As Integer
            Dim valA() As String = Nothing
            Dim rCAlue As RCValue = Nothing
            Dim a() As Int64 = Nothing

            Select Case cellTypeA
                Case CellKind.Row
                    ' Chooses between walking every coordinate in the shifted block and moving
                    ' only the stored keys. The block has (Rows - firstIndex) * Cols cells; for
                    ' example Rows 10, Cols 5 and firstIndex 8 give 10, so a cell dictionary with
                    ' more than 9 entries takes the coordinate walk.
                    If DictionaryA.Count > (CKG.DicGrid.Rows - firstIndex) * CKG.DicGrid.Cols - 1 Then
                        ' The walk runs from the last row upward so each source row is read before
                        ' it is overwritten. With Rows 10, firstIndex 3 and counts 2, row 9 takes
                        ' row 7 and row 8 takes row 6, down to row 5 taking row 3; rows 3 and 4
                        ' are then cleared below. A missing source removes the target, so no stale
                        ' value is left.
                        For rowIndex = CKG.DicGrid.Rows - 1 To firstIndex + counts Step -1
                            key1 = CkgKsFunc.KeyInt64(rowIndex - counts, colIndex, CellKind.Row)
                            key2 = CkgKsFunc.KeyInt64(rowIndex, colIndex, CellKind.Row)
                            If DictionaryRC.TryGetValue(key1, rCAlue) Then
                                DictionaryRC(key2) = rCAlue
                            Else
                                DictionaryRC.Remove(key2)
                            End If

                            For colIndex = 0 To CKG.DicGrid.Cols - 1
                                key1 = CkgKsFunc.KeyInt64(rowIndex - counts, colIndex, CellKind.Cell)
                                key2 = CkgKsFunc.KeyInt64(rowIndex, colIndex, CellKind.Cell)

                                If DictionaryA.TryGetValue(key1, valA) Then
                                    DictionaryA(key2) = valA
                                Else
                                    DictionaryA.Remove(key2)
                                End If
                            Next
                        Next
                        ' The inserted rows start empty: their row entries and all their cell
                        ' entries are removed.
                        For rowIndex = firstIndex To firstIndex + counts - 1
                            key2 = CkgKsFunc.KeyInt64(rowIndex, colIndex, CellKind.Row)
                            DictionaryRC.Remove(key2)

                            For colIndex = 0 To CKG.DicGrid.Cols - 1
                                key2 = CkgKsFunc.KeyInt64(rowIndex, colIndex, CellKind.Cell)
                                DictionaryA.Remove(key2)
                            Next
                        Next


                    Else

                        ' Sparse path: the keys are snapshotted and sorted, then walked from the
                        ' largest down, and each entry at row >= firstIndex is rewritten at row +
                        ' counts with its old key removed. Going from the largest key down keeps a
                        ' moved entry from landing on a key not yet moved, as long as larger keys
                        ' mean later rows.
                        If DictionaryA.Count > 0 Then
                            ReDim a(DictionaryA.Count - 1)
                            DictionaryA.Keys.CopyTo(a, 0)
                            Array.Sort(a)

                            For ix = a.GetUpperBound(0) To 0 Step -1
                                CkgKsFunc.FromKeyInt64(a(ix), rowIndex, colIndex)
                                If rowIndex >= firstIndex Then
                                    DictionaryA(CkgKsFunc.KeyInt64(rowIndex + counts, colIndex, CellKind.Cell)) = DictionaryA(a(ix))
                                    DictionaryA.Remove(a(ix))
                                End If
                            Next
                        End If
                        ' Only row entries are shifted here; column entries in the same dictionary
                        ' are left as they are.
                        If DictionaryRC.Count > 0 Then
                            ReDim a(DictionaryRC.Count - 1)
                            DictionaryRC.Keys.CopyTo(a, 0)
                            Array.Sort(a)

                            For ix = a.GetUpperBound(0) To 0 Step -1
                                If CkgKsFunc.FromKeyInt64(a(ix), rowIndex, colIndex) = CellKind.Row AndAlso rowIndex >= firstIndex Then
                                    DictionaryRC(CkgKsFunc.KeyInt64(rowIndex + counts, colIndex, CellKind.Row)) = DictionaryRC(a(ix))
                                    DictionaryRC.Remove(a(ix))
                                End If
                            Next
                        End If
                    End If
                ' Column version of the row case: the walk goes from the last column leftward and
                ' shifts cell and column entries right by counts, then clears the inserted
                ' columns.
                Case CellKind.Column
                    If DictionaryA.Count > (CKG.DicGrid.Cols - firstIndex) * CKG.DicGrid.Rows - 1 Then
                        For colIndex = CKG.DicGrid.Cols - 1 To firstIndex + counts Step -1
                            key1 = CkgKsFunc.KeyInt64(rowIndex, colIndex - counts, CellKind.Column)
                            key2 = CkgKsFunc.KeyInt64(rowIndex, colIndex, CellKind.Column)

                            If DictionaryRC.TryGetValue(key1, rCAlue) Then
                                DictionaryRC(key2) = rCAlue
                            Else
                                DictionaryRC.Remove(key2)
                            End If

                            For rowIndex = 0 To CKG.DicGrid.Rows - 1
                                key1 = CkgKsFunc.KeyInt64(rowIndex, colIndex - counts, CellKind.Cell)
                                key2 = CkgKsFunc.KeyInt64(rowIndex, colIndex, CellKind.Cell)

                                If DictionaryA.TryGetValue(key1, valA) Then
                                    DictionaryA(key2) = valA
                                Else
                                    DictionaryA.Remove(key2)
                                End If
                            Next
                        Next
                        For colIndex = firstIndex To firstIndex + counts - 1
                            key2 = CkgKsFunc.KeyInt64(rowIndex, colIndex, CellKind.Column)
                            DictionaryRC.Remove(key2)

                            For rowIndex = 0 To CKG.DicGrid.Rows - 1
                                key2 = CkgKsFunc.KeyInt64(rowIndex, colIndex, CellKind.Cell)
                                DictionaryA.Remove(key2)
                            Next
                        Next


                    Else
                        ' Sparse path for columns, moving cell entries with column >= firstIndex
                        ' to column + counts in descending key order.
                        If DictionaryA.Count > 0 Then
                            ReDim a(DictionaryA.Count - 1)
                            DictionaryA.Keys.CopyTo(a, 0)
                            Array.Sort(a)

                            For ix = a.GetUpperBound(0) To 0 Step -1
                                CkgKsFunc.FromKeyInt64(a(ix), rowIndex, colIndex)
                                If colIndex >= firstIndex Then
                                    DictionaryA(CkgKsFunc.KeyInt64(rowIndex, colIndex + counts, CellKind.Cell)) = DictionaryA(a(ix))
                                    DictionaryA.Remove(a(ix))
                                End If
                            Next
                        End If

                        ' Only column entries are shifted; row entries stay where they are.
                        If DictionaryRC.Count > 0 Then
                            ReDim a(DictionaryRC.Count - 1)
                            DictionaryRC.Keys.CopyTo(a, 0)
                            Array.Sort(a)

                            For ix = a.GetUpperBound(0) To 0 Step -1
                                If CkgKsFunc.FromKeyInt64(a(ix), rowIndex, colIndex) = CellKind.Column AndAlso colIndex >= firstIndex Then
                                    DictionaryRC(CkgKsFunc.KeyInt64(rowIndex, colIndex + counts, CellKind.Column)) = DictionaryRC(a(ix))
                                    DictionaryRC.Remove(a(ix))
                                End If
                            Next
                        End If
                    End If
                Case Else
                    Throw New InvalidOperationException(CKG.ResMan.GetString("Err029"))
            End Select


        End Sub
        ''' <summary>
        ''' Deletes the inclusive range firstIndex..lastIndex of rows or columns and moves later
        ''' entries back by the range size, lastIndex - firstIndex + 1. For example, removing rows
        ''' 2..4 gives a shift of 3, so row 5 moves to 2 and row 9 to 6. Any other kind throws
        ''' InvalidOperationException with the Err029 message.
        ''' </summary>
        Friend Sub Remove(firstIndex As Integer, lastIndex As Integer, cellTypeA As CellKind)

            Dim key1, key2 As Int64
            Dim colIndex, rowIndex, ix As Integer
            Dim valA() As String = Nothing
            Dim rCAlue As RCValue = Nothing
            Dim a() As Int64 = Nothing

            Select Case cellTypeA
                Case CellKind.Row
                    ' Coordinate walk, taken when the cell dictionary holds more entries than
                    ' there are cells after the range. It runs upward from lastIndex + 1, so every
                    ' target row is either inside the removed range or has already been read as a
                    ' source.
                    If DictionaryA.Count > (CKG.DicGrid.Rows - lastIndex - 1) * CKG.DicGrid.Cols - 1 Then
                        For rowIndex = lastIndex + 1 To CKG.DicGrid.Rows - 1
                            key1 = CkgKsFunc.KeyInt64(rowIndex, colIndex, CellKind.Row)
                            key2 = CkgKsFunc.KeyInt64(rowIndex - (lastIndex - firstIndex + 1), colIndex, CellKind.Row)

                            If DictionaryRC.TryGetValue(key1, rCAlue) Then
                                DictionaryRC(key2) = rCAlue
                            Else
                                DictionaryRC.Remove(key2)
                            End If

                            For colIndex = 0 To CKG.DicGrid.Cols - 1
                                key1 = CkgKsFunc.KeyInt64(rowIndex, colIndex, CellKind.Cell)
                                key2 = CkgKsFunc.KeyInt64(rowIndex - (lastIndex - firstIndex + 1), colIndex, CellKind.Cell)

                                If DictionaryA.TryGetValue(key1, valA) Then
                                    DictionaryA(key2) = valA
                                Else
                                    DictionaryA.Remove(key2)
                                End If
                            Next
                        Next
                    Else
                        ' Sparse path: the sorted keys are walked from the smallest up. Entries
                        ' inside the range are dropped and later ones are rewritten shifted back,
                        ' so a target key has already been visited before it is written, provided
                        ' key order follows row order.
                        If DictionaryA.Count > 0 Then
                            ReDim a(DictionaryA.Count - 1)
                            DictionaryA.Keys.CopyTo(a, 0)
                            Array.Sort(a)

                            For ix = 0 To a.GetUpperBound(0)
                                CkgKsFunc.FromKeyInt64(a(ix), rowIndex, colIndex)
                                '範囲だけ削除
                                If rowIndex >= firstIndex And rowIndex <= lastIndex Then
                                    DictionaryA.Remove(a(ix))
                                ElseIf rowIndex > lastIndex Then
                                    DictionaryA(CkgKsFunc.KeyInt64(rowIndex - (lastIndex - firstIndex + 1), colIndex, CellKind.Cell)) = DictionaryA(a(ix))
                                    DictionaryA.Remove(a(ix))
                                End If
                            Next
                        End If
                        ' Only row entries are removed or shifted; column entries in the same
                        ' dictionary stay.
                        If DictionaryRC.Count > 0 Then
                            ReDim a(DictionaryRC.Count - 1)
                            DictionaryRC.Keys.CopyTo(a, 0)
                            Array.Sort(a)

                            For ix = 0 To a.GetUpperBound(0)
                                If CkgKsFunc.FromKeyInt64(a(ix), rowIndex, colIndex) = CellKind.Row Then
                                    If rowIndex >= firstIndex And rowIndex <= lastIndex Then
                                        DictionaryRC.Remove(a(ix))
                                    ElseIf rowIndex > lastIndex Then
                                        DictionaryRC(CkgKsFunc.KeyInt64(rowIndex - (lastIndex - firstIndex + 1), colIndex, CellKind.Row)) = DictionaryRC(a(ix))
                                        DictionaryRC.Remove(a(ix))
                                    End If
                                End If
                            Next
                        End If
                    End If

                ' Column version of the row case: cell and column entries after the range move
                ' left by the range size, walking upward from lastIndex + 1.
                Case CellKind.Column
                    If DictionaryA.Count > (CKG.DicGrid.Cols - firstIndex) * CKG.DicGrid.Rows - 1 Then
                        For colIndex = lastIndex + 1 To CKG.DicGrid.Cols - 1
                            key1 = CkgKsFunc.KeyInt64(rowIndex, colIndex, CellKind.Column)
                            key2 = CkgKsFunc.KeyInt64(rowIndex, colIndex - (lastIndex - firstIndex + 1), CellKind.Column)
                            If DictionaryRC.TryGetValue(key1, rCAlue) Then
                                DictionaryRC(key2) = rCAlue
                            Else
                                DictionaryRC.Remove(key2)
                            End If

                            For rowIndex = 0 To CKG.DicGrid.Rows - 1
                                key1 = CkgKsFunc.KeyInt64(rowIndex, colIndex, CellKind.Cell)
                                key2 = CkgKsFunc.KeyInt64(rowIndex, colIndex - (lastIndex - firstIndex + 1), CellKind.Cell)

                                If DictionaryA.TryGetValue(key1, valA) Then
                                    DictionaryA(key2) = valA
                                Else
                                    DictionaryA.Remove(key2)
                                End If
                            Next
                        Next
                    Else
                        ' Sparse column path, using the same ascending walk as for rows.
                        If DictionaryA.Count > 0 Then
                            ReDim a(DictionaryA.Count - 1)
                            DictionaryA.Keys.CopyTo(a, 0)
                            Array.Sort(a)

                            For ix = 0 To a.GetUpperBound(0)
                                CkgKsFunc.FromKeyInt64(a(ix), rowIndex, colIndex)
                                '範囲だけ削除
                                If colIndex >= firstIndex And colIndex <= lastIndex Then
                                    DictionaryA.Remove(a(ix))
                                ElseIf colIndex > lastIndex Then
                                    DictionaryA(CkgKsFunc.KeyInt64(rowIndex, colIndex - (lastIndex - firstIndex + 1), CellKind.Cell)) = DictionaryA(a(ix))
                                    DictionaryA.Remove(a(ix))
                                End If
                            Next
                        End If
                        ' Only column entries are removed or shifted; row entries stay.
                        If DictionaryRC.Count > 0 Then
                            ReDim a(DictionaryRC.Count - 1)
                            DictionaryRC.Keys.CopyTo(a, 0)
                            Array.Sort(a)

                            For ix = 0 To a.GetUpperBound(0)
                                If CkgKsFunc.FromKeyInt64(a(ix), rowIndex, colIndex) = CellKind.Column Then
                                    If colIndex >= firstIndex And colIndex <= lastIndex Then
                                        DictionaryRC.Remove(a(ix))
                                    ElseIf colIndex > lastIndex Then
                                        DictionaryRC(CkgKsFunc.KeyInt64(rowIndex, colIndex - (lastIndex - firstIndex + 1), CellKind.Column)) = DictionaryRC(a(ix))
                                        DictionaryRC.Remove(a(ix))
                                    End If
                                End If
                            Next
                        End If
                    End If
                Case Else
                    Throw New InvalidOperationException(CKG.ResMan.GetString("Err029"))
            End Select


        End Sub

        ''' <summary>
        ''' bitFlg is the bit position that becomes BitFlgA; framePosition is kept in FramePosA.
        ''' </summary>
        Sub New(RaltaLiaA As RaltaLia, bitFlg As Integer, Optional framePosition As FramePosition = FramePosition.NotFrame)
            CKG = RaltaLiaA
            CkgKsFunc = RaltaLiaA.ZenneRen
            BitFlgA = Math.Pow(2, bitFlg)
            FramePosA = framePosition
        End Sub
    End Class
End Namespace
