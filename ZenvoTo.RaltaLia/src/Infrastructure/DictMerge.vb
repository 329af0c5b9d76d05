' Keeps cell merge information in a dictionary keyed by the Long that ZenneRen.KeyInt64 builds
' from a row, a column and CellKind.Cell. Edit and Delete also set or clear a bit flag on
' CKG.DicGrid, using the power of two fixed at construction. Lookups of absent cells return a
' template with MergeRow and MergeCol of -1 and zero spans. The nested MergeAdjust class reshapes
' merges when rows or columns are inserted or removed. Its RemoveMerge snapshots the merges,
' recomputes their anchors and spans and empties the dictionary, and NewMerge must follow to write
' the surviving spans back through CKG.Cell.
Option Strict On
Option Explicit On
Namespace Infrastructure
Friend Class DictMerge

    Private CKG As RaltaLia ' クラス内の変数を参照しやすくするため
    Private CkgKsFunc As ZenneRen


    ''' <summary>
    ''' Holds the cells given merge data through Edit; MergeAdjust reads this same dictionary
    ''' instance and clears it during RemoveMerge.
    ''' </summary>
    Dim DictionaryA As New Dictionary(Of Long, MergeInfo)
    ''' <summary>
    ''' Single-bit mask, 2 raised to the bitFlg constructor argument, handed to DicGrid with each
    ''' key that gains or loses an entry here.
    ''' </summary>
    Private BitFlgA As Long

    Friend ReadOnly Property MergeNothing As MergeInfo
        Get
            Return TemplateVal
        End Get
    End Property


    Friend ReadOnly Property BitFlg As Long
        Get
            Return BitFlgA
        End Get
    End Property

    Private TemplateVal As New MergeInfo

    ''' <summary>
    ''' Absent cells yield TemplateVal (MergeRow and MergeCol -1, MergeRight and MergeDown 0)
    ''' instead of raising, so callers never have to test for a missing key.
    ''' </summary>
    Friend Function GetValue(row As Integer, col As Integer) As MergeInfo


        Dim Value As MergeInfo
        If Not DictionaryA.TryGetValue(CkgKsFunc.KeyInt64(row, col, CellKind.Cell), Value) Then
            Return TemplateVal
        End If


        Return Value

    End Function

    ''' <summary>
    ''' Overwrites or adds the entry, then has DicGrid set BitFlgA for the same key; Delete does the
    ''' reverse, so dictionary and grid flag change together.
    ''' </summary>
    Friend Sub Edit(row As Integer, col As Integer, newValue As MergeInfo)

        Dim A As Long
        A = CkgKsFunc.KeyInt64(row, col, CellKind.Cell)
        DictionaryA(A) = newValue
        CKG.DicGrid.EditBitFLG(A, CellKind.Cell, BitFlgA)

    End Sub


    ''' <summary>
    ''' Removes only the dictionary entry and leaves the DicGrid flag untouched; Delete pairs it
    ''' with DeleteBitFLG. A key that is not present is ignored by Dictionary.Remove.
    ''' </summary>
    Friend Sub DelByDicIndex(key As Long)


        DictionaryA.Remove(key)
    End Sub


    Private Sub Delete(key As Long, cellTypeA As CellKind)

        DelByDicIndex(key)
        CKG.DicGrid.DeleteBitFLG(key, cellTypeA, BitFlgA) ' removeしたけど、まだどこかにreferenceが残っている可能性もあるのでまだCellを削除しないこと

    End Sub

    ''' <summary>
    ''' The key is built with the given cellTypeA, and the same kind is passed on to DeleteBitFLG.
    ''' </summary>
    Friend Sub Delete(row As Integer, col As Integer, cellTypeA As CellKind)

        Delete(CkgKsFunc.KeyInt64(row, col, cellTypeA), cellTypeA)

    End Sub


    ''' <summary>
    ''' When DictionaryA.Count times CKG.DeleteRatio is below (row2 - row1) * (col2 - col1), each
    ''' cell of the inclusive rectangle is deleted by key; otherwise every stored key is tested with
    ''' IsInKeyInt64. Example: 10 entries with a ratio of 2 give 20, and rows 0 to 4 by columns 0 to
    ''' 4 give 16, so the key scan is used.
    ''' </summary>
    Friend Sub Delete(row1 As Integer, col1 As Integer, row2 As Integer, col2 As Integer)

        Dim Row As Integer, Col As Integer
        Dim DelKeys() As Long = {}
        If DictionaryA.Count * CKG.DeleteRatio < (row2 - row1) * (col2 - col1) Then
            For Row = row1 To row2
                For Col = col1 To col2
                    Delete(Row, Col, CellKind.Cell)
                Next
            Next
        Else
            ' The keys are copied into an array first because removing entries from a Dictionary
            ' while enumerating its Keys would throw.
            ReDim DelKeys(DictionaryA.Count)
            DictionaryA.Keys.CopyTo(DelKeys, 0)
            For Row = 0 To DelKeys.GetUpperBound(0)
                If CkgKsFunc.IsInKeyInt64(DelKeys(Row), row1, col1, row2, col2, CellKind.Cell, -1, -1) Then
                    Delete(DelKeys(Row), CellKind.Cell)
                End If
            Next
        End If

    End Sub

    Private Sub Clear()
        DictionaryA.Clear()
    End Sub

    ''' <summary>
    ''' bitFlg is a bit position, so 3 gives BitFlgA = 8. TemplateVal is filled here once with the
    ''' values GetValue hands back for absent cells.
    ''' </summary>
    Friend Sub New(RaltaLiaA As RaltaLia, bitFlg As Integer)
        CKG = RaltaLiaA
        CkgKsFunc = RaltaLiaA.ZenneRen
        BitFlgA = CLng(Math.Pow(2, bitFlg))
        TemplateVal.MergeCol = -1
        TemplateVal.MergeRow = -1
        TemplateVal.MergeRight = 0
        TemplateVal.MergeDown = 0
    End Sub

    ''' <summary>
    ''' Applies one structural change, described by FirstIndexA, LastIndexA, CountsA, a Row or
    ''' Column CellTypeA and Add or Remove, to every stored merge; call RemoveMerge, then NewMerge.
    ''' </summary>
    Friend Class MergeAdjust

        Private CKG As RaltaLia ' クラス内の変数を参照しやすくするため
        Private CkgKsFunc As ZenneRen

        Private MergeDicA As Dictionary(Of Long, MergeInfo)
        Private FirstIndexA As Integer ' 追加や削除の開始する位置
        Private LastIndexA As Integer  ' 削除の場合は削除する最後の位置　追加の場合は未使用
        Private CountsA As Integer     ' 追加や削除の行数。削除の場合と追加の場合では求める計算式が異なるので、コントを使い分け
        Private CellTypeA As CellKind
        Private AddRemoveA As AddRemove

        ''' <summary>
        ''' GetMergeData must read MergeDicA before it is cleared, and CalcMerge then works only on
        ''' ArrayMerge; the dictionary stays empty until NewMerge writes spans back through
        ''' CKG.Cell.
        ''' </summary>
        Friend Sub RemoveMerge()

            GetMergeData()
            CalcMerge()
            MergeDicA.Clear()

        End Sub

        ''' <summary>
        ''' Restores only entries CalcMerge did not mark DeleteIt, at their adjusted MergeRow and
        ''' MergeCol; before RemoveMerge has run, ArrayMerge is empty and nothing is written.
        ''' </summary>
        Friend Sub NewMerge()
            Dim C As Integer
            For C = 0 To ArrayMerge.GetUpperBound(0)
                If Not ArrayMerge(C).DeleteIt Then
                    CKG.Cell(ArrayMerge(C).Merge.MergeRow, ArrayMerge(C).Merge.MergeCol).MergeDown = ArrayMerge(C).Merge.MergeDown
                    CKG.Cell(ArrayMerge(C).Merge.MergeRow, ArrayMerge(C).Merge.MergeCol).MergeRight = ArrayMerge(C).Merge.MergeRight
                End If
            Next
        End Sub


        ''' <summary>
        ''' Row and Col keep the position the merge had before the change, while Merge.MergeRow and
        ''' Merge.MergeCol are rewritten by CalcMerge to the new position.
        ''' </summary>
        Private Structure MergeData

            Friend Merge As MergeInfo
            Friend Expression As String
            Friend DeleteIt As Boolean
            Friend Row As Integer
            Friend Col As Integer

        End Structure

        ''' <summary>
        ''' Declared with upper bound -1, so it starts empty and GetMergeData grows it one element
        ''' per merge.
        ''' </summary>
        Private ArrayMerge(-1) As MergeData

        ''' <summary>
        ''' Decodes each key into its row and column, keeps only entries whose IsMerge is true, and
        ''' records that position both as the Merge anchor and in Row and Col, along with the cell's
        ''' expression from CKG.ValuesA.
        ''' </summary>
        Private Sub GetMergeData()

            Dim Col As Integer
            Dim A As Long
            Dim TempMergeData As MergeData
            Dim Row As Integer

            For Each A In MergeDicA.Keys
                CkgKsFunc.FromKeyInt64(A, Row, Col)
                TempMergeData.Merge = MergeDicA.Item(A)
                If TempMergeData.Merge.IsMerge Then ' 既に削除されている場合もあると思う
                    TempMergeData.Merge.MergeRow = Row
                    TempMergeData.Merge.MergeCol = Col
                    TempMergeData.Row = Row
                    TempMergeData.Col = Col
                    TempMergeData.Expression = CKG.ValuesA.Expression(Row, Col)
                    ReDim Preserve ArrayMerge(ArrayMerge.GetUpperBound(0) + 1)
                    ArrayMerge(ArrayMerge.GetUpperBound(0)) = TempMergeData
                End If
            Next

        End Sub


        ''' <summary>
        ''' Rewrites each element of ArrayMerge for the change; the row and column branches apply
        ''' the same rules to MergeRow/MergeDown and MergeCol/MergeRight.
        ''' </summary>
        Private Sub CalcMerge()
            Dim A As Integer
            Dim MergeDataA As MergeData

            Select Case CellTypeA
                Case CellKind.Row
                    Select Case AddRemoveA
                        Case AddRemove.Add
                            For A = 0 To ArrayMerge.GetUpperBound(0)
                                MergeDataA = ArrayMerge(A)
                                ' An insertion at or above the anchor moves the whole merge; one
                                ' inside the span stretches it. Example: anchor row 2 with
                                ' MergeDown 3 covers rows 2 to 5, and inserting 2 rows at 4 gives
                                ' MergeDown 5, while an anchor at row 6 moves to 8.
                                If MergeDataA.Merge.MergeRow >= FirstIndexA Then
                                    MergeDataA.Merge.MergeRow = MergeDataA.Merge.MergeRow + CountsA
                                Else
                                    If (MergeDataA.Merge.MergeRow + MergeDataA.Merge.MergeDown) >= FirstIndexA Then
                                        MergeDataA.Merge.MergeDown = MergeDataA.Merge.MergeDown + CountsA
                                    End If
                                End If
                                MergeDataA.DeleteIt = False
                                ArrayMerge(A) = MergeDataA
                            Next
                        Case AddRemove.Remove
                            ' Removal counts come from the inclusive range, so removing rows 2 to
                            ' 5 gives 4.
                            CountsA = LastIndexA - FirstIndexA + 1
                            For A = 0 To ArrayMerge.GetUpperBound(0)
                                MergeDataA = ArrayMerge(A)
                                ' An anchor after the removed block only moves back by CountsA.
                                If MergeDataA.Merge.MergeRow > LastIndexA Then
                                    MergeDataA.DeleteIt = False
                                    MergeDataA.Merge.MergeRow = MergeDataA.Merge.MergeRow - CountsA
                                ElseIf MergeDataA.Merge.MergeRow >= FirstIndexA Then
                                    ' An anchor inside the block means the merge is dropped when
                                    ' its span ends there too, and DeleteIt keeps NewMerge from
                                    ' restoring it. Otherwise the tail survives with its anchor at
                                    ' FirstIndexA: anchor 3 with MergeDown 5 (rows 3 to 8) and
                                    ' rows 2 to 5 removed gives MergeDown 8 - 6 = 2 at row 2.
                                    If (MergeDataA.Merge.MergeRow + MergeDataA.Merge.MergeDown) <= LastIndexA Then
                                        MergeDataA.DeleteIt = True
                                    Else
                                        MergeDataA.DeleteIt = False
                                        MergeDataA.Merge.MergeDown = (MergeDataA.Merge.MergeRow + MergeDataA.Merge.MergeDown) - (LastIndexA + 1)
                                        MergeDataA.Merge.MergeRow = FirstIndexA
                                        ' The original anchor cell is copied to row FirstIndexA +
                                        ' CountsA, which is LastIndexA + 1, the first row kept,
                                        ' and becomes FirstIndexA once the block is gone.
                                        CKG.Cell(MergeDataA.Row, MergeDataA.Col).CopyTo(MergeDataA.Merge.MergeRow + CountsA, MergeDataA.Merge.MergeCol, True, True, False)
                                    End If
                                ElseIf (MergeDataA.Merge.MergeRow + MergeDataA.Merge.MergeDown) < FirstIndexA Then
                                    MergeDataA.DeleteIt = False
                                ElseIf (MergeDataA.Merge.MergeRow + MergeDataA.Merge.MergeDown) <= LastIndexA Then
                                    MergeDataA.DeleteIt = False
                                    MergeDataA.Merge.MergeDown = FirstIndexA - MergeDataA.Merge.MergeRow - 1
                                Else
                                    ' A span reaching past the block shrinks by exactly the
                                    ' removed count.
                                    MergeDataA.DeleteIt = False
                                    MergeDataA.Merge.MergeDown = MergeDataA.Merge.MergeDown - CountsA
                                End If
                                ArrayMerge(A) = MergeDataA
                            Next
                    End Select
                ' Same rules as for rows, applied to MergeCol and MergeRight, with the anchor copy
                ' moved along the column.
                Case CellKind.Column
                    Select Case AddRemoveA
                        Case AddRemove.Add
                            For A = 0 To ArrayMerge.GetUpperBound(0)
                                MergeDataA = ArrayMerge(A)
                                If MergeDataA.Merge.MergeCol >= FirstIndexA Then
                                    MergeDataA.Merge.MergeCol = MergeDataA.Merge.MergeCol + CountsA
                                Else
                                    If (MergeDataA.Merge.MergeCol + MergeDataA.Merge.MergeRight) >= FirstIndexA Then
                                        MergeDataA.Merge.MergeRight = MergeDataA.Merge.MergeRight + CountsA
                                    End If
                                End If
                                MergeDataA.DeleteIt = False
                                ArrayMerge(A) = MergeDataA
                            Next
                        Case AddRemove.Remove
                            CountsA = LastIndexA - FirstIndexA + 1
                            For A = 0 To ArrayMerge.GetUpperBound(0)
                                MergeDataA = ArrayMerge(A)
                                If MergeDataA.Merge.MergeCol > LastIndexA Then
                                    MergeDataA.DeleteIt = False
                                    MergeDataA.Merge.MergeCol = MergeDataA.Merge.MergeCol - CountsA
                                ElseIf MergeDataA.Merge.MergeCol >= FirstIndexA Then
                                    If (MergeDataA.Merge.MergeCol + MergeDataA.Merge.MergeRight) <= LastIndexA Then
                                        MergeDataA.DeleteIt = True
                                    Else
                                        MergeDataA.DeleteIt = False
                                        MergeDataA.Merge.MergeRight = (MergeDataA.Merge.MergeCol + MergeDataA.Merge.MergeRight) - (LastIndexA + 1)
                                        MergeDataA.Merge.MergeCol = FirstIndexA
                                        CKG.Cell(MergeDataA.Row, MergeDataA.Col).CopyTo(MergeDataA.Merge.MergeRow, MergeDataA.Merge.MergeCol + CountsA, True, True, False)
                                    End If
                                ElseIf (MergeDataA.Merge.MergeCol + MergeDataA.Merge.MergeRight) < FirstIndexA Then
                                    MergeDataA.DeleteIt = False
                                ElseIf (MergeDataA.Merge.MergeCol + MergeDataA.Merge.MergeRight) <= LastIndexA Then
                                    MergeDataA.DeleteIt = False
                                    MergeDataA.Merge.MergeRight = FirstIndexA - MergeDataA.Merge.MergeCol - 1
                                Else
                                    MergeDataA.DeleteIt = False
                                    MergeDataA.Merge.MergeRight = MergeDataA.Merge.MergeRight - CountsA
                                End If
                                ArrayMerge(A) = MergeDataA
                            Next
                    End Select
                ' Only Row and Column changes are handled; any other CellKind throws with the
                ' resource text Err029.
                Case Else
                    Throw New InvalidOperationException(CKG.ResMan.GetString("Err029"))
            End Select

        End Sub

        ''' <summary>
        ''' MergeDicA refers to the DicMerge instance's own DictionaryA, so RemoveMerge empties the
        ''' live merge dictionary.
        ''' </summary>
        Public Sub New(ByVal RaltaLiaA As RaltaLia, firstIndex As Integer, lastIndex As Integer, counts As Integer, cellType As CellKind, addRemove As AddRemove)

            MyBase.New()
            CKG = RaltaLiaA
            CkgKsFunc = RaltaLiaA.ZenneRen
            MergeDicA = CKG.DicMerge.DictionaryA
            FirstIndexA = firstIndex
            LastIndexA = lastIndex
            CountsA = counts
            CellTypeA = cellType
            AddRemoveA = addRemove

        End Sub

    End Class

End Class
End Namespace
