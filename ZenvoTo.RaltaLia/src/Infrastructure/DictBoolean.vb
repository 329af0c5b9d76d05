' Holds one Boolean attribute for a grid at four levels: explicit cells in DictionaryA, whole rows
' and columns in DictionaryRC, and a single template value used when neither applies. Every entry
' is addressed by an Int64 key that the ZenneRen helper builds from row, column and CellKind. Each
' edit, and each delete made through the private Delete, also reports the key and this instance's
' bit mask to the owner's DicGrid. GetValue resolves a cell by taking its own value first, then
' whichever of its row or column entries has the higher priority order, then the template. Add and
' Remove keep stored entries aligned when rows or columns are inserted or deleted, choosing
' between walking grid positions and moving only the stored keys according to how many cells are
' stored.
Imports ZenvoTo.RaltaLia.Infrastructure

Namespace Infrastructure

    Friend Class DictBoolean

#Region "Private Variables/Property"
        ''' <summary>
        ''' Owning object; supplies DicGrid (bit flags and grid size), SeqPriorityOrder, DeleteRatio
        ''' and the resource strings used in error messages.
        ''' </summary>
        Private CKG As RaltaLia
        ''' <summary>
        ''' Key helper taken from the owner in the constructor: KeyInt64 builds keys, and
        ''' FromKeyInt64 fills row and col from a key and returns its CellKind.
        ''' </summary>
        Private CkgKsFunc As ZenneRen

        ''' <summary>
        ''' Explicit per-cell values; an entry here beats any row, column or template value in
        ''' GetValue.
        ''' </summary>
        Private DictionaryA As New Dictionary(Of Int64, Boolean)
        ''' <summary>
        ''' Row and column values share this dictionary and are told apart by the kind encoded in
        ''' the key; DelByDicIndex sends any key at or above 1000000000000000000 here.
        ''' </summary>
        Private DictionaryRC As New Dictionary(Of Int64, RCValue)
        ''' <summary>
        ''' Single-bit mask, 2 raised to the constructor's bitFlg, handed to DicGrid with every flag
        ''' edit or delete.
        ''' </summary>
        Private BitFlgA As Int64
        Friend ReadOnly Property BitFlg() As Int64
            Get
                Return BitFlgA
            End Get
        End Property
        ''' <summary>
        ''' Fallback returned for DefaultCell, for a row or column with no entry, and for a cell
        ''' with no value of its own whose row and column entries tie or are both missing.
        ''' </summary>
        Private TemplateVal As Boolean
        Private FramePosA As FramePosition
        ''' <summary>
        ''' A row or column value plus the priority order it received when set; GetValue compares
        ''' the orders of a cell's row and column entries.
        ''' </summary>
        Private Structure RCValue
            Friend Value As Boolean
            Friend PriorityOrder As Integer
        End Structure
#End Region

