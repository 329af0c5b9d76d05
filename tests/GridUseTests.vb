Imports System.Reflection
Imports ZenvoTo.RaltaLia

''' <summary>
''' The samples' grids used directly, with mouse and key messages raised where the grid takes
''' them (the pointer really moved there, the hidden key box, the editors).
''' </summary>
Public Class GridUseTests
    ''' <summary>
    ''' Shifts the cell's InnerRect by the grid's Left and Top, which puts it in the grid's own
    ''' client coordinates. The mouse arguments and PointToScreen below expect points in that space.
    ''' </summary>
    Private Shared Function Rect(g As RaltaLia, r As Integer, c As Integer) As Rectangle
        Dim rc = g.Cell(r, c).InnerRect
        rc.Offset(-g.Left, -g.Top)
        Return rc
    End Function
    ''' <summary>
    ''' Finds the cell's centre by integer halving: a rectangle at X 60 with width 61 gives X 90.
    ''' </summary>
    Private Shared Function Mid(g As RaltaLia, r As Integer, c As Integer) As Point
        Dim rc = Rect(g, r, c)
        Return New Point(rc.X + rc.Width \ 2, rc.Y + rc.Height \ 2)
    End Function
    ''' <summary>
    ''' Moves the real pointer to the point before raising the handler, so any code that reads
    ''' Cursor.Position sees the same place as the event arguments. The click count is 0 when no
    ''' button is given and 1 otherwise, and the wheel delta is always 0.
    ''' </summary>
    Private Shared Sub Mouse(g As RaltaLia, method As String, p As Point, Optional b As MouseButtons = MouseButtons.None)
        Cursor.Position = g.PointToScreen(p)
        Raise(g, method, New MouseEventArgs(b, If(b = MouseButtons.None, 0, 1), p.X, p.Y, 0))
    End Sub
    ''' <summary>
    ''' Raises a press and then a release at the same point. The button is left unless the caller
    ''' passes another, as the context menu test does with the right button.
    ''' </summary>
    Private Shared Sub Click(g As RaltaLia, p As Point, Optional b As MouseButtons = MouseButtons.Left)
        Mouse(g, "OnMouseDown", p, b)
        Mouse(g, "OnMouseUp", p, b)
    End Sub
    ''' <summary>A key as Windows sends it: KeyDown, the KeyPress of its character if any, KeyUp.</summary>
    Private Shared Sub Key(c As Control, k As Keys, Optional ch As Char = Nothing)
        Raise(c, "OnKeyDown", New KeyEventArgs(k))
        ' A Char left as Nothing is ChrW(0), so keys such as the arrows or PageDown raise no
        ' KeyPress.
        If ch <> Nothing Then Raise(c, "OnKeyPress", New KeyPressEventArgs(ch))
        Raise(c, "OnKeyUp", New KeyEventArgs(k))
    End Sub
    ''' <summary>
    ''' Finds the grid's child control named TextBoxKeyPreview, which is where the tests send keys
    ''' when no editor is open.
    ''' </summary>
    Private Shared Function KeyBox(g As RaltaLia) As Control
        Return g.Controls("TextBoxKeyPreview")
    End Function
    ''' <summary>The control that holds the keyboard focus in c, where the keyboard's keys go.</summary>
    Private Shared Function FocusedIn(c As Control) As Control
        ' Descends through whichever child ContainsFocus until it reaches one that is itself
        ' Focused. If no child holds the focus, c itself is returned.
        For Each x As Control In c.Controls
            If x.ContainsFocus Then Return If(x.Focused, x, FocusedIn(x))
        Next
        Return c
    End Function
    Private Shared Sub Scroll(sb As Control, t As ScrollEventType, Optional v As Integer = 0)
        ' Invokes ScrollBar's protected OnScroll by reflection, so the grid's scroll handling runs
        ' as if the bar were used. v only matters for types such as ThumbTrack; the page types
        ' leave it at 0.
        GetType(ScrollBar).GetMethod("OnScroll", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(sb, {New ScrollEventArgs(t, v)})
    End Sub

    <Fact>
    Public Sub EditingOpensTheCellsEditorAndEnterOrLeavingEndsIt()
        DoubleClickMenuRow(8)
        Dim g = Forms.sample08.RaltaLia1, kp = KeyBox(g), log As New List(Of String)
        Dim ck = g.Focusing.EditerCheckBox, cb = g.Focusing.EditerComboBox
        ' Every handler appends to log, and the assertion that follows checks the exact order in
        ' which the grid raises these events.
        AddHandler g.BeforeCellChange, Sub(s, e) log.Add("Before")
        AddHandler g.AfterCellChange, Sub(s, e) log.Add("After")
        AddHandler g.EnterEditable, Sub(s, e) log.Add("Enter" & e.Row & e.Col)
        AddHandler g.ExitEditable, Sub(s, e) log.Add("Exit " & e.NewValue)
        AddHandler g.ExitedEditable, Sub(s, e) log.Add("Exited")
        ' In sample 08 cell (2, 2) is edited through the check box editor, so the double-click
        ' must show ck.
        Click(g, Mid(g, 2, 2))
        Raise(g, "OnDoubleClick", EventArgs.Empty)
        Assert.True(ck.Visible)
        ck.CheckState = CheckState.Unchecked
        Key(ck, Keys.Return, ChrW(13))
        Assert.Equal("0", g.Cell(2, 2).Value)
        ' Return both commits the value, written as "0" for unchecked, and moves the focus one
        ' column right, from (2, 2) to (2, 3).
        Assert.Equal({2, 3}, {g.Focusing.Row, g.Focusing.Col})
        Assert.False(g.Focusing.Editable)
        ' The click gives Before and After, and the double-click gives Enter22. Return then raises
        ' Before, then Exit with the new value 0, then Exited, and only then After for the move.
        Assert.Equal("Before,After,Enter22,Before,Exit 0,Exited,After", String.Join(",", log))
        ' Typing opens the dropdown with the character typed; clicking another cell ends it.
        Key(kp, Keys.X, "x"c)
        Assert.True(cb.Visible)
        Assert.Equal(ComboBoxStyle.DropDown, cb.DropDownStyle)
        ' Clicking (2, 4) ends the open edit in (2, 3) and writes the typed "x" there.
        Click(g, Mid(g, 2, 4))
        Assert.Equal("x", g.Cell(2, 3).Value)
        ' The dropdown list opens on Space only; leaving the grid ends it.
        Key(kp, Keys.A, "a"c)
        Assert.False(cb.Visible)
        Key(kp, Keys.Space, " "c)
        Assert.Equal(ComboBoxStyle.DropDownList, cb.DropDownStyle)
        ' With the list open, picking item 1 and then raising Leave on the grid writes that item
        ' into (2, 4) and hides the combo box.
        cb.SelectedIndex = 1
        Raise(g, "OnLeave", EventArgs.Empty)
        Assert.False(cb.Visible)
        Assert.Equal(cb.Items(1), g.Cell(2, 4).Value)
        ' The bar cell holds a number drawn as a bar and takes no entry.
        Click(g, Mid(g, 2, 1))
        Raise(g, "OnDoubleClick", EventArgs.Empty)
        ' The focus is on the bar cell (2, 1), so neither the double-click nor the typed 9 may
        ' leave an editor open.
        Key(kp, Keys.D9, "9"c)
        Assert.False(g.Focusing.Editable)
        Forms.sample08.Close()
    End Sub

    <Fact>
    Public Sub AfterAnEditEndsTheKeysReachTheGridAgain()
        ' The keys are sent to FocusedIn(f) rather than to the key box. This checks that the
        ' keyboard focus really comes back to the grid once the editor closes.
        Dim g = NewGrid(6, 4), f = g.FindForm, tb = g.Focusing.EditerTextBox
        g.Draw()
        g.Focusing.SetFocus(1, 1)
        KeyBox(g).Focus()
        ' Both ways of closing an edit are tried. Return commits the text and Escape drops it, and
        ' after either one Down must move the focus and a digit must reopen the editor.
        For Each ender In {(Keys.Return, ChrW(13)), (Keys.Escape, ChrW(27))}
            ' The second pass starts where the first ended, with the editor holding the 5 typed at
            ' the end of the first pass.
            Raise(g, "OnDoubleClick", EventArgs.Empty)
            Assert.True(tb.Focused)
            Key(FocusedIn(f), ender.Item1, ender.Item2)
            Assert.False(tb.Visible)
            ' The row is read after the edit ends, because Return may already have moved the
            ' focus.
            Dim r = g.Focusing.Row
            Key(FocusedIn(f), Keys.Down)
            Assert.Equal(r + 1, g.Focusing.Row)
            Key(FocusedIn(f), Keys.D5, "5"c)
            Assert.Equal("5", tb.Text)
        Next
        f.Close()
    End Sub

    <Fact>
    Public Sub EnterThatCannotMoveEndsTheEditAndTheNextCharacterOpensTheEditor()
        Dim g = NewGrid(6, 4), f = g.FindForm, tb = g.Focusing.EditerTextBox
        g.Draw()
        ' Column 3 is the last of the 4 columns, so Return has no cell to move to on the right.
        g.Focusing.SetFocus(1, 3)
        KeyBox(g).Focus()
        Key(FocusedIn(f), Keys.A, "a"c)
        Key(FocusedIn(f), Keys.Return, ChrW(13))
        ' Even without a move, Return writes "a" into (1, 3) and hides the editor. The next
        ' character, c, then opens a fresh editor holding only "c".
        Assert.Equal({"a", "False"}, {g.Cell(1, 3).Value, tb.Visible.ToString})
        Key(FocusedIn(f), Keys.C, "c"c)
        Assert.Equal("c", tb.Text)
        f.Close()
    End Sub

    <Fact>
    Public Sub APressWhoseReleaseIsHandledFirstFocusesTheCellAndLeavesNoDrag()
        Dim g = NewGrid(6, 4)
        g.Draw()
        ' BeginInvoke queues the release before the press is raised, so it can only run once
        ' messages are processed.
        g.BeginInvoke(Sub() Mouse(g, "OnMouseUp", Mid(g, 1, 1), MouseButtons.Left))
        Mouse(g, "OnMouseDown", Mid(g, 1, 1), MouseButtons.Left)
        ' The move to (3, 2) is made with no button held, so the selection must stay the single
        ' cell (1, 1) and show no trace of a drag.
        Mouse(g, "OnMouseMove", Mid(g, 3, 2))
        Assert.Equal({1, 1, 1, 1}, {g.Focusing.Row1, g.Focusing.Col1, g.Focusing.Row2, g.Focusing.Col2})
        g.FindForm.Close()
    End Sub

    <Fact>
    Public Sub EditorsFollowTheirCellTypeAndTheEventsHandlers()
        Dim g = NewGrid(6, 4), kp = KeyBox(g)
        g.Draw()
        g.Cell(1, 1).CellType = CellTypes.CheckBox
        g.Cell(1, 1).Value = "0"
        g.Focusing.SetFocus(1, 1)
        ' On a check box cell, Space opens the check box editor and toggles "0" to checked.
        Key(kp, Keys.Space, " "c)
        Assert.Equal(CheckState.Checked, g.Focusing.EditerCheckBox.CheckState)
        ' Down on the check box commits the checked state as "-1" and moves the focus down to (2,
        ' 1). The following keys act on that row.
        Key(g.Focusing.EditerCheckBox, Keys.Down)
        Assert.Equal("-1", g.Cell(1, 1).Value)
        ' Escape drops the entry.
        Key(kp, Keys.Q, "q"c)
        ' Escape drops the typed "q", so (2, 1) keeps its empty value.
        Key(g.Focusing.EditerTextBox, Keys.Escape, ChrW(27))
        Assert.False(g.Focusing.Editable)
        Assert.Equal("", g.Cell(2, 1).Value)
        ' A read-only cell opens nothing; an EnterEditable handler can refuse, an ExitEditable one
        ' can change the value written.
        g.Cell(3, 1).Editable = False
        g.Focusing.SetFocus(3, 1)
        Key(kp, Keys.Q, "q"c)
        Assert.False(g.Focusing.Editable)
        ' A handler that sets Cancel stops the editor from opening at (4, 1), even though that
        ' cell is editable.
        Dim refuse As RaltaLia.EnterEditableEventHandler = Sub(s, e) e.Cancel = True
        AddHandler g.EnterEditable, refuse
        g.Focusing.SetFocus(4, 1)
        Key(kp, Keys.Q, "q"c)
        Assert.False(g.Focusing.Editable)
        RemoveHandler g.EnterEditable, refuse
        ' The refusing handler has been removed, so this time q opens the editor at (4, 1). Return
        ' passes "q" to the ExitEditable handler, which changes it to "Q" before it is written.
        AddHandler g.ExitEditable, Sub(s, e) e.NewValue = e.NewValue.ToUpper
        Key(kp, Keys.Q, "q"c)
        Key(g.Focusing.EditerTextBox, Keys.Return, ChrW(13))
        Assert.Equal("Q", g.Cell(4, 1).Value)
        g.FindForm.Close()
    End Sub

    <Fact>
    Public Sub ACommentShowsItsTriangleAndItsPopupEditsIt()
        DoubleClickMenuRow(8)
        Dim g = Forms.sample08.RaltaLia1, r = 1
        ' The loop stops at the first row, counting up from 1, whose column 1 cell holds a comment
        ' in sample 08.
        While g.Cell(r, 1).Comment = "" : r += 1 : End While
        Dim rc = Rect(g, r, 1), pop = g.CommentPopUp
        ' The comment mark is checked in the picture of the grid: the pixel 3 in from the cell's
        ' right edge and 2 down from its top must be red.
        Assert.Equal(Color.Red.ToArgb, Picture(g).GetPixel(rc.Right - 3, rc.Top + 2).ToArgb)
        ' Moving the pointer onto that corner, 2 in from the right and 1 down, is enough to show
        ' the popup with the comment's text.
        Mouse(g, "OnMouseMove", New Point(rc.Right - 2, rc.Top + 1))
        Assert.True(pop.Visible)
        Assert.Equal(g.Cell(r, 1).Comment, pop.Text)
        ' Losing the focus shrinks the popup to its text box; regaining it restores the border.
        Dim box = pop.FloatingTextBox, before = box.TextBox.Bounds
        Raise(box.TextBox, "OnLostFocus", EventArgs.Empty)
        Raise(box.TextBox, "OnGotFocus", EventArgs.Empty)
        Assert.Equal(before, box.TextBox.Bounds)
        pop.FloatingTextBox.TextBox.Text = "edited"
        ' Clicking another cell hides the popup and stores the edited text back as the cell's
        ' comment.
        Click(g, Mid(g, 2, 2))
        Assert.False(pop.Visible)
        Assert.Equal("edited", g.Cell(r, 1).Comment)
        Forms.sample08.Close()
    End Sub

    <Fact>
    Public Sub TheContextMenuRunsEachCommandOnTheFocusedCell()
        DoubleClickMenuRow(8)
        Dim g = Forms.sample08.RaltaLia1, log As New List(Of String)
        ' The menu is read from the non-public ContextMenuStrip1 property by reflection, so its
        ' visibility and items can be checked.
        Dim m = CType(GetType(RaltaLia).GetProperty("ContextMenuStrip1", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(g), ContextMenuStrip)
        ' Each entry is the item's Name followed by the event's Row1 and Col1. A command on (3, 2)
        ' logs, for example, AddRow32.
        AddHandler g.ContextMenuStrip_Click, Sub(s, e) log.Add(CType(s, ToolStripItem).Name & e.Row1 & e.Col1)
        ' With no cell focused the commands have nothing to act on, so no menu opens.
        Click(g, Mid(g, 3, 2), MouseButtons.Right)
        Assert.False(m.Visible)
        ' The left click focuses the cell first, because the right click only opens the menu over
        ' a focused cell. The menu is closed after each command.
        Dim use = Sub(row As Integer, col As Integer, item As String)
                      Click(g, Mid(g, row, col))
                      Click(g, Mid(g, row, col), MouseButtons.Right)
                      Assert.True(m.Visible)
                      m.Items(item).PerformClick()
                      m.Close()
                  End Sub
        Dim v = g.Cell(3, 2).Value, rows = g.Rows, cols = g.Cols
        use(3, 2, "AddRow")
        Assert.Equal("Adjust,Cut,Copy,Paste,AddRow,AddCol,DelRow,DelCol,Comment,DelComment", String.Join(",", m.Items.Cast(Of ToolStripItem).Select(Function(i) i.Name)))
        ' AddRow inserts an empty row at 3. The old value of (3, 2) moves down to (4, 2) and Rows
        ' grows by one.
        Assert.Equal({rows + 1, 0}, {g.Rows, g.Cell(3, 2).Value.Length})
        Assert.Equal(v, g.Cell(4, 2).Value)
        use(3, 2, "DelRow")
        use(3, 2, "AddCol")
        ' AddCol likewise pushes the value of (3, 2) right to (3, 3). The deletes that follow
        ' restore the original size and position.
        Assert.Equal({cols + 1, v}, {g.Cols, g.Cell(3, 3).Value})
        use(3, 2, "DelCol")
        Assert.Equal({rows, cols, v}, {g.Rows, g.Cols, g.Cell(3, 2).Value})
        use(3, 2, "Comment")
        Assert.True(g.CommentPopUp.Visible)
        g.CommentPopUp.Hide()
        Dim r = 1
        While g.Cell(r, 1).Comment = "" : r += 1 : End While
        use(r, 1, "DelComment")
        Assert.Equal("", g.Cell(r, 1).Comment)
        use(3, 2, "Adjust")
        Assert.True(g.Col(2).Width > 60)
        ' A handler can cancel a command (the clipboard ones are the copy job's).
        AddHandler g.ContextMenuStrip_Click, Sub(s, e) e.Cancel = True
        ' The logging handler was added before the cancelling one, so each cancelled command is
        ' still logged. The AddRow among them must leave Rows unchanged.
        For Each item In {"Copy", "Cut", "Paste", "AddRow"}
            use(3, 2, item)
        Next
        Assert.Equal(rows, g.Rows)
        ' DelComment is the only entry that is not on (3, 2); it carries row r and column 1 of the
        ' comment found above.
        Assert.Equal("AddRow32,DelRow32,AddCol32,DelCol32,Comment32,DelComment" & r & "1,Adjust32,Copy32,Cut32,Paste32,AddRow32", String.Join(",", log))
        Forms.sample08.Close()
    End Sub

    <Fact>
    Public Sub KeysMoveTheFocusScrollAndReachTheCopyCode()
        DoubleClickMenuRow(3)
        Dim g = Forms.sample03.RaltaLia1, kp = KeyBox(g), log As New List(Of String)
        AddHandler g.Clipboard_Copy, Sub(s, e) log.Add("copy")
        AddHandler g.Clipboard_Cut, Sub(s, e) log.Add("cut")
        Click(g, Mid(g, 5, 3))
        ' Each tuple is a key followed by the focus row and column expected after it, starting
        ' from (5, 3). Return moves right one column, End reaches column 9, and Control+Down
        ' reaches row 34 in sample 03.
        For Each t In {(Keys.Down, 6, 3), (Keys.Right, 6, 4), (Keys.Up, 5, 4), (Keys.Left, 5, 3), (Keys.Return, 5, 4),
                       (Keys.End, 5, 9), (Keys.Home, 5, 0), (Keys.Control Or Keys.Down, 34, 0), (Keys.Control Or Keys.Up, 0, 0)}
            ' Only Return is sent with a character, and the last assertion checks that it moved
            ' the focus without opening an editor.
            Key(kp, t.Item1, If(t.Item1 = Keys.Return, ChrW(13), Nothing))
            Assert.Equal({t.Item2, t.Item3}, {g.Focusing.Row, g.Focusing.Col})
        Next
        Assert.False(g.Focusing.Editable)
        ' The bottom row is read before PageDown, because one page down must make that row the new
        ' top row.
        Dim bottom = g.Drawing.BottomRow
        Key(kp, Keys.PageDown)
        Assert.Equal(bottom, g.TopRow)
        Key(kp, Keys.PageUp)
        Assert.Equal(0, g.TopRow)
        ' Control+C and Control+X are expected to raise Clipboard_Copy and then Clipboard_Cut, in
        ' that order.
        Key(kp, Keys.Control Or Keys.C)
        Key(kp, Keys.Control Or Keys.X)
        Assert.Equal("copy,cut", String.Join(",", log))
        Forms.sample03.Close()
    End Sub

    <Fact>
    Public Sub FocusStopsAtTheEdgesAndStepsOverMergedCells()
        Dim g = NewGrid(6, 5), kp = KeyBox(g)
        ' The anchor (2, 1) merged one down and two right covers rows 2 and 3 and columns 1 to 3.
        g.Cell(2, 1).MergeDown = 1
        g.Cell(2, 1).MergeRight = 2
        g.Draw()
        g.Focusing.SetFocus(0, 0)
        ' At the edges the focus stays put. Entering the merged block from any side lands on its
        ' anchor (2, 1), and leaving it steps over the whole block. Down from the block after
        ' entering it from (1, 2) reaches (4, 2), and Right from it reaches (2, 4).
        For Each t In {(Keys.Up, 0, 0), (Keys.Left, 0, 0), (Keys.End, 0, 4), (Keys.Right, 0, 4), (Keys.Control Or Keys.Down, 5, 4),
                       (Keys.Down, 5, 4), (Keys.Home, 5, 0), (Keys.Up, 4, 0), (Keys.Right, 4, 1), (Keys.Up, 2, 1), (Keys.Up, 1, 1),
                       (Keys.Right, 1, 2), (Keys.Down, 2, 1), (Keys.Down, 4, 2), (Keys.Up, 2, 1), (Keys.Right, 2, 4), (Keys.Left, 2, 1)}
            Key(kp, t.Item1)
            Assert.Equal({t.Item2, t.Item3}, {g.Focusing.Row, g.Focusing.Col})
        Next
        g.FindForm.Close()
    End Sub

    <Fact>
    Public Sub ColumnFocusStepsLeftOverAColumnThatRefusesFocusAsAWhole()
        Dim g = NewGrid(6, 5)
        ' In ByCol mode the focus spans whole columns. Column 2 refuses focus even though its cell
        ' (0, 2) allows it, so Left from column 3 must land on column 1.
        g.Focusing.FocusingMethod = FocusingMethods.ByCol
        g.Col(2).CanFocus = False
        g.Cell(0, 2).CanFocus = True
        g.Draw()
        g.Focusing.SetFocus(0, 3, 5, 3)
        Key(KeyBox(g), Keys.Left)
        Assert.Equal(1, g.Focusing.Col)
        g.FindForm.Close()
    End Sub

    <Fact>
    Public Sub TheMouseResizesSelectsAndScrolls()
        DoubleClickMenuRow(11)
        Dim g = Forms.sample11.RaltaLia1, log As New List(Of String)
        AddHandler g.BeforeCellResize, Sub(s, e) log.Add("before" & e.Col)
        AddHandler g.AfterCellResize, Sub(s, e) log.Add("after" & e.Col)
        AddHandler g.TopRowLeftColChange, Sub(s, e) log.Add("top" & g.TopRow)
        ' b lies on the right border of cell (3, 2), 5 pixels below its top.
        Dim rc = Rect(g, 3, 2), b As New Point(rc.Right, rc.Top + 5)
        Mouse(g, "OnMouseMove", b)
        Assert.Equal(Cursors.VSplit, g.Cursor)
        Mouse(g, "OnMouseDown", b, MouseButtons.Left)
        Mouse(g, "OnMouseMove", New Point(b.X + 15, b.Y), MouseButtons.Left)
        Mouse(g, "OnMouseMove", New Point(b.X + 30, b.Y), MouseButtons.Left)
        Mouse(g, "OnMouseUp", New Point(b.X + 30, b.Y), MouseButtons.Left)
        ' The drag ends 30 pixels right of the border, and the width is 90: 60 before plus 30.
        Assert.Equal(90, g.Col(2).Width)
        ' Dragging over cells selects them.
        Mouse(g, "OnMouseMove", Mid(g, 4, 3))
        Mouse(g, "OnMouseDown", Mid(g, 4, 3), MouseButtons.Left)
        Mouse(g, "OnMouseMove", Mid(g, 6, 5), MouseButtons.Left)
        Mouse(g, "OnMouseUp", Mid(g, 6, 5), MouseButtons.Left)
        Assert.Equal({4, 3, 6, 5}, {g.Focusing.Row1, g.Focusing.Col1, g.Focusing.Row2, g.Focusing.Col2})
        ' The wheel and the scroll bar scroll.
        Assert.True(g.Controls("VScrollBar1").Visible)
        ' A wheel delta of -120 moves the top row down, logged as top2, and the ThumbTrack to 10
        ' sets it to 10.
        Raise(g, "OnMouseWheel", New MouseEventArgs(MouseButtons.None, 0, 50, 50, -120))
        Scroll(g.Controls("VScrollBar1"), ScrollEventType.ThumbTrack, 10)
        ' The resize is logged once before and once after for column 2, not once for each
        ' intermediate move.
        Assert.Equal("before2,after2,top2,top10", String.Join(",", log))
        Forms.sample11.Close()
    End Sub

    <Fact>
    Public Sub TheCellUnderAGivenPointIsFoundWhereverThePointerIs()
        Dim g = NewGrid(10, 5), r, c As Integer
        g.Draw()
        Mouse(g, "OnMouseMove", Mid(g, 5, 3))
        ' The pointer rests over (5, 3), yet the index must come from the screen point handed in,
        ' which is the centre of (2, 1).
        g.Mouse.IndexFromMousePosition(g.PointToScreen(Mid(g, 2, 1)), r, c)
        Assert.Equal({2, 1}, {r, c})
        g.FindForm.Close()
    End Sub

    <Fact>
    Public Sub DraggingABorderPastTheCellsOwnEdgeHidesItAndNarrowsTheOneBefore()
        Dim g = NewGrid(6, 4)
        g.Draw()
        Dim rc = Rect(g, 1, 2), b As New Point(rc.Right, rc.Top + 5)
        Mouse(g, "OnMouseMove", b)
        Mouse(g, "OnMouseDown", b, MouseButtons.Left)
        ' The drag ends 20 pixels left of the cell's own left edge, which is past column 2's
        ' width.
        Mouse(g, "OnMouseMove", New Point(rc.Left - 20, b.Y), MouseButtons.Left)
        Mouse(g, "OnMouseUp", New Point(rc.Left - 20, b.Y), MouseButtons.Left)
        ' Column 2 drops to 0, and column 1 loses whatever the drag overshoots column 2's width of
        ' 60. For example, if the border lies 60 right of rc.Left, the drag covers 80, so column 1
        ' loses 20 and ends at 40.
        Assert.Equal({60, 60 - (b.X - (rc.Left - 20) - 60), 0}, {g.Col(0).Width, g.Col(1).Width, g.Col(2).Width})
        g.FindForm.Close()
    End Sub

    <Fact>
    Public Sub APageBackOnTheScrollBarKeepsTheOldTopRowInView()
        Dim g = NewGrid(40, 4)
        g.TopRow = 30
        g.Draw()
        Scroll(g.Controls("VScrollBar1"), ScrollEventType.LargeDecrement)
        ' Row 30's drawn rectangle is compared with that of the row just below the new top row.
        Assert.Equal(Rect(g, g.TopRow + 1, 0).Height, Rect(g, 30, 0).Height)
        g.FindForm.Close()
    End Sub

    <Fact>
    Public Sub APageRightOnTheScrollBarStartsAtTheLastColumnSeenPastHiddenOnes()
        Dim g = NewGrid(10, 40)
        ' Columns 2 to 5 are hidden before drawing, so the visible columns are not numbered
        ' consecutively.
        For c = 2 To 5
            g.Col(c).Visible = False
        Next
        g.Draw()
        Dim right = g.Drawing.RightCol
        Scroll(g.Controls("HScrollBar1"), ScrollEventType.LargeIncrement)
        ' After one page right, the new left column is one before the right column that was seen
        ' before the page.
        Assert.Equal(right - 1, g.LeftCol)
        g.FindForm.Close()
    End Sub

    <Fact>
    Public Sub AddingAndDeletingRowsAndColsKeepsEachCellsSettingsTogether()
        Dim g = NewGrid(12, 6)
        With g.Cell(5, 1)
            .Value = "v" : .BackColor = Color.Red : .CanFocus = False
        End With
        g.Cell(8, 2).MergeDown = 1
        ' Two rows inserted at 3 and one column at 0 move cell (5, 1) to (7, 2) and the merge
        ' anchor (8, 2) to (10, 3). The new cell at (5, 1) starts with the default settings.
        g.Row(3).Add(2)
        g.Col(0).Add(1)
        Assert.Equal({"v", Color.Red.Name, "False", "True", "1"}, {g.Cell(7, 2).Value, g.Cell(7, 2).BackColor.Name, g.Cell(7, 2).CanFocus.ToString, g.Cell(5, 1).CanFocus.ToString, g.Cell(10, 3).MergeDown.ToString})
        ' Removing rows 0 to 1 and column 0 moves everything back: (7, 2) returns to (5, 1) with
        ' its value and CanFocus, and the anchor returns to (8, 2).
        g.Row(0, 1).Remove()
        g.Col(0).Remove()
        Assert.Equal({"v", "False", "True", "1"}, {g.Cell(5, 1).Value, g.Cell(5, 1).CanFocus.ToString, g.Cell(7, 2).CanFocus.ToString, g.Cell(8, 2).MergeDown.ToString})
        g.FindForm.Close()
    End Sub

    <Fact>
    Public Sub RowsAndColsAddedBackAfterARemoveHoldNoOldSettings()
        Dim g = NewGrid(4, 3), tile = WallPaperPositions.Tile
        Dim before = g.Cell(0, 0).WallPaperPosition
        g.Cell(3, 1).CanFocus = False
        g.Cell(3, 1).WallPaperPosition = tile
        g.Row(3).CanFocus = False
        ' Row 3 is removed and then recreated by setting Rows back to 4. Both the row and its cell
        ' (3, 1) must then show the defaults.
        g.Row(3).Remove()
        g.Rows = 4
        Assert.Equal({"True", "True", before.ToString}, {g.Cell(3, 1).CanFocus.ToString, g.Row(3).CanFocus.ToString, g.Cell(3, 1).WallPaperPosition.ToString})
        g.Cell(0, 1, 3, 2).CanFocus = False
        ' Column 2, which was also made non-focusable, shifts into column 1. Setting Cols back to
        ' 3 then adds a fresh column 2 that can take focus.
        g.Col(1).Remove()
        Assert.False(g.Cell(1, 1).CanFocus)
        g.Cols = 3
        Assert.True(g.Cell(1, 2).CanFocus)
        ' Lowering Rows clears them the same way.
        g.Rows = 3
        g.Rows = 4
        Assert.True(g.Cell(3, 1).CanFocus)
        g.FindForm.Close()
    End Sub

    <Fact>
    Public Sub ACellsToolTipShowsOverIt()
        DoubleClickMenuRow(4)
        Dim g = Forms.sample04.RaltaLia1
        Mouse(g, "OnMouseMove", Mid(g, 2, 3))
        Assert.True(g.CellToolTip.LabelTip.Visible)
        ' In sample 04 the tooltip over cell (2, 3) reads "2_3".
        Assert.Equal("2_3", g.CellToolTip.Text)
        ' A click on the tooltip hides it and is passed on to the host.
        Dim clicked As Boolean
        AddHandler g.CellToolTip_Click, Sub(s, e) clicked = True
        Raise(g.CellToolTip.LabelTip, "OnClick", EventArgs.Empty)
        Assert.True(clicked)
        Assert.False(g.CellToolTip.LabelTip.Visible)
        Forms.sample04.Close()
    End Sub
End Class
