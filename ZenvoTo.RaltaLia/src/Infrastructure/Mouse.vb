' Turns raw mouse input on the CKG control into grid actions: cell hit-testing, resize cursors,
' border resizing, drag selection with auto-scroll, wheel scrolling, cell tooltips, scroll-bar
' tips and the right-click menu. GetNewData is the central step: it samples the pointer, buttons
' and modifier keys, maps the point to a display position and a logical cell, notes which border
' of that cell is near and on which side the pointer left the grid area, and then picks the
' cursor. The event handlers call it first and then pass control to the nested SizeAdjusterClass
' for resizing or DragClass for range selection, both of which read the Mouse fields it has just
' filled. A resize can start only if ChangeCursor has already set a split cursor, and a drag only
' while the cursor is the default one, so the cursor chosen on the last sample decides what a left
' press does.
Namespace Infrastructure

    ''' <summary>
    ''' Keeps the latest pointer sample for CKG and exposes it through read-only properties; the
    ''' nested resize and drag helpers read its Friend fields directly, so the sample stays the same
    ''' between a GetNewData call and the helper calls that follow it.
    ''' </summary>
    Public Class Mouse
        ''' <summary>
        ''' Owning control; it gives the pointer conversion, the cursor, the drawing data, the
        ''' focus, timers and popups that every method here works through.
        ''' </summary>
        Private CKG As RaltaLia
        Private ScrollBarTipVisibleA As Boolean
        Private SizeAdjusterTipVisibleA As Boolean
        Private FlgSafeContextMenuStripErrorA As Boolean
        ''' <summary>
        ''' Drag-selection and border-resize helpers, built in the constructor; both keep a back
        ''' reference to this Mouse to read the sampled fields.
        ''' </summary>
        Friend DragA As Mouse.DragClass
        Friend SizeAdjusterA As Mouse.SizeAdjusterClass
        Private ResizingA As ResizingMethods

        Private CanShowCellToolTipA As Boolean
        ''' <summary>
        ''' Number of visible rows moved per wheel event; each step calls NextVisibleRow or
        ''' PreviousVisibleRow once, so hidden rows are skipped rather than counted.
        ''' </summary>
        Friend MouseWheelSpeedA As Integer = 1
        ''' <summary>
        ''' When False, the drag timer tick returns at once, so dragging past the grid edge does not
        ''' scroll.
        ''' </summary>
        Friend ScrollByDragA As Boolean = True

        ''' <summary>
        ''' Last pointer position in client coordinates of CKG, set by GetNewData and used as the
        ''' anchor for the context menu and for resize tips.
        ''' </summary>
        Private PointA As System.Drawing.Point

        Private ButtonsA As System.Windows.Forms.MouseButtons

        Private ModifierKeysA As System.Windows.Forms.Keys

        ' cell range
        Private SourceRowPos As Integer
        ''' <summary>
        ''' SourceRowPos and SourceColPos are the raw display positions under the pointer found by
        ''' the row and column scan, or -1 when the pointer is past the last row or column;
        ''' ChangeCursor and SizeAdjusterClass.Start use them to find which row or column a border
        ''' belongs to.
        ''' </summary>
        Private SourceColPos As Integer

        ''' <summary>
        ''' Display position of the cell under the pointer; for a merged cell it is moved to the
        ''' position PosFromIndex returns, so it can differ from SourceRowPos and SourceColPos.
        ''' </summary>
        Private RowPosA As Integer
        Private ColPosA As Integer
        ''' <summary>
        ''' Logical row and column of the cell under the pointer as stored in the display cell
        ''' array, -1 when there is none; these are the values reported by the Row and Col
        ''' properties and the cell-change event.
        ''' </summary>
        Private RowIndexA As Integer
        Private ColIndexA As Integer
        ''' <summary>
        ''' Which border of the current cell lies within SizeAdjusterA.SpaceA pixels of the pointer,
        ''' or NotFrame; ChangeCursor and SizeAdjusterClass.Start decide resizing from it.
        ''' </summary>
        Private OnFlameLineA As FramePosition
        Private MergeDataA As MergeInfo
        Friend AreaRectA As Rectangle
        ''' <summary>
        ''' Side on which the pointer has left the inner grid area; the drag timer scrolls toward
        ''' that side and Drag.Update ignores samples that are not InRect.
        ''' </summary>
        Private OutOfRangeA As OutOfRangePos


        ''' <summary>
        ''' Switches for the built-in context-menu commands; a False item is still built by
        ''' AddContextMenuItem but is not added to the strip.
        ''' </summary>
        Friend UseContextAddRowA As Boolean = True
        Friend UseContextAddColA As Boolean = True
        Friend UseContextDelRowA As Boolean = True
        Friend UseContextDelColA As Boolean = True
        Friend UseContextAddCommentA As Boolean = True
        Friend UseContextDelCommentA As Boolean = True
        Friend UseContextMenuA As Boolean = True

        Private GridRight As Integer
        Private GridBottom As Integer

        ''' <summary>
        ''' Scratch result of PosFromIndex, used only to read the merged cell's display position.
        ''' </summary>
        Private PositionFromIndexA As ZenvoTo.RaltaLia.Infrastructure.PositionInfo

        ''' <summary>
        ''' Cell reported by the previous mouse move; the cell-change event fires only when the new
        ''' sample differs from it, and both start at 0 as Integer fields do.
        ''' </summary>
        Private LastRowIndexForMouseMove As Integer
        Private LastColIndexForMouseMove As Integer


        ''' <summary>
        ''' Extra host-supplied menu items, appended after the built-in ones every time the menu
        ''' opens; Nothing means none.
        ''' </summary>
        Private ContextMenuItemsA() As ContextMenuItem
        Property ContextMenuItems() As ContextMenuItem()

            Get
                Return ContextMenuItemsA
            End Get
            Set(ByVal Value() As ContextMenuItem)
                ContextMenuItemsA = Value
            End Set
        End Property

        ''' <summary>
        ''' Screen-coordinate overload; it packs the two numbers into a Point and defers to the
        ''' Point overload, which does the conversion.
        ''' </summary>
        Public Sub IndexFromMousePosition(ByVal MousePositionX As Integer, ByVal MousePositionY As Integer, ByRef rowIndex As Integer, ByRef colIndex As Integer)
            Dim MousePosition As Point
            MousePosition.X = MousePositionX
            MousePosition.Y = MousePositionY

            Call IndexFromMousePosition(MousePosition, rowIndex, colIndex)
        End Sub
        ''' <summary>
        ''' Hit-tests a screen point against the cells currently laid out, without touching the
        ''' sampled state; rowIndex and colIndex both come back -1 if the point is below the last
        ''' row or right of the last column.
        ''' </summary>
        Public Sub IndexFromMousePosition(ByVal MousePosition As Point, ByRef rowIndex As Integer, ByRef colIndex As Integer)
            Dim J As Integer, JB As Integer
            Dim I As Integer, IB As Integer

            JB = -1
            IB = -1

            ' The row and column arrays hold client-area locations, so the screen point must be
            ' converted first.
            MousePosition = CKG.PointToClient(MousePosition)

            ' Takes the first row whose LocationPlusSize + 1 is greater than Y: with rows ending
            ' at 20 and 40, Y = 20 gives row 0 while Y = 21 and Y = 25 give row 1, so the pixel
            ' just past a row's end still counts for that row.
            For J = 0 To CKG.DrawingA.DAT_ArrayRow.GetUpperBound(0)
                If CKG.DrawingA.DAT_ArrayRow(J).LocationPlusSize + 1 > MousePosition.Y Then
                    JB = J
                    Exit For
                End If
            Next

            For I = 0 To CKG.DrawingA.DAT_ArrayCol.GetUpperBound(0)
                If CKG.DrawingA.DAT_ArrayCol(I).LocationPlusSize + 1 > MousePosition.X Then
                    IB = I
                    Exit For
                End If
            Next

            ' A miss on either axis clears both outputs so the caller never gets a half-valid
            ' cell.
            If JB = -1 OrElse IB = -1 Then
                rowIndex = -1
                colIndex = -1
            Else

                ' The logical indices come from the cell stored at that display position, not from
                ' the position itself, so scrolled and merged cells report their real row and
                ' column.
                rowIndex = CKG.DrawingA.DAT_ArrayCell(JB, IB).RowIndex
                colIndex = CKG.DrawingA.DAT_ArrayCell(JB, IB).ColIndex

            End If

        End Sub

        ''' <summary>
        ''' Refreshes all sampled state from the live pointer rather than from an event's arguments,
        ''' then sets the cursor; early exits leave some fields from the previous sample, so callers
        ''' read only the ones this run is shown to set.
        ''' </summary>
        Public Sub GetNewData()

            ' Lets pending window messages run before sampling, which can deliver a mouse release
            ' while a press is still being handled; Ckg_MouseDown checks FLGMouseUp afterwards for
            ' that case.
            System.Windows.Forms.Application.DoEvents()

            ' Position, buttons and modifier keys are read at the same moment so that they
            ' describe one state.
            PointA = CKG.PointToClient(System.Windows.Forms.Control.MousePosition)

            ButtonsA = System.Windows.Forms.Control.MouseButtons

            ModifierKeysA = System.Windows.Forms.Control.ModifierKeys

            ' cell range
            SourceRowPos = -1
            ' Both positions restart at -1 so that a failed scan below reads as outside the cells.
            SourceColPos = -1
            Dim J As Integer
            Dim I As Integer



            ' out of range
            If SizeAdjusterA.IsSizeAdjuster = False Then

                ' This test is skipped while a border resize runs, so the resize keeps tracking
                ' the pointer beyond the grid area and SizeAdjusterClass.Draw clamps it there
                ' instead.
                OutOfRangeA = OutOfRangePos.InRect

                Select Case PointA.X
                    Case Is < CKG.DrawingA.DAT_GridFlameStyle.AreaRect2.Left
                        OutOfRangeA = OutOfRangePos.LeftOver
                    Case Is > CKG.DrawingA.DAT_GridFlameStyle.AreaRect2.Right - 1
                        OutOfRangeA = OutOfRangePos.RightOver
                End Select

                ' The vertical test runs after the horizontal one, so a point past a corner, left
                ' of and above the area, ends as TopOver rather than LeftOver.
                Select Case PointA.Y
                    Case Is < CKG.DrawingA.DAT_GridFlameStyle.AreaRect2.Top
                        OutOfRangeA = OutOfRangePos.TopOver
                    Case Is > CKG.DrawingA.DAT_GridFlameStyle.AreaRect2.Bottom - 1
                        OutOfRangeA = OutOfRangePos.BottomOver
                End Select

                ' Outside the area the sample is reduced to no cell, no border and no merge data
                ' with a plain cursor, and nothing else is computed.
                If OutOfRangeA <> OutOfRangePos.InRect Then
                    RowIndexA = -1
                    ColIndexA = -1
                    RowPosA = -1
                    ColPosA = -1
                    CKG.Cursor = System.Windows.Forms.Cursors.Default
                    OnFlameLineA = FramePosition.NotFrame
                    MergeDataA = Nothing
                    Exit Sub
                End If

            End If

            ' Same first-match scan as IndexFromMousePosition, but on the sampled client point and
            ' keeping the display positions.
            For J = 0 To CKG.DrawingA.DAT_ArrayRow.GetUpperBound(0)
                If CKG.DrawingA.DAT_ArrayRow(J).LocationPlusSize + 1 > PointA.Y Then
                    SourceRowPos = J
                    Exit For
                End If
            Next

            For I = 0 To CKG.DrawingA.DAT_ArrayCol.GetUpperBound(0)
                If CKG.DrawingA.DAT_ArrayCol(I).LocationPlusSize + 1 > PointA.X Then
                    SourceColPos = I
                    Exit For
                End If
            Next

            ' Inside the area but past the last row or column; the only thing still handled here
            ' is the thin strip just beyond the last row or column, which can resize it.
            If SourceRowPos = -1 OrElse SourceColPos = -1 Then
                ' out of range
                RowIndexA = -1
                ColIndexA = -1
                RowPosA = -1
                ColPosA = -1

                ' for no show ResizeIcon
                If CKG.DrawingA.PanVisibleA = False _
                                AndAlso SizeAdjusterA.IsSizeAdjuster = False _
                                AndAlso DragA.DragingA = False Then

                    ' The strip tests index the last row and column, so they run only when at
                    ' least one cell exists.
                    If CKG.DrawingA.IsNoCell = False Then

                        ' range of bottom-resizing
                        If CKG.DrawingA.DAT_ArrayRow(CKG.DrawingA.DAT_ArrayRow.GetUpperBound(0)).UserResizing = True _
                                AndAlso CKG.DrawingA.DAT_ArrayRow(CKG.DrawingA.DAT_ArrayRow.GetUpperBound(0)).LocationPlusSize < PointA.Y _
                                AndAlso CKG.DrawingA.DAT_ArrayRow(CKG.DrawingA.DAT_ArrayRow.GetUpperBound(0)).LocationPlusSize + SizeAdjusterA.SpaceA + 1 >= PointA.Y _
                                AndAlso CKG.DrawingA.DAT_ArrayCol(CKG.DrawingA.DAT_ArrayCol.GetUpperBound(0)).LocationPlusSize > PointA.X Then

                            ' Strip below the last row: with that row ending at 200 and SpaceA 3,
                            ' Y from 201 to 204 counts, and X must be left of the last column's
                            ' end; it is marked as the Top border of a missing row, which Start
                            ' maps back to the last row.
                            OnFlameLineA = FramePosition.Top
                            ChangeCursor()
                            Exit Sub

                            ' range of right-resizing
                        ElseIf CKG.DrawingA.DAT_ArrayCol(CKG.DrawingA.DAT_ArrayCol.GetUpperBound(0)).UserResizing = True _
                                AndAlso CKG.DrawingA.DAT_ArrayCol(CKG.DrawingA.DAT_ArrayCol.GetUpperBound(0)).LocationPlusSize < PointA.X _
                                AndAlso CKG.DrawingA.DAT_ArrayCol(CKG.DrawingA.DAT_ArrayCol.GetUpperBound(0)).LocationPlusSize + SizeAdjusterA.SpaceA + 1 >= PointA.X _
                                AndAlso CKG.DrawingA.DAT_ArrayRow(CKG.DrawingA.DAT_ArrayRow.GetUpperBound(0)).LocationPlusSize > PointA.Y Then

                            ' Same idea for the strip right of the last column, marked as the Left
                            ' border of a missing column.
                            OnFlameLineA = FramePosition.Left
                            ChangeCursor()
                            Exit Sub

                        End If

                    End If

                    ' Any other point outside the cells clears the border and merge data and shows
                    ' the default cursor.
                    CKG.Cursor = System.Windows.Forms.Cursors.Default
                    OnFlameLineA = FramePosition.NotFrame
                    MergeDataA = Nothing
                    Exit Sub

                End If

            Else
                ' in range
                Try
                    ' Merge data and logical indices come from the display cell the scan found.
                    MergeDataA = CKG.DrawingA.DAT_ArrayCell(SourceRowPos, SourceColPos).MergeData
                    RowIndexA = CKG.DrawingA.DAT_ArrayCell(SourceRowPos, SourceColPos).RowIndex
                    ColIndexA = CKG.DrawingA.DAT_ArrayCell(SourceRowPos, SourceColPos).ColIndex

                    ' For a merged cell the display position moves to the merged cell's origin so
                    ' that AreaRectA covers the whole merged block and borders are judged on its
                    ' edges.
                    If MergeDataA.IsMerged = True Then
                        PositionFromIndexA = CKG.ZenneRen.PosFromIndex(RowIndexA, ColIndexA)
                        RowPosA = PositionFromIndexA.RowPos
                        ColPosA = PositionFromIndexA.ColPos
                    Else
                        RowPosA = SourceRowPos
                        ColPosA = SourceColPos
                    End If

                    ' AreaRectA is the cell rectangle the border tests, CellRect and the drag
                    ' start and end rectangles use.
                    AreaRectA = CKG.DrawingA.DAT_ArrayCell(RowPosA, ColPosA).AreaRect

                    ' for no show ResizeIcon
                    If CKG.DrawingA.PanVisibleA = False _
                                    AndAlso SizeAdjusterA.IsSizeAdjuster = False _
                                    AndAlso DragA.DragingA = False Then

                        ' in CellTip ranage
                        If CKG.CommentPopUpA.MouseMove = True Then
                            ' While the comment popup's MouseMove reports True, the sample stops
                            ' here and OnFlameLineA and the cursor stay as the last sample left
                            ' them.
                            Exit Sub
                        End If

                    End If

                    ' in range of resizing
                    If AreaRectA.Left + SizeAdjusterA.SpaceA >= PointA.X Then
                        ' Borders are tested in the order Left, Right, Top, Bottom, so in a corner
                        ' a column border wins. Example: AreaRect from 100 to 180 with SpaceA 3
                        ' gives Left for X up to 103 and Right for X from 177.
                        OnFlameLineA = FramePosition.Left
                    ElseIf AreaRectA.Right - SizeAdjusterA.SpaceA <= PointA.X Then
                        OnFlameLineA = FramePosition.Right
                    ElseIf AreaRectA.Top + SizeAdjusterA.SpaceA >= PointA.Y Then
                        OnFlameLineA = FramePosition.Top
                    ElseIf AreaRectA.Bottom - SizeAdjusterA.SpaceA <= PointA.Y Then
                        OnFlameLineA = FramePosition.Bottom
                    Else
                        OnFlameLineA = FramePosition.NotFrame
                    End If

                Catch E As Exception
                    ' Only an IndexOutOfRangeException is absorbed, leaving the fields as far as
                    ' they got; any other exception is raised again.
                    If E.GetType.Name <> "IndexOutOfRangeException" Then
                        Throw E
                    End If
                End Try
            End If

            ' for no show ResizeIcon
            If CKG.DrawingA.PanVisibleA = False Then

                ' While a resize or drag is in progress the cursor is left alone, so the split
                ' cursor chosen at the press stays until release.
                If SizeAdjusterA.IsSizeAdjuster = True Then
                    Exit Sub
                End If

                If DragA.DragingA = True Then
                    Exit Sub
                End If

                ChangeCursor()

            End If

        End Sub

        ''' <summary>
        ''' Chooses the cursor from the Resizing mode, the border in OnFlameLineA and the
        ''' UserResizing flag of the row or column that border would resize; Top and Left borders
        ''' belong to the previous row or column, Bottom and Right to the current one.
        ''' </summary>
        Private Sub ChangeCursor()
            ' Any error, such as looking up the position before 0 for a Top border on the first
            ' row, lands on ErrorCatch and gives the default cursor.
            On Error GoTo ErrorCatch
            ' With resizing off or the comment popup showing, no split cursor is ever shown.
            If ResizingA = ResizingMethods.None _
                                    OrElse CKG.CommentPopUpA.Visible = True Then
                CKG.Cursor = System.Windows.Forms.Cursors.Default
                Exit Sub
            End If
            Select Case ResizingA
                Case ResizingMethods.Both
                    Select Case OnFlameLineA
                        Case FramePosition.Top

                            ' if out of CellArea
                            If SourceRowPos = -1 Then
                                ' SourceRowPos is -1 only in the strip below the last row that
                                ' GetNewData marked as Top, so the row to test is the last one.
                                If CKG.DrawingA.DAT_ArrayRow(CKG.DrawingA.DAT_ArrayRow.GetUpperBound(0)).UserResizing = True Then
                                    CKG.Cursor = System.Windows.Forms.Cursors.HSplit
                                Else
                                    CKG.Cursor = System.Windows.Forms.Cursors.Default
                                End If
                                Exit Select
                            End If

                            ' A Top border resizes the row above the one under the pointer.
                            If CKG.DrawingA.DAT_ArrayRow(SourceRowPos - 1).UserResizing = True Then
                                ' RowPosA is 0 when the cell, or the origin of its merged block,
                                ' starts in the first display row, and that top edge is not
                                ' offered for resizing.
                                If RowPosA > 0 Then
                                    CKG.Cursor = System.Windows.Forms.Cursors.HSplit
                                Else
                                    CKG.Cursor = System.Windows.Forms.Cursors.Default
                                End If
                            Else
                                CKG.Cursor = System.Windows.Forms.Cursors.Default
                            End If

                        Case FramePosition.Bottom
                            ' A Bottom border resizes the row under the pointer itself.
                            If CKG.DrawingA.DAT_ArrayRow(SourceRowPos).UserResizing = True Then
                                CKG.Cursor = System.Windows.Forms.Cursors.HSplit
                            Else
                                CKG.Cursor = System.Windows.Forms.Cursors.Default
                            End If


                        Case FramePosition.Left

                            ' if out of CellArea
                            If SourceColPos = -1 Then
                                ' Same as the Top case for the strip right of the last column.
                                If CKG.DrawingA.DAT_ArrayCol(CKG.DrawingA.DAT_ArrayCol.GetUpperBound(0)).UserResizing = True Then
                                    CKG.Cursor = System.Windows.Forms.Cursors.VSplit
                                Else
                                    CKG.Cursor = System.Windows.Forms.Cursors.Default
                                End If
                                Exit Select
                            End If

                            ' A Left border resizes the column to the left, but not when the cell
                            ' or its merged block starts in display column 0.
                            If CKG.DrawingA.DAT_ArrayCol(SourceColPos - 1).UserResizing = True Then
                                If ColPosA > 0 Then
                                    CKG.Cursor = System.Windows.Forms.Cursors.VSplit
                                Else
                                    CKG.Cursor = System.Windows.Forms.Cursors.Default
                                End If
                            Else
                                CKG.Cursor = System.Windows.Forms.Cursors.Default
                            End If

                        Case FramePosition.Right
                            ' A Right border resizes the column under the pointer.
                            If CKG.DrawingA.DAT_ArrayCol(SourceColPos).UserResizing = True Then
                                CKG.Cursor = System.Windows.Forms.Cursors.VSplit
                            Else
                                CKG.Cursor = System.Windows.Forms.Cursors.Default
                            End If

                        Case Else
                            CKG.Cursor = System.Windows.Forms.Cursors.Default
                    End Select

                ' Rows mode has only the Top and Bottom rules; Left and Right borders fall to the
                ' default cursor.
                Case ResizingMethods.Rows
                    Select Case OnFlameLineA
                        Case FramePosition.Top

                            ' if out of CellArea
                            If SourceRowPos = -1 Then
                                If CKG.DrawingA.DAT_ArrayRow(CKG.DrawingA.DAT_ArrayRow.GetUpperBound(0)).UserResizing = True Then
                                    CKG.Cursor = System.Windows.Forms.Cursors.HSplit
                                Else
                                    CKG.Cursor = System.Windows.Forms.Cursors.Default
                                End If
                                Exit Select
                            End If

                            If CKG.DrawingA.DAT_ArrayRow(SourceRowPos - 1).UserResizing = True Then
                                If RowPosA > 0 Then
                                    CKG.Cursor = System.Windows.Forms.Cursors.HSplit
                                Else
                                    CKG.Cursor = System.Windows.Forms.Cursors.Default
                                End If
                            Else
                                CKG.Cursor = System.Windows.Forms.Cursors.Default
                            End If

                        Case FramePosition.Bottom
                            If CKG.DrawingA.DAT_ArrayRow(SourceRowPos).UserResizing = True Then
                                CKG.Cursor = System.Windows.Forms.Cursors.HSplit
                            Else
                                CKG.Cursor = System.Windows.Forms.Cursors.Default
                            End If

                        Case Else
                            CKG.Cursor = System.Windows.Forms.Cursors.Default
                    End Select

                ' Columns mode has only the Left and Right rules.
                Case ResizingMethods.Columns
                    Select Case OnFlameLineA
                        Case FramePosition.Left
                            ' if out of CellArea
                            If SourceColPos = -1 Then
                                If CKG.DrawingA.DAT_ArrayCol(CKG.DrawingA.DAT_ArrayCol.GetUpperBound(0)).UserResizing = True Then
                                    CKG.Cursor = System.Windows.Forms.Cursors.VSplit
                                Else
                                    CKG.Cursor = System.Windows.Forms.Cursors.Default
                                End If
                                Exit Select
                            End If

                            If CKG.DrawingA.DAT_ArrayCol(SourceColPos - 1).UserResizing = True Then
                                If ColPosA > 0 Then
                                    CKG.Cursor = System.Windows.Forms.Cursors.VSplit
                                Else
                                    CKG.Cursor = System.Windows.Forms.Cursors.Default
                                End If
                            Else
                                CKG.Cursor = System.Windows.Forms.Cursors.Default
                            End If
                        Case FramePosition.Right
                            If CKG.DrawingA.DAT_ArrayCol(SourceColPos).UserResizing = True Then
                                CKG.Cursor = System.Windows.Forms.Cursors.VSplit
                            Else
                                CKG.Cursor = System.Windows.Forms.Cursors.Default
                            End If
                        Case Else
                            CKG.Cursor = System.Windows.Forms.Cursors.Default
                    End Select
            End Select
            Exit Sub
