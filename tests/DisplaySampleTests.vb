Imports System.Reflection
Imports ZenvoTo.RaltaLia

''' <summary>
''' Samples 01-05, 10 and 14 as the menu opens them, then the rules their grids rest on: merges,
''' frames per side, lightness through SHLWAPI, focusing and selection by method.
''' </summary>
Public Class DisplaySampleTests

    ' Top-left of a cell in the grid's client area; a sunken grid frame starts the cells at 2.
    Private Shared Function CellAt(g As RaltaLia, row As Integer, col As Integer) As Point
        ' Adds the widths of the columns before col and the heights of the rows before row; if
        ' every column is 60 wide and every row 24 high, (8, 2) is at (2 + 120, 2 + 192) = (122,
        ' 194).
        Dim p As New Point(2, 2)
        For k As Integer = 0 To col - 1 : p.X += g.Col(k).Width : Next
        For k As Integer = 0 To row - 1 : p.Y += g.Row(k).Height : Next
        Return p
    End Function

    ' The grid reads the real pointer, so it is put on p before the grid's own event is raised.
    Private Shared Sub Mouse(g As RaltaLia, kind As String, p As Point)
        Cursor.Position = g.PointToScreen(p)
        ' DoEvents lets the cursor move be processed before the grid's event runs.
        Application.DoEvents()
        Raise(g, kind, New MouseEventArgs(MouseButtons.Left, 1, p.X, p.Y, 0))
    End Sub

    Private Shared Sub Mouse(g As RaltaLia, kind As String, row As Integer, col As Integer)
        Mouse(g, kind, CellAt(g, row, col) + New Size(g.Col(col).Width \ 2, g.Row(row).Height \ 2))
    End Sub

    ' A press and release, with a drag to (toRow, toCol) between them when given.
    Private Shared Sub Click(g As RaltaLia, row As Integer, col As Integer, Optional toRow As Integer = -1, Optional toCol As Integer = -1)
        Mouse(g, "OnMouseDown", row, col)
        If toRow >= 0 Then Mouse(g, "OnMouseMove", toRow, toCol) : row = toRow : col = toCol
        Mouse(g, "OnMouseUp", row, col)
    End Sub

    Private Shared Function Focused(g As RaltaLia) As String
        If Not g.Focusing.IsFocused Then Return "-"
        ' Written as Row1,Col1-Row2,Col2, for example "3,2-5,4" for rows 3 to 5 and columns 2 to
        ' 4; "-" when nothing is focused.
        Return String.Format("{0},{1}-{2},{3}", g.Focusing.Row1, g.Focusing.Col1, g.Focusing.Row2, g.Focusing.Col2)
    End Function

    ' The grid's own ZenneRen.ColorLightnessChange, which calls SHLWAPI.
    Private Shared Function Lightness(g As RaltaLia, c As Color, ratio As Single) As Color
        ' ZenneRen is a non-public field and ColorLightnessChange a non-public method, so both are
        ' reached by reflection; an exception thrown inside comes out wrapped in
        ' TargetInvocationException.
        Dim z As Object = GetType(RaltaLia).GetField("ZenneRen", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(g)
        Return CType(z.GetType.GetMethod("ColorLightnessChange", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(z, {c, ratio}), Color)
    End Function

    ' Bands of rows with dark (text) pixels in r.
    Private Shared Function TextLines(b As Bitmap, r As Rectangle) As Integer
        Dim n As Integer, inLine As Boolean
        For y As Integer = r.Top To r.Bottom - 1
            Dim dark As Boolean = Enumerable.Range(r.Left, r.Width).Any(Function(x) b.GetPixel(x, y).GetBrightness < 0.4)
            ' A row is dark if any pixel has a brightness below 0.4; each step from a light row to
            ' a dark one starts a new band, so two text lines with a gap between them give 2.
            If dark AndAlso Not inLine Then n += 1
            inLine = dark
        Next
        Return n
    End Function

    ' How far into r the first dark row (or column) lies.
    Private Shared Function Inset(b As Bitmap, r As Rectangle, Optional across As Boolean = False) As Integer
        ' r must hold some dark pixel, or First throws; across scans columns from the left,
        ' otherwise rows from the top.
        If across Then Return Enumerable.Range(r.Left, r.Width).First(Function(x) TextLines(b, New Rectangle(x, r.Top, 1, r.Height)) > 0) - r.Left
        Return Enumerable.Range(r.Top, r.Height).First(Function(y) TextLines(b, New Rectangle(r.Left, y, r.Width, 1)) > 0) - r.Top
    End Function

    ' Pixels of colour c within 6 of (x, y) along (dx, dy): the width of a line crossing there.
    Private Shared Function Count(b As Bitmap, c As Color, x As Integer, y As Integer, dx As Integer, dy As Integer) As Integer
        ' The 13 pixels from -6 to +6 along (dx, dy): dx = 1 measures a vertical line across its
        ' width, dy = 1 a horizontal one.
        Return Enumerable.Range(-6, 13).Count(Function(i) b.GetPixel(x + i * dx, y + i * dy).ToArgb = c.ToArgb)
    End Function

    <Fact>
    Public Sub Sample01ShowsMergedCellsOverTheWallpaper()
        Forms.sample01.Show()
        Dim g As RaltaLia = Forms.sample01.RaltaLia1
        Dim b As Bitmap = Picture(g)
        ' Six columns of 60 and three rows of 24 from cell (8,2), the area of a merged block; its
        ' corners show AliceBlue and a point 5 pixels below it does not, and it holds one line of
        ' text starting 20 to 60 pixels in.
        Dim block As New Rectangle(CellAt(g, 8, 2), New Size(6 * 60, 3 * 24))
        Assert.Equal(Color.AliceBlue.ToArgb, b.GetPixel(block.Left + 3, block.Bottom - 3).ToArgb)
        Assert.Equal(Color.AliceBlue.ToArgb, b.GetPixel(block.Right - 3, block.Top + 3).ToArgb)
        Assert.NotEqual(Color.AliceBlue.ToArgb, b.GetPixel(block.Left + 3, block.Bottom + 5).ToArgb)
        Assert.Equal(1, TextLines(b, block))
        Assert.InRange(Inset(b, block, True), 20, 60)
        ' Coloured stand-ins for the blank placeholder pictures show where the form puts them.
        Dim wall As Image = g.Grid.WallPaper, logo As Image = g.Cell(1, 1).WallPaper
        ' red is all red; halves is yellow on its left half and blue on its right, so the checks
        ' can tell which part of the cell picture lands where.
        Dim red As New Bitmap(8, 8), halves As New Bitmap(8, 8)
        Using gr As Graphics = Graphics.FromImage(red) : gr.Clear(Color.Red) : End Using
        Using gr As Graphics = Graphics.FromImage(halves) : gr.Clear(Color.Blue) : gr.FillRectangle(Brushes.Yellow, 0, 0, 4, 8) : End Using
        g.Grid.WallPaper = red
        g.Cell(1, 1).WallPaper = halves
        b = Picture(g)
        ' The pictures are put back as soon as the picture is taken, so the form is left as it
        ' was.
        g.Grid.WallPaper = wall
        g.Cell(1, 1).WallPaper = logo
        Assert.Equal(Color.Red.ToArgb, b.GetPixel(CellAt(g, 20, 5).X + 30, CellAt(g, 20, 5).Y + 12).ToArgb)
        ' Yellow 10 in from (1,1)'s corner and blue 10 short of (4,3)'s corner show one picture
        ' spread over the merged block, left part first; red at (20,5) is the grid's own
        ' wallpaper.
        Assert.Equal(Color.Yellow.ToArgb, b.GetPixel(CellAt(g, 1, 1).X + 10, CellAt(g, 1, 1).Y + 10).ToArgb)
        Assert.Equal(Color.Blue.ToArgb, b.GetPixel(CellAt(g, 4, 3).X - 10, CellAt(g, 4, 3).Y - 10).ToArgb)
        ' A click on a covered cell focuses the merge's origin.
        Click(g, 3, 2)
        Assert.Equal({1, 1}, {g.Focusing.Row, g.Focusing.Col})
        Forms.sample01.Hide()
    End Sub

    <Fact>
    Public Sub Sample02SelectsRowsShowsTooltipsAndOpensTheDoubleClickedRow()
        Forms.sample01.Show()
        Forms.sample01.Button1.PerformClick()
        Dim g As RaltaLia = Forms.sample02.RaltaLia1
        Assert.InRange(Inset(Picture(g), New Rectangle(CellAt(g, 0, 2), New Size(380, 22)), True), 160, 190)
        For Each r As Integer In {1, 2, 3, 16, 0}
            Mouse(g, "OnMouseMove", r, 0)
            ' The tooltip shows over rows 1, 3 and 16 but not over row 2 or header row 0, and its
            ' text is checked only where it shows.
            Assert.Equal(r = 1 OrElse r >= 3, g.CellToolTip.LabelTip.Visible)
            If r <> 2 AndAlso r <> 0 Then Assert.Equal("ダブルクリックで、フォームが開きます。", g.CellToolTip.Text)
        Next
        Click(g, 4, 1)
        Assert.Equal("4,0-4,2", Focused(g))
        ' Row 4's double-click opens sample04 and hides sample02; after row 2's double-click,
        ' sample02 is still visible.
        Raise(g, "OnDoubleClick", EventArgs.Empty)
        Assert.True(Forms.sample04.Visible)
        Assert.False(Forms.sample02.Visible)
        Forms.sample04.Close()
        Click(g, 2, 1)
        Raise(g, "OnDoubleClick", EventArgs.Empty)
        Assert.True(Forms.sample02.Visible)
        Forms.sample02.Close()
        Forms.sample01.Hide()
    End Sub

    <Fact>
    Public Sub Sample03ListsEveryColourAndItsButtonsRedrawFlatRiseAndSunken()
        DoubleClickMenuRow(3)
        Dim f = Forms.sample03
        Dim g As RaltaLia = f.RaltaLia1
        Dim names As Array = [Enum].GetValues(GetType(KnownColor))
        Dim b As Bitmap = Picture(g)
        For i As Integer = 0 To names.Length - 1
            ' KnownColor names fill 35-row blocks in columns 1, 3, 5 and 7 for the first 140; from
            ' i = 140 on they run down column 9 from row 0. For example, i = 37 is row 2, column
            ' 3, and i = 150 is row 10, column 9.
            Dim r As Integer = If(i < 140, i Mod 35, i - 140), c As Color = Color.FromName(names.GetValue(i).ToString)
            Assert.Equal(names.GetValue(i).ToString, g.Values.ValueString(r, 2 * Math.Min(i \ 35, 4) + 1))
            ' For the first 30, the swatch 25 pixels in on the row shows the colour itself;
            ' colours with alpha below 255 are skipped.
            If i < 30 AndAlso c.A = 255 Then Assert.Equal(c.ToArgb, b.GetPixel(25, CellAt(g, r, 0).Y + 10).ToArgb)
        Next
        ' On screen, just inside the left and right borders of the white cell (1,1).
        Dim y As Integer = CellAt(g, 1, 1).Y + 10, xl As Integer = CellAt(g, 1, 1).X + 1, xr As Integer = CellAt(g, 1, 2).X - 1
        Dim shadow As Single = g.Drawing.ShadowColorRatio, bright As Single = g.Drawing.BrightColorRatio
        ' Button1 expects both edges white; Button2 expects a bright left edge and a shadowed
        ' right one; Button3 expects the reverse, shadow left and bright right, worked from
        ' LightBlue.
        Dim expected As New Dictionary(Of Button, Color()) From {
            {f.Button1, {Color.White, Color.White}},
            {f.Button2, {Lightness(g, Color.White, bright), Lightness(g, Color.White, shadow)}},
            {f.Button3, {Lightness(g, Color.LightBlue, shadow), Lightness(g, Color.LightBlue, bright)}}}
        For Each kv In expected
            kv.Key.PerformClick()
            Application.DoEvents()
            Using s As New Bitmap(xr + 1, y + 1), gr As Graphics = Graphics.FromImage(s)
                gr.CopyFromScreen(g.PointToScreen(Point.Empty), Point.Empty, s.Size)
                Assert.Equal({kv.Value(0).ToArgb, kv.Value(1).ToArgb}, {s.GetPixel(xl, y).ToArgb, s.GetPixel(xr, y).ToArgb})
            End Using
        Next
        f.Close()
    End Sub

    <Fact>
    Public Sub LightnessChangeMovesTheHlsLuminanceOfAColour()
        Dim g As RaltaLia = NewGrid()
        ' Red sits halfway in HLS lightness; 0.5 moves it halfway towards white, giving
        ' 255,128,128, and -0.5 halfway towards black, giving 128,0,0.
        Assert.Equal(Color.FromArgb(255, 128, 128).ToArgb, Lightness(g, Color.Red, 0.5!).ToArgb)
        Assert.Equal(Color.FromArgb(128, 0, 0).ToArgb, Lightness(g, Color.Red, -0.5!).ToArgb)
        ' Compared as whole Colors, not ARGB, so a ratio of 0 must hand back the named Red
        ' unchanged.
        Assert.Equal(Color.Red, Lightness(g, Color.Red, 0))
        Dim e As Exception = Assert.Throws(Of TargetInvocationException)(Sub() Lightness(g, Color.Red, 1.5!))
        Assert.IsType(Of ArgumentException)(e.InnerException)
        g.FindForm.Close()
    End Sub

    <Fact>
    Public Sub Sample04DrawsFramesPerSideAndCellPositionTooltips()
        DoubleClickMenuRow(4)
        Dim g As RaltaLia = Forms.sample04.RaltaLia1
        Dim b As Bitmap = Picture(g)
        Dim c22 As Point = CellAt(g, 2, 2)
        ' Cell (2,2) is 60 by 24: its top side is cyan, its left green, its right pink and its
        ' bottom red.
        Assert.Equal(Color.Cyan.ToArgb, b.GetPixel(c22.X + 30, c22.Y).ToArgb)
        Assert.Equal(Color.Green.ToArgb, b.GetPixel(c22.X, c22.Y + 12).ToArgb)
        Assert.Equal(Color.Pink.ToArgb, b.GetPixel(c22.X + 60, c22.Y + 12).ToArgb)
        Assert.Equal(Color.Red.ToArgb, b.GetPixel(c22.X + 30, c22.Y + 24).ToArgb)
        ' Widths 0 (cell (1,1)), 1, 3 (right of column 4), 5 (bottom of row 4, top of (6,1)).
        Assert.Equal(0, Count(b, Color.Blue, CellAt(g, 1, 1).X, CellAt(g, 1, 1).Y + 12, 1, 0))
        Assert.Equal(1, Count(b, Color.Blue, CellAt(g, 5, 1).X, CellAt(g, 5, 1).Y + 12, 1, 0))
        Assert.Equal(3, Count(b, Color.Blue, CellAt(g, 2, 5).X, CellAt(g, 2, 5).Y + 12, 1, 0))
        Assert.Equal(5, Count(b, Color.Blue, CellAt(g, 5, 0).X + 30, CellAt(g, 5, 0).Y, 0, 1))
        Assert.Equal(5, Count(b, Color.Cyan, CellAt(g, 6, 1).X + 30, CellAt(g, 6, 1).Y, 0, 1))
        Mouse(g, "OnMouseMove", 2, 5)
        Assert.Equal("2_5", g.CellToolTip.Text)
        Forms.sample04.Close()
    End Sub

    <Fact>
    Public Sub FrameSidesAreSharedWithTheNeighbourAndMergesSpanTheirBlock()
        Dim g As RaltaLia = NewGrid(8, 6)
        g.Cell(4, 2).TopFrameStyle.Width = 0
        g.Cell(0, 4, 4, 4).RightFrameStyle.Width = 3
        g.Cell(6, 1).LeftFrameStyle.Width = -2
        ' Each side is shared: (4,2)'s top is (3,2)'s bottom, and the right side of rows 0 to 4 in
        ' column 4 is column 5's left, while (5,5) keeps 1; the width -2 comes back as 0 on
        ' (6,0)'s right.
        Assert.Equal({0, 3, 3, 1, 0}, {g.Cell(3, 2).BottomFrameStyle.Width, g.Cell(4, 5).LeftFrameStyle.Width, g.Cell(0, 5).LeftFrameStyle.Width, g.Cell(5, 5).LeftFrameStyle.Width, g.Cell(6, 0).RightFrameStyle.Width})
        ' The merge covers rows 1 to 3 and columns 1 to 2.
        g.Cell(1, 1).MergeDown = 2
        g.Cell(1, 1).MergeRight = 1
        ' (2,2) lies inside that block, and a merge two to the right of (6,4) would pass column 5,
        ' the last of 6.
        Assert.Throws(Of ArgumentException)(Sub() g.Cell(2, 2).MergeRight = 1)
        Assert.Throws(Of ArgumentException)(Sub() g.Cell(6, 4).MergeRight = 2)
        ' A merge's frame is its outline: the sides inside the block keep their width.
        g.Cell(1, 1).AllFrameStyle.Width = 2
        ' The block's bottom is (4,2)'s top and its right is (2,3)'s left, both now 2; (2,2)'s top
        ' lies inside the block and stays 1.
        Assert.Equal({2, 2, 1}, {g.Cell(4, 2).TopFrameStyle.Width, g.Cell(2, 3).LeftFrameStyle.Width, g.Cell(2, 2).TopFrameStyle.Width})
        g.Draw()
        g.Focusing.SetFocus(3, 2)
        ' Focusing a covered cell moves the focus to the origin; once the merge is removed, (3,1)
        ' is focused as asked.
        Assert.Equal({1, 1}, {g.Focusing.Row, g.Focusing.Col})
        g.Cell(1, 1).MergeDown = 0
        g.Cell(1, 1).MergeRight = 0
        g.Focusing.SetFocus(3, 1)
        Assert.Equal({3, 1}, {g.Focusing.Row, g.Focusing.Col})
        g.FindForm.Close()
    End Sub

    <Fact>
    Public Sub Sample05FocusesClicksAndDragsByTheChosenMethodOverGradientHeaders()
        DoubleClickMenuRow(5)
        Dim f = Forms.sample05
        Dim g As RaltaLia = f.RaltaLia1
        Dim b As Bitmap = Picture(g)
        ' The last fixed row shades its bottom and the fixed column its right side.
        Dim h As Point = CellAt(g, 2, 3), v As Point = CellAt(g, 3, 1)
        For i As Integer = 0 To 2
            Dim shade As Integer = Lightness(g, Color.FromArgb(247, 248, 250), g.Drawing.ShadowBackColorGradient(i)).ToArgb
            Assert.Equal({shade, shade}, {b.GetPixel(h.X + 30, h.Y - 4 + i).ToArgb, b.GetPixel(v.X - 4 + i, v.Y + 12).ToArgb})
        Next
        ' Per ComboBox1 item: after a click on (3,2), after a drag from (3,2) to (5,4).
        Dim expected As String() = {"- -", "3,2-3,2 5,4-5,4", "3,2-3,2 3,2-5,4", "3,1-3,5 3,1-5,5", "2,2-15,2 2,2-15,4", "3,1-3,5 5,1-5,5", "2,2-15,2 2,4-15,4"}
        For m As Integer = 0 To 6
            f.ComboBox1.SelectedIndex = m
            g.Focusing.SetNoFocus()
            Click(g, 3, 2)
            Dim clicked As String = Focused(g)
            Click(g, 3, 2, 5, 4)
            Assert.Equal(f.ComboBox1.Text & expected(m), f.ComboBox1.Text & clicked & " " & Focused(g))
        Next
        f.Close()
    End Sub

    <Fact>
    Public Sub HeaderClicksSelectWholeLinesOrAllBySelectionMethod()
        DoubleClickMenuRow(5)
        Dim f = Forms.sample05
        Dim g As RaltaLia = f.RaltaLia1
        ' Per ComboBox2 item (rows) and ComboBox1 item: C = a column header click selects the
        ' column, R = a row header click the row, A = a corner click all cells.
        Dim expected As String(,) = {
            {"---", "---", "---", "---", "---", "---", "---"},
            {"---", "---", "CR-", "-R-", "C--", "-R-", "C--"},
            {"---", "---", "CRA", "-RA", "C-A", "-R-", "C--"}}
        For s As Integer = 0 To 2
            f.ComboBox2.SelectedIndex = s
            For m As Integer = 0 To 6
                f.ComboBox1.SelectedIndex = m
                Dim got As String = ""
                ' The header clicks: (0,3) should give column 3 over rows 2 to 15, (4,0) row 4
                ' over columns 1 to 5, and (0,0) all of rows 2 to 15 and columns 1 to 5.
                For Each t In {Tuple.Create(0, 3, "2,3-15,3", "C"), Tuple.Create(4, 0, "4,1-4,5", "R"), Tuple.Create(0, 0, "2,1-15,5", "A")}
                    g.Focusing.SetNoFocus()
                    Click(g, t.Item1, t.Item2)
                    ' A match adds its letter; anything else adds the actual focus text, so a
                    ' failure shows what was selected.
                    got &= If(Focused(g) = t.Item3, t.Item4, Focused(g))
                Next
                Assert.Equal(f.ComboBox2.Text & f.ComboBox1.Text & expected(s, m), f.ComboBox2.Text & f.ComboBox1.Text & got)
            Next
        Next
        f.Close()
    End Sub

    <Fact>
    Public Sub Sample10SizesItsGridAndReturnsToTheMenu()
        DoubleClickMenuRow(10)
        Dim f = Forms.Sample10
        f.Width += 40
        f.Height -= 30
        ' After the resize the grid stays 290 pixels narrower and 60 pixels lower than the form.
        Assert.Equal({f.Width - 290, f.Height - 60}, {f.RaltaLia1.Width, f.RaltaLia1.Height})
        f.Close()
        Assert.True(Forms.sample02.Visible)
        Forms.sample02.Close()
        Forms.sample01.Hide()
    End Sub

    <Fact>
    Public Sub Sample14AlignsWrapsAndLaysTextOutAgainInAWiderColumn()
        DoubleClickMenuRow(14)
        Dim g As RaltaLia = Forms.sample14.RaltaLia1
        Dim b As Bitmap = Picture(g)
        Dim cell = Function(r As Integer, c As Integer) New Rectangle(CellAt(g, r, c) + New Size(2, 2), New Size(g.Col(c).Width - 4, 56))
        ' Wrapped, wrapped, not wrapped, bold; top-aligned above centred.
        Assert.Equal({2, 2, 1, 1}, {TextLines(b, cell(0, 0)), TextLines(b, cell(0, 2)), TextLines(b, cell(1, 0)), TextLines(b, cell(3, 0))})
        ' The top-aligned (0,2) begins at least 8 pixels higher than the centred (0,0).
        Assert.True(Inset(b, cell(0, 2)) < Inset(b, cell(0, 0)) - 8)
        Assert.True(Inset(b, cell(1, 1)) > Inset(b, cell(1, 2)) + 8)
        ' The right border of column 0 dragged 220 pixels to the right.
        Dim edge As Point = CellAt(g, 0, 1) + New Size(0, 30)
        ' The pointer is moved onto the border before the press, then released 220 pixels to the
        ' right; the wider column must reach 400 and hold (0,0)'s text on one line.
        Mouse(g, "OnMouseMove", edge)
        Mouse(g, "OnMouseDown", edge)
        Mouse(g, "OnMouseMove", edge + New Size(220, 0))
        Mouse(g, "OnMouseUp", edge + New Size(220, 0))
        Assert.True(g.Col(0).Width >= 400)
        Assert.Equal(1, TextLines(Picture(g), cell(0, 0)))
        Forms.sample14.Close()
    End Sub
End Class
