Imports ZenvoTo.RaltaLia
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' A shown form holding one grid, as the sample forms hold theirs, and its picture.
''' </summary>
Module GridFixture
    Function NewGrid(Optional ByVal rows As Integer = 10, Optional ByVal cols As Integer = 5) As RaltaLia
        Dim f As New Form With {.Width = 600, .Height = 400}
        Dim g As New RaltaLia With {.Width = 560, .Height = 360}
        f.Controls.Add(g)
        f.Show()
        g.Rows = rows
        g.Cols = cols
        Return g
    End Function

    Function Picture(ByVal g As RaltaLia) As Bitmap
        Dim b As New Bitmap(g.Width, g.Height)
        Using gr As Graphics = Graphics.FromImage(b)
            g.Printing.DrawForGraphics(gr)
        End Using
        Return b
    End Function
End Module