' Reached only through On Error; the cursor falls back to the default.
ErrorCatch:
            CKG.Cursor = System.Windows.Forms.Cursors.Default
        End Sub

        ''' <summary>
        ''' CKG must be set before the helpers are built because the SizeAdjusterClass constructor
        ''' reads CKG.DrawingA.
        ''' </summary>
        Friend Sub New(ByVal RaltaLiaA As RaltaLia)
            CKG = RaltaLiaA
            SizeAdjusterA = New Mouse.SizeAdjusterClass(CKG, Me)
            DragA = New Mouse.DragClass(CKG, Me)
        End Sub

        ''' <summary>
        ''' Samples on every move, updates any resize line or drag end, and raises the cell-change
        ''' event with the tooltip only when the logical cell differs from the last one.
        ''' </summary>
        Friend Sub Ckg_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

            ' With no cells, none of the arrays indexed below are valid.
            If CKG.DrawingA.IsNoCell = True Then
                Exit Sub
            End If

            ' The first move after the context menu was shown is dropped once and the flag is
            ' cleared, so the menu closing does not count as a grid move.
            If FlgSafeContextMenuStripErrorA = True Then
                FlgSafeContextMenuStripErrorA = False
                Exit Sub
            End If

            ' GetNewData must run before SizeAdjusterA.Draw, which reads the fresh PointA; Draw
            ' does nothing unless a resize is active.
            GetNewData()

            SizeAdjusterA.Draw()

            ' Update keeps the last in-area cell as the drag end, so once the pointer leaves the
            ' area only the timer extends the selection.
            If DragA.DragingA = True Then
                DragA.Update()
                If OutOfRangeA <> OutOfRangePos.InRect Then

                    ' Outside the area the timer starts with the drag interval; each tick scrolls
                    ' one visible row or column toward OutOfRangeA.
                    CKG.TimerDrag.Interval = DragA.TimerIntervalA
                    CKG.TimerDrag.Enabled = True

                Else

                    ' Back inside the area the auto-scroll stops and the focus rectangle is reset
                    ' from start to current end cell.
                    CKG.TimerDrag.Enabled = False
                    ' focus data copy
                    CKG.FocusingA.SetFocusByMouse(DragA.StartRowIndexA, DragA.StartColIndexA, DragA.EndRowIndexA, DragA.EndColIndexA)

                End If
            End If

            ' The last cell is updated before the event is raised, so a handler that moves the
            ' pointer or samples again is compared with the new cell.
            If LastRowIndexForMouseMove <> RowIndexA OrElse LastColIndexForMouseMove <> ColIndexA Then

                Dim eA As New CellEventArgs
                eA.LastRowA = LastRowIndexForMouseMove
                eA.LastColA = LastColIndexForMouseMove
                eA.NewRowA = RowIndexA
                eA.NewColA = ColIndexA
                LastRowIndexForMouseMove = RowIndexA
                LastColIndexForMouseMove = ColIndexA
                CKG.OnMouseMoveCell(Me, eA)

                ' The tooltip text is read from the display cell at the merged-adjusted position;
                ' an empty tip, a sample with no cell or tooltips switched off all hide it.
                If CanShowCellToolTipA = True AndAlso _
                    RowPosA > -1 AndAlso ColPosA > -1 Then
                    CKG.CellToolTipA.Text = CKG.DrawingA.DAT_ArrayCell(RowPosA, ColPosA).ToolTip

                    If CKG.CellToolTipA.Text <> "" Then
                        CKG.CellToolTipA.ShowByPos(RowPosA, ColPosA)
                    Else
                        CKG.CellToolTipA.Hide()
                    End If
                Else
                    CKG.CellToolTipA.Hide()
                End If

            End If

        End Sub

        ''' <summary>
        ''' Set by a release and cleared at each press, so Ckg_MouseDown can tell if a release ran
        ''' during its own GetNewData.
        ''' </summary>
        Dim FLGMouseUp As Boolean
        ''' <summary>
        ''' Ends both a resize and a drag; each Finish checks its own state, so calling both is
        ''' harmless when only one, or neither, is active.
        ''' </summary>
        Friend Sub Ckg_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

            If CKG.DrawingA.IsNoCell = True Then
                Exit Sub
            End If

            FLGMouseUp = True

            ' The resize ends first so its AfterCellResize event and redraw happen before the drag
            ' is closed.
            SizeAdjusterA.Finish()
            DragA.Finish()

        End Sub

        ''' <summary>
        ''' A left press on a resizable border starts the resize; anywhere else it starts a drag
        ''' selection and focuses the cell under the pointer. A right press opens the context menu,
        ''' whose commands act on the focused cells, so only while a cell is focused.
        ''' </summary>
        Friend Sub Ckg_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

            If CKG.DrawingA.IsNoCell = True Then
                Exit Sub
            End If

            ' Cleared before GetNewData, whose DoEvents call can run Ckg_MouseUp and set it again.
            FLGMouseUp = False
            ' The press is judged on a fresh sample, and so on the cursor GetNewData just chose.
            GetNewData()

            Select Case e.Button
                Case System.Windows.Forms.MouseButtons.Left
                    ' Start begins a resize only if the cursor is already a split cursor; if it
                    ' does, the press does not also begin a drag or move the focus.
                    SizeAdjusterA.Start()
                    If SizeAdjusterA.IsSizeAdjuster = False Then
                        DragA.Start()
                        ' Focus goes to the logical cell under the pointer, which is -1 and -1
                        ' when the press is outside the cells.
                        CKG.FocusingA.SetFocusByMouse(RowIndexA, ColIndexA)
                    End If
                    ' A release already handled inside GetNewData found nothing to finish.
                    If FLGMouseUp Then Ckg_MouseUp(sender, e)
                Case System.Windows.Forms.MouseButtons.Right
                    If UseContextMenuA AndAlso CKG.FocusingA.IsFocused Then ShowContextMenu()
            End Select

        End Sub

        ''' <summary>
        ''' Builds the context menu from the switched-on commands and the host's ContextMenuItems.
        ''' Each item's Name picks its action in OnContextMenuStrip_Click.
        ''' </summary>
        Private Sub ShowContextMenu()
            ' The menu is rebuilt from scratch on each right press, so switch changes and new
            ' ContextMenuItems apply at once.
            CKG.ContextMenuStrip1.Items.Clear()
            AddContextMenuItem("Adjust", "列幅の自動調整", My.Resources.Resources.AutoAdjust, CKG.FocusingA.Use_AutoAdjustA)
            AddContextMenuItem("Cut", "切り取り", My.Resources.Resources.Cut, CKG.FocusingA.UseKey_Ctrl_XA)
            AddContextMenuItem("Copy", "コピー", My.Resources.Resources.Copy, CKG.FocusingA.UseKey_Ctrl_CA)
            AddContextMenuItem("Paste", "貼り付け", My.Resources.Resources.Paste, CKG.FocusingA.UseKey_Ctrl_VA)
            AddContextMenuItem("AddRow", "行の挿入", My.Resources.Resources.AddRow, UseContextAddRowA)
            AddContextMenuItem("AddCol", "列の挿入", My.Resources.Resources.AddCol, UseContextAddColA)
            AddContextMenuItem("DelRow", "行の削除", My.Resources.Resources.DelRow, UseContextDelRowA)
            AddContextMenuItem("DelCol", "列の削除", My.Resources.Resources.DelCol, UseContextDelColA)
            AddContextMenuItem("Comment", "コメントの編集", My.Resources.Resources.Comment, UseContextAddCommentA)
            AddContextMenuItem("DelComment", "コメントの削除", My.Resources.Resources.DelComment, UseContextDelCommentA)
            ' Host items are always added and keep their own transparent colour; their Name must
            ' differ from the built-in names for the click handler to tell them apart.
            If ContextMenuItemsA IsNot Nothing Then
                For Each Item As ContextMenuItem In ContextMenuItemsA
                    AddContextMenuItem(Item.Name, Item.Text, Item.BitMap, True).ImageTransparentColor = Item.ImageTransparentColor
                Next
            End If
            ' With every command switched off and no host items nothing is shown, and the flag for
            ' the closing move stays unset.
            If CKG.ContextMenuStrip1.Items.Count = 0 Then Exit Sub
            ' PointA is in client coordinates of CKG, which is the control the menu is shown
            ' relative to.
            CKG.ContextMenuStrip1.Show(CKG, PointA)
            ' The menu takes the pointer, and the move that follows its closing is not a grid move.
            FlgSafeContextMenuStripErrorA = True
        End Sub

        ''' <summary>
        ''' Builds a menu item wired to CKG.OnContextMenuStrip_Click and adds it only when use is
        ''' True; the item is returned either way so callers can set more properties on it.
        ''' </summary>
        Private Function AddContextMenuItem(ByVal name As String, ByVal text As String, ByVal image As Image, ByVal use As Boolean) As System.Windows.Forms.ToolStripMenuItem
            Dim Item As New System.Windows.Forms.ToolStripMenuItem(text, image, AddressOf CKG.OnContextMenuStrip_Click)
            Item.Name = name
            If use Then CKG.ContextMenuStrip1.Items.Add(Item)
            Return Item
        End Function

        ''' <summary>
        ''' Scrolls by whole visible rows instead of pixels, then redraws.
        ''' </summary>
        Friend Sub Ckg_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

            If CKG.DrawingA.IsNoCell = True Then
                Exit Sub
            End If

            ' scroll by Wheel
            If CKG.Grid.VScrollBarEnabled = True Then

                ' A hidden vertical bar means nothing to scroll, even when vertical scrolling is
                ' allowed.
                If CKG.VScrollBar1.Visible = False Then
                    Exit Sub
                End If

                Dim TopRow As Integer
                Dim I As Integer

                ' A negative delta, wheel toward the user, moves down; zero or positive moves up.
                ' Example: speed 3 with a negative delta calls NextVisibleRow three times from the
                ' current top row.
                If e.Delta < 0 Then
                    TopRow = CKG.DicGrid.TopRow
                    For I = 1 To MouseWheelSpeedA
                        TopRow = CKG.ZenneRen.NextVisibleRow(TopRow)
                    Next
                Else
                    TopRow = CKG.DicGrid.TopRow
                    For I = 1 To MouseWheelSpeedA
                        TopRow = CKG.ZenneRen.PreviousVisibleRow(TopRow)
                    Next
                End If

                ' TopRow is written once after all steps, so the grid is drawn once per wheel
                ' event.
                CKG.DicGrid.TopRow = TopRow

                CKG.DrawingA.Draw()

            End If

        End Sub
        ''' <summary>
        ''' Auto-scroll for a drag held outside the area: each tick moves one visible row or column
        ''' toward OutOfRangeA, stretches the drag end to the newly shown edge and refocuses, and
        ''' stops the timer at the limit.
        ''' </summary>
        Friend Sub Ckg_TimerDrag_Tick(ByVal sender As Object, ByVal e As System.EventArgs)
            If ScrollByDragA = False Then
                Exit Sub
            End If

            Select Case OutOfRangeA
                Case OutOfRangePos.TopOver
                    If CKG.DicGrid.VScrollBarEnabled = False Then
                        Exit Sub
                    End If
                    ' Scrolling up stops at the first non-fixed row; once TopRow equals FixedRows
                    ' the timer is switched off.
                    If CKG.DicGrid.TopRow > CKG.DicGrid.FixedRows Then

                        CKG.DicGrid.TopRow = CKG.ZenneRen.PreviousVisibleRow(CKG.DicGrid.TopRow)

                        CKG.DrawingA.Draw()
                        ' After scrolling up the new top row is the drag end, so the selection
                        ' grows one row per tick.
                        CKG.MouseA.DragA.EndRowIndexA = CKG.DicGrid.TopRow
                        CKG.FocusingA.SetFocusByMouse(CKG.MouseA.DragA.StartRowIndexA, CKG.MouseA.DragA.StartColIndexA, CKG.MouseA.DragA.EndRowIndexA, CKG.MouseA.DragA.EndColIndexA)

                    Else
                        CKG.TimerDrag.Enabled = False
                    End If
                Case OutOfRangePos.BottomOver
                    If CKG.DicGrid.VScrollBarEnabled = False Then
                        Exit Sub
                    End If
                    ' Scrolling down stops once TopRow reaches the last row index.
                    If CKG.DicGrid.TopRow < CKG.DicGrid.Rows - 1 Then

                        CKG.DicGrid.TopRow = CKG.ZenneRen.NextVisibleRow(CKG.DicGrid.TopRow)

                        CKG.DrawingA.Draw()
                        ' The end row is read after Draw so that BottomRow reflects the scrolled
                        ' layout.
                        CKG.MouseA.DragA.EndRowIndexA = CKG.DrawingA.BottomRow
                        CKG.FocusingA.SetFocusByMouse(CKG.MouseA.DragA.StartRowIndexA, CKG.MouseA.DragA.StartColIndexA, CKG.MouseA.DragA.EndRowIndexA, CKG.MouseA.DragA.EndColIndexA)

                    Else
                        CKG.TimerDrag.Enabled = False
                    End If

                Case OutOfRangePos.LeftOver
                    If CKG.DicGrid.HScrollBarEnabled = False Then
                        Exit Sub
                    End If

                    ' Left scrolling stops at the first non-fixed column; right scrolling takes
                    ' the end column from RightCol after the redraw.
                    If CKG.DicGrid.LeftCol > CKG.DicGrid.FixedCols Then

                        CKG.DicGrid.LeftCol = CKG.ZenneRen.PreviousVisibleCol(CKG.DicGrid.LeftCol)

                        CKG.DrawingA.Draw()
                        CKG.MouseA.DragA.EndColIndexA = CKG.DicGrid.LeftCol
                        CKG.FocusingA.SetFocusByMouse(CKG.MouseA.DragA.StartRowIndexA, CKG.MouseA.DragA.StartColIndexA, CKG.MouseA.DragA.EndRowIndexA, CKG.MouseA.DragA.EndColIndexA)

                    Else
                        CKG.TimerDrag.Enabled = False
                    End If

                Case OutOfRangePos.RightOver
                    If CKG.DicGrid.HScrollBarEnabled = False Then
                        Exit Sub
                    End If
                    If CKG.DicGrid.LeftCol < CKG.DicGrid.Cols - 1 Then

                        CKG.DicGrid.LeftCol = CKG.ZenneRen.NextVisibleCol(CKG.DicGrid.LeftCol)

                        CKG.DrawingA.Draw()
                        CKG.MouseA.DragA.EndColIndexA = CKG.DrawingA.RightCol
                        CKG.FocusingA.SetFocusByMouse(CKG.MouseA.DragA.StartRowIndexA, CKG.MouseA.DragA.StartColIndexA, CKG.MouseA.DragA.EndRowIndexA, CKG.MouseA.DragA.EndColIndexA)

                    Else
                        CKG.TimerDrag.Enabled = False
                    End If

                ' InRect or any other value ends the auto-scroll.
                Case Else
                    CKG.TimerDrag.Enabled = False
            End Select

        End Sub

        ''' <summary>
        ''' When the grid does not redraw while scrolling, the scroll-bar value is turned into a top
        ''' row or left column through ScrollIndexA, and the grid is drawn once as the bar's mouse
        ''' capture changes.
        ''' </summary>
        Friend Sub ScrollBar1_MouseCaptureChanged(ByVal sender As Object, ByVal e As System.EventArgs, ByVal HvForEvents As HV)
            If CKG.DrawWithScrollingA = False Then
                Select Case HvForEvents
                    Case HV.Vertical
                        CKG.TopRow = CKG.DrawingA.ScrollIndexA.Row(CKG.VScrollBar1.Value)
                    Case HV.Horizontal
                        CKG.LeftCol = CKG.DrawingA.ScrollIndexA.Col(CKG.HScrollBar1.Value)
                End Select
                CKG.Draw()
            End If
        End Sub

        ''' <summary>
        ''' Shows a position tip next to the scroll bar as value/maximum. The vertical tip follows
        ''' the pointer's Y beside the vertical bar, 10 pixels left of it; the horizontal tip
        ''' follows X just above the horizontal bar.
        ''' </summary>
        Friend Sub ScrollBar1_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs, ByVal HvForEvents As HV)
            CKG.Cursor = System.Windows.Forms.Cursors.Default
            GetNewData()
            Select Case HvForEvents
                Case HV.Vertical
                    LabelTip.Text = CKG.VScrollBar1.Value.ToString + "/" + CKG.DrawingA.ScrollIndexA.VScrollMaximum.ToString
                    LabelTip.Top = CKG.PointToClient(System.Windows.Forms.Control.MousePosition).Y
                    ' Keeps the vertical tip above the horizontal bar so it is not drawn over it.
                    If LabelTip.Top > (CKG.HScrollBar1.Top - LabelTip.Height) Then
                        LabelTip.Top = CKG.HScrollBar1.Top - LabelTip.Height
                    End If
                    LabelTip.Left = CKG.VScrollBar1.Left - LabelTip.Width - 10
                Case HV.Horizontal
                    LabelTip.Text = CKG.HScrollBar1.Value.ToString + "/" + CKG.DrawingA.ScrollIndexA.HScrollMaximum.ToString
                    LabelTip.Left = CKG.PointToClient(System.Windows.Forms.Control.MousePosition).X
                    ' Keeps the horizontal tip left of the vertical bar.
                    If LabelTip.Left > (CKG.VScrollBar1.Left - LabelTip.Width) Then
                        LabelTip.Left = CKG.VScrollBar1.Left - LabelTip.Width
                    End If
                    LabelTip.Top = CKG.HScrollBar1.Top - LabelTip.Height
            End Select

            ' The tip's text and position are always updated, but it is shown only when
            ' ScrollBarTipVisible is on.
            If ScrollBarTipVisibleA = True Then
                CKG.LabelTip.Show()
            End If
        End Sub

        Friend Sub ScrollBar1_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs)
            ' Hides the tip whatever showed it.
            LabelTip.Hide()
        End Sub

        Public Property ScrollByDrag() As Boolean
            Get
                Return ScrollByDragA
            End Get
            Set(ByVal Value As Boolean)
                ScrollByDragA = Value
            End Set
        End Property
        Public Property ScrollBarTipVisible() As Boolean
            Get
                Return ScrollBarTipVisibleA
            End Get
            Set(ByVal Value As Boolean)
                ScrollBarTipVisibleA = Value
            End Set
        End Property
        Public Property SizeAdjusterTipVisible() As Boolean
            Get
                Return SizeAdjusterTipVisibleA
            End Get
            Set(ByVal Value As Boolean)
                SizeAdjusterTipVisibleA = Value
            End Set
        End Property
        ''' <summary>
        ''' Zero or a negative value makes the wheel loops run no steps, so the wheel only redraws.
        ''' </summary>
        Public Property MouseWheelSpeed() As Integer
            Get
                Return MouseWheelSpeedA
            End Get
            Set(ByVal Value As Integer)
                MouseWheelSpeedA = Value
            End Set
        End Property
        Public Property CanShowCellToolTip() As Boolean
            Get
                Return CanShowCellToolTipA
            End Get
            Set(ByVal Value As Boolean)
                CanShowCellToolTipA = Value
            End Set
        End Property

        Public ReadOnly Property CellToolTip() As CellToolTip
            Get
                CellToolTip = CKG.CellToolTipA
            End Get
        End Property
        Public ReadOnly Property CommentPopUp() As CommentPopUp
            Get
                CommentPopUp = CKG.CommentPopUpA
            End Get
        End Property

        Public ReadOnly Property LabelTip() As System.Windows.Forms.Label
            Get
                LabelTip = CKG.LabelTip
            End Get
        End Property

        Public Property Resizing() As ResizingMethods
            Get
                Return ResizingA
            End Get
            Set(ByVal Value As ResizingMethods)
                ResizingA = Value
            End Set
        End Property

        Public ReadOnly Property OutOfRange() As OutOfRangePos
            Get
                OutOfRange = OutOfRangeA
            End Get
        End Property

        ' Mouse -------------------------------------------------------------------------------

        Public ReadOnly Property CellRect() As System.Drawing.Rectangle
            Get
                CellRect = AreaRectA
            End Get
        End Property

        Public ReadOnly Property Point() As System.Drawing.Point
            Get
                Point = PointA
            End Get
        End Property

        Public ReadOnly Property Buttons() As System.Windows.Forms.MouseButtons
            Get
                Buttons = ButtonsA
            End Get
        End Property

        Public ReadOnly Property ModifierKeys() As System.Windows.Forms.Keys
            Get
                ModifierKeys = ModifierKeysA
            End Get
        End Property

        Public ReadOnly Property Cursor() As System.Windows.Forms.Cursor
            Get
                Cursor = CKG.Cursor
            End Get
        End Property

        Public ReadOnly Property RowPos() As Integer
            Get
                RowPos = RowPosA
            End Get
        End Property

        Public ReadOnly Property ColPos() As Integer
            Get
                ColPos = ColPosA
            End Get
        End Property

        Public ReadOnly Property Row() As Integer
            Get
                Row = RowIndexA
            End Get
        End Property

        Public ReadOnly Property Col() As Integer
            Get
                Col = ColIndexA
            End Get
        End Property

        Public ReadOnly Property OnFlameLine() As FramePosition
            Get
                OnFlameLine = OnFlameLineA
            End Get
        End Property

        ''' <summary>
        ''' Reads the merge data captured by the last GetNewData, which is cleared whenever that
        ''' sample found no cell.
        ''' </summary>
        Public ReadOnly Property MergeOrMerged() As Boolean
            Get
                MergeOrMerged = MergeDataA.IsMergeOrMerged
            End Get
        End Property

        Public ReadOnly Property SizeAdjuster() As Mouse.SizeAdjusterClass
            Get
                SizeAdjuster = SizeAdjusterA
            End Get
        End Property

        Public ReadOnly Property Drag() As Mouse.DragClass
            Get
                Drag = DragA
            End Get
        End Property

        ''' <summary>
        ''' Drives an interactive row or column resize: Start records the border and a copy of the
        ''' layout, Draw resizes while the pointer moves, and Finish ends the resize and raises the
        ''' after event.
        ''' </summary>
        Public Class SizeAdjusterClass

            Private CKG As RaltaLia
            Private CMouse As Mouse
            Private CKGDrawing As Drawing
            ''' <summary>
            ''' Pixel distance from a cell border within which GetNewData reports the border; it
            ''' also sets the width of the strip beyond the last row or column.
            ''' </summary>
            Friend SpaceA As Integer

            ''' <summary>
            ''' A border being resized: its display position, which border it was, and the pointer
            ''' position.
            ''' </summary>
            Private Structure SaCell
                Friend RowPos As Integer
                Friend ColPos As Integer
                Friend OnFlameLine As FramePosition
                Friend MousePoint As Point
            End Structure

            Private LineWidthA As Integer = 1
            Private LineColorA As Color = Color.Black
            Private LineDashStyleA As Drawing2D.DashStyle = Drawing2D.DashStyle.DashDotDot
            ''' <summary>
            ''' Cap on a dragged size as a fraction of the grid area's right edge for columns or its
            ''' height for rows.
            ''' </summary>
            Private MaximumWidthRatioA As Double = 0.9#

            Friend IsSizeAdjuster As Boolean
            Private GraphicA As Graphics
            Private PenA As Pen
            ''' <summary>
            ''' Border and pointer at the moment the resize started; every new size is measured from
            ''' this point and from the copied layout.
            ''' </summary>
            Private WCOriginData As SaCell
            ''' <summary>
            ''' Row or column currently being resized; it moves to an earlier position when the
            ''' pointer is dragged back past the start column's or start row's left or top edge.
            ''' </summary>
            Private ChangedData As SaCell
            Private NewMousePointA As Point
            Private TipData As Integer
            ''' <summary>
            ''' Copy of the row or column layout taken at Start; sizes are recomputed from it on
            ''' every move and hidden rows or columns are restored from it.
            ''' </summary>
            Private DAT_ArrayAC() As Drawing.RCDat
            ''' <summary>
            ''' True redraws the whole grid on each move; False redraws with ReDraw and marks the
            ''' old and new border with dashed lines.
            ''' </summary>
            Private DrawWithResizingA As Boolean
            Private Split As HV
            Private e As ResizeEventArgs
            ''' <summary>
            ''' TempSize is the size being applied; TempSize2 adds up the sizes of rows or columns
            ''' hidden while dragging back.
            ''' </summary>
            Private TempSize As Integer
            Private TempSize2 As Integer
            Private LoopI As Integer
            ''' <summary>
            ''' Makes sure only the first row or column at or past the pointer sets ChangedData.
            ''' </summary>
            Private OneTime As Boolean
            ''' <summary>
            ''' Stops Draw from running again while it is already drawing.
            ''' </summary>
            Private IsSizeAdjusterDrawing As Boolean

            Public Property DrawWithResizing() As Boolean
                Get
                    DrawWithResizing = DrawWithResizingA
                End Get
                Set(ByVal Value As Boolean)
                    DrawWithResizingA = Value
                End Set
            End Property
            ''' <summary>
            ''' Shown as a whole percentage and stored as a fraction: setting 45 stores 0.45 and
            ''' reads back 45; values outside 0 to 100 throw.
            ''' </summary>
            Public Property MaximumWidthRatio() As Integer
                Get
                    MaximumWidthRatio = CInt(MaximumWidthRatioA * 100)
                End Get
                Set(ByVal Value As Integer)
                    If Value > 100 OrElse Value < 0 Then
                        Throw New ArgumentException(CKG.ResMan.GetString("Err009"))
                    End If
                    MaximumWidthRatioA = Value / 100
                End Set
            End Property
            Public Property LineWidth() As Integer
                Get
                    Return LineWidthA
                End Get
                Set(ByVal Value As Integer)
                    LineWidthA = Value
                End Set
            End Property
            Public Property LineColor() As Color
                Get
                    Return LineColorA
                End Get
                Set(ByVal Value As Color)
                    LineColorA = Value
                End Set
            End Property
            Public Property LineDashStyle() As Drawing2D.DashStyle
                Get
                    Return LineDashStyleA
                End Get
                Set(ByVal Value As Drawing2D.DashStyle)
                    LineDashStyleA = Value
                End Set
            End Property
            Public Property Space() As Integer
                Get
                    Return SpaceA
                End Get
                Set(ByVal Value As Integer)
                    SpaceA = Value
                End Set
            End Property

            ''' <summary>
            ''' Starts a resize only when the cursor already shows HSplit or VSplit, so it depends
            ''' on ChangeCursor having run on the current sample.
            ''' </summary>
            Friend Sub Start()
                ' Not when drag

                If IsSizeAdjuster = True Then
                    Exit Sub
                End If
                ' While the floating text box is shown, a press never starts a resize and the
                ' cursor is reset.
                If CKG.KsFloatingTextBox.Visible = True Then
                    CKG.Cursor = Cursors.Default
                    Exit Sub
                End If

                ' HSplit resizes rows and VSplit resizes columns, and the matching layout array is
                ' copied for later restoring.
                If CKG.Cursor = Cursors.HSplit _
                                OrElse CKG.Cursor = Cursors.VSplit Then

                    IsSizeAdjuster = True
                    Select Case CKG.Cursor
                        Case Cursors.HSplit
                            Split = HV.Horizontal
                            DAT_ArrayAC = CType(CKG.DrawingA.DAT_ArrayRow.Clone, Drawing.RCDat())
                        Case Cursors.VSplit
                            Split = HV.Vertical
                            DAT_ArrayAC = CType(CKG.DrawingA.DAT_ArrayCol.Clone, Drawing.RCDat())
                    End Select

                    WCOriginData.OnFlameLine = CMouse.OnFlameLineA
                    WCOriginData.MousePoint = CMouse.PointA
                    ' Top and Left mean the previous row or column, and -1 (the strip beyond the
                    ' last one) means the last row or column; Bottom and Right mean the current
                    ' one.
                    Select Case WCOriginData.OnFlameLine
                        Case FramePosition.Top
                            If CMouse.SourceRowPos = -1 Then
                                WCOriginData.RowPos = CKG.DrawingA.DAT_ArrayRow.GetUpperBound(0)
                            Else
                                WCOriginData.RowPos = CMouse.SourceRowPos - 1
                            End If
                        Case FramePosition.Bottom
                            WCOriginData.RowPos = CMouse.SourceRowPos
                        Case FramePosition.Left
                            If CMouse.SourceColPos = -1 Then
                                WCOriginData.ColPos = CKG.DrawingA.DAT_ArrayCol.GetUpperBound(0)
                            Else
                                WCOriginData.ColPos = CMouse.SourceColPos - 1
                            End If

                        Case FramePosition.Right
                            WCOriginData.ColPos = CMouse.SourceColPos
                    End Select
                    ' Nothing has been hidden yet, so the changed border starts equal to the
                    ' original one.
                    ChangedData = WCOriginData

                    ' The tip sits 16 pixels above and to the right of the pointer, moves below
                    ' when it would leave the top, and moves to the left when it would pass within
                    ' 20 pixels of the area's right edge.
                    CKG.LabelTip.Top = CMouse.PointA.Y - CKG.LabelTip.Height - 16
                    If CKG.LabelTip.Top < 0 Then
                        CKG.LabelTip.Top = CMouse.PointA.Y + 16
                    End If
                    CKG.LabelTip.Left = CMouse.PointA.X + 16
                    If CKG.LabelTip.Left + CKG.LabelTip.Width > CKG.DrawingA.DAT_GridFlameStyle.AreaRect.Right - 20 Then
                        CKG.LabelTip.Left = CMouse.PointA.X - CKG.LabelTip.Width - 16
                    End If

                    ' The event carries the logical row and column and can be cancelled; a cancel
                    ' clears the resize and the split cursor before anything changes.
                    e = New ResizeEventArgs(CKG)
                    CKG.Functions.IndexFromPosition(WCOriginData.RowPos, WCOriginData.ColPos, e.RowA, e.ColA)
                    e.SplitA = Split
                    e.CanCancelA = True
                    e.CancelA = False

                    CKG.OnBeforeCellResize(Me, e)

                    If e.CancelA = True Then
                        IsSizeAdjuster = False
                        CKG.Cursor = Cursors.Default
                        Exit Sub
                    End If

                    Select Case Split
                        Case HV.Vertical
                            CKG.LabelTip.Text = "C" + CKGDrawing.DAT_ArrayCol(WCOriginData.ColPos).Index.ToString _
                                                + " " + CKG.ResMan.GetString("Tip.Width") _
                                                + " : " + CKGDrawing.DAT_ArrayCol(WCOriginData.ColPos).Size.ToString
                        Case HV.Horizontal
                            CKG.LabelTip.Text = "R" + CKGDrawing.DAT_ArrayRow(WCOriginData.RowPos).Index.ToString _
                                                + " " + CKG.ResMan.GetString("Tip.Height") _
                                                + " : " + CKGDrawing.DAT_ArrayRow(WCOriginData.RowPos).Size.ToString
                    End Select
                    If CMouse.SizeAdjusterTipVisibleA = True Then
                        CKG.LabelTip.Show()
                    End If

                End If

            End Sub

            ''' <summary>
            ''' Ends an active resize with a full redraw and raises the after event once; e is
            ''' cleared so that a second call raises nothing.
            ''' </summary>
            Public Sub Finish()
                If IsSizeAdjuster = True Then

                    IsSizeAdjuster = False
                    CKG.LabelTip.Hide()
                    CKGDrawing.Draw()

                    ' e is Nothing when Start was cancelled, so no after event follows a cancelled
                    ' before event.
                    If e IsNot Nothing Then
                        e.CanCancelA = False
                        e.CancelA = False
                        CKG.OnAfterCellResize(Me, e)
                        e = Nothing
                    End If

                End If
            End Sub

            ''' <summary>
            ''' Applies the size the pointer gives and updates the tip on each move, then draws; it
            ''' does nothing unless a resize is active.
            ''' </summary>
            Friend Sub Draw()
                If IsSizeAdjuster = True Then

                    ' Guards against running again while this call is still drawing.
                    If IsSizeAdjusterDrawing = True Then
                        Exit Sub
                    End If
                    IsSizeAdjusterDrawing = True

                    Dim I As Integer
                    NewMousePointA = CMouse.PointA
                    ' Drawiing Pen

                    Select Case Split
                        Case HV.Vertical
                            ' The pointer is clamped to the grid area, since GetNewData does not
                            ' set out-of-range state during a resize.
                            If NewMousePointA.X > CKGDrawing.DAT_GridFlameStyle.AreaRect2.Right - 1 Then
                                NewMousePointA.X = CKGDrawing.DAT_GridFlameStyle.AreaRect2.Right - 1
                            End If
                            If NewMousePointA.X < 0 Then
                                NewMousePointA.X = 0
                            End If
                            ' While the pointer stays at or right of the start column's left edge
                            ' as it was at Start, only that column changes.
                            If DAT_ArrayAC(WCOriginData.ColPos).Location <= NewMousePointA.X Then
                                ' restoration hidden colums
                                If ChangedData.ColPos < WCOriginData.ColPos Then
                                    ' Columns hidden by an earlier drag back to the left get their
                                    ' copied widths again before the start column is resized.
                                    For LoopI = ChangedData.ColPos To WCOriginData.ColPos
                                        CKG.Col(DAT_ArrayAC(LoopI).Index).Width = DAT_ArrayAC(LoopI).Size
                                    Next
                                    ChangedData = WCOriginData
                                End If

                                ' New width is the copied width plus the pointer's travel: width
                                ' 80, start X 300 and pointer at 340 give 120.
                                TempSize = DAT_ArrayAC(WCOriginData.ColPos).Size + NewMousePointA.X - WCOriginData.MousePoint.X
                                ' Capped at the ratio of the area's right edge, e.g. 1000 times
                                ' 0.9 gives at most 900; a negative result becomes 0.
                                If TempSize > CKGDrawing.DAT_GridFlameStyle.AreaRect2.Right * MaximumWidthRatioA Then
                                    TempSize = CInt(CKGDrawing.DAT_GridFlameStyle.AreaRect2.Right * MaximumWidthRatioA)
                                End If
                                If TempSize < 0 Then
                                    TempSize = 0
                                End If
                                CKG.Col(DAT_ArrayAC(WCOriginData.ColPos).Index).Width = TempSize
                                CKG.LabelTip.Text = "C" + DAT_ArrayAC(WCOriginData.ColPos).Index.ToString _
                                                    + " " + CKG.ResMan.GetString("Tip.Width") _
                                                    + " : " + TempSize.ToString

                            Else

                                ' Pointer left of the start column: every column from 0 to the
                                ' start column whose copied left edge is at or past the pointer is
                                ' hidden, and the column just before the first of them becomes the
                                ' one being resized.
                                OneTime = False
                                TempSize2 = 0

                                For LoopI = 0 To WCOriginData.ColPos

                                    If DAT_ArrayAC(LoopI).Location >= NewMousePointA.X Then
                                        If OneTime = False Then
                                            ChangedData.ColPos = LoopI - 1
                                            OneTime = True
                                        End If
                                        TempSize2 = TempSize2 + DAT_ArrayAC(LoopI).Size
                                        CKG.Col(DAT_ArrayAC(LoopI).Index).Width = 0
                                    Else
                                        CKG.Col(DAT_ArrayAC(LoopI).Index).Width = DAT_ArrayAC(LoopI).Size
                                    End If
                                Next

                                If ChangedData.ColPos >= 0 Then

                                    ' Example: columns at 0, 50 and 110 with widths 50, 60 and 80,
                                    ' started at X 190 and dragged to 90: only the third column is
                                    ' hidden, so TempSize2 is 80 and column 1 gets 60 - (190 - 90
                                    ' - 80) = 40, ending at the pointer.
                                    TempSize = DAT_ArrayAC(ChangedData.ColPos).Size - (WCOriginData.MousePoint.X - NewMousePointA.X - TempSize2)

                                    If TempSize < 0 Then
                                        TempSize = 0
                                    End If
                                    CKG.Col(DAT_ArrayAC(ChangedData.ColPos).Index).Width = TempSize
                                    CKG.LabelTip.Text = "C" + DAT_ArrayAC(ChangedData.ColPos).Index.ToString _
                                                         + " " + CKG.ResMan.GetString("Tip.Width") _
                                                         + " : " + TempSize.ToString
                                Else
                                    ' If even column 0 starts at or past the pointer, all the
                                    ' columns in the loop are hidden and the tip shows column 0
                                    ' with width 0.
                                    ChangedData.ColPos = 0
                                    CKG.LabelTip.Text = "C0 " + CKG.ResMan.GetString("Tip.Width") _
                                                         + " : 0"
                                End If
                            End If

                        ' Rows follow the same steps as columns, using Y, the area height and row
                        ' heights.
                        Case HV.Horizontal
                            If NewMousePointA.Y > CKGDrawing.DAT_GridFlameStyle.AreaRect2.Height - 1 Then
                                NewMousePointA.Y = CKGDrawing.DAT_GridFlameStyle.AreaRect2.Height - 1
                            End If
                            If NewMousePointA.Y < 0 Then
                                NewMousePointA.Y = 0
                            End If
                            ' At or below the start row's top edge as it was at Start, only that
                            ' row is resized; above it, earlier rows are hidden and the row before
                            ' them shrinks.
                            If DAT_ArrayAC(WCOriginData.RowPos).Location <= NewMousePointA.Y Then
                                ' restoration hidden rows
                                If ChangedData.RowPos < WCOriginData.RowPos Then
                                    For LoopI = ChangedData.RowPos To WCOriginData.RowPos
                                        CKG.Row(DAT_ArrayAC(LoopI).Index).Height = DAT_ArrayAC(LoopI).Size
                                    Next
                                    ChangedData = WCOriginData
                                End If

                                TempSize = DAT_ArrayAC(WCOriginData.RowPos).Size + NewMousePointA.Y - WCOriginData.MousePoint.Y
                                If TempSize > CKGDrawing.DAT_GridFlameStyle.AreaRect2.Height * MaximumWidthRatioA Then
                                    TempSize = CInt(CKGDrawing.DAT_GridFlameStyle.AreaRect2.Height * MaximumWidthRatioA)
                                End If
                                If TempSize < 0 Then
                                    TempSize = 0
                                End If
                                CKG.Row(DAT_ArrayAC(WCOriginData.RowPos).Index).Height = TempSize
                                CKG.LabelTip.Text = "R" + CKGDrawing.DAT_ArrayRow(WCOriginData.RowPos).Index.ToString _
                                                    + " " + CKG.ResMan.GetString("Tip.Height") _
                                                    + " : " + TempSize.ToString
                            Else

                                OneTime = False
                                TempSize2 = 0

                                For LoopI = 0 To WCOriginData.RowPos

                                    If DAT_ArrayAC(LoopI).Location >= NewMousePointA.Y Then
                                        If OneTime = False Then
                                            ChangedData.RowPos = LoopI - 1
                                            OneTime = True
                                        End If
                                        TempSize2 = TempSize2 + DAT_ArrayAC(LoopI).Size
                                        CKG.Row(DAT_ArrayAC(LoopI).Index).Height = 0
                                    Else
                                        CKG.Row(DAT_ArrayAC(LoopI).Index).Height = DAT_ArrayAC(LoopI).Size
                                    End If
                                Next

                                If ChangedData.RowPos >= 0 Then

                                    ' Same rule as for columns: the row before the hidden ones
                                    ' loses what the pointer travelled beyond the hidden heights.
                                    TempSize = DAT_ArrayAC(ChangedData.RowPos).Size - (WCOriginData.MousePoint.Y - NewMousePointA.Y - TempSize2)

                                    If TempSize < 0 Then
                                        TempSize = 0
                                    End If
                                    CKG.Row(DAT_ArrayAC(ChangedData.RowPos).Index).Height = TempSize
                                    CKG.LabelTip.Text = "R" + DAT_ArrayAC(ChangedData.RowPos).Index.ToString _
                                                        + " " + CKG.ResMan.GetString("Tip.Height") _
                                                        + " : " + TempSize.ToString
                                Else
                                    ChangedData.RowPos = 0
                                    CKG.LabelTip.Text = "R0 " + CKG.ResMan.GetString("Tip.Height") _
                                                         + " : 0"
                                End If
                            End If
                    End Select

                    CKG.LabelTip.Refresh()

                    ' ReDraw followed by the two dashed lines marks the original border and the
                    ' pointer without laying out the grid again.
                    If DrawWithResizingA = True Then
                        CKGDrawing.Draw()
                    Else
                        CKG.DrawingA.ReDraw()
                        ' Drawing Line
                        GraphicA = CKG.CreateGraphics
                        PenA = New Pen(LineColorA, LineWidthA)
                        PenA.DashStyle = LineDashStyleA
                        Select Case Split
                            Case HV.Vertical
                                GraphicA.DrawLine(PenA, NewMousePointA.X, CKG.DrawingA.DAT_GridFlameStyle.AreaRect.Top, NewMousePointA.X, CKG.DrawingA.DAT_GridFlameStyle.AreaRect.Bottom)
                                GraphicA.DrawLine(PenA, WCOriginData.MousePoint.X, CKG.DrawingA.DAT_GridFlameStyle.AreaRect.Top, WCOriginData.MousePoint.X, CKG.DrawingA.DAT_GridFlameStyle.AreaRect.Bottom)

                            Case HV.Horizontal
                                GraphicA.DrawLine(PenA, CKG.DrawingA.DAT_GridFlameStyle.AreaRect.Left, NewMousePointA.Y, CKG.DrawingA.DAT_GridFlameStyle.AreaRect.Right, NewMousePointA.Y)
                                GraphicA.DrawLine(PenA, CKG.DrawingA.DAT_GridFlameStyle.AreaRect.Left, WCOriginData.MousePoint.Y, CKG.DrawingA.DAT_GridFlameStyle.AreaRect.Right, WCOriginData.MousePoint.Y)
                        End Select
                        ' Pen and graphics are made and disposed on every move, so nothing stays
                        ' open between moves.
                        PenA.Dispose()
                        GraphicA.Dispose()
                    End If

                    IsSizeAdjusterDrawing = False

                End If

            End Sub

            ''' <summary>
            ''' Takes the drawing object from CKG once, so the control needs DrawingA set before the
            ''' Mouse is built.
            ''' </summary>
            Friend Sub New(ByVal RaltaLiaA As RaltaLia, ByVal MouseA As Mouse)
                CKG = RaltaLiaA
                CKGDrawing = CKG.DrawingA
                CMouse = MouseA
            End Sub

        End Class

        ''' <summary>
        ''' Records a drag selection: the cell, point, border, merge data and rectangle where it
        ''' began and where it currently ends.
        ''' </summary>
        Public Class DragClass

            Private CKG As RaltaLia
            Private CMouse As Mouse
            Friend DragingA As Boolean
            Friend StartCursorA As Cursor
            Friend StartPointA As Point
            Friend StartRowIndexA As Integer
            Friend StartColIndexA As Integer
            Friend StartOnFlameLineA As FramePosition
            Friend StartMergeDataA As MergeInfo
            Friend StartCellRectA As Rectangle
            Friend EndCursorA As Cursor
            Friend EndPointA As Point
            Friend EndRowIndexA As Integer
            Friend EndColIndexA As Integer
            Friend EndOnFlameLineA As FramePosition
            Friend EndMergeDataA As MergeInfo
            Friend EndCellRectA As Rectangle

            ''' <summary>
            ''' Interval in milliseconds that Ckg_MouseMove gives the auto-scroll timer when the
            ''' pointer leaves the area during a drag.
            ''' </summary>
            Friend TimerIntervalA As Integer

            Public Property TimerInterval() As Integer
                Get
                    Return TimerIntervalA
                End Get
                Set(ByVal Value As Integer)
                    TimerIntervalA = Value
                End Set
            End Property

            Public ReadOnly Property StartPoint() As System.Drawing.Point
                Get
                    Return StartPointA
                End Get
            End Property

            Public ReadOnly Property StartRowIndex() As Integer
                Get
                    Return StartRowIndexA
                End Get
            End Property

            Public ReadOnly Property StartColIndex() As Integer
                Get
                    Return StartColIndexA
                End Get
            End Property

            Public ReadOnly Property StartOnFlameLine() As FramePosition
                Get
                    Return StartOnFlameLineA
                End Get
            End Property

            Public ReadOnly Property StartCellRect() As System.Drawing.Rectangle
                Get
                    Return StartCellRectA
                End Get
            End Property

            Public ReadOnly Property EndRowIndex() As Integer
                Get
                    Return EndRowIndexA
                End Get
            End Property

            Public ReadOnly Property EndColIndex() As Integer
                Get
                    Return EndColIndexA
                End Get
            End Property

            Public ReadOnly Property EndOnFlameLine() As FramePosition
                Get
                    Return EndOnFlameLineA
                End Get
            End Property

            Public ReadOnly Property EndCellRect() As System.Drawing.Rectangle
                Get
                    Return EndCellRectA
                End Get
            End Property

            ''' <summary>
            ''' A drag starts only under the default cursor, so a press that began a resize or that
            ''' falls on a split cursor starts no drag.
            ''' </summary>
            Friend Sub Start()
                ' Only Normal Cursor
                If System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default Then

                    DragingA = True

                    ' The start state is copied from the sample GetNewData made for this press.
                    StartCursorA = CKG.Cursor
                    StartPointA = CMouse.PointA
                    StartRowIndexA = CMouse.RowIndexA
                    StartColIndexA = CMouse.ColIndexA
                    StartOnFlameLineA = CMouse.OnFlameLineA
                    StartMergeDataA = CMouse.MergeDataA
                    StartCellRectA = CMouse.AreaRectA

                    ' The end starts equal to the start, so a press without movement selects a
                    ' single cell.
                    EndCursorA = StartCursorA
                    EndPointA = StartPointA
                    EndRowIndexA = StartRowIndexA
                    EndColIndexA = StartColIndexA
                    EndOnFlameLineA = StartOnFlameLineA
                    EndMergeDataA = StartMergeDataA
                    EndCellRectA = StartCellRectA

                End If

            End Sub
            ''' <summary>
            ''' Moves the end only for a sample inside the area on a real cell, so leaving the area
            ''' or the cells keeps the last valid end.
            ''' </summary>
            Friend Sub Update()

                If DragingA = True AndAlso CMouse.OutOfRangeA = OutOfRangePos.InRect _
                                AndAlso CMouse.RowIndexA <> -1 AndAlso CMouse.ColIndexA <> -1 Then

                    EndCursorA = CKG.Cursor
                    EndPointA = CMouse.PointA
                    EndRowIndexA = CMouse.RowIndexA
                    EndColIndexA = CMouse.ColIndexA
                    EndOnFlameLineA = CMouse.OnFlameLineA
                    EndMergeDataA = CMouse.MergeDataA
                    EndCellRectA = CMouse.AreaRectA

                End If

            End Sub
            ''' <summary>
            ''' Takes one last sample into the end, then stops the drag and its auto-scroll timer.
            ''' </summary>
            Public Sub Finish()

                Update()
                DragingA = False
                CKG.TimerDrag.Enabled = False

            End Sub

            ''' <summary>
            ''' Both references are stored once so Start and Update can read the owning control and
            ''' the sampled Mouse fields.
            ''' </summary>
            Friend Sub New(ByVal RaltaLiaA As RaltaLia, ByVal MouseA As Mouse)
                CKG = RaltaLiaA
                CMouse = MouseA
            End Sub

        End Class

    End Class

End Namespace
