' Keeps the row and column counts, frozen rows and columns, and the scroll origin of its RaltaLia,
' and validates and clamps each of them when it changes. Any shrink, insert or removal of rows or
' columns also updates two bit-flag dictionaries. DictionaryA holds flags for single cells, and
' DictionaryRC holds flags for whole rows and columns. Each flag says which attribute store on the
' owning RaltaLia has an entry at that position. When rows or columns go away, Delete walks those
' bits and removes the matching store entries. Add and Remove move the flags to their new
' positions, and EditBitFLG and DeleteBitFLG keep them current as stores gain or lose entries.
Imports System.Collections.Generic
Imports System.Drawing


Namespace Infrastructure


    ''' <summary>
    ''' Row and column model of a RaltaLia: counts, frozen rows and columns, the scroll origin, and
    ''' two flag dictionaries that record which attribute stores hold entries for each cell, row and
    ''' column. Inserting, removing and trimming rows or columns shifts or clears these flags so
    ''' they stay on the positions they describe.
    ''' </summary>
    Public Class Grid
        ''' <summary>
        ''' Owning RaltaLia; every size change here also calls into its focus, sorting, drawing and
        ''' attribute stores through this reference.
        ''' </summary>
        Private CKG As RaltaLia
        ''' <summary>
        ''' Helper taken from the owner; used here to pack a row, column and CellKind into one Long
        ''' key, unpack it, test it against a range, and find the next or previous visible row or
        ''' column.
        ''' </summary>
        Private CkgKsFunc As ZenneRen

        Friend AppearanceA As GridFrameAppearance
        Private FrameTopStyleA As GridFrameStyle
        Private FrameLeftStyleA As GridFrameStyle
        Private FrameRightStyleA As GridFrameStyle
        Private FrameBottomStyleA As GridFrameStyle
        Private FrameAllStyleA As GridFrameStyle
        ''' <summary>
        ''' Cell key to bit mask; only CellKind.Cell keys are stored here, because EditBitFLG sends
        ''' every other kind to DictionaryRC. A key with no remaining bits is removed, so Count is
        ''' the number of cells that have at least one stored attribute.
        ''' </summary>
        Private DictionaryA As New Dictionary(Of Long, Long)
        ''' <summary>
        ''' Row or column key to bit mask, kept apart from DictionaryA so row and column flags can
        ''' be shifted and trimmed without scanning every cell entry.
        ''' </summary>
        Private DictionaryRC As New Dictionary(Of Long, Long)

        ''' <summary>
        ''' A new grid starts with three rows and three columns and no frozen lines.
        ''' </summary>
        Private RowsA As Integer = 3
        Private ColsA As Integer = 3
        Private FixedRowsA As Integer = 0
        Private FixedColsA As Integer = 0

        ''' <summary>
        ''' Index of the first scrollable row and column shown; the setters keep them at or above
        ''' the frozen counts.
        ''' </summary>
        Private TopRowA As Integer = 0
        Private LeftColA As Integer = 0

        Friend EnabledVScroll As Boolean
        Friend EnabledHScroll As Boolean
        Friend WallPaperA As Image = Nothing
        Friend WallPaperMethodA As WallPaperPositions

        ''' <summary>
        ''' When True, changing FixedRows or FixedCols also paints the frozen lines with a fixed
        ''' back color and gradient.
        ''' </summary>
        Private FixedLineBackColorAutoSetA As Boolean = True

        ''' <summary>
        ''' Both rectangles are read from the owner's drawing data, so they reflect the last layout
        ''' pass rather than being computed here.
        ''' </summary>
        Public ReadOnly Property AreaRect As Rectangle
            Get
                Return CKG.DrawingA.DAT_GridFlameStyle.AreaRect
            End Get
        End Property

        Public ReadOnly Property AreaRectWithOutScrollBar As Rectangle
            Get
                Return CKG.DrawingA.DAT_GridFlameStyle.AreaRect2
            End Get
        End Property

        Public Property FixedLineBackColorAutoSet As Boolean
            Get
                Return FixedLineBackColorAutoSetA
            End Get
            Set(value As Boolean)
                FixedLineBackColorAutoSetA = value
            End Set
        End Property

        Public Property BackColor As Color
            Get
                Return CKG.BackColor
            End Get
            Set(value As Color)
                CKG.BackColor = value
            End Set
        End Property

        Public Property WallPaperPosition As WallPaperPositions
            Get
                Return WallPaperMethodA
            End Get
            Set(value As WallPaperPositions)
                WallPaperMethodA = value
            End Set
        End Property

        Public Property WallPaper As Image
            Get
                Return WallPaperA
            End Get
            Set(value As Image)
                WallPaperA = value
            End Set
        End Property

        Public Property VScrollBarEnabled As Boolean
            Get
                Return EnabledVScroll
            End Get
            Set(value As Boolean)
                EnabledVScroll = value
            End Set
        End Property

        Public Property HScrollBarEnabled As Boolean
            Get
                Return EnabledHScroll
            End Get
            Set(value As Boolean)
                EnabledHScroll = value
            End Set
        End Property

        ''' <summary>
        ''' Scroll bar sizes are stored on the owner's scroll bar controls themselves, not in this
        ''' class.
        ''' </summary>
        Public Property HScrollBarHeight As Integer
            Get
                Return CKG.HScrollBar1.Height
            End Get
            Set(value As Integer)
                CKG.HScrollBar1.Height = value
            End Set
        End Property

        Public Property VScrollBarWidth As Integer
            Get
                Return CKG.VScrollBar1.Width
            End Get
            Set(value As Integer)
                CKG.VScrollBar1.Width = value
            End Set
        End Property

        Public Property FixedRows As Integer
            Get
                Return FixedRowsA
            End Get
            Set(value As Integer)
                ' The frozen count may equal Rows, which freezes every row, but may not go past it
                ' or below zero.
                If value > Rows Or value < 0 Then
                    Throw New ArgumentException(CKG.ResMan.GetString("Err003"))
                End If

                ' A merged cell inside the new frozen block may not reach past its last row. For
                ' example, with value 2, a cell at row 1 with MergeDown 1 ends at row 2 (2 >= 2),
                ' so the setter throws and names that cell.
                If ColsA > 0 Then
                    For CountR As Integer = 0 To value - 1
                        For CountC As Integer = 0 To ColsA - 1
                            Dim MergeInfoS As MergeInfo = CKG.DicMerge.GetValue(CountR, CountC)
                            If MergeInfoS.IsMerge Then
                                If CountR + MergeInfoS.MergeDown >= value Then
                                    Throw New ArgumentException(CKG.ResMan.GetString("Err004") & " R" & CountR.ToString & "C" & CountC.ToString)
                                End If
                            End If
                        Next
                    Next
                End If


                ' The count is stored only after the merge check passes, so a rejected value
                ' leaves the old frozen rows in place.
                FixedRowsA = value
                ' Automatic coloring only tints rows; shrinking FixedRows does not reset the color
                ' of rows that are no longer frozen.
                If FixedRowsA > 0 AndAlso FixedLineBackColorAutoSetA Then
                    ' Tints every column of rows 0 to FixedRowsA - 1, then gives the last frozen
                    ' row a bottom gradient as its edge.
                    CKG(0, FixedRowsA - 1).BackColor = Color.FromArgb(247, 248, 250)
                    CKG(FixedRowsA - 1).BackColorGradient = BackColorGradient.Bottom
                    If FixedColsA > 0 Then
                        ' The corner block where frozen rows and frozen columns meet gets no
                        ' gradient, so it does not keep the row gradient.
                        CKG.Cell(0, 0, FixedRowsA - 1, FixedColsA - 1).BackColorGradient = BackColorGradient.None
                    End If
                End If
                ' Focus is cleared because the focused cell may now sit inside the frozen area.
                CKG.FocusingA.SetNoFocus()
                ' Pushes the scroll origin below the new frozen block. The TopRow setter raises
                ' the value to FixedRowsA anyway, and it also raises the change event.
                If TopRow < FixedRowsA Then
                    TopRow = FixedRowsA
                End If
                ' Any remembered sort is dropped after the frozen rows change.
                CKG.Sorting.LastSortClear()

                ' Marks the vertical scroll data stale so drawing rebuilds it on the next pass.
                CKG.DrawingA.ScrollIndexA.UpdatedVScrollData = True
            End Set
        End Property

        Public Property FixedCols As Integer
            Get
                Return FixedColsA
            End Get
            Set(value As Integer)
                ' Column version of FixedRows: same range check, merge check, coloring, focus
                ' reset and scroll update, applied across columns with MergeRight.
                If value > Cols Or value < 0 Then
                    Throw New ArgumentException(CKG.ResMan.GetString("Err005"))
                End If

                If RowsA > 0 Then
                    For CountC As Integer = 0 To value - 1
                        For CountR As Integer = 0 To RowsA - 1
                            Dim MergeInfoS As MergeInfo = CKG.DicMerge.GetValue(CountR, CountC)
                            If MergeInfoS.IsMerge Then
                                ' For example, with value 3, a cell at column 2 with MergeRight 2
                                ' ends at column 4 (4 >= 3), so it would straddle the frozen edge
                                ' and the setter throws.
                                If CountC + MergeInfoS.MergeRight >= value Then
                                    Throw New ArgumentException(CKG.ResMan.GetString("Err006") & " R" & CountR.ToString & "C" & CountC.ToString)
                                End If
                            End If
                        Next
                    Next
                End If


                FixedColsA = value
                If FixedColsA > 0 AndAlso FixedLineBackColorAutoSetA Then
                    CKG.Col(0, FixedColsA - 1).BackColor = Color.FromArgb(247, 248, 250)
                    ' The last frozen column gets a right-side gradient, the column version of the
                    ' bottom gradient on the last frozen row.
                    CKG.Col(FixedColsA - 1).BackColorGradient = BackColorGradient.Right
                    If FixedRowsA > 0 Then
                        CKG.Cell(0, 0, FixedRowsA - 1, FixedColsA - 1).BackColorGradient = BackColorGradient.None
                    End If
                End If
                ' Clears focus and moves LeftCol out of the frozen area, as FixedRows does for
                ' TopRow.
                CKG.FocusingA.SetNoFocus()
                If LeftCol < FixedColsA Then
                    LeftCol = FixedColsA
                End If
                CKG.Sorting.LastSortClear()

                ' Only horizontal scroll data is marked stale, because only column layout changed.
                CKG.DrawingA.ScrollIndexA.UpdatedHScrollData = True
            End Set
        End Property

        Public Property TopRow As Integer
            Get
                Return TopRowA
            End Get
            Set(value As Integer)
                ' The event arguments carry both the old and the new origin. The column fields are
                ' copied unchanged so a handler sees a complete position even though only the row
                ' moves.
                Dim EventArgsS As New CellEventArgs()
                EventArgsS.LastRowA = TopRowA
                EventArgsS.LastColA = LeftColA
                EventArgsS.NewColA = LeftColA

                ' Past the end, the value is clamped to the last row (but not into the frozen
                ' area), and if that row is hidden, PreviousVisibleRow searches backward. Within
                ' range, the value is raised to FixedRowsA, and NextVisibleRow searches forward
                ' from a hidden row. If the row found is still not visible, TopRowA keeps its old
                ' value.
                If value >= RowsA Then
                    value = RowsA - 1
                    If value < FixedRowsA Then
                        value = FixedRowsA
                    End If
                    If CKG.DicVisible.GetValue(value, -1, CellKind.Row) Then
                        TopRowA = value
                    Else
                        value = CkgKsFunc.PreviousVisibleRow(value)
                        If CKG.DicVisible.GetValue(value, -1, CellKind.Row) Then
                            TopRowA = value
                        End If
                    End If
                    EventArgsS.NewRowA = TopRowA
                    ' The handler runs only when the stored row really changed; a clamp that lands
                    ' on the current TopRowA raises nothing.
                    If EventArgsS.NewRow <> EventArgsS.LastRow Then
                        CKG.OnTopRowLeftColChange(Me, EventArgsS)
                    End If
                Else
                    If value < FixedRowsA Then
                        value = FixedRowsA
                    End If
                    If CKG.DicVisible.GetValue(value, -1, CellKind.Row) Then
                        TopRowA = value
                    Else
                        value = CkgKsFunc.NextVisibleRow(value)
                        If CKG.DicVisible.GetValue(value, -1, CellKind.Row) Then
                            TopRowA = value
                        End If
                    End If
                    EventArgsS.NewRowA = TopRowA
                    If EventArgsS.NewRow <> EventArgsS.LastRow Then
                        CKG.OnTopRowLeftColChange(Me, EventArgsS)
                    End If
                End If
            End Set
        End Property

        Public Property LeftCol As Integer
            Get
                Return LeftColA
            End Get
            Set(value As Integer)
                ' Mirror of TopRow: the row fields are fixed at TopRowA and only the column fields
                ' carry the change.
                Dim EventArgsS As New CellEventArgs()
                EventArgsS.LastRowA = TopRowA
                EventArgsS.LastColA = LeftColA
                EventArgsS.NewRowA = TopRowA

                ' Same clamping and visibility search as TopRow, for columns, using
                ' PreviousVisibleCol and NextVisibleCol.
                If value >= ColsA Then
                    value = ColsA - 1
                    If value < FixedColsA Then
                        value = FixedColsA
                    End If
                    If CKG.DicVisible.GetValue(-1, value, CellKind.Column) Then
                        LeftColA = value
                    Else
                        value = CkgKsFunc.PreviousVisibleCol(value)
                        If CKG.DicVisible.GetValue(-1, value, CellKind.Column) Then
                            LeftColA = value
                        End If
                    End If
                    EventArgsS.NewColA = LeftColA
                    ' The change event is raised only when the stored column differs from the
                    ' previous one.
                    If EventArgsS.NewCol <> EventArgsS.LastCol Then
                        CKG.OnTopRowLeftColChange(Me, EventArgsS)
                    End If
                Else
                    If value < FixedColsA Then
                        value = FixedColsA
                    End If
                    If CKG.DicVisible.GetValue(-1, value, CellKind.Column) Then
                        LeftColA = value
                    Else
                        value = CkgKsFunc.NextVisibleCol(value)
                        If CKG.DicVisible.GetValue(-1, value, CellKind.Column) Then
                            LeftColA = value
                        End If
                    End If
                    EventArgsS.NewColA = LeftColA
                    If EventArgsS.NewCol <> EventArgsS.LastCol Then
                        CKG.OnTopRowLeftColChange(Me, EventArgsS)
                    End If
                End If
            End Set
        End Property

        Public Property Rows As Integer
            Get
                Return RowsA
            End Get
            Set(value As Integer)
                ' Accepts 0 to 1000000000 rows. Zero is allowed, and then the trim below removes
                ' every row flag.
                If value > 1000000000 Or value < 0 Then
                    Throw New ArgumentException(CKG.ResMan.GetString("Err001"))
                End If

                ' The old count is kept so DeleteRows knows which trailing rows have disappeared
                ' and whether MakeData must run.
                Dim LastRowCounts As Integer = RowsA

                ' Focus is cleared before the count changes, so no focus remains on a row that is
                ' about to vanish.
                CKG.FocusingA.SetNoFocus()
                ' RowsA is updated first so that the FixedRows setter below checks against the new
                ' count when it clamps.
                RowsA = value

                ' Clears flags, attribute entries and values for rows newRowCounts to
                ' lastRowCounts - 1; when the grid grows this returns at once.
                DeleteRows(RowsA, LastRowCounts)

                ' Shrinking below the frozen count lowers FixedRows through its setter, which runs
                ' the merge check and coloring again.
                If FixedRows > RowsA Then
                    FixedRows = RowsA
                End If
                ' Keeps the scroll origin on an existing row. For example, shrinking from 50 to 10
                ' rows with TopRow 30 sets TopRow to 9, and the setter then looks for a visible
                ' row.
                If TopRow > RowsA - 1 Then
                    TopRow = RowsA - 1
                End If
                ' Drawing data is rebuilt only on a shrink; growing leaves it alone.
                If LastRowCounts > RowsA Then
                    CKG.DrawingA.MakeData()
                End If
                ' Any remembered sort is dropped and vertical scroll data marked stale after every
                ' count change, whether it grew or shrank.
                CKG.Sorting.LastSortClear()

                CKG.DrawingA.ScrollIndexA.UpdatedVScrollData = True
            End Set
        End Property

        Public Property Cols As Integer
            Get
                Return ColsA
            End Get
            Set(value As Integer)
                ' Column version of Rows: same 0 to 1000000000 range, with ColsA set before
                ' DeleteCols trims the columns from the new count up to the old one.
                If value > 1000000000 Or value < 0 Then
                    Throw New ArgumentException(CKG.ResMan.GetString("Err002"))
                End If

                Dim LastColCounts As Integer = ColsA

                CKG.FocusingA.SetNoFocus()
                ColsA = value
                DeleteCols(ColsA, LastColCounts)
                ' Lowers FixedCols and LeftCol through their setters when they fall outside the
                ' smaller grid.
                If FixedCols > ColsA Then
                    FixedCols = ColsA
                End If
                If LeftCol > ColsA - 1 Then
                    LeftCol = ColsA - 1
                End If
                ' As with rows, drawing data is rebuilt only when columns were removed.
                If LastColCounts > ColsA Then
                    CKG.DrawingA.MakeData()
                End If

                CKG.Sorting.LastSortClear()

                CKG.DrawingA.ScrollIndexA.UpdatedHScrollData = True
            End Set
        End Property

        ''' <summary>
        ''' Removes every trace of the trailing rows newRowCounts to lastRowCounts - 1. For each
        ''' flagged cell and row key in that block it deletes the store entries through Delete,
        ''' drops the flag, and finally clears cell values by range.
        ''' </summary>
        Private Sub DeleteRows(ByVal newRowCounts As Integer, ByVal lastRowCounts As Integer)
            Dim IndexS As Long
            Dim KeyS As Long
            Dim IndexArr() As Long
            Dim KeyA As Integer
            ' Nothing to trim when the grid grew or kept its size.
            If newRowCounts >= lastRowCounts Then
                Exit Sub
            End If

            Try
                ' Picks the cheaper walk. If flagged cells times DeleteRatio exceed the removed
                ' cell count, each removed position is probed directly. Otherwise every flagged
                ' key is scanned and tested against the removed block. For example, removing 2
                ' rows of 5 columns gives 10 cells, and with 100 flags and a ratio of 1 the 10
                ' positions are probed.
                If DictionaryA.Count * CKG.DeleteRatio > (lastRowCounts - newRowCounts) * ColsA Then
                    For CountR As Integer = newRowCounts To lastRowCounts - 1
                        For CountC As Integer = 0 To ColsA - 1
                            KeyS = CkgKsFunc.KeyInt64(CountR, CountC, CellKind.Cell)
                            If DictionaryA.TryGetValue(KeyS, IndexS) Then
                                Delete(KeyS, IndexS)
                                DictionaryA.Remove(KeyS)
                            End If
                        Next
                    Next
                Else
                    ' Keys are copied to an array first because removing entries while enumerating
                    ' the dictionary's own Keys collection would throw.
                    ReDim IndexArr(DictionaryA.Keys.Count - 1)
                    DictionaryA.Keys.CopyTo(IndexArr, 0)

                    For KeyA = 0 To IndexArr.GetUpperBound(0)
                        ' Tests whether the key is a Cell key inside rows newRowCounts to
                        ' lastRowCounts - 1, across all ColsA columns.
                        If CkgKsFunc.IsInKeyInt64(IndexArr(KeyA), newRowCounts, 0, lastRowCounts - 1, ColsA - 1, CellKind.Cell, -1, -1) Then
                            Delete(IndexArr(KeyA), DictionaryA(IndexArr(KeyA)))
                            DictionaryA.Remove(IndexArr(KeyA))
                        End If
                    Next
                End If
            Catch ex As Exception
                ' If anything in the chosen path throws, the full key scan runs on whatever
                ' entries are left; keys already removed are simply missing from the new copy.
                ReDim IndexArr(DictionaryA.Keys.Count - 1)
                DictionaryA.Keys.CopyTo(IndexArr, 0)
                For KeyA = 0 To IndexArr.GetUpperBound(0)
                    If CkgKsFunc.IsInKeyInt64(IndexArr(KeyA), newRowCounts, 0, lastRowCounts - 1, ColsA - 1, CellKind.Cell, -1, -1) Then
                        Delete(IndexArr(KeyA), DictionaryA(IndexArr(KeyA)))
                        DictionaryA.Remove(IndexArr(KeyA))
                    End If
                Next
            End Try

            Try
                ' Same choice for row flags, except each removed row costs one key, so the
                ' threshold is the number of removed rows rather than rows times columns.
                If DictionaryRC.Count * CKG.DeleteRatio > lastRowCounts - newRowCounts Then
                    For CountR As Integer = newRowCounts To lastRowCounts - 1
                        KeyS = CkgKsFunc.KeyInt64(CountR, -1, CellKind.Row)
                        If DictionaryRC.TryGetValue(KeyS, IndexS) Then
                            Delete(KeyS, IndexS)
                            DictionaryRC.Remove(KeyS)
                        End If
                    Next


                Else
                    ' Scan path for row flags: only Row keys inside the removed block match, so
                    ' column flags in DictionaryRC are left alone.
                    ReDim IndexArr(DictionaryRC.Keys.Count - 1)
                    DictionaryRC.Keys.CopyTo(IndexArr, 0)
                    For KeyA = 0 To IndexArr.GetUpperBound(0)
                        If CkgKsFunc.IsInKeyInt64(IndexArr(KeyA), newRowCounts, -1, lastRowCounts - 1, -1, CellKind.Row, -1, -1) Then
                            Delete(IndexArr(KeyA), DictionaryRC(IndexArr(KeyA)))
                            DictionaryRC.Remove(IndexArr(KeyA))
                        End If
                    Next
                End If
            Catch ex As Exception
                ReDim IndexArr(DictionaryRC.Keys.Count - 1)
                DictionaryRC.Keys.CopyTo(IndexArr, 0)

                For KeyA = 0 To IndexArr.GetUpperBound(0)
                    If CkgKsFunc.IsInKeyInt64(IndexArr(KeyA), newRowCounts, -1, lastRowCounts - 1, -1, CellKind.Row, -1, -1) Then
                        Delete(IndexArr(KeyA), DictionaryRC(IndexArr(KeyA)))
                        DictionaryRC.Remove(IndexArr(KeyA))
                    End If
                Next
            End Try

            ' Cell values are not tracked by these flags, so they are cleared by rectangle across
            ' all columns of the removed rows.
            CKG.DicValue.Delete(newRowCounts, 0, lastRowCounts - 1, ColsA - 1)
        End Sub

        ''' <summary>
        ''' Column counterpart of DeleteRows: the same two walks and fallback over the trailing
        ''' columns, using RowsA as the height of the removed block.
        ''' </summary>
        Private Sub DeleteCols(ByVal newColCounts As Integer, ByVal lastColCounts As Integer)
            Dim IndexS As Long
            Dim KeyS As Long
            Dim IndexArr() As Long
            Dim KeyA As Integer
            If newColCounts >= lastColCounts Then
                Exit Sub
            End If

            Try


                ' For example, removing 3 columns from 20 rows gives 60 cells; the direct probe is
                ' used only when flagged cells times DeleteRatio exceed 60.
                If DictionaryA.Count * CKG.DeleteRatio > (lastColCounts - newColCounts) * RowsA Then
                    For CountC As Integer = newColCounts To lastColCounts - 1
                        For CountR As Integer = 0 To RowsA - 1
                            KeyS = CkgKsFunc.KeyInt64(CountR, CountC, CellKind.Cell)
                            If DictionaryA.TryGetValue(KeyS, IndexS) Then
                                Delete(KeyS, IndexS)
                                DictionaryA.Remove(KeyS)
                            End If
                        Next
                    Next

                Else
                    ReDim IndexArr(DictionaryA.Keys.Count - 1)
                    DictionaryA.Keys.CopyTo(IndexArr, 0)

                    For KeyA = 0 To IndexArr.GetUpperBound(0)
                        If CkgKsFunc.IsInKeyInt64(IndexArr(KeyA), 0, newColCounts, RowsA - 1, lastColCounts - 1, CellKind.Cell, -1, -1) Then
                            Delete(IndexArr(KeyA), DictionaryA(IndexArr(KeyA)))
                            DictionaryA.Remove(IndexArr(KeyA))
                        End If
                    Next
                End If
            Catch ex As Exception
                ReDim IndexArr(DictionaryA.Keys.Count - 1)
                DictionaryA.Keys.CopyTo(IndexArr, 0)
                For KeyA = 0 To IndexArr.GetUpperBound(0)
                    If CkgKsFunc.IsInKeyInt64(IndexArr(KeyA), 0, newColCounts, RowsA - 1, lastColCounts - 1, CellKind.Cell, -1, -1) Then
                        Delete(IndexArr(KeyA), DictionaryA(IndexArr(KeyA)))
                        DictionaryA.Remove(IndexArr(KeyA))
                    End If
                Next
            End Try

            Try

                ' The column flag threshold is the count of removed columns, one key each.
                If DictionaryRC.Count * CKG.DeleteRatio > lastColCounts - newColCounts Then
                    For CountC As Integer = newColCounts To lastColCounts - 1
                        KeyS = CkgKsFunc.KeyInt64(-1, CountC, CellKind.Column)
                        If DictionaryRC.TryGetValue(KeyS, IndexS) Then
                            Delete(KeyS, IndexS)
                            DictionaryRC.Remove(KeyS)
                        End If
                    Next

                Else
                    ReDim IndexArr(DictionaryRC.Keys.Count - 1)
                    DictionaryRC.Keys.CopyTo(IndexArr, 0)
                    For KeyA = 0 To IndexArr.GetUpperBound(0)
                        If CkgKsFunc.IsInKeyInt64(IndexArr(KeyA), -1, newColCounts, -1, lastColCounts - 1, CellKind.Column, -1, -1) Then
                            Delete(IndexArr(KeyA), DictionaryRC(IndexArr(KeyA)))
                            DictionaryRC.Remove(IndexArr(KeyA))
                        End If
                    Next
                End If
            Catch ex As Exception
                ReDim IndexArr(DictionaryRC.Keys.Count - 1)
                DictionaryRC.Keys.CopyTo(IndexArr, 0)

                For KeyA = 0 To IndexArr.GetUpperBound(0)
                    If CkgKsFunc.IsInKeyInt64(IndexArr(KeyA), -1, newColCounts, -1, lastColCounts - 1, CellKind.Column, -1, -1) Then
                        Delete(IndexArr(KeyA), DictionaryRC(IndexArr(KeyA)))
                        DictionaryRC.Remove(IndexArr(KeyA))
                    End If
                Next
            End Try

            ' Clears cell values in every row of the removed columns.
            CKG.DicValue.Delete(0, newColCounts, RowsA - 1, lastColCounts - 1)
        End Sub

        ''' <summary>
        ''' Removes one position's entries from the attribute stores. Each store exposes its own
        ''' BitFlg mask, and a store is called only when its bit is set in bitFlg, so stores with
        ''' nothing at this key are never touched. The caller removes the flag entry itself.
        ''' </summary>
        Private Sub Delete(ByVal key As Long, ByVal bitFlg As Long)
            If (bitFlg And CKG.DicFrameTopColor.BitFlg) <> 0 Then
                CKG.DicFrameTopColor.DelByDicIndex(key)
            End If
            If (bitFlg And CKG.DicFrameLeftColor.BitFlg) <> 0 Then
                CKG.DicFrameLeftColor.DelByDicIndex(key)
            End If
            If (bitFlg And CKG.DicFrameBottomColor.BitFlg) <> 0 Then
                CKG.DicFrameBottomColor.DelByDicIndex(key)
            End If
            If (bitFlg And CKG.DicFrameRightColor.BitFlg) <> 0 Then
                CKG.DicFrameRightColor.DelByDicIndex(key)
            End If

            If (bitFlg And CKG.DicFrameTopWidth.BitFlg) <> 0 Then
                CKG.DicFrameTopWidth.DelByDicIndex(key)
            End If
            If (bitFlg And CKG.DicFrameLeftWidth.BitFlg) <> 0 Then
                CKG.DicFrameLeftWidth.DelByDicIndex(key)
            End If
            If (bitFlg And CKG.DicFrameBottomWidth.BitFlg) <> 0 Then
                CKG.DicFrameBottomWidth.DelByDicIndex(key)
            End If
            If (bitFlg And CKG.DicFrameRightWidth.BitFlg) <> 0 Then
                CKG.DicFrameRightWidth.DelByDicIndex(key)
            End If

            If (bitFlg And CKG.DicFrameTopCompoundArray.BitFlg) <> 0 Then
                CKG.DicFrameTopCompoundArray.DelByDicIndex(key)
            End If
            If (bitFlg And CKG.DicFrameLeftCompoundArray.BitFlg) <> 0 Then
                CKG.DicFrameLeftCompoundArray.DelByDicIndex(key)
            End If
            If (bitFlg And CKG.DicFrameBottomCompoundArray.BitFlg) <> 0 Then
                CKG.DicFrameBottomCompoundArray.DelByDicIndex(key)
            End If
            If (bitFlg And CKG.DicFrameRightCompoundArray.BitFlg) <> 0 Then
                CKG.DicFrameRightCompoundArray.DelByDicIndex(key)
            End If

            If (bitFlg And CKG.DicBackColor.BitFlg) <> 0 Then
                CKG.DicBackColor.DelByDicIndex(key)
            End If

            If (bitFlg And CKG.DicValComment.BitFlg) <> 0 Then
                CKG.DicValComment.DelByDicIndex(key)
            End If
            If (bitFlg And CKG.DicValExpression.BitFlg) <> 0 Then
                CKG.DicValExpression.DelByDicIndex(key)
            End If
            If (bitFlg And CKG.DicValData.BitFlg) <> 0 Then
                CKG.DicValData.DelByDicIndex(key)
            End If
            If (bitFlg And CKG.DicValIcon.BitFlg) <> 0 Then
                CKG.DicValIcon.DelByDicIndex(key)
            End If
            If (bitFlg And CKG.DicValCellToolTip.BitFlg) <> 0 Then
                CKG.DicValCellToolTip.DelByDicIndex(key)
            End If

            ' Visibility, size, merge and editing stores are cleared the same way as colors and
            ' values, so a removed row or column keeps none of its settings.
            If (bitFlg And CKG.DicVisible.BitFlg) <> 0 Then
                CKG.DicVisible.DelByDicIndex(key)
            End If

            If (bitFlg And CKG.DicHeight.BitFlg) <> 0 Then
                CKG.DicHeight.DelByDicIndex(key)
            End If
            If (bitFlg And CKG.DicWidth.BitFlg) <> 0 Then
                CKG.DicWidth.DelByDicIndex(key)
            End If

            If (bitFlg And CKG.DicAppearance.BitFlg) <> 0 Then
                CKG.DicAppearance.DelByDicIndex(key)
            End If
            If (bitFlg And CKG.DicFont.BitFlg) <> 0 Then
                CKG.DicFont.DelByDicIndex(key)
            End If
            If (bitFlg And CKG.DicBackColorGradient.BitFlg) <> 0 Then
                CKG.DicBackColorGradient.DelByDicIndex(key)
            End If
            If (bitFlg And CKG.DicForeColor.BitFlg) <> 0 Then
                CKG.DicForeColor.DelByDicIndex(key)
            End If
            If (bitFlg And CKG.DicStringFormat.BitFlg) <> 0 Then
                CKG.DicStringFormat.DelByDicIndex(key)
            End If

            If (bitFlg And CKG.DicFormat.BitFlg) <> 0 Then
                CKG.DicFormat.DelByDicIndex(key)
            End If
            If (bitFlg And CKG.DicMerge.BitFlg) <> 0 Then
                CKG.DicMerge.DelByDicIndex(key)
            End If
            If (bitFlg And CKG.DicResizing.BitFlg) <> 0 Then
                CKG.DicResizing.DelByDicIndex(key)
            End If

            If (bitFlg And CKG.DicWallPaper.BitFlg) <> 0 Then
                CKG.DicWallPaper.DelByDicIndex(key)
            End If

            If (bitFlg And CKG.DicCellType.BitFlg) <> 0 Then
                CKG.DicCellType.DelByDicIndex(key)
            End If
            If (bitFlg And CKG.DicComboItem.BitFlg) <> 0 Then
                CKG.DicComboItem.DelByDicIndex(key)
            End If
            If (bitFlg And CKG.DicIconSize.BitFlg) <> 0 Then
                CKG.DicIconSize.DelByDicIndex(key)
            End If

            If (bitFlg And CKG.DicEditable.BitFlg) <> 0 Then
                CKG.DicEditable.DelByDicIndex(key)
            End If
            If (bitFlg And CKG.DicImeMode.BitFlg) <> 0 Then
                CKG.DicImeMode.DelByDicIndex(key)
            End If
            If (bitFlg And CKG.DicMultiLine.BitFlg) <> 0 Then
                CKG.DicMultiLine.DelByDicIndex(key)
            End If
            If (bitFlg And CKG.DicCanFocus.BitFlg) <> 0 Then
                CKG.DicCanFocus.DelByDicIndex(key)
            End If
            If (bitFlg And CKG.DicWallPaperMethod.BitFlg) <> 0 Then
                CKG.DicWallPaperMethod.DelByDicIndex(key)
            End If
        End Sub

        ''' <summary>
        ''' Moves flags when counts rows or columns are inserted at firstIndex. Entries at or after
        ''' firstIndex move counts places further on, so the flags follow the data they describe.
        ''' Only flags move here; the stores' own entries are not touched.
        ''' </summary>
        Friend Sub Add(ByVal firstIndex As Integer, ByVal counts As Integer, ByVal cellTypeA As CellKind)
            Dim KeysA() As Long = Nothing

            Dim IndexDeffer, CRA, ToCrA As Integer
            Dim LastKeyA, NewKeyA As Long
            Dim FlgA As Long
            ' Any kind other than Row or Column is rejected, because a single cell cannot be
            ' inserted.
            Select Case cellTypeA
                Case Infrastructure.CellKind.Row
                    ' Dense case: when flagged cells reach at least the number of cells from
                    ' firstIndex to the end, every position is walked. For example, 10 rows,
                    ' firstIndex 4 and 5 columns give 30 cells; 30 or more flags use this walk,
                    ' and fewer use the sorted-key walk below.
                    If DictionaryA.Count > (Rows - firstIndex) * Cols - 1 Then
                        ' Runs from the last row down so each target row is written before its own
                        ' flags are needed as a source. The flags of row CRA - counts are copied
                        ' into row CRA, and a target is cleared when its source has none.
                        For CRA = Rows - 1 To firstIndex + counts Step -1
                            NewKeyA = CkgKsFunc.KeyInt64(CRA - counts, ToCrA, CellKind.Row)
                            LastKeyA = CkgKsFunc.KeyInt64(CRA, ToCrA, CellKind.Row)
                            If DictionaryRC.TryGetValue(NewKeyA, FlgA) Then
                                DictionaryRC(LastKeyA) = FlgA
                            Else
                                DictionaryRC.Remove(LastKeyA)
                            End If
                            For ToCrA = 0 To Cols - 1
                                NewKeyA = CkgKsFunc.KeyInt64(CRA - counts, ToCrA, CellKind.Cell)
                                LastKeyA = CkgKsFunc.KeyInt64(CRA, ToCrA, CellKind.Cell)
                                If DictionaryA.TryGetValue(NewKeyA, FlgA) Then
                                    DictionaryA(LastKeyA) = FlgA
                                Else
                                    DictionaryA.Remove(LastKeyA)
                                End If
                            Next
                        Next
                        ' The inserted rows take no flags from their old occupants, because those
                        ' flags were copied further down above.
                        For CRA = firstIndex To firstIndex + counts - 1
                            LastKeyA = CkgKsFunc.KeyInt64(CRA, ToCrA, CellKind.Row)
                            DictionaryRC.Remove(LastKeyA)
                            For ToCrA = 0 To Cols - 1
                                LastKeyA = CkgKsFunc.KeyInt64(CRA, ToCrA, CellKind.Cell)
                                DictionaryA.Remove(LastKeyA)
                            Next
                        Next
                    Else
                        ' Sparse case: only the flagged keys are visited, which is cheaper when
                        ' few cells carry attributes.
                        If DictionaryA.Count > 0 Then
                            ReDim KeysA(DictionaryA.Count - 1)
                            DictionaryA.Keys.CopyTo(KeysA, 0)
                            ' The keys are sorted and walked from the largest down. As long as key
                            ' order follows row order, a moved key never lands on a key that has
                            ' not moved yet.
                            Array.Sort(KeysA)

                            For IndexDeffer = KeysA.GetUpperBound(0) To 0 Step -1
                                CkgKsFunc.FromKeyInt64(KeysA(IndexDeffer), CRA, ToCrA)
                                ' Cells before the insertion point stay where they are; each later
                                ' cell is re-keyed counts rows further on and its old key removed.
                                If CRA >= firstIndex Then
                                    DictionaryA(CkgKsFunc.KeyInt64(CRA + counts, ToCrA, CellKind.Cell)) = DictionaryA(KeysA(IndexDeffer))
                                    DictionaryA.Remove(KeysA(IndexDeffer))
                                End If
                            Next
                        End If
                        If DictionaryRC.Count > 0 Then
                            ReDim KeysA(DictionaryRC.Count - 1)
                            DictionaryRC.Keys.CopyTo(KeysA, 0)
                            Array.Sort(KeysA)

                            For IndexDeffer = KeysA.GetUpperBound(0) To 0 Step -1
                                ' The kind returned by FromKeyInt64 keeps row shifts from moving
                                ' column flags that share DictionaryRC.
                                If CkgKsFunc.FromKeyInt64(KeysA(IndexDeffer), CRA, ToCrA) = CellKind.Row Then
                                    If CRA >= firstIndex Then
                                        DictionaryRC(CkgKsFunc.KeyInt64(CRA + counts, ToCrA, CellKind.Row)) = DictionaryRC(KeysA(IndexDeffer))
                                        DictionaryRC.Remove(KeysA(IndexDeffer))
                                    End If
                                End If
                            Next
                        End If

                    End If

                ' Column insert: the same two strategies, shifting column indexes by counts and
                ' keeping row indexes.
                Case Infrastructure.CellKind.Column
                    ' For example, 8 columns, firstIndex 2 and 10 rows give 60 cells; 60 or more
                    ' flags walk every position from the right.
                    If DictionaryA.Count > (Cols - firstIndex) * Rows - 1 Then
                        For ToCrA = Cols - 1 To firstIndex + counts Step -1
                            NewKeyA = CkgKsFunc.KeyInt64(CRA, ToCrA - counts, CellKind.Column)
                            LastKeyA = CkgKsFunc.KeyInt64(CRA, ToCrA, CellKind.Column)
                            If DictionaryRC.TryGetValue(NewKeyA, FlgA) Then
                                DictionaryRC(LastKeyA) = FlgA
                            Else
                                DictionaryRC.Remove(LastKeyA)
                            End If
                            For CRA = 0 To Rows - 1
                                NewKeyA = CkgKsFunc.KeyInt64(CRA, ToCrA - counts, CellKind.Cell)
                                LastKeyA = CkgKsFunc.KeyInt64(CRA, ToCrA, CellKind.Cell)
                                If DictionaryA.TryGetValue(NewKeyA, FlgA) Then
                                    DictionaryA(LastKeyA) = FlgA
                                Else
                                    DictionaryA.Remove(LastKeyA)
                                End If
                            Next
                        Next
                        ' Clears cell and column flags in the newly inserted columns.
                        For ToCrA = firstIndex To firstIndex + counts - 1
                            LastKeyA = CkgKsFunc.KeyInt64(CRA, ToCrA, CellKind.Column)
                            DictionaryRC.Remove(LastKeyA)
                            For CRA = 0 To Rows - 1
                                LastKeyA = CkgKsFunc.KeyInt64(CRA, ToCrA, CellKind.Cell)
                                DictionaryA.Remove(LastKeyA)
                            Next
                        Next
                    Else
                        ' Sparse column case: cells whose column is at or after firstIndex are
                        ' re-keyed counts columns to the right, largest key first.
                        If DictionaryA.Count > 0 Then
                            ReDim KeysA(DictionaryA.Count - 1)
                            DictionaryA.Keys.CopyTo(KeysA, 0)
                            Array.Sort(KeysA)

                            For IndexDeffer = KeysA.GetUpperBound(0) To 0 Step -1
                                CkgKsFunc.FromKeyInt64(KeysA(IndexDeffer), CRA, ToCrA)
                                If ToCrA >= firstIndex Then
                                    DictionaryA(CkgKsFunc.KeyInt64(CRA, ToCrA + counts, CellKind.Cell)) = DictionaryA(KeysA(IndexDeffer))
                                    DictionaryA.Remove(KeysA(IndexDeffer))
                                End If
                            Next
                        End If
                        If DictionaryRC.Count > 0 Then
                            ReDim KeysA(DictionaryRC.Count - 1)
                            DictionaryRC.Keys.CopyTo(KeysA, 0)
                            Array.Sort(KeysA)

                            For IndexDeffer = KeysA.GetUpperBound(0) To 0 Step -1
                                ' Only Column keys move here; row flags keep their keys.
                                If CkgKsFunc.FromKeyInt64(KeysA(IndexDeffer), CRA, ToCrA) = CellKind.Column Then
                                    If ToCrA >= firstIndex Then
                                        DictionaryRC(CkgKsFunc.KeyInt64(CRA, ToCrA + counts, CellKind.Column)) = DictionaryRC(KeysA(IndexDeffer))
                                        DictionaryRC.Remove(KeysA(IndexDeffer))
                                    End If
                                End If
                            Next
                        End If
                    End If
                ' Err029 is raised for any kind other than Row or Column.
                Case Else
                    Throw New InvalidOperationException(CKG.ResMan.GetString("Err029"))
            End Select
            Return
        End Sub

        ''' <summary>
        ''' Moves flags when rows or columns firstIndex to lastIndex are removed, both ends
        ''' included. Later positions close the gap by lastIndex - firstIndex + 1. For example,
        ''' removing rows 2 to 4 moves row 7 to row 4.
        ''' </summary>
        Friend Sub Remove(ByVal firstIndex As Integer, ByVal lastIndex As Integer, ByVal cellTypeA As CellKind)
            Dim KeysA() As Long = Nothing
            Dim IndexDeffer, CRA, ToCrA As Integer
            Dim LastKeyA, NewKeyA As Long
            Dim FlgA As Long
            Select Case cellTypeA
                Case Infrastructure.CellKind.Row


                    ' Dense case: used when flagged cells reach at least the cell count of the
                    ' rows after the removed block. For example, 10 rows, lastIndex 4 and 5
                    ' columns give 25.
                    If DictionaryA.Count > (Rows - lastIndex - 1) * Cols - 1 Then

                        ' Walks upward from the first surviving row. Each source sits below its
                        ' target, so copying in this order reads every source before it can be
                        ' overwritten.
                        For CRA = lastIndex + 1 To Rows - 1
                            LastKeyA = CkgKsFunc.KeyInt64(CRA, ToCrA, CellKind.Row)
                            ' Target is the row index reduced by the size of the removed block.
                            NewKeyA = CkgKsFunc.KeyInt64(CRA - (lastIndex - firstIndex + 1), ToCrA, CellKind.Row)
                            If DictionaryRC.TryGetValue(LastKeyA, FlgA) Then
                                DictionaryRC(NewKeyA) = FlgA
                            Else
                                DictionaryRC.Remove(NewKeyA)
                            End If
                            For ToCrA = 0 To Cols - 1
                                LastKeyA = CkgKsFunc.KeyInt64(CRA, ToCrA, CellKind.Cell)
                                NewKeyA = CkgKsFunc.KeyInt64(CRA - (lastIndex - firstIndex + 1), ToCrA, CellKind.Cell)
                                If DictionaryA.TryGetValue(LastKeyA, FlgA) Then
                                    DictionaryA(NewKeyA) = FlgA
                                Else
                                    DictionaryA.Remove(NewKeyA)
                                End If
                            Next
                        Next
                    Else
                        ' Sparse case: the sorted keys are walked from the smallest up, the
                        ' reverse of Add, because entries move toward lower indexes.
                        If DictionaryA.Count > 0 Then

                            ReDim KeysA(DictionaryA.Count - 1)
                            DictionaryA.Keys.CopyTo(KeysA, 0)
                            Array.Sort(KeysA)

                            ' Keys inside the removed block are dropped, keys after it are
                            ' re-keyed lower, and keys before firstIndex stay.
                            For IndexDeffer = 0 To KeysA.GetUpperBound(0)
                                CkgKsFunc.FromKeyInt64(KeysA(IndexDeffer), CRA, ToCrA)
                                ' Both ends are inclusive, and And here evaluates both
                                ' comparisons.
                                If CRA >= firstIndex And CRA <= lastIndex Then
                                    DictionaryA.Remove(KeysA(IndexDeffer))
                                ElseIf CRA > lastIndex Then
                                    DictionaryA(CkgKsFunc.KeyInt64(CRA - (lastIndex - firstIndex + 1), ToCrA, CellKind.Cell)) = DictionaryA(KeysA(IndexDeffer))
                                    DictionaryA.Remove(KeysA(IndexDeffer))
                                End If
                            Next
                        End If
                        If DictionaryRC.Count > 0 Then

                            ReDim KeysA(DictionaryRC.Count - 1)
                            DictionaryRC.Keys.CopyTo(KeysA, 0)
                            Array.Sort(KeysA)

                            For IndexDeffer = 0 To KeysA.GetUpperBound(0)
                                ' Only Row keys are adjusted; column flags in the same dictionary
                                ' are skipped.
                                If CkgKsFunc.FromKeyInt64(KeysA(IndexDeffer), CRA, ToCrA) = CellKind.Row Then
                                    If CRA >= firstIndex And CRA <= lastIndex Then
                                        DictionaryRC.Remove(KeysA(IndexDeffer))
                                    ElseIf CRA > lastIndex Then
                                        DictionaryRC(CkgKsFunc.KeyInt64(CRA - (lastIndex - firstIndex + 1), ToCrA, CellKind.Row)) = DictionaryRC(KeysA(IndexDeffer))
                                        DictionaryRC.Remove(KeysA(IndexDeffer))
                                    End If
                                End If
                            Next
                        End If
                    End If


                ' Column removal: the same steps applied to column indexes, with row indexes
                ' unchanged.
                Case Infrastructure.CellKind.Column
                    ' The dense test for columns counts from firstIndex rather than from after the
                    ' removed block.
                    If DictionaryA.Count > (Cols - firstIndex) * Rows - 1 Then
                        For ToCrA = lastIndex + 1 To Cols - 1
                            LastKeyA = CkgKsFunc.KeyInt64(CRA, ToCrA, CellKind.Column)
                            NewKeyA = CkgKsFunc.KeyInt64(CRA, ToCrA - (lastIndex - firstIndex + 1), CellKind.Column)
                            If DictionaryRC.TryGetValue(LastKeyA, FlgA) Then
                                DictionaryRC(NewKeyA) = FlgA
                            Else
                                DictionaryRC.Remove(NewKeyA)
                            End If
                            For CRA = 0 To Rows - 1
                                LastKeyA = CkgKsFunc.KeyInt64(CRA, ToCrA, CellKind.Cell)
                                NewKeyA = CkgKsFunc.KeyInt64(CRA, ToCrA - (lastIndex - firstIndex + 1), CellKind.Cell)
                                If DictionaryA.TryGetValue(LastKeyA, FlgA) Then
                                    DictionaryA(NewKeyA) = FlgA
                                Else
                                    DictionaryA.Remove(NewKeyA)
                                End If
                            Next
                        Next
                    Else
                        ' Sparse column case: flags in the removed columns are dropped and later
                        ' columns move left by the size of the block.
                        If DictionaryA.Count > 0 Then

                            ReDim KeysA(DictionaryA.Count - 1)
                            DictionaryA.Keys.CopyTo(KeysA, 0)
                            Array.Sort(KeysA)

                            For IndexDeffer = 0 To KeysA.GetUpperBound(0)
                                CkgKsFunc.FromKeyInt64(KeysA(IndexDeffer), CRA, ToCrA)
                                If ToCrA >= firstIndex And ToCrA <= lastIndex Then
                                    DictionaryA.Remove(KeysA(IndexDeffer))
                                ElseIf ToCrA > lastIndex Then
                                    DictionaryA(CkgKsFunc.KeyInt64(CRA, ToCrA - (lastIndex - firstIndex + 1), CellKind.Cell)) = DictionaryA(KeysA(IndexDeffer))
                                    DictionaryA.Remove(KeysA(IndexDeffer))
                                End If
                            Next
                        End If
                        If DictionaryRC.Count > 0 Then

                            ReDim KeysA(DictionaryRC.Count - 1)
                            DictionaryRC.Keys.CopyTo(KeysA, 0)
                            Array.Sort(KeysA)

                            For IndexDeffer = 0 To KeysA.GetUpperBound(0)
                                If CkgKsFunc.FromKeyInt64(KeysA(IndexDeffer), CRA, ToCrA) = CellKind.Column Then
                                    If ToCrA >= firstIndex And ToCrA <= lastIndex Then
                                        DictionaryRC.Remove(KeysA(IndexDeffer))
                                    ElseIf ToCrA > lastIndex Then
                                        DictionaryRC(CkgKsFunc.KeyInt64(CRA, ToCrA - (lastIndex - firstIndex + 1), CellKind.Column)) = DictionaryRC(KeysA(IndexDeffer))
                                        DictionaryRC.Remove(KeysA(IndexDeffer))
                                    End If
                                End If
                            Next
                        End If
                    End If
                ' Only Row and Column are valid kinds here.
                Case Else
                    Throw New InvalidOperationException(CKG.ResMan.GetString("Err029"))
            End Select

            Return
        End Sub

        ''' <summary>
        ''' Marks that a store now has an entry at keyA: the bit is added to the position's mask,
        ''' creating the entry when the position had none. Cell keys go to DictionaryA and every
        ''' other kind to DictionaryRC.
        ''' </summary>
        Friend Sub EditBitFLG(ByVal keyA As Long, ByVal cellTypeA As CellKind, ByVal bitFLG As Long)
            Dim BitFlagS As Long
            Select Case cellTypeA
                Case CellKind.Cell
                    If DictionaryA.TryGetValue(keyA, BitFlagS) Then
                        ' The bit is added only when it is missing, because adding an existing bit
                        ' with += would carry into a different bit.
                        If (BitFlagS And bitFLG) = 0 Then
                            BitFlagS += bitFLG
                            DictionaryA.Item(keyA) = BitFlagS
                        End If
                    Else
                        ' A first entry for a position starts with just this store's bit.
                        DictionaryA.Add(keyA, bitFLG)
                    End If
                ' Row, Column and any other non-cell kind share DictionaryRC.
                Case Else
                    If DictionaryRC.TryGetValue(keyA, BitFlagS) Then
                        If (BitFlagS And bitFLG) = 0 Then
                            BitFlagS += bitFLG
                            DictionaryRC.Item(keyA) = BitFlagS
                        End If
                    Else
                        DictionaryRC.Add(keyA, bitFLG)
                    End If
            End Select
        End Sub

        ''' <summary>
        ''' Undoes EditBitFLG when a store drops its entry at keyA; the position is removed from the
        ''' dictionary once no bits remain.
        ''' </summary>
        Friend Sub DeleteBitFLG(ByVal keyA As Long, ByVal cellTypeA As CellKind, ByVal bitFLG As Long)
            Dim BitFlagS As Long
            Select Case cellTypeA
                Case CellKind.Cell
                    If DictionaryA.TryGetValue(keyA, BitFlagS) Then
                        ' The bit is subtracted only when it is set, so clearing an absent flag
                        ' leaves the mask unchanged.
                        If (BitFlagS And bitFLG) <> 0 Then
                            BitFlagS -= bitFLG
                            ' Dropping empty masks keeps Count equal to the number of positions
                            ' with data, which the delete and shift heuristics compare against.
                            If BitFlagS <= 0 Then
                                DictionaryA.Remove(keyA)
                            Else
                                DictionaryA.Item(keyA) = BitFlagS
                            End If

                        End If
                    End If

                ' Row and column flags: the key is removed when the mask reaches exactly zero.
                Case Else
                    If DictionaryRC.TryGetValue(keyA, BitFlagS) Then
                        If (BitFlagS And bitFLG) <> 0 Then
                            BitFlagS -= bitFLG
                            If BitFlagS = 0 Then
                                DictionaryRC.Remove(keyA)
                            Else
                                DictionaryRC.Item(keyA) = BitFlagS
                            End If
                        End If
                    End If
            End Select
        End Sub

        ''' <summary>
        ''' The appearance value is stored as given; this class does not check it.
        ''' </summary>
        Public Property Appearance As GridFrameAppearance
            Get
                Return AppearanceA
            End Get
            Set(value As GridFrameAppearance)
                AppearanceA = value
            End Set
        End Property

        ''' <summary>
        ''' Each side style is created once in the constructor and only exposed, so callers change
        ''' the style object rather than replacing it.
        ''' </summary>
        Public ReadOnly Property TopFrameStyle As GridFrameStyle
            Get
                Return FrameTopStyleA
            End Get
        End Property

        Public ReadOnly Property LeftFrameStyle As GridFrameStyle
            Get
                Return FrameLeftStyleA
            End Get
        End Property

        Public ReadOnly Property RightFrameStyle As GridFrameStyle
            Get
                Return FrameRightStyleA
            End Get
        End Property
        Public ReadOnly Property BottomFrameStyle As GridFrameStyle
            Get
                Return FrameBottomStyleA
            End Get
        End Property

        Public ReadOnly Property AllFrameStyle As GridFrameStyle
            Get
                Return FrameAllStyleA
            End Get
        End Property

        ''' <summary>
        ''' Puts every row height into one tab-separated string. Element 0 is the row count and
        ''' element r + 1 is the height of row r, so three rows give the array {3, h0, h1, h2}.
        ''' </summary>
        Public Function GetAllHeight() As String
            ' Rows + 1 elements, because VB array bounds are the upper index.
            Dim valA(Rows) As Object
            valA(0) = Rows
            For CountR As Integer = 0 To Rows - 1
                valA(CountR + 1) = CKG.DicHeight.GetValue(CountR, -1, CellKind.Row)
            Next

            ' SetElement receives the array with a tab separator, which is the same separator
            ' SetAllHeight passes to GetElement to read it back.
            Return CkgKsFunc.SetElement(valA, vbTab)
        End Function

        ''' <summary>
        ''' Same layout for columns: the count first, then one width per column.
        ''' </summary>
        Public Function GetAllWidth() As String
            Dim ValA(Cols) As Object
            ValA(0) = Cols
            For CountC As Integer = 0 To Cols - 1
                ValA(CountC + 1) = CKG.DicWidth.GetValue(-1, CountC, CellKind.Column)
            Next

            Return CkgKsFunc.SetElement(ValA, vbTab)
        End Function

        ''' <summary>
        ''' Reads heights in the GetAllHeight layout. When setRows is True, element 0 first resizes
        ''' the grid through the Rows setter, which can trim rows, flags and values.
        ''' </summary>
        Public Sub SetAllHeight(ByVal parameter As String, ByVal setRows As Boolean)
            Dim ValS As String() = CkgKsFunc.GetElement(parameter, vbTab)
            ' When setRows is False, the current count is kept and element 0 is ignored.
            If setRows Then
                Rows = CInt(ValS(0))
            End If
            ' Element r + 1 goes to row r. A string with fewer heights than rows runs out of
            ' elements, and the error ends the loop.
            For CountR As Integer = 1 To Rows
                Try
                    CKG.DicHeight.Edit(CountR - 1, -1, CellKind.Row, CInt(ValS(CountR)))
                Catch ex As Exception
                    ' The first missing or non-numeric element stops the loop, so earlier rows
                    ' keep the new heights and later rows keep their old ones.
                    Exit For
                End Try
            Next
        End Sub

        ''' <summary>
        ''' Width version of SetAllHeight; setCols decides whether element 0 resizes the grid
        ''' through the Cols setter first.
        ''' </summary>
        Public Sub SetAllWidth(ByVal parameter As String, ByVal setCols As Boolean)
            Dim ValS As String() = CkgKsFunc.GetElement(parameter, vbTab)
            If setCols Then
                Cols = CInt(ValS(0))
            End If
            ' Element c + 1 sets the width of column c, and the loop stops at the first element
            ' that is missing or cannot be read as a number.
            For CountC As Integer = 1 To Cols
                Try
                    CKG.DicWidth.Edit(-1, CountC - 1, CellKind.Column, CInt(ValS(CountC)))
                Catch ex As Exception
                    Exit For
                End Try
            Next
        End Sub

        ''' <summary>
        ''' Stores the owner and its helper before anything else, since every other member reaches
        ''' the owner's stores and scroll bars through these two fields.
        ''' </summary>
        Friend Sub New(ByVal RaltaLiaA As RaltaLia)
            CKG = RaltaLiaA
            CkgKsFunc = RaltaLiaA.ZenneRen
            ' One frame style per side plus one for all sides, each bound to the owner with its
            ' Position.
            FrameTopStyleA = New GridFrameStyle(CKG, Position.Top)
            FrameLeftStyleA = New GridFrameStyle(CKG, Position.Left)
            FrameRightStyleA = New GridFrameStyle(CKG, Position.Right)
            FrameBottomStyleA = New GridFrameStyle(CKG, Position.Bottom)
            FrameAllStyleA = New GridFrameStyle(CKG, Position.All)
        End Sub
    End Class

End Namespace
