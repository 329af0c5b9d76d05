' Stores Int32 values for a grid in two dictionaries keyed by single Int64 values built by
' CkgKsFunc.KeyInt64: one holds individual cells, the other holds whole-row and whole-column
' values together with a priority order. GetValue resolves a cell from its own entry first, then
' from whichever of its row or column entry has the higher priority, and finally from a template
' value. Edit and Delete change the dictionaries and also report each key to CKG.DicGrid through
' EditBitFLG or DeleteBitFLG with this instance's bit mask. Add and Remove shift stored keys when
' rows or columns are inserted or removed. Each of them picks between walking grid positions and
' sorting the existing keys by comparing the entry count with the grid area involved.
Namespace Infrastructure
    Friend Class DictInt32

        ''' <summary>
        ''' Owning RaltaLia object. It supplies the DicGrid dimensions, the priority sequence,
        ''' DeleteRatio and the resource strings used for error messages.
        ''' </summary>
        Dim CKG As RaltaLia
        ''' <summary>
        ''' Key helper taken from CKG.ZenneRen in the constructor. Every dictionary key in this
        ''' class is built, parsed or range-tested through it.
        ''' </summary>
        Dim CkgKsFunc As ZenneRen

        ''' <summary>
        ''' Cell-level values, keyed by KeyInt64(row, col, CellKind.Cell).
        ''' </summary>
        Private DictionaryA As New Dictionary(Of Long, Int32)
        ''' <summary>
        ''' Row and column values, keyed by KeyInt64 with CellKind.Row or CellKind.Column. The
        ''' getters below pass -1 for the coordinate that does not apply.
        ''' </summary>
        Private DictionaryRC As New Dictionary(Of Long, RCValue)



        ''' <summary>
        ''' Pairs a stored value with the PriorityOrder it received when it was edited. When a cell
        ''' has both a row entry and a column entry, GetValue returns the value with the higher
        ''' order.
        ''' </summary>
        Private Structure RCValue
            Friend Value As Int32
            Friend PriorityOrder As Int32
        End Structure


        ''' <summary>
        ''' Bit mask 2^bitFlg set once in the constructor. It is passed to EditBitFLG and
        ''' DeleteBitFLG so the grid can tell which instance touched a key.
        ''' </summary>
        Dim BitFlgA As Int64
        Friend ReadOnly Property BitFlg() As Int64
            Get
                Return BitFlgA
            End Get
        End Property


        ''' <summary>
        ''' Looks up only the row entry, with column -1. On a miss it returns False and leaves value
        ''' and priorityOrder unassigned, so they keep whatever the caller passed in.
        ''' </summary>
        Friend Function TryGetRowValue(ByVal row As Int32, _
                                       ByRef value As Int32, _
                                       ByRef priorityOrder As Int32) As Boolean

            Dim Value2 As RCValue
            If DictionaryRC.TryGetValue _
              (CkgKsFunc.KeyInt64(row, -1, CellKind.Row), Value2) Then
                value = Value2.Value
                priorityOrder = Value2.PriorityOrder
                Return True
            Else
                Return False
            End If

        End Function

        ''' <summary>
        ''' Column counterpart of TryGetRowValue, keyed with row -1. On a miss it leaves both ByRef
        ''' arguments untouched.
        ''' </summary>
        Friend Function TryGetColValue(ByVal Col As Int32, _
                                       ByRef value As Int32, _
                                       ByRef priorityOrder As Int32) As Boolean

            Dim Value2 As RCValue

            If DictionaryRC.TryGetValue _
              (CkgKsFunc.KeyInt64(-1, Col, CellKind.Column), Value2) Then
                value = Value2.Value
                priorityOrder = Value2.PriorityOrder
                Return True
            Else
                Return False
            End If

        End Function


        ''' <summary>
        ''' Checks only the cell dictionary. Unlike GetValue, it does not fall back to row, column
        ''' or template values.
        ''' </summary>
        Friend Function TryGetCellValue(ByVal row As Int32, _
                                        ByVal col As Int32, _
                                        ByRef value As Int32) As Boolean

            Return Me.DictionaryA.TryGetValue _
              (CkgKsFunc.KeyInt64(row, col, CellKind.Cell), value)
        End Function

        ''' <summary>
        ''' Fallback value returned when no more specific entry applies. It is set through Edit with
        ''' CellKind.DefaultCell and is 0 until then.
        ''' </summary>
        Dim TemplateVal As Int32


        ''' <summary>
        ''' Returns the effective value for a position. It tries the requested kind's own entry
        ''' first and falls back to TemplateVal when no entry is found.
        ''' </summary>
        Friend Function GetValue(ByVal row As Int32, ByVal col As Int32, _
                                 ByVal cellTypeA As CellKind) As Int32

            Dim Value As Int32

            Select Case cellTypeA

                ' Row and column lookups do not consult cell entries. A missing entry yields
                ' TemplateVal.
                Case CellKind.Row, CellKind.Column

                    Dim Value2 As RCValue
                    If DictionaryRC.TryGetValue _
                      (CkgKsFunc.KeyInt64(row, col, cellTypeA), Value2) Then
                        Return Value2.Value
                    Else
                        Return Me.TemplateVal
                    End If

                Case CellKind.Cell
                    If Me.DictionaryA.TryGetValue _
                      (CkgKsFunc.KeyInt64(row, col, cellTypeA), Value) Then
                        Return Value
                    Else

                        ' If TryGetValue fails, the RCValue is left at its default and
                        ' PriorityOrder is forced to -1, which ranks it below any stored order of
                        ' zero or more. Example: a row entry with order 3 and no column entry
                        ' gives 3 > -1, so the row value is returned. If both entries are missing,
                        ' or both carry equal orders, the tie falls through to TemplateVal.
                        Dim ValueRow As RCValue
                        Dim ValueCol As RCValue
                        If Not Me.DictionaryRC.TryGetValue _
                          (CkgKsFunc.KeyInt64(row, col, CellKind.Row), ValueRow) Then
                            ValueRow.PriorityOrder = -1
                        End If
                        If Not Me.DictionaryRC.TryGetValue _
                          (CkgKsFunc.KeyInt64(row, col, CellKind.Column), ValueCol) Then
                            ValueCol.PriorityOrder = -1
                        End If

                        If ValueRow.PriorityOrder > ValueCol.PriorityOrder Then
                            Return ValueRow.Value
                        ElseIf ValueCol.PriorityOrder > ValueRow.PriorityOrder Then
                            Return ValueCol.Value
                        Else
                            Return Me.TemplateVal
                        End If

                    End If

                Case CellKind.DefaultCell
                    Return Me.TemplateVal

                Case Else
                    ' Any CellKind other than Row, Column, Cell or DefaultCell ends here.
                    Throw New InvalidOperationException("An unexpected error has occured.")

            End Select

        End Function


        ''' <summary>
        ''' Stores newValue at the level chosen by cellTypeA. Row, column and cell edits also notify
        ''' CKG.DicGrid of the key with this instance's bit.
        ''' </summary>
        Friend Sub Edit(ByVal row As Int32, ByVal col As Int32, _
                        ByVal cellTypeA As CellKind, ByVal newValue As Int32)


            Select Case cellTypeA

                Case CellKind.Row, CellKind.Column

                    Dim DicKey As Long
                    DicKey = CkgKsFunc.KeyInt64(row, col, cellTypeA)

                    Dim Value1 As New RCValue
                    ' Each row or column edit takes a fresh order from CKG.SeqPriorityOrder.
                    ' GetValue relies on this order to choose between an overlapping row and
                    ' column.
                    Value1.PriorityOrder = CKG.SeqPriorityOrder()
                    Value1.Value = newValue
                    DictionaryRC(DicKey) = Value1

                    CKG.DicGrid.EditBitFLG(DicKey, _
                                           cellTypeA, BitFlgA)

                    ' Setting a row or column clears the cell entries along it, so GetValue falls
                    ' through to the new row or column value for those cells. Example: editing row
                    ' 2 in a grid with 5 columns calls Delete(2, 0, 2, 5, Cell). The range is
                    ' inclusive, so it covers column positions 0 through 5. The step is skipped
                    ' while the grid has no rows or columns.
                    If CKG.DicGrid.Cols > 0 AndAlso _
                          CKG.DicGrid.Rows > 0 Then

                        Select Case cellTypeA
                            Case CellKind.Row
                                Me.Delete(row, 0, row, CKG.DicGrid.Cols, _
                                          CellKind.Cell)
                            Case CellKind.Column
                                Me.Delete(0, col, CKG.DicGrid.Rows, col, _
                                          CellKind.Cell)
                        End Select

                    End If

                ' A cell edit overwrites any existing entry for that key and leaves row and column
                ' entries alone.
                Case CellKind.Cell
                    Dim DicKey As Long
                    DicKey = CkgKsFunc.KeyInt64(row, col, cellTypeA)
                    DictionaryA(DicKey) = newValue
                    CKG.DicGrid.EditBitFLG(DicKey, _
                                           cellTypeA, BitFlgA)

                ' The template value is held here only; no key or bit flag is recorded for it.
                Case CellKind.DefaultCell
                    Me.TemplateVal = newValue

            End Select

        End Sub

        '挿入削除処理のため非Private
        Friend Sub DelByDicIndex(ByVal key As Int64)
            ' Keys at or above this threshold are removed from the row/column dictionary and all
            ' others from the cell dictionary. A key that is not present is ignored by
            ' Dictionary.Remove.
            If key >= 1000000000000000000L Then
                DictionaryRC.Remove(key)
            Else
                DictionaryA.Remove(key)
            End If
        End Sub

        ''' <summary>
        ''' Removes the stored entry and then clears this instance's bit for the key in CKG.DicGrid.
        ''' </summary>
        Private Sub Delete(ByVal key As Int64, ByVal cellTypeA As CellKind)
            Me.DelByDicIndex(key)
            CKG.DicGrid.DeleteBitFLG(key, _
                                     cellTypeA, BitFlgA)
        End Sub

        ''' <summary>
        ''' Single-position delete. It builds the key for cellTypeA and forwards it to the key-based
        ''' overload.
        ''' </summary>
        Friend Sub Delete(ByVal row As Int32, ByVal col As Int32, _
                          ByVal cellTypeA As CellKind)

            Me.Delete(CkgKsFunc.KeyInt64(row, col, cellTypeA), _
                      cellTypeA)

        End Sub
        ''' <summary>
        ''' Deletes every entry of cellTypeA inside the inclusive rectangle row1..row2, col1..col2.
        ''' </summary>
        Friend Sub Delete(ByVal row1 As Int32, ByVal col1 As Int32, _
                          ByVal row2 As Int32, ByVal col2 As Int32, _
                          ByVal cellTypeA As CellKind)

            Dim List(-1) As Int64
            Dim row As Int32
            Dim col As Int32

            ' For column deletes the row bounds become -1, and for row deletes the column bounds
            ' become -1. The nested loop then runs once per column or once per row, with the
            ' unused coordinate at -1.
            Select Case cellTypeA
                Case CellKind.Column
                    row1 = -1
                    row2 = -1
                Case CellKind.Row
                    col1 = -1
                    col2 = -1
                Case CellKind.DefaultCell
                    Me.Delete(row, col, cellTypeA)
                    Exit Sub
            End Select

            ' For cells, this chooses between visiting every position and scanning the stored
            ' keys. Example: with 10 cell entries and a DeleteRatio of 2, 20 is compared with (10
            ' - 0) * (10 - 0) = 100 for the range 0..10 × 0..10. Since 20 < 100, the positions are
            ' walked; with 100 entries, 200 < 100 fails and the keys are scanned instead. Row and
            ' column deletes always walk positions.
            If cellTypeA <> CellKind.Cell OrElse _
              Me.DictionaryA.Count * CKG.DeleteRatio < _
              (row2 - row1) * (col2 - col1) Then
                '選択範囲セル数より多い場合（RaltaLiaView画面の場合などで、Key-Index表が多いのに画面のセルは狭いなどの場合）

                For row = row1 To row2
                    ' Each position goes through the single-key Delete, so the bit flag is cleared
                    ' even where no entry exists.
                    For col = col1 To col2
                        Me.Delete(row, col, cellTypeA)
                    Next
                Next

            Else
                '選択範囲セル数より少ない場合

                ReDim List(DictionaryA.Count)
                ' The keys are copied into an array first because removing entries while
                ' enumerating Dictionary.Keys would throw. The array has Count + 1 slots, so the
                ' last slot keeps its default of 0.
                Me.DictionaryA.Keys.CopyTo(List, 0)

                For row = 0 To List.GetUpperBound(0)
                    ' IsInKeyInt64 decides whether the stored key falls inside the rectangle for
                    ' cellTypeA. Matching keys go through the private Delete, which also clears
                    ' the bit flag.
                    If CkgKsFunc.IsInKeyInt64(List(row), row1, col1, _
                      row2, col2, cellTypeA, -1, -1) Then
                        Me.Delete(List(row), cellTypeA)
                    End If
                Next

            End If

        End Sub


        Private Sub Clear()
            Me.DictionaryA.Clear()
        End Sub


        ''' <summary>
        ''' Opens counts empty rows or columns at firstIndex by moving every entry at or after
        ''' firstIndex forward by counts. The cell dictionary and the matching row or column entries
        ''' are moved together. Bit flags are not touched here.
        ''' </summary>
        Friend Sub Add(ByVal firstIndex As Int32, ByVal counts As Int32, _
                       ByVal cellTypeA As CellKind)
            Dim Row As Int32
            Dim Col As Int32
            Dim Index As Int32
            Dim Value As RCValue
            Dim List() As Int64 = Nothing

            Select Case cellTypeA
                Case CellKind.Row

                    ' Takes the position-walking branch when the cell count exceeds the number of
                    ' positions from firstIndex to the end, minus one. Example: with Rows 10, Cols
                    ' 4 and firstIndex 6 the bound is 4 * 4 - 1 = 15, so 20 entries lead to
                    ' walking 16 positions rather than sorting 20 keys.
                    If Me.DictionaryA.Count > _
                      (CKG.DicGrid.Rows - firstIndex) * _
                      CKG.DicGrid.Cols - 1 Then
                        '直接Cel参照の方が速い場合

                        Dim Row1 As Int64
                        Dim IntData As Int32
                        ' Walks from the last row down to firstIndex + counts and copies row -
                        ' counts into row. Going bottom-up means each source is read before it can
                        ' be overwritten. Example: with Rows 10, inserting 2 at 3 moves 7 to 9, 6
                        ' to 8 and so on down to 3 to 5. The original contents of rows 8 and 9 are
                        ' overwritten.
                        For Row = CKG.DicGrid.Rows - 1 To firstIndex + counts Step -1
                            Row1 = CkgKsFunc.KeyInt64(Row - counts, Col, CellKind.Row)
                            ' When the source has no entry, the target key is removed rather than
                            ' left holding stale data, so empty rows move as empty.
                            If Me.DictionaryRC.TryGetValue(Row1, Value) Then
                                Me.DictionaryRC(CkgKsFunc.KeyInt64(Row, Col, CellKind.Row)) = Value
                            Else
                                Me.DictionaryRC.Remove(CkgKsFunc.KeyInt64(Row, Col, CellKind.Row))
                            End If
                            For Col = 0 To CKG.DicGrid.Cols - 1
                                Row1 = CkgKsFunc.KeyInt64(Row - counts, Col, CellKind.Cell)
                                If Me.DictionaryA.TryGetValue(Row1, IntData) Then
                                    Me.DictionaryA(CkgKsFunc.KeyInt64(Row, Col, CellKind.Cell)) = IntData
                                Else
                                    Me.DictionaryA.Remove(CkgKsFunc.KeyInt64(Row, Col, CellKind.Cell))
                                End If
                            Next Col
                        Next Row
                        ' The opened rows are then cleared, so the inserted rows start without row
                        ' or cell entries.
                        For Row = firstIndex To firstIndex + counts - 1
                            Me.DictionaryRC.Remove(CkgKsFunc.KeyInt64(Row, Col, CellKind.Row))
                            For Col = 0 To CKG.DicGrid.Cols - 1
                                Me.DictionaryA.Remove(CkgKsFunc.KeyInt64(Row, Col, CellKind.Cell))
                            Next Col
                        Next Row


                    Else
                        'Key-Indexをソート･参照の方が速い場合

                        If Me.DictionaryA.Count > 0 Then
                            ' The keys are snapshotted and visited from the largest to the
                            ' smallest. Each cell with row at or after firstIndex is rewritten
                            ' under row + counts, and its old key is removed. The snapshot keeps
                            ' moved entries from being visited a second time.
                            ReDim List(DictionaryA.Count - 1)
                            Me.DictionaryA.Keys.CopyTo(List, 0)
                            Array.Sort(List)
                            For Index = List.GetUpperBound(0) To 0 Step -1
                                ' FromKeyInt64 fills Row and Col from the stored key.
                                CkgKsFunc.FromKeyInt64(List(Index), Row, Col)
                                If Row >= firstIndex Then
                                    Me.DictionaryA(CkgKsFunc.KeyInt64(Row + counts, Col, _
                                      CellKind.Cell)) = Me.DictionaryA(List(Index))
                                    Me.DictionaryA.Remove(List(Index))
                                End If
                            Next Index
                        End If

                        If Me.DictionaryRC.Count > 0 Then
                            ReDim List(DictionaryRC.Count - 1)
                            Me.DictionaryRC.Keys.CopyTo(List, 0)
                            Array.Sort(List)
                            For Index = List.GetUpperBound(0) To 0 Step -1
                                ' Only Row-kind entries move here; column entries in the same
                                ' dictionary are left where they are.
                                If CkgKsFunc.FromKeyInt64(List(Index), Row, Col) = _
                                  CellKind.Row Then
                                    If Row >= firstIndex Then
                                        Me.DictionaryRC(CkgKsFunc.KeyInt64(Row + counts, Col, _
                                          CellKind.Row)) = Me.DictionaryRC(List(Index))
                                        Me.DictionaryRC.Remove(List(Index))
                                    End If
                                End If
                            Next Index
                        End If

                    End If

                ' Column counterpart of the row insertion above, with the roles of Rows and Cols
                ' swapped.
                Case CellKind.Column

                    If Me.DictionaryA.Count > _
                      (CKG.DicGrid.Cols - firstIndex) * _
                      CKG.DicGrid.Rows - 1 Then
                        '直接Cel参照の方が速い場合

                        Dim Col1 As Int64
                        Dim IntData As Int32
                        ' Walks from the last column down to firstIndex + counts and copies column
                        ' col - counts into col. Going right-to-left keeps each source intact
                        ' until it has been read.
                        For Col = CKG.DicGrid.Cols - 1 To firstIndex + counts Step -1
                            Col1 = CkgKsFunc.KeyInt64(Row, Col - counts, CellKind.Column)
                            If Me.DictionaryRC.TryGetValue(Col1, Value) Then
                                Me.DictionaryRC(CkgKsFunc.KeyInt64(Row, Col, CellKind.Column)) = Value
                            Else
                                Me.DictionaryRC.Remove(CkgKsFunc.KeyInt64(Row, Col, CellKind.Column))
                            End If
                            For Row = 0 To CKG.DicGrid.Rows - 1
                                Col1 = CkgKsFunc.KeyInt64(Row, Col - counts, CellKind.Cell)
                                If Me.DictionaryA.TryGetValue(Col1, IntData) Then
                                    Me.DictionaryA(CkgKsFunc.KeyInt64(Row, Col, CellKind.Cell)) = IntData
                                Else
                                    Me.DictionaryA.Remove(CkgKsFunc.KeyInt64(Row, Col, CellKind.Cell))
                                End If
                            Next Row
                        Next Col
                        ' Clears the row/column and cell entries of the newly opened columns.
                        For Col = firstIndex To firstIndex + counts - 1
                            Me.DictionaryRC.Remove(CkgKsFunc.KeyInt64(Row, Col, CellKind.Column))
                            For Row = 0 To CKG.DicGrid.Rows - 1
                                Me.DictionaryA.Remove(CkgKsFunc.KeyInt64(Row, Col, CellKind.Cell))
                            Next Row
                        Next Col


                    Else
                        'Key-Indexをソート･参照の方が速い場合

                        If Me.DictionaryA.Count > 0 Then
                            ' Visits the snapshot from the largest key down and moves each cell at
                            ' or after column firstIndex to column + counts.
                            ReDim List(DictionaryA.Count - 1)
                            Me.DictionaryA.Keys.CopyTo(List, 0)
                            Array.Sort(List)
                            For Index = List.GetUpperBound(0) To 0 Step -1
                                CkgKsFunc.FromKeyInt64(List(Index), Row, Col)
                                If Col >= firstIndex Then
                                    Me.DictionaryA(CkgKsFunc.KeyInt64(Row, Col + counts, _
                                      CellKind.Cell)) = Me.DictionaryA(List(Index))
                                    Me.DictionaryA.Remove(List(Index))
                                End If
                            Next Index
                        End If

                        If Me.DictionaryRC.Count > 0 Then
                            ReDim List(DictionaryRC.Count - 1)
                            Me.DictionaryRC.Keys.CopyTo(List, 0)
                            Array.Sort(List)
                            For Index = List.GetUpperBound(0) To 0 Step -1
                                ' Only Column-kind entries are shifted; row entries keep their
                                ' keys.
                                If CkgKsFunc.FromKeyInt64(List(Index), Row, Col) = _
                                  CellKind.Column Then
                                    If Col >= firstIndex Then
                                        Me.DictionaryRC(CkgKsFunc.KeyInt64(Row, Col + counts, _
                                          CellKind.Column)) = Me.DictionaryRC(List(Index))
                                        Me.DictionaryRC.Remove(List(Index))
                                    End If
                                End If
                            Next Index
                        End If

                    End If

                Case Else
                    ' Only Row and Column insertions are supported; any other kind raises the
                    ' Err029 resource message.
                    Throw New InvalidOperationException(CKG.ResMan.GetString("Err029"))
            End Select

        End Sub


        ''' <summary>
        ''' Deletes rows or columns firstIndex..lastIndex inclusive and moves later entries back by
        ''' lastIndex - firstIndex + 1. Example: removing rows 2..4 gives a shift of 3, so row 7
        ''' becomes row 4.
        ''' </summary>
        Friend Sub Remove(ByVal firstIndex As Int32, _
                          ByVal lastIndex As Int32, _
                          ByVal cellTypeA As CellKind)
            Dim Row As Int32
            Dim Col As Int32
            Dim Index As Int32
            Dim Value As RCValue
            Dim List() As Int64 = Nothing

            Select Case cellTypeA
                Case CellKind.Row

                    ' Walks positions when the cell count exceeds the number of positions after
                    ' lastIndex, minus one; otherwise it sorts and scans the keys.
                    If Me.DictionaryA.Count > _
                      (CKG.DicGrid.Rows - lastIndex - 1) * _
                      CKG.DicGrid.Cols - 1 Then
                        '直接Cel参照の方が速い場合

                        Dim Row1 As Int64
                        Dim IntData As Int32
                        ' Walks forward from lastIndex + 1 and copies each row to row - shift.
                        ' Because the targets lie behind the current row, a copy never overwrites
                        ' a source still to be read. The removed band is overwritten by the rows
                        ' that follow it.
                        For Row = lastIndex + 1 To CKG.DicGrid.Rows - 1
                            Row1 = CkgKsFunc.KeyInt64(Row, Col, CellKind.Row)
                            If Me.DictionaryRC.TryGetValue(Row1, Value) Then
                                Me.DictionaryRC(CkgKsFunc.KeyInt64(Row - (lastIndex - firstIndex + 1), _
                                             Col, CellKind.Row)) = Value
                            Else
                                Me.DictionaryRC.Remove(CkgKsFunc.KeyInt64(Row - (lastIndex - firstIndex + 1), _
                                                Col, CellKind.Row))
                            End If
                            For Col = 0 To CKG.DicGrid.Cols - 1
                                Row1 = CkgKsFunc.KeyInt64(Row, Col, CellKind.Cell)
                                If Me.DictionaryA.TryGetValue(Row1, IntData) Then
                                    Me.DictionaryA(CkgKsFunc.KeyInt64(Row - (lastIndex - firstIndex + 1), _
                                             Col, CellKind.Cell)) = IntData
                                Else
                                    Me.DictionaryA.Remove(CkgKsFunc.KeyInt64(Row - (lastIndex - firstIndex + 1), _
                                             Col, CellKind.Cell))
                                End If
                            Next Col
                        Next Row

                    Else
                        'Key-Indexをソート･参照の方が速い場合

                        If Me.DictionaryA.Count > 0 Then
                            ReDim List(DictionaryA.Count - 1)
                            Me.DictionaryA.Keys.CopyTo(List, 0)
                            Array.Sort(List)
                            ' Visits the sorted keys from the smallest up. Cells inside the
                            ' removed band are deleted, and cells beyond it are rewritten under
                            ' row - shift with their old key removed.
                            For Index = 0 To List.GetUpperBound(0)
                                CkgKsFunc.FromKeyInt64(List(Index), Row, Col)
                                If Row >= firstIndex And Row <= lastIndex Then
                                    Me.DictionaryA.Remove(List(Index))
                                ElseIf Row > lastIndex Then
                                    Me.DictionaryA(CkgKsFunc.KeyInt64(Row - (lastIndex - firstIndex + 1), _
                                                     Col, CellKind.Cell)) = Me.DictionaryA(List(Index))
                                    Me.DictionaryA.Remove(List(Index))
                                End If
                            Next Index
                        End If

                        If Me.DictionaryRC.Count > 0 Then
                            ReDim List(DictionaryRC.Count - 1)
                            Me.DictionaryRC.Keys.CopyTo(List, 0)
                            Array.Sort(List)
                            ' Only Row-kind entries are deleted or shifted; column entries keep
                            ' their keys.
                            For Index = 0 To List.GetUpperBound(0)
                                If CkgKsFunc.FromKeyInt64(List(Index), Row, Col) = _
                                  CellKind.Row Then
                                    If Row >= firstIndex And Row <= lastIndex Then
                                        Me.DictionaryRC.Remove(List(Index))
                                    ElseIf Row > lastIndex Then
                                        Me.DictionaryRC(CkgKsFunc.KeyInt64(Row - (lastIndex - firstIndex + 1), _
                                                         Col, CellKind.Row)) = Me.DictionaryRC(List(Index))
                                        Me.DictionaryRC.Remove(List(Index))
                                    End If
                                End If
                            Next Index
                        End If

                    End If

                ' Column counterpart of the row removal above. Its position-walking test counts
                ' the columns from firstIndex.
                Case CellKind.Column

                    If Me.DictionaryA.Count > _
                      (CKG.DicGrid.Cols - firstIndex) * _
                      CKG.DicGrid.Rows - 1 Then
                        '直接Cel参照の方が速い場合

                        Dim Col1 As Int64
                        Dim IntData As Int32
                        ' Copies each column after lastIndex to col - shift, left to right,
                        ' together with that column's cells in every row.
                        For Col = lastIndex + 1 To CKG.DicGrid.Cols - 1
                            Col1 = CkgKsFunc.KeyInt64(Row, Col, CellKind.Column)
                            If Me.DictionaryRC.TryGetValue(Col1, Value) Then
                                Me.DictionaryRC(CkgKsFunc.KeyInt64(Row, Col - (lastIndex - firstIndex + 1), _
                                             CellKind.Column)) = Value
                            Else
                                Me.DictionaryRC.Remove(CkgKsFunc.KeyInt64(Row, Col - (lastIndex - firstIndex + 1), _
                                             CellKind.Column))
                            End If
                            For Row = 0 To CKG.DicGrid.Rows - 1
                                Col1 = CkgKsFunc.KeyInt64(Row, Col, CellKind.Cell)
                                If Me.DictionaryA.TryGetValue(Col1, IntData) Then
                                    Me.DictionaryA(CkgKsFunc.KeyInt64(Row, Col - (lastIndex - firstIndex + 1), _
                                             CellKind.Cell)) = IntData
                                Else
                                    Me.DictionaryA.Remove(CkgKsFunc.KeyInt64(Row, Col - (lastIndex - firstIndex + 1), _
                                             CellKind.Cell))
                                End If
                            Next Row
                        Next Col

                    Else
                        'Key-Indexをソート･参照の方が速い場合

                        If Me.DictionaryA.Count > 0 Then
                            ReDim List(DictionaryA.Count - 1)
                            Me.DictionaryA.Keys.CopyTo(List, 0)
                            Array.Sort(List)
                            ' Visits the sorted keys from the smallest up. Cells in columns
                            ' firstIndex..lastIndex are removed, and cells in later columns move
                            ' left by the shift.
                            For Index = 0 To List.GetUpperBound(0)
                                CkgKsFunc.FromKeyInt64(List(Index), Row, Col)
                                If Col >= firstIndex And Col <= lastIndex Then
                                    Me.DictionaryA.Remove(List(Index))
                                ElseIf Col > lastIndex Then
                                    Me.DictionaryA(CkgKsFunc.KeyInt64(Row, Col - (lastIndex - firstIndex + 1), _
                                                     CellKind.Cell)) = Me.DictionaryA(List(Index))
                                    Me.DictionaryA.Remove(List(Index))
                                End If
                            Next Index
                        End If

                        If Me.DictionaryRC.Count > 0 Then
                            ReDim List(DictionaryRC.Count - 1)
                            Me.DictionaryRC.Keys.CopyTo(List, 0)
                            Array.Sort(List)
                            ' Only Column-kind entries are deleted or shifted in the row/column
                            ' dictionary.
                            For Index = 0 To List.GetUpperBound(0)
                                If CkgKsFunc.FromKeyInt64(List(Index), Row, Col) = _
                                  CellKind.Column Then
                                    If Col >= firstIndex And Col <= lastIndex Then
                                        Me.DictionaryRC.Remove(List(Index))
                                    ElseIf Col > lastIndex Then
                                        Me.DictionaryRC(CkgKsFunc.KeyInt64(Row, Col - (lastIndex - firstIndex + 1), _
                                                         CellKind.Column)) = Me.DictionaryRC(List(Index))
                                        Me.DictionaryRC.Remove(List(Index))
                                    End If
                                End If
                            Next Index
                        End If

                    End If

                Case Else
                    ' Only Row and Column removals are supported; any other kind raises the Err029
                    ' resource message.
                    Throw New InvalidOperationException(CKG.ResMan.GetString("Err029"))
            End Select

        End Sub


        ''' <summary>
        ''' Binds the instance to its RaltaLia and key helper and turns the bit number into a mask.
        ''' Example: bitFlg 3 gives Math.Pow(2, 3) = 8.0, which is stored as the Int64 value 8.
        ''' </summary>
        Friend Sub New(ByVal RaltaLiaA As RaltaLia, _
          ByVal bitFlg As Int32, _
          Optional ByVal framePosition As FramePosition = FramePosition.NotFrame)

            CKG = RaltaLiaA
            CkgKsFunc = RaltaLiaA.ZenneRen

            BitFlgA = CType(Math.Pow(2, bitFlg), System.Int64)
            FramePosA = framePosition

        End Sub


        ''' <summary>
        ''' Holds the frame position given to the constructor, which is FramePosition.NotFrame when
        ''' the argument is omitted.
        ''' </summary>
        Dim FramePosA As FramePosition

    End Class
End Namespace
