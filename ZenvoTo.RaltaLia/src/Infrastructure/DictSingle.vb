' Holds Single values for a grid at three levels: single cells, whole rows or columns, and one
' default value. GetValue resolves a cell in that order: its own value, then whichever of its row
' or column value carries the higher priority, then the default. Every dictionary key comes from
' the owner's ZenneRen helper through KeyInt64, and each edit or delete also updates the owner's
' DicGrid flags through this instance's bit mask. Add and Remove move stored entries when rows or
' columns are inserted or removed. Each chooses between visiting every grid position and walking a
' sorted snapshot of the stored keys.
Namespace Infrastructure
Friend Class DictSingle

    ''' <summary>
    ''' Owning grid object. It supplies the grid size (DicGrid.Rows/Cols), the priority sequence,
    ''' the delete ratio and the resource strings used by this class.
    ''' </summary>
    Private CKG As RaltaLia
    ''' <summary>
    ''' Key helper taken from the owner in the constructor. KeyInt64 builds dictionary keys,
    ''' FromKeyInt64 splits a key back into row and column, and IsInKeyInt64 tests a key against a
    ''' range.
    ''' </summary>
    Private CkgKsFunc As ZenneRen
    ''' <summary>
    ''' Values set on individual cells, keyed by KeyInt64 with CellKind.Cell.
    ''' </summary>
    Private DictionaryA As Dictionary(Of Long, Single) = New Dictionary(Of Long, Single)
    ''' <summary>
    ''' Values set on whole rows or columns. Each is stored with the priority it received when it
    ''' was written.
    ''' </summary>
    Private DictionaryRC As Dictionary(Of Long, RCValue) = _
        New Dictionary(Of Long, RCValue)

    ''' <summary>
    ''' Single-bit mask built in the constructor and passed to every DicGrid.EditBitFLG and
    ''' DeleteBitFLG call made by this instance.
    ''' </summary>
    Private BitFlgA As Long
    ''' <summary>
    ''' Value used when neither a cell value nor a deciding row or column value exists. It is set
    ''' only by Edit with CellKind.DefaultCell and starts at 0.
    ''' </summary>
    Private TemplateVal As Single
    ''' <summary>
    ''' Frame position passed to the constructor. It defaults to FramePosition.NotFrame.
    ''' </summary>
    Private FramePosA As FramePosition

    ''' <summary>
    ''' Row or column value paired with the number taken from SeqPriorityOrder when it was written.
    ''' GetValue compares these numbers to decide between a cell's row and its column.
    ''' </summary>
    Private Structure RCValue
        Friend Value As Single
        Friend PriorityOrder As Integer
    End Structure

#Region " Read only プロパティ "

    Friend ReadOnly Property BitFlg() As Long
    Get
        Return Me.BitFlgA
    End Get
    End Property

#End Region

#Region " Read-only method "

    ''' <summary>
    ''' Looks up only an explicit row entry, using -1 as the column part of the key. It reports both
    ''' the value and its priority, and returns False with the ByRef arguments untouched when the
    ''' row has no entry.
    ''' </summary>
    Friend Function TryGetRowValue(ByVal row As Integer, ByRef value As Single, _
                                   ByRef priorityOrder As Integer) As Boolean

        Dim rc As RCValue
        If Me.DictionaryRC.TryGetValue(Me.CkgKsFunc.KeyInt64(row, -1, CellKind.Row), rc) Then
            value = rc.Value
            priorityOrder = rc.PriorityOrder
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Column counterpart of TryGetRowValue, using -1 as the row part of the key.
    ''' </summary>
    Friend Function TryGetColValue(ByVal Col As Integer, ByRef value As Single, _
                                   ByRef priorityOrder As Integer) As Boolean

        Dim rc As RCValue
        If Me.DictionaryRC.TryGetValue(Me.CkgKsFunc.KeyInt64(-1, Col, CellKind.Column), rc) Then
            value = rc.Value
            priorityOrder = rc.PriorityOrder
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Reports only a value stored on the cell itself. Row, column and default values are not
    ''' consulted, unlike GetValue.
    ''' </summary>
    Friend Function TryGetCellValue(ByVal row As Integer, ByVal col As Integer, _
                                    ByRef value As Single) As Boolean

        Return Me.DictionaryA.TryGetValue(Me.CkgKsFunc.KeyInt64(row, col, CellKind.Cell), value)

    End Function

#End Region

#Region " 読み込み "

    ''' <summary>
    ''' Returns the effective value for the requested level. Row and Column fall back straight to
    ''' the default. Cell resolves through its own value, then row and column by priority, then the
    ''' default. DefaultCell always returns the default.
    ''' </summary>
    Friend Function GetValue(ByVal row As Integer, ByVal col As Integer, _
                            ByVal cellTypeA As CellKind) As Single

        Select Case cellTypeA
            Case CellKind.Row, CellKind.Column
                Dim rc As RCValue
                If Me.DictionaryRC.TryGetValue(Me.CkgKsFunc.KeyInt64(row, col, cellTypeA), rc) Then
                    Return rc.Value
                Else
                    Return Me.TemplateVal
                End If

            Case CellKind.Cell
                Dim value As Single
                If Me.DictionaryA.TryGetValue(Me.CkgKsFunc.KeyInt64(row, col, cellTypeA), value) Then
                    Return value
                Else
                    ' A missing row or column entry is given priority -1 so that any stored entry
                    ' beats it. Example: the row is absent (-1) and the column has priority 7, so
                    ' the column value is returned. If both are absent, or both carry equal
                    ' priorities, the result is the default value.
                    Dim rcCol As RCValue, rcRow As RCValue
                    If Not Me.DictionaryRC.TryGetValue(Me.CkgKsFunc.KeyInt64(row, col, CellKind.Row), rcRow) Then
                        rcRow.PriorityOrder = -1
                    End If

                    If Not Me.DictionaryRC.TryGetValue(Me.CkgKsFunc.KeyInt64(row, col, CellKind.Column), rcCol) Then
                        rcCol.PriorityOrder = -1
                    End If

                    If rcRow.PriorityOrder > rcCol.PriorityOrder Then
                        Return rcRow.Value
                    ElseIf rcCol.PriorityOrder > rcRow.PriorityOrder Then
                        Return rcCol.Value
                    Else
                        Return Me.TemplateVal
                    End If

                End If

            Case CellKind.DefaultCell
                Return Me.TemplateVal

            Case Else
                ' Reached for any CellKind other than the four handled above.
                Throw New InvalidOperationException("An unexpected error has occured.")

        End Select

    End Function

