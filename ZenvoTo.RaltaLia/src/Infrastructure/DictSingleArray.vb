' Keeps the Single-array values of one frame element in two dictionaries: one for single cells,
' and one for whole rows or columns in which each entry carries a priority number. A template
' value serves as the fallback. Keys are built by ZenneRen.KeyInt64 and split back by
' FromKeyInt64. Each Edit of a cell, row or column, and each single-key Delete, also reports the
' key to CKG.DicGrid with this instance's bit flag. GetValue resolves a cell from its own entry
' first, then from whichever of its row or column has the higher priority, then from the template.
' Add and Remove renumber stored entries when rows or columns are inserted or dropped, choosing
' between walking grid positions and walking stored keys by how full the cell dictionary is.
Namespace Infrastructure
    ''' <summary>このクラスは、フレームの1要素を管理します。</summary>
    Friend Class DictSingleArray
        ''' <summary>
        ''' A row or column value paired with the number CKG.SeqPriorityOrder gave when it was
        ''' written; where a row and a column meet, GetValue lets the higher number win.
        ''' </summary>
        Private Structure RCValue
            Friend Value() As Single
            Friend PriorityOrder As Integer
        End Structure

        ''' <summary>
        ''' Owner object that supplies DicGrid, SeqPriorityOrder, DeleteRatio and the resource
        ''' messages used below.
        ''' </summary>
        Private CKG As RaltaLia
        ''' <summary>
        ''' Builds and splits every dictionary key, so lookups only match when keys come from the
        ''' same KeyInt64 call form.
        ''' </summary>
        Private CkgKsFunc As ZenneRen
        ''' <summary>セルの値を格納する辞書</summary>
        Private DictionaryA As New Dictionary(Of Long, Single())
        ''' <summary>行／列の値を格納する辞書</summary>
        Private DictionaryRC As New Dictionary(Of Long, RCValue)
        ''' <summary>フレームを識別するためのビットフラグ</summary>
        Private BitFlgA As Long
        ''' <summary>
        ''' A single set bit, 2 raised to the constructor's bitFlg, that this instance hands to
        ''' DicGrid whenever it reports a key.
        ''' </summary>
        Friend ReadOnly Property BitFlg() As Long
            Get
                Return BitFlgA
            End Get
        End Property
        ''' <summary>
        ''' Fallback value for positions with no own entry and no winning row or column. It is set
        ''' only by Edit with DefaultCell and stays Nothing until then, so GetValue can return
        ''' Nothing.
        ''' </summary>
        Private TemplateVal As Single() = Nothing
        ''' <summary>
        ''' Row keys are built with column -1, the same form the range Delete uses for rows. On
        ''' False, value and priorityOrder are left untouched.
        ''' </summary>
        Friend Function TryGetRowValue(ByVal row As Integer, ByRef value() As Single, ByRef priorityOrder As Integer) As Boolean
            Dim RCOrder As New RCValue
            If DictionaryRC.TryGetValue(CkgKsFunc.KeyInt64(row, -1, CellKind.Row), RCOrder) Then
                value = RCOrder.Value
                priorityOrder = RCOrder.PriorityOrder
                Return True
            Else
                Return False
            End If
        End Function
        ''' <summary>
        ''' Mirror of TryGetRowValue, with row -1 in the key.
        ''' </summary>
        Friend Function TryGetColValue(ByVal Col As Integer, ByRef value() As Single, ByRef priorityOrder As Integer) As Boolean
            Dim RCOrder As New RCValue
            If DictionaryRC.TryGetValue(CkgKsFunc.KeyInt64(-1, Col, CellKind.Column), RCOrder) Then
                value = RCOrder.Value
                priorityOrder = RCOrder.PriorityOrder
                Return True
            Else
                Return False
            End If
        End Function
        ''' <summary>
        ''' Looks only at the cell's own entry; unlike GetValue, it never falls back to a row, a
        ''' column or the template.
        ''' </summary>
        Friend Function TryGetCellValue(ByVal row As Integer, ByVal col As Integer, ByRef value() As Single) As Boolean
            Return DictionaryA.TryGetValue(CkgKsFunc.KeyInt64(row, col, CellKind.Cell), value)
        End Function
        ''' <summary>値を取得します。</summary>
        Friend Function GetValue(ByVal row As Integer, ByVal col As Integer, ByVal cellTypeA As CellKind) As Single()
            Select Case cellTypeA
                Case CellKind.Row, CellKind.Column
                    Dim RCOrder As New RCValue
                    ' The key is built from row and col exactly as passed, so it only hits if Edit
                    ' was called with the same index form.
                    If DictionaryRC.TryGetValue(CkgKsFunc.KeyInt64(row, col, cellTypeA), RCOrder) Then
                        Return RCOrder.Value
                    Else
                        Return TemplateVal
                    End If
                Case CellKind.Cell
                    Dim Val() As Single = Nothing
                    If DictionaryA.TryGetValue(CkgKsFunc.KeyInt64(row, col, cellTypeA), Val) Then
                        Return Val
                    Else
                        ' A missing row or column gets priority -1, so any stored entry with a
                        ' higher number beats it.
                        Dim RowOrder As RCValue = Nothing
                        Dim ColOrder As RCValue = Nothing
                        If Not DictionaryRC.TryGetValue(CkgKsFunc.KeyInt64(row, col, CellKind.Row), RowOrder) Then
                            RowOrder.PriorityOrder = -1
                        End If
                        If Not DictionaryRC.TryGetValue(CkgKsFunc.KeyInt64(row, col, CellKind.Column), ColOrder) Then
                            ColOrder.PriorityOrder = -1
                        End If
                        ' Example: a row written with priority 5 and a column with priority 7 give
                        ' the column's value. With only the row present, 5 beats -1 and the row
                        ' wins. With neither present, -1 equals -1 and the template is returned,
                        ' as it is for any two equal priorities.
                        If RowOrder.PriorityOrder > ColOrder.PriorityOrder Then
                            Return RowOrder.Value
                        ElseIf ColOrder.PriorityOrder > RowOrder.PriorityOrder Then
                            Return ColOrder.Value
                        Else
                            Return TemplateVal
                        End If
                    End If
                ' DefaultCell and any other kind ignore the indexes and return the template.
                Case CellKind.DefaultCell
                    Return TemplateVal
                Case Else
                    Return TemplateVal
            End Select
        End Function
        ''' <summary>値を変更します。</summary>
        Friend Sub Edit(ByVal row As Integer, ByVal col As Integer, ByVal cellTypeA As CellKind, ByVal newValue() As Single)
            Select Case cellTypeA
                Case CellKind.Row, CellKind.Column
                    Dim KeyBuf As Long
                    Dim RCOrder As New RCValue
                    KeyBuf = CkgKsFunc.KeyInt64(row, col, cellTypeA)
                    ' The priority is taken from CKG.SeqPriorityOrder at write time; GetValue
                    ' compares these numbers where a row and a column cross.
                    RCOrder.PriorityOrder = CKG.SeqPriorityOrder()
                    RCOrder.Value = newValue
                    DictionaryRC(KeyBuf) = RCOrder
                    ' The key is registered with the grid under this frame's bit after the
                    ' dictionary entry is in place.
                    CKG.DicGrid.EditBitFLG(KeyBuf, cellTypeA, BitFlgA)
                    ' Writing a row or column deletes the cell entries along it, from index 0
                    ' through Cols inclusive, so GetValue then returns the new row or column value
                    ' there instead of older per-cell values. This clearing is skipped while the
                    ' grid has no rows or no columns.
                    If CKG.DicGrid.Cols > 0 AndAlso CKG.DicGrid.Rows > 0 Then
                        Select Case cellTypeA
                            Case CellKind.Row
                                Delete(row, 0, row, CKG.DicGrid.Cols, CellKind.Cell)
                            Case CellKind.Column
                                Delete(0, col, CKG.DicGrid.Rows, col, CellKind.Cell)
                        End Select
                    End If
                Case CellKind.Cell
                    Dim KeyBuf As Long
                    KeyBuf = CkgKsFunc.KeyInt64(row, col, cellTypeA)
                    ' Replaces any earlier value for the same cell. The array reference itself is
                    ' stored, so later changes to that array show through.
                    DictionaryA(KeyBuf) = newValue
                    CKG.DicGrid.EditBitFLG(KeyBuf, cellTypeA, BitFlgA)
                Case CellKind.DefaultCell
                    ' The template is only held here; no key or bit flag is sent to the grid for
                    ' it.
                    TemplateVal = newValue
            End Select
        End Sub
        ''' <summary>値を削除します。</summary>
        Friend Sub DelByDicIndex(ByVal key As Long)
            ' The key value alone picks the dictionary: keys at or above this constant go to the
            ' row/column dictionary and all smaller ones to the cell dictionary, so KeyInt64 must
            ' keep the two kinds on either side of it. Removing an absent key has no effect.
            If key >= &HDE0B6B3A7640000L Then
                DictionaryRC.Remove(key)
            Else
                DictionaryA.Remove(key)
            End If
        End Sub
        ''' <summary>
        ''' Every removal made through the Delete overloads ends here, so the dictionary entry and
        ''' the grid's flag for the key are cleared together.
        ''' </summary>
        Private Sub Delete(ByVal key As Long, ByVal cellTypeA As CellKind)
            DelByDicIndex(key)
            CKG.DicGrid.DeleteBitFLG(key, cellTypeA, BitFlgA)
        End Sub
        ''' <summary>値を削除します。</summary>
        Friend Sub Delete(ByVal row As Integer, ByVal col As Integer, ByVal cellTypeA As CellKind)
            Delete(CkgKsFunc.KeyInt64(row, col, cellTypeA), cellTypeA)
        End Sub
        ''' <summary>値を削除します。</summary>
        Friend Sub Delete(ByVal row1 As Integer, ByVal col1 As Integer, ByVal row2 As Integer, ByVal col2 As Integer, ByVal cellTypeA As CellKind)
            Dim KeyArray() As Long = New Long() {} '最終的に削除対象となるkeyが入る配列
            Dim RowIndex As Integer
            Dim ColIndex As Integer
            Select Case cellTypeA
                Case CellKind.Column
                    ' Row and column keys carry -1 in the unused index, so the span collapses to
                    ' that -1 and the loops below visit only column keys col1..col2 or row keys
                    ' row1..row2.
                    row1 = -1 : row2 = -1
                Case CellKind.Row
                    col1 = -1 : col2 = -1
                Case CellKind.DefaultCell
                    ' RowIndex and ColIndex are still 0 here, so the key removed is the one built
                    ' from (0, 0); TemplateVal itself is left as it is.
                    Delete(RowIndex, ColIndex, cellTypeA)
                    Exit Sub
            End Select
            ' Rows and columns are always deleted position by position. For cells, the cost is
            ' weighed: when DictionaryA.Count times CKG.DeleteRatio is below (row2 - row1) * (col2
            ' - col1), every position is visited; otherwise stored keys are scanned. For example,
            ' rows 0 to 4 and columns 0 to 4 give 16; with 10 stored cells and a ratio of 2 that
            ' is 20, so keys are scanned.
            If cellTypeA <> CellKind.Cell OrElse DictionaryA.Count * CKG.DeleteRatio < (row2 - row1) * (col2 - col1) Then
                For RowIndex = row1 To row2
                    For ColIndex = col1 To col2
                        Delete(RowIndex, ColIndex, cellTypeA)
                    Next
                Next
            Else
                ' Keys are copied out first because removing entries while enumerating
                ' DictionaryA.Keys would throw.
                ReDim KeyArray(DictionaryA.Count)
                DictionaryA.Keys.CopyTo(KeyArray, 0)
                For IDX As Integer = 0 To KeyArray.GetUpperBound(0)
                    ' Only keys that IsInKeyInt64 places inside the span are deleted, each through
                    ' Delete so that the grid flag is cleared too.
                    If CkgKsFunc.IsInKeyInt64(KeyArray(IDX), row1, col1, row2, col2, cellTypeA, -1, -1) Then
                        Delete(KeyArray(IDX), cellTypeA)
                    End If
                Next
            End If
        End Sub
        ''' <summary>
        ''' Empties only the cell dictionary; row and column entries, the template and the grid's
        ''' flags stay in place.
        ''' </summary>
        Private Sub Clear()
            DictionaryA.Clear()
        End Sub
        ''' <summary>
        ''' Opens counts empty rows or columns at firstIndex by moving later entries forward by
        ''' counts. Cells and only the matching kind of row/column entry move, and nothing is
        ''' reported to the grid.
        ''' </summary>
        Friend Sub Add(ByVal firstIndex As Integer, ByVal counts As Integer, ByVal cellTypeA As CellKind)
            Dim cur1 As Integer 'カーソル１
            Dim cur2 As Integer 'カーソル２
            Dim Val As Single() = Nothing
            Dim Prio As New RCValue
            Dim KeyList() As Long = Nothing
            Select Case cellTypeA
                Case CellKind.Row
                    ' The position walk is chosen when the cell dictionary holds at least as many
                    ' entries as there are positions from firstIndex to the grid's end. For
                    ' example, with 10 rows, 4 columns and firstIndex 6 the bound is 4 * 4 - 1 =
                    ' 15, so 16 or more stored cells take the position walk.
                    If DictionaryA.Count > (CKG.DicGrid.Rows - firstIndex) * CKG.DicGrid.Cols - 1 Then
                        ' Walking from the last row upward copies row cur1 - counts into cur1
                        ' before that source row is itself overwritten. A target whose source is
                        ' empty is removed, so no stale value stays behind.
                        For cur1 = CKG.DicGrid.Rows - 1 To firstIndex + counts Step -1
                            Dim key1 As Long = CkgKsFunc.KeyInt64(cur1 - counts, cur2, CellKind.Row)
                            Dim key2 As Long = CkgKsFunc.KeyInt64(cur1, cur2, CellKind.Row)
                            If DictionaryRC.TryGetValue(key1, Prio) Then DictionaryRC(key2) = Prio Else DictionaryRC.Remove(key2)
                            For cur2 = 0 To CKG.DicGrid.Cols - 1
                                key1 = CkgKsFunc.KeyInt64(cur1 - counts, cur2, CellKind.Cell)
                                key2 = CkgKsFunc.KeyInt64(cur1, cur2, CellKind.Cell)
                                If DictionaryA.TryGetValue(key1, Val) Then DictionaryA(key2) = Val Else DictionaryA.Remove(key2)
                            Next
                        Next
                        ' The opened rows are emptied so GetValue falls back to row, column or
                        ' template values for them.
                        For cur1 = firstIndex To firstIndex + counts - 1
                            Dim key2 As Long = CkgKsFunc.KeyInt64(cur1, cur2, CellKind.Row)
                            DictionaryRC.Remove(key2)
                            For cur2 = 0 To CKG.DicGrid.Cols - 1
                                key2 = CkgKsFunc.KeyInt64(cur1, cur2, CellKind.Cell)
                                DictionaryA.Remove(key2)
                            Next
                        Next
                    Else
                        If DictionaryA.Count > 0 Then
                            ReDim KeyList(DictionaryA.Count - 1)
                            DictionaryA.Keys.CopyTo(KeyList, 0)
                            Array.Sort(KeyList)
                            ' Keys are sorted and walked from the highest down. This relies on
                            ' larger keys meaning later rows, so that an entry moves to cur1 +
                            ' counts only after whatever sat there has already moved on.
                            For IDX As Integer = KeyList.GetUpperBound(0) To 0 Step -1
                                CkgKsFunc.FromKeyInt64(KeyList(IDX), cur1, cur2)
                                If cur1 >= firstIndex Then
                                    DictionaryA(CkgKsFunc.KeyInt64(cur1 + counts, cur2, CellKind.Cell)) = DictionaryA(KeyList(IDX))
                                    DictionaryA.Remove(KeyList(IDX))
                                End If
                            Next
                        End If
                        If DictionaryRC.Count > 0 Then
                            ReDim KeyList(DictionaryRC.Count - 1)
                            DictionaryRC.Keys.CopyTo(KeyList, 0)
                            Array.Sort(KeyList)
                            For IDX As Integer = KeyList.GetUpperBound(0) To 0 Step -1
                                ' Only row entries are shifted; column entries keep their keys
                                ' when rows are inserted.
                                If CkgKsFunc.FromKeyInt64(KeyList(IDX), cur1, cur2) = CellKind.Row Then
                                    If cur1 >= firstIndex Then
                                        DictionaryRC(CkgKsFunc.KeyInt64(cur1 + counts, cur2, CellKind.Row)) = DictionaryRC(KeyList(IDX))
                                        DictionaryRC.Remove(KeyList(IDX))
                                    End If
                                End If
                            Next
                        End If
                    End If
                Case CellKind.Column
                    ' Same test as the row case, with columns and rows swapped.
                    If DictionaryA.Count > (CKG.DicGrid.Cols - firstIndex) * CKG.DicGrid.Rows - 1 Then
                        ' Walking from the last column backward reads each source column before it
                        ' is overwritten, and removes targets that have no source.
                        For cur2 = CKG.DicGrid.Cols - 1 To firstIndex + counts Step -1
                            Dim key1 As Long = CkgKsFunc.KeyInt64(cur1, cur2 - counts, CellKind.Column)
                            Dim key2 As Long = CkgKsFunc.KeyInt64(cur1, cur2, CellKind.Column)
                            If DictionaryRC.TryGetValue(key1, Prio) Then DictionaryRC(key2) = Prio Else DictionaryRC.Remove(key2)
                            For cur1 = 0 To CKG.DicGrid.Rows - 1
                                key1 = CkgKsFunc.KeyInt64(cur1, cur2 - counts, CellKind.Cell)
                                key2 = CkgKsFunc.KeyInt64(cur1, cur2, CellKind.Cell)
                                If DictionaryA.TryGetValue(key1, Val) Then DictionaryA(key2) = Val Else DictionaryA.Remove(key2)
                            Next
                        Next
                        ' The opened columns lose their column entry and every cell entry.
                        For cur2 = firstIndex To firstIndex + counts - 1
                            Dim key2 As Long = CkgKsFunc.KeyInt64(cur1, cur2, CellKind.Column)
                            DictionaryRC.Remove(key2)
                            For cur1 = 0 To CKG.DicGrid.Rows - 1
                                key2 = CkgKsFunc.KeyInt64(cur1, cur2, CellKind.Cell)
                                DictionaryA.Remove(key2)
                            Next
                        Next
                    Else
                        If DictionaryA.Count > 0 Then
                            ReDim KeyList(DictionaryA.Count - 1)
                            DictionaryA.Keys.CopyTo(KeyList, 0)
                            Array.Sort(KeyList)
                            ' Relies on sorted key order putting a row's later columns after its
                            ' earlier ones, for the same reason as the row case.
                            For IDX As Integer = KeyList.GetUpperBound(0) To 0 Step -1
                                CkgKsFunc.FromKeyInt64(KeyList(IDX), cur1, cur2)
                                If cur2 >= firstIndex Then
                                    DictionaryA(CkgKsFunc.KeyInt64(cur1, cur2 + counts, CellKind.Cell)) = DictionaryA(KeyList(IDX))
                                    DictionaryA.Remove(KeyList(IDX))
                                End If
                            Next
                        End If
                        If DictionaryRC.Count > 0 Then
                            ReDim KeyList(DictionaryRC.Count - 1)
                            DictionaryRC.Keys.CopyTo(KeyList, 0)
                            Array.Sort(KeyList)
                            For IDX As Integer = KeyList.GetUpperBound(0) To 0 Step -1
                                ' Row entries keep their keys when columns are inserted.
                                If CkgKsFunc.FromKeyInt64(KeyList(IDX), cur1, cur2) = CellKind.Column Then
                                    If cur2 >= firstIndex Then
                                        DictionaryRC(CkgKsFunc.KeyInt64(cur1, cur2 + counts, CellKind.Column)) = DictionaryRC(KeyList(IDX))
                                        DictionaryRC.Remove(KeyList(IDX))
                                    End If
                                End If
                            Next
                        End If
                    End If
                Case Else
                    ' Only Row and Column can be inserted; the message text is looked up from the
                    ' owner's resources.
                    Throw New InvalidOperationException(CKG.ResMan.GetString("Err029"))
            End Select
        End Sub
        ''' <summary>行または列を削除します。</summary>
        Friend Sub Remove(ByVal firstIndex As Integer, ByVal lastIndex As Integer, ByVal cellTypeA As CellKind)
            Dim cur1 As Integer 'カーソル１
            Dim cur2 As Integer 'カーソル２
            Dim Val As Single() = Nothing
            Dim Prio As New RCValue
            Dim KeyList() As Long = Nothing
            ' Drops rows or columns firstIndex..lastIndex and moves every later entry back by n =
            ' lastIndex - firstIndex + 1. Removing rows 2 to 3 gives n = 2, so a cell in row 5
            ' moves to row 3. Kinds other than Row and Column throw.
            Select Case cellTypeA
                Case CellKind.Row
                    ' The position walk is chosen when the cell count reaches the number of
                    ' positions after lastIndex; otherwise stored keys are walked.
                    If DictionaryA.Count > (CKG.DicGrid.Rows - lastIndex - 1) * CKG.DicGrid.Cols - 1 Then
                        ' Ascending order reads each source row before anything is copied over it,
                        ' since each target lies n rows above its source. Targets with an empty
                        ' source are removed.
                        For cur1 = lastIndex + 1 To CKG.DicGrid.Rows - 1
                            Dim key1 As Long = CkgKsFunc.KeyInt64(cur1, cur2, CellKind.Row)
                            Dim key2 As Long = CkgKsFunc.KeyInt64(cur1 - (lastIndex - firstIndex + 1), cur2, CellKind.Row)
                            If DictionaryRC.TryGetValue(key1, Prio) Then DictionaryRC(key2) = Prio Else DictionaryRC.Remove(key2)
                            For cur2 = 0 To CKG.DicGrid.Cols - 1
                                key1 = CkgKsFunc.KeyInt64(cur1, cur2, CellKind.Cell)
                                key2 = CkgKsFunc.KeyInt64(cur1 - (lastIndex - firstIndex + 1), cur2, CellKind.Cell)
                                If DictionaryA.TryGetValue(key1, Val) Then DictionaryA(key2) = Val Else DictionaryA.Remove(key2)
                            Next
                        Next
                    Else
                        If DictionaryA.Count > 0 Then
                            ReDim KeyList(DictionaryA.Count - 1)
                            DictionaryA.Keys.CopyTo(KeyList, 0)
                            Array.Sort(KeyList)
                            ' Ascending walk over sorted keys: entries in the dropped range are
                            ' removed, and later ones move back by n, landing only on positions
                            ' already visited as long as key order follows row order.
                            For IDX As Integer = 0 To KeyList.GetUpperBound(0)
                                CkgKsFunc.FromKeyInt64(KeyList(IDX), cur1, cur2)
                                If cur1 >= firstIndex And cur1 <= lastIndex Then
                                    DictionaryA.Remove(KeyList(IDX))
                                ElseIf cur1 > lastIndex Then
                                    DictionaryA(CkgKsFunc.KeyInt64(cur1 - (lastIndex - firstIndex + 1), cur2, CellKind.Cell)) = DictionaryA(KeyList(IDX))
                                    DictionaryA.Remove(KeyList(IDX))
                                End If
                            Next
                        End If
                        If DictionaryRC.Count > 0 Then
                            ReDim KeyList(DictionaryRC.Count - 1)
                            DictionaryRC.Keys.CopyTo(KeyList, 0)
                            Array.Sort(KeyList)
                            For IDX As Integer = 0 To KeyList.GetUpperBound(0)
                                ' Only row entries are affected when rows are removed.
                                If CkgKsFunc.FromKeyInt64(KeyList(IDX), cur1, cur2) = CellKind.Row Then
                                    If cur1 >= firstIndex And cur1 <= lastIndex Then
                                        DictionaryRC.Remove(KeyList(IDX))
                                    ElseIf cur1 > lastIndex Then
                                        DictionaryRC(CkgKsFunc.KeyInt64(cur1 - (lastIndex - firstIndex + 1), cur2, CellKind.Row)) = DictionaryRC(KeyList(IDX))
                                        DictionaryRC.Remove(KeyList(IDX))
                                    End If
                                End If
                            Next
                        End If
                    End If
                Case CellKind.Column
                    If DictionaryA.Count > (CKG.DicGrid.Cols - firstIndex) * CKG.DicGrid.Rows - 1 Then
                        ' Ascending over columns, so each source column is read before anything is
                        ' written onto it.
                        For cur2 = lastIndex + 1 To CKG.DicGrid.Cols - 1
                            Dim key1 As Long = CkgKsFunc.KeyInt64(cur1, cur2, CellKind.Column)
                            Dim key2 As Long = CkgKsFunc.KeyInt64(cur1, cur2 - (lastIndex - firstIndex + 1), CellKind.Column)
                            If DictionaryRC.TryGetValue(key1, Prio) Then DictionaryRC(key2) = Prio Else DictionaryRC.Remove(key2)
                            For cur1 = 0 To CKG.DicGrid.Rows - 1
                                key1 = CkgKsFunc.KeyInt64(cur1, cur2, CellKind.Cell)
                                key2 = CkgKsFunc.KeyInt64(cur1, cur2 - (lastIndex - firstIndex + 1), CellKind.Cell)
                                If DictionaryA.TryGetValue(key1, Val) Then DictionaryA(key2) = Val Else DictionaryA.Remove(key2)
                            Next
                        Next
                    Else
                        If DictionaryA.Count > 0 Then
                            ReDim KeyList(DictionaryA.Count - 1)
                            DictionaryA.Keys.CopyTo(KeyList, 0)
                            Array.Sort(KeyList)
                            ' Column entries in the range are removed and later ones move back by
                            ' n. For example, dropping column 1 alone moves a cell at column 4 to
                            ' column 3.
                            For IDX As Integer = 0 To KeyList.GetUpperBound(0)
                                CkgKsFunc.FromKeyInt64(KeyList(IDX), cur1, cur2)
                                If cur2 >= firstIndex And cur2 <= lastIndex Then
                                    DictionaryA.Remove(KeyList(IDX))
                                ElseIf cur2 > lastIndex Then
                                    DictionaryA(CkgKsFunc.KeyInt64(cur1, cur2 - (lastIndex - firstIndex + 1), CellKind.Cell)) = DictionaryA(KeyList(IDX))
                                    DictionaryA.Remove(KeyList(IDX))
                                End If
                            Next
                        End If
                        If DictionaryRC.Count > 0 Then
                            ReDim KeyList(DictionaryRC.Count - 1)
                            DictionaryRC.Keys.CopyTo(KeyList, 0)
                            Array.Sort(KeyList)
                            For IDX As Integer = 0 To KeyList.GetUpperBound(0)
                                ' Row entries keep their keys when columns are removed.
                                If CkgKsFunc.FromKeyInt64(KeyList(IDX), cur1, cur2) = CellKind.Column Then
                                    If cur2 >= firstIndex And cur2 <= lastIndex Then
                                        DictionaryRC.Remove(KeyList(IDX))
                                    ElseIf cur2 > lastIndex Then
                                        DictionaryRC(CkgKsFunc.KeyInt64(cur1, cur2 - (lastIndex - firstIndex + 1), CellKind.Column)) = DictionaryRC(KeyList(IDX))
                                        DictionaryRC.Remove(KeyList(IDX))
                                    End If
                                End If
                            Next
                        End If
                    End If
                Case Else
                    ' Same error as Add, raised for any kind besides Row and Column.
                    Throw New InvalidOperationException(CKG.ResMan.GetString("Err029"))
            End Select
        End Sub

        ''' <summary>
        ''' Frame position given at construction; it is NotFrame unless the caller passes another.
        ''' </summary>
        Private FramePosA As FramePosition
        Friend Sub New(ByVal RaltaLiaA As RaltaLia, ByVal bitFlg As Integer, Optional ByVal framePosition As FramePosition = FramePosition.NotFrame)
            CKG = RaltaLiaA
            CkgKsFunc = RaltaLiaA.ZenneRen
            ' The flag is 2 to the power bitFlg, computed as a Double and converted to Long. For
            ' example, bitFlg 3 gives 8, one bit per frame.
            BitFlgA = CLng(2 ^ bitFlg)
            FramePosA = framePosition
        End Sub
    End Class
End Namespace
