' Stores images for a grid at three levels: per cell, per whole row or column, and one default
' returned when nothing more specific is stored. Reads go through GetValue, where a stored cell
' image wins, and otherwise the row or column entry with the higher PriorityOrder wins. Edit
' writes entries and Delete removes them, and each change also sets or clears this instance's bit
' in the owner's DicGrid through EditBitFLG or DeleteBitFLG. Add and Remove renumber stored keys
' when rows or columns are inserted or deleted, so entries stay attached to the same content. All
' keys are Long values built and decoded by the owner's ZenneRen helper.
Option Strict On
Option Explicit On

Imports System.Drawing

Namespace Infrastructure
    Friend Class DictImage

        ''' <summary>
        ''' Owning grid object. It supplies DicGrid (sizes and bit flags), DeleteRatio,
        ''' SeqPriorityOrder and the resource manager used for error text.
        ''' </summary>
        Private CKG As RaltaLia
        ''' <summary>
        ''' Taken from the owner in the constructor. It builds, decodes and range-tests the Long
        ''' keys (KeyInt64, FromKeyInt64, IsInKeyInt64) used by both dictionaries.
        ''' </summary>
        Private CkgKsFunc As ZenneRen
        ''' <summary>
        ''' Per-cell images, keyed by KeyInt64 with CellKind.Cell. A cell entry here overrides any
        ''' row or column entry in GetValue.
        ''' </summary>
        Private DictionaryA As New Dictionary(Of Long, Image)

        ''' <summary>
        ''' A row or column image paired with the priority it received when written. GetValue uses
        ''' this priority to decide which of the two applies to a cell without its own entry.
        ''' </summary>
        Private Structure RCValue
            Friend Value As Image
            Friend PriorityOrder As Integer
        End Structure
        ''' <summary>
        ''' Row and column entries share this one dictionary, and the CellKind passed to KeyInt64
        ''' keeps a row key apart from a column key with the same index.
        ''' </summary>
        Private DictionaryRC As New Dictionary(Of Long, RCValue)

        ''' <summary>
        ''' Single-bit mask, 2 raised to the constructor's bitFlg, that this instance sets and
        ''' clears in DicGrid for each key it writes or deletes.
        ''' </summary>
        Private BitFlgA As Long

        Friend ReadOnly Property BitFlg() As Long
            Get
                Return BitFlgA
            End Get
        End Property

        ''' <summary>
        ''' Fallback image returned by GetValue when no entry applies. It is set only by Edit with
        ''' CellKind.DefaultCell and stays Nothing until then.
        ''' </summary>
        Private TemplateVal As Image = Nothing

        ''' <summary>
        ''' Looks up a whole-row entry, passing -1 as the column. On a miss, value and priorityOrder
        ''' are left as the caller passed them, and the result is False.
        ''' </summary>
        Friend Function TryGetRowValue(ByVal row As Integer, ByRef value As Image, ByRef priorityOrder As Integer) As Boolean
            Dim ValueA As New RCValue
            If DictionaryRC.TryGetValue(CkgKsFunc.KeyInt64(row, -1, CellKind.Row), ValueA) Then
                value = ValueA.Value
                priorityOrder = ValueA.PriorityOrder
                Return True
            End If
            Return False
        End Function

        ''' <summary>
        ''' Column counterpart of TryGetRowValue, with -1 as the row.
        ''' </summary>
        Friend Function TryGetColValue(ByVal Col As Integer, ByRef value As Image, ByRef priorityOrder As Integer) As Boolean
            Dim ValueA As New DictImage.RCValue
            If DictionaryRC.TryGetValue(CkgKsFunc.KeyInt64(-1, Col, CellKind.Column), ValueA) Then
                value = ValueA.Value
                priorityOrder = ValueA.PriorityOrder
                Return True
            End If
            Return False
        End Function

        ''' <summary>
        ''' Reads only the per-cell dictionary. Unlike GetValue, it never falls back to a row,
        ''' column or default image.
        ''' </summary>
        Friend Function TryGetCellValue(ByVal row As Integer, ByVal col As Integer, ByRef value As Image) As Boolean
            Return DictionaryA.TryGetValue(CkgKsFunc.KeyInt64(row, col, CellKind.Cell), value)
        End Function

        ''' <summary>
        ''' Resolves the image to show for a position of the given kind. Row and Column look up
        ''' their own entry, and DefaultCell and any other kind return TemplateVal directly.
        ''' </summary>
        Friend Function GetValue(ByVal row As Integer, ByVal col As Integer, ByVal cellTypeA As CellKind) As Image

            Select Case cellTypeA
                Case CellKind.Row, CellKind.Column
                    Dim Value As New RCValue
                    If DictionaryRC.TryGetValue(CkgKsFunc.KeyInt64(row, col, cellTypeA), Value) Then
                        Return Value.Value
                    End If
                    ' A missing row or column entry yields the default image, not Nothing.
                    Return TemplateVal
                Case CellKind.Cell
                    Dim Value As Image = Nothing
                    If DictionaryA.TryGetValue(CkgKsFunc.KeyInt64(row, col, cellTypeA), Value) Then
                        Return Value
                    End If
                    ' Both start as zeroed structures. A miss is then marked with priority -1,
                    ' which is below any stored priority that is not negative.
                    Dim RowValue As RCValue = Nothing
                    Dim ColValue As RCValue = Nothing
                    If Not DictionaryRC.TryGetValue(CkgKsFunc.KeyInt64(row, col, CellKind.Row), RowValue) Then
                        RowValue.PriorityOrder = -1
                    End If
                    If Not DictionaryRC.TryGetValue(CkgKsFunc.KeyInt64(row, col, CellKind.Column), ColValue) Then
                        ColValue.PriorityOrder = -1
                    End If
                    ' The more recently prioritised of the row and column entries wins. Example:
                    ' the row is stored with priority 5 and the column is missing (-1), so 5 > -1
                    ' and the row image is returned. When both are missing, -1 = -1 and neither
                    ' branch is taken.
                    If RowValue.PriorityOrder > ColValue.PriorityOrder Then
                        Return RowValue.Value
                    ElseIf ColValue.PriorityOrder > RowValue.PriorityOrder Then
                        Return ColValue.Value
                    End If
                    ' Reached when the priorities are equal, including when both entries are
                    ' missing.
                    Return TemplateVal
                Case CellKind.DefaultCell
                    Return TemplateVal
                Case Else
                    Return TemplateVal
            End Select

        End Function

        ''' <summary>
        ''' Writes an image at the level named by cellTypeA. Row and column writes take a fresh
        ''' priority from the owner, so GetValue can rank them against each other.
        ''' </summary>
        Friend Sub Edit(ByVal row As Integer, ByVal col As Integer, ByVal cellTypeA As CellKind, ByVal newValue As Image)

            Select Case cellTypeA
                Case CellKind.Row, CellKind.Column
                    Dim ValueA As RCValue
                    Dim Key As Long = CkgKsFunc.KeyInt64(row, col, cellTypeA)
                    ' The priority is drawn on every row or column edit, so re-editing a row gives
                    ' it a new rank against any column that crosses it.
                    ValueA.PriorityOrder = CKG.SeqPriorityOrder()
                    ValueA.Value = newValue
                    DictionaryRC(Key) = ValueA
                    CKG.DicGrid.EditBitFLG(Key, cellTypeA, BitFlgA)
                    ' Stored cell images would otherwise keep overriding the new row or column
                    ' image in GetValue, so the cell entries along that row or column are removed.
                    ' The range delete runs only when the grid has at least one row and one
                    ' column.
                    If CKG.DicGrid.Cols > 0 AndAlso CKG.DicGrid.Rows > 0 Then
                        Select Case cellTypeA
                            Case CellKind.Row
                                Me.Delete(row, 0, row, CKG.DicGrid.Cols, CellKind.Cell)
                            Case CellKind.Column
                                Me.Delete(0, col, CKG.DicGrid.Rows, col, CellKind.Cell)
                        End Select
                    End If
                Case CellKind.Cell
                    Dim Key As Long = CkgKsFunc.KeyInt64(row, col, cellTypeA)
                    DictionaryA(Key) = newValue
                    CKG.DicGrid.EditBitFLG(Key, cellTypeA, BitFlgA)
                ' The default level is a single field, so no key or bit flag is involved.
                Case CellKind.DefaultCell
                    TemplateVal = newValue
            End Select

        End Sub

        ''' <summary>
        ''' Chooses the dictionary by key magnitude alone. A key of at least 10^18 is removed from
        ''' DictionaryRC, and any smaller key from DictionaryA. Removing an absent key does nothing.
        ''' </summary>
        Friend Sub DelByDicIndex(ByVal key As Long)
            If key >= 1000000000000000000L Then
                DictionaryRC.Remove(key)
            Else
                DictionaryA.Remove(key)
            End If
        End Sub

        ''' <summary>
        ''' Removes one stored entry and clears this instance's bit for the same key in DicGrid, so
        ''' the two stay in step.
        ''' </summary>
        Private Sub Delete(ByVal key As Long, ByVal cellTypeA As CellKind)

            DelByDicIndex(key)
            CKG.DicGrid.DeleteBitFLG(key, cellTypeA, BitFlgA)

        End Sub

        Friend Sub Delete(ByVal row As Integer, ByVal col As Integer, ByVal cellTypeA As CellKind)

            Delete(CkgKsFunc.KeyInt64(row, col, cellTypeA), cellTypeA)

        End Sub

        ''' <summary>
        ''' Deletes every entry of the given kind inside the rectangle row1..row2, col1..col2, with
        ''' both ends inclusive.
        ''' </summary>
        Friend Sub Delete(ByVal row1 As Integer, ByVal col1 As Integer, ByVal row2 As Integer, ByVal col2 As Integer _
                        , ByVal cellTypeA As CellKind)

            Dim AryKeys() As Long = {}
            Dim Row As Integer
            Dim Col As Integer

            Select Case cellTypeA
                ' Row and column keys ignore the other axis, so that axis is pinned to -1 to match
                ' how such keys are compared.
                Case CellKind.Column
                    row1 = -1 : row2 = -1
                Case CellKind.Row
                    col1 = -1 : col2 = -1
                Case CellKind.DefaultCell
                    Delete(Row, Col, cellTypeA)
                    Exit Sub
            End Select

            ' Chooses between visiting every coordinate in the rectangle and scanning stored keys,
            ' using the stored cell count scaled by DeleteRatio against the rectangle's span.
            ' Example: 10 cells with ratio 2 gives 20, and rows 0..5 by cols 0..5 gives 5*5 = 25,
            ' so 20 < 25 and the coordinate loop runs. For Row or Column kinds one axis is -1..-1,
            ' so its span is 0.
            If DictionaryA.Count * CKG.DeleteRatio < (row2 - row1) * (col2 - col1) Then
                'Loop through entire ranges
                For Row = row1 To row2
                    For Col = col1 To col2
                        Delete(Row, Col, cellTypeA)
                    Next
                Next
            Else
                'Loop through existing cells
                ' The keys are copied out first because removing from a Dictionary while
                ' enumerating its Keys throws InvalidOperationException.
                If cellTypeA = CellKind.Row OrElse cellTypeA = CellKind.Column Then
                    ReDim AryKeys(DictionaryRC.Count)
                    DictionaryRC.Keys.CopyTo(AryKeys, 0)
                Else
                    ReDim AryKeys(DictionaryA.Count)
                    DictionaryA.Keys.CopyTo(AryKeys, 0)
                End If
                For Row = 0 To AryKeys.GetUpperBound(0)
                    ' Only keys of this kind that fall inside the rectangle are removed. The -1
                    ' arguments match the pinned axis used for row and column keys.
                    If CkgKsFunc.IsInKeyInt64(AryKeys(Row), row1, col1, row2, col2, cellTypeA, -1, -1) Then
                        Delete(AryKeys(Row), cellTypeA)
                    End If
                Next
            End If

        End Sub

        ''' <summary>
        ''' Empties only the cell dictionary. Row and column entries, the default image and the
        ''' DicGrid bits are left as they are.
        ''' </summary>
        Private Sub Clear()

            DictionaryA.Clear()

        End Sub

        ''' <summary>
        ''' Makes room for counts new rows or columns at firstIndex by moving every entry at or
        ''' after firstIndex forward by counts. Only Row and Column are accepted.
        ''' </summary>
        Friend Sub Add(ByVal firstIndex As Integer, ByVal counts As Integer, ByVal cellTypeA As CellKind)

            Dim Row As Integer
            Dim Col As Integer
            Dim Idx As Integer
            Dim key As Long
            Dim tmpKey As Long
            Dim rowcol2 As New RCValue
            Dim CImg As Image = Nothing
            Dim AryKey() As Long = Nothing

            Select Case cellTypeA
                Case CellKind.Row

                    ' Uses the dense path when the stored cell count reaches the number of cells
                    ' from firstIndex to the last row. Example: Rows=10, Cols=4, firstIndex=2
                    ' gives (8*4)-1 = 31, so more than 31 stored cells selects the grid walk.
                    If DictionaryA.Count > ((CKG.DicGrid.Rows - firstIndex) * CKG.DicGrid.Cols) - 1 Then

                        ' Walks from the last row upward so each source row (Row - counts) is read
                        ' before it is overwritten. Example: with counts=3, row 9 takes row 6's
                        ' entries and row 5 takes row 2's.
                        For Row = CKG.DicGrid.Rows - 1 To firstIndex + counts Step -1

                            tmpKey = CkgKsFunc.KeyInt64(Row - counts, Col, CellKind.Row)
                            key = CkgKsFunc.KeyInt64(Row, Col, CellKind.Row)
                            If DictionaryRC.TryGetValue(tmpKey, rowcol2) Then
                                DictionaryRC(key) = rowcol2
                            Else
                                ' A target row whose source is empty must be emptied too, or an
                                ' entry from before the shift would stay behind.
                                DictionaryRC.Remove(key)
                            End If

                            For Col = 0 To CKG.DicGrid.Cols - 1
                                tmpKey = CkgKsFunc.KeyInt64(Row - counts, Col, CellKind.Cell)
                                key = CkgKsFunc.KeyInt64(Row, Col, CellKind.Cell)
                                If DictionaryA.TryGetValue(tmpKey, CImg) Then
                                    DictionaryA(key) = CImg
                                Else
                                    DictionaryA.Remove(key)
                                End If
                            Next

                        Next

                        ' The inserted rows firstIndex..firstIndex+counts-1 are then cleared, so
                        ' they start with no row or cell entries.
                        For Row = firstIndex To firstIndex + counts - 1
                            key = CkgKsFunc.KeyInt64(Row, Col, CellKind.Row)
                            DictionaryRC.Remove(key)

                            For Col = 0 To CKG.DicGrid.Cols - 1
                                key = CkgKsFunc.KeyInt64(Row, Col, CellKind.Cell)
                                DictionaryA.Remove(key)
                            Next
                        Next

                    Else

                        ' Sparse path. Only stored keys are visited, copied out and sorted so they
                        ' can be changed while being walked.
                        If 0 < DictionaryA.Count Then
                            ReDim AryKey(DictionaryA.Count - 1)
                            DictionaryA.Keys.CopyTo(AryKey, 0)
                            Array.Sort(AryKey)
                            ' Keys go from largest to smallest, and only cells at or after
                            ' firstIndex move. The indexer write replaces anything already stored
                            ' at the target key.
                            For Idx = AryKey.GetUpperBound(0) To 0 Step -1
                                CkgKsFunc.FromKeyInt64(AryKey(Idx), Row, Col)
                                If Row >= firstIndex Then
                                    DictionaryA(CkgKsFunc.KeyInt64(Row + counts, Col, CellKind.Cell)) = DictionaryA(AryKey(Idx))
                                    DictionaryA.Remove(AryKey(Idx))
                                End If
                            Next
                        End If

                        If 0 < DictionaryRC.Count Then
                            ReDim AryKey(DictionaryRC.Count - 1)
                            DictionaryRC.Keys.CopyTo(AryKey, 0)
                            Array.Sort(AryKey)
                            For Idx = AryKey.GetUpperBound(0) To 0 Step -1
                                ' FromKeyInt64 returns the key's kind, so column entries in the
                                ' shared dictionary are skipped and only row entries shift.
                                If CkgKsFunc.FromKeyInt64(AryKey(Idx), Row, Col) = CellKind.Row _
                                 AndAlso Row >= firstIndex _
                                Then
                                    DictionaryRC(CkgKsFunc.KeyInt64(Row + counts, Col, CellKind.Row)) = DictionaryRC(AryKey(Idx))
                                    DictionaryRC.Remove(AryKey(Idx))
                                End If
                            Next
                        End If

                    End If

                Case CellKind.Column

                    ' Column version of the dense-path test, with rows and columns swapped.
                    If DictionaryA.Count > ((CKG.DicGrid.Cols - firstIndex) * CKG.DicGrid.Rows) - 1 Then

                        ' Right to left, for the same reason as the row walk: each source column
                        ' must be read before it is overwritten.
                        For Col = CKG.DicGrid.Cols - 1 To firstIndex + counts Step -1

                            tmpKey = CkgKsFunc.KeyInt64(Row, Col - counts, CellKind.Column)
                            key = CkgKsFunc.KeyInt64(Row, Col, CellKind.Column)
                            If DictionaryRC.TryGetValue(tmpKey, rowcol2) Then
                                DictionaryRC(key) = rowcol2
                            Else
                                DictionaryRC.Remove(key)
                            End If

                            For Row = 0 To CKG.DicGrid.Rows - 1
                                tmpKey = CkgKsFunc.KeyInt64(Row, Col - counts, CellKind.Cell)
                                key = CkgKsFunc.KeyInt64(Row, Col, CellKind.Cell)
                                If DictionaryA.TryGetValue(tmpKey, CImg) Then
                                    DictionaryA(key) = CImg
                                Else
                                    DictionaryA.Remove(key)
                                End If
                            Next

                        Next

                        ' The new columns start empty.
                        For Col = firstIndex To firstIndex + counts - 1
                            key = CkgKsFunc.KeyInt64(Row, Col, CellKind.Column)
                            DictionaryRC.Remove(key)

                            For Row = 0 To CKG.DicGrid.Rows - 1
                                key = CkgKsFunc.KeyInt64(Row, Col, CellKind.Cell)
                                DictionaryA.Remove(key)
                            Next
                        Next

                    Else

                        If 0 < DictionaryA.Count Then
                            ReDim AryKey(DictionaryA.Count - 1)
                            DictionaryA.Keys.CopyTo(AryKey, 0)
                            Array.Sort(AryKey)
                            ' Sparse column shift. Cells at or after firstIndex move right by
                            ' counts, handled from the largest key down.
                            For Idx = AryKey.GetUpperBound(0) To 0 Step -1
                                CkgKsFunc.FromKeyInt64(AryKey(Idx), Row, Col)
                                If Col >= firstIndex Then
                                    DictionaryA(CkgKsFunc.KeyInt64(Row, Col + counts, CellKind.Cell)) = DictionaryA(AryKey(Idx))
                                    DictionaryA.Remove(AryKey(Idx))
                                End If
                            Next
                        End If

                        If 0 < DictionaryRC.Count Then
                            ReDim AryKey(DictionaryRC.Count - 1)
                            DictionaryRC.Keys.CopyTo(AryKey, 0)
                            Array.Sort(AryKey)
                            For Idx = AryKey.GetUpperBound(0) To 0 Step -1
                                ' Only column entries are moved, and row entries in the shared
                                ' dictionary keep their keys.
                                If CkgKsFunc.FromKeyInt64(AryKey(Idx), Row, Col) = CellKind.Column _
                                 AndAlso Col >= firstIndex _
                                Then
                                    DictionaryRC(CkgKsFunc.KeyInt64(Row, Col + counts, CellKind.Column)) = DictionaryRC(AryKey(Idx))
                                    DictionaryRC.Remove(AryKey(Idx))
                                End If
                            Next
                        End If

                    End If

                Case Else
                    ' Add shifts only rows or columns. Any other kind fails with the resource
                    ' message Err029.
                    Throw New InvalidOperationException(CKG.ResMan.GetString("Err029"))
            End Select

        End Sub

        ''' <summary>
        ''' Deletes rows or columns firstIndex..lastIndex (inclusive) and shifts later entries back
        ''' by the removed count. Example: firstIndex=2, lastIndex=4 removes 3, so row 7 becomes row
        ''' 4.
        ''' </summary>
        Friend Sub Remove(ByVal firstIndex As Integer, ByVal lastIndex As Integer, ByVal cellTypeA As CellKind)

            Dim Row As Integer
            Dim Col As Integer
            Dim Idx As Integer
            Dim key As Long
            Dim tmpKey As Long
            Dim rowcol2 As New DictImage.RCValue
            Dim CImg As Image = Nothing
            Dim AryKey() As Long = Nothing

            Select Case cellTypeA

                Case CellKind.Row

                    ' Dense-path test for rows: it compares the stored cell count with the number
                    ' of cells after lastIndex.
                    If DictionaryA.Count > ((CKG.DicGrid.Rows - lastIndex - 1) * CKG.DicGrid.Cols) - 1 Then

                        ' Walks downward from the first row after the removed block, so each
                        ' target row is written before it is read again as a source.
                        For Row = lastIndex + 1 To CKG.DicGrid.Rows - 1

                            key = CkgKsFunc.KeyInt64(Row, Col, CellKind.Row)
                            tmpKey = CkgKsFunc.KeyInt64(Row - (lastIndex - firstIndex + 1), Col, CellKind.Row)
                            If DictionaryRC.TryGetValue(key, rowcol2) Then
                                DictionaryRC(tmpKey) = rowcol2
                            Else
                                ' An empty source row clears its target, so no entry is left at
                                ' the new index from before the shift.
                                DictionaryRC.Remove(tmpKey)
                            End If

                            For Col = 0 To CKG.DicGrid.Cols - 1
                                key = CkgKsFunc.KeyInt64(Row, Col, CellKind.Cell)
                                tmpKey = CkgKsFunc.KeyInt64(Row - (lastIndex - firstIndex + 1), Col, CellKind.Cell)
                                If DictionaryA.TryGetValue(key, CImg) Then
                                    DictionaryA(tmpKey) = CImg
                                Else
                                    DictionaryA.Remove(tmpKey)
                                End If
                            Next

                        Next

                    Else

                        If 0 < DictionaryA.Count Then
                            ReDim AryKey(DictionaryA.Count - 1)
                            DictionaryA.Keys.CopyTo(AryKey, 0)
                            Array.Sort(AryKey)
                            ' Sparse path in ascending key order. Entries in the removed block are
                            ' dropped, and later ones move to Row minus the removed count.
                            For Idx = 0 To AryKey.GetUpperBound(0)
                                CkgKsFunc.FromKeyInt64(AryKey(Idx), Row, Col)
                                If Row >= firstIndex And Row <= lastIndex Then
                                    DictionaryA.Remove(AryKey(Idx))
                                ElseIf Row > lastIndex Then
                                    DictionaryA(CkgKsFunc.KeyInt64(Row - (lastIndex - firstIndex + 1), Col, CellKind.Cell)) = DictionaryA(AryKey(Idx))
                                    DictionaryA.Remove(AryKey(Idx))
                                End If
                            Next
                        End If

                        If 0 < DictionaryRC.Count Then
                            ReDim AryKey(DictionaryRC.Count - 1)
                            DictionaryRC.Keys.CopyTo(AryKey, 0)
                            Array.Sort(AryKey)
                            For Idx = 0 To AryKey.GetUpperBound(0)
                                ' Only row entries are touched here, and column entries in the
                                ' shared dictionary are left where they are.
                                If CkgKsFunc.FromKeyInt64(AryKey(Idx), Row, Col) = CellKind.Row Then
                                    If Row >= firstIndex And Row <= lastIndex Then
                                        DictionaryRC.Remove(AryKey(Idx))
                                    ElseIf Row > lastIndex Then
                                        DictionaryRC(CkgKsFunc.KeyInt64(Row - (lastIndex - firstIndex + 1), Col, CellKind.Row)) = DictionaryRC(AryKey(Idx))
                                        DictionaryRC.Remove(AryKey(Idx))
                                    End If
                                End If
                            Next
                        End If

                    End If

                Case CellKind.Column

                    ' Dense-path test for column removal.
                    If DictionaryA.Count > ((CKG.DicGrid.Cols - firstIndex) * CKG.DicGrid.Rows) - 1 Then

                        ' Left to right, copying each later column back by the removed count.
                        For Col = lastIndex + 1 To CKG.DicGrid.Cols - 1

                            key = CkgKsFunc.KeyInt64(Row, Col, CellKind.Column)
                            tmpKey = CkgKsFunc.KeyInt64(Row, Col - (lastIndex - firstIndex + 1), CellKind.Column)
                            If DictionaryRC.TryGetValue(key, rowcol2) Then
                                DictionaryRC(tmpKey) = rowcol2
                            Else
                                DictionaryRC.Remove(tmpKey)
                            End If

                            For Row = 0 To CKG.DicGrid.Rows - 1
                                key = CkgKsFunc.KeyInt64(Row, Col, CellKind.Cell)
                                tmpKey = CkgKsFunc.KeyInt64(Row, Col - (lastIndex - firstIndex + 1), CellKind.Cell)
                                If DictionaryA.TryGetValue(key, CImg) Then
                                    DictionaryA(tmpKey) = CImg
                                Else
                                    DictionaryA.Remove(tmpKey)
                                End If
                            Next

                        Next

                    Else

                        If 0 < DictionaryA.Count Then
                            ReDim AryKey(DictionaryA.Count - 1)
                            DictionaryA.Keys.CopyTo(AryKey, 0)
                            Array.Sort(AryKey)
                            ' Cells inside the removed columns are dropped, and cells to their
                            ' right move left by the removed count.
                            For Idx = 0 To AryKey.GetUpperBound(0)
                                CkgKsFunc.FromKeyInt64(AryKey(Idx), Row, Col)
                                If Col >= firstIndex And Col <= lastIndex Then
                                    DictionaryA.Remove(AryKey(Idx))
                                ElseIf Col > lastIndex Then
                                    DictionaryA(CkgKsFunc.KeyInt64(Row, Col - (lastIndex - firstIndex + 1), CellKind.Cell)) = DictionaryA(AryKey(Idx))
                                    DictionaryA.Remove(AryKey(Idx))
                                End If
                            Next
                        End If

                        If 0 < DictionaryRC.Count Then
                            ReDim AryKey(DictionaryRC.Count - 1)
                            DictionaryRC.Keys.CopyTo(AryKey, 0)
                            Array.Sort(AryKey)
                            For Idx = 0 To AryKey.GetUpperBound(0)
                                ' Only column entries shift, and row entries keep their keys.
                                If CkgKsFunc.FromKeyInt64(AryKey(Idx), Row, Col) = CellKind.Column Then
                                    If Col >= firstIndex And Col <= lastIndex Then
                                        DictionaryRC.Remove(AryKey(Idx))
                                    ElseIf Col > lastIndex Then
                                        DictionaryRC(CkgKsFunc.KeyInt64(Row, Col - (lastIndex - firstIndex + 1), CellKind.Column)) = DictionaryRC(AryKey(Idx))
                                        DictionaryRC.Remove(AryKey(Idx))
                                    End If
                                End If
                            Next
                        End If

                    End If

                Case Else
                    ' Remove accepts only Row and Column, and any other kind fails with the
                    ' resource message Err029.
                    Throw New InvalidOperationException(CKG.ResMan.GetString("Err029"))

            End Select

        End Sub

        ''' <summary>
        ''' Binds this store to its owner and key helper, and turns bitFlg into a mask. Example:
        ''' bitFlg 3 gives 2^3 = 8, a single bit that marks this store's keys in DicGrid.
        ''' </summary>
        Friend Sub New(ByVal RaltaLiaA As RaltaLia, ByVal bitFlg As Integer, Optional ByVal framePosition As FramePosition = FramePosition.NotFrame)

            CKG = RaltaLiaA
            CkgKsFunc = RaltaLiaA.ZenneRen
            ' Math.Pow works in Double, so the result is converted back to Long for bit
            ' operations.
            BitFlgA = CLng(Math.Pow(2, CDbl(bitFlg)))
            FramePosA = framePosition

        End Sub

        ''' <summary>
        ''' Position passed to the constructor, NotFrame by default.
        ''' </summary>
        Dim FramePosA As FramePosition

    End Class
End Namespace
