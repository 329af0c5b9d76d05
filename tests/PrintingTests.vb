Imports System.Drawing.Printing
Imports System.Diagnostics
Imports ZenvoTo.RaltaLia

''' <summary>
''' The documents that samples 07 and 13 hand to their print previews, printed with the
''' preview's controller (the modal dialogs themselves stay closed), the printer, and the grid
''' drawn onto a caller's Graphics.
''' </summary>
Public Class PrintingTests
    ''' <summary>The pages of doc as a preview gets them, with the handlers' one-inch margins.</summary>
    Private Shared Function Preview(ByVal doc As PrintDocument) As Bitmap()
        doc.DefaultPageSettings.Margins = New Margins(100, 100, 100, 100)
        Dim pc As New PreviewPrintController
        doc.PrintController = pc
        doc.Print()
        Return pc.GetPreviewPageInfo().Select(Function(p) New Bitmap(p.Image)).ToArray
    End Function

    ''' <summary>Whether any pixel of x (every third one) is not white.</summary>
    Private Shared Function Inked(ByVal b As Bitmap, ByVal x As Rectangle) As Boolean
        For j As Integer = x.Top To x.Bottom - 1 Step 3
            For i As Integer = x.Left To x.Right - 1 Step 3
                If b.GetPixel(i, j).ToArgb <> Color.White.ToArgb Then Return True
            Next
        Next
        Return False
    End Function

    Private Shared Function Inside(ByVal b As Bitmap) As Rectangle
        Return New Rectangle(100, 100, b.Width - 200, b.Height - 200)
    End Function

    <Fact>
    Public Sub Sample07PreviewsItsThreeDocumentsWithTheGridInsideTheMargins()
        DoubleClickMenuRow(7)
        Dim f = Forms.sample07
        Dim one = Preview(f.RaltaLia1.Printing.PrintDocument)
        Dim all = Preview(f.RaltaLia1.Printing.PrintDocumentForAll)
        Dim own = Preview(f.PrintDocument1)
        f.Close()
        ' Sample06's table fits on one page, so the whole grid takes one page too.
        For Each pages In {one, all, own}
            Assert.Single(pages)
            Assert.True(Inked(pages(0), Inside(pages(0))))
            Assert.False(Inked(pages(0), New Rectangle(0, 0, pages(0).Width, 95)))
            Assert.False(Inked(pages(0), New Rectangle(0, 0, 95, pages(0).Height)))
        Next
        ' PrintDocument1's PrintPage draws through DrawForPrint the same page as the grid's document.
        For y As Integer = 100 To 900 Step 7
            For x As Integer = 100 To 700 Step 7
                Assert.Equal(one(0).GetPixel(x, y), own(0).GetPixel(x, y))
            Next
        Next
    End Sub

    <Fact>
    Public Sub ForAllEndsAPageAtTheLastWholeColumn()
        DoubleClickMenuRow(7)
        Dim f = Forms.sample07
        f.RaltaLia1.Col(0).Width = 310
        Dim pages = Preview(f.RaltaLia1.Printing.PrintDocumentForAll)
        f.Close()
        ' Columns 0 to 5 end at 101 + 310 + 5 * 60 = 711 with their closing line and, at 712, its
        ' shadow. Column 6 would cross the margin, so nothing of it may follow.
        Assert.Equal(2, pages.Length)
        Assert.True(Inked(pages(0), New Rectangle(711, 100, 1, 700)))
        Assert.False(Inked(pages(0), New Rectangle(713, 100, pages(0).Width - 813, pages(0).Height - 200)))
        ' Page 2 starts with column 6: columns 6 to 9 end at 101 + 4 * 60 = 341.
        Assert.True(Inked(pages(1), New Rectangle(341, 100, 1, 700)))
        Assert.False(Inked(pages(1), New Rectangle(343, 100, 300, pages(1).Height - 200)))
    End Sub

    <Fact>
    Public Sub Sample13PreviewsTheBarcodeGrid()
        DoubleClickMenuRow(13)
        Dim pages = Preview(Forms.sample13.RaltaLia1.Printing.PrintDocumentForAll)
        Forms.sample13.Close()
        Assert.Single(pages)
        Assert.True(Inked(pages(0), Inside(pages(0))))
    End Sub

    <Fact>
    Public Sub PrintingTheGridsDocumentReachesThePrinter()
        Dim done = Function() As Integer
                       Dim p = Process.Start(New ProcessStartInfo("lpstat", "-W completed -o") With {.UseShellExecute = False, .RedirectStandardOutput = True})
                       Dim n = p.StandardOutput.ReadToEnd.Split({vbLf}, StringSplitOptions.RemoveEmptyEntries).Length
                       p.WaitForExit()
                       Return n
                   End Function
        Dim before = done()
        DoubleClickMenuRow(7)
        Dim doc = Forms.sample07.RaltaLia1.Printing.PrintDocument
        Assert.True(doc.PrinterSettings.IsValid)
        ' What the preview's print button does: the same document through the standard controller.
        doc.PrintController = New StandardPrintController
        doc.Print()
        Forms.sample07.Close()
        Dim t = Stopwatch.StartNew
        While done() = before AndAlso t.ElapsedMilliseconds < 30000
            Threading.Thread.Sleep(200)
        End While
        Assert.True(done() > before)
    End Sub

    <Fact>
    Public Sub ForAllPagesAcrossThenDownAndPutsTheGridBackWhileTheOtherPrintsOnePage()
        Dim g = NewGrid(60, 15)
        For r As Integer = 0 To 59
            For c As Integer = 0 To 14
                g.Values.ValueString(r, c) = r & "_" & c
            Next
        Next
        g.Grid.TopRow = 5
        g.Draw()
        Dim all = Preview(g.Printing.PrintDocumentForAll)
        ' Columns 0 to 9 and rows 0 to 39 take a page: right, then down, then right.
        Assert.Equal(4, all.Length)
        Assert.True(all.All(Function(p) Inked(p, New Rectangle(100, 100, 100, 100))))
        Assert.True(Inked(all(0), New Rectangle(500, 150, 200, 800)) AndAlso Inked(all(2), New Rectangle(500, 150, 200, 300)))
        Assert.False(Inked(all(1), New Rectangle(500, 150, 200, 800)) OrElse Inked(all(3), New Rectangle(500, 150, 200, 800)))
        Assert.True(Inked(all(0), New Rectangle(150, 700, 200, 300)))
        Assert.False(Inked(all(2), New Rectangle(150, 700, 200, 300)))
        Assert.Equal({5, 0}, {g.Grid.TopRow, g.Grid.LeftCol})
        Assert.Equal(New Size(560, 360), g.Size)
        Assert.True(g.Visible)
        ' Reading PrintDocument switches the same document back to the visible part on one page.
        Dim one = Preview(g.Printing.PrintDocument)
        Assert.Single(one)
        Assert.True(Inked(one(0), New Rectangle(100, 700, 600, 300)))
        g.FindForm.Close()
    End Sub

    <Fact>
    Public Sub DrawForGraphicsPaintsTheGridOnWhiteAndKeepsItsBackColor()
        Dim g = NewGrid(3, 2)
        g.BackColor = Color.Red
        g.Values.ValueString(0, 0) = "WWWW"
        Dim b = Picture(g)
        Assert.Equal(Color.Red, g.BackColor)
        Assert.Equal(Color.White.ToArgb, b.GetPixel(g.Width - 3, g.Height - 3).ToArgb)
        Dim x = g.Cell(0, 0).InnerRect
        x.Offset(-g.Left, -g.Top)
        Assert.True(Inked(b, x))
        g.FindForm.Close()
    End Sub
End Class
