' Keeps the colors of a grid in three layers: a color per cell, a color per whole row or column
' tagged with a priority number, and one fallback color. GetValue resolves a cell by taking its
' own color first, then whichever of its row or column color has the higher priority, then the
' fallback. Every key comes from CkgKsFunc.KeyInt64, and each edit or delete also updates the
' owner's bit flags through CKG.DicGrid using this instance's mask. Add and Remove shift stored
' keys when rows or columns are inserted or deleted, choosing between a position walk and a key
' walk by how full the dictionary is.
Namespace Infrastructure

    ''' <summary>
    ''' Dictionary for Color
    ''' </summary>
    Friend Class DictColor

        ''' <summary>
        ''' Owner object that supplies grid size, SeqPriorityOrder, DeleteRatio, the resource
        ''' manager and the DicGrid whose bit flags are kept in step with this dictionary.
        ''' </summary>
        Private CKG As RaltaLia
        ''' <summary>
        ''' Key helper taken from the owner in the constructor; every key stored here is made by its
        ''' KeyInt64 and split again by its FromKeyInt64.
        ''' </summary>
        Private CkgKsFunc As ZenneRen

        ''' <summary>
        ''' Colors set on single cells, keyed by KeyInt64(row, col, CellKind.Cell); an entry here
        ''' beats any row or column color in GetValue.
        ''' </summary>
        Private DictionaryA As Dictionary(Of Long, System.Drawing.Color) '5秒テスト
        ''' <summary>
        ''' Colors set on whole rows or columns, each with the priority order it was given in Edit;
        ''' rows and columns share this one dictionary and are told apart by the kind encoded in the
        ''' key.
        ''' </summary>
        Private DictionaryRC As Dictionary(Of Long, RCValue) '8秒テスト
        ''' <summary>
        ''' Single-bit mask, 2 raised to the bitFlg passed to the constructor, handed to DicGrid
        ''' whenever an entry is added or removed.
        ''' </summary>
        Private BitFlgA As Long

        ''' <summary>
        ''' Fallback color returned when neither the cell nor its row or column has a color, or when
        ''' a row and column tie; it changes only through Edit with CellKind.DefaultCell.
        ''' </summary>
        Private TemplateVal As System.Drawing.Color = System.Drawing.Color.Empty
        Private FramePosA As FramePosition


        ''' <summary>
        ''' Exposes the mask so that callers can match it against the flags DicGrid keeps.
        ''' </summary>
        Friend ReadOnly Property BitFlg() As Long
            Get
                Return BitFlgA
            End Get
        End Property


        ''' <summary>
        ''' Row or column entry: the color plus the priority order that decides between a row color
        ''' and a column color that both cover the same cell.
        ''' </summary>
        Private Structure RCValue
            Friend Value As System.Drawing.Color
            Friend PriorityOrder As Integer
        End Structure

        '行列のサブルーチンだけ別にしたから、DictionaryRCの型は同じで、しかもかなり異なっているから、やっぱりDictionaryはig枚で良い。
        Friend Function TryGetRowValue(ByVal row As Integer, ByRef value As System.Drawing.Color, ByRef priorityOrder As Integer) As Boolean
            ' Row entries are stored under column -1, so the key is built with -1 in the column
            ' slot; on a miss value and priorityOrder are left as they were and False is returned.
            Dim RCValueA As RCValue = Nothing
            If DictionaryRC.TryGetValue(CkgKsFunc.KeyInt64(row, -1, CellKind.Row), RCValueA) Then
                value = RCValueA.Value
                priorityOrder = RCValueA.PriorityOrder
                Return True
            Else
                Return False
            End If
        End Function

        Friend Function TryGetColValue(ByVal Col As Integer, ByRef value As System.Drawing.Color, ByRef priorityOrder As Integer) As Boolean
            ' Mirror of TryGetRowValue: column entries are stored under row -1, so -1 fills the
            ' row slot of the key.
            Dim RCValueA As RCValue = Nothing
            If DictionaryRC.TryGetValue(CkgKsFunc.KeyInt64(-1, Col, CellKind.Column), RCValueA) Then
                value = RCValueA.Value
                priorityOrder = RCValueA.PriorityOrder
                Return True
            Else
                Return False
            End If
        End Function

        Friend Function TryGetCellValue(ByVal row As Integer, ByVal col As Integer, ByRef value As System.Drawing.Color) As Boolean
            ' Looks only at the single-cell layer; a row or column color is not consulted here,
            ' unlike GetValue.
            Return DictionaryA.TryGetValue(CkgKsFunc.KeyInt64(row, col, CellKind.Cell), value)
        End Function

        ''' <summary>
        ''' Get Dictionary's a Item Value  
        ''' </summary>
        ''' <param name="row">The first index of Item</param>
        ''' <param name="col">The second index of Item</param>
        ''' <param name="cellTypeA">CellKind object</param>
        ''' <returns>Data or Default Value or Nothing</returns>
        ''' <remarks></remarks>
        Friend Function GetValue(ByVal row As Integer, ByVal col As Integer, ByVal cellTypeA As CellKind) As System.Drawing.Color
            ' Row and Column read only their own entry; Cell falls through three layers;
            ' DefaultCell reads only the fallback color.
            Select Case cellTypeA
                Case CellKind.Row, CellKind.Column
                    Dim RCValueA As RCValue = Nothing
                    ' The key is built from row and col exactly as passed, so a caller must pass
                    ' -1 in the unused slot to match what TryGetRowValue and TryGetColValue look
                    ' up; a miss gives the fallback color.
                    If DictionaryRC.TryGetValue(CkgKsFunc.KeyInt64(row, col, cellTypeA), RCValueA) Then
                        Return RCValueA.Value
                    Else
                        Return TemplateVal
                    End If

                Case CellKind.Cell
                    Dim ValueA As System.Drawing.Color
                    ' A color set on this very cell wins outright, whatever the row or column
                    ' priorities are.
                    If DictionaryA.TryGetValue(CkgKsFunc.KeyInt64(row, col, cellTypeA), ValueA) Then
                        Return ValueA
                    Else
                        Dim RowA As RCValue
                        Dim ColA As RCValue
                        ' A missing row or column is given priority -1, so it loses to any stored
                        ' entry with a priority of 0 or more; the key is built with the cell's own
                        ' row and col.
                        If DictionaryRC.TryGetValue(CkgKsFunc.KeyInt64(row, col, CellKind.Row), RowA) = False Then RowA.PriorityOrder = -1
                        If DictionaryRC.TryGetValue(CkgKsFunc.KeyInt64(row, col, CellKind.Column), ColA) = False Then ColA.PriorityOrder = -1
                        ' Example: row priority 5 and column priority 7 gives the column color;
                        ' row 5 and column missing (-1) gives the row color; both missing gives -1
                        ' = -1, which falls to the fallback color.
                        If RowA.PriorityOrder > ColA.PriorityOrder Then
                            Return RowA.Value
                        ElseIf ColA.PriorityOrder > RowA.PriorityOrder Then
                            Return ColA.Value
                        Else 'NotSet  or NothingA
                            Return TemplateVal
                        End If
                    End If

                Case CellKind.DefaultCell
                    ' The fallback color is also returned directly when asked for the default
                    ' kind.
                    Return TemplateVal

            End Select
        End Function

        ''' <summary>
        ''' set new Value to Dictionary Item Value
        ''' if not set, Create new Item
        ''' </summary>
        ''' <param name="row">The first index of Item</param>
        ''' <param name="col">The second index of Item</param>
        ''' <param name="cellTypeA">Row, Col, Cell(default)</param>
        ''' <param name="newValue">New flag or New data</param>
        ''' <remarks></remarks>
        Friend Sub Edit(ByVal row As Integer, ByVal col As Integer, ByVal cellTypeA As CellKind, ByVal newValue As System.Drawing.Color)
            ' Row and Column edits replace the whole entry, Cell edits replace the single color,
            ' and DefaultCell only changes the fallback color without touching any bit flag.
            Select Case cellTypeA
                Case CellKind.Row, CellKind.Column
                    Dim RCValueA As RCValue
                    Dim key As Long = CkgKsFunc.KeyInt64(row, col, cellTypeA)
                    ' Each row or column edit takes the owner's current sequence value, so this
                    ' entry can be ranked against the crossing row or column in GetValue.
                    RCValueA.PriorityOrder = CKG.SeqPriorityOrder
                    RCValueA.Value = newValue
                    DictionaryRC.Item(key) = RCValueA
                    ' The bit flag for the key is set in DicGrid with this instance's mask,
                    ' keeping the owner's flags in step with the dictionary.
                    CKG.DicGrid.EditBitFLG(key, cellTypeA, BitFlgA)
                    ' Single-cell colors in the edited row or column are cleared so the new row or
                    ' column color becomes visible, since GetValue lets a cell color win over any
                    ' row or column color; this is skipped while the grid has no rows or no
                    ' columns.
                    If CKG.DicGrid.Cols > 0 AndAlso CKG.DicGrid.Rows > 0 Then
                        Select Case cellTypeA
                            Case CellKind.Row
                                ' Cell range from column 0 through DicGrid.Cols in this row,
                                ' passed to the range overload of Delete.
                                Delete(row, 0, row, CKG.DicGrid.Cols, CellKind.Cell)
                            Case CellKind.Column
                                Delete(0, col, CKG.DicGrid.Rows, col, CellKind.Cell)
                        End Select
                    End If

                Case CellKind.Cell
                    Dim key As Long = CkgKsFunc.KeyInt64(row, col, cellTypeA)
                    ' Indexer assignment adds the key or overwrites an earlier color for the same
                    ' cell.
                    DictionaryA(key) = newValue
                    CKG.DicGrid.EditBitFLG(key, cellTypeA, BitFlgA)

                Case CellKind.DefaultCell
                    ' Only the fallback field changes; no dictionary entry or bit flag is made for
                    ' the default kind.
                    TemplateVal = newValue

            End Select
        End Sub

        Friend Sub DelByDicIndex(ByVal key As Long)
            ' Keys at or above 10^18 are taken as row or column keys and removed from
            ' DictionaryRC, all others from DictionaryA; removing an absent key does nothing.
            If key >= 1000000000000000000 Then
                'Row, Col
                DictionaryRC.Remove(key)
            Else
                'Cell
                DictionaryA.Remove(key)
            End If
        End Sub

        ''' <summary>
        ''' Delete Item by data key
        ''' </summary>
        ''' <param name="key">DicIndex value</param>
        ''' <remarks>Not use RemoveAt</remarks>
        Private Sub Delete(ByVal key As Long, ByVal cellTypeA As CellKind)
            ' The dictionary entry goes first, then the matching bit flag in DicGrid is cleared
            ' with this instance's mask.
            DelByDicIndex(key)
            CKG.DicGrid.DeleteBitFLG(key, cellTypeA, BitFlgA)
        End Sub

        ''' <summary>
        ''' Delete Item by data row, column
        ''' </summary>
        ''' <param name="row">The first index of Item</param>
        ''' <param name="col">The second index of Item</param>
        ''' <remarks>Use Delete(ByVal key As Long)</remarks>
        Friend Sub Delete(ByVal row As Integer, ByVal col As Integer, ByVal cellTypeA As CellKind)
            ' Builds the key for the given kind and clears both the entry and its bit flag.
            Delete(CkgKsFunc.KeyInt64(row, col, cellTypeA), cellTypeA)
        End Sub

        ''' <summary>
        ''' Delete Item by row and column range
        ''' </summary>
        ''' <param name="row1">A 0-based row index.</param>
        ''' <param name="col1">A 0-based column index.</param>
        ''' <param name="row2">A 0-based row index.</param>
        ''' <param name="col2">A 0-based column index.</param>
        ''' <remarks>Use Delete(ByVal key As Long)</remarks>
        Friend Sub Delete(ByVal row1 As Integer, ByVal col1 As Integer, ByVal row2 As Integer, ByVal col2 As Integer, ByVal cellTypeA As CellKind)
            ' Starts empty and is only filled when the stored keys are scanned instead of the
            ' positions.
            Dim keyDic() As Long = {}
            Select Case cellTypeA
                Case CellKind.Column
                    ' A column range is stored under row -1, so both row ends are pinned to -1 and
                    ' the loops below visit one key per column.
                    row1 = -1
                    row2 = -1
                Case CellKind.Row
                    ' A row range is stored under column -1, so both column ends are pinned to -1
                    ' and the loops below visit one key per row.
                    col1 = -1
                    col2 = -1
                Case CellKind.DefaultCell
                    ' There is a single default key, so the range is ignored and one delete with
                    ' Nothing for row and col is made.
                    Delete(Nothing, Nothing, cellTypeA)
                    Exit Sub
            End Select

            ' For Row or Column kind both ends are pinned to -1, so the area is 0. Those kinds
            ' always visit each position. For a cell range of 10 x 10 = 100 with 30 stored colors and a
            ' DeleteRatio of 3, 90 < 100, so each position is visited instead.
            If cellTypeA = CellKind.Row OrElse cellTypeA = CellKind.Column OrElse DictionaryA.Count * CKG.DeleteRatio < (row2 - row1) * (col2 - col1) Then
                'When Deletion range is wide
                For row As Integer = row1 To row2
                    For col As Integer = col1 To col2
                        ' Deletes by position; a position with no entry only causes a harmless
                        ' miss in the dictionary and a flag clear.
                        Delete(row, col, cellTypeA)
                    Next
                Next
            Else
                'When Existance data is wide
                ReDim keyDic(DictionaryA.Count)
                ' The keys are copied to an array first, because entries are removed inside the
                ' loop and a dictionary's key collection cannot be changed while it is being
                ' enumerated.
                DictionaryA.Keys.CopyTo(keyDic, 0)
                For i As Integer = 0 To keyDic.GetUpperBound(0)
                    ' The helper decides from the key itself whether it lies inside the row and
                    ' column range for this kind; only matching keys are deleted.
                    If CkgKsFunc.IsInKeyInt64(keyDic(i), row1, col1, row2, col2, cellTypeA, -1, -1) Then
                        Delete(keyDic(i), cellTypeA)
                    End If
                Next
            End If
        End Sub

        ''' <summary>
        ''' DictionaryA to Clear
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub Clear()
            ' Empties only the single-cell layer; row and column colors and the bit flags are left
            ' as they are.
            DictionaryA.Clear()
        End Sub

        ''' <summary>
        ''' Add row area and move data to lower
        ''' </summary>
        ''' <param name="firstIndex">Firstindex of add range</param>
        ''' <param name="counts">Counts of add rows</param>
        ''' <remarks></remarks>
        Friend Sub Add(ByVal firstIndex As Integer, ByVal counts As Integer, ByVal cellTypeA As CellKind)
            Dim Pair As Long
            Dim key As Long
            Dim col As Integer
            Dim i As Integer
            Dim row As Integer
            Dim RCValueA As RCValue = Nothing
            Dim ColorA As System.Drawing.Color
            Dim arrayA() As Long = Nothing
            ' Inserts counts rows or columns at firstIndex by moving stored keys down or right by
            ' counts; any other kind throws.
            If cellTypeA = CellKind.Row Then
                ' When the cells stored are at least as many as the positions from firstIndex to
                ' the end of the grid, every position is walked; otherwise only the stored keys
                ' are moved. Example: 10 rows by 4 columns with firstIndex 6 gives (10 - 6) * 4 -
                ' 1 = 15, so 16 or more stored cells take the position walk.
                If DictionaryA.Count > (CKG.DicGrid.Rows - firstIndex) * CKG.DicGrid.Cols - 1 Then
                    'If DictionaryA is more bit than create new answer space then run below
                    For row = CKG.DicGrid.Rows - 1 To firstIndex + counts Step -1 '移動先の方から回さないと移動前の未移動のデータをバッティングするからね。'
                        ' Example: with 10 rows, firstIndex 2 and counts 3, row runs from 9 down
                        ' to 5 and reads rows 6 down to 2, so only positions below DicGrid.Rows
                        ' are written.
                        key = CkgKsFunc.KeyInt64(row - counts, col, CellKind.Row)
                        Pair = CkgKsFunc.KeyInt64(row, col, CellKind.Row)
                        ' A missing source entry removes the destination so that an old color does
                        ' not stay behind at the shifted position.
                        If DictionaryRC.TryGetValue(key, RCValueA) Then
                            DictionaryRC(Pair) = RCValueA
                        Else
                            DictionaryRC.Remove(Pair)
                        End If
                        ' Each cell in the row is copied from counts rows above in the same way as
                        ' the row entry, with a removal when the source is empty.
                        For col = 0 To CKG.DicGrid.Cols - 1
                            key = CkgKsFunc.KeyInt64(row - counts, col, CellKind.Cell)
                            Pair = CkgKsFunc.KeyInt64(row, col, CellKind.Cell)
                            If DictionaryA.TryGetValue(key, ColorA) Then
                                DictionaryA(Pair) = ColorA
                            Else
                                DictionaryA.Remove(Pair)
                            End If
                        Next
                    Next
                    ' The newly opened rows, firstIndex through firstIndex + counts - 1, are
                    ' emptied of row and cell colors, which makes the inserted rows blank.
                    For row = firstIndex To firstIndex + counts - 1 '移動先の方から回さないと移動前の未移動のデータをバッティングするからね。'
                        Pair = CkgKsFunc.KeyInt64(row, col, CellKind.Row)
                        DictionaryRC.Remove(Pair)
                        For col = 0 To CKG.DicGrid.Cols - 1
                            Pair = CkgKsFunc.KeyInt64(row, col, CellKind.Cell)
                            DictionaryA.Remove(Pair)
                        Next
                    Next
                Else
                    ' Key walk: sorted ascending and read from the end, so entries are moved from
                    ' the largest key down; this keeps a moved entry from landing on a key that
                    ' has not been moved yet, provided larger keys belong to later rows.
                    If DictionaryA.Count > 0 Then
                        ReDim arrayA(DictionaryA.Count - 1)
                        DictionaryA.Keys.CopyTo(arrayA, 0)
                        Array.Sort(arrayA)
                        'アイテムに対する処理としては、受け検索出したキーを分解しているだけなので、操作中のキーのセットは不要で配列のセットできれいに回る。
                        For i = arrayA.GetUpperBound(0) To 0 Step -1
                            ' Splits the key back into row and col through the ByRef arguments.
                            CkgKsFunc.FromKeyInt64(arrayA(i), row, col)
                            If row >= firstIndex Then
                                ' The color is written to the key counts rows lower, then the old
                                ' key is dropped; entries above firstIndex are left where they
                                ' are.
                                DictionaryA.Item(CkgKsFunc.KeyInt64(row + counts, col, CellKind.Cell)) = DictionaryA.Item(arrayA(i))
                                DictionaryA.Remove(arrayA(i))
                            End If
                        Next
                    End If
                    If DictionaryRC.Count > 0 Then
                        ReDim arrayA(DictionaryRC.Count - 1)
                        DictionaryRC.Keys.CopyTo(arrayA, 0)
                        Array.Sort(arrayA)
                        'アイテムに対する処理としては、受け検索出したキーを分解しているだけなので、操作中のキーのセットは不要で配列のセットできれいに回る。
                        For i = arrayA.GetUpperBound(0) To 0 Step -1
                            ' Only row entries shift when rows are inserted; column entries
                            ' sharing DictionaryRC keep their keys.
                            If CkgKsFunc.FromKeyInt64(arrayA(i), row, col) = CellKind.Row Then
                                If row >= firstIndex Then
                                    DictionaryRC.Item(CkgKsFunc.KeyInt64(row + counts, col, CellKind.Row)) = DictionaryRC.Item(arrayA(i))
                                    DictionaryRC.Remove(arrayA(i))
                                End If
                            End If
                        Next
                    End If
                End If
            ElseIf cellTypeA = CellKind.Column Then
                ' Column version of the density test: stored cells are compared against (Cols -
                ' firstIndex) * Rows - 1 positions.
                If DictionaryA.Count > (CKG.DicGrid.Cols - firstIndex) * CKG.DicGrid.Rows - 1 Then
                    'If DictionaryA is more bit than create new answer space then run below
                    For col = CKG.DicGrid.Cols - 1 To firstIndex + counts Step -1 '移動先の方から回さないと移動前の未移動のデータをバッティングするからね。'
                        key = CkgKsFunc.KeyInt64(row, col - counts, CellKind.Column)
                        Pair = CkgKsFunc.KeyInt64(row, col, CellKind.Column)
                        If DictionaryRC.TryGetValue(key, RCValueA) Then
                            DictionaryRC(Pair) = RCValueA
                        Else
                            DictionaryRC.Remove(Pair)
                        End If
                        For row = 0 To CKG.DicGrid.Rows - 1
                            key = CkgKsFunc.KeyInt64(row, col - counts, CellKind.Cell)
                            Pair = CkgKsFunc.KeyInt64(row, col, CellKind.Cell)
                            If DictionaryA.TryGetValue(key, ColorA) Then
                                DictionaryA(Pair) = ColorA
                            Else
                                DictionaryA.Remove(Pair)
                            End If
                        Next
                    Next
                    ' The newly opened columns, firstIndex through firstIndex + counts - 1, are
                    ' emptied of column and cell colors.
                    For col = firstIndex To firstIndex + counts - 1 '移動先の方から回さないと移動前の未移動のデータをバッティングするからね。'
                        Pair = CkgKsFunc.KeyInt64(row, col, CellKind.Column)
                        DictionaryRC.Remove(Pair)
                        For row = 0 To CKG.DicGrid.Rows - 1
                            Pair = CkgKsFunc.KeyInt64(row, col, CellKind.Cell)
                            DictionaryA.Remove(Pair)
                        Next
                    Next
                Else
                    ' Key walk for columns, taken when stored cells are fewer than the positions
                    ' right of firstIndex.
                    If DictionaryA.Count > 0 Then
                        ReDim arrayA(DictionaryA.Count - 1)
                        DictionaryA.Keys.CopyTo(arrayA, 0)
                        Array.Sort(arrayA)
                        'アイテムに対する処理としては、受け検索出したキーを分解しているだけなので、操作中のキーのセットは不要で配列のセットできれいに回る。
                        For i = arrayA.GetUpperBound(0) To 0 Step -1
                            CkgKsFunc.FromKeyInt64(arrayA(i), row, col)
                            ' Cells at or right of firstIndex move counts columns right; cells
                            ' left of it stay.
                            If col >= firstIndex Then
                                DictionaryA.Item(CkgKsFunc.KeyInt64(row, col + counts, CellKind.Cell)) = DictionaryA.Item(arrayA(i))
                                DictionaryA.Remove(arrayA(i))
                            End If
                        Next
                    End If
                    If DictionaryRC.Count > 0 Then
                        ReDim arrayA(DictionaryRC.Count - 1)
                        DictionaryRC.Keys.CopyTo(arrayA, 0)
                        Array.Sort(arrayA)
                        'アイテムに対する処理としては、受け検索出したキーを分解しているだけなので、操作中のキーのセットは不要で配列のセットできれいに回る。
                        For i = arrayA.GetUpperBound(0) To 0 Step -1
                            ' Only column entries shift on a column insert; row entries keep their
                            ' keys.
                            If CkgKsFunc.FromKeyInt64(arrayA(i), row, col) = CellKind.Column Then
                                If col >= firstIndex Then
                                    DictionaryRC.Item(CkgKsFunc.KeyInt64(row, col + counts, CellKind.Column)) = DictionaryRC.Item(arrayA(i))
                                    DictionaryRC.Remove(arrayA(i))
                                End If
                            End If
                        Next
                    End If
                End If
            Else
                ' Only Row and Column can be inserted; any other kind raises an error whose text
                ' comes from the owner's resources.
                Throw New InvalidOperationException(CKG.ResMan.GetString("Err029")) '例外処理　"Only set to PadOrientation.Row or PadOrientation.Column."
            End If
        End Sub


        ''' <summary>
        ''' Remove row area and move data to top
        ''' </summary>
        ''' <param name="firstIndex">Firstindex of remove range</param>
        ''' <param name="lastIndex">Lastindex of remove range</param>
        ''' <remarks></remarks>
        Friend Sub Remove(ByVal firstIndex As Integer, ByVal lastIndex As Integer, ByVal cellTypeA As CellKind)
            Dim Pair As Long
            Dim key As Long
            Dim col As Integer
            Dim i As Integer
            Dim row As Integer
            Dim RCValueA As RCValue = Nothing
            Dim ColorA As System.Drawing.Color
            Dim arrayA() As Long = Nothing
            ' Deletes rows or columns firstIndex through lastIndex and moves later ones up or left
            ' by lastIndex - firstIndex + 1.
            If cellTypeA = CellKind.Row Then
                ' Density test against the positions after lastIndex: with 10 rows, 4 columns and
                ' lastIndex 4, (10 - 4 - 1) * 4 - 1 = 19, so 20 or more stored cells take the
                ' position walk.
                If DictionaryA.Count > (CKG.DicGrid.Rows - lastIndex - 1) * CKG.DicGrid.Cols - 1 Then
                    ' Example: with firstIndex 2 and lastIndex 4 the shift is 3, so rows 5 through
                    ' 9 are copied into rows 2 through 6 in ascending order, each destination
                    ' being read before it is overwritten.
                    For row = lastIndex + 1 To CKG.DicGrid.Rows - 1
                        key = CkgKsFunc.KeyInt64(row, col, CellKind.Row)
                        Pair = CkgKsFunc.KeyInt64(row - (lastIndex - firstIndex + 1), col, CellKind.Row)
                        ' A missing source removes the destination, so a deleted row's color does
                        ' not survive at the position that now holds a later row.
                        If DictionaryRC.TryGetValue(key, RCValueA) Then
                            DictionaryRC(Pair) = RCValueA
                        Else
                            DictionaryRC.Remove(Pair)
                        End If
                        For col = 0 To CKG.DicGrid.Cols - 1
                            key = CkgKsFunc.KeyInt64(row, col, CellKind.Cell)
                            Pair = CkgKsFunc.KeyInt64(row - (lastIndex - firstIndex + 1), col, CellKind.Cell)
                            If DictionaryA.TryGetValue(key, ColorA) Then
                                DictionaryA(Pair) = ColorA
                            Else
                                DictionaryA.Remove(Pair)
                            End If
                        Next
                    Next
                Else
                    ' Key walk for rows, run in ascending key order, the reverse of Add, because
                    ' entries now move toward smaller rows.
                    If DictionaryA.Count > 0 Then
                        ReDim arrayA(DictionaryA.Count - 1)
                        DictionaryA.Keys.CopyTo(arrayA, 0)
                        Array.Sort(arrayA)
                        'アイテムに対する処理としては、受け検索出したキーを分解しているだけなので、操作中のキーのセットは不要で配列のセットできれいに回る。
                        For i = 0 To arrayA.GetUpperBound(0)
                            CkgKsFunc.FromKeyInt64(arrayA(i), row, col)
                            ' Entries inside the deleted range are dropped; entries after it move
                            ' up by the range size; entries before firstIndex stay.
                            If row >= firstIndex And row <= lastIndex Then
                                DictionaryA.Remove(arrayA(i))
                            ElseIf row > lastIndex Then
                                ' Example: deleting rows 2 through 4 sends a cell at row 7 to row
                                ' 4, which was either dropped or moved earlier when walking upward
                                ' by row.
                                DictionaryA.Item(CkgKsFunc.KeyInt64(row - (lastIndex - firstIndex + 1), col, CellKind.Cell)) = DictionaryA.Item(arrayA(i))
                                DictionaryA.Remove(arrayA(i))
                            End If
                        Next
                    End If
                    If DictionaryRC.Count > 0 Then
                        ReDim arrayA(DictionaryRC.Count - 1)
                        DictionaryRC.Keys.CopyTo(arrayA, 0)
                        Array.Sort(arrayA)
                        'アイテムに対する処理としては、受け検索出したキーを分解しているだけなので、操作中のキーのセットは不要で配列のセットできれいに回る。
                        For i = 0 To arrayA.GetUpperBound(0)
                            ' Only row entries are shifted or dropped here; column entries in
                            ' DictionaryRC are not affected by deleting rows.
                            If CkgKsFunc.FromKeyInt64(arrayA(i), row, col) = CellKind.Row Then
                                If row >= firstIndex And row <= lastIndex Then
                                    DictionaryRC.Remove(arrayA(i))
                                ElseIf row > lastIndex Then
                                    DictionaryRC.Item(CkgKsFunc.KeyInt64(row - (lastIndex - firstIndex + 1), col, CellKind.Row)) = DictionaryRC.Item(arrayA(i))
                                    DictionaryRC.Remove(arrayA(i))
                                End If
                            End If
                        Next
                    End If
                End If
            ElseIf cellTypeA = CellKind.Column Then
                ' Column density test; it measures from firstIndex, while the row test measures
                ' from lastIndex + 1.
                If DictionaryA.Count > (CKG.DicGrid.Cols - firstIndex) * CKG.DicGrid.Rows - 1 Then
                    ' Columns after lastIndex are copied left by the range size in ascending
                    ' order, removing destinations whose source is empty.
                    For col = lastIndex + 1 To CKG.DicGrid.Cols - 1
                        key = CkgKsFunc.KeyInt64(row, col, CellKind.Column)
                        Pair = CkgKsFunc.KeyInt64(row, col - (lastIndex - firstIndex + 1), CellKind.Column)
                        If DictionaryRC.TryGetValue(key, RCValueA) Then
                            DictionaryRC(Pair) = RCValueA
                        Else
                            DictionaryRC.Remove(Pair)
                        End If
                        For row = 0 To CKG.DicGrid.Rows - 1
                            key = CkgKsFunc.KeyInt64(row, col, CellKind.Cell)
                            Pair = CkgKsFunc.KeyInt64(row, col - (lastIndex - firstIndex + 1), CellKind.Cell)
                            If DictionaryA.TryGetValue(key, ColorA) Then
                                DictionaryA(Pair) = ColorA
                            Else
                                DictionaryA.Remove(Pair)
                            End If
                        Next
                    Next
                Else
                    If DictionaryA.Count > 0 Then
                        ReDim arrayA(DictionaryA.Count - 1)
                        DictionaryA.Keys.CopyTo(arrayA, 0)
                        Array.Sort(arrayA)
                        'アイテムに対する処理としては、受け検索出したキーを分解しているだけなので、操作中のキーのセットは不要で配列のセットできれいに回る。
                        For i = 0 To arrayA.GetUpperBound(0)
                            ' The key is split, then each cell is dropped, moved left or left
                            ' alone by its column, as in the row case.
                            CkgKsFunc.FromKeyInt64(arrayA(i), row, col)
                            If col >= firstIndex And col <= lastIndex Then
                                DictionaryA.Remove(arrayA(i))
                            ElseIf col > lastIndex Then
                                DictionaryA.Item(CkgKsFunc.KeyInt64(row, col - (lastIndex - firstIndex + 1), CellKind.Cell)) = DictionaryA.Item(arrayA(i))
                                DictionaryA.Remove(arrayA(i))
                            End If
                        Next
                    End If
                    If DictionaryRC.Count > 0 Then
                        ReDim arrayA(DictionaryRC.Count - 1)
                        DictionaryRC.Keys.CopyTo(arrayA, 0)
                        Array.Sort(arrayA)
                        'アイテムに対する処理としては、受け検索出したキーを分解しているだけなので、操作中のキーのセットは不要で配列のセットできれいに回る。
                        For i = 0 To arrayA.GetUpperBound(0)
                            ' Only column entries are shifted or dropped when columns are deleted.
                            If CkgKsFunc.FromKeyInt64(arrayA(i), row, col) = CellKind.Column Then
                                If col >= firstIndex And col <= lastIndex Then
                                    DictionaryRC.Remove(arrayA(i))
                                ElseIf col > lastIndex Then
                                    DictionaryRC.Item(CkgKsFunc.KeyInt64(row, col - (lastIndex - firstIndex + 1), CellKind.Column)) = DictionaryRC.Item(arrayA(i))
                                    DictionaryRC.Remove(arrayA(i))
                                End If
                            End If
                        Next
                    End If
                End If
            Else
                ' Only Row and Column can be deleted; any other kind raises the same
                ' resource-based error as Add.
                Throw New InvalidOperationException(CKG.ResMan.GetString("Err029")) '例外処理　"Only set to PadOrientation.Row or PadOrientation.Column."
            End If
        End Sub

        Friend Sub New(ByVal RaltaLiaA As RaltaLia, ByVal bitFlg As Integer, Optional ByVal framePosition As FramePosition = FramePosition.NotFrame)
            ' The owner and its key helper must both be set before any other member is called,
            ' since every lookup and edit goes through them.
            CKG = RaltaLiaA
            CkgKsFunc = RaltaLiaA.ZenneRen
            ' Turns the bit position into a mask, for example bitFlg 3 gives 2 ^ 3 = 8; the power
            ' is computed as a Double and then converted to Long.
            BitFlgA = CLng(2 ^ (bitFlg))
            FramePosA = framePosition
            ' Both dictionaries start empty, so every lookup misses and GetValue returns the
            ' fallback color until Edit is called.
            DictionaryA = New Dictionary(Of Long, System.Drawing.Color)
            DictionaryRC = New Dictionary(Of Long, RCValue)
        End Sub
    End Class

End Namespace
