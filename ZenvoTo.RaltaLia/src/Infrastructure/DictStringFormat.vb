' Keeps StringFormat settings for a grid at three levels: single cells in DictionaryA, whole rows
' or columns in DictionaryRC, and one template default in TemplateVal. GetValue resolves a cell by
' trying its own entry, then the row or column entry with the higher priority order, then the
' template. Edit and Delete also record or clear this instance's property bit in CKG.DicGrid, so
' that bookkeeping tracks the dictionaries. A row or column edit removes the cell entries it
' covers. Add and Remove renumber the stored keys when rows or columns are inserted or removed.
Imports ZenvoTo.RaltaLia.Primitive

Namespace Infrastructure

    ''' <summary>
    ''' One instance serves one property, identified by BitFlgA. Keys for every call are built
    ''' through CkgKsFunc.KeyInt64, so row, column and cell keys for the same indices stay distinct
    ''' and can share the bit bookkeeping in CKG.DicGrid.
    ''' </summary>
    Friend Class DictStringFormat
        'CKG:KsGrid本体
        Private CKG As RaltaLia

        'CkgKsFunc:CKGへの参照を強制してしまうため、別途、ZenneRenのインスタンスを作成した
        Private CkgKsFunc As ZenneRen

        'BitFlgA:KsDicコレクションの各要素が、どのプロパティを現すかを一意に定める値
        Private BitFlgA As Long

        'FramePosA:フレームかどうか、フレームならどちらの作用なのかを表すフラグ
        Private FramePosA As FramePosition

        ''' <summary>
        ''' Value returned whenever no cell, row or column entry decides the result. It is set only
        ''' through Edit with CellKind.DefaultCell and starts as Nothing, so GetValue can return
        ''' Nothing until then.
        ''' </summary>
        Private TemplateVal As System.Drawing.StringFormat = Nothing

        'DictionaryA:最下位要素である、KsCellの特定プロパティを表すコレクション
        '          Key:セルのインデックス（KeyInt64メソッドにて生成。）,Value:プロパティ値
        Private DictionaryA As New Dictionary(Of Int64, System.Drawing.StringFormat)

        ''' <summary>
        ''' Row-level and column-level entries share this one dictionary; the CellKind passed to
        ''' KeyInt64 keeps their keys apart. Each value carries the priority order taken when it was
        ''' written, which GetValue uses to choose between a row and a column.
        ''' </summary>
        Private DictionaryRC As New Dictionary(Of Int64, RCValue)


        'BitFlg:KsDicコレクションの各要素が、どのプロパティを示すかを一意に定める値(読み出し専用)
        Friend ReadOnly Property BitFlg() As Int64
            Get
                Return BitFlgA
            End Get
        End Property

        ''' <summary>
        ''' Returns the row-level entry together with its priority order, so a caller can weigh it
        ''' against TryGetColValue itself. The cell-level and template values are not consulted
        ''' here.
        ''' </summary>
        Friend Function TryGetRowValue(ByVal row As Integer, ByRef value As System.Drawing.StringFormat, ByRef priorityOrder As Integer) As Boolean

            Dim ValueA As New RCValue

            If DictionaryRC.TryGetValue(CkgKsFunc.KeyInt64(row, -1, CellKind.Row), ValueA) = True Then
                value = ValueA.Value
                priorityOrder = ValueA.PriorityOrder
                Return True
            Else
                Return False
            End If

        End Function


        ''' <summary>
        ''' Column counterpart of TryGetRowValue: on success it fills both the StringFormat and the
        ''' priority order, and on a miss it leaves both ByRef arguments unchanged.
        ''' </summary>
        Friend Function TryGetColValue(ByVal Col As Integer, ByRef value As System.Drawing.StringFormat, ByRef priorityOrder As Integer) As Boolean

            Dim ValueA As New RCValue

            If DictionaryRC.TryGetValue(CkgKsFunc.KeyInt64(-1, Col, CellKind.Column), ValueA) = True Then
                value = ValueA.Value
                priorityOrder = ValueA.PriorityOrder
                Return True
            Else
                Return False
            End If


        End Function

        ''' <summary>
        ''' Looks only at the cell-level dictionary and has no fallback, so False means this cell
        ''' has no value of its own even when its row or column has one.
        ''' </summary>
        Friend Function TryGetCellValue(ByVal row As Integer, ByVal col As Integer, ByRef value As System.Drawing.StringFormat) As Boolean

            Return DictionaryA.TryGetValue(CkgKsFunc.KeyInt64(row, col, CellKind.Cell), value)

        End Function


        ''' <summary>
        ''' Resolves the value that applies at the given position for the requested level; for Row
        ''' or Column it returns just that level's entry or the template.
        ''' </summary>
        Friend Function GetValue(ByVal row As Integer, ByVal col As Integer, ByVal cellTypeA As CellKind) As System.Drawing.StringFormat

            Select Case cellTypeA

                Case CellKind.Row, CellKind.Column

                    Dim ValueA As New RCValue

                    If DictionaryRC.TryGetValue(CkgKsFunc.KeyInt64(row, col, cellTypeA), ValueA) = True Then
                        Return ValueA.Value
                    Else
                        Return TemplateVal
                    End If


                Case CellKind.Cell
                    '個別のセルに関する定義を取り出す

                    Dim ValueA As System.Drawing.StringFormat = Nothing

                    ' A cell's own entry always wins over any row or column entry, whatever their
                    ' priority orders.
                    If DictionaryA.TryGetValue(CkgKsFunc.KeyInt64(row, col, cellTypeA), ValueA) = True Then
                        Return ValueA
                    Else
                        '個別セル定義がなければ、優先順位に従って行/列レベルの定義を取り出す

                        Dim RowValueA As RCValue
                        Dim ColValueA As RCValue

                        ' On a miss TryGetValue leaves the structure at its default (order 0), so
                        ' the order is forced to -1 to rank below every stored entry. Example: a
                        ' row entry with order 3 and no column entry gives 3 against -1, and the
                        ' row value is returned.
                        If Not DictionaryRC.TryGetValue(CkgKsFunc.KeyInt64(row, col, CellKind.Row), RowValueA) Then RowValueA.PriorityOrder = -1
                        If Not DictionaryRC.TryGetValue(CkgKsFunc.KeyInt64(row, col, CellKind.Column), ColValueA) Then ColValueA.PriorityOrder = -1

                        ' The later-written entry wins if SeqPriorityOrder hands out rising
                        ' numbers. If both are missing (-1 and -1) or the orders are equal,
                        ' neither side is chosen and the template is returned.
                        If RowValueA.PriorityOrder > ColValueA.PriorityOrder Then
                            Return RowValueA.Value
                        ElseIf ColValueA.PriorityOrder > RowValueA.PriorityOrder Then
                            Return ColValueA.Value
                        Else
                            Return TemplateVal
                        End If


                    End If


                ' DefaultCell and any other kind both return the template without any dictionary
                ' lookup.
                Case CellKind.DefaultCell
                    Return TemplateVal

                Case Else
                    Return TemplateVal
            End Select

        End Function

        ''' <summary>
        ''' Stores newValue at the level named by cellTypeA. For Row and Column it stamps a fresh
        ''' priority order, so the most recent row or column edit can outrank an older crossing one
        ''' in GetValue.
        ''' </summary>
        Friend Sub Edit(ByVal row As Integer, ByVal col As Integer, ByVal cellTypeA As CellKind, ByVal newValue As System.Drawing.StringFormat)


            Select Case cellTypeA
                Case CellKind.Row, CellKind.Column
                    Dim PropValueA As RCValue
                    Dim KeyA As Long = CkgKsFunc.KeyInt64(row, col, cellTypeA)

                    ' A new RCValue is built on every edit, so re-editing a row also renews its
                    ' priority, not only its value.
                    PropValueA.PriorityOrder = CKG.SeqPriorityOrder()
                    PropValueA.Value = newValue

                    DictionaryRC(KeyA) = PropValueA
                    ' Records this property's bit against the key in the grid's shared
                    ' bookkeeping; Delete undoes this through DeleteBitFLG.
                    CKG.DicGrid.EditBitFLG(KeyA, cellTypeA, BitFlgA)

                    '行/列レベルの変更を行った場合、既存の個別セル定義を削除する
                    If CKG.DicGrid.Cols > 0 AndAlso CKG.DicGrid.Rows > 0 Then
                        ' Cell entries are removed because GetValue lets them override the row or
                        ' column. Without this, cells edited earlier would keep hiding the new row
                        ' or column value. The guard skips it on a grid with no rows or no
                        ' columns.
                        Select Case cellTypeA
                            Case CellKind.Row
                                ' Clears cell entries in this row from column 0 through
                                ' CKG.DicGrid.Cols inclusive.
                                Delete(row, 0, row, CKG.DicGrid.Cols, CellKind.Cell)
                            Case CellKind.Column
                                Delete(0, col, CKG.DicGrid.Rows, col, CellKind.Cell)
                        End Select
                    End If


                ' A cell edit leaves the row and column entries alone; it simply takes precedence
                ' over them in GetValue.
                Case CellKind.Cell
                    Dim CellDicIndexKeyA As Long = CkgKsFunc.KeyInt64(row, col, cellTypeA)

                    DictionaryA(CellDicIndexKeyA) = newValue
                    CKG.DicGrid.EditBitFLG(CellDicIndexKeyA, cellTypeA, BitFlgA)

                ' Changes the fallback for every position that has no deciding entry; no bit
                ' bookkeeping is done for this level.
                Case CellKind.DefaultCell
                    TemplateVal = newValue

            End Select


        End Sub


        ''' <summary>
        ''' Chooses the dictionary by key size alone: keys at or above 1000000000000000000 are
        ''' removed from DictionaryRC, all smaller ones from DictionaryA. Removing an absent key
        ''' does nothing.
        ''' </summary>
        Friend Sub DelByDicIndex(ByVal key As Int64)

            If key >= 1000000000000000000L Then
                DictionaryRC.Remove(key)
            Else
                DictionaryA.Remove(key)
            End If

        End Sub


        ''' <summary>
        ''' Removes one entry by key and clears its bit in CKG.DicGrid; every public Delete overload
        ''' ends up here.
        ''' </summary>
        Private Sub Delete(ByVal key As Int64, ByVal cellTypeA As CellKind)

            DelByDicIndex(key)
            CKG.DicGrid.DeleteBitFLG(key, cellTypeA, BitFlgA)

        End Sub

        ''' <summary>
        ''' Builds the key for one position and level, then removes it through the key-based
        ''' overload.
        ''' </summary>
        Friend Sub Delete(ByVal row As Integer, ByVal col As Integer, ByVal cellTypeA As CellKind)
            '単一のセルに対して、個別定義を削除する

            Delete(CkgKsFunc.KeyInt64(row, col, cellTypeA), cellTypeA)

        End Sub

        ''' <summary>
        ''' Removes entries of one level inside an inclusive rectangle. For Row the column bounds
        ''' are forced to -1, and for Column the row bounds are, so only the other axis selects
        ''' entries.
        ''' </summary>
        Friend Sub Delete(ByVal row1 As Integer, ByVal col1 As Integer, ByVal row2 As Integer, ByVal col2 As Integer, ByVal cellTypeA As CellKind)
            '複数のセルに対して、個別定義を削除する

            ' Cast out line and column

            Dim KeysA() As Long = New Long() {}
            Dim row As Integer, col As Integer

            Select Case cellTypeA
                Case CellKind.Column
                    row1 = -1
                    row2 = -1
                Case CellKind.Row
                    col1 = -1
                    col2 = -1
                Case CellKind.DefaultCell
                    '再帰関数の終端
                    Delete(row, col, cellTypeA)
                    Exit Sub
            End Select


            ' Chooses between visiting every position and scanning stored keys. The area is taken
            ' from differences, not inclusive counts, so a single row, or any Row or Column
            ' request (one pair is -1 and -1), gives 0. Example: rows 2 to 5 and columns 1 to 4
            ' give 3*3 = 9, so with 4 stored cells and a DeleteRatio of 2, 8 < 9 selects the
            ' per-position loop.
            If DictionaryA.Count * CKG.DeleteRatio < (row2 - row1) * (col2 - col1) Then

                ' Both bounds are inclusive, so every position from row1,col1 through row2,col2
                ' gets a Delete call whether or not it has an entry.
                For row = row1 To row2
                    For col = col1 To col2
                        Delete(row, col, cellTypeA)
                    Next col
                Next row


            Else

                ' The keys are copied to an array first because a dictionary cannot be changed
                ' while its Keys collection is being enumerated. Row and Column scans read
                ' DictionaryRC, all other kinds read DictionaryA.
                If cellTypeA = CellKind.Row OrElse cellTypeA = CellKind.Column Then
                    ReDim KeysA(DictionaryRC.Count - 1)
                    DictionaryRC.Keys.CopyTo(KeysA, 0)
                Else
                    ReDim KeysA(DictionaryA.Count)
                    DictionaryA.Keys.CopyTo(KeysA, 0)
                End If

                ' IsInKeyInt64 decides for each stored key whether it falls inside the requested
                ' bounds for this level; only those are deleted.
                For i As Integer = 0 To KeysA.GetUpperBound(0)

                    If CkgKsFunc.IsInKeyInt64(KeysA(i), row1, col1, row2, col2, cellTypeA, -1, -1) Then
                        Delete(KeysA(i), cellTypeA)
                    End If
                Next i

            End If

        End Sub

        ''' <summary>
        ''' Empties only the cell-level dictionary; row, column and template values and the grid's
        ''' bits are left as they are.
        ''' </summary>
        Private Sub Clear()

            DictionaryA.Clear()

        End Sub


        ''' <summary>
        ''' Shifts stored entries when counts rows or columns are inserted at firstIndex, so
        ''' definitions stay with the content that moved. Only row and column insertion is handled.
        ''' </summary>
        Friend Sub Add(ByVal firstIndex As Integer, ByVal counts As Integer, ByVal cellTypeA As CellKind)

            Dim row As Integer = Nothing, col As Integer = Nothing
            Dim CurrentKey As Int64
            Dim NewKey As Int64
            Dim k As Integer
            Dim PrpVal1 As RCValue = Nothing
            Dim CellVal1 As System.Drawing.StringFormat = Nothing
            Dim AKeys() As Int64 = Nothing


            Select Case cellTypeA
                ' The dense sweep is used when there are more cell entries than positions from
                ' firstIndex to the end, minus one. Example: 10 rows, 4 columns and firstIndex 6
                ' give 4*4-1 = 15, so 16 or more entries take the sweep. The sweep runs from the
                ' last row upward and copies each row from counts rows above, so sources are read
                ' before they are overwritten.
                Case CellKind.Row
                    '行/列挿入
                    If DictionaryA.Count > (CKG.DicGrid.Rows - firstIndex) * CKG.DicGrid.Cols - 1 Then
                        '全ての要素を総舐めする概念で処理

                        '挿入する行より下の行を移動させる
                        For row = CKG.DicGrid.Rows - 1 To firstIndex + counts Step -1
                            'copy key
                            CurrentKey = CkgKsFunc.KeyInt64(row - counts, col, CellKind.Row)
                            NewKey = CkgKsFunc.KeyInt64(row, col, CellKind.Row)

                            ' When the source row has no entry, the target's entry is removed, so
                            ' no stale value is left behind at the shifted position.
                            If DictionaryRC.TryGetValue(CurrentKey, PrpVal1) Then
                                DictionaryRC(NewKey) = PrpVal1
                            Else
                                DictionaryRC.Remove(NewKey)
                            End If

                            ' Copies every cell of the source row the same way, removing target
                            ' cells whose source is empty.
                            For col = 0 To CKG.DicGrid.Cols - 1
                                'copy key
                                CurrentKey = CkgKsFunc.KeyInt64(row - counts, col, CellKind.Cell)
                                NewKey = CkgKsFunc.KeyInt64(row, col, CellKind.Cell)

                                If DictionaryA.TryGetValue(CurrentKey, CellVal1) Then
                                    DictionaryA(NewKey) = CellVal1
                                Else
                                    DictionaryA.Remove(NewKey)
                                End If


                            Next

                        Next

                        '新しい空行を作る
                        For row = firstIndex To firstIndex + counts - 1
                            ' The inserted rows firstIndex through firstIndex+counts-1 lose any
                            ' row or cell entry, so they start with no definitions and resolve to
                            ' the template in GetValue.
                            NewKey = CkgKsFunc.KeyInt64(row, col, CellKind.Row)

                            DictionaryRC.Remove(NewKey)
                            For col = 0 To CKG.DicGrid.Cols - 1
                                'copy key
                                NewKey = CkgKsFunc.KeyInt64(row, col, CellKind.Cell)
                                DictionaryA.Remove(NewKey)
                            Next
                        Next

                    Else
                        '行/列レベルの場合、個別定義された行/列が離散しているため、セルレベルとは異なる概念での処理が必要

                        If DictionaryA.Count > 0 Then
                            ' The sparse path touches only stored keys; an array copy is needed
                            ' because entries are added and removed inside the loop.
                            ReDim AKeys(DictionaryA.Count - 1)
                            DictionaryA.Keys.CopyTo(AKeys, 0)
                            System.Array.Sort(AKeys)
                            ' Keys are visited from the largest down, so where a larger key means
                            ' a later row, each moved entry lands on a slot already vacated.
                            For k = AKeys.GetUpperBound(0) To 0 Step -1

                                ' Decodes the key back into row and col; only cells at or below
                                ' the insertion point move, by counts rows.
                                CkgKsFunc.FromKeyInt64(AKeys(k), row, col)
                                If row >= firstIndex Then

                                    DictionaryA(CkgKsFunc.KeyInt64(row + counts, col, CellKind.Cell)) = DictionaryA(AKeys(k))
                                    DictionaryA.Remove(AKeys(k))
                                End If
                            Next
                        End If

                        If DictionaryRC.Count > 0 Then
                            ReDim AKeys(DictionaryRC.Count - 1)
                            DictionaryRC.Keys.CopyTo(AKeys, 0)
                            System.Array.Sort(AKeys)
                            For k = AKeys.GetUpperBound(0) To 0 Step -1
                                ' Only row-level keys are moved; column entries do not change when
                                ' rows are inserted.
                                If CkgKsFunc.FromKeyInt64(AKeys(k), row, col) = CellKind.Row Then
                                    If row >= firstIndex Then
                                        DictionaryRC(CkgKsFunc.KeyInt64(row + counts, col, CellKind.Row)) = DictionaryRC(AKeys(k))
                                        DictionaryRC.Remove(AKeys(k))
                                    End If
                                End If
                            Next
                        End If

                    End If

                ' Same scheme as the Row case, with rows and columns swapped: the sweep threshold
                ' counts cells from firstIndex to the last column across all rows.
                Case CellKind.Column

                    '行/列挿入
                    If DictionaryA.Count > (CKG.DicGrid.Cols - firstIndex) * CKG.DicGrid.Rows - 1 Then
                        '全ての要素を総舐めする概念で処理

                        '挿入する列より右の列を移動させる
                        For col = CKG.DicGrid.Cols - 1 To firstIndex + counts Step -1
                            'copy key
                            CurrentKey = CkgKsFunc.KeyInt64(row, col - counts, CellKind.Column)
                            NewKey = CkgKsFunc.KeyInt64(row, col, CellKind.Column)
                            If DictionaryRC.TryGetValue(CurrentKey, PrpVal1) Then
                                DictionaryRC(NewKey) = PrpVal1
                            Else
                                DictionaryRC.Remove(NewKey)
                            End If

                            For row = 0 To CKG.DicGrid.Rows - 1
                                'copy key
                                CurrentKey = CkgKsFunc.KeyInt64(row, col - counts, CellKind.Cell)
                                NewKey = CkgKsFunc.KeyInt64(row, col, CellKind.Cell)

                                If DictionaryA.TryGetValue(CurrentKey, CellVal1) Then
                                    DictionaryA(NewKey) = CellVal1
                                Else
                                    DictionaryA.Remove(NewKey)
                                End If

                            Next
                        Next

                        '新しい空列を作る
                        For col = firstIndex To firstIndex + counts - 1
                            ' The inserted columns are cleared of column and cell entries, so they
                            ' resolve to the template.
                            NewKey = CkgKsFunc.KeyInt64(row, col, CellKind.Column)

                            DictionaryRC.Remove(NewKey)

                            For row = 0 To CKG.DicGrid.Rows - 1
                                NewKey = CkgKsFunc.KeyInt64(row, col, CellKind.Cell)
                                DictionaryA.Remove(NewKey)
                            Next
                        Next

                    Else

                        ' Sparse path: every cell at or right of firstIndex moves right by counts,
                        ' largest key first.
                        If DictionaryA.Count > 0 Then
                            ReDim AKeys(DictionaryA.Count - 1)
                            DictionaryA.Keys.CopyTo(AKeys, 0)
                            System.Array.Sort(AKeys)
                            For k = AKeys.GetUpperBound(0) To 0 Step -1

                                CkgKsFunc.FromKeyInt64(AKeys(k), row, col)
                                If col >= firstIndex Then

                                    DictionaryA(CkgKsFunc.KeyInt64(row, col + counts, CellKind.Cell)) = DictionaryA(AKeys(k))
                                    DictionaryA.Remove(AKeys(k))
                                End If
                            Next
                        End If

                        If DictionaryRC.Count > 0 Then
                            ReDim AKeys(DictionaryRC.Count - 1)
                            DictionaryRC.Keys.CopyTo(AKeys, 0)
                            System.Array.Sort(AKeys)
                            For k = AKeys.GetUpperBound(0) To 0 Step -1
                                ' Only column-level keys move; row entries are unaffected by a
                                ' column insertion.
                                If CkgKsFunc.FromKeyInt64(AKeys(k), row, col) = CellKind.Column Then
                                    If col >= firstIndex Then
                                        DictionaryRC(CkgKsFunc.KeyInt64(row, col + counts, CellKind.Column)) = DictionaryRC(AKeys(k))
                                        DictionaryRC.Remove(AKeys(k))
                                    End If
                                End If
                            Next
                        End If
                    End If

                ' Any kind other than Row or Column throws InvalidOperationException, with its
                ' message taken from the grid's resource manager.
                Case Else
                    Throw New InvalidOperationException(CKG.ResMan.GetString("Err029"))

            End Select


        End Sub


        ''' <summary>
        ''' Reverses Add for removal of rows or columns firstIndex through lastIndex inclusive:
        ''' entries inside that range are dropped and later ones move back by the range's length.
        ''' </summary>
        Friend Sub Remove(ByVal firstIndex As Integer, ByVal lastIndex As Integer, ByVal cellTypeA As CellKind)

            Dim row As Integer = Nothing, col As Integer = Nothing
            Dim CurrentKey As Int64
            Dim NewKey As Int64
            Dim k As Integer

            Dim PrpVal1 As RCValue = Nothing
            Dim CellVal1 As System.Drawing.StringFormat = Nothing
            Dim AKeys() As Int64 = Nothing


            Select Case cellTypeA
                ' The dense threshold compares the cell-entry count with the positions after
                ' lastIndex. Example: 10 rows, 4 columns and lastIndex 4 give 5*4-1 = 19.
                Case CellKind.Row
                    '行/列削除
                    If DictionaryA.Count > (CKG.DicGrid.Rows - lastIndex - 1) * CKG.DicGrid.Cols - 1 Then
                        '全ての要素を総舐めする概念で処理

                        '削除する行より下の行を移動させる
                        For row = lastIndex + 1 To CKG.DicGrid.Rows - 1
                            'copy key
                            CurrentKey = CkgKsFunc.KeyInt64(row, col, CellKind.Row)
                            ' The shift equals the number of removed rows. Example: removing rows
                            ' 2 to 4 moves row 7 to row 7-3 = 4.
                            NewKey = CkgKsFunc.KeyInt64(row - (lastIndex - firstIndex + 1), col, CellKind.Row)

                            ' Each surviving row overwrites the position it moves to; a missing
                            ' source removes the target, so the removed rows' entries are replaced
                            ' or dropped.
                            If DictionaryRC.TryGetValue(CurrentKey, PrpVal1) Then
                                DictionaryRC(NewKey) = PrpVal1
                            Else
                                DictionaryRC.Remove(NewKey)
                            End If

                            For col = 0 To CKG.DicGrid.Cols - 1
                                'copy key
                                CurrentKey = CkgKsFunc.KeyInt64(row, col, CellKind.Cell)
                                NewKey = CkgKsFunc.KeyInt64(row - (lastIndex - firstIndex + 1), col, CellKind.Cell)


                                If DictionaryA.TryGetValue(CurrentKey, CellVal1) Then
                                    DictionaryA(NewKey) = CellVal1
                                Else
                                    DictionaryA.Remove(NewKey)
                                End If


                            Next
                        Next
                    Else
                        '行/列レベルの場合、個別定義された行/列が離散しているため、セルレベルとは異なる概念での処理が必要

                        If DictionaryA.Count > 0 Then
                            ReDim AKeys(DictionaryA.Count - 1)
                            DictionaryA.Keys.CopyTo(AKeys, 0)
                            System.Array.Sort(AKeys)
                            ' Keys are walked from smallest up here, the opposite of Add, so
                            ' entries move toward lower indices that have already been handled.
                            For k = 0 To AKeys.GetUpperBound(0)
                                CkgKsFunc.FromKeyInt64(AKeys(k), row, col)
                                ' Entries inside the removed range are dropped outright; those
                                ' before firstIndex are not touched.
                                If row >= firstIndex And row <= lastIndex Then
                                    DictionaryA.Remove(AKeys(k))
                                ElseIf row > lastIndex Then
                                    ' The entry is re-keyed before the old key is removed; both
                                    ' happen on the live dictionary, which is why the keys were
                                    ' copied into an array.
                                    DictionaryA(CkgKsFunc.KeyInt64(row - (lastIndex - firstIndex + 1), col, CellKind.Cell)) = DictionaryA(AKeys(k))
                                    DictionaryA.Remove(AKeys(k))
                                End If
                            Next k
                        End If

                        If DictionaryRC.Count > 0 Then
                            ReDim AKeys(DictionaryRC.Count - 1)
                            DictionaryRC.Keys.CopyTo(AKeys, 0)
                            System.Array.Sort(AKeys)
                            For k = 0 To AKeys.GetUpperBound(0)
                                ' Only row-level entries are renumbered or dropped; column entries
                                ' keep their keys.
                                If CkgKsFunc.FromKeyInt64(AKeys(k), row, col) = CellKind.Row Then
                                    If row >= firstIndex And row <= lastIndex Then
                                        DictionaryRC.Remove(AKeys(k))
                                    ElseIf row > lastIndex Then
                                        DictionaryRC(CkgKsFunc.KeyInt64(row - (lastIndex - firstIndex + 1), col, CellKind.Row)) = DictionaryRC(AKeys(k))
                                        DictionaryRC.Remove(AKeys(k))
                                    End If
                                End If
                            Next k
                        End If

                    End If

                ' Same as the Row case with columns, except that this dense threshold uses
                ' firstIndex rather than lastIndex.
                Case CellKind.Column
                    '行/列削除
                    If DictionaryA.Count > (CKG.DicGrid.Cols - firstIndex) * CKG.DicGrid.Rows - 1 Then
                        '全ての要素を総舐めする概念で処理

                        '削除する列より右の列を移動させる
                        For col = lastIndex + 1 To CKG.DicGrid.Cols - 1
                            'copy key
                            CurrentKey = CkgKsFunc.KeyInt64(row, col, CellKind.Column)
                            ' Each column after lastIndex moves left by lastIndex-firstIndex+1,
                            ' together with all of its cells.
                            NewKey = CkgKsFunc.KeyInt64(row, col - (lastIndex - firstIndex + 1), CellKind.Column)

                            If DictionaryRC.TryGetValue(CurrentKey, PrpVal1) Then
                                DictionaryRC(NewKey) = PrpVal1
                            Else
                                DictionaryRC.Remove(NewKey)
                            End If

                            For row = 0 To CKG.DicGrid.Rows - 1
                                'copy key
                                CurrentKey = CkgKsFunc.KeyInt64(row, col, CellKind.Cell)
                                NewKey = CkgKsFunc.KeyInt64(row, col - (lastIndex - firstIndex + 1), CellKind.Cell)

                                If DictionaryA.TryGetValue(CurrentKey, CellVal1) Then
                                    DictionaryA(NewKey) = CellVal1
                                Else
                                    DictionaryA.Remove(NewKey)
                                End If


                            Next
                        Next
                    Else
                        '行/列レベルの場合、個別定義された行/列が離散しているため、セルレベルとは異なる概念での処理が必要

                        If DictionaryA.Count > 0 Then
                            ReDim AKeys(DictionaryA.Count - 1)
                            DictionaryA.Keys.CopyTo(AKeys, 0)
                            System.Array.Sort(AKeys)
                            For k = 0 To AKeys.GetUpperBound(0)

                                CkgKsFunc.FromKeyInt64(AKeys(k), row, col)
                                ' Cells in removed columns are dropped; cells to the right move
                                ' left by the removed width.
                                If col >= firstIndex And col <= lastIndex Then
                                    DictionaryA.Remove(AKeys(k))

                                ElseIf col > lastIndex Then
                                    DictionaryA(CkgKsFunc.KeyInt64(row, col - (lastIndex - firstIndex + 1), CellKind.Cell)) = DictionaryA(AKeys(k))
                                    DictionaryA.Remove(AKeys(k))

                                End If
                            Next k
                        End If

                        If DictionaryRC.Count > 0 Then
                            ReDim AKeys(DictionaryRC.Count - 1)
                            DictionaryRC.Keys.CopyTo(AKeys, 0)
                            System.Array.Sort(AKeys)
                            For k = 0 To AKeys.GetUpperBound(0)
                                ' Only column-level entries are renumbered or dropped here.
                                If CkgKsFunc.FromKeyInt64(AKeys(k), row, col) = CellKind.Column Then
                                    If col >= firstIndex And col <= lastIndex Then
                                        DictionaryRC.Remove(AKeys(k))

                                    ElseIf col > lastIndex Then
                                        DictionaryRC(CkgKsFunc.KeyInt64(row, col - (lastIndex - firstIndex + 1), CellKind.Column)) = DictionaryRC(AKeys(k))
                                        DictionaryRC.Remove(AKeys(k))
                                    End If
                                End If
                            Next k
                        End If

                    End If

                ' Any kind other than Row or Column throws InvalidOperationException, with the
                ' same resource message as Add.
                Case Else
                    Throw New InvalidOperationException(CKG.ResMan.GetString("Err029"))

            End Select


        End Sub


        ''' <summary>
        ''' Ties the instance to one grid and reuses that grid's ZenneRen for all key building.
        ''' Which property the instance represents comes from bitFlg.
        ''' </summary>
        Friend Sub New(ByVal RaltaLiaA As RaltaLia, ByVal bitFlg As Integer, Optional ByVal framePosition As FramePosition = FramePosition.NotFrame)
            CKG = RaltaLiaA
            CkgKsFunc = RaltaLiaA.ZenneRen
            ' Turns the bit index into a single-bit mask. Example: bitFlg 3 gives 2^3 = 8.
            BitFlgA = 2 ^ bitFlg
            FramePosA = framePosition
        End Sub


        ''' <summary>
        ''' A value type, so each assignment into or out of DictionaryRC copies both fields.
        ''' Updating a copy does not change the stored entry; it has to be written back by key, as
        ''' Edit does.
        ''' </summary>
        Private Structure RCValue
            Friend Value As System.Drawing.StringFormat
            ''' <summary>
            ''' Ordering stamp from CKG.SeqPriorityOrder when the entry was written; -1 is used in
            ''' GetValue only for "no entry" and is never stored.
            ''' </summary>
            Friend PriorityOrder As Integer
        End Structure


    End Class


End Namespace
