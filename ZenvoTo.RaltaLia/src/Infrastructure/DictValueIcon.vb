' Keeps at most one icon per grid cell in a sparse Dictionary keyed by a Long that
' ZenneRen.KeyInt64 builds from row and column, so only cells that hold an icon take memory. Edit
' and the Delete overloads keep this collection's bit in CKG.DicGrid in step with the dictionary,
' using the single-bit mask BitFlgA. Add and Remove shift existing entries when rows or columns
' are inserted or deleted. Each of them picks one of two paths by comparing the entry count with
' the number of affected cells: walking every cell, or walking a sorted snapshot of the keys.
' Every method relies on the constructor having set CKG and CkgKsFunc.
Imports System.Collections.Generic
Namespace Infrastructure
    Friend Class DictValueIcon
        Private CKG As RaltaLia
        Private CkgKsFunc As ZenneRen
        ''' <summary>
        ''' Holds only cells that have an icon; a missing key means the cell has none, and Edit
        ''' removes the key rather than storing Nothing.
        ''' </summary>
        Private DictionaryA As Dictionary(Of Long, Icon) = New Dictionary(Of Long, Icon)
        ''' <summary>
        ''' Single-bit mask set once in the constructor and passed to every DicGrid bit-flag call,
        ''' so this collection marks and clears its own bit.
        ''' </summary>
        Private BitFlgA As Long
        ''' <summary>
        ''' Always Nothing; GetValue returns it for cells with no entry.
        ''' </summary>
        Private IconNothing As Icon = Nothing
        '-----------------------------------
        '　プロパティー
        Friend ReadOnly Property BitFlg() As Long
            Get
                Return BitFlgA
            End Get
        End Property
        '-----------------------------------
        '　コレクション操作
        Friend Function TryGetValue(row As Integer, col As Integer, ByRef value As Icon) As Boolean
            ' Keys are always built with CellKind.Cell, so lookups by row and column match what
            ' Edit stored; on a miss, value is set to Nothing and False is returned.
            Return DictionaryA.TryGetValue(CkgKsFunc.KeyInt64(row, col, CellKind.Cell), value)
        End Function
        Friend Function GetValue(row As Integer, col As Integer) As Icon
            Dim TmpReturn As Icon = Nothing
            If DictionaryA.TryGetValue(CkgKsFunc.KeyInt64(row, col, CellKind.Cell), TmpReturn) Then
                Return TmpReturn
            End If
            Return IconNothing
        End Function
        ''' <summary>
        ''' Nothing clears the cell: both the entry and its bit flag are removed. Any other icon
        ''' replaces or adds the entry and sets the bit. Writing through Item avoids the exception
        ''' Dictionary.Add raises on an existing key.
        ''' </summary>
        Friend Sub Edit(row As Integer, col As Integer, newValue As Icon)
            Dim TmpKey As Long = CkgKsFunc.KeyInt64(row, col, CellKind.Cell)
            If newValue Is Nothing Then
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
        ''' Removes the entry only and leaves the DicGrid bit flag as it is, so the flag stays set
        ''' unless the caller clears it.
        ''' </summary>
        Friend Sub DelByDicIndex(key As Long)
            DictionaryA.Remove(key)
        End Sub
        ''' <summary>
        ''' Private key-based form behind both public Delete overloads, so the dictionary entry and
        ''' the bit flag are removed together.
        ''' </summary>
        Private Sub Delete(key As Long)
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
            ' Compares Count*DeleteRatio with the product of the spans (row2-row1)*(col2-col1).
            ' For example, with 100 entries and a ratio of 4, rows 0-30 by columns 0-20 give 600 >
            ' 400 and take the cell-by-cell loop, while a smaller span scans the existing keys
            ' instead. Both branches delete the same inclusive rectangle.
            If DictionaryA.Count * CKG.DeleteRatio < (row2 - row1) * (col2 - col1) Then
                'keyとして使用可能なrow、colの配列を移送し、それを利用する方法。
                '(秒20万件)
                For iRow = row1 To row2
                    For iCol = col1 To col2
                        ' Every cell of the inclusive rectangle is visited whether or not it has
                        ' an entry, and Delete still calls DeleteBitFLG for absent keys.
                        Delete(iRow, iCol)
                    Next
                Next
            Else
                'Dictionaryのキーを利用して 削除範囲に該当するkeyを逆引きする方法。
                '(秒80万件)
                ReDim ArrKey(DictionaryA.Count)
                ' The keys are copied into an array first because Delete changes the dictionary,
                ' and removing entries while enumerating Keys makes the enumerator throw.
                DictionaryA.Keys.CopyTo(ArrKey, 0)
                For iRow = 0 To ArrKey.GetUpperBound(0)
                    ' IsInKeyInt64 decides from the key itself whether it lies in the rectangle,
                    ' so no row or column is decoded here.
                    If CkgKsFunc.IsInKeyInt64(ArrKey(iRow), row1, col1, row2, col2, CellKind.Cell, -1, -1) Then
                        Delete(ArrKey(iRow))
                    End If
                Next
            End If
        End Sub
        ''' <summary>
        ''' Opens counts empty rows or columns at firstIndex by moving every entry at or after it
        ''' outward by counts; cellTypeA must be Row or Column. Neither path calls the DicGrid
        ''' bit-flag methods, so only the dictionary keys move here.
        ''' </summary>
        Friend Sub Add(firstIndex As Integer, counts As Integer, cellTypeA As CellKind)
            Dim TmpArrKey() As Long
            Dim KeyInt64 As Long
            Dim iCol As Integer
            Dim iCnt As Integer
            Dim iRow As Integer
            Dim KeyInt64Bef As Long
            Dim TmpValue As Icon = Nothing
            TmpArrKey = Nothing
            Select Case cellTypeA
                ' The dense path runs once Count reaches the number of cells from firstIndex to
                ' the end, (Rows-firstIndex)*Cols. For example, Rows=10, Cols=5, firstIndex=4
                ' gives 30: 30 or more entries walk every cell, 1 to 29 sort the keys, and an
                ' empty dictionary is left alone.
                Case CellKind.Row
                    '行のエントリが最大件数以上の場合 For～Nextを回してKeyを調べてゆく
                    If DictionaryA.Count > (CKG.DicGrid.Rows - firstIndex) * CKG.DicGrid.Cols - 1 Then
                        '増加行数分の空白行を作成 挿入有り行はコピー
                        For iRow = CKG.DicGrid.Rows - 1 To firstIndex + counts Step -1
                            ' Rows are filled from the bottom up so each source row iRow-counts is
                            ' read before it is overwritten. With Rows=10, counts=2 and
                            ' firstIndex=3, rows 9..5 take rows 7..3, and whatever rows 8 and 9
                            ' held is overwritten.
                            For iCol = 0 To CKG.DicGrid.Cols - 1
                                KeyInt64Bef = CkgKsFunc.KeyInt64(iRow - counts, iCol, CellKind.Cell)
                                KeyInt64 = CkgKsFunc.KeyInt64(iRow, iCol, CellKind.Cell)
                                'キーを変更　裏で上書きしながら削除　以前の行が値なしの場合、addする
                                If DictionaryA.TryGetValue(KeyInt64Bef, TmpValue) Then
                                    DictionaryA.Item(KeyInt64) = TmpValue
                                Else
                                    ' An empty source must clear the target; otherwise the target
                                    ' cell's old icon would stay behind.
                                    DictionaryA.Remove(KeyInt64)
                                End If
                            Next
                        Next
                        ' The opened rows still hold their old icons, which now also sit counts
                        ' rows lower, so they are emptied.
                        For iRow = firstIndex To firstIndex + counts - 1
                            For iCol = 0 To CKG.DicGrid.Cols - 1
                                KeyInt64 = CkgKsFunc.KeyInt64(iRow, iCol, CellKind.Cell)
                                DictionaryA.Remove(KeyInt64)
                            Next
                        Next
                    ElseIf DictionaryA.Count > 0 Then
                        ' Sparse path: only existing keys are visited, through a sorted snapshot,
                        ' so entries written during the loop are not visited again.
                        ReDim TmpArrKey(DictionaryA.Count - 1)
                        DictionaryA.Keys.CopyTo(TmpArrKey, 0)
                        Array.Sort(TmpArrKey) 'ソートするとシビレル位 早くなる
                        ' Keys are walked from largest to smallest in sorted order. Each entry at
                        ' or after firstIndex is written at row+counts before its old key is
                        ' removed, and the new row is not checked against Rows.
                        For iCnt = TmpArrKey.GetUpperBound(0) To 0 Step -1
                            CkgKsFunc.FromKeyInt64(TmpArrKey(iCnt), iRow, iCol)
                            If iRow >= firstIndex Then
                                DictionaryA.Item(CkgKsFunc.KeyInt64(iRow + counts, iCol, CellKind.Cell)) =
                                    DictionaryA.Item(TmpArrKey(iCnt))
                                DictionaryA.Remove(TmpArrKey(iCnt))
                            End If
                        Next
                    End If
                ' Column form of the same two paths, with rows and columns swapped and the dense
                ' threshold (Cols-firstIndex)*Rows.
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
                            ' Clears the opened columns, which still hold copies of the icons that
                            ' moved right.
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
                    ' Any kind other than Row or Column is rejected with the Err029 resource
                    ' string from ResMan.
                    Throw New InvalidOperationException(CKG.ResMan.GetString("Err029"))
            End Select
        End Sub
        ''' <summary>
        ''' Closes rows or columns firstIndex..lastIndex inclusive by moving everything after them
        ''' back by n = lastIndex-firstIndex+1. For example, removing rows 2..4 gives n=3, so row 7
        ''' becomes row 4.
        ''' </summary>
        Friend Sub Remove(firstIndex As Integer, lastIndex As Integer, cellTypeA As CellKind)
            Dim TmpArrKey() As Long
            Dim KeyInt64 As Long
            Dim iCol As Integer
            Dim iCnt As Integer
            Dim iRow As Integer
            Dim KeyInt64Bef As Long
            Dim TmpValue As Icon = Nothing
            TmpArrKey = New Long() {}
            Select Case cellTypeA
                Case CellKind.Row
                    ' The dense path runs when Count reaches the number of cells after lastIndex,
                    ' (Rows-lastIndex-1)*Cols.
                    If DictionaryA.Count > (CKG.DicGrid.Rows - lastIndex - 1) * CKG.DicGrid.Cols - 1 Then
                        '追加行数分の空白行を作成 挿入有り行はコピー
                        For iRow = lastIndex + 1 To CKG.DicGrid.Rows - 1
                            ' Rows are copied in ascending order, so each target row iRow-n is
                            ' written only after its own icon has already moved or lies in the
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
                            ' Entries before firstIndex are untouched, entries inside the range
                            ' are dropped, and entries after it move n rows up.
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
                    ' Column form of the row removal, using the dense threshold
                    ' (Cols-firstIndex)*Rows.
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
            ' Caches RaltaLiaA.ZenneRen, which builds and decodes every key in this class.
            CKG = RaltaLiaA
            CkgKsFunc = RaltaLiaA.ZenneRen
            ' 2 ^ bitFlg yields a Double that becomes a Long mask with one bit set; for example,
            ' bitFlg 3 gives 8. A bitFlg of 63 or more no longer fits in a Long, and the
            ' conversion throws OverflowException.
            BitFlgA = CType(2 ^ bitFlg, Long)
        End Sub
    End Class
End Namespace
