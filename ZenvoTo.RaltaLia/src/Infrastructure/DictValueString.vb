' Stores at most one string per grid cell in a sparse Dictionary keyed by ZenneRen.KeyInt64(row,
' col, Cell); blank strings and Nothing are never stored, and absent cells read back as StrBlank.
' Edit and the Delete overloads keep this collection's bit in CKG.DicGrid in step through the mask
' BitFlgA. Add and Remove renumber keys when rows or columns are inserted or deleted. Every method
' that can change the dictionary raises IsEditedForCalc, and only its setter lowers it, so it
' reports any change since the last reset.
Imports System.Collections.Generic
Namespace Infrastructure
    Friend Class DictValueString
        Private CKG As RaltaLia
        Private CkgKsFunc As ZenneRen
        ''' <summary>
        ''' Sparse store: a key exists only for a cell holding a non-blank string.
        ''' </summary>
        Private DictionaryA As Dictionary(Of Long, String) = New Dictionary(Of Long, String)
        Private BitFlgA As Long
        ''' <summary>
        ''' Returned by GetValue for cells with no entry, so callers never receive Nothing from it.
        ''' </summary>
        Private StrBlank As String = ""
        ''' <summary>
        ''' Changed-since flag raised by every mutating method, even when the call finds nothing to
        ''' change.
        ''' </summary>
        Private IsEditedForCalcA As Boolean
        Friend Property IsEditedForCalc As Boolean
            Get
                Return IsEditedForCalcA
            End Get
            Set(value As Boolean)
                IsEditedForCalcA = value
            End Set
        End Property
        '-----------------------------------
        '　プロパティー
        Friend ReadOnly Property KeyValuePair As Object(,)
            Get
                ' Builds a 2×Count array, with keys in row 0 and the matching strings in row 1 in
                ' the dictionary's enumeration order; with no entries, the second dimension has
                ' upper bound -1 and the loop does nothing.
                Dim TmpKvp(1, DictionaryA.Count - 1) As Object
                Dim iCnt As Integer = 0
                For Each TmpKvp2 In DictionaryA
                    TmpKvp(0, iCnt) = TmpKvp2.Key
                    TmpKvp(1, iCnt) = TmpKvp2.Value
                    iCnt += 1
                Next
                Return TmpKvp
            End Get
        End Property
        Friend ReadOnly Property Count As Integer
            Get
                Return DictionaryA.Count
            End Get
        End Property
        Friend ReadOnly Property BitFlg() As Long
            Get
                Return BitFlgA
            End Get
        End Property
        '-----------------------------------
        '　コレクション操作
        Friend Function TryGetValue(row As Integer, col As Integer, ByRef value As String) As Boolean
            ' Looks up with the same CellKind.Cell key Edit uses; on a miss, value becomes Nothing
            ' and False is returned.
            Return DictionaryA.TryGetValue(CkgKsFunc.KeyInt64(row, col, CellKind.Cell), value)
        End Function
        Friend Function GetValue(row As Integer, col As Integer) As String
            Dim TmpReturn As String = Nothing
            If DictionaryA.TryGetValue(CkgKsFunc.KeyInt64(row, col, CellKind.Cell), TmpReturn) Then
                Return TmpReturn
            End If
            ' Reached only when the cell has no entry.
            Return StrBlank
        End Function
        ''' <summary>
        ''' Raises the flag before anything else. IsNothingOrBlank decides what counts as blank: a
        ''' blank removes the entry and clears the bit, and anything else is stored and sets the
        ''' bit, so the dictionary never holds a blank value.
        ''' </summary>
        Friend Sub Edit(row As Integer, col As Integer, newValue As String)
            IsEditedForCalcA = True
            Dim TmpKey As Long = CkgKsFunc.KeyInt64(row, col, CellKind.Cell)
            If CkgKsFunc.IsNothingOrBlank(newValue) = True Then
                'nullやブランクなので　エントリを削除
                DictionaryA.Remove(TmpKey)
                'ビット編集
                CKG.DicGrid.DeleteBitFLG(TmpKey, CellKind.Cell, BitFlgA)
            Else
                DictionaryA.Item(TmpKey) = newValue
                'ビット編集
                CKG.DicGrid.EditBitFLG(TmpKey, CellKind.Cell, BitFlgA)
            End If
        End Sub
        ''' <summary>
        ''' Removes the entry without touching the DicGrid bit flag, though it still raises the
        ''' change flag.
        ''' </summary>
        Friend Sub DelByDicIndex(key As Long)
            IsEditedForCalcA = True
            DictionaryA.Remove(key)
        End Sub
        ''' <summary>
        ''' Private form behind both public Delete overloads; it removes the entry and clears the
        ''' bit together.
        ''' </summary>
        Private Sub Delete(key As Long)
            IsEditedForCalcA = True
            DelByDicIndex(key)
            'ビット編集
            CKG.DicGrid.DeleteBitFLG(key, CellKind.Cell, BitFlgA)
        End Sub
        Friend Sub Delete(row As Integer, col As Integer)
            Delete(CkgKsFunc.KeyInt64(row, col, CellKind.Cell))
        End Sub
        ''' <summary>削除範囲が広すぎる場合に時間が指数関数的に増大してしまう為、メソッド変更</summary>
        Friend Sub Delete(row1 As Integer, col1 As Integer, row2 As Integer, col2 As Integer)
            Dim ArrKey(-1) As Long
            Dim iRow As Integer
            Dim iCol As Integer
            ' Chooses between visiting every cell and scanning the existing keys by comparing
            ' Count*DeleteRatio with (row2-row1)*(col2-col1). For example, 50 entries with a ratio
            ' of 2 give 100, so a 20×10 span (200) goes cell by cell.
            If DictionaryA.Count * CKG.DeleteRatio < (row2 - row1) * (col2 - col1) Then
                'keyとして使用可能なrow、colの配列を移送し、それを利用する方法。
                '(秒20万件)
                For iRow = row1 To row2
                    For iCol = col1 To col2
                        ' Each cell in the inclusive rectangle is deleted whether or not it holds
                        ' a string, and each call raises the flag and clears the bit.
                        Delete(iRow, iCol)
                    Next
                Next
            Else
                'Dictionaryのキーを利用して 削除範囲に該当するkeyを逆引きする方法。
                '(秒80万件)
                ReDim ArrKey(DictionaryA.Count)
                ' Snapshot of the keys, because deleting while enumerating the live Keys
                ' collection would throw.
                DictionaryA.Keys.CopyTo(ArrKey, 0)
                For iRow = 0 To ArrKey.GetUpperBound(0)
                    ' IsInKeyInt64 tests the key against the rectangle directly, without decoding
                    ' it here.
                    If CkgKsFunc.IsInKeyInt64(ArrKey(iRow), row1, col1, row2, col2, CellKind.Cell, -1, -1) Then
                        Delete(ArrKey(iRow))
                    End If
                Next
            End If
        End Sub
        ''' <summary>
        ''' Shifts every entry at or after firstIndex outward by counts rows or columns to open
        ''' empty ones; cellTypeA must be Row or Column. Keys move without any DicGrid bit-flag
        ''' call.
        ''' </summary>
        Friend Sub Add(firstIndex As Integer, counts As Integer, cellTypeA As CellKind)
            Dim TmpArrKey() As Long
            Dim KeyInt64 As Long
            Dim iCol As Integer
            Dim iCnt As Integer
            Dim iRow As Integer
            Dim KeyInt64Bef As Long
            Dim TmpValue As String = Nothing
            TmpArrKey = Nothing
            ' Raised even when the dictionary is empty and nothing moves.
            IsEditedForCalcA = True
            Select Case cellTypeA
                ' The dense path is taken when Count reaches (Rows-firstIndex)*Cols. For example,
                ' Rows=100, Cols=3, firstIndex=98 gives 6, so 6 or more strings walk all 6 cells,
                ' while 1 to 5 use the sorted keys.
                Case CellKind.Row
                    '行のエントリが最大件数以上の場合 For～Nextを回してKeyを調べてゆく
                    If DictionaryA.Count > (CKG.DicGrid.Rows - firstIndex) * CKG.DicGrid.Cols - 1 Then
                        '増加行数分の空白行を作成 挿入有り行はコピー
                        For iRow = CKG.DicGrid.Rows - 1 To firstIndex + counts Step -1
                            ' Going from the last row upward reads each source row iRow-counts
                            ' before it is overwritten; the strings in the last counts rows are
                            ' overwritten rather than kept.
                            For iCol = 0 To CKG.DicGrid.Cols - 1
                                KeyInt64Bef = CkgKsFunc.KeyInt64(iRow - counts, iCol, CellKind.Cell)
                                KeyInt64 = CkgKsFunc.KeyInt64(iRow, iCol, CellKind.Cell)
                                'キーを変更　裏で上書きしながら削除　以前の行が値なしの場合、addする
                                If DictionaryA.TryGetValue(KeyInt64Bef, TmpValue) Then
                                    DictionaryA.Item(KeyInt64) = TmpValue
                                Else
                                    ' A missing source clears the target so no stale string
                                    ' survives the shift.
                                    DictionaryA.Remove(KeyInt64)
                                End If
                            Next
                        Next
                        ' The inserted rows still hold copies of strings now stored counts rows
                        ' lower, so they are emptied.
                        For iRow = firstIndex To firstIndex + counts - 1
                            For iCol = 0 To CKG.DicGrid.Cols - 1
                                KeyInt64 = CkgKsFunc.KeyInt64(iRow, iCol, CellKind.Cell)
                                DictionaryA.Remove(KeyInt64)
                            Next
                        Next
                    ElseIf DictionaryA.Count > 0 Then
                        ' Sparse path over a sorted copy of the keys; entries created during the
                        ' loop are not revisited.
                        ReDim TmpArrKey(DictionaryA.Count - 1)
                        DictionaryA.Keys.CopyTo(TmpArrKey, 0)
                        Array.Sort(TmpArrKey) 'ソートするとシビレル位 早くなる
                        For iCnt = TmpArrKey.GetUpperBound(0) To 0 Step -1
                            CkgKsFunc.FromKeyInt64(TmpArrKey(iCnt), iRow, iCol)
                            ' Entries from firstIndex on are rewritten at row+counts and their old
                            ' keys removed, with no bound check against Rows; earlier rows stay in
                            ' place.
                            If iRow >= firstIndex Then
                                DictionaryA.Item(CkgKsFunc.KeyInt64(iRow + counts, iCol, CellKind.Cell)) =
                                    DictionaryA.Item(TmpArrKey(iCnt))
                                DictionaryA.Remove(TmpArrKey(iCnt))
                            End If
                        Next
                    End If
                ' Same two paths for columns, with the threshold (Cols-firstIndex)*Rows.
                Case CellKind.Column
                    '列のエントリが最大件数以上の場合 For～Nextを回してKeyを調べてゆく
                    If DictionaryA.Count > (CKG.DicGrid.Cols - firstIndex) * CKG.DicGrid.Rows - 1 Then
                        '増加行数分の空白行を作成 挿入有り行はコピー
                        For iCol = CKG.DicGrid.Cols - 1 To firstIndex + counts Step -1
                            For iRow = 0 To CKG.DicGrid.Rows - 1
                                KeyInt64Bef = CkgKsFunc.KeyInt64(iRow, iCol - counts, CellKind.Cell)
                                KeyInt64 = CkgKsFunc.KeyInt64(iRow, iCol, CellKind.Cell)
                                'キーを変更　裏で上書きしながら削除　以前の行が値なしの場合、addする
                                If DictionaryA.TryGetValue(KeyInt64Bef, TmpValue) Then
                                    DictionaryA.Item(KeyInt64) = TmpValue
                                Else
                                    DictionaryA.Remove(KeyInt64)
                                End If
                            Next
                        Next
                        '追加した列に対して 既存のレコードを削除
                        For iCol = firstIndex To firstIndex + counts - 1
                            ' Empties the inserted columns, whose strings now also live counts
                            ' columns to the right.
                            For iRow = 0 To CKG.DicGrid.Rows - 1
                                KeyInt64 = CkgKsFunc.KeyInt64(iRow, iCol, CellKind.Cell)
                                DictionaryA.Remove(KeyInt64)
                            Next
                        Next
                    ElseIf DictionaryA.Count > 0 Then
                        ReDim TmpArrKey(DictionaryA.Count - 1)
                        DictionaryA.Keys.CopyTo(TmpArrKey, 0)
                        Array.Sort(TmpArrKey) 'ソートするとシビレル位 早くなる
                        For iCnt = TmpArrKey.GetUpperBound(0) To 0 Step -1
                            CkgKsFunc.FromKeyInt64(TmpArrKey(iCnt), iRow, iCol)
                            If iCol >= firstIndex Then
                                DictionaryA.Item(CkgKsFunc.KeyInt64(iRow, iCol + counts, CellKind.Cell)) =
                                    DictionaryA.Item(TmpArrKey(iCnt))
                                DictionaryA.Remove(TmpArrKey(iCnt))
                            End If
                        Next
                    End If
                Case Else
                    ' Kinds other than Row and Column throw with the Err029 resource string.
                    Throw New InvalidOperationException(CKG.ResMan.GetString("Err029"))
            End Select
        End Sub
        ''' <summary>
        ''' Removes rows or columns firstIndex..lastIndex inclusive and pulls later ones back by n =
        ''' lastIndex-firstIndex+1. For example, removing columns 1..1 gives n=1, so column 5
        ''' becomes column 4.
        ''' </summary>
        Friend Sub Remove(firstIndex As Integer, lastIndex As Integer, cellTypeA As CellKind)
            Dim TmpArrKey() As Long
            Dim KeyInt64 As Long
            Dim iCol As Integer
            Dim iCnt As Integer
            Dim iRow As Integer
            Dim KeyInt64Bef As Long
            Dim TmpValue As String = Nothing
            TmpArrKey = New Long() {}
            ' Raised whether or not any entry actually moves.
            IsEditedForCalcA = True
            Select Case cellTypeA
                Case CellKind.Row
                    ' The dense path is taken once Count reaches the number of cells below
                    ' lastIndex, (Rows-lastIndex-1)*Cols.
                    If DictionaryA.Count > (CKG.DicGrid.Rows - lastIndex - 1) * CKG.DicGrid.Cols - 1 Then
                        '追加行数分の空白行を作成 挿入有り行はコピー
                        For iRow = lastIndex + 1 To CKG.DicGrid.Rows - 1
                            ' Walking upward in ascending row order writes each target row iRow-n
                            ' only after its own string has already moved or belongs to the
                            ' removed range.
                            For iCol = 0 To CKG.DicGrid.Cols - 1
                                KeyInt64Bef = CkgKsFunc.KeyInt64(iRow, iCol, CellKind.Cell)
                                KeyInt64 = CkgKsFunc.KeyInt64(iRow - (lastIndex - firstIndex + 1), iCol, CellKind.Cell)
                                'キーを変更　裏で上書きしながら削除　以前の行が値なしの場合、addする
                                If DictionaryA.TryGetValue(KeyInt64Bef, TmpValue) Then
                                    DictionaryA.Item(KeyInt64) = TmpValue
                                Else
                                    DictionaryA.Remove(KeyInt64)
                                End If
                            Next
                        Next
                    ElseIf DictionaryA.Count > 0 Then
                        ReDim TmpArrKey(DictionaryA.Count - 1)
                        DictionaryA.Keys.CopyTo(TmpArrKey, 0)
                        Array.Sort(TmpArrKey) 'ソートするとシビレル位 早くなる
                        For iCnt = 0 To TmpArrKey.GetUpperBound(0)
                            CkgKsFunc.FromKeyInt64(TmpArrKey(iCnt), iRow, iCol)
                            ' Keys are taken in ascending sorted order. Entries inside the range
                            ' are dropped, entries after it are rewritten n rows up, and entries
                            ' before firstIndex are untouched.
                            If iRow >= firstIndex And iRow <= lastIndex Then
                                'endまでは削除対象なのでキーを削除
                                DictionaryA.Remove(TmpArrKey(iCnt))
                            ElseIf iRow > lastIndex Then
                                'キーを変更　裏で上書きしながら削除
                                DictionaryA.Item(CkgKsFunc.KeyInt64(iRow - (lastIndex - firstIndex + 1), iCol, CellKind.Cell)) =
                                    DictionaryA.Item(TmpArrKey(iCnt))
                                DictionaryA.Remove(TmpArrKey(iCnt))
                            End If
                        Next
                    End If
                Case CellKind.Column
                    ' Column removal, with the dense threshold (Cols-firstIndex)*Rows.
                    If DictionaryA.Count > (CKG.DicGrid.Cols - firstIndex) * CKG.DicGrid.Rows - 1 Then
                        '追加行数分の空白行を作成 挿入有り行はコピー
                        For iCol = lastIndex + 1 To CKG.DicGrid.Cols - 1
                            For iRow = 0 To CKG.DicGrid.Rows - 1
                                KeyInt64Bef = CkgKsFunc.KeyInt64(iRow, iCol, CellKind.Cell)
                                KeyInt64 = CkgKsFunc.KeyInt64(iRow, iCol - (lastIndex - firstIndex + 1), CellKind.Cell)
                                'キーを変更　裏で上書きしながら削除　以前の行が値なしの場合、addする
                                If DictionaryA.TryGetValue(KeyInt64Bef, TmpValue) Then
                                    DictionaryA.Item(KeyInt64) = TmpValue
                                Else
                                    DictionaryA.Remove(KeyInt64)
                                End If
                            Next
                        Next
                    ElseIf DictionaryA.Count > 0 Then
                        ReDim TmpArrKey(DictionaryA.Count - 1)
                        DictionaryA.Keys.CopyTo(TmpArrKey, 0)
                        Array.Sort(TmpArrKey) 'ソートするとシビレル位 早くなる
                        For iCnt = 0 To TmpArrKey.GetUpperBound(0)
                            CkgKsFunc.FromKeyInt64(TmpArrKey(iCnt), iRow, iCol)
                            ' Same three cases as the row path, decided by the decoded column.
                            If iCol >= firstIndex And iCol <= lastIndex Then
                                'endまでは削除対象なのでキーを削除
                                DictionaryA.Remove(TmpArrKey(iCnt))
                            ElseIf iCol > lastIndex Then
                                'キーを変更　裏で上書きしながら削除
                                DictionaryA.Item(CkgKsFunc.KeyInt64(iRow, iCol - (lastIndex - firstIndex + 1), CellKind.Cell)) =
                                    DictionaryA.Item(TmpArrKey(iCnt))
                                DictionaryA.Remove(TmpArrKey(iCnt))
                            End If
                        Next
                    End If
                Case Else
                    Throw New InvalidOperationException(CKG.ResMan.GetString("Err029"))
            End Select
        End Sub
        '-----------------------------------
        '　コンストラクタ
        Friend Sub New(RaltaLiaA As RaltaLia, bitFlg As Integer)
            ' Keeps the RaltaLia owner, whose DicGrid, DeleteRatio and ResMan the methods use.
            CKG = RaltaLiaA
            CkgKsFunc = RaltaLiaA.ZenneRen
            ' The mask has only bit bitFlg set; for example, bitFlg 5 gives 32. From 63 upward,
            ' the Double no longer fits in a Long and the conversion throws OverflowException.
            BitFlgA = CType(2 ^ bitFlg, Long)
        End Sub
    End Class
End Namespace
