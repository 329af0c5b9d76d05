Imports ZenvoTo.RaltaLia

Public Class RaltaLiaTests
    <Fact>
    Public Sub GridDrawsItsCellsWithTheirBackColour()
        Dim g = NewGrid()
        g.Cell(2, 1).BackColor = Color.Red
        g.Cell(2, 1).Value = "x"
        g.Draw()
        Dim p = Picture(g)
        Dim r = g.Cell(2, 1).InnerRect
        Assert.Equal(Color.Red.ToArgb, p.GetPixel(r.Left + 2, r.Bottom - 3).ToArgb)
    End Sub
End Class
