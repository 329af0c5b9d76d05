' Keeps icon settings for a grid at four levels (single cell, whole row, whole column and a
' default) and works out which one applies to a given cell. Cell icons live in one dictionary, and
' row and column icons live in another, each stamped with a priority. Both dictionaries are keyed
' by Int64 values that the ZenneRen helper builds from, and decodes back into, row, column and
' CellKind. GetValue checks the cell entry first, then the higher-priority row or column entry,
' then the default. Edit and Delete keep the grid's bit flags in step with the dictionaries
' through DicGrid, while Add and Remove re-key stored entries when rows or columns are inserted or
' removed.
Namespace Infrastructure

    ''' <summary>
    ''' Each instance owns its own single-bit mask and passes it to DicGrid whenever it stores or
    ''' removes a keyed entry.
    ''' </summary>
    Friend Class DictIcon
        ''' <summary>
        ''' Single-bit mask set in the constructor as 2 raised to the bitFlg argument.
        ''' </summary>
        Friend ReadOnly Property BitFlg As Int64
            Get
                Return BitFlgA
            End Get
        End Property

        ''' <summary>
        ''' CKG supplies the grid (DicGrid), the priority stamp, the delete ratio and the resource
        ''' strings. CkgKsFunc builds and decodes the Int64 keys.
        ''' </summary>
        Private CKG As RaltaLia, CkgKsFunc As ZenneRen
        ''' <summary>
        ''' DictionaryA holds per-cell icons. DictionaryRC holds row and column icons together with
        ''' the priority they were stamped with, so both kinds share one dictionary and differ only
        ''' by key.
        ''' </summary>
        Private ReadOnly DictionaryA As New Generic.Dictionary(Of Int64, System.Drawing.Icon), DictionaryRC As New Generic.Dictionary(Of Int64, RCValue)
        Private BitFlgA As Int64

        ''' <summary>
        ''' Looks up only the row-level entry, keyed with column -1; cell and column entries are not
        ''' consulted. On a miss the ByRef arguments are left as the caller passed them.
        ''' </summary>
        Friend Function TryGetRowValue(ByVal row As Int32, ByRef value As System.Drawing.Icon, ByRef priorityOrder As Int32) As Boolean
            Dim RcValue As New RCValue
            If DictionaryRC.TryGetValue(CkgKsFunc.KeyInt64(row, -1, CellKind.Row), RcValue) Then
                value = RcValue.Value
                priorityOrder = RcValue.PriorityOrder
                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' Column counterpart of TryGetRowValue, keyed with row -1.
        ''' </summary>
        Friend Function TryGetColValue(ByVal Col As Int32, ByRef value As System.Drawing.Icon, ByRef priorityOrder As Int32) As Boolean
            Dim RcValue As New RCValue
            If DictionaryRC.TryGetValue(CkgKsFunc.KeyInt64(-1, Col, CellKind.Column), RcValue) Then
                value = RcValue.Value
                priorityOrder = RcValue.PriorityOrder
                Return True
            Else
                Return False
            End If
        End Function
        ''' <summary>
        ''' Returns only an icon set on the cell itself, with no fallback to row, column or default.
        ''' </summary>
        Friend Function TryGetCellValue(ByVal row As Int32, ByVal col As Int32, ByRef value As System.Drawing.Icon) As Boolean
            Return DictionaryA.TryGetValue(CkgKsFunc.KeyInt64(row, col, CellKind.Cell), value)
        End Function

        ''' <summary>
        ''' Works out the icon to show. Row and Column kinds read the row or column entry, or else
        ''' the default. Cell applies the full precedence chain. DefaultCell and any other kind give
        ''' the default icon, which is Nothing until Edit sets it.
        ''' </summary>
        Friend Function GetValue(ByVal row As Int32, ByVal col As Int32, ByVal cellTypeA As CellKind) As System.Drawing.Icon
            Select Case cellTypeA
                Case CellKind.Row, CellKind.Column
                    Dim RcValue As New RCValue
                    If DictionaryRC.TryGetValue(CkgKsFunc.KeyInt64(row, col, cellTypeA), RcValue) Then
                        Return RcValue.Value
                    Else
                        Return TemplateVal
                    End If

                Case CellKind.Cell
                    Dim ValueA As System.Drawing.Icon = Nothing
                    ' A cell-level icon beats any row or column icon.
                    If DictionaryA.TryGetValue(CkgKsFunc.KeyInt64(row, col, cellTypeA), ValueA) Then Return ValueA

                    Dim RowRcValue As New RCValue
                    Dim ColRcValue As New RCValue
                    ' On a miss, TryGetValue leaves a zeroed structure, so the priority is forced
                    ' to -1. Without this, a missing entry would tie with, or beat, a present one
                    ' stamped 0.
                    If Not DictionaryRC.TryGetValue(CkgKsFunc.KeyInt64(row, col, CellKind.Row), RowRcValue) Then
                        RowRcValue.PriorityOrder = -1
                    End If
                    If Not DictionaryRC.TryGetValue(CkgKsFunc.KeyInt64(row, col, CellKind.Column), ColRcValue) Then
                        ColRcValue.PriorityOrder = -1
                    End If
                    ' For example, a row stamped 5 and a missing column (-1) returns the row icon,
                    ' and a column stamped 7 over a row stamped 5 returns the column icon. Equal
                    ' priorities, including both missing, fall through to the default.
                    If RowRcValue.PriorityOrder > ColRcValue.PriorityOrder Then
                        Return RowRcValue.Value
                    ElseIf ColRcValue.PriorityOrder > RowRcValue.PriorityOrder Then
                        Return ColRcValue.Value
                    Else
                        Return TemplateVal
                    End If

                Case CellKind.DefaultCell
                    Return TemplateVal

                Case Else
                    Return TemplateVal
            End Select
        End Function

        ''' <summary>
        ''' Stores newValue at the level given by cellTypeA and, for keyed levels, sets this
        ''' instance's flag for the key in the grid.
        ''' </summary>
        Friend Sub Edit(ByVal row As Int32, ByVal col As Int32, ByVal cellTypeA As CellKind, _
                        ByVal newValue As System.Drawing.Icon)
            Select Case cellTypeA
                Case CellKind.Row, CellKind.Column
                    Dim key As Int64 = CkgKsFunc.KeyInt64(row, col, cellTypeA)
                    Dim RcValue As New RCValue
                    ' GetValue compares this stamp, taken from CKG.SeqPriorityOrder at edit time,
                    ' when a cell has both a row and a column icon.
                    RcValue.PriorityOrder = CKG.SeqPriorityOrder
                    RcValue.Value = newValue
                    DictionaryRC(key) = RcValue
                    CKG.DicGrid.EditBitFLG(key, cellTypeA, BitFlgA)
                    ' After a row or column icon is set, any cell-level icons inside it are
                    ' deleted, so every cell there resolves to the new icon. The range runs from
                    ' index 0 up to the grid's Cols or Rows count, and the step is skipped when
                    ' the grid has no rows or no columns.
                    If CKG.DicGrid.Cols > 0 AndAlso CKG.DicGrid.Rows > 0 Then
                        Select Case cellTypeA
                            Case CellKind.Row
                                Delete(row, 0, row, CKG.DicGrid.Cols, CellKind.Cell)
                            Case CellKind.Column
                                Delete(0, col, CKG.DicGrid.Rows, col, CellKind.Cell)
                        End Select
                    End If
                Case CellKind.Cell
                    Dim key As Int64 = CkgKsFunc.KeyInt64(row, col, cellTypeA)
                    DictionaryA(key) = newValue
                    CKG.DicGrid.EditBitFLG(key, cellTypeA, BitFlgA)
                Case CellKind.DefaultCell
                    ' The default has no key and no bit flag; it serves only as the last fallback
                    ' in GetValue.
                    TemplateVal = newValue
            End Select
        End Sub

        ''' <summary>
        ''' Chooses the dictionary from the key value alone. Keys of 1e18 and above are removed from
        ''' the row/column dictionary, and smaller ones from the cell dictionary. Removing an absent
        ''' key does nothing, and the grid's flag is not touched here.
        ''' </summary>
        Friend Sub DelByDicIndex(ByVal key As Int64)
            If key >= 1000000000000000000 Then
                DictionaryRC.Remove(key)
            Else
                DictionaryA.Remove(key)
            End If
        End Sub

        ''' <summary>
        ''' Removes the entry and clears this instance's bit for that key in the grid, so the
        ''' dictionaries and the flags stay in step.
        ''' </summary>
        Private Sub Delete(ByVal key As Int64, ByVal cellTypeA As CellKind)
            DelByDicIndex(key)
            CKG.DicGrid.DeleteBitFLG(key, cellTypeA, BitFlgA)
        End Sub
        Friend Sub Delete(ByVal row As Int32, ByVal col As Int32, ByVal cellTypeA As CellKind)
            Delete(CkgKsFunc.KeyInt64(row, col, cellTypeA), cellTypeA)
        End Sub
        ''' <summary>
        ''' Deletes every entry of kind cellTypeA inside the rectangle row1..row2 by col1..col2,
        ''' with both ends included.
        ''' </summary>
        Friend Sub Delete(ByVal row1 As Int32, ByVal col1 As Int32, ByVal row2 As Int32, ByVal col2 As Int32, ByVal cellTypeA As CellKind)
            Dim keyArray As Int64() = New Int64() {}
            Dim row As Int32, col As Int32
            Select Case cellTypeA
                ' For Column the row bounds are forced to -1, and for Row the column bounds are,
                ' matching how these kinds are keyed by the Try methods above.
                Case CellKind.Column
                    row1 = -1
                    row2 = -1
                Case CellKind.Row
                    col1 = -1
                    col2 = -1
                ' DefaultCell goes to the single-key Delete with row and col still at 0, then
                ' returns.
                Case CellKind.DefaultCell
                    Delete(row, col, cellTypeA)
                    Exit Sub
            End Select
            ' Chooses between visiting every coordinate of the rectangle and scanning the stored
            ' keys, by comparing the cell count times CKG.DeleteRatio with the rectangle's width
            ' times height. For Row and Column one bound pair is -1 to -1, so that product is 0.
            ' It is also 0 for Edit's call on row 4 of a 10-column grid: (4-4)*(10-0).
            If DictionaryA.Count * CKG.DeleteRatio < (row2 - row1) * (col2 - col1) Then
                For row = row1 To row2
                    For col = col1 To col2
                        Delete(row, col, cellTypeA)
                    Next
                Next
            Else
                ' Keys are copied to an array first, because removing from a Dictionary while
                ' enumerating its Keys throws InvalidOperationException. Cell deletes scan the
                ' cell keys; row and column deletes scan the row/column keys.
                If cellTypeA = CellKind.Cell Then
                    ReDim keyArray(DictionaryA.Count)
                    DictionaryA.Keys.CopyTo(keyArray, 0)
                Else
                    ReDim keyArray(DictionaryRC.Count - 1)
                    DictionaryRC.Keys.CopyTo(keyArray, 0)
                End If
                For key_index As Int32 = 0 To keyArray.GetUpperBound(0)
                    ' IsInKeyInt64 decides from the key whether it lies in the rectangle for this
                    ' kind. Matching keys go through Delete so their grid flag is cleared as well.
                    If CkgKsFunc.IsInKeyInt64(keyArray(key_index), row1, col1, row2, col2, cellTypeA, -1, -1) Then
                        Delete(keyArray(key_index), cellTypeA)
                    End If
                Next
            End If
        End Sub
        ''' <summary>
        ''' Empties only the cell dictionary; row/column entries, the default and the grid flags
        ''' stay as they are.
        ''' </summary>
        Private Sub Clear()
            DictionaryA.Clear()
        End Sub

        ''' <summary>
        ''' Makes room for counts new rows or columns at firstIndex by moving stored cell and
        ''' row/column entries at or after firstIndex counts places further on. Only Row and Column
        ''' are accepted. The moves write the dictionaries directly, without calling the grid's flag
        ''' methods.
        ''' </summary>
        Friend Sub Add(ByVal firstIndex As Int32, ByVal counts As Int32, ByVal cellTypeA As CellKind)
            Dim key1 As Int64, key2 As Int64
            Dim col As Int32, key_index As Int32, row As Int32, RcValue As New RCValue
            Dim Value As System.Drawing.Icon = Nothing
            Dim keyArray As Int64() = Nothing
            Select Case cellTypeA
                Case CellKind.Row
                    ' Two strategies. When the cell dictionary holds more entries than there are
                    ' grid cells from firstIndex onward, less one, the grid is walked; otherwise
                    ' only the stored keys are moved. With Rows 10, Cols 5 and firstIndex 2, the
                    ' limit is (10-2)*5-1 = 39.
                    If DictionaryA.Count > (CKG.DicGrid.Rows - firstIndex) * CKG.DicGrid.Cols - 1 Then
                        ' Copies from the bottom up so each source row, row-counts, is read before
                        ' anything overwrites it. For example, with Rows 10, firstIndex 2 and
                        ' counts 3, rows 9 to 5 receive rows 6 to 2, an absent source removes the
                        ' target, and rows 2 to 4 are then cleared below.
                        For row = CKG.DicGrid.Rows - 1 To firstIndex + counts Step -1
                            key1 = CkgKsFunc.KeyInt64(row - counts, col, CellKind.Row)
                            key2 = CkgKsFunc.KeyInt64(row, col, CellKind.Row)
                            If DictionaryRC.TryGetValue(key1, RcValue) Then
                                DictionaryRC(key2) = RcValue
                            Else
                                DictionaryRC.Remove(key2)
                            End If
                            For col = 0 To CKG.DicGrid.Cols - 1
                                key1 = CkgKsFunc.KeyInt64(row - counts, col, CellKind.Cell)
                                key2 = CkgKsFunc.KeyInt64(row, col, CellKind.Cell)
                                If DictionaryA.TryGetValue(key1, Value) Then
                                    DictionaryA(key2) = Value
                                Else
                                    DictionaryA.Remove(key2)
                                End If
                            Next
                        Next

                        ' The inserted rows start empty at both row and cell level.
                        For row = firstIndex To firstIndex + counts - 1
                            key2 = CkgKsFunc.KeyInt64(row, col, CellKind.Row)
                            DictionaryRC.Remove(key2)
                            For col = 0 To CKG.DicGrid.Cols - 1
                                key2 = CkgKsFunc.KeyInt64(row, col, CellKind.Cell)
                                DictionaryA.Remove(key2)
                            Next
                        Next
                    Else
                        ' Sparse path. Keys are snapshotted, sorted and processed from the highest
                        ' down, each decoded by FromKeyInt64 into row and col. Entries at or
                        ' beyond firstIndex are re-keyed counts rows further on, and the old key
                        ' is removed.
                        If DictionaryA.Count > 0 Then
                            ReDim keyArray(DictionaryA.Count - 1)
                            DictionaryA.Keys.CopyTo(keyArray, 0)
                            Array.Sort(keyArray)
                            For key_index = keyArray.GetUpperBound(0) To 0 Step -1
                                CkgKsFunc.FromKeyInt64(keyArray(key_index), row, col)
                                If row >= firstIndex Then
                                    DictionaryA(CkgKsFunc.KeyInt64(row + counts, col, CellKind.Cell)) = DictionaryA(keyArray(key_index))
                                    DictionaryA.Remove(keyArray(key_index))
                                End If
                            Next
                        End If
                        If DictionaryRC.Count > 0 Then
                            ReDim keyArray(DictionaryRC.Count - 1)
                            DictionaryRC.Keys.CopyTo(keyArray, 0)
                            Array.Sort(keyArray)
                            For key_index = keyArray.GetUpperBound(0) To 0 Step -1
                                ' FromKeyInt64 returns the kind held in the key, so only row
                                ' entries are moved here and column entries keep their keys.
                                If CkgKsFunc.FromKeyInt64(keyArray(key_index), row, col) = CellKind.Row AndAlso _
                                    row >= firstIndex Then
                                    DictionaryRC(CkgKsFunc.KeyInt64(row + counts, col, CellKind.Row)) = DictionaryRC(keyArray(key_index))
                                    DictionaryRC.Remove(keyArray(key_index))
                                End If
                            Next
                        End If
                    End If
                ' Column insertion mirrors the row case with rows and columns swapped.
                Case CellKind.Column
                    If DictionaryA.Count > (CKG.DicGrid.Cols - firstIndex) * CKG.DicGrid.Rows - 1 Then
                        ' For example, with Cols 8, firstIndex 1 and counts 2, columns 7 to 3
                        ' receive columns 5 to 1, and columns 1 and 2 are then cleared.
                        For col = CKG.DicGrid.Cols - 1 To firstIndex + counts Step -1
                            key1 = CkgKsFunc.KeyInt64(row, col - counts, CellKind.Column)
                            key2 = CkgKsFunc.KeyInt64(row, col, CellKind.Column)
                            If DictionaryRC.TryGetValue(key1, RcValue) Then
                                DictionaryRC(key2) = RcValue
                            Else
                                DictionaryRC.Remove(key2)
                            End If
                            For row = 0 To CKG.DicGrid.Rows - 1
                                key1 = CkgKsFunc.KeyInt64(row, col - counts, CellKind.Cell)
                                key2 = CkgKsFunc.KeyInt64(row, col, CellKind.Cell)
                                If DictionaryA.TryGetValue(key1, Value) Then
                                    DictionaryA(key2) = Value
                                Else
                                    DictionaryA.Remove(key2)
                                End If
                            Next
                        Next

                        For col = firstIndex To firstIndex + counts - 1
                            key2 = CkgKsFunc.KeyInt64(row, col, CellKind.Column)
                            DictionaryRC.Remove(key2)
                            For row = 0 To CKG.DicGrid.Rows - 1
                                key2 = CkgKsFunc.KeyInt64(row, col, CellKind.Cell)
                                DictionaryA.Remove(key2)
                            Next
                        Next
                    Else
                        If DictionaryA.Count > 0 Then
                            ReDim keyArray(DictionaryA.Count - 1)
                            DictionaryA.Keys.CopyTo(keyArray, 0)
                            Array.Sort(keyArray)
                            For key_index = keyArray.GetUpperBound(0) To 0 Step -1
                                CkgKsFunc.FromKeyInt64(keyArray(key_index), row, col)
                                If col >= firstIndex Then
                                    DictionaryA(CkgKsFunc.KeyInt64(row, col + counts, CellKind.Cell)) = DictionaryA(keyArray(key_index))
                                    DictionaryA.Remove(keyArray(key_index))
                                End If
                            Next
                        End If
                        If DictionaryRC.Count > 0 Then
                            ReDim keyArray(DictionaryRC.Count - 1)
                            DictionaryRC.Keys.CopyTo(keyArray, 0)
                            Array.Sort(keyArray)
                            For key_index = keyArray.GetUpperBound(0) To 0 Step -1
                                ' Only column entries are shifted; row entries keep their keys.
                                If CkgKsFunc.FromKeyInt64(keyArray(key_index), row, col) = CellKind.Column AndAlso _
                                    col >= firstIndex Then
                                    DictionaryRC(CkgKsFunc.KeyInt64(row, col + counts, CellKind.Column)) = DictionaryRC(keyArray(key_index))
                                    DictionaryRC.Remove(keyArray(key_index))
                                End If
                            Next
                        End If

                    End If
                Case Else
                    ' Insertion of any kind other than Row or Column raises the resource message
                    ' Err029.
                    Throw New InvalidOperationException(CKG.ResMan.GetString("Err029"))
            End Select
        End Sub

        ''' <summary>
        ''' Deletes rows or columns firstIndex through lastIndex, inclusive, and closes the gap by
        ''' moving every later entry back by lastIndex - firstIndex + 1. As in Add, it uses either a
        ''' grid walk or a key walk, depending on how full the cell dictionary is.
        ''' </summary>
        Friend Sub Remove(ByVal firstIndex As Int32, ByVal lastIndex As Int32, ByVal cellTypeA As CellKind)
            Dim key1 As Int64, key2 As Int64
            Dim col As Int32, key_index As Int32, row As Int32, RcValue As New RCValue
            Dim Value As System.Drawing.Icon = Nothing
            Dim keyArray As Int64() = Nothing
            Select Case cellTypeA
                Case CellKind.Row
                    ' The grid walk is used when the cell dictionary holds more entries than the
                    ' cells after lastIndex, less one.
                    If DictionaryA.Count > (CKG.DicGrid.Rows - lastIndex - 1) * CKG.DicGrid.Cols - 1 Then
                        ' Walks upward in ascending order. Each write lands shift rows above the
                        ' row being read, on a row that has already been read. For example, with
                        ' Rows 10, firstIndex 2 and lastIndex 4, the shift is 3: rows 5 to 9 land
                        ' on rows 2 to 6, and rows 7 to 9 are then cleared.
                        For row = lastIndex + 1 To CKG.DicGrid.Rows - 1
                            key1 = CkgKsFunc.KeyInt64(row, col, CellKind.Row)
                            key2 = CkgKsFunc.KeyInt64(row - (lastIndex - firstIndex + 1), col, CellKind.Row)
                            If DictionaryRC.TryGetValue(key1, RcValue) Then
                                DictionaryRC(key2) = RcValue
                            Else
                                DictionaryRC.Remove(key2)
                            End If
                            For col = 0 To CKG.DicGrid.Cols - 1
                                key1 = CkgKsFunc.KeyInt64(row, col, CellKind.Cell)
                                key2 = CkgKsFunc.KeyInt64(row - (lastIndex - firstIndex + 1), col, CellKind.Cell)
                                If DictionaryA.TryGetValue(key1, Value) Then
                                    DictionaryA(key2) = Value
                                Else
                                    DictionaryA.Remove(key2)
                                End If
                            Next
                        Next
                        For row = CKG.DicGrid.Rows - (lastIndex - firstIndex + 1) To CKG.DicGrid.Rows - 1
                            key2 = CkgKsFunc.KeyInt64(row, col, CellKind.Row)
                            DictionaryRC.Remove(key2)
                            For col = 0 To CKG.DicGrid.Cols - 1
                                key2 = CkgKsFunc.KeyInt64(row, col, CellKind.Cell)
                                DictionaryA.Remove(key2)
                            Next
                        Next
                    Else
                        ' Key walk in ascending order. Entries in the removed range are dropped,
                        ' later ones are re-keyed shift rows earlier, and earlier ones are left
                        ' alone.
                        If DictionaryA.Count > 0 Then
                            ReDim keyArray(DictionaryA.Count - 1)
                            DictionaryA.Keys.CopyTo(keyArray, 0)
                            Array.Sort(keyArray)
                            For key_index = 0 To keyArray.GetUpperBound(0)
                                CkgKsFunc.FromKeyInt64(keyArray(key_index), row, col)
                                If row >= firstIndex And row <= lastIndex Then
                                    DictionaryA.Remove(keyArray(key_index))
                                ElseIf row > lastIndex Then
                                    DictionaryA(CkgKsFunc.KeyInt64(row - (lastIndex - firstIndex + 1), col, CellKind.Cell)) = DictionaryA(keyArray(key_index))
                                    DictionaryA.Remove(keyArray(key_index))
                                End If
                            Next
                        End If
                        If DictionaryRC.Count > 0 Then
                            ReDim keyArray(DictionaryRC.Count - 1)
                            DictionaryRC.Keys.CopyTo(keyArray, 0)
                            Array.Sort(keyArray)
                            For key_index = 0 To keyArray.GetUpperBound(0)
                                ' Only row entries take part; column entries in DictionaryRC keep
                                ' their keys.
                                If CkgKsFunc.FromKeyInt64(keyArray(key_index), row, col) = CellKind.Row Then
                                    If row >= firstIndex And row <= lastIndex Then
                                        DictionaryRC.Remove(keyArray(key_index))
                                    ElseIf row > lastIndex Then
                                        DictionaryRC(CkgKsFunc.KeyInt64(row - (lastIndex - firstIndex + 1), col, CellKind.Row)) = DictionaryRC(keyArray(key_index))
                                        DictionaryRC.Remove(keyArray(key_index))
                                    End If
                                End If
                            Next
                        End If
                    End If
                Case CellKind.Column
                    ' Column removal mirrors the row case. Here the threshold counts the cells
                    ' from firstIndex onward across all rows.
                    If DictionaryA.Count > (CKG.DicGrid.Cols - firstIndex) * CKG.DicGrid.Rows - 1 Then
                        For col = lastIndex + 1 To CKG.DicGrid.Cols - 1
                            key1 = CkgKsFunc.KeyInt64(row, col, CellKind.Column)
                            key2 = CkgKsFunc.KeyInt64(row, col - (lastIndex - firstIndex + 1), CellKind.Column)
                            If DictionaryRC.TryGetValue(key1, RcValue) Then
                                DictionaryRC(key2) = RcValue
                            Else
                                DictionaryRC.Remove(key2)
                            End If
                            For row = 0 To CKG.DicGrid.Rows - 1
                                key1 = CkgKsFunc.KeyInt64(row, col, CellKind.Cell)
                                key2 = CkgKsFunc.KeyInt64(row, col - (lastIndex - firstIndex + 1), CellKind.Cell)
                                If DictionaryA.TryGetValue(key1, Value) Then
                                    DictionaryA(key2) = Value
                                Else
                                    DictionaryA.Remove(key2)
                                End If
                            Next
                        Next
                        ' For example, with Cols 6, firstIndex 1 and lastIndex 2, the shift is 2:
                        ' columns 3 to 5 land on columns 1 to 3, and columns 4 and 5 are then
                        ' cleared.
                        For col = CKG.DicGrid.Cols - (lastIndex - firstIndex + 1) To CKG.DicGrid.Cols - 1
                            key2 = CkgKsFunc.KeyInt64(row, col, CellKind.Column)
                            DictionaryRC.Remove(key2)
                            For row = 0 To CKG.DicGrid.Rows - 1
                                key2 = CkgKsFunc.KeyInt64(row, col, CellKind.Cell)
                                DictionaryA.Remove(key2)
                            Next
                        Next
                    Else
                        If DictionaryA.Count > 0 Then
                            ReDim keyArray(DictionaryA.Count - 1)
                            DictionaryA.Keys.CopyTo(keyArray, 0)
                            Array.Sort(keyArray)
                            For key_index = 0 To keyArray.GetUpperBound(0)
                                CkgKsFunc.FromKeyInt64(keyArray(key_index), row, col)
                                If col >= firstIndex And col <= lastIndex Then
                                    DictionaryA.Remove(keyArray(key_index))
                                ElseIf col > lastIndex Then
                                    DictionaryA(CkgKsFunc.KeyInt64(row, col - (lastIndex - firstIndex + 1), CellKind.Cell)) = DictionaryA(keyArray(key_index))
                                    DictionaryA.Remove(keyArray(key_index))
                                End If
                            Next
                        End If
                        If DictionaryRC.Count > 0 Then
                            ReDim keyArray(DictionaryRC.Count - 1)
                            DictionaryRC.Keys.CopyTo(keyArray, 0)
                            Array.Sort(keyArray)
                            For key_index = 0 To keyArray.GetUpperBound(0)
                                ' Only column entries are moved or dropped.
                                If CkgKsFunc.FromKeyInt64(keyArray(key_index), row, col) = CellKind.Column Then
                                    If col >= firstIndex And col <= lastIndex Then
                                        DictionaryRC.Remove(keyArray(key_index))
                                    ElseIf col > lastIndex Then
                                        DictionaryRC(CkgKsFunc.KeyInt64(row, col - (lastIndex - firstIndex + 1), CellKind.Column)) = DictionaryRC(keyArray(key_index))
                                        DictionaryRC.Remove(keyArray(key_index))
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
        ''' Stores the owner and its key helper, and turns the bit index into a mask: bitFlg 3 gives
        ''' 2^3 = 8. The power is computed as a Double and then converted to Int64.
        ''' </summary>
        Friend Sub New(ByVal RaltaLiaA As RaltaLia, ByVal bitFlg As Int32, Optional ByVal framePosition As FramePosition = FramePosition.NotFrame)
            CKG = RaltaLiaA
            CkgKsFunc = RaltaLiaA.ZenneRen
            BitFlgA = CType(2 ^ bitFlg, Int64)
            FramePosA = framePosition
        End Sub

        ''' <summary>
        ''' Value type, so TryGetValue hands back a copy, and changing that copy does not alter the
        ''' stored entry.
        ''' </summary>
        Private Structure RCValue
            Friend Value As System.Drawing.Icon
            Friend PriorityOrder As Int32
        End Structure
        ''' <summary>
        ''' Default icon that GetValue returns when no cell, row or column entry decides; it starts
        ''' as Nothing.
        ''' </summary>
        Private TemplateVal As System.Drawing.Icon = Nothing
        Private FramePosA As FramePosition


    End Class


End Namespace
