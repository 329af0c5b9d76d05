' Stores fonts for a grid in three layers: per-cell fonts in DictionaryA, per-row and per-column
' fonts with a priority number in DictionaryRC, and one template font used when neither layer has
' an entry. GetValue resolves a cell by checking its own entry, then the higher-priority of its
' row and column entries, then the template. Edit and the Delete overloads change these layers and
' keep the owning grid's bit flags in step through CKG.DicGrid, using this instance's single-bit
' mask. Add and Remove renumber stored keys when rows or columns are inserted or deleted, so the
' fonts move with the data they belong to.
Namespace Infrastructure
Friend Class DictFont

#Region "フィールド"

    ''' <summary>
    ''' Owning grid object, used for its DicGrid size and flags, the priority sequence, the delete
    ''' ratio and error resources.
    ''' </summary>
    Private CKG As RaltaLia
    ''' <summary>
    ''' Key helper that builds and parses the Int64 keys used by both dictionaries.
    ''' </summary>
    Private CkgKsFunc As ZenneRen
    Private DictionaryA As New Dictionary(Of Long, System.Drawing.Font) 'An DictionaryCollection, Key is the same as DicGrid
    ''' <summary>
    ''' Row and column entries share this dictionary, each paired with the priority order it was
    ''' given when edited.
    ''' </summary>
    Private DictionaryRC As New Dictionary(Of Long, RCValue)
    ''' <summary>
    ''' Single-bit mask identifying this font store in the grid's per-key flags, computed once in
    ''' the constructor.
    ''' </summary>
    Private BitFlgA As Long
    ''' <summary>
    ''' Fallback font returned by GetValue whenever no cell, row or column entry applies; set
    ''' through Edit with CellKind.DefaultCell.
    ''' </summary>
    Private TemplateVal As System.Drawing.Font = Nothing
    Private FramePosA As FramePosition

#End Region '"フィールド"

#Region "プロパティ"
    Friend ReadOnly Property BitFlg() As Long
        Get
            Return BitFlgA
        End Get
    End Property

#End Region 'プロパティ

#Region "メソッド"

    ''' <summary>
    ''' Looks only at the row layer; when no row entry exists it returns False and leaves value and
    ''' priorityOrder as the caller passed them.
    ''' </summary>
    Friend Function TryGetRowValue(ByVal row As Integer, ByRef value As System.Drawing.Font, ByRef priorityOrder As Integer) As Boolean
        Dim VSt As New RCValue
        If DictionaryRC.TryGetValue(CkgKsFunc.KeyInt64(row, -1, CellKind.Row), VSt) Then
            value = VSt.Value
            priorityOrder = VSt.PriorityOrder
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Column counterpart of TryGetRowValue, building the key with row -1 and CellKind.Column.
    ''' </summary>
    Friend Function TryGetColValue(ByVal Col As Integer, ByRef value As System.Drawing.Font, ByRef priorityOrder As Integer) As Boolean
        Dim VSt As New RCValue
        If DictionaryRC.TryGetValue(CkgKsFunc.KeyInt64(-1, Col, CellKind.Column), VSt) Then
            value = VSt.Value
            priorityOrder = VSt.PriorityOrder
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Reads only the cell layer, with no fallback to row, column or template, unlike GetValue.
    ''' </summary>
    Friend Function TryGetCellValue(ByVal row As Integer, ByVal col As Integer, ByRef value As System.Drawing.Font) As Boolean
        Return DictionaryA.TryGetValue(CkgKsFunc.KeyInt64(row, col, CellKind.Cell), value)
    End Function

    ''' <summary>
    ''' Resolves the font that applies to a position of the given kind, falling back to TemplateVal
    ''' when the requested layer has nothing.
    ''' </summary>
    Friend Function GetValue(ByVal row As Integer, ByVal col As Integer, ByVal cellTypeA As CellKind) As System.Drawing.Font
        Select Case cellTypeA
            Case CellKind.Column, CellKind.Row
                Dim VSt As New RCValue
                If DictionaryRC.TryGetValue(CkgKsFunc.KeyInt64(row, col, cellTypeA), VSt) Then
                    Return VSt.Value
                Else
                    Return TemplateVal
                End If
            Case CellKind.Cell
                Dim SngVal As System.Drawing.Font = Nothing
                If DictionaryA.TryGetValue(CkgKsFunc.KeyInt64(row, col, cellTypeA), SngVal) Then
                    Return SngVal
                Else
                    'Between keys of rows and columns, to get recently in priority
                    Dim RowVSt As New RCValue
                    Dim ColVSt As New RCValue
                    ' RCValue is a structure, so a failed lookup leaves a default copy whose
                    ' PriorityOrder of 0 must be forced to -1; otherwise a missing row would tie
                    ' with, or beat, a real column entry of priority 0.
                    If DictionaryRC.TryGetValue(CkgKsFunc.KeyInt64(row, col, CellKind.Row), RowVSt) = False Then
                        RowVSt.PriorityOrder = -1
                    End If
                    If DictionaryRC.TryGetValue(CkgKsFunc.KeyInt64(row, col, CellKind.Column), ColVSt) = False Then
                        ColVSt.PriorityOrder = -1
                    End If

                    ' Example: row entry with priority 5 and column entry with priority 7 gives
                    ' the column's font; if only the row exists, 5 beats -1 and the row's font is
                    ' returned; equal priorities, including both missing, fall through to the
                    ' template.
                    If RowVSt.PriorityOrder > ColVSt.PriorityOrder Then
                        Return RowVSt.Value
                    ElseIf ColVSt.PriorityOrder > RowVSt.PriorityOrder Then
                        Return ColVSt.Value
                    End If
                    Return TemplateVal
                End If
            Case CellKind.DefaultCell
                Return TemplateVal
        End Select
        Return TemplateVal
    End Function 'GetValue

    ''' <summary>
    ''' Sets the font for one layer; for cells and rows or columns it also sets this store's bit in
    ''' the grid flags for the edited key.
    ''' </summary>
    Friend Sub Edit(ByVal row As Integer, ByVal col As Integer, ByVal cellTypeA As CellKind, ByVal newValue As System.Drawing.Font)
        Dim VKey As Long
        Select Case cellTypeA
            Case CellKind.Column, CellKind.Row
                Dim RCSt As New RCValue
                VKey = CkgKsFunc.KeyInt64(row, col, cellTypeA)
                ' Each row or column edit takes a fresh number from the grid's sequence, and
                ' GetValue later prefers whichever of a cell's row and column has the larger
                ' number.
                RCSt.PriorityOrder = CKG.SeqPriorityOrder()
                RCSt.Value = newValue
                DictionaryRC.Item(VKey) = RCSt
                CKG.DicGrid.EditBitFLG(VKey, cellTypeA, BitFlgA)
                ' After a row or column font is set, existing cell fonts along it are deleted so
                ' the new row or column value shows through in GetValue; this is skipped while the
                ' grid has no rows or columns.
                If CKG.DicGrid.Cols > 0 AndAlso CKG.DicGrid.Rows > 0 Then
                    If cellTypeA = CellKind.Row Then
                        ' Clears cells in this row from column 0 through Cols inclusive, because
                        ' the range Delete loops with To.
                        Delete(row, 0, row, CKG.DicGrid.Cols, CellKind.Cell)
                    ElseIf cellTypeA = CellKind.Column Then
                        Delete(0, col, CKG.DicGrid.Rows, col, CellKind.Cell)
                    End If
                End If
            Case CellKind.Cell
                VKey = CkgKsFunc.KeyInt64(row, col, cellTypeA)
                DictionaryA.Item(VKey) = newValue
                CKG.DicGrid.EditBitFLG(VKey, cellTypeA, BitFlgA)
            ' The template is not keyed, so no grid flag is touched here.
            Case CellKind.DefaultCell
                TemplateVal = newValue
        End Select
    End Sub 'Edit

    ''' <summary>
    ''' Chooses the dictionary purely by key size: keys at or above 1000000000000000000 are treated
    ''' as row or column keys, all smaller ones as cell keys.
    ''' </summary>
    Friend Sub DelByDicIndex(ByVal key As Long)
        If key >= 1000000000000000000L Then
            'row & column
            DictionaryRC.Remove(key)
        Else 'cell
            DictionaryA.Remove(key)
        End If
    End Sub

    ''' <summary>
    ''' Removes the entry and clears this store's bit for that key in the grid, keeping the two in
    ''' step; callers with a key already built use this overload.
    ''' </summary>
    Private Sub Delete(ByVal key As Long, ByVal cellTypeA As CellKind)
        DelByDicIndex(key)
        CKG.DicGrid.DeleteBitFLG(key, cellTypeA, BitFlgA)
    End Sub 'Delete

    ''' <summary>
    ''' Builds the key from coordinates and kind, then deletes it together with its flag bit.
    ''' </summary>
    Friend Sub Delete(ByVal row As Integer, ByVal col As Integer, ByVal cellTypeA As CellKind)
        Delete(CkgKsFunc.KeyInt64(row, col, cellTypeA), cellTypeA)
    End Sub 'Delete

    ''' <summary>
    ''' Deletes every entry of the given kind inside the rectangle row1..row2 by col1..col2, bounds
    ''' inclusive.
    ''' </summary>
    Friend Sub Delete(ByVal row1 As Integer, ByVal col1 As Integer, ByVal row2 As Integer, ByVal col2 As Integer, ByVal cellTypeA As CellKind)
        Dim VKeys(-1) As Long
        Dim LngCols As Integer, LngRows As Integer
        Select Case cellTypeA
            Case CellKind.Column
                ' For columns only the column coordinates matter, so the row range collapses to
                ' the single value -1 and the loop below visits each column once.
                row1 = -1 : row2 = -1
            Case CellKind.Row
                ' For rows the column range collapses to -1 so each row in row1..row2 is visited
                ' once.
                col1 = -1 : col2 = -1
            Case CellKind.DefaultCell
                ' LngRows and LngCols are still 0 here, so this deletes the single key built from
                ' (0, 0) with CellKind.DefaultCell and stops.
                Delete(LngRows, LngCols, cellTypeA)
                Exit Sub
        End Select

        'Selected Area is Narrow or Dictionary is Big
        If cellTypeA <> CellKind.Cell OrElse (DictionaryA.Count * CKG.DeleteRatio) < ((row2 - row1) * (col2 - col1)) Then
            For LngRows = row1 To row2
                For LngCols = col1 To col2
                    Delete(LngRows, LngCols, cellTypeA)
                Next LngCols
            Next LngRows
        Else
            ' The keys are copied into an array first because entries are removed from DictionaryA
            ' inside the loop, which a live key enumeration would not allow.
            ReDim VKeys(DictionaryA.Count)
            DictionaryA.Keys.CopyTo(VKeys, 0)
            For LngRows = 0 To VKeys.GetUpperBound(0)
                ' Each stored key is tested against the rectangle by the key helper, and only
                ' matching keys are deleted with their flag bits.
                If CkgKsFunc.IsInKeyInt64(VKeys(LngRows), row1, col1, row2, col2, cellTypeA, -1, -1) Then
                    Delete(VKeys(LngRows), cellTypeA)
                End If
            Next LngRows
        End If

    End Sub 'Delete

    Private Sub Clear()
        DictionaryA.Clear()
    End Sub 'Clear

    ''' <summary>
    ''' Shifts stored fonts when counts rows or columns are inserted at firstIndex, moving entries
    ''' at or after firstIndex by counts and leaving the inserted positions empty; only Row and
    ''' Column are accepted.
    ''' </summary>
    Friend Sub Add(ByVal firstIndex As Integer, ByVal counts As Integer, ByVal cellTypeA As CellKind)
        Dim LngKey2 As Long, VLngChange As Long
        Dim IntCol As Integer, IntIdx As Integer, IntRow As Integer
        Dim SngVal As System.Drawing.Font = Nothing
        Dim VSt As New RCValue
        Dim VKeys() As Long = Nothing
        Select Case cellTypeA
            Case CellKind.Row
                ' Dense path: when the cell dictionary holds more entries than there are cells
                ' from firstIndex down, every position is walked instead of only the stored keys.
                If DictionaryA.Count > ((CKG.DicGrid.Rows - firstIndex) * CKG.DicGrid.Cols - 1) Then
                    ' Walks from the last row upward so each source row (IntRow - counts) is read
                    ' before anything writes over it; example: inserting 2 rows at 3 in a 10-row
                    ' grid copies row 7 to 9, then 6 to 8, down to row 3 to 5.
                    For IntRow = CKG.DicGrid.Rows - 1 To firstIndex + counts Step -1
                        LngKey2 = CkgKsFunc.KeyInt64(IntRow - counts, IntCol, CellKind.Row)
                        VLngChange = CkgKsFunc.KeyInt64(IntRow, IntCol, CellKind.Row)
                        If DictionaryRC.TryGetValue(LngKey2, VSt) Then
                            DictionaryRC(VLngChange) = VSt
                        Else
                            ' A missing source means the target must end up empty, so any stale
                            ' entry there is removed rather than left behind.
                            DictionaryRC.Remove(VLngChange)
                        End If
                        For IntCol = 0 To CKG.DicGrid.Cols - 1
                            LngKey2 = CkgKsFunc.KeyInt64(IntRow - counts, IntCol, CellKind.Cell)
                            VLngChange = CkgKsFunc.KeyInt64(IntRow, IntCol, CellKind.Cell)
                            If DictionaryA.TryGetValue(LngKey2, SngVal) Then
                                DictionaryA(VLngChange) = SngVal
                            Else
                                DictionaryA.Remove(VLngChange)
                            End If
                        Next IntCol
                    Next IntRow
                    ' The inserted rows firstIndex..firstIndex+counts-1 still hold their old
                    ' entries after the copy, so both their row entries and their cells are
                    ' cleared.
                    For IntRow = firstIndex To firstIndex + counts - 1
                        VLngChange = CkgKsFunc.KeyInt64(IntRow, IntCol, CellKind.Row)
                        DictionaryRC.Remove(VLngChange)
                        For IntCol = 0 To CKG.DicGrid.Cols - 1
                            VLngChange = CkgKsFunc.KeyInt64(IntRow, IntCol, CellKind.Cell)
                            DictionaryA.Remove(VLngChange)
                        Next IntCol
                    Next IntRow
                Else
                    ' Sparse path: only keys that exist are moved, each to the same column at row
                    ' + counts.
                    If DictionaryA.Count > 0 Then
                        ReDim VKeys(DictionaryA.Count - 1)
                        DictionaryA.Keys.CopyTo(VKeys, 0)
                        Array.Sort(VKeys)
                        ' Walking from the largest key down means, when larger keys belong to
                        ' later rows, a moved entry never lands on a key that has not yet been
                        ' moved itself.
                        For IntIdx = VKeys.GetUpperBound(0) To 0 Step -1 '降順
                            CkgKsFunc.FromKeyInt64(VKeys(IntIdx), IntRow, IntCol)
                            If IntRow >= firstIndex Then
                                DictionaryA(CkgKsFunc.KeyInt64(IntRow + counts, IntCol, CellKind.Cell)) = DictionaryA(VKeys(IntIdx))
                                ' Every key with a row at or after firstIndex is removed once its
                                ' copy is written, so the inserted rows end up with no cell
                                ' entries without a separate clearing pass.
                                DictionaryA.Remove(VKeys(IntIdx))
                            End If
                        Next IntIdx
                    End If
                    If DictionaryRC.Count > 0 Then
                        ReDim VKeys(DictionaryRC.Count - 1)
                        DictionaryRC.Keys.CopyTo(VKeys, 0)
                        Array.Sort(VKeys)
                        For IntIdx = VKeys.GetUpperBound(0) To 0 Step -1 '降順
                            ' Only row entries shift; column entries in the same dictionary keep
                            ' their keys, since inserting rows does not renumber columns.
                            If CkgKsFunc.FromKeyInt64(VKeys(IntIdx), IntRow, IntCol) = CellKind.Row Then
                                If IntRow >= firstIndex Then
                                    DictionaryRC(CkgKsFunc.KeyInt64(IntRow + counts, IntCol, CellKind.Row)) = DictionaryRC(VKeys(IntIdx))
                                    DictionaryRC.Remove(VKeys(IntIdx))
                                End If
                            End If
                        Next IntIdx
                    End If
                End If
            Case CellKind.Column
                ' Column counterpart of the dense test above, using the cells from firstIndex
                ' rightward.
                If DictionaryA.Count > ((CKG.DicGrid.Cols - firstIndex) * CKG.DicGrid.Rows - 1) Then
                    ' Walks from the last column leftward for the same reason as the row case:
                    ' each source column is read before it can be overwritten.
                    For IntCol = CKG.DicGrid.Cols - 1 To firstIndex + counts Step -1
                        LngKey2 = CkgKsFunc.KeyInt64(IntRow, IntCol - counts, CellKind.Column)
                        VLngChange = CkgKsFunc.KeyInt64(IntRow, IntCol, CellKind.Column)
                        If DictionaryRC.TryGetValue(LngKey2, VSt) Then
                            DictionaryRC(VLngChange) = VSt
                        Else
                            DictionaryRC.Remove(VLngChange)
                        End If
                        For IntRow = 0 To CKG.DicGrid.Rows - 1
                            LngKey2 = CkgKsFunc.KeyInt64(IntRow, IntCol - counts, CellKind.Cell)
                            VLngChange = CkgKsFunc.KeyInt64(IntRow, IntCol, CellKind.Cell)
                            If DictionaryA.TryGetValue(LngKey2, SngVal) Then
                                DictionaryA(VLngChange) = SngVal
                            Else
                                DictionaryA.Remove(VLngChange)
                            End If
                        Next IntRow
                    Next IntCol
                    ' Clears the inserted columns' column entries and their cells, which still
                    ' hold the values that were shifted right.
                    For IntCol = firstIndex To firstIndex + counts - 1
                        VLngChange = CkgKsFunc.KeyInt64(IntRow, IntCol, CellKind.Column)
                        DictionaryRC.Remove(VLngChange)
                        For IntRow = 0 To CKG.DicGrid.Rows - 1
                            VLngChange = CkgKsFunc.KeyInt64(IntRow, IntCol, CellKind.Cell)
                            DictionaryA.Remove(VLngChange)
                        Next IntRow
                    Next IntCol
                Else
                    If DictionaryA.Count > 0 Then
                        ReDim VKeys(DictionaryA.Count - 1)
                        DictionaryA.Keys.CopyTo(VKeys, 0)
                        Array.Sort(VKeys)
                        ' Largest key first, as in the row case, so a shifted column entry does
                        ' not overwrite one still waiting to move.
                        For IntIdx = VKeys.GetUpperBound(0) To 0 Step -1 '降順
                            CkgKsFunc.FromKeyInt64(VKeys(IntIdx), IntRow, IntCol)
                            If IntCol >= firstIndex Then
                                DictionaryA(CkgKsFunc.KeyInt64(IntRow, IntCol + counts, CellKind.Cell)) = DictionaryA(VKeys(IntIdx))
                                DictionaryA.Remove(VKeys(IntIdx))
                            End If
                        Next IntIdx
                    End If
                    If DictionaryRC.Count > 0 Then
                        ReDim VKeys(DictionaryRC.Count - 1)
                        DictionaryRC.Keys.CopyTo(VKeys, 0)
                        Array.Sort(VKeys)
                        For IntIdx = VKeys.GetUpperBound(0) To 0 Step -1 '降順
                            ' Only column entries move; row entries are left as they are.
                            If CkgKsFunc.FromKeyInt64(VKeys(IntIdx), IntRow, IntCol) = CellKind.Column Then
                                If IntCol >= firstIndex Then
                                    DictionaryRC(CkgKsFunc.KeyInt64(IntRow, IntCol + counts, CellKind.Column)) = DictionaryRC(VKeys(IntIdx))
                                    DictionaryRC.Remove(VKeys(IntIdx))
                                End If
                            End If
                        Next IntIdx
                    End If
                End If
            Case Else
                ' Any kind other than Row or Column is rejected with a message from the grid's
                ' resources.
                Throw New InvalidOperationException(CKG.ResMan.GetString("Err029"))
        End Select
    End Sub 'Add

    ''' <summary>
    ''' Shifts stored fonts when rows or columns firstIndex..lastIndex inclusive are deleted, moving
    ''' later entries back by lastIndex - firstIndex + 1; only Row and Column are accepted.
    ''' </summary>
    Friend Sub Remove(ByVal firstIndex As Integer, ByVal lastIndex As Integer, ByVal cellTypeA As CellKind)
        Dim LngKey2 As Long, VLngChange As Long
        Dim IntCol As Integer, IntIdx As Integer, IntRow As Integer
        Dim SngVal As System.Drawing.Font = Nothing
        Dim VSt As New RCValue
        Dim VKeys() As Long = Nothing
        Select Case cellTypeA
            Case CellKind.Row
                ' Dense path when the cell dictionary holds more entries than there are cells
                ' after lastIndex; example: a 10-row, 5-column grid with lastIndex 4 compares the
                ' count with 5 * 5 - 1 = 24.
                If DictionaryA.Count > (CKG.DicGrid.Rows - lastIndex - 1) * CKG.DicGrid.Cols - 1 Then
                    ' Walks forward from the first surviving row, which is safe because every
                    ' target row is above its source; example: removing rows 2..4 shifts by 3, so
                    ' row 5 goes to 2 and row 9 to 6.
                    For IntRow = lastIndex + 1 To CKG.DicGrid.Rows - 1
                        LngKey2 = CkgKsFunc.KeyInt64(IntRow, IntCol, CellKind.Row)
                        VLngChange = CkgKsFunc.KeyInt64(IntRow - (lastIndex - firstIndex + 1), IntCol, CellKind.Row)
                        If DictionaryRC.TryGetValue(LngKey2, VSt) Then
                            DictionaryRC(VLngChange) = VSt
                        Else
                            ' An empty source clears the target, so the removed rows' old entries
                            ' do not survive under the shifted numbering.
                            DictionaryRC.Remove(VLngChange)
                        End If
                        For IntCol = 0 To CKG.DicGrid.Cols - 1
                            LngKey2 = CkgKsFunc.KeyInt64(IntRow, IntCol, CellKind.Cell)
                            VLngChange = CkgKsFunc.KeyInt64(IntRow - (lastIndex - firstIndex + 1), IntCol, CellKind.Cell)
                            If DictionaryA.TryGetValue(LngKey2, SngVal) Then
                                DictionaryA(VLngChange) = SngVal
                            Else
                                DictionaryA.Remove(VLngChange)
                            End If
                        Next IntCol
                    Next IntRow
                Else
                    ' Sparse path: each stored key is either dropped, when its row falls in the
                    ' removed range, or moved up by the removed count.
                    If DictionaryA.Count > 0 Then
                        ReDim VKeys(DictionaryA.Count - 1)
                        DictionaryA.Keys.CopyTo(VKeys, 0)
                        Array.Sort(VKeys)
                        ' Smallest key first, the mirror of Add, so that when smaller keys belong
                        ' to earlier rows a moved entry only lands on a key already handled.
                        For IntIdx = 0 To VKeys.GetUpperBound(0)
                            CkgKsFunc.FromKeyInt64(VKeys(IntIdx), IntRow, IntCol)
                            If IntRow >= firstIndex And IntRow <= lastIndex Then
                                DictionaryA.Remove(VKeys(IntIdx))
                            ElseIf IntRow > lastIndex Then
                                DictionaryA(CkgKsFunc.KeyInt64(IntRow - (lastIndex - firstIndex + 1), IntCol, CellKind.Cell)) = DictionaryA(VKeys(IntIdx))
                                DictionaryA.Remove(VKeys(IntIdx))
                            End If
                        Next IntIdx
                    End If
                    If DictionaryRC.Count > 0 Then
                        ReDim VKeys(DictionaryRC.Count - 1)
                        DictionaryRC.Keys.CopyTo(VKeys, 0)
                        Array.Sort(VKeys)
                        For IntIdx = 0 To VKeys.GetUpperBound(0)
                            ' Column entries in DictionaryRC are left alone when rows are removed.
                            If CkgKsFunc.FromKeyInt64(VKeys(IntIdx), IntRow, IntCol) = CellKind.Row Then
                                If IntRow >= firstIndex And IntRow <= lastIndex Then
                                    DictionaryRC.Remove(VKeys(IntIdx))
                                ElseIf IntRow > lastIndex Then
                                    DictionaryRC(CkgKsFunc.KeyInt64(IntRow - (lastIndex - firstIndex + 1), IntCol, CellKind.Row)) = DictionaryRC(VKeys(IntIdx))
                                    DictionaryRC.Remove(VKeys(IntIdx))
                                End If
                            End If
                        Next IntIdx
                    End If
                End If
            Case CellKind.Column
                ' Dense path for columns; the threshold here counts cells from firstIndex
                ' rightward.
                If DictionaryA.Count > (CKG.DicGrid.Cols - firstIndex) * CKG.DicGrid.Rows - 1 Then
                    ' Walks left to right, copying each column after lastIndex to its new index
                    ' before later columns are read.
                    For IntCol = lastIndex + 1 To CKG.DicGrid.Cols - 1
                        LngKey2 = CkgKsFunc.KeyInt64(IntRow, IntCol, CellKind.Column)
                        VLngChange = CkgKsFunc.KeyInt64(IntRow, IntCol - (lastIndex - firstIndex + 1), CellKind.Column)
                        If DictionaryRC.TryGetValue(LngKey2, VSt) Then
                            DictionaryRC(VLngChange) = VSt
                        Else
                            DictionaryRC.Remove(VLngChange)
                        End If
                        For IntRow = 0 To CKG.DicGrid.Rows - 1
                            LngKey2 = CkgKsFunc.KeyInt64(IntRow, IntCol, CellKind.Cell)
                            VLngChange = CkgKsFunc.KeyInt64(IntRow, IntCol - (lastIndex - firstIndex + 1), CellKind.Cell)
                            If DictionaryA.TryGetValue(LngKey2, SngVal) Then
                                DictionaryA(VLngChange) = SngVal
                            Else
                                DictionaryA.Remove(VLngChange)
                            End If
                        Next IntRow
                    Next IntCol
                Else
                    If DictionaryA.Count > 0 Then
                        ReDim VKeys(DictionaryA.Count - 1)
                        DictionaryA.Keys.CopyTo(VKeys, 0)
                        Array.Sort(VKeys)
                        ' Ascending order, as in the row case, while dropping cells in the removed
                        ' columns and shifting later ones left.
                        For IntIdx = 0 To VKeys.GetUpperBound(0)
                            CkgKsFunc.FromKeyInt64(VKeys(IntIdx), IntRow, IntCol)
                            If IntCol >= firstIndex And IntCol <= lastIndex Then
                                DictionaryA.Remove(VKeys(IntIdx))
                            ElseIf IntCol > lastIndex Then
                                DictionaryA(CkgKsFunc.KeyInt64(IntRow, IntCol - (lastIndex - firstIndex + 1), CellKind.Cell)) = DictionaryA(VKeys(IntIdx))
                                DictionaryA.Remove(VKeys(IntIdx))
                            End If
                        Next IntIdx
                    End If
                    If DictionaryRC.Count > 0 Then
                        ReDim VKeys(DictionaryRC.Count - 1)
                        DictionaryRC.Keys.CopyTo(VKeys, 0)
                        Array.Sort(VKeys)
                        For IntIdx = 0 To VKeys.GetUpperBound(0)
                            ' Only column entries are renumbered; row entries keep their keys.
                            If CkgKsFunc.FromKeyInt64(VKeys(IntIdx), IntRow, IntCol) = CellKind.Column Then
                                If IntCol >= firstIndex And IntCol <= lastIndex Then
                                    DictionaryRC.Remove(VKeys(IntIdx))
                                ElseIf IntCol > lastIndex Then
                                    DictionaryRC(CkgKsFunc.KeyInt64(IntRow, IntCol - (lastIndex - firstIndex + 1), CellKind.Column)) = DictionaryRC(VKeys(IntIdx))
                                    DictionaryRC.Remove(VKeys(IntIdx))
                                End If
                            End If
                        Next IntIdx
                    End If
                End If
            Case Else
                ' Any kind other than Row or Column is rejected with a message from the grid's
                ' resources.
                Throw New InvalidOperationException(CKG.ResMan.GetString("Err029"))
        End Select
    End Sub 'Remove

#End Region 'メソッド

#Region "コンストラクタ"

    ''' <summary>
    ''' The grid owner and its key helper must be supplied here, since every method reaches them
    ''' through CKG and CkgKsFunc.
    ''' </summary>
    Friend Sub New(ByVal RaltaLiaA As RaltaLia, ByVal bitFlg As Integer, Optional ByVal framePosition As FramePosition = FramePosition.NotFrame)
        CKG = RaltaLiaA
        CkgKsFunc = RaltaLiaA.ZenneRen
        ' bitFlg is a bit position turned into a one-bit mask; example: 5 gives 2^5 = 32, the
        ' value passed to the grid's flag edit and delete calls.
        BitFlgA = CLng(Math.Pow(2, bitFlg))
        FramePosA = framePosition
    End Sub 'New

#End Region '"コンストラクタ"

    '===================================================
    Private Structure RCValue
        Friend Value As System.Drawing.Font
        Friend PriorityOrder As Integer
    End Structure

    '===================================================

End Class 'DictFont
End Namespace