#End Region

#Region " Edit "

    ''' <summary>
    ''' Writes a value at the given level. A row or column write takes a new priority from the owner
    ''' and also removes individual cell values along that row or column. A DefaultCell write
    ''' changes only the fallback value and touches no flags.
    ''' </summary>
    Friend Sub Edit(ByVal row As Integer, ByVal col As Integer, _
                        ByVal cellTypeA As CellKind, ByVal newValue As Single)

        Select Case cellTypeA
            Case CellKind.Row, CellKind.Column
                Dim key As Long = Me.CkgKsFunc.KeyInt64(row, col, cellTypeA)
                Dim node As RCValue
                ' The priority is taken at write time, so GetValue can tell whether a cell's row
                ' or its column was set by the later call to SeqPriorityOrder.
                node.PriorityOrder = Me.CKG.SeqPriorityOrder()
                node.Value = newValue
                Me.DictionaryRC.Item(key) = node

                Me.CKG.DicGrid.EditBitFLG(key, cellTypeA, Me.BitFlgA)
                ' Cell values that lie in the edited row or column are deleted. An explicit cell
                ' value takes precedence in GetValue, so leaving one in place would hide the new
                ' row or column value for that cell. This is skipped when the grid has no rows or
                ' no columns.
                If Me.CKG.DicGrid.Cols > 0 AndAlso Me.CKG.DicGrid.Rows > 0 Then
                    Select Case cellTypeA
                        Case CellKind.Row
                            Me.Delete(row, 0, row, Me.CKG.DicGrid.Cols, CellKind.Cell)
                        Case CellKind.Column
                            Me.Delete(0, col, Me.CKG.DicGrid.Rows, col, CellKind.Cell)
                    End Select
                End If

            Case CellKind.Cell
                Dim key As Long = Me.CkgKsFunc.KeyInt64(row, col, cellTypeA)
                Me.DictionaryA.Item(key) = newValue
                Me.CKG.DicGrid.EditBitFLG(key, cellTypeA, Me.BitFlgA)

            Case CellKind.DefaultCell
                Me.TemplateVal = newValue

        End Select

    End Sub

#End Region

#Region " Delete "
    ''' <summary>
    ''' Chooses the dictionary by key size alone. Keys of 1000000000000000000 or more are removed
    ''' from the row/column dictionary, and smaller keys from the cell dictionary. Removing an
    ''' absent key does nothing.
    ''' </summary>
    Friend Sub DelByDicIndex(ByVal key As Long)
        If key >= 1000000000000000000L Then
            Me.DictionaryRC.Remove(key)
        Else
            Me.DictionaryA.Remove(key)
        End If
    End Sub

    ''' <summary>
    ''' Removes the entry and then clears this instance's bit in the DicGrid flags for that key.
    ''' </summary>
    Private Sub Delete(ByVal key As Long, ByVal cellTypeA As CellKind)
        Me.DelByDicIndex(key)
        Me.CKG.DicGrid.DeleteBitFLG(key, cellTypeA, Me.BitFlgA)
    End Sub

    Friend Sub Delete(ByVal row As Integer, ByVal col As Integer, _
                        ByVal cellTypeA As CellKind)

        Me.Delete(Me.CkgKsFunc.KeyInt64(row, col, cellTypeA), cellTypeA)

    End Sub

    ''' <summary>
    ''' Deletes every entry of the given kind inside an inclusive range. For Column the row bounds
    ''' are forced to -1, and for Row the column bounds are forced to -1, so only the relevant index
    ''' is ranged. DefaultCell goes straight to the single-key delete.
    ''' </summary>
    Friend Sub Delete(ByVal row1 As Integer, ByVal col1 As Integer, _
                      ByVal row2 As Integer, ByVal col2 As Integer, _
                      ByVal cellTypeA As CellKind)

        Dim listA() As Long = {}
        Dim col As Integer
        Dim row As Integer

        Select Case cellTypeA
            Case CellKind.Column
                row1 = -1
                row2 = -1

            Case CellKind.Row
                col1 = -1
                col2 = -1

            Case CellKind.DefaultCell
                Me.Delete(row, col, cellTypeA)
                Return

        End Select

        ' Compares the stored cell count, scaled by DeleteRatio, with the number of positions in
        ' the range. Example: 10 stored cells and a ratio of 2 give 20. A 3x3 range covers 9
        ' positions, 9 is not less than 20, and so the stored keys are scanned instead of the
        ' positions.
        If Me.DictionaryA.Count * Me.CKG.DeleteRatio < (row2 - row1 + 1) * (col2 - col1 + 1) Then
            For row = row1 To row2
                For col = col1 To col2
                    Me.Delete(row, col, cellTypeA)
                Next
            Next

        Else
            ' Keys are copied into an array first because a Dictionary cannot be changed while its
            ' Keys collection is being enumerated. With an empty dictionary, ReDim to -1 yields an
            ' empty array and the loop does not run.
            If cellTypeA = CellKind.Cell Then
                ReDim listA(Me.DictionaryA.Count() - 1)
                Me.DictionaryA.Keys.CopyTo(listA, 0)
            Else
                ReDim listA(Me.DictionaryRC.Count() - 1)
                Me.DictionaryRC.Keys.CopyTo(listA, 0)
            End If
            For i As Integer = 0 To listA.GetUpperBound(0)
                If Me.CkgKsFunc.IsInKeyInt64(listA(i), row1, col1, row2, col2, cellTypeA, -1, -1) Then
                    Me.Delete(listA(i), cellTypeA)
                End If
            Next

        End If

    End Sub

