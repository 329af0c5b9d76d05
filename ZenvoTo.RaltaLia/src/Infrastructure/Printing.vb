' Prints the grid through the RaltaLia's PrintDocument, either as one page of the current view or
' as the whole grid split across pages. Both document accessors return the same document and only
' set a flag, so the mode PrintPage uses is decided by whichever accessor was read last.
' Whole-grid mode keeps state between page calls: the grid's original size and scroll position,
' and the previous page's top-left and bottom-right cells, which decide where the next page
' starts.
Namespace Infrastructure

    Public Class Printing

        Private CKG As RaltaLia

        ''' <summary>
        ''' Mode flag read by PrintPage; set by whichever document accessor was read last.
        ''' </summary>
        Private IsPrintDocumentAll As Boolean
        Private OrgGridSize As Size
        Private OrgTopLeft As Point

        ''' <summary>
        ''' True from the first to the last page of a whole-grid print. LastTopLeft and
        ''' LastRightBottom hold the previous page's corner cells, with the column in X and the row
        ''' in Y.
        ''' </summary>
        Private IsPrintAll As Boolean
        Private LastRightBottom As Point
        Private LastTopLeft As Point

    #Region "Public"

        Public ReadOnly Property PrintDocument() As System.Drawing.Printing.PrintDocument
            Get
                IsPrintDocumentAll = False
                Return CKG.PrintDocument
            End Get
        End Property

        Public ReadOnly Property PrintDocumentForAll() As System.Drawing.Printing.PrintDocument
            Get
                IsPrintDocumentAll = True
                Return CKG.PrintDocument
            End Get
        End Property

        Friend Sub PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
            If IsPrintDocumentAll Then
                PrintPageAll(sender, e)
            Else
                PrintPageA(sender, e, False)
            End If
        End Sub

        ''' <summary>
        ''' Prints one page per call. It moves right across the columns first, then down to the next
        ''' band of rows, starting each band again at the first non-fixed column.
        ''' </summary>
        Private Sub PrintPageAll(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)

            If IsPrintAll = False Then
                CKG.DrawingA.NeverDraw = True
                CKG.Visible = False
                OrgGridSize = CKG.Size
                OrgTopLeft.X = CKG.DicGrid.LeftCol
                OrgTopLeft.Y = CKG.DicGrid.TopRow
                IsPrintAll = True
                CKG.DicGrid.TopRow = CKG.DicGrid.FixedRows
                CKG.DicGrid.LeftCol = CKG.DicGrid.FixedCols
            ElseIf LastRightBottom.X <> CKG.DicGrid.Cols - 1 Then
                CKG.DicGrid.TopRow = LastTopLeft.Y
                CKG.DicGrid.LeftCol = CKG.ZenneRen.NextVisibleCol(LastRightBottom.X)
            Else
                CKG.DicGrid.TopRow = CKG.ZenneRen.NextVisibleRow(LastRightBottom.Y)
                CKG.DicGrid.LeftCol = CKG.DicGrid.FixedCols
            End If

            LastTopLeft.Y = CKG.DicGrid.TopRow
            LastTopLeft.X = CKG.DicGrid.LeftCol

            CKG.Size = e.MarginBounds.Size
            ' サイズが変わるのみの場合、スクロールバーの処理をスルーしてしまう為、ここで MakeData を呼ぶ
            CKG.DrawingA.MakeData()


            ' If the last laid-out row ends past the page height, it is only partly visible, so
            ' the page is cut at the end of the row before it and that earlier row becomes the
            ' last printed. For example, with height 1000 and the last two rows ending at 980 and
            ' 1030, the height becomes 980 and the next band starts with the cut row.
            If CKG.Height < CKG.DrawingA.DAT_ArrayRow(CKG.DrawingA.DAT_ArrayRow.GetUpperBound(0)).LocationPlusSize Then
                CKG.Height = CKG.DrawingA.DAT_ArrayRow(CKG.DrawingA.DAT_ArrayRow.GetUpperBound(0) - 1).LocationPlusSize
                LastRightBottom.Y = CKG.DrawingA.DAT_ArrayRow(CKG.DrawingA.DAT_ArrayRow.GetUpperBound(0) - 1).Index

            Else
                CKG.Height = CKG.DrawingA.DAT_ArrayRow(CKG.DrawingA.DAT_ArrayRow.GetUpperBound(0)).LocationPlusSize

                LastRightBottom.Y = CKG.DrawingA.DAT_ArrayRow(CKG.DrawingA.DAT_ArrayRow.GetUpperBound(0)).Index
            End If

            ' Same trimming for columns; it also sets the column after which the next page to the
            ' right begins.
            If CKG.Width < CKG.DrawingA.DAT_ArrayCol(CKG.DrawingA.DAT_ArrayCol.GetUpperBound(0)).LocationPlusSize Then
                CKG.Width = CKG.DrawingA.DAT_ArrayCol(CKG.DrawingA.DAT_ArrayCol.GetUpperBound(0) - 1).LocationPlusSize
                LastRightBottom.X = CKG.DrawingA.DAT_ArrayCol(CKG.DrawingA.DAT_ArrayCol.GetUpperBound(0) - 1).Index
            Else
                CKG.Width = CKG.DrawingA.DAT_ArrayCol(CKG.DrawingA.DAT_ArrayCol.GetUpperBound(0)).LocationPlusSize
                LastRightBottom.X = CKG.DrawingA.DAT_ArrayCol(CKG.DrawingA.DAT_ArrayCol.GetUpperBound(0)).Index
            End If

            ' The page is drawn at the trimmed size, 3 pixels more to keep the last column's and
            ' row's closing line and its shadow past LocationPlusSize. HasMorePages is set just
            ' below, after drawing.
            CKG.DrawingA.DrawForPrint(e, e.MarginBounds.Size - CKG.Size - New Size(3, 3))

            ' Once the last printed column and row both reach FocusingA's end column and end row,
            ' the original scroll position, size and visibility are restored and the mode is reset
            ' for the next print.
            If LastRightBottom.X >= CKG.FocusingA.RightEndCol AndAlso LastRightBottom.Y >= CKG.FocusingA.BottomEndRow Then
                e.HasMorePages = False
                CKG.DicGrid.TopRow = OrgTopLeft.Y
                CKG.DicGrid.LeftCol = OrgTopLeft.X
                CKG.DrawingA.NeverDraw = False
                CKG.Visible = True
                CKG.Size = OrgGridSize
                IsPrintAll = False
            Else
                e.HasMorePages = True
            End If

        End Sub

        ''' <summary>
        ''' Draws the current view once and reports HasMorePages as given. Through PrintPage this is
        ''' always False, so that path prints a single page.
        ''' </summary>
        Private Sub PrintPageA(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs, ByVal HasMorePages As Boolean)
            CKG.DrawingA.DrawForPrint(e)
            e.HasMorePages = HasMorePages
        End Sub

        ''' <summary>
        ''' Public entry that lets the caller choose HasMorePages itself.
        ''' </summary>
        Public Sub DrawForPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs, ByVal HasMorePages As Boolean)
            PrintPageA(sender, e, HasMorePages)
        End Sub

        Public Sub DrawForGraphics(ByRef g As Graphics)
            CKG.DrawingA.DrawForGraphics(g)
        End Sub

    #End Region


    #Region "Private"

        Public Sub New(ByVal RaltaLiaA As RaltaLia)
            CKG = RaltaLiaA
        End Sub

    #End Region

    End Class

End Namespace
