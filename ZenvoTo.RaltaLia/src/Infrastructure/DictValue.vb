' Stores cell text in a sparse dictionary keyed by ZenneRen.KeyInt64(row, col, CellKind.Cell), so
' reads of cells that were never written return StrBlank. Edit keeps blank values out of the
' dictionary, and Delete clears single cells or rectangles. Add and Remove move stored values when
' rows or columns are inserted or removed. Each of them picks between a walk over the CKG.DicGrid
' size and a pass over the sorted stored keys, depending on how full the dictionary is. Edit, Add
' and Remove all set IsEditedForCalc.
Option Strict On
Option Explicit On
Namespace Infrastructure
Friend Class DictValue

    Private CKG As RaltaLia ' クラス内の変数を参照しやすくするため
    Private CkgKsFunc As ZenneRen

    ''' <summary>
    ''' Values stored by Edit are never ones IsNothingOrBlank accepts, since such input removes the
    ''' key instead.
    ''' </summary>
    Friend DictionaryA As New Dictionary(Of Long, String)

    Private StrBlank As String = ""

    ''' <summary>
    ''' Set to True by Edit, Add and Remove and never reset in this class; clearing it is left to
    ''' callers of the property.
    ''' </summary>
    Private IsEditedForCalcA As Boolean
    Friend Property IsEditedForCalc() As Boolean
        Get
            Return IsEditedForCalcA
        End Get
        Set(value As Boolean)
            IsEditedForCalcA = value
        End Set
    End Property

    Friend Function GetValue(row As Integer, col As Integer) As String

        Dim Value As String = Nothing
        If DictionaryA.TryGetValue(CkgKsFunc.KeyInt64(row, col, CellKind.Cell), Value) Then
            Return Value
        Else
            Return StrBlank
        End If

    End Function
    ''' <summary>
    ''' Input that IsNothingOrBlank accepts deletes the key rather than being stored, so an absent
    ''' key and a cleared cell both read back as StrBlank.
    ''' </summary>
    Friend Sub Edit(row As Integer, col As Integer, newValue As String)
        IsEditedForCalcA = True
        If CkgKsFunc.IsNothingOrBlank(newValue) Then
            DictionaryA.Remove(CkgKsFunc.KeyInt64(row, col, CellKind.Cell))
        Else
            DictionaryA(CkgKsFunc.KeyInt64(row, col, CellKind.Cell)) = newValue
        End If
    End Sub

    Private Sub Delete(key As Long)
        DictionaryA.Remove(key)
    End Sub

    Friend Sub Delete(row As Integer, col As Integer)
        Delete(CkgKsFunc.KeyInt64(row, col, CellKind.Cell))
    End Sub

    ''' <summary>
    ''' When DictionaryA.Count times CKG.DeleteRatio exceeds (row2 - row1) * (col2 - col1), each
    ''' cell of the inclusive rectangle is removed by key; otherwise every stored key is tested with
    ''' IsInKeyInt64. Example: 100 entries with a ratio of 1 against rows 0 to 2 and columns 0 to 2
    ''' compare 100 with 4, so the nine cells are visited directly.
    ''' </summary>
    Friend Sub Delete(row1 As Integer, col1 As Integer, row2 As Integer, col2 As Integer)

        Dim DelKeys() As Long
        Dim Row As Integer, Col As Integer
        If DictionaryA.Count * CKG.DeleteRatio > (row2 - row1) * (col2 - col1) Then
            For Row = row1 To row2
                For Col = col1 To col2
                    Delete(Row, Col)
                Next
            Next
        Else
            ReDim DelKeys(DictionaryA.Count)
            ' Keys are copied into an array first, since removing entries while enumerating Keys
            ' would throw.
            DictionaryA.Keys.CopyTo(DelKeys, 0)
            For Row = 0 To DelKeys.GetUpperBound(0)
                If CkgKsFunc.IsInKeyInt64(DelKeys(Row), row1, col1, row2, col2, CellKind.Cell, -1, -1) Then
                    Delete(DelKeys(Row))
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Opens counts empty rows or columns at firstIndex by moving stored values further along, then
    ''' marks the values as edited.
    ''' </summary>
    Friend Sub Add(ByVal firstIndex As Integer, ByVal counts As Integer, ByVal cellTypeA As CellKind)

        Dim KeysA() As Long = Nothing
        Dim KeyA As Long, I As Integer, Row As Integer, Col As Integer
        Dim WorkKeyA As Long
        Dim Value As String = Nothing

        KeysA = Nothing

        IsEditedForCalcA = True

        Select Case cellTypeA
            Case CellKind.Row
                ' The grid walk is chosen when Count exceeds (Rows - firstIndex) * Cols - 1; with
                ' Rows 100, Cols 10 and firstIndex 90 that limit is 99.
                If DictionaryA.Count > (CKG.DicGrid.Rows - firstIndex) * CKG.DicGrid.Cols - 1 Then
                    ' Going from the last row back reads each source row, counts rows earlier,
                    ' before it can be overwritten; a missing source removes the target, so empty
                    ' cells move as well.
                    For Row = CKG.DicGrid.Rows - 1 To firstIndex + counts Step -1
                        For Col = 0 To CKG.DicGrid.Cols - 1
                            WorkKeyA = CkgKsFunc.KeyInt64(Row - counts, Col, CellKind.Cell)
                            KeyA = CkgKsFunc.KeyInt64(Row, Col, CellKind.Cell)
                            If DictionaryA.TryGetValue(WorkKeyA, Value) Then
                                DictionaryA(KeyA) = Value
                            Else
                                DictionaryA.Remove(KeyA)
                            End If
                        Next
                    Next
                    ' After the shift the opened rows still hold their old values, so they are
                    ' emptied here.
                    For Row = firstIndex To firstIndex + counts - 1
                        For Col = 0 To CKG.DicGrid.Cols - 1
                            KeyA = CkgKsFunc.KeyInt64(Row, Col, CellKind.Cell)
                            DictionaryA.Remove(KeyA)
                        Next
                    Next

                Else
                    ' Otherwise only stored keys are visited, sorted and taken from largest to
                    ' smallest; each value is written under its new key before the old key is
                    ' removed.
                    If DictionaryA.Count > 0 Then
                        ReDim KeysA(DictionaryA.Count - 1)
                        DictionaryA.Keys.CopyTo(KeysA, 0)
                        Array.Sort(KeysA)
                        For I = KeysA.GetUpperBound(0) To 0 Step -1
                            CkgKsFunc.FromKeyInt64(KeysA(I), Row, Col)
                            If Row >= firstIndex Then
                                DictionaryA(CkgKsFunc.KeyInt64(Row + counts, Col, CellKind.Cell)) = DictionaryA(KeysA(I))
                                DictionaryA.Remove(KeysA(I))
                            End If
                        Next
                    End If
                End If

            ' Column insertion uses the same two paths with rows and columns swapped.
            Case CellKind.Column
                If DictionaryA.Count > (CKG.DicGrid.Cols - firstIndex) * CKG.DicGrid.Rows - 1 Then
                    For Col = CKG.DicGrid.Cols - 1 To firstIndex + counts Step -1
                        For Row = 0 To CKG.DicGrid.Rows - 1
                            WorkKeyA = CkgKsFunc.KeyInt64(Row, Col - counts, CellKind.Cell)
                            KeyA = CkgKsFunc.KeyInt64(Row, Col, CellKind.Cell)
                            If DictionaryA.TryGetValue(WorkKeyA, Value) Then
                                DictionaryA(KeyA) = Value
                            Else
                                DictionaryA.Remove(KeyA)
                            End If
                        Next
                    Next
                    For Col = firstIndex To firstIndex + counts - 1
                        For Row = 0 To CKG.DicGrid.Rows - 1
                            KeyA = CkgKsFunc.KeyInt64(Row, Col, CellKind.Cell)
                            DictionaryA.Remove(KeyA)
                        Next
                    Next

                Else
                    If DictionaryA.Count > 0 Then
                        ReDim KeysA(DictionaryA.Count - 1)
                        DictionaryA.Keys.CopyTo(KeysA, 0)
                        Array.Sort(KeysA)
                        For I = KeysA.GetUpperBound(0) To 0 Step -1
                            CkgKsFunc.FromKeyInt64(KeysA(I), Row, Col)
                            If Col >= firstIndex Then
                                DictionaryA(CkgKsFunc.KeyInt64(Row, Col + counts, CellKind.Cell)) = DictionaryA(KeysA(I))
                                DictionaryA.Remove(KeysA(I))
                            End If
                        Next
                    End If
                End If

            Case Else
                Throw New InvalidOperationException(CKG.ResMan.GetString("Err029"))
        End Select

    End Sub


    ''' <summary>
    ''' Deletes the inclusive block firstIndex to lastIndex and moves later values back by lastIndex
    ''' - firstIndex + 1; removing rows 2 to 4 moves a value at row 7 to row 4.
    ''' </summary>
    Friend Sub Remove(ByVal firstIndex As Integer, ByVal lastIndex As Integer, ByVal cellTypeA As CellKind)

        Dim KeysA() As Long = Nothing
        Dim KeyA As Long, I As Integer, Row As Integer, Col As Integer
        Dim WorkKeyA As Long
        Dim Value As String = Nothing

        KeysA = New Long() {}

        IsEditedForCalcA = True

        Select Case cellTypeA
            Case CellKind.Row
                ' The grid walk goes top down from the row after lastIndex, so each target row is
                ' overwritten only after its own contents have already been moved; a missing
                ' source removes the target.
                If DictionaryA.Count > (CKG.DicGrid.Rows - lastIndex - 1) * CKG.DicGrid.Cols - 1 Then
                    For Row = lastIndex + 1 To CKG.DicGrid.Rows - 1
                        For Col = 0 To CKG.DicGrid.Cols - 1
                            WorkKeyA = CkgKsFunc.KeyInt64(Row, Col, CellKind.Cell)
                            KeyA = CkgKsFunc.KeyInt64(Row - (lastIndex - firstIndex + 1), Col, CellKind.Cell)
                            If DictionaryA.TryGetValue(WorkKeyA, Value) Then
                                DictionaryA(KeyA) = Value
                            Else
                                DictionaryA.Remove(KeyA)
                            End If
                        Next
                    Next
                Else
                    If DictionaryA.Count > 0 Then
                        ReDim KeysA(DictionaryA.Count - 1)
                        DictionaryA.Keys.CopyTo(KeysA, 0)
                        Array.Sort(KeysA)
                        ' Sorted keys are taken in ascending order: entries inside the block are
                        ' dropped and later ones are moved back by the block size.
                        For I = 0 To KeysA.GetUpperBound(0)
                            CkgKsFunc.FromKeyInt64(KeysA(I), Row, Col)
                            If Row >= firstIndex And Row <= lastIndex Then
                                DictionaryA.Remove(KeysA(I))
                            ElseIf Row > lastIndex Then
                                DictionaryA(CkgKsFunc.KeyInt64(Row - (lastIndex - firstIndex + 1), Col, CellKind.Cell)) = DictionaryA(KeysA(I))
                                DictionaryA.Remove(KeysA(I))
                            End If
                        Next
                    End If
                End If
            ' Column removal follows the row case with rows and columns swapped.
            Case CellKind.Column
                If DictionaryA.Count > (CKG.DicGrid.Cols - firstIndex) * CKG.DicGrid.Rows - 1 Then
                    For Col = lastIndex + 1 To CKG.DicGrid.Cols - 1
                        For Row = 0 To CKG.DicGrid.Rows - 1
                            WorkKeyA = CkgKsFunc.KeyInt64(Row, Col, CellKind.Cell)
                            KeyA = CkgKsFunc.KeyInt64(Row, Col - (lastIndex - firstIndex + 1), CellKind.Cell)
                            If DictionaryA.TryGetValue(WorkKeyA, Value) Then
                                DictionaryA(KeyA) = Value
                            Else
                                DictionaryA.Remove(KeyA)
                            End If
                        Next
                    Next
                Else
                    If DictionaryA.Count > 0 Then
                        ReDim KeysA(DictionaryA.Count - 1)
                        DictionaryA.Keys.CopyTo(KeysA, 0)
                        Array.Sort(KeysA)
                        For I = 0 To KeysA.GetUpperBound(0)
                            CkgKsFunc.FromKeyInt64(KeysA(I), Row, Col)
                            If Col >= firstIndex And Col <= lastIndex Then
                                DictionaryA.Remove(KeysA(I))
                            ElseIf Col > lastIndex Then
                                DictionaryA(CkgKsFunc.KeyInt64(Row, Col - (lastIndex - firstIndex + 1), CellKind.Cell)) = DictionaryA(KeysA(I))
                                DictionaryA.Remove(KeysA(I))
                            End If
                        Next
                    End If
                End If

            ' Other CellKind values throw with the resource text Err029.
            Case Else
                Throw New InvalidOperationException(CKG.ResMan.GetString("Err029"))
        End Select

    End Sub

    ''' <summary>
    ''' Keeps the owner and its ZenneRen helper, which every key conversion in the class goes
    ''' through.
    ''' </summary>
    Friend Sub New(RaltaLiaA As RaltaLia)
        CKG = RaltaLiaA
        CkgKsFunc = RaltaLiaA.ZenneRen
    End Sub

End Class
End Namespace
