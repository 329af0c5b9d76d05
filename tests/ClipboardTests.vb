Imports System.Reflection
Imports ZenvoTo.RaltaLia

''' <summary>
''' Copy, cut and paste of cells through the grid's context menu and its Ctrl keys: the values go
''' through the system clipboard, the formats with them while it still holds that copy.
''' </summary>
Public Class ClipboardTests
    ''' <summary>
    ''' Right-clicks the grid, which opens its context menu, and clicks the item.
    ''' </summary>
    Private Sub MenuClick(ByVal g As RaltaLia, ByVal item As String)
        Raise(g, "OnMouseDown", New MouseEventArgs(MouseButtons.Right, 1, 5, 5, 0))
        ' ContextMenuStrip1 is a non-public instance property, so it is read by reflection, and
        ' Items(item) finds the entry by its Name, such as "Copy" or "Paste".
        Dim menu = CType(GetType(RaltaLia).GetProperty("ContextMenuStrip1", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(g), ContextMenuStrip)
        menu.Items(item).PerformClick()
        menu.Close()
    End Sub

    ''' <summary>
    ''' Ctrl plus the key, as the grid's own KeyDown receives it.
    ''' </summary>
    Private Sub CtrlKey(ByVal g As RaltaLia, ByVal k As Keys)
        ' Or-ing Keys.Control into the key gives KeyData with the Ctrl modifier, so the event's
        ' Control flag is set.
        Raise(g, "OnKeyDown", New KeyEventArgs(Keys.Control Or k))
    End Sub

    <Fact>
    Public Sub MenuCopyPastesValuesAndFormatElsewhereAndIntoASecondGrid()
        DoubleClickMenuRow(3)
        Dim g = Forms.sample03.RaltaLia1
        Dim names = {CStr(g.Cell(1, 1).Value), CStr(g.Cell(2, 1).Value)}
        Dim colours = {g.Cell(1, 0).BackColor.ToArgb, g.Cell(2, 0).BackColor.ToArgb}
        ' Selects rows 1 to 2 and columns 0 to 1, the same 2 by 2 block whose names and colours
        ' were read above.
        g.Focusing.SetFocus(1, 0, 2, 1)
        MenuClick(g, "Copy")
        Dim other = NewGrid()
        other.Draw()
        Try
            g.Focusing.SetFocus(20, 4)
            MenuClick(g, "Paste")
            other.Focusing.SetFocus(3, 2)
            MenuClick(other, "Paste")
            ' Each paste puts the block's top-left at the focused cell, so in g names(1) is
            ' expected at (21, 5) and colours(1) at (21, 4); in the second grid they go to (4, 3)
            ' and (4, 2).
            For Each t In {Tuple.Create(g, 20, 4), Tuple.Create(other, 3, 2)}
                For i As Integer = 0 To 1
                    Assert.Equal(names(i), CStr(t.Item1.Cell(t.Item2 + i, t.Item3 + 1).Value))
                    Assert.Equal(colours(i), t.Item1.Cell(t.Item2 + i, t.Item3).BackColor.ToArgb)
                Next
            Next
            ' A copy leaves the source as it was.
            Assert.Equal(names(0), CStr(g.Cell(1, 1).Value))
        Finally
            other.FindForm.Close()
            Forms.sample03.Close()
        End Try
    End Sub

    <Fact>
    Public Sub CtrlXRemovesTheSourceOnceCtrlVHasPastedIt()
        Dim g = NewGrid()
        g.Cell(1, 1).Value = "a" : g.Cell(1, 2).Value = "b" : g.Cell(2, 1).Value = "c" : g.Cell(2, 2).Value = "d"
        g.Cell(2, 2).ForeColor = Color.Blue
        g.Draw()
        g.Focusing.SetFocus(1, 1, 2, 2)
        ' A cut alone changes nothing yet.
        CtrlKey(g, Keys.X)
        Assert.Equal("a", CStr(g.Cell(1, 1).Value))
        g.Focusing.SetFocus(5, 3)
        CtrlKey(g, Keys.V)
        ' The block keeps its layout: (1,1) goes to (5,3), (1,2) to (5,4), (2,1) to (6,3) and
        ' (2,2) to (6,4), so d's blue fore colour arrives at (6,4) and leaves (2,2).
        Assert.Equal({"a", "b", "c", "d"}, {g.Cell(5, 3).Value, g.Cell(5, 4).Value, g.Cell(6, 3).Value, g.Cell(6, 4).Value}.Select(Function(v) CStr(v)))
        Assert.Equal(Color.Blue.ToArgb, g.Cell(6, 4).ForeColor.ToArgb)
        Assert.Equal("", CStr(g.Cell(1, 1).Value))
        Assert.NotEqual(Color.Blue.ToArgb, g.Cell(2, 2).ForeColor.ToArgb)
        g.FindForm.Close()
    End Sub

    <Fact>
    Public Sub TextFromOtherCodePastesAsPlainValuesAndKeepsACutSource()
        Dim g = NewGrid()
        g.Cell(1, 1).Value = "a"
        g.Cell(1, 1).BackColor = Color.Red
        g.Draw()
        g.Focusing.SetFocus(1, 1)
        CtrlKey(g, Keys.X)
        ' Tab parts columns and CrLf ends a row, so p lands in (6,1) and q in (6,2); this text is
        ' not the grid's own cut, so no formats come with it and the cut cell (1,1) keeps its
        ' value.
        Clipboard.SetText("p" & vbTab & "q" & vbCrLf)
        g.Focusing.SetFocus(6, 1)
        CtrlKey(g, Keys.V)
        Assert.Equal("p", CStr(g.Cell(6, 1).Value))
        Assert.Equal("q", CStr(g.Cell(6, 2).Value))
        Assert.NotEqual(Color.Red.ToArgb, g.Cell(6, 1).BackColor.ToArgb)
        Assert.Equal("a", CStr(g.Cell(1, 1).Value))
        ' The same through Values, where no copy has ever been put on record.
        Using k = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\ZenvoTo\RaltaLia", True)
            ' False means no error is raised when ClipFile is already absent.
            k.DeleteValue("ClipFile", False)
        End Using
        Clipboard.SetText("r" & vbCrLf)
        g.Values.FromClipBoard(6, 1, False, True, False)
        Assert.Equal("r", CStr(g.Cell(6, 1).Value))
        g.FindForm.Close()
    End Sub

    <Fact>
    Public Sub Sample11SwitchesCtrlCOffButNotCtrlX()
        DoubleClickMenuRow(11)
        Dim g = Forms.sample11.RaltaLia1
        Try
            Clipboard.SetText("before")
            g.Focusing.SetFocus(7, 4)
            CtrlKey(g, Keys.C)
            Assert.Equal("before", Clipboard.GetText)
            CtrlKey(g, Keys.X)
            ' Ctrl+X still works: cell (7,4) is put on the clipboard as its text "7" followed by a
            ' CrLf row ending.
            Assert.Equal("7" & vbCrLf, Clipboard.GetText)
        Finally
            Forms.sample11.Close()
        End Try
    End Sub
End Class
