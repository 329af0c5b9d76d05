Imports System.Data.OleDb
Imports System.IO
Imports ZenvoTo.RaltaLia

''' <summary>
''' Samples 06, 08, 09, 12 and 13 as the menu opens them (their data read from Sample1.mdb, the grid
''' they draw), then the expression engine, the chart classes and the cell types they rest on.
''' </summary>
Public Class DataSampleTests
    Private Shared Function Open(ByVal n As Integer) As RaltaLia
        DoubleClickMenuRow(n)
        Return CType(SampleForm(n).Controls("RaltaLia1"), RaltaLia)
    End Function

    ''' <summary>Cell (r, c) in the grid's own picture.</summary>
    Private Shared Function Rect(ByVal g As RaltaLia, ByVal r As Integer, ByVal c As Integer) As Rectangle
        ' InnerRect is measured from the grid's parent, so taking off the grid's Left and Top
        ' moves it into the picture's coordinates: an InnerRect at (110, 40) in a grid at (10, 20)
        ' becomes (100, 20).
        Dim x = g.Cell(r, c).InnerRect
        x.Offset(-g.Left, -g.Top)
        Return x
    End Function

    Private Shared Function Pixels(ByVal p As Bitmap, ByVal x As Rectangle) As Color()
        Return Enumerable.Range(x.Top, x.Height).SelectMany(Function(j) Enumerable.Range(x.Left, x.Width).Select(Function(i) p.GetPixel(i, j))).ToArray
    End Function

    Private Shared Function Count(ByVal p As Bitmap, ByVal x As Rectangle, ByVal c As Color) As Integer
        ' Compared by ToArgb because Color equality also weighs whether a colour is named, and
        ' bitmap pixels never are.
        Return Pixels(p, x).Where(Function(k) k.ToArgb = c.ToArgb).Count
    End Function

    Private Shared Function Ink(ByVal g As RaltaLia, ByVal r As Integer, ByVal c As Integer) As String
        ' A fingerprint of one cell's drawn pixels, equal for two cells or two draws only if they
        ' look identical pixel for pixel.
        Return String.Join(",", Pixels(Picture(g), Rect(g, r, c)).Select(Function(k) k.ToArgb))
    End Function

    <Fact>
    Public Sub Sample06FillsTheLandPricesUnderFourHeaderRowsAndMarksFiguresBelowTheNationalOnePink()
        Dim g = Open(6)
        ' Four header rows, then one row for each year from 1984 to 2000, which is 17 rows; the
        ' year in row 20 confirms this.
        Assert.Equal(4 + 17, g.Rows)
        Assert.Equal({"1984", "58.2", "41.3", "2000"}, {g.Values.ValueString(4, 0), g.Values.ValueString(4, 1), g.Values.ValueString(4, 4), g.Values.ValueString(20, 0)})
        Dim p = Picture(g)
        Dim pink = Function(r As Integer, c As Integer) p.GetPixel(Rect(g, r, c).Left + 3, Rect(g, r, c).Top + 3).ToArgb = Color.LightPink.ToArgb
        ' 1984: six-city 41.3 < 58.2, urban 60.4 > 58.2; 1987: six-city 68.3 > 67.9, urban 66.4 < 67.9.
        Assert.Equal({True, False, False, True, False}, {pink(4, 4), pink(4, 7), pink(7, 4), pink(7, 7), pink(4, 1)})
        ' The fixed header rows: a line parts columns 1 and 2 in row 3, none in row 2 under "全国".
        Dim x = Rect(g, 4, 2).Left - 2, y = Rect(g, 4, 2).Top - g.Row(3).Height \ 2
        ' x lies 2 pixels left of column 2's inner edge, on the border of columns 1 and 2; y is
        ' half of row 3's height above row 4, so inside row 3, and y less row 2's height falls
        ' inside row 2. A line there covers the AliceBlue background.
        Assert.Equal({False, True}, {p.GetPixel(x, y).ToArgb = Color.AliceBlue.ToArgb, p.GetPixel(x, y - g.Row(2).Height).ToArgb = Color.AliceBlue.ToArgb})
        ' "93" is drawn as 93.0 and the year 1984 without a decimal.
        Dim figure = Ink(g, 15, 9), year = Ink(g, 4, 0)
        g.Values.ValueString(15, 9) = "93.0"
        g.Col(0).TextStyle.FormatString = "0"
        g.Draw()
        Assert.Equal(figure, Ink(g, 15, 9))
        Assert.Equal(year, Ink(g, 4, 0))
        SampleForm(6).Close()
    End Sub

    <Fact>
    Public Sub Sample08DrawsBarsAndTheCommentAndItsCellsEditOnDoubleClick()
        Dim g = Open(8)
        Assert.Equal({"1984", "58.2", "1"}, {g.Values.ValueString(1, 0), g.Values.ValueString(1, 1), g.Values.Data(8, 1)})
        Dim p = Picture(g)
        ' The bar of 1984 is 58.2 / 104.6 of the peak's (1991, row 8); rows above 0.9 of it carry a comment.
        Dim bar = Function(r As Integer) Count(p, Rect(g, r, 1), Color.Lime)
        ' 58.2 / 104.6 is about 0.556; the range allows about 0.02 either way for whole pixels.
        Assert.InRange(bar(1) / bar(8), 0.54, 0.58)
        ' A comment is marked by red in the cell's top-right corner, read 2 pixels in from the
        ' right and 1 down.
        Dim corner = Function(r As Integer) p.GetPixel(Rect(g, r, 1).Right - 2, Rect(g, r, 1).Top + 1).ToArgb = Color.Red.ToArgb
        Assert.Equal({False, True}, {corner(1), corner(8)})
        ' The icon takes the left of the last column's cells.
        Assert.True(Pixels(p, New Rectangle(Rect(g, 1, 5).Location, New Size(16, Rect(g, 1, 5).Height))).All(Function(k) k.ToArgb = Color.White.ToArgb))
        Assert.False(Pixels(p, New Rectangle(Rect(g, 1, 5).Left + 16, Rect(g, 1, 5).Top, 30, Rect(g, 1, 5).Height)).All(Function(k) k.ToArgb = Color.White.ToArgb))
        ' The pointer on the red corner opens the comment.
        Dim ks = g.Controls.OfType(Of KsFloatingTextBox).First
        Dim pt As New Point(Rect(g, 8, 1).Right - 2, Rect(g, 8, 1).Top + 1)
        ' The pointer is put on the red corner of row 8, both on screen and in the event's
        ' coordinates.
        Cursor.Position = g.PointToScreen(pt)
        Raise(g, "OnMouseMove", New MouseEventArgs(MouseButtons.None, 0, pt.X, pt.Y, 0))
        Assert.True(ks.Visible)
        Assert.Equal("これが、バブルです。", ks.TextValue)
        g.CommentPopUp.Hide()
        ' Column 2 (購入) is the checkbox column: "0" unchecked, "" undecided, anything else checked.
        For Each t In {(1, CheckState.Checked), (5, CheckState.Indeterminate), (7, CheckState.Unchecked)}
            g.Focusing.SetFocus(t.Item1, 2)
            Raise(g, "OnDoubleClick", EventArgs.Empty)
            Assert.Equal(t.Item2, g.Focusing.EditerCheckBox.CheckState)
        Next
        ' Double-click opens the cell's editor, and moving on writes its value back; the bar has none.
        For Each c In {3, 4, 5}
            g.Focusing.SetFocus(1, c)
            Raise(g, "OnDoubleClick", EventArgs.Empty)
            Assert.True(g.Focusing.Editable)
            If c = 5 Then
                Assert.Equal("ルンルン", g.Focusing.EditerTextBox.Text)
                g.Focusing.EditerTextBox.Text = "ok"
            Else
                ' Column 3's combo box takes typed text (DropDown) and column 4's only its list
                ' (DropDownList); both have "普通" as item 1, and moving to row 2 writes it back, as
                ' it does the "ok" typed into column 5's text box.
                Assert.Equal(If(c = 3, ComboBoxStyle.DropDown, ComboBoxStyle.DropDownList), g.Focusing.EditerComboBox.DropDownStyle)
                g.Focusing.EditerComboBox.DroppedDown = True
                g.Focusing.EditerComboBox.SelectedIndex = 1
            End If
            g.Focusing.SetFocus(2, c)
            Assert.Equal(If(c = 5, "ok", "普通"), g.Values.ValueString(1, c))
        Next
        g.Focusing.SetFocus(1, 1)
        Raise(g, "OnDoubleClick", EventArgs.Empty)
        Assert.False(g.Focusing.Editable)
        SampleForm(8).Close()
    End Sub

    <Fact>
    Public Sub Sample09DrawsKen2AsPieAndBarChartsWithYearsAndPictures()
        Dim g = Open(9)
        ' 2003 from the data file: src, rc, r, w.
        Dim v = {24180, 391620, 232470, 512340}
        Dim colours = {Color.LightSalmon, Color.LightYellow, Color.LightSkyBlue, Color.LightSeaGreen}
        Assert.Equal({"2003 年度", "2005 年度", "24180"}, {g.Values.ValueString(2, 0), g.Values.ValueString(2, 4), g.Values.ValueString(3, 1)})
        Dim p = Picture(g)
        Dim pie = colours.Select(Function(c) Count(p, Rect(g, 1, 0), c)).ToArray
        Dim bar = Rect(g, 7, 0)
        ' For each colour, the number of its pixels in the pixel column 15 in from the left of
        ' cell (7, 0), which is the height of that colour's part of the bar.
        Dim runs = colours.Select(Function(c) Enumerable.Range(bar.Top, bar.Height).Count(Function(y) p.GetPixel(bar.Left + 15, y).ToArgb = c.ToArgb)).ToArray
        For i = 0 To 3
            Assert.InRange(pie(i) / pie.Sum - v(i) / v.Sum, -0.01, 0.01)
            ' One scale of 0 to 1,600,000 over the cell's height, left of the labels; the outlines take a pixel.
            Assert.InRange(runs(i) - v(i) / 1600000 * bar.Height, -2.5, 0.5)
        Next
        Assert.Equal({WallPaperPositions.Center, WallPaperPositions.Stretch, WallPaperPositions.Tile}, {1, 3, 5}.Select(Function(c) g.Cell(7, c).WallPaperPosition).ToArray)
        SampleForm(9).Close()
    End Sub

    <Fact>
    Public Sub Sample12ListsTheVoteInOrderWithDeviationAverageAndStandardDeviationFromExpressions()
        Dim g = Open(12)
        Assert.Equal({"候補者氏名", "木下", "2315"}, {g.Values.ValueString(1, 0), g.Values.ValueString(2, 0), g.Values.ValueString(2, 3)})
        ' The votes of the 15 candidates, in column 3 of rows 2 to 16, must already be in
        ' descending order.
        Dim votes = Enumerable.Range(2, 15).Select(Function(r) CDbl(g.Values.ValueString(r, 3))).ToArray
        Assert.Equal(votes.OrderByDescending(Function(x) x), votes)
        ' The standard deviation divides by 14, one less than the count, as the grid's stdiv does
        ' in the expression test, where 2, 4 and 6 give 2.
        Dim mean = votes.Average, sd = Math.Sqrt(votes.Sum(Function(x) (x - mean) ^ 2) / 14)
        ' The 15 candidates (rows 2 to 16) are followed at once by the two summary rows.
        Assert.Equal({"平均", "標準偏差", "19"}, {g.Values.ValueString(17, 0), g.Values.ValueString(18, 0), g.Rows.ToString})
        Assert.Equal(mean, CDbl(g.Values.ValueString(g.Rows - 2, 3)), 6)
        Assert.Equal(sd, CDbl(g.Values.ValueString(g.Rows - 1, 3)), 6)
        ' Column 4 holds the deviation score 10 * (votes - mean) / sd + 50; the candidate in row
        ' 16 has 786 votes.
        Assert.Equal(10 * (786 - mean) / sd + 50, CDbl(g.Values.ValueString(16, 4)), 6)
        SampleForm(12).Close()
    End Sub

    <Fact>
    Public Sub Sample13DrawsEachBarcodeIntoItsCell()
        Dim g = Open(13)
        g.Height = 8 * 90 + 20
        g.Draw()
        Dim p = Picture(g)
        For r = 0 To 7
            ' More than 300 dark pixels (brightness under 0.3) in column 1 count as a drawn
            ' barcode; the row's text in column 0 names any row that fails.
            Assert.True(Pixels(p, Rect(g, r, 1)).Count(Function(k) k.GetBrightness < 0.3) > 300, g.Values.ValueString(r, 0))
        Next
        SampleForm(13).Close()
    End Sub

    <Fact>
    Public Sub DataFileReportsAMissingFileTableOrColumn()
        ' The quotes around Data Source are stripped before the file is looked for; NoSuch.mdb is
        ' absent from the temp folder, so Open throws.
        Dim con As New OleDbConnection With {.ConnectionString = "Provider=""Microsoft.ACE.OLEDB.12.0"";Data Source=""" & Path.Combine(Path.GetTempPath(), "NoSuch.mdb") & """"}
        Assert.Throws(Of FileNotFoundException)(Sub() con.Open())
        con.ConnectionString = "Data Source=" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Sample1.mdb")
        con.Open()
        Dim cmd = con.CreateCommand()
        ' An unknown table fails in ReadTable, and an unknown column of ken2 fails in ColumnIndex.
        For Each sql In {"select y,src from nosuch", "select y,nosuch from ken2"}
            cmd.CommandText = sql
            Assert.Throws(Of InvalidOperationException)(Function() cmd.ExecuteReader())
        Next
    End Sub

    <Fact>
    Public Sub ExpressionsFollowOperatorPrecedenceFunctionsAndCellReferences()
        Dim g = NewGrid(5, 3)
        g.Values.ValueString(0, 0) = "2"
        g.Values.ValueString(1, 0) = "4"
        g.Values.ValueString(2, 0) = "6"
        g.Values.ValueString(3, 0) = "x"
        ' (0,2) becomes 4 * 10 = 40, and "cell(0,2)+rows*cols" adds 5 * 3 = 15 to it, giving 55.
        g.Values.Expression(0, 2) = "cell(1,0)*10"
        ' Traces: 2^3^2 is (2^3)^2 = 64, not 2^9; "2*7 mod 4" is 14 mod 4 = 2, not 2 * 3; 8/2/2
        ' and 1-2-3 also go left to right; round(2.5) rounds half to even. From (3,1),
        ' cell(currow-1,curcol-1) is (2,0), which holds 6. The ranges from (0,0) to (3,0) take 2,
        ' 4 and 6 and skip "x": sum 12, count 3, average 4, max less min 4, stdiv 2.
        For Each t In {({"1+2*3", "7"}), ({"(1+2)*3", "9"}), ({"2^3^2", "64"}), ({"2+3^2", "11"}), ({"2*7 mod 4", "2"}),
                       ({"-3*(2+1)", "-9"}), ({"8/2/2", "2"}), ({"1-2-3", "-4"}), ({"sqrt(16)+abs(-2)", "6"}), ({"pow(2,10)", "1024"}),
                       ({"round(2.5)", "2"}), ({"cell(currow-1,curcol-1)", "6"}), ({"cell(0,2)+rows*cols", "55"}),
                       ({"sum(0,0,3,0)", "12"}), ({"average(0,0,3,0)", "4"}), ({"max(0,0,3,0)-min(0,0,3,0)", "4"}),
                       ({"count(0,0,3,0)", "3"}), ({"stdiv(0,0,3,0)", "2"})}
            g.Values.Expression(3, 1) = t(0)
            g.Draw()
            Assert.Equal(t(1), g.Values.ValueString(3, 1))
        Next
        g.FindForm.Close()
        ' An unfinished formula, unpaired parentheses, an unknown function, the wrong number of
        ' arguments, a reference to the cell itself or outside the grid. A grid whose Draw failed
        ' draws no more, so each gets its own.
        For Each bad In {"1+", "(1+2", "foo(1)", "abs(1,2)", "2sqrt(4)", "cell(3,1)", "cell(9,0)"}
            g = NewGrid(5, 3)
            g.Values.Expression(3, 1) = bad
            ' 2sqrt(4) has no operator between the number and the function; cell(3,1) is the
            ' formula's own cell, and row 9 is past the grid's 5 rows.
            Assert.Throws(Of InvalidAccessException)(Sub() g.Draw())
            g.FindForm.Close()
        Next
    End Sub

    <Fact>
    Public Sub ExpressionsGiveTheSameNumbersWhereTheDecimalSeparatorIsAComma()
        Dim old = Threading.Thread.CurrentThread.CurrentCulture
        ' The "1.5" in the formula must still read as one and a half, and CDbl below parses the
        ' result by de-DE rules as well.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            Dim g = NewGrid(5, 3)
            For Each t In {({"pi*2", 2 * Math.PI}), ({"sqrt(pi)+1.5", Math.Sqrt(Math.PI) + 1.5})}
                g.Values.Expression(3, 1) = CStr(t(0))
                g.Draw()
                Assert.Equal(CDbl(t(1)), CDbl(g.Values.ValueString(3, 1)), 6)
            Next
            g.FindForm.Close()
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = old
        End Try
    End Sub

    <Fact>
    Public Sub ChartsGiveEachElementItsShareOfTheImage()
        Dim pie As New PieChart With {.Size = New Size(100, 100), .FrameColor = Color.Empty}
        pie.Elements = {New PieChart.PieChartElement With {.Value = 1, .PieColor = Color.Red}, New PieChart.PieChartElement With {.Value = -5, .PieColor = Color.Green},
                        New PieChart.PieChartElement With {.Value = 1, .PieColor = Color.Blue}, New PieChart.PieChartElement With {.Value = 2, .PieColor = Color.Black}}
        Dim img = CType(pie.DrawImage, Bitmap), all = New Rectangle(0, 0, 100, 100)
        ' The elements are 1, -5, 1 and 2: the negative one gets no pixels and the rest split the
        ' circle 1 : 1 : 2, so red and blue each come to half of black.
        Dim shares = {Color.Red, Color.Green, Color.Blue, Color.Black}.Select(Function(c) Count(img, all, c)).ToArray
        Assert.Equal(0, shares(1))
        Assert.InRange(shares(0) / shares(3), 0.48, 0.52)
        Assert.InRange(shares(2) / shares(3), 0.48, 0.52)
        ' Bars stack from the bottom; the part above Maximum is cut off.
        Dim bars As New BarChart With {.Size = New Size(10, 100), .Maximum = 100, .FrameColor = Color.Empty}
        bars.Elements = {New BarChart.BarChartElement With {.Value = 20, .BarColor = Color.Red}, New BarChart.BarChartElement With {.Value = 30, .BarColor = Color.Blue},
                         New BarChart.BarChartElement With {.Value = 70, .BarColor = Color.Black}}
        img = CType(bars.DrawImage, Bitmap)
        ' 100 pixels over a Maximum of 100 is one pixel per unit: red fills y 80 to 99 and blue 50
        ' to 79, while black, 70 high, has only y 0 to 49 left, hence 20, 30 and 50 pixels.
        Assert.Equal({Color.Red, Color.Red, Color.Blue, Color.Black}.Select(Function(c) c.ToArgb), {99, 80, 79, 0}.Select(Function(y) img.GetPixel(5, y).ToArgb))
        Assert.Equal({20, 30, 50}, {Color.Red, Color.Blue, Color.Black}.Select(Function(c) Count(img, New Rectangle(5, 0, 1, 100), c)))
        ' With Minimum equal to Maximum there is no range, and no bar.
        bars.Minimum = 100
        img = CType(bars.DrawImage, Bitmap)
        Assert.Equal(0, Count(img, New Rectangle(5, 0, 1, 100), Color.Red))
    End Sub

    <Fact>
    Public Sub CellTypesDrawTheirValue()
        Dim g = NewGrid(4, 3)
        g.Col(0).CellType = CellTypes.ProgressBar
        g.Values.Data(0, 0) = "0.25"
        g.Values.Data(1, 0) = "0.5"
        g.Values.Data(2, 0) = "1.5"
        g.Values.Data(3, 0) = "abc"
        g.Values.ValueString(2, 0) = "x"
        ' A format applies to numbers ("0.0", "#,###") and leaves other text alone.
        g.Col(1).TextStyle.FormatString = "0.0"
        g.Values.ValueString(0, 1) = "93"
        g.Values.ValueString(0, 2) = "93.0"
        g.Values.ValueString(1, 1) = "ab"
        g.Values.ValueString(1, 2) = "ab"
        g.Cell(2, 1).TextStyle.FormatString = "#,###"
        g.Values.ValueString(2, 1) = "24180"
        g.Values.ValueString(2, 2) = "24,180"
        g.Draw()
        Dim p = Picture(g)
        Dim bar = Function(r As Integer) Count(p, Rect(g, r, 0), Color.Lime)
        ' 0.5 against 0.25 should give twice the bar pixels, within 0.1.
        Assert.InRange(bar(1) / bar(0), 1.9, 2.1)
        ' Data outside 0 to 1 or not a number shows N/A instead of the bar and value.
        Assert.Equal({0, 0}, {bar(2), bar(3)})
        ' Rows 2 and 3 are drawn identically although row 2's value text was set to "x", so the
        ' value itself is not drawn.
        Assert.Equal(Ink(g, 3, 0), Ink(g, 2, 0))
        For r = 0 To 2
            ' Column 1 formats its values and column 2 holds the expected text, row by row: "93"
            ' becomes "93.0", "ab" is unchanged, and "24180" under (2,1)'s own "#,###" becomes
            ' "24,180".
            Assert.Equal(Ink(g, r, 2), Ink(g, r, 1))
        Next
        g.FindForm.Close()
    End Sub
End Class