#Region "Methods"

        ''' <summary>
        ''' Looks up only the row entry, passing -1 as the column; priorityOrder is returned so a
        ''' caller can weigh it against a column entry the way GetValue does. On a miss, value and
        ''' priorityOrder are left untouched.
        ''' </summary>
        Friend Function TryGetRowValue(ByVal row As Integer, ByRef value As Boolean, ByRef priorityOrder As Integer) As Boolean
            Dim blRCValue As RCValue
            If DictionaryRC.TryGetValue(CkgKsFunc.KeyInt64(row, -1L, CellKind.Row), blRCValue) Then
                value = blRCValue.Value
                priorityOrder = blRCValue.PriorityOrder
                Return True
            End If
            Return False
        End Function

        ''' <summary>
        ''' Column counterpart of TryGetRowValue, passing -1 as the row.
        ''' </summary>
        Friend Function TryGetColValue(ByVal Col As Integer, ByRef value As Boolean, ByRef priorityOrder As Integer) As Boolean
            Dim blRCValue As RCValue
            If DictionaryRC.TryGetValue(CkgKsFunc.KeyInt64(-1L, Col, CellKind.Column), blRCValue) Then
                value = blRCValue.Value
                priorityOrder = blRCValue.PriorityOrder
                Return True
            End If
            Return False
        End Function

        ''' <summary>
        ''' Reports only an explicit cell value; unlike GetValue it never falls back to the row,
        ''' column or template value.
        ''' </summary>
        Friend Function TryGetCellValue(ByVal row As Integer, ByVal col As Integer, ByRef value As Boolean) As Boolean
            Return DictionaryA.TryGetValue(CkgKsFunc.KeyInt64(row, col, CellKind.Cell), value)
        End Function

        ''' <summary>
        ''' Effective value for the given kind at a position; for Row or Column only the matching
        ''' entry or TemplateVal is consulted.
        ''' </summary>
        Friend Function [GetValue](ByVal row As Integer, ByVal col As Integer, ByVal cellTypeA As CellKind) As Boolean
            Select Case cellTypeA
                Case CellKind.Row, CellKind.Column
                    Dim blRCValue As RCValue
                    If DictionaryRC.TryGetValue(CkgKsFunc.KeyInt64(row, col, cellTypeA), blRCValue) Then Return blRCValue.Value
                    Return TemplateVal
                Case CellKind.Cell
                    Dim blValue As Boolean
                    If DictionaryA.TryGetValue(CkgKsFunc.KeyInt64(row, col, cellTypeA), blValue) Then Return blValue
                    ' A missing entry is given PriorityOrder -1, so any stored entry with a
                    ' non-negative order beats it; its Value stays False from the default
                    ' structure.
                    Dim blRCValue1, blRCValue2 As RCValue
                    If Not DictionaryRC.TryGetValue(CkgKsFunc.KeyInt64(row, col, CellKind.Row), blRCValue1) Then
                        blRCValue1.PriorityOrder = -1
                    End If
                    If Not DictionaryRC.TryGetValue(CkgKsFunc.KeyInt64(row, col, CellKind.Column), blRCValue2) Then
                        blRCValue2.PriorityOrder = -1
                    End If
                    ' The higher order wins. Example: a row entry with order 5 and a column entry
                    ' with order 3 yield the row's value; equal orders, including both missing at
                    ' -1, fall through to TemplateVal.
                    If blRCValue1.PriorityOrder > blRCValue2.PriorityOrder Then Return blRCValue1.Value
                    If blRCValue2.PriorityOrder > blRCValue1.PriorityOrder Then Return blRCValue2.Value
                    Return TemplateVal
                Case CellKind.DefaultCell
                    Return TemplateVal
                Case Else
                    Throw New InvalidOperationException("An unexpected error has occured.")
            End Select
        End Function

        ''' <summary>
        ''' Stores a value at the chosen level and, for Row, Column and Cell, flags the key in
        ''' DicGrid with this instance's bit; DefaultCell only replaces TemplateVal and sets no
        ''' flag.
        ''' </summary>
        Friend Sub Edit(ByVal row As Integer, ByVal col As Integer, ByVal cellTypeA As CellKind, ByVal newValue As Boolean)
            Select Case cellTypeA
                Case CellKind.Row, CellKind.Column
                    Dim keyRC = CkgKsFunc.KeyInt64(row, col, cellTypeA)
                    Dim blRCValue As RCValue
                    ' Each row or column edit draws a fresh order from the owner, and that order
                    ' is what GetValue compares when a cell has both a row and a column entry.
                    blRCValue.PriorityOrder = CKG.SeqPriorityOrder()
                    blRCValue.Value = newValue
                    DictionaryRC(keyRC) = blRCValue
                    CKG.DicGrid.EditBitFLG(keyRC, cellTypeA, BitFlgA)
                    ' Explicit cell values in the edited row or column are removed next, because
                    ' GetValue lets a cell's own value beat the row or column entry; without this
                    ' step the new value would stay hidden wherever cells were already set. It is
                    ' skipped when the grid has no rows or no columns.
                    If CKG.DicGrid.Cols <= 0 OrElse CKG.DicGrid.Rows <= 0 Then Exit Sub
                    Select Case cellTypeA
                        Case CellKind.Row
                            Delete(row, 0, row, CKG.DicGrid.Cols, CellKind.Cell)
                        Case CellKind.Column
                            Delete(0, col, CKG.DicGrid.Rows, col, CellKind.Cell)
                    End Select
                Case CellKind.Cell
                    Dim key = CkgKsFunc.KeyInt64(row, col, cellTypeA)
                    DictionaryA(key) = newValue
                    CKG.DicGrid.EditBitFLG(key, cellTypeA, BitFlgA)
                Case CellKind.DefaultCell
                    TemplateVal = newValue
            End Select
        End Sub

        ''' <summary>
        ''' Chooses the dictionary from the key's magnitude alone: keys at or above
        ''' 1000000000000000000 are treated as row or column keys, and smaller ones as cell keys.
        ''' Removing an absent key does nothing, and no bit flag is touched here.
        ''' </summary>
        Friend Sub DelByDicIndex(ByVal key As Int64)
            If key >= 1000000000000000000L Then
                DictionaryRC.Remove(key)
            Else
                DictionaryA.Remove(key)
            End If
        End Sub

        ''' <summary>
        ''' Delete one cell.
        ''' </summary>
        Private Sub Delete(ByVal key As Int64, ByVal cellTypeA As CellKind)
            DelByDicIndex(key)
            ' Unlike DelByDicIndex, this also clears this instance's bit for the key in DicGrid.
            CKG.DicGrid.DeleteBitFLG(key, cellTypeA, BitFlgA)
        End Sub

        ''' <summary>
        ''' Builds the key from row, column and kind, then removes both the entry and its flag.
        ''' </summary>
        Friend Sub Delete(ByVal row As Integer, ByVal col As Integer, ByVal cellTypeA As CellKind)
            Delete(CkgKsFunc.KeyInt64(row, col, cellTypeA), cellTypeA)
        End Sub

        ''' <summary>
        ''' Delete cells within the range.
        ''' </summary>
        ''' <remarks>col1,col2 never use when cellTypeA = CellKind.Row. row1,row2 never use when cellTypeA = CellKind.Column</remarks>
        Friend Sub Delete(ByVal row1 As Integer, ByVal col1 As Integer, ByVal row2 As Integer, ByVal col2 As Integer, ByVal cellTypeA As CellKind)
            Dim keys() As Int64 = {}
            Dim row, col As Integer
            ' Column ranges pin rows to -1 and row ranges pin columns to -1, so the probing loop
            ' visits one row or column key per index; for example, rows 2 to 4 give keys for
            ' (2,-1), (3,-1) and (4,-1).
            Select Case cellTypeA
                Case CellKind.Column
                    row1 = -1
                    row2 = -1
                Case CellKind.Row
                    col1 = -1
                    col2 = -1
                Case CellKind.DefaultCell
                    ' row and col are still zero here, so a single DefaultCell key at (0,0) is
                    ' deleted; TemplateVal itself is left unchanged.
                    Delete(row, col, cellTypeA)
                    Exit Sub
            End Select
            ' Picks between probing every position in the rectangle and scanning the stored cell
            ' keys. Row and column ranges are always probed. For cells, the choice compares the
            ' stored count times DeleteRatio against the rectangle's area.
            If cellTypeA <> CellKind.Cell OrElse DictionaryA.Count * CKG.DeleteRatio < (row2 - row1) * (col2 - col1) Then
                ' The area uses differences, not counts: rows 0 to 9 and columns 0 to 9 give 81.
                ' With 20 stored cells and a DeleteRatio of 3, 60 < 81, so all 100 inclusive
                ' positions are probed one by one.
                For row = row1 To row2
                    For col = col1 To col2
                        Delete(row, col, cellTypeA)
                    Next
                Next
            Else
                ' Keys are copied out first because Delete removes from DictionaryA, and removing
                ' entries while enumerating its Keys would throw.
                ReDim keys(DictionaryA.Count)
                DictionaryA.Keys.CopyTo(keys, 0)
                ' row serves here as an array index, not a grid row.
                For row = 0 To keys.GetUpperBound(0)
                    If CkgKsFunc.IsInKeyInt64(keys(row), row1, col1, row2, col2, cellTypeA, -1, -1) Then
                        Delete(keys(row), cellTypeA)
                    End If
                Next
            End If
        End Sub

        ''' <summary>
        ''' Empties only the cell dictionary; row and column entries, TemplateVal and the DicGrid
        ''' flags are kept.
        ''' </summary>
        Private Sub Clear()
            DictionaryA.Clear()
        End Sub

        ''' <summary>
        ''' Shifts stored entries to make room for counts new rows or columns starting at
        ''' firstIndex, so the new positions end up with no cell, row or column entry of their own.
        ''' Any other kind throws with the Err029 resource message.
        ''' </summary>
        Friend Sub Add(ByVal firstIndex As Integer, ByVal counts As Integer, ByVal cellTypeA As CellKind)
            Const minIndex As Integer = 0
            Dim row, col As Integer
            Dim keys() As Int64
            Dim sourceKey, distKey As Int64
            Dim blRCValue As RCValue
            blRCValue = Nothing
            keys = Nothing
            Select Case cellTypeA
                Case CellKind.Row
                    ' Dense case: walks positions instead of moving keys when the stored cells
                    ' outnumber the positions from firstIndex to the end. Example: 10 rows, 5
                    ' columns and firstIndex 3 give (10 - 3) * 5 - 1 = 34; 40 stored cells take
                    ' this branch and 10 take the key-moving one.
                    If DictionaryA.Count > (CKG.DicGrid.Rows - firstIndex) * CKG.DicGrid.Cols - 1 Then
                        ' Runs from the last row down, so each source row (row - counts) is read
                        ' before anything overwrites it. With firstIndex 3 and counts 2 on 10
                        ' rows, rows 7 down to 3 are copied to 9 down to 5; destinations are only
                        ' written below DicGrid.Rows.
                        For row = CKG.DicGrid.Rows - 1 To firstIndex + counts Step -1
                            sourceKey = CkgKsFunc.KeyInt64(row - counts, col, CellKind.Row)
                            distKey = CkgKsFunc.KeyInt64(row, col, CellKind.Row)
                            If DictionaryRC.TryGetValue(sourceKey, blRCValue) Then
                                DictionaryRC(distKey) = blRCValue
                            Else
                                DictionaryRC.Remove(distKey)
                            End If
                            For col = minIndex To CKG.DicGrid.Cols - 1
                                sourceKey = CkgKsFunc.KeyInt64(row - counts, col, CellKind.Cell)
                                distKey = CkgKsFunc.KeyInt64(row, col, CellKind.Cell)
                                Dim blValue As Boolean
                                If DictionaryA.TryGetValue(sourceKey, blValue) Then
                                    DictionaryA(distKey) = blValue
                                Else
                                    DictionaryA.Remove(distKey)
                                End If
                            Next
                        Next
                        ' The inserted rows, 3 and 4 in the example, are then emptied at both the
                        ' row and the cell level.
                        For row = firstIndex To firstIndex + counts - 1
                            distKey = CkgKsFunc.KeyInt64(row, col, CellKind.Row)
                            DictionaryRC.Remove(distKey)
                            For col = minIndex To CKG.DicGrid.Cols - 1
                                distKey = CkgKsFunc.KeyInt64(row, col, CellKind.Cell)
                                DictionaryA.Remove(distKey)
                            Next
                        Next
                    Else
                        ' Sparse case: only stored keys are moved, and each cell at or past
                        ' firstIndex goes to row + counts; rows before firstIndex stay where they
                        ' are.
                        If DictionaryA.Count > 0 Then
                            ReDim keys(DictionaryA.Count - 1)
                            DictionaryA.Keys.CopyTo(keys, 0)
                            Array.Sort(keys)
                            ' Sorted keys are walked from the largest down, and each move writes
                            ' the new key before removing the old one, so the visiting order
                            ' decides which entries are moved before others land on their keys.
                            For i As Integer = keys.GetUpperBound(0) To 0 Step -1
                                CkgKsFunc.FromKeyInt64(keys(i), row, col)
                                If row >= firstIndex Then
                                    DictionaryA(CkgKsFunc.KeyInt64(row + counts, col, CellKind.Cell)) = DictionaryA(keys(i))
                                    DictionaryA.Remove(keys(i))
                                End If
                            Next i
                        End If
                        ' Only row entries are shifted; column entries in DictionaryRC keep their
                        ' keys, because inserting rows does not move columns.
                        If DictionaryRC.Count > 0 Then
                            ReDim keys(DictionaryRC.Count - 1)
                            DictionaryRC.Keys.CopyTo(keys, 0)
                            Array.Sort(keys)
                            For i As Integer = keys.GetUpperBound(0) To 0 Step -1
                                If CkgKsFunc.FromKeyInt64(keys(i), row, col) = CellKind.Row Then
                                    If row >= firstIndex Then
                                        DictionaryRC(CkgKsFunc.KeyInt64(row + counts, col, CellKind.Row)) = DictionaryRC(keys(i))
                                        DictionaryRC.Remove(keys(i))
                                    End If
                                End If
                            Next
                        End If
                    End If
                Case CellKind.Column
                    ' Column counterpart of the row branch with rows and columns swapped; the
                    ' threshold is (Cols - firstIndex) * Rows - 1.
                    If DictionaryA.Count > (CKG.DicGrid.Cols - firstIndex) * CKG.DicGrid.Rows - 1 Then
                        For col = CKG.DicGrid.Cols - 1 To firstIndex + counts Step -1
                            sourceKey = CkgKsFunc.KeyInt64(row, col - counts, CellKind.Column)
                            distKey = CkgKsFunc.KeyInt64(row, col, CellKind.Column)
                            If DictionaryRC.TryGetValue(sourceKey, blRCValue) Then
                                DictionaryRC(distKey) = blRCValue
                            Else
                                DictionaryRC.Remove(distKey)
                            End If
                            For row = minIndex To CKG.DicGrid.Rows - 1
                                sourceKey = CkgKsFunc.KeyInt64(row, col - counts, CellKind.Cell)
                                distKey = CkgKsFunc.KeyInt64(row, col, CellKind.Cell)
                                Dim blValue As Boolean
                                If DictionaryA.TryGetValue(sourceKey, blValue) Then
                                    DictionaryA(distKey) = blValue
                                Else
                                    DictionaryA.Remove(distKey)
                                End If
                            Next
                        Next
                        For col = firstIndex To firstIndex + counts - 1
                            distKey = CkgKsFunc.KeyInt64(row, col, CellKind.Column)
                            DictionaryRC.Remove(distKey)
                            For row = minIndex To CKG.DicGrid.Rows - 1
                                distKey = CkgKsFunc.KeyInt64(row, col, CellKind.Cell)
                                DictionaryA.Remove(distKey)
                            Next
                        Next
                    Else
                        If DictionaryA.Count > 0 Then
                            ReDim keys(DictionaryA.Count - 1)
                            DictionaryA.Keys.CopyTo(keys, 0)
                            Array.Sort(keys)
                            For i As Integer = keys.GetUpperBound(0) To 0 Step -1
                                CkgKsFunc.FromKeyInt64(keys(i), row, col)
                                If col >= firstIndex Then
                                    DictionaryA(CkgKsFunc.KeyInt64(row, col + counts, CellKind.Cell)) = DictionaryA(keys(i))
                                    DictionaryA.Remove(keys(i))
                                End If
                            Next i
                        End If
                        ' Only column entries are shifted; row entries keep their keys.
                        If DictionaryRC.Count > 0 Then
                            ReDim keys(DictionaryRC.Count - 1)
                            DictionaryRC.Keys.CopyTo(keys, 0)
                            Array.Sort(keys)
                            For i As Integer = keys.GetUpperBound(0) To 0 Step -1
                                If CkgKsFunc.FromKeyInt64(keys(i), row, col) = CellKind.Column Then
                                    If col >= firstIndex Then
                                        DictionaryRC(CkgKsFunc.KeyInt64(row, col + counts, CellKind.Column)) = DictionaryRC(keys(i))
                                        DictionaryRC.Remove(keys(i))
                                    End If
                                End If
                            Next i
                        End If
                    End If
                ' Only Row and Column can be inserted.
                Case Else
                    Throw New InvalidOperationException(CKG.ResMan.GetString("Err029"))
            End Select
        End Sub

        ''' <summary>
        ''' Deletes rows or columns firstIndex through lastIndex inclusive and pulls later entries
        ''' back by n = lastIndex - firstIndex + 1. Any other kind throws with the Err029 resource
        ''' message.
        ''' </summary>
        Friend Sub Remove(ByVal firstIndex As Integer, ByVal lastIndex As Integer, ByVal cellTypeA As CellKind)
            Const minIndex As Integer = 0
            Dim row, col As Integer
            Dim keys() As Int64
            Dim sourceKey, distKey As Int64
            Dim blRCValue As RCValue
            blRCValue = Nothing
            keys = Nothing
            Select Case cellTypeA
                Case CellKind.Row
                    ' The dense threshold counts the positions after lastIndex: 10 rows, 5 columns
                    ' and lastIndex 4 give (10 - 4 - 1) * 5 - 1 = 24.
                    If DictionaryA.Count > (CKG.DicGrid.Rows - lastIndex - 1) * CKG.DicGrid.Cols - 1 Then
                        ' Walks upward, the reverse of Add, because destinations now lie below
                        ' their sources. Removing rows 2 to 4 (n = 3) on 10 rows copies rows 5 to
                        ' 9 into rows 2 to 6, and a missing source clears its destination.
                        For row = lastIndex + 1 To CKG.DicGrid.Rows - 1
                            sourceKey = CkgKsFunc.KeyInt64(row, col, CellKind.Row)
                            distKey = CkgKsFunc.KeyInt64(row - (lastIndex - firstIndex + 1), col, CellKind.Row)
                            If DictionaryRC.TryGetValue(sourceKey, blRCValue) Then
                                DictionaryRC(distKey) = blRCValue
                            Else
                                DictionaryRC.Remove(distKey)
                            End If
                            For col = minIndex To CKG.DicGrid.Cols - 1
                                sourceKey = CkgKsFunc.KeyInt64(row, col, CellKind.Cell)
                                distKey = CkgKsFunc.KeyInt64(row - (lastIndex - firstIndex + 1), col, CellKind.Cell)
                                Dim blValue As Boolean
                                If DictionaryA.TryGetValue(sourceKey, blValue) Then
                                    DictionaryA(distKey) = blValue
                                Else
                                    DictionaryA.Remove(distKey)
                                End If
                            Next
                        Next
                    Else
                        ' Sparse case visits the sorted keys from the smallest up: keys in the
                        ' removed band are dropped and later ones move down by n, so with rows 2
                        ' to 4 removed, a cell in row 7 moves to row 4.
                        If DictionaryA.Count > 0 Then
                            ReDim keys(DictionaryA.Count - 1)
                            DictionaryA.Keys.CopyTo(keys, 0)
                            Array.Sort(keys)
                            For i As Integer = 0 To keys.GetUpperBound(0)
                                CkgKsFunc.FromKeyInt64(keys(i), row, col)
                                If firstIndex <= row And row <= lastIndex Then
                                    DictionaryA.Remove(keys(i))
                                ElseIf row > lastIndex Then
                                    DictionaryA(CkgKsFunc.KeyInt64(row - (lastIndex - firstIndex + 1), col, CellKind.Cell)) = DictionaryA(keys(i))
                                    DictionaryA.Remove(keys(i))
                                End If
                            Next
                        End If
                        ' Only row entries are dropped or moved here; column entries keep their
                        ' keys.
                        If DictionaryRC.Count > 0 Then
                            ReDim keys(DictionaryRC.Count - 1)
                            DictionaryRC.Keys.CopyTo(keys, 0)
                            Array.Sort(keys)
                            For i As Integer = 0 To keys.GetUpperBound(0)
                                If CkgKsFunc.FromKeyInt64(keys(i), row, col) = CellKind.Row Then
                                    If firstIndex <= row And row <= lastIndex Then
                                        DictionaryRC.Remove(keys(i))
                                    ElseIf row > lastIndex Then
                                        DictionaryRC(CkgKsFunc.KeyInt64(row - (lastIndex - firstIndex + 1), col, CellKind.Row)) = DictionaryRC(keys(i))
                                        DictionaryRC.Remove(keys(i))
                                    End If
                                End If
                            Next
                        End If
                    End If
                Case CellKind.Column
                    ' Column branch mirrors the row one with rows and columns swapped.
                    If DictionaryA.Count > (CKG.DicGrid.Cols - firstIndex) * CKG.DicGrid.Rows - 1 Then
                        For col = lastIndex + 1 To CKG.DicGrid.Cols - 1
                            sourceKey = CkgKsFunc.KeyInt64(row, col, CellKind.Column)
                            distKey = CkgKsFunc.KeyInt64(row, col - (lastIndex - firstIndex + 1), CellKind.Column)
                            If DictionaryRC.TryGetValue(sourceKey, blRCValue) Then
                                DictionaryRC(distKey) = blRCValue
                            Else
                                DictionaryRC.Remove(distKey)
                            End If
                            For row = minIndex To CKG.DicGrid.Rows - 1
                                sourceKey = CkgKsFunc.KeyInt64(row, col, CellKind.Cell)
                                distKey = CkgKsFunc.KeyInt64(row, col - (lastIndex - firstIndex + 1), CellKind.Cell)
                                Dim blValue As Boolean
                                If DictionaryA.TryGetValue(sourceKey, blValue) Then
                                    DictionaryA(distKey) = blValue
                                Else
                                    DictionaryA.Remove(distKey)
                                End If
                            Next
                        Next
                    Else
                        If DictionaryA.Count > 0 Then
                            ReDim keys(DictionaryA.Count - 1)
                            DictionaryA.Keys.CopyTo(keys, 0)
                            Array.Sort(keys)
                            For i As Integer = 0 To keys.GetUpperBound(0)
                                CkgKsFunc.FromKeyInt64(keys(i), row, col)
                                If firstIndex <= col And col <= lastIndex Then
                                    DictionaryA.Remove(keys(i))
                                ElseIf col > lastIndex Then
                                    DictionaryA(CkgKsFunc.KeyInt64(row, col - (lastIndex - firstIndex + 1), CellKind.Cell)) = DictionaryA(keys(i))
                                    DictionaryA.Remove(keys(i))
                                End If
                            Next
                        End If
                        ' Only column entries are dropped or moved here; row entries keep their
                        ' keys.
                        If DictionaryRC.Count > 0 Then
                            ReDim keys(DictionaryRC.Count - 1)
                            DictionaryRC.Keys.CopyTo(keys, 0)
                            Array.Sort(keys)
                            For i As Integer = 0 To keys.GetUpperBound(0)
                                If CkgKsFunc.FromKeyInt64(keys(i), row, col) = CellKind.Column Then
                                    If firstIndex <= col And col <= lastIndex Then
                                        DictionaryRC.Remove(keys(i))
                                    ElseIf col > lastIndex Then
                                        DictionaryRC(CkgKsFunc.KeyInt64(row, col - (lastIndex - firstIndex + 1), CellKind.Column)) = DictionaryRC(keys(i))
                                        DictionaryRC.Remove(keys(i))
                                    End If
                                End If
                            Next
                        End If
                    End If
                Case Else
                    Throw New InvalidOperationException(CKG.ResMan.GetString("Err029"))
            End Select
        End Sub
#End Region

#Region "Constructors"

        ''' <summary>
        ''' bitFlg selects the single bit this instance uses: 3 gives 2^3 = 8. Math.Pow returns a
        ''' Double, so CLng overflows for 63 or more, and only 0 to 62 fit. framePosition is kept as
        ''' given and defaults to NotFrame.
        ''' </summary>
        Friend Sub New(ByVal RaltaLiaA As RaltaLia, ByVal bitFlg As Integer, Optional ByVal framePosition As FramePosition = FramePosition.NotFrame)
            CKG = RaltaLiaA
            CkgKsFunc = RaltaLiaA.ZenneRen
            BitFlgA = CLng(Math.Pow(2, bitFlg))
            FramePosA = framePosition
        End Sub
#End Region
    End Class
End Namespace
