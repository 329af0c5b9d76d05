Imports System.Drawing.Imaging
Imports System.IO
Imports ZenvoTo.RaltaLia

''' <summary>
''' Samples 11, 15 and 16 as the menu opens them (sorting by a header click, the add-in,
''' CSV, array, widths and heights written and read back, the picture on the Desktop), then the
''' sorting, CSV, width and add-in rules they rest on.
''' </summary>
Public Class Sample11_15Tests
    ''' <summary>A left click at p in the grid, with the pointer there as the grid reads it.</summary>
    Private Shared Sub Click(ByVal g As RaltaLia, ByVal p As Point)
        ' The pointer is moved first because the grid also reads its position, not only the
        ' event's coordinates.
        Cursor.Position = g.PointToScreen(p)
        Raise(g, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, p.X, p.Y, 0))
        Raise(g, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, p.X, p.Y, 0))
    End Sub

    ''' <summary>
    ''' Collects the values of column c from row 0 downward. Row 0 is the header that the assertions
    ''' skip.
    ''' </summary>
    Private Shared Function Column(ByVal g As RaltaLia, ByVal c As Integer) As String()
        Return Enumerable.Range(0, g.Rows).Select(Function(r) g.Values.ValueString(r, c)).ToArray
    End Function

    Private Shared Function RowOf(ByVal g As RaltaLia, ByVal r As Integer) As String()
        Return Enumerable.Range(0, g.Cols).Select(Function(c) g.Values.ValueString(r, c)).ToArray
    End Function

    <Fact>
    Public Sub Sample11SortsByAClickedHeaderAsComboBox1SaysAndButton1AddsTheCircle()
        DoubleClickMenuRow(11)
        Dim f = Forms.sample11, g = f.RaltaLia1
        ' The fixed header above column 4 (numbers 1 to 99), and the one left of row 3.
        Dim x = g.Cell(1, 4).InnerRect, y = g.Cell(3, 1).InnerRect
        ' top is 10 pixels above column 4's row 1, inside the fixed header row. side is 10 pixels
        ' left of row 3's column 1, inside the fixed column.
        Dim top As New Point(x.Left - g.Left + 5, x.Top - g.Top - 10)
        Dim side As New Point(y.Left - g.Left - 10, y.Top - g.Top + 5)
        Dim nums = Enumerable.Range(1, 99).Select(Function(i) i.ToString).ToArray
        ' Swapping 50 and 1 puts the column out of order, so the first header click must restore 1
        ' to 99 in numeric order and put a sort icon on the header.
        g.Values.ValueString(1, 4) = "50" : g.Values.ValueString(50, 4) = "1"
        Click(g, top)
        Assert.Equal(nums, Column(g, 4).Skip(1))
        Assert.NotNull(g.Values.Icon(0, 4))
        Click(g, top)
        ' A second click on the same header reverses the order.
        Assert.Equal(nums.Reverse, Column(g, 4).Skip(1))
        f.ComboBox1.SelectedIndex = 1
        Click(g, top)
        ' With ComboBox1 at item 1 the column sorts as strings in ordinal order, which gives "1",
        ' "10", "11" and so on.
        Assert.Equal(nums.OrderBy(Function(s) s, StringComparer.Ordinal), Column(g, 4).Skip(1))
        Assert.Equal("", g.Values.ValueString(0, 4))
        ' Row 3 now holds 11: its empty cells come first, then 2, 3, 5, 11 by number.
        f.ComboBox1.SelectedIndex = 0
        ' Clicking the fixed column's cell sorts row 3 sideways.
        Click(g, side)
        Assert.Equal({"", "", "", "", "", "", "2", "3", "5", "11"}, RowOf(g, 3))
        ' The sort icon moves from column 4's header to row 3's header.
        Assert.Null(g.Values.Icon(0, 4))
        Assert.NotNull(g.Values.Icon(3, 0))
        f.Button1.PerformClick()
        Dim p = Picture(g)
        ' The circle drawn by Button1 is checked by counting the red pixels on the vertical line
        ' through the middle of the picture. There must be between 1 and 10.
        Dim red = Enumerable.Range(0, p.Height).Count(Function(j) p.GetPixel(g.Width \ 2, j).ToArgb = Color.Red.ToArgb)
        Assert.InRange(red, 1, 10)
        f.Close()
    End Sub

    <Fact>
    Public Sub Sample15WritesAndReadsBackCsvArrayWidthsAndHeights()
        DoubleClickMenuRow(15)
        Dim f = Forms.sample15, g = f.RaltaLia1
        ' Button4 before Button3 only warns.
        Dim said As String = Nothing
        ' The timer closes every modal form it finds and records the caption of the last one. This
        ' stops PerformClick from blocking on the warning.
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               For Each m In Application.OpenForms.Cast(Of Form).Where(Function(k) k.Modal).ToList
                                   said = m.Text
                                   m.Close()
                               Next
                           End Sub
        t.Start()
        ' Pressing Button4 before Button3 only shows a modal with the caption "sample". The grid
        ' stays 8 by 6.
        f.Button4.PerformClick()
        t.Stop()
        Assert.Equal("sample", said)
        Assert.Equal({8, 6}, {g.Rows, g.Cols})
        f.Button3.PerformClick()
        g.Rows = 2
        ' Button3 has stored the grid, so after Rows is cut to 2, Button4 restores all 8 rows
        ' together with the value "7_5".
        f.Button4.PerformClick()
        Assert.Equal({8, 6}, {g.Rows, g.Cols})
        Assert.Equal("7_5", g.Values.ValueString(7, 5))
        ' What Button1, 2, 5, 6, 7 and 8 do once their file dialogs have answered.
        Dim file = Path.GetTempFileName
        Dim out = Sub(s As String) IO.File.WriteAllText(file, s)
        Dim back = Function() IO.File.ReadAllText(file, Text.Encoding.Default)
        out(g.Values.ToCSV)
        g.Rows = 2
        ' The CSV round trip restores the grid's shape as well, bringing back 8 rows after they
        ' were cut to 2.
        g.Values.FromCSV(back())
        Assert.Equal({8, 6}, {g.Rows, g.Cols})
        Assert.Equal("7_5", g.Values.ValueString(7, 5))
        g.Col(2).Width = 90
        g.Row(3).Height = 50
        out(g.Grid.GetAllWidth)
        g.Col(2).Width = 10
        ' The widths and then the heights are saved, spoiled, and read back; passing True lets
        ' each string's leading count apply.
        g.Grid.SetAllWidth(back(), True)
        out(g.Grid.GetAllHeight)
        g.Row(3).Height = 10
        g.Grid.SetAllHeight(back(), True)
        Assert.Equal({90, 50}, {g.Col(2).Width, g.Row(3).Height})
        IO.File.Delete(file)
        f.Close()
    End Sub

    <Fact>
    Public Sub Sample16WritesTheGridToTheDesktopAsJpeg()
        ' A temporary folder stands in as the Desktop through XDG_DESKTOP_DIR. The old value is
        ' put back and the folder deleted in Finally.
        Dim desk = Path.Combine(Path.GetTempPath, "sample16-desktop")
        Directory.CreateDirectory(desk)
        Dim was = Environment.GetEnvironmentVariable("XDG_DESKTOP_DIR")
        ' Mono finds the Desktop through XDG_DESKTOP_DIR.
        Environment.SetEnvironmentVariable("XDG_DESKTOP_DIR", desk)
        Try
            DoubleClickMenuRow(16)
            Dim g = Forms.sample16.RaltaLia1
            Forms.sample16.Button1.PerformClick()
            Using b As New Bitmap(Path.Combine(desk, "RaltaLiaSample.jpg"))
                Assert.Equal(ImageFormat.Jpeg.Guid, b.RawFormat.Guid)
                Assert.Equal(g.Size, b.Size)
                ' The merged LightYellow cell at (8, 1).
                Dim x = g.Cell(8, 1).InnerRect
                Dim k = b.GetPixel(x.Left - g.Left + 4, x.Top - g.Top + 4)
                ' The merged cell at (8, 1) is LightYellow, so after JPEG compression its red
                ' stays above 240 and its blue below 235.
                Assert.True(k.R > 240 AndAlso k.B < 235, k.ToString)
            End Using
            ' Its close button brings the menu back.
            Forms.sample16.ButtonClose.PerformClick()
            Assert.True(Forms.sample02.Visible)
        Finally
            Environment.SetEnvironmentVariable("XDG_DESKTOP_DIR", was)
            Directory.Delete(desk, True)
        End Try
    End Sub

    <Fact>
    Public Sub SortingByNumberOrStringEitherWayLeavesFixedRowsAndColumnsInPlace()
        Dim g = NewGrid(6, 3)
        g.FixedRows = 1
        g.FixedCols = 1
        ' Row 0 is fixed, so "h" and the row label "r0" must stay on top whatever the order.
        Dim v = {"h", "10", "9", "", "x", "2"}
        For r As Integer = 0 To 5
            g.Values.ValueString(r, 0) = "r" & r
            g.Values.ValueString(r, 1) = v(r)
        Next
        Dim sorted = Function(o As ZenvoTo.RaltaLia.SortOrder, k As SortType)
                         g.Sorting.VerticalSort(1, o, k)
                         Return String.Join(" ", Column(g, 1)) & "|" & String.Join(" ", Column(g, 0))
                     End Function
        ' Empty cells sort as nulls, and text comes after the numbers.
        Assert.Equal("h  2 9 10 x|r0 r3 r5 r2 r1 r4", sorted(ZenvoTo.RaltaLia.SortOrder.Ascending, SortType.ByNumber))
        ' Descending puts the text first, then the numbers from large to small, and the empty cell
        ' last.
        Assert.Equal("h x 10 9 2 |r0 r4 r1 r2 r5 r3", sorted(ZenvoTo.RaltaLia.SortOrder.Descending, SortType.ByNumber))
        ' By string, "10" sorts before "2" and "2" before "9".
        Assert.Equal("h  10 2 9 x|r0 r3 r1 r5 r2 r4", sorted(ZenvoTo.RaltaLia.SortOrder.Ascending, SortType.ByString))
        Assert.Equal("h x 9 2 10 |r0 r4 r2 r5 r1 r3", sorted(ZenvoTo.RaltaLia.SortOrder.Descending, SortType.ByString))
        ' Sideways by row 2 ("9" under column 1, "" under column 2): the fixed column stays.
        g.Values.ValueString(0, 2) = "c2"
        g.Sorting.HorizontalSort(2, ZenvoTo.RaltaLia.SortOrder.Ascending, SortType.ByNumber)
        ' Row 2 reads r2, 9, "" after the last vertical sort. Sorting it sideways swaps columns 1
        ' and 2, and the header values in row 0 move with their columns.
        Assert.Equal({"r2", "", "9"}, RowOf(g, 2))
        Assert.Equal({"r0", "c2", "h"}, RowOf(g, 0))
        g.FindForm.Close()
    End Sub

    <Fact>
    Public Sub APressOnTheGridBeforeAnySortKeepsTheCornerIcon()
        Dim g = NewGrid(10, 5)
        g.Cell(0, 0).Icon = SystemIcons.Information
        g.Draw()
        ' The press lands 5 pixels inside cell (4, 3), a data cell well away from the corner.
        Dim p = g.Cell(4, 3).InnerRect.Location - New Size(g.Left - 5, g.Top - 5)
        Cursor.Position = g.PointToScreen(p)
        Raise(g, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, p.X, p.Y, 0))
        Assert.NotNull(g.Cell(0, 0).Icon)
        g.FindForm.Close()
    End Sub

    <Fact>
    Public Sub CsvKeepsCommasAndQuotesAndRefusesCellsHoldingTheSeparator()
        Dim g = NewGrid(2, 3)
        g.Values.ValueString(0, 0) = "a,b"
        g.Values.ValueString(0, 1) = """q"""
        g.Values.ValueString(1, 2) = "z"
        Dim csv = g.Values.ToCSV
        ' The default separator is a tab, and rows are joined by CRLF with none after the last
        ' row. The quotes in a value are kept as they are.
        Assert.Equal("a,b" & vbTab & """q""" & vbTab & vbCrLf & vbTab & vbTab & "z", csv)
        ' An extra first line "x" makes the grid 3 by 3 and moves the old row 0 down to row 1.
        g.Values.FromCSV("x" & vbCrLf & csv)
        Assert.Equal({3, 3}, {g.Rows, g.Cols})
        Assert.Equal({"a,b", """q""", ""}, RowOf(g, 1))
        ' A cell that holds the separator or a line break anywhere would split on the way back.
        For Each bad In {",a", "a,b"}
            g.Values.ValueString(0, 0) = bad
            Assert.Throws(Of InvalidAccessException)(Function() g.Values.ToCSV(","))
        Next
        ' A line break in a cell throws even with the default tab, and FromCSV rejects empty text.
        g.Values.ValueString(0, 0) = vbCrLf & "a"
        Assert.Throws(Of InvalidAccessException)(Function() g.Values.ToCSV)
        Assert.Throws(Of InvalidAccessException)(Sub() g.Values.FromCSV(""))
        g.FindForm.Close()
    End Sub

    <Fact>
    Public Sub WidthsAndHeightsComeBackWithTheirCountAndStopAtABadElement()
        Dim g = NewGrid(2, 3)
        g.Col(1).Width = 33
        ' The string is the column count followed by each width, all separated by tabs.
        Assert.Equal("3" & vbTab & g.Col(0).Width & vbTab & "33" & vbTab & g.Col(2).Width, g.Grid.GetAllWidth)
        ' With True the leading 4 sets Cols and 11 sets column 0. The bad "x" stops the reading,
        ' so column 1 keeps 33 and "13" is never applied.
        g.Grid.SetAllWidth("4" & vbTab & "11" & vbTab & "x" & vbTab & "13", True)
        Assert.Equal({4, 11, 33}, {g.Cols, g.Col(0).Width, g.Col(1).Width})
        ' With False the count 5 is ignored, Rows stays 2, and only row 0's height of 21 is
        ' applied.
        g.Grid.SetAllHeight("5" & vbTab & "21", False)
        Assert.Equal({2, 21}, {g.Rows, g.Row(0).Height})
        g.FindForm.Close()
    End Sub

    ''' <summary>
    ''' An add-in with a Draw method that takes the grid and the Graphics and only records both for
    ''' the assertions.
    ''' </summary>
    Public Class Recorder
        Public Grid As Object, Graphics As Graphics
        Public Sub Draw(ByVal RaltaLia As RaltaLia, ByRef Graphics As Graphics)
            Me.Grid = RaltaLia
            Me.Graphics = Graphics
        End Sub
    End Class

    <Fact>
    Public Sub TheEndOfDrawAddInGetsTheGridAndTheGraphicsDrawnOn()
        Dim g = NewGrid(2, 2)
        Dim a As New Recorder
        g.Drawing.AddInForEndOfDraw = a
        g.Draw()
        Assert.Same(g, a.Grid)
        Assert.NotNull(a.Graphics)
        Using b As New Bitmap(10, 10), gr = Graphics.FromImage(b)
            ' DrawForGraphics must hand the add-in the caller's own Graphics object, not another
            ' one.
            g.Printing.DrawForGraphics(gr)
            Assert.Same(gr, a.Graphics)
        End Using
        g.FindForm.Close()
    End Sub
End Class