#End Region

#Region " Clear "

    ''' <summary>
    ''' Empties only the cell dictionary. Row and column entries, the default value and the DicGrid
    ''' flags are left as they are.
    ''' </summary>
    Private Sub Clear()
        Me.DictionaryA.Clear()
    End Sub

#End Region

#Region " Add/Remove "

    ''' <summary>
    ''' Makes room for `counts` new rows or columns starting at firstIndex by moving stored entries
    ''' at or beyond firstIndex outward by `counts`. Kinds other than Row and Column throw the
    ''' Err029 resource message.
    ''' </summary>
    Friend Sub Add(ByVal firstIndex As Integer, ByVal counts As Integer, _
                ByVal cellTypeA As CellKind)

        Dim listA() As Long = Nothing
        Dim newKey As Long
        Dim rowIndex As Integer
        Dim colIndex As Integer
        Dim moveNode As RCValue
        Dim searchKey As Long
        Dim moveNodeA As Single

        Select Case cellTypeA
            Case CellKind.Row

                ' The position walk is used when the stored cells outnumber the positions from
                ' firstIndex to the end of the grid. Otherwise only the stored keys are visited.
                If Me.DictionaryA.Count > (Me.CKG.DicGrid.Rows() - firstIndex) * Me.CKG.DicGrid.Cols - 1 Then
                    'ずらさないと移動する要素の方が多くなる場合
                    For rowIndex = Me.CKG.DicGrid.Rows - 1 To firstIndex + counts Step -1

                        ' Rows are visited from the last one upward, so each source row is read
                        ' before it is overwritten. Example: with 10 rows, firstIndex 3 and counts
                        ' 2, row 9 takes row 7, row 8 takes row 6, and so on until row 5 takes row
                        ' 3. A destination whose source is empty is removed, not left stale.
                        searchKey = Me.CkgKsFunc.KeyInt64(rowIndex - counts, colIndex, CellKind.Row)
                        newKey = Me.CkgKsFunc.KeyInt64(rowIndex, colIndex, CellKind.Row)
                        If Me.DictionaryRC.TryGetValue(searchKey, moveNode) Then
                            Me.DictionaryRC.Item(newKey) = moveNode
                        Else
                            Me.DictionaryRC.Remove(newKey)
                        End If

                        For colIndex = 0 To Me.CKG.DicGrid.Cols - 1
                            searchKey = Me.CkgKsFunc.KeyInt64(rowIndex - counts, colIndex, CellKind.Cell)
                            newKey = Me.CkgKsFunc.KeyInt64(rowIndex, colIndex, CellKind.Cell)
                            If Me.DictionaryA.TryGetValue(searchKey, moveNodeA) Then
                                Me.DictionaryA.Item(newKey) = moveNodeA
                            Else
                                Me.DictionaryA.Remove(newKey)
                            End If
                        Next
                    Next

                    ' The inserted rows (3 and 4 in the example above) are then emptied, because
                    ' they still hold the entries that were copied downward.
                    For rowIndex = firstIndex To firstIndex + counts - 1
                        newKey = Me.CkgKsFunc.KeyInt64(rowIndex, colIndex, CellKind.Row)
                        Me.DictionaryRC.Remove(newKey)

                        For colIndex = 0 To Me.CKG.DicGrid.Cols - 1
                            newKey = Me.CkgKsFunc.KeyInt64(rowIndex, colIndex, CellKind.Cell)
                            Me.DictionaryA.Remove(newKey)
                        Next
                    Next

                Else
                    ' Sparse path. It works on a sorted snapshot of the cell keys, visited from
                    ' the largest key down. Each cell whose row is at or after firstIndex is
                    ' rewritten at row+counts, and the old key is removed.
                    If Me.DictionaryA.Count > 0 Then
                        ReDim listA(Me.DictionaryA.Count() - 1)
                        Me.DictionaryA.Keys.CopyTo(listA, 0)
                        Array.Sort(listA)
                        For i As Integer = listA.GetUpperBound(0) To 0 Step -1
                            Me.CkgKsFunc.FromKeyInt64(listA(i), rowIndex, colIndex)
                            If rowIndex >= firstIndex Then
                                Me.DictionaryA.Item(Me.CkgKsFunc.KeyInt64(rowIndex + counts, colIndex, CellKind.Cell)) = _
                                    Me.DictionaryA.Item(listA(i))
                                Me.DictionaryA.Remove(listA(i))
                            End If
                        Next
                    End If

                    ' Same move for row entries. FromKeyInt64 returns the kind of each key, so
                    ' column entries in the shared dictionary are skipped.
                    If Me.DictionaryRC.Count > 0 Then
                        ReDim listA(Me.DictionaryRC.Count() - 1)
                        Me.DictionaryRC.Keys.CopyTo(listA, 0)
                        Array.Sort(listA)
                        For i As Integer = listA.GetUpperBound(0) To 0 Step -1
                            If Me.CkgKsFunc.FromKeyInt64(listA(i), rowIndex, colIndex) = CellKind.Row Then
                                If rowIndex >= firstIndex Then
                                    Me.DictionaryRC.Item(Me.CkgKsFunc.KeyInt64(rowIndex + counts, colIndex, CellKind.Row)) = _
                                        Me.DictionaryRC.Item(listA(i))
                                    Me.DictionaryRC.Remove(listA(i))
                                End If
                            End If
                        Next
                    End If
                End If

            Case CellKind.Column

                ' Column mirror of the row case. It uses the cells stored against the positions
                ' from firstIndex to the last column.
                If Me.DictionaryA.Count > (Me.CKG.DicGrid.Cols() - firstIndex) * Me.CKG.DicGrid.Rows - 1 Then
                    'ずらさないと移動する要素の方が多くなる場合
                    For colIndex = Me.CKG.DicGrid.Cols - 1 To firstIndex + counts Step -1

                        ' Columns are walked from the last one leftward, each taking the column
                        ' `counts` to its left, for the same read-before-overwrite reason as the
                        ' row case.
                        searchKey = Me.CkgKsFunc.KeyInt64(rowIndex, colIndex - counts, CellKind.Column)
                        newKey = Me.CkgKsFunc.KeyInt64(rowIndex, colIndex, CellKind.Column)
                        If Me.DictionaryRC.TryGetValue(searchKey, moveNode) Then
                            Me.DictionaryRC.Item(newKey) = moveNode
                        Else
                            Me.DictionaryRC.Remove(newKey)
                        End If

                        For rowIndex = 0 To Me.CKG.DicGrid.Rows - 1
                            searchKey = Me.CkgKsFunc.KeyInt64(rowIndex, colIndex - counts, CellKind.Cell)
                            newKey = Me.CkgKsFunc.KeyInt64(rowIndex, colIndex, CellKind.Cell)
                            If Me.DictionaryA.TryGetValue(searchKey, moveNodeA) Then
                                Me.DictionaryA.Item(newKey) = moveNodeA
                            Else
                                Me.DictionaryA.Remove(newKey)
                            End If
                        Next
                    Next

                    ' The inserted columns are emptied after the shift, because they still hold
                    ' copies of the shifted entries.
                    For colIndex = firstIndex To firstIndex + counts - 1
                        newKey = Me.CkgKsFunc.KeyInt64(rowIndex, colIndex, CellKind.Column)
                        Me.DictionaryRC.Remove(newKey)

                        For rowIndex = 0 To Me.CKG.DicGrid.Rows - 1
                            newKey = Me.CkgKsFunc.KeyInt64(rowIndex, colIndex, CellKind.Cell)
                            Me.DictionaryA.Remove(newKey)
                        Next
                    Next

                Else
                    ' Sparse path for columns. Cells at or right of firstIndex move to col+counts,
                    ' visited from the largest sorted key down.
                    If Me.DictionaryA.Count > 0 Then
                        ReDim listA(Me.DictionaryA.Count() - 1)
                        Me.DictionaryA.Keys.CopyTo(listA, 0)
                        Array.Sort(listA)
                        For i As Integer = listA.GetUpperBound(0) To 0 Step -1
                            Me.CkgKsFunc.FromKeyInt64(listA(i), rowIndex, colIndex)
                            If colIndex >= firstIndex Then
                                Me.DictionaryA.Item(Me.CkgKsFunc.KeyInt64(rowIndex, colIndex + counts, CellKind.Cell)) = _
                                    Me.DictionaryA.Item(listA(i))
                                Me.DictionaryA.Remove(listA(i))
                            End If
                        Next
                    End If

                    ' Moves only column entries, recognised by the kind FromKeyInt64 returns. Row
                    ' entries stay where they are.
                    If Me.DictionaryRC.Count > 0 Then
                        ReDim listA(Me.DictionaryRC.Count() - 1)
                        Me.DictionaryRC.Keys.CopyTo(listA, 0)
                        Array.Sort(listA)
                        For i As Integer = listA.GetUpperBound(0) To 0 Step -1
                            If Me.CkgKsFunc.FromKeyInt64(listA(i), rowIndex, colIndex) = CellKind.Column Then
                                If colIndex >= firstIndex Then
                                    Me.DictionaryRC.Item(Me.CkgKsFunc.KeyInt64(rowIndex, colIndex + counts, CellKind.Column)) = _
                                        Me.DictionaryRC.Item(listA(i))
                                    Me.DictionaryRC.Remove(listA(i))
                                End If
                            End If
                        Next
                    End If
                End If

            Case Else
                Throw New InvalidOperationException(Me.CKG.ResMan.GetString("Err029"))

        End Select

    End Sub

    ''' <summary>
    ''' Drops the inclusive band firstIndex..lastIndex of rows or columns and moves later entries
    ''' back by its width, lastIndex-firstIndex+1. Kinds other than Row and Column throw the Err029
    ''' resource message.
    ''' </summary>
    Friend Sub Remove(ByVal firstIndex As Integer, ByVal lastIndex As Integer, _
                        ByVal cellTypeA As CellKind)

        Dim listA() As Long = Nothing
        Dim newKey As Long
        Dim rowIndex As Integer
        Dim colIndex As Integer
        Dim moveNode As RCValue
        Dim searchKey As Long
        Dim moveNodeA As Single

        Select Case cellTypeA
            Case CellKind.Row
                ' The position walk runs in ascending order so that each destination is written
                ' only after its own contents have moved further up. Example: with 10 rows,
                ' removing rows 2 to 4 gives a width of 3. Rows 5 to 9 are copied to rows 2 to 6,
                ' and rows 7 to 9 are then cleared.
                If Me.DictionaryA.Count > (Me.CKG.DicGrid.Rows() - lastIndex - 1) * Me.CKG.DicGrid.Cols - 1 Then
                    'ずらさないと移動する要素の方が多くなる場合
                    For rowIndex = lastIndex + 1 To Me.CKG.DicGrid.Rows - 1
                        searchKey = Me.CkgKsFunc.KeyInt64(rowIndex, colIndex, CellKind.Row)
                        newKey = Me.CkgKsFunc.KeyInt64(rowIndex - (lastIndex - firstIndex + 1), colIndex, CellKind.Row)
                        If Me.DictionaryRC.TryGetValue(searchKey, moveNode) Then
                            Me.DictionaryRC.Item(newKey) = moveNode
                        Else
                            Me.DictionaryRC.Remove(newKey)
                        End If

                        For colIndex = 0 To Me.CKG.DicGrid.Cols - 1
                            searchKey = Me.CkgKsFunc.KeyInt64(rowIndex, colIndex, CellKind.Cell)
                            newKey = Me.CkgKsFunc.KeyInt64(rowIndex - (lastIndex - firstIndex + 1), colIndex, CellKind.Cell)
                            If Me.DictionaryA.TryGetValue(searchKey, moveNodeA) Then
                                Me.DictionaryA.Item(newKey) = moveNodeA
                            Else
                                Me.DictionaryA.Remove(newKey)
                            End If
                        Next
                    Next
                    ' Rows left vacant at the end by the shift are emptied.
                    For rowIndex = Me.CKG.DicGrid.Rows - (lastIndex - firstIndex + 1) To Me.CKG.DicGrid.Rows - 1
                        Me.DictionaryRC.Remove(Me.CkgKsFunc.KeyInt64(rowIndex, -1, CellKind.Row))
                        For colIndex = 0 To Me.CKG.DicGrid.Cols - 1
                            Me.DictionaryA.Remove(Me.CkgKsFunc.KeyInt64(rowIndex, colIndex, CellKind.Cell))
                        Next
                    Next
                Else
                    ' Sparse path. It walks the sorted cell keys from smallest to largest. Cells
                    ' inside the band are removed, and cells after it are rewritten at row-width.
                    If Me.DictionaryA.Count > 0 Then
                        ReDim listA(Me.DictionaryA.Count() - 1)
                        Me.DictionaryA.Keys.CopyTo(listA, 0)
                        Array.Sort(listA)
                        For i As Integer = 0 To listA.GetUpperBound(0)
                            Me.CkgKsFunc.FromKeyInt64(listA(i), rowIndex, colIndex)
                            If rowIndex >= firstIndex And rowIndex <= lastIndex Then
                                Me.DictionaryA.Remove(listA(i))
                            ElseIf rowIndex > lastIndex Then
                                Me.DictionaryA.Item(Me.CkgKsFunc.KeyInt64(rowIndex - (lastIndex - firstIndex + 1), colIndex, CellKind.Cell)) = _
                                    Me.DictionaryA.Item(listA(i))
                                Me.DictionaryA.Remove(listA(i))
                            End If
                        Next
                    End If

                    ' Same handling for row entries, again filtering the shared dictionary by the
                    ' kind returned from FromKeyInt64.
                    If Me.DictionaryRC.Count > 0 Then
                        ReDim listA(Me.DictionaryRC.Count() - 1)
                        Me.DictionaryRC.Keys.CopyTo(listA, 0)
                        Array.Sort(listA)
                        For i As Integer = 0 To listA.GetUpperBound(0)
                            If Me.CkgKsFunc.FromKeyInt64(listA(i), rowIndex, colIndex) = CellKind.Row Then
                                If rowIndex >= firstIndex And rowIndex <= lastIndex Then
                                    Me.DictionaryRC.Remove(listA(i))
                                ElseIf rowIndex > lastIndex Then
                                    Me.DictionaryRC.Item(Me.CkgKsFunc.KeyInt64(rowIndex - (lastIndex - firstIndex + 1), colIndex, CellKind.Row)) = _
                                        Me.DictionaryRC.Item(listA(i))
                                    Me.DictionaryRC.Remove(listA(i))
                                End If
                            End If
                        Next
                    End If
                End If

            Case CellKind.Column
                ' Column version of the removal. Columns after lastIndex are copied leftward by
                ' the band width, then the trailing columns are emptied.
                If Me.DictionaryA.Count > (Me.CKG.DicGrid.Cols() - firstIndex) * Me.CKG.DicGrid.Rows - 1 Then
                    'ずらさないと移動する要素の方が多くなる場合
                    For colIndex = lastIndex + 1 To Me.CKG.DicGrid.Cols - 1
                        searchKey = Me.CkgKsFunc.KeyInt64(rowIndex, colIndex, CellKind.Column)
                        newKey = Me.CkgKsFunc.KeyInt64(rowIndex, colIndex - (lastIndex - firstIndex + 1), CellKind.Column)
                        If Me.DictionaryRC.TryGetValue(searchKey, moveNode) Then
                            Me.DictionaryRC.Item(newKey) = moveNode
                        Else
                            Me.DictionaryRC.Remove(newKey)
                        End If

                        For rowIndex = 0 To Me.CKG.DicGrid.Rows - 1
                            searchKey = Me.CkgKsFunc.KeyInt64(rowIndex, colIndex, CellKind.Cell)
                            newKey = Me.CkgKsFunc.KeyInt64(rowIndex, colIndex - (lastIndex - firstIndex + 1), CellKind.Cell)
                            If Me.DictionaryA.TryGetValue(searchKey, moveNodeA) Then
                                Me.DictionaryA.Item(newKey) = moveNodeA
                            Else
                                Me.DictionaryA.Remove(newKey)
                            End If
                        Next
                    Next
                    ' Columns left vacant at the end by the shift are emptied.
                    For colIndex = Me.CKG.DicGrid.Cols - (lastIndex - firstIndex + 1) To Me.CKG.DicGrid.Cols - 1
                        Me.DictionaryRC.Remove(Me.CkgKsFunc.KeyInt64(-1, colIndex, CellKind.Column))
                        For rowIndex = 0 To Me.CKG.DicGrid.Rows - 1
                            Me.DictionaryA.Remove(Me.CkgKsFunc.KeyInt64(rowIndex, colIndex, CellKind.Cell))
                        Next
                    Next
                Else
                    ' Sparse path for columns. Cells inside the band are removed, and those after
                    ' it move left by the band width, in ascending key order.
                    If Me.DictionaryA.Count > 0 Then
                        ReDim listA(Me.DictionaryA.Count() - 1)
                        Me.DictionaryA.Keys.CopyTo(listA, 0)
                        Array.Sort(listA)
                        For i As Integer = 0 To listA.GetUpperBound(0)
                            Me.CkgKsFunc.FromKeyInt64(listA(i), rowIndex, colIndex)
                            If colIndex >= firstIndex And colIndex <= lastIndex Then
                                Me.DictionaryA.Remove(listA(i))
                            ElseIf colIndex > lastIndex Then
                                Me.DictionaryA.Item(Me.CkgKsFunc.KeyInt64(rowIndex, colIndex - (lastIndex - firstIndex + 1), CellKind.Cell)) = _
                                    Me.DictionaryA.Item(listA(i))
                                Me.DictionaryA.Remove(listA(i))
                            End If
                        Next
                    End If

                    ' Moves or removes only column entries. Row entries in the same dictionary are
                    ' skipped.
                    If Me.DictionaryRC.Count > 0 Then
                        ReDim listA(Me.DictionaryRC.Count() - 1)
                        Me.DictionaryRC.Keys.CopyTo(listA, 0)
                        Array.Sort(listA)
                        For i As Integer = 0 To listA.GetUpperBound(0)
                            If Me.CkgKsFunc.FromKeyInt64(listA(i), rowIndex, colIndex) = CellKind.Column Then
                                If colIndex >= firstIndex And colIndex <= lastIndex Then
                                    Me.DictionaryRC.Remove(listA(i))
                                ElseIf colIndex > lastIndex Then
                                    Me.DictionaryRC.Item(Me.CkgKsFunc.KeyInt64(rowIndex, colIndex - (lastIndex - firstIndex + 1), CellKind.Column)) = _
                                        Me.DictionaryRC.Item(listA(i))
                                    Me.DictionaryRC.Remove(listA(i))
                                End If
                            End If
                        Next
                    End If
                End If

            Case Else
                Throw New InvalidOperationException(Me.CKG.ResMan.GetString("Err029"))

        End Select

    End Sub

#End Region

#Region " コンストラクタ "

    ''' <summary>
    ''' bitFlg selects which bit this instance owns. 2 ^ bitFlg is computed as a Double and
    ''' converted with CLng, so bitFlg 3 gives a mask of 8.
    ''' </summary>
    Friend Sub New(ByVal RaltaLiaA As RaltaLia, ByVal bitFlg As Integer, _
                   Optional ByVal framePosition As FramePosition = FramePosition.NotFrame)

        Me.CKG = RaltaLiaA
        Me.CkgKsFunc = RaltaLiaA.ZenneRen
        Me.BitFlgA = CLng(2 ^ bitFlg)
        Me.FramePosA = framePosition

    End Sub

#End Region

End Class
End Namespace
