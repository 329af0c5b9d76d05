Imports ZenvoTo.RaltaLia

Public Class RaltaLiaTests
    <Fact>
    Public Sub GridDrawsCellsMergesAndFixedRowWithTheirBackColours()
        Dim g = NewGrid()
        ' The automatic fixed-row colouring is turned off, so the blue given to row 0 is the
        ' colour that gets drawn.
        g.Grid.FixedLineBackColorAutoSet = False
        g.FixedRows = 1
        g.Row(0).BackColor = Color.Blue
        g.Cell(2, 1).BackColor = Color.Red
        g.Cell(2, 1).MergeRight = 2
        g.Cell(2, 1).MergeDown = 1
        g.Values.ValueString(2, 1) = "x"
        g.Draw()
        Dim p = Picture(g)
        ' The covered corner cell (3, 3) takes the anchor's colour.
        Dim r = g.Cell(3, 3).InnerRect
        Assert.Equal(Color.Red.ToArgb, p.GetPixel(r.Right - 3, r.Bottom - 3).ToArgb)
        ' The pixel 6 above the inner top of cell (1, 4) lies in fixed row 0, so it must be blue.
        Assert.Equal(Color.Blue.ToArgb, p.GetPixel(g.Cell(1, 4).InnerRect.Left + 3, g.Cell(1, 4).InnerRect.Top - 6).ToArgb)
        ' Cell (4, 3) lies just below the merge, which covers only rows 2 and 3, so it must not be
        ' red.
        Assert.NotEqual(Color.Red.ToArgb, p.GetPixel(g.Cell(4, 3).InnerRect.Left + 3, g.Cell(4, 3).InnerRect.Top + 3).ToArgb)
        Assert.Equal(2, g.Cell(2, 1).MergeRight)
        Assert.Equal(1, g.Cell(2, 1).MergeDown)
        g.FindForm.Close()
    End Sub

    <Fact>
    Public Sub ValuesFollowRowsAndColsAsTheyGrowAndShrink()
        Dim g = NewGrid(10, 5)
        g.Values.ValueString(9, 4) = "last"
        ' Storing Nothing reads back as "".
        g.Values.ValueString(1, 1) = Nothing
        Assert.Equal("", g.Values.ValueString(1, 1))
        Assert.Equal("last", g.Values.ValueString(9, 4))
        g.Rows = 5
        g.Cols = 3
        Assert.Equal(5, g.Rows)
        g.Rows = 10
        g.Cols = 5
        ' Shrinking to 5 by 3 dropped the value at (9, 4), so regrowing gives an empty cell.
        Assert.Equal("", g.Values.ValueString(9, 4))
        g.FindForm.Close()
    End Sub

    <Fact>
    Public Sub AccessOutsideTheGridRaisesItsOwnErrorWithItsMessage()
        Dim g = NewGrid(3, 3)
        ' With 3 rows, row 3 is one past the last, and an InvalidAccessException carries the
        ' message.
        Assert.Equal("The first row is out of range.", Assert.Throws(Of InvalidAccessException)(Function() g.Cell(3, 0)).Message)
        Assert.Equal("The column is out of range.", Assert.Throws(Of InvalidAccessException)(Function() g.Cell(0, -1)).Message)
        Assert.Throws(Of InvalidAccessException)(Function() g.Values.ValueString(0, 3))
        g.FindForm.Close()
    End Sub
End Class
