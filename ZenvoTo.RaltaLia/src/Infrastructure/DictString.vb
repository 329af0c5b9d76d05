' Stores sparse string values for a grid in two dictionaries keyed by Int64 keys from
' CkgKsFunc.KeyInt64: one for single cells, one for whole-row and whole-column values that carry a
' priority from CKG.SeqPriorityOrder. GetValue resolves a cell by trying its own entry first, then
' whichever of its row or column entry has the higher priority, and finally the template value.
' Edit and Delete write and remove entries and mirror each change into CKG.DicGrid's bit flags
' through this instance's BitFlg mask. Add and Remove re-key stored entries when rows or columns
' are inserted or deleted. They either walk every grid position or re-key the sorted existing
' keys, depending on how many cell entries exist. The constructor must run first, because every
' method reads CKG and CkgKsFunc.
Option Explicit On
Option Strict On
Option Infer Off

Imports System.Collections.Generic
Imports System.Text
Imports System.Math
Imports System
Imports System.Array
Namespace Infrastructure
    Friend Class DictString


        ''' <summary>
        ''' Set once in the constructor; supplies DicGrid (with its Rows, Cols and bit-flag
        ''' methods), DeleteRatio, SeqPriorityOrder and ResMan to the methods below.
        ''' </summary>
        Private CKG As RaltaLia
        ''' <summary>
        ''' Builds and parses every Int64 key used here, so entries written by Edit and read by
        ''' GetValue must go through the same KeyInt64 call shape to match.
        ''' </summary>
        Private CkgKsFunc As ZenneRen

        ''' <summary>
        ''' Per-cell values keyed by KeyInt64(row, col, CellKind.Cell); a position with no entry
        ''' falls back to its row, its column or TemplateVal in GetValue.
        ''' </summary>
        Private DictionaryA As New Dictionary(Of Int64, String)
        ''' <summary>
        ''' Row and column entries share this one dictionary; the CellKind passed to KeyInt64 keeps
        ''' the two kinds of key apart.
        ''' </summary>
        Private DictionaryRC As New Dictionary(Of Int64, RCValue)

        ''' <summary>
        ''' A single-bit mask made in the constructor, e.g. bitFlg 5 gives 32; it is passed to
        ''' DicGrid.EditBitFLG and DeleteBitFLG so each instance marks its own bit.
        ''' </summary>
        Private BitFlgA As Int64 '公開プロパティは一度のみ。
        ''' <summary>
        ''' Returned whenever no cell, row or column entry decides the value; changed only by Edit
        ''' with CellKind.DefaultCell.
        ''' </summary>
        Private TemplateVal As String = "" '公開プロパティは一度のみ。
        ''' <summary>
        ''' Holds the frame position given to the constructor, which defaults to
        ''' FramePosition.NotFrame.
        ''' </summary>
        Private FramePosA As FramePosition

        Friend ReadOnly Property BitFlg As Int64
            Get
                Return BitFlgA
            End Get
        End Property

        ''' <summary>
        ''' The key is built with column -1, the same shape Delete uses for row ranges. On a miss it
        ''' returns False and leaves value and priorityOrder as the caller passed them.
        ''' </summary>
        Friend Function TryGetRowValue(ByVal row As Int32, ByRef value As String, ByRef priorityOrder As Int32) As Boolean
            Dim RCVal As New RCValue
            If DictionaryRC.TryGetValue(CkgKsFunc.KeyInt64(row, -1, CellKind.Row), RCVal) Then
                value = RCVal.Value : priorityOrder = RCVal.PriorityOrder : Return True
            Else : Return False
            End If
        End Function

        ''' <summary>
        ''' Mirror of TryGetRowValue: the key uses row -1 and CellKind.Column, and the priority lets
        ''' the caller compare it with a row entry.
        ''' </summary>
        Friend Function TryGetColValue(ByVal Col As Int32, ByRef value As String, ByRef priorityOrder As Int32) As Boolean
            Dim RCVal As New RCValue
            If DictionaryRC.TryGetValue(CkgKsFunc.KeyInt64(-1, Col, CellKind.Column), RCVal) Then
                value = RCVal.Value : priorityOrder = RCVal.PriorityOrder : Return True
            Else : Return False
            End If
        End Function

        ''' <summary>
        ''' Reads only the cell's own entry, without the row, column or template fallback that
        ''' GetValue applies.
        ''' </summary>
        Friend Function TryGetCellValue(ByVal row As Int32, ByVal col As Int32, ByRef value As String) As Boolean
            Return DictionaryA.TryGetValue(CkgKsFunc.KeyInt64(row, col, CellKind.Cell), value)
        End Function


        ''' <summary>
        ''' For a Cell request, the cell's own entry wins. Otherwise the row or column entry with
        ''' the strictly higher priority wins. Example: with no cell entry, a row priority of 5 and
        ''' a column priority of 7, the column value is returned. Row and Column requests read only
        ''' their own entry or the template.
        ''' </summary>
        Friend Overloads Function GetValue(ByVal row As Int32, ByVal col As Int32, ByVal cellTypeA As CellKind) As String
            Select Case cellTypeA
                Case CellKind.Row, CellKind.Column
                    Dim RCVal As New RCValue
                    If DictionaryRC.TryGetValue(CkgKsFunc.KeyInt64(row, col, cellTypeA), RCVal) Then
                        Return RCVal.Value
                    Else
                        Return TemplateVal
                    End If
                Case CellKind.Cell
                    Dim CellVal As String = Nothing
                    If DictionaryA.TryGetValue(CkgKsFunc.KeyInt64(row, col, cellTypeA), CellVal) Then
                        Return CellVal
                    End If
                    ' TryGetValue resets its out argument to a default RCValue on a miss, so the
                    ' -1 has to be set after the call. A missing side then loses to any stored
                    ' entry with a non-negative priority.
                    Dim RVal As New RCValue
                    Dim CVal As New RCValue
                    If Not DictionaryRC.TryGetValue(CkgKsFunc.KeyInt64(row, col, CellKind.Row), RVal) Then RVal.PriorityOrder = -1
                    If Not DictionaryRC.TryGetValue(CkgKsFunc.KeyInt64(row, col, CellKind.Column), CVal) Then CVal.PriorityOrder = -1
                    ' Equal priorities, including both sides missing (-1 and -1), fall through to
                    ' TemplateVal.
                    If RVal.PriorityOrder > CVal.PriorityOrder Then
                        Return RVal.Value
                    ElseIf CVal.PriorityOrder > RVal.PriorityOrder Then
                        Return CVal.Value
                    Else
                        Return TemplateVal
                    End If
                ' DefaultCell and any unlisted kind always yield the template.
                Case CellKind.DefaultCell
                    Return TemplateVal
                Case Else
                    Return TemplateVal
            End Select
        End Function

        ''' <summary>
        ''' A row or column write takes a fresh priority from SeqPriorityOrder, so it is compared
        ''' against the crossing row or column in GetValue. Every write also sets this instance's
        ''' bit in DicGrid for the key.
        ''' </summary>
        Friend Sub Edit(ByVal row As Int32, ByVal col As Int32, ByVal cellTypeA As CellKind, ByVal newValue As String)
            Select Case cellTypeA
                Case CellKind.Row, CellKind.Column
                    Dim K As Int64 = CkgKsFunc.KeyInt64(row, col, cellTypeA)
                    Dim RCVal As New RCValue
                    With RCVal
                        .PriorityOrder = CKG.SeqPriorityOrder()
                        .Value = newValue
                    End With
                    ' Item assignment adds a new entry or overwrites an existing one, so editing
                    ' the same row twice keeps only the latest value and priority.
                    DictionaryRC.Item(K) = RCVal
                    CKG.DicGrid.EditBitFLG(K, cellTypeA, BitFlgA)
                    ' After a row or column edit, the cell entries in that row or column are
                    ' deleted so the new value shows through GetValue. Example: editing row 2 in a
                    ' 5-column grid calls Delete(2, 0, 2, 5, Cell). The range delete is skipped
                    ' when the grid has no rows or no columns.
                    If CKG.DicGrid.Cols > 0 AndAlso CKG.DicGrid.Rows > 0 Then
                        Select Case cellTypeA
                            Case CellKind.Row
                                Delete(row, 0, row, CKG.DicGrid.Cols, CellKind.Cell)
                            Case CellKind.Column
                                Delete(0, col, CKG.DicGrid.Rows, col, CellKind.Cell)
                        End Select
                    End If
                Case CellKind.Cell
                    Dim K As Int64 = CkgKsFunc.KeyInt64(row, col, cellTypeA)
                    DictionaryA.Item(K) = newValue
                    CKG.DicGrid.EditBitFLG(K, cellTypeA, BitFlgA)
                ' Only the fallback value changes; no key or bit flag is touched.
                Case CellKind.DefaultCell
                    TemplateVal = newValue
            End Select
        End Sub


        ''' <summary>
        ''' Keys at or above the threshold are removed from DictionaryRC and all others from
        ''' DictionaryA. Removing a key that is not present has no effect.
        ''' </summary>
        Friend Sub DelByDicIndex(ByVal key As Int64)
            If key >= 1000000000000000000L Then
                DictionaryRC.Remove(key)
            Else
                DictionaryA.Remove(key)
            End If
        End Sub


        ''' <summary>
        ''' Every single-key removal goes through here so the dictionary entry and the DicGrid bit
        ''' flag are cleared together.
        ''' </summary>
        Private Overloads Sub Delete(ByVal key As Int64, ByVal cellTypeA As CellKind)
            DelByDicIndex(key)
            CKG.DicGrid.DeleteBitFLG(key, cellTypeA, BitFlgA)
        End Sub

        Friend Overloads Sub Delete(ByVal row As Int32, ByVal col As Int32, ByVal cellTypeA As CellKind)
            Delete(CkgKsFunc.KeyInt64(row, col, cellTypeA), cellTypeA)
        End Sub

        ''' <summary>
        ''' For Column the row bounds are forced to -1, and for Row the column bounds, matching the
        ''' key shape of TryGetColValue and TryGetRowValue. DefaultCell calls the single-position
        ''' Delete while i and j are still 0, then returns.
        ''' </summary>
        Friend Overloads Sub Delete(ByVal row1 As Int32, ByVal col1 As Int32, ByVal row2 As Int32, ByVal col2 As Int32, ByVal cellTypeA As CellKind)
            Dim Keys(-1) As Int64
            Dim i As Int32, j As Int32
            Select Case cellTypeA
                Case CellKind.Column
                    row1 = -1 : row2 = -1
                Case CellKind.Row
                    col1 = -1 : col2 = -1
                Case CellKind.DefaultCell
                    Delete(j, i, cellTypeA) : Exit Sub
            End Select


            ' The choice compares DictionaryA.Count times DeleteRatio with the rectangle's area.
            ' For Row or Column deletes one side of the area is 0 after the -1 forcing above, so
            ' with non-negative counts and ratio the key-scan branch is taken.
            If DictionaryA.Count * CKG.DeleteRatio < (row2 - row1) * (col2 - col1) Then
                'ディクショナリの要素数が走査矩形内の全セル数に対して１割以下の場合
                For j = row1 To row2
                    For i = col1 To col2
                        Me.Delete(j, i, cellTypeA)
                    Next i
                Next j
            Else
                '------------------------------------------------------------------------------------------------------
                '早い　なぜ???
                ' Keys are copied before deleting, because removing entries while enumerating the
                ' Keys collection throws.
                If cellTypeA = CellKind.Cell Then
                    ReDim Keys(DictionaryA.Count)
                    DictionaryA.Keys.CopyTo(Keys, 0)
                Else
                    ReDim Keys(DictionaryRC.Count)
                    DictionaryRC.Keys.CopyTo(Keys, 0)
                End If
                ' Each copied key is tested against the rectangle and kind by IsInKeyInt64.
                ' Matches go through the private Delete so their bit flags are cleared as well.
                For j = 0 To Keys.GetUpperBound(0)
                    If CkgKsFunc.IsInKeyInt64(Keys(j), row1, col1, row2, col2, cellTypeA) Then
                        Me.Delete(Keys(j), cellTypeA)
                    End If
                Next j
            End If
        End Sub

        ''' <summary>
        ''' Empties only the cell dictionary; row and column entries and TemplateVal are kept.
        ''' </summary>
        Private Sub Clear()
            DictionaryA.Clear()
        End Sub

        ''' <summary>
        ''' Opens a gap by moving entries at index firstIndex or later forward by counts. Only
        ''' dictionary keys move; no DicGrid bit-flag method is called here.
        ''' </summary>
        Friend Sub Add(ByVal firstIndex As Int32, ByVal counts As Int32, ByVal cellTypeA As CellKind) 'firstIndex=追加開始位置,counts=追加数

            Dim i As Int32, j As Int32, n As Int32, K As Int64, K2 As Int64
            Dim AAStr As String = Nothing, ARMVal As New RCValue
            Dim Keys() As Int64 = Nothing

            Select Case cellTypeA
                Case CellKind.Row

                    ' The position walk is chosen when the cell entries outnumber the positions
                    ' from firstIndex to the end, minus one. Example: 10 rows, 4 columns and
                    ' firstIndex 6 give 16 positions and a threshold of 15.
                    If DictionaryA.Count > (CKG.DicGrid.Rows - firstIndex) * CKG.DicGrid.Cols - 1 Then

                        ' The walk runs from the last row downward, copying row j-counts into row
                        ' j, so each source is read before it can be overwritten. A missing source
                        ' removes the target, so old values do not linger in the shifted rows.
                        For j = CKG.DicGrid.Rows - 1 To firstIndex + counts Step -1
                            K = CkgKsFunc.KeyInt64(j - counts, i, CellKind.Row)
                            K2 = CkgKsFunc.KeyInt64(j, i, CellKind.Row)
                            If DictionaryRC.TryGetValue(K, ARMVal) Then
                                DictionaryRC.Item(K2) = ARMVal
                            Else
                                DictionaryRC.Remove(K2)
                            End If

                            For i = 0 To CKG.DicGrid.Cols - 1
                                K = CkgKsFunc.KeyInt64(j - counts, i, CellKind.Cell)
                                K2 = CkgKsFunc.KeyInt64(j, i, CellKind.Cell)
                                If DictionaryA.TryGetValue(K, AAStr) Then
                                    DictionaryA.Item(K2) = AAStr
                                Else
                                    DictionaryA.Remove(K2)
                                End If
                            Next
                        Next

                        ' The inserted rows firstIndex to firstIndex+counts-1 are emptied so they
                        ' read through to the column or template values.
                        For j = firstIndex To firstIndex + counts - 1
                            K2 = CkgKsFunc.KeyInt64(j, i, CellKind.Row)
                            DictionaryRC.Remove(K2)
                            For i = 0 To CKG.DicGrid.Cols - 1
                                K2 = CkgKsFunc.KeyInt64(j, i, CellKind.Cell)
                                DictionaryA.Remove(K2)
                            Next
                        Next


                    Else
                        ' FromKeyInt64 fills j and i by reference from each key. Keys are sorted
                        ' and visited from highest to lowest, and each cell at row firstIndex or
                        ' later is re-stored under row j+counts before its old key is removed.
                        If DictionaryA.Count > 0 Then
                            ReDim Keys(DictionaryA.Count - 1)
                            DictionaryA.Keys.CopyTo(Keys, 0)
                            Sort(Keys)
                            For n = Keys.GetUpperBound(0) To 0 Step -1
                                CkgKsFunc.FromKeyInt64(Keys(n), j, i)
                                If j >= firstIndex Then
                                    DictionaryA.Item(CkgKsFunc.KeyInt64(j + counts, i, CellKind.Cell)) = DictionaryA.Item(Keys(n))
                                    DictionaryA.Remove(Keys(n))
                                End If
                            Next
                        End If


                        If DictionaryRC.Count > 0 Then
                            ReDim Keys(DictionaryRC.Count - 1)
                            DictionaryRC.Keys.CopyTo(Keys, 0)
                            Sort(Keys)
                            For n = Keys.GetUpperBound(0) To 0 Step -1
                                ' Only Row entries move here; column entries keep their keys
                                ' because inserting rows does not change column indexes.
                                If CkgKsFunc.FromKeyInt64(Keys(n), j, i) = CellKind.Row Then
                                    If j >= firstIndex Then
                                        DictionaryRC.Item(CkgKsFunc.KeyInt64(j + counts, i, CellKind.Row)) = DictionaryRC.Item(Keys(n))
                                        DictionaryRC.Remove(Keys(n))
                                    End If
                                End If
                            Next
                        End If

                    End If
                ' Same two strategies as the Row case, with the roles of rows and columns swapped.
                Case CellKind.Column

                    If DictionaryA.Count > (CKG.DicGrid.Cols - firstIndex) * CKG.DicGrid.Rows - 1 Then

                        For i = CKG.DicGrid.Cols - 1 To (firstIndex + counts) Step -1
                            K = CkgKsFunc.KeyInt64(j, i - counts, CellKind.Column)
                            K2 = CkgKsFunc.KeyInt64(j, i, CellKind.Column)
                            If DictionaryRC.TryGetValue(K, ARMVal) Then
                                DictionaryRC.Item(K2) = ARMVal
                            Else
                                DictionaryRC.Remove(K2)
                            End If

                            For j = 0 To CKG.DicGrid.Rows - 1
                                K = CkgKsFunc.KeyInt64(j, i - counts, CellKind.Cell)
                                K2 = CkgKsFunc.KeyInt64(j, i, CellKind.Cell)
                                If DictionaryA.TryGetValue(K, AAStr) Then
                                    DictionaryA.Item(K2) = AAStr
                                Else
                                    DictionaryA.Remove(K2)
                                End If
                            Next
                        Next

                        For i = firstIndex To (firstIndex + counts - 1)
                            K2 = CkgKsFunc.KeyInt64(j, i, CellKind.Column)
                            DictionaryRC.Remove(K2)
                            For j = 0 To CKG.DicGrid.Rows - 1
                                K2 = CkgKsFunc.KeyInt64(j, i, CellKind.Cell)
                                DictionaryA.Remove(K2)
                            Next
                        Next

                    Else

                        If DictionaryA.Count > 0 Then
                            ReDim Keys(DictionaryA.Count - 1)
                            DictionaryA.Keys.CopyTo(Keys, 0)
                            Sort(Keys)
                            For n = Keys.GetUpperBound(0) To 0 Step -1
                                CkgKsFunc.FromKeyInt64(Keys(n), j, i)
                                If i >= firstIndex Then
                                    DictionaryA.Item(CkgKsFunc.KeyInt64(j, i + counts, CellKind.Cell)) = DictionaryA.Item(Keys(n))
                                    DictionaryA.Remove(Keys(n))
                                End If
                            Next
                        End If


                        If DictionaryRC.Count > 0 Then
                            ReDim Keys(DictionaryRC.Count - 1)
                            DictionaryRC.Keys.CopyTo(Keys, 0)
                            Sort(Keys)
                            For n = Keys.GetUpperBound(0) To 0 Step -1
                                ' Only Column entries move, since row indexes are unchanged by
                                ' inserting columns.
                                If CkgKsFunc.FromKeyInt64(Keys(n), j, i) = CellKind.Column Then
                                    If i >= firstIndex Then
                                        DictionaryRC.Item(CkgKsFunc.KeyInt64(j, i + counts, CellKind.Column)) = DictionaryRC.Item(Keys(n))
                                        DictionaryRC.Remove(Keys(n))
                                    End If
                                End If
                            Next
                        End If


                    End If
                ' Only Row and Column can be inserted; any other kind throws with the Err029
                ' resource text.
                Case Else
                    Throw New InvalidOperationException(CKG.ResMan.GetString("Err029"))
            End Select

        End Sub

        ''' <summary>
        ''' Deletes the band firstIndex to lastIndex inclusive and moves later entries back by the
        ''' band width. Example: removing rows 2 to 4 gives a width of 3, so an entry on row 7 moves
        ''' to row 4.
        ''' </summary>
        Friend Sub Remove(ByVal firstIndex As Int32, ByVal lastIndex As Int32, ByVal cellTypeA As CellKind) '(firstIndex=削除開始番号,lastIndex=削除終了番号)

            Dim i As Int32, j As Int32, n As Int32
            Dim AAStr As String = Nothing, ARMVal As New RCValue
            Dim Keys() As Int64 = Nothing
            Select Case cellTypeA
                Case CellKind.Row

                    If DictionaryA.Count > (CKG.DicGrid.Rows - lastIndex - 1) * CKG.DicGrid.Cols - 1 Then


                        ' Rows are walked in ascending order, and each target row j-width lies
                        ' below the current row. Each source row is therefore read before any
                        ' later step writes over it.
                        For j = lastIndex + 1 To CKG.DicGrid.Rows - 1
                            Dim K As Int64 = CkgKsFunc.KeyInt64(j, i, CellKind.Row)
                            Dim K2 As Int64 = CkgKsFunc.KeyInt64(j - (lastIndex - firstIndex + 1), i, CellKind.Row)
                            If DictionaryRC.TryGetValue(K, ARMVal) Then
                                DictionaryRC.Item(K2) = ARMVal
                            Else
                                DictionaryRC.Remove(K2)
                            End If

                            For i = 0 To CKG.DicGrid.Cols - 1
                                K = CkgKsFunc.KeyInt64(j, i, CellKind.Cell)
                                K2 = CkgKsFunc.KeyInt64(j - (lastIndex - firstIndex + 1), i, CellKind.Cell)
                                If DictionaryA.TryGetValue(K, AAStr) Then
                                    DictionaryA.Item(K2) = AAStr
                                Else
                                    DictionaryA.Remove(K2)
                                End If
                            Next
                        Next


                    Else


                        If DictionaryA.Count > 0 Then
                            ReDim Keys(DictionaryA.Count - 1)
                            DictionaryA.Keys.CopyTo(Keys, 0)
                            Sort(Keys)
                            ' Keys are visited in ascending sorted order; entries inside the band
                            ' are dropped, entries after it are re-keyed to index minus width, and
                            ' earlier entries stay.
                            For n = 0 To Keys.GetUpperBound(0)
                                CkgKsFunc.FromKeyInt64(Keys(n), j, i)
                                If (j >= firstIndex) And (j <= lastIndex) Then
                                    DictionaryA.Remove(Keys(n))
                                Else
                                    If j > lastIndex Then
                                        DictionaryA.Item(CkgKsFunc.KeyInt64(j - (lastIndex - firstIndex + 1), i, CellKind.Cell)) = DictionaryA.Item(Keys(n))
                                        DictionaryA.Remove(Keys(n))
                                    End If
                                End If
                            Next
                        End If

                        If DictionaryRC.Count > 0 Then
                            ReDim Keys(DictionaryRC.Count - 1)
                            DictionaryRC.Keys.CopyTo(Keys, 0)
                            Sort(Keys)
                            For n = 0 To Keys.GetUpperBound(0)
                                ' Column entries are skipped because removing rows leaves column
                                ' indexes unchanged.
                                If CkgKsFunc.FromKeyInt64(Keys(n), j, i) = CellKind.Row Then
                                    If (j >= firstIndex) And (j <= lastIndex) Then
                                        DictionaryRC.Remove(Keys(n))
                                    Else
                                        If j > lastIndex Then
                                            DictionaryRC.Item(CkgKsFunc.KeyInt64(j - (lastIndex - firstIndex + 1), i, CellKind.Row)) = DictionaryRC.Item(Keys(n))
                                            DictionaryRC.Remove(Keys(n))
                                        End If
                                    End If
                                End If
                            Next
                        End If

                    End If
                Case CellKind.Column


                    ' The position-walk test here compares the count with (Cols - firstIndex) *
                    ' Rows - 1.
                    If DictionaryA.Count > (CKG.DicGrid.Cols - firstIndex) * CKG.DicGrid.Rows - 1 Then


                        For i = lastIndex + 1 To CKG.DicGrid.Cols - 1
                            Dim K As Int64 = CkgKsFunc.KeyInt64(j, i, CellKind.Column)
                            Dim K2 As Int64 = CkgKsFunc.KeyInt64(j, i - (lastIndex - firstIndex + 1), CellKind.Column)
                            If DictionaryRC.TryGetValue(K, ARMVal) Then
                                DictionaryRC.Item(K2) = ARMVal
                            Else
                                DictionaryRC.Remove(K2)
                            End If
                            For j = 0 To CKG.DicGrid.Rows - 1
                                K = CkgKsFunc.KeyInt64(j, i, CellKind.Cell)
                                K2 = CkgKsFunc.KeyInt64(j, i - (lastIndex - firstIndex + 1), CellKind.Cell)
                                If DictionaryA.TryGetValue(K, AAStr) Then
                                    DictionaryA.Item(K2) = AAStr
                                Else
                                    DictionaryA.Remove(K2)
                                End If
                            Next
                        Next
                    Else


                        If DictionaryA.Count > 0 Then
                            ReDim Keys(DictionaryA.Count - 1)
                            DictionaryA.Keys.CopyTo(Keys, 0)
                            Sort(Keys)
                            For n = 0 To Keys.GetUpperBound(0)
                                CkgKsFunc.FromKeyInt64(Keys(n), j, i)
                                If (i >= firstIndex) And (i <= lastIndex) Then
                                    DictionaryA.Remove(Keys(n))
                                Else
                                    If i > lastIndex Then
                                        DictionaryA.Item(CkgKsFunc.KeyInt64(j, i - (lastIndex - firstIndex + 1), CellKind.Cell)) = DictionaryA.Item(Keys(n))
                                        DictionaryA.Remove(Keys(n))
                                    End If
                                End If
                            Next
                        End If
                        If DictionaryRC.Count > 0 Then
                            ReDim Keys(DictionaryRC.Count - 1)
                            DictionaryRC.Keys.CopyTo(Keys, 0)
                            Sort(Keys)
                            For n = 0 To Keys.GetUpperBound(0)
                                ' Only Column entries are dropped or re-keyed here; row entries
                                ' stay as they are.
                                If CkgKsFunc.FromKeyInt64(Keys(n), j, i) = CellKind.Column Then
                                    If (i >= firstIndex) And (i <= lastIndex) Then
                                        DictionaryRC.Remove(Keys(n))
                                    Else
                                        If i > lastIndex Then
                                            DictionaryRC.Item(CkgKsFunc.KeyInt64(j, i - (lastIndex - firstIndex + 1), CellKind.Column)) = DictionaryRC.Item(Keys(n))
                                            DictionaryRC.Remove(Keys(n))
                                        End If
                                    End If
                                End If
                            Next
                        End If
                    End If
                ' Removing any kind other than Row or Column throws with the Err029 resource text.
                Case Else
                    Throw New InvalidOperationException(CKG.ResMan.GetString("Err029"))
            End Select
        End Sub

        ''' <summary>
        ''' bitFlg is a bit index turned into a mask with 2 ^ bitFlg, a Double, then converted to
        ''' Int64. For example, 0 gives 1 and 5 gives 32.
        ''' </summary>
        Friend Sub New(ByVal RaltaLiaA As RaltaLia, ByVal bitFlg As Int32, Optional ByVal framePosition As FramePosition = FramePosition.NotFrame)
            CKG = RaltaLiaA
            CkgKsFunc = RaltaLiaA.ZenneRen
            BitFlgA = CType(2 ^ bitFlg, Int64)
            FramePosA = framePosition
        End Sub

        ''' <summary>
        ''' RCValue is a structure, so storing it in the dictionary stores a copy. The -1 priorities
        ''' set on the locals in GetValue never change the stored entries.
        ''' </summary>
        Private Structure RCValue
            Friend Value As String
            Friend PriorityOrder As Int32
        End Structure

    End Class
End Namespace
