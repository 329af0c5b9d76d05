' Draws a grid's focus or selection frame, lays out the vertical and horizontal scroll bars
' against the grid frame, and handles middle-button panning and scroll-bar events. DrawScrollBar
' reads the cell layout in DAT_ArrayCell and the frame rectangle DAT_GridFlameStyle.AreaRect,
' records how many rows and columns are seen, sets each bar's range through ScrollIndexA, and
' stores the frame minus the bars in AreaRect2, which PreviewLargeDecrementRow measures against.
' The scroll and pan handlers change CKG.DicGrid.TopRow or LeftCol and then call Draw.
' IsNowScrolling stops nested scroll handling, and PanVisibleA is shared between DrawPan's loop
' and DrawScrollBar's pan marker.
Option Explicit On
Option Infer Off

Imports System
Imports System.Data
Imports System.Math
Imports System.Drawing
Imports System.Drawing.Font
Imports System.Drawing.Color
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports System.Threading
Imports System.Drawing.Image
Imports ZenvoTo.RaltaLia.Infrastructure

Namespace Infrastructure
Partial Public Class Drawing

    ''' <summary>
    ''' Write-only, so callers can set this hook object but never read it back through the property.
    ''' </summary>
    Public WriteOnly Property AddInForEndOfDraw() As Object
        Set(ByVal AddInForEndOfDrawD As Object)
            AddInForEndOfDrawA = AddInForEndOfDrawD
        End Set
    End Property
    Public WriteOnly Property AddInForFirstOfDraw() As Object
        Set(ByVal AddInForFirstOfDrawD As Object)
            AddInForFirstOfDrawA = AddInForFirstOfDrawD
        End Set
    End Property
    ''' <summary>
    ''' フォーカス(セルカーソル)などの矩形、選択色の矩形
    ''' </summary>
    ''' <param name="CellPosD">範囲を表すCellAreaオブジェクト</param>
    ''' <param name="FrameShowD">枠の表示指定</param>
    ''' <param name="FlameColor">枠色</param>
    ''' <param name="DFRRectangleD">処理結果</param>
    ''' <param name="RectLineWidthA">線幅の指定</param>
    ''' <remarks></remarks>
    Friend Sub DrawFocusRect(ByVal CellPosD As CellArea, ByVal FrameShowD As FrameShow, ByVal FlameColor As Color, ByRef DFRRectangleD As Rectangle, ByVal RectLineWidthA As Integer, ByVal FillA As Boolean)
        ' A Row1 of -1 marks an empty range, so nothing is drawn and DFRRectangleD keeps whatever
        ' the caller passed in.
        If CellPosD.Row1 = -1 Then
            Exit Sub
        End If
        Try
            ' The top-left cell's rectangle starts the result; for a single cell it is also the
            ' final rectangle, because the resize below is skipped.
            DFRRectangleD = CKG.DrawingA.DAT_ArrayCell(CellPosD.Row1, CellPosD.Col1).AreaRect
            ' When the bottom-right cell is merged, its MergeRow and MergeCol go through
            ' PosFromIndex, and the cell found there supplies the far corner instead of the cell's
            ' own rectangle.
            If CKG.DrawingA.DAT_ArrayCell(CellPosD.Row2, CellPosD.Col2).MergeData.IsMerged Then
                DFRPositionInfo = CKG.ZenneRen.PosFromIndex(CKG.DrawingA.DAT_ArrayCell(CellPosD.Row2, CellPosD.Col2).MergeData.MergeRow, _
                 CKG.DrawingA.DAT_ArrayCell(CellPosD.Row2, CellPosD.Col2).MergeData.MergeCol)
                DFRRectangleB = CKG.DrawingA.DAT_ArrayCell(DFRPositionInfo.RowPos, DFRPositionInfo.ColPos).AreaRect
            Else
                DFRRectangleB = CKG.DrawingA.DAT_ArrayCell(CellPosD.Row2, CellPosD.Col2).AreaRect
            End If
        Catch ex As Exception
            ' An index beyond DAT_ArrayCell's bounds ends the draw silently; any other exception
            ' is rethrown.
            If ex.GetType.Name = "IndexOutOfRangeException" Then
                Exit Sub
            Else
                Throw ex
            End If
        End Try
        ' The brush is created only after the lookups succeed, so the two early exits above have
        ' nothing to dispose.
        DFRSolidBrush = New SolidBrush(FlameColor)
        ' For a multi-cell range, width and height run from the top-left cell's Left and Top to
        ' the far cell's Right and Bottom; e.g. Left 10 and far Right 90 give width 80.
        If CellPosD.Row1 <> CellPosD.Row2 OrElse CellPosD.Col1 <> CellPosD.Col2 Then
            DFRRectangleD.Width = DFRRectangleB.Right - DFRRectangleD.Left
            DFRRectangleD.Height = DFRRectangleB.Bottom - DFRRectangleD.Top
        End If
        ' Each edge is a filled strip RectLineWidthA thick, drawn outside the cell area. Top and
        ' bottom strips are widened by twice the line width so the corners are covered; e.g. a
        ' rectangle at (10,20) sized 80×30 with width 2 gives a top strip at (8,18) sized 84×2.
        If FrameShowD.FTop Then
            DFRRect.Height = RectLineWidthA
            DFRRect.Width = DFRRectangleD.Width + RectLineWidthA * 2
            DFRRect.X = DFRRectangleD.Left - RectLineWidthA
            DFRRect.Y = DFRRectangleD.Top - RectLineWidthA
            BGraphics.FillRectangle(DFRSolidBrush, DFRRect)
        End If
        ' The left strip is lengthened by twice the line width so it also fills the top-left and
        ' bottom-left corners.
        If FrameShowD.FLeft Then
            DFRRect.Width = RectLineWidthA
            DFRRect.Height = DFRRectangleD.Height + RectLineWidthA * 2
            DFRRect.X = DFRRectangleD.Left - RectLineWidthA
            DFRRect.Y = DFRRectangleD.Top - RectLineWidthA
            BGraphics.FillRectangle(DFRSolidBrush, DFRRect)
        End If
        ' Bottom and right strips start exactly at Bottom and Right and grow outward, away from
        ' the cells.
        If FrameShowD.FBottom Then
            DFRRect.Height = RectLineWidthA
            DFRRect.Width = DFRRectangleD.Width + RectLineWidthA * 2
            DFRRect.X = DFRRectangleD.Left - RectLineWidthA
            DFRRect.Y = DFRRectangleD.Bottom
            BGraphics.FillRectangle(DFRSolidBrush, DFRRect)
        End If
        If FrameShowD.FRight Then
            DFRRect.Width = RectLineWidthA
            DFRRect.Height = DFRRectangleD.Height + RectLineWidthA * 2
            DFRRect.X = DFRRectangleD.Right
            DFRRect.Y = DFRRectangleD.Top - RectLineWidthA
            BGraphics.FillRectangle(DFRSolidBrush, DFRRect)
        End If
        ' With FillA and both bottom and right edges shown, two white bars cut the frame next to
        ' the lower-right corner. The length is clamped to 3, so width 5 gives a 5×3 gap in the
        ' right strip just above Bottom and a 3×5 gap in the bottom strip just left of Right. The
        ' corner square itself keeps the frame colour.
        If FillA Then
            If FrameShowD.FRight AndAlso FrameShowD.FBottom Then
                DFRSolidBrush.Color = White
                If RectLineWidthA > 3 Then
                    DFRTempWidthA = 3
                Else
                    DFRTempWidthA = RectLineWidthA
                End If
                DFRRect.X = DFRRectangleD.Right
                DFRRect.Y = DFRRectangleD.Bottom - DFRTempWidthA
                DFRRect.Height = DFRTempWidthA
                DFRRect.Width = RectLineWidthA
                BGraphics.FillRectangle(DFRSolidBrush, DFRRect)
                DFRRect.X = DFRRectangleD.Right - DFRTempWidthA
                DFRRect.Y = DFRRectangleD.Bottom
                DFRRect.Height = RectLineWidthA
                DFRRect.Width = DFRTempWidthA
                BGraphics.FillRectangle(DFRSolidBrush, DFRRect)
            End If
        End If
        DFRSolidBrush.Dispose()
    End Sub

    ''' <summary>
    ''' Fits both scroll bars to the current layout, counts the rows and columns that fit, and
    ''' paints the scroll-corner square and the pan marker onto BGraphics. Each control property is
    ''' written only when it differs, so an unchanged layout sets nothing.
    ''' </summary>
    Private Sub DrawScrollBar()
        ' With no cells both bars are hidden, their flags are cleared, and the corner and pan
        ' drawing is skipped.
        If IsNoCell() Then
            CKG.VScrollBar1.Visible = False
            CKG.HScrollBar1.Visible = False
            DAT_VerticalScrollVisible = False
            DAT_HorizontalScrollVisible = False
            Exit Sub
        End If
        ' While the mouse is over a scroll bar, the bars' layout, ranges, seen counts and
        ' AreaRect2 are left as they are; the corner square and pan marker below are still drawn.
        If Not IsMouseOnScrollbar Then
            ' A direction disabled on DicGrid overrides the stored visibility flag, so the layout
            ' below treats that bar as absent.
            If CKG.DicGrid.EnabledVScroll = False Then
                DAT_VerticalScrollVisible = False
                CKG.VScrollBar1.Visible = False
            End If
            If CKG.DicGrid.EnabledHScroll = False Then
                DAT_HorizontalScrollVisible = False
                CKG.HScrollBar1.Visible = False
            End If
            Dim Index As Integer
            If DAT_VerticalScrollVisible Then
                ' The vertical bar is pinned to the frame's top and right edge; the +1 puts its
                ' last pixel column on AreaRect.Right, e.g. Right 500 and width 17 give Left 484.
                If CKG.VScrollBar1.Top <> DAT_GridFlameStyle.AreaRect.Top Then
                    CKG.VScrollBar1.Top = DAT_GridFlameStyle.AreaRect.Top
                End If
                If CKG.VScrollBar1.Left <> DAT_GridFlameStyle.AreaRect.Right - CKG.VScrollBar1.Width + 1 Then
                    CKG.VScrollBar1.Left = DAT_GridFlameStyle.AreaRect.Right - CKG.VScrollBar1.Width + 1
                End If
                ' When the horizontal bar is also shown, the vertical bar stops above it, leaving
                ' the corner square for both.
                If DAT_HorizontalScrollVisible Then
                    If CKG.VScrollBar1.Height <> DAT_GridFlameStyle.AreaRect.Bottom _
                     - CKG.VScrollBar1.Top - CKG.HScrollBar1.Height + 1 Then
                        CKG.VScrollBar1.Height = DAT_GridFlameStyle.AreaRect.Bottom _
                         - CKG.VScrollBar1.Top - CKG.HScrollBar1.Height + 1
                    End If
                Else
                    If CKG.VScrollBar1.Height <> DAT_GridFlameStyle.AreaRect.Bottom - CKG.VScrollBar1.Top + 1 Then
                        CKG.VScrollBar1.Height = DAT_GridFlameStyle.AreaRect.Bottom - CKG.VScrollBar1.Top + 1
                    End If
                End If
                ' Scanning columns from last to first, the first whose left edge lies left of the
                ' vertical bar is the rightmost column at least partly seen; SeenColsA becomes its
                ' position plus one and RightColIndexA its DAT_ArrayCol index. Only row 0 of
                ' DAT_ArrayCell supplies the column edges.
                For Index = DAT_ArrayCell.GetUpperBound(1) To 0 Step -1
                    If DAT_ArrayCell(0, Index).AreaRect.Left < CKG.VScrollBar1.Left Then
                        SeenColsA = Index + 1
                        RightColIndexA = DAT_ArrayCol(Index).Index
                        Exit For
                    End If
                Next
                ' MakeVScrollIndex is called before VScrollMinimum, VScrollMaximum and
                ' RowLineNumber are read below.
                ScrollIndexA.MakeVScrollIndex()
                If CKG.VScrollBar1.Minimum <> ScrollIndexA.VScrollMinimum Then
                    CKG.VScrollBar1.Minimum = ScrollIndexA.VScrollMinimum
                End If
                If CKG.VScrollBar1.SmallChange <> VScrollBarSmallChangeA Then
                    CKG.VScrollBar1.SmallChange = VScrollBarSmallChangeA
                End If
                ' Three range modes. With ScrollBarSmallChangeForceA, the page step equals the
                ' small step and Maximum is the raw maximum. With VariableScrollA, Maximum is also
                ' raw, but the page step shrinks near the end. Otherwise Maximum is padded by
                ' LargeChange - 1, because a WinForms scroll bar's Value can reach only Maximum -
                ' LargeChange + 1; e.g. raw 100 and large step 10 give Maximum 109 and a highest
                ' Value of 100.
                If ScrollBarSmallChangeForceA Then
                    If CKG.VScrollBar1.Maximum <> ScrollIndexA.VScrollMaximum Then
                        CKG.VScrollBar1.Maximum = ScrollIndexA.VScrollMaximum
                    End If
                    If CKG.VScrollBar1.LargeChange <> VScrollBarSmallChangeA Then
                        CKG.VScrollBar1.LargeChange = VScrollBarSmallChangeA
                    End If
                Else
                    If VariableScrollA Then
                        If CKG.VScrollBar1.Maximum <> ScrollIndexA.VScrollMaximum Then
                            CKG.VScrollBar1.Maximum = ScrollIndexA.VScrollMaximum
                        End If
                        If ScrollIndexA.RowLineNumber(CKG.DicGrid.TopRow) >= ScrollIndexA.VScrollMaximum - VScrollBarLargeChangeA Then
                            If CKG.VScrollBar1.LargeChange <> VScrollBarSmallChangeA Then
                                CKG.VScrollBar1.LargeChange = VScrollBarSmallChangeA
                            End If
                        Else
                            If CKG.VScrollBar1.LargeChange <> VScrollBarLargeChangeA Then
                                CKG.VScrollBar1.LargeChange = VScrollBarLargeChangeA
                            End If
                        End If
                    Else
                        If CKG.VScrollBar1.Maximum <> ScrollIndexA.VScrollMaximum + VScrollBarLargeChangeA - 1 Then
                            CKG.VScrollBar1.Maximum = ScrollIndexA.VScrollMaximum + VScrollBarLargeChangeA - 1
                        End If
                        If CKG.VScrollBar1.LargeChange <> VScrollBarLargeChangeA Then
                            CKG.VScrollBar1.LargeChange = VScrollBarLargeChangeA
                        End If
                    End If
                End If
                ' The top row's line number becomes the thumb position. Any exception, such as a
                ' value outside Minimum..Maximum that the ScrollBar rejects, is swallowed and the
                ' previous Value stays.
                Try
                    Index = ScrollIndexA.RowLineNumber(CKG.DicGrid.TopRow)
                    If CKG.VScrollBar1.Value <> Index Then
                        CKG.VScrollBar1.Value = Index
                    End If
                Catch ex As Exception

                End Try
                CKG.VScrollBar1.Visible = DAT_VerticalScrollVisible
                ' A right frame border wider than zero is drawn again with DOF_PenRight along
                ' DOF_RightLinePoints once the bar is placed.
                If DAT_GridFlameStyle.RightWidth > 0 Then
                    BGraphics.DrawLine(DOF_PenRight, DOF_RightLinePoints.x1, DOF_RightLinePoints.y1, DOF_RightLinePoints.x2, DOF_RightLinePoints.y2)
                End If
            Else
                ' Without a vertical bar, the frame's right edge is the cutoff for the seen-column
                ' count.
                For Index = DAT_ArrayCell.GetUpperBound(1) To 0 Step -1
                    If DAT_ArrayCell(0, Index).AreaRect.Left < DAT_GridFlameStyle.AreaRect.Right Then
                        SeenColsA = Index + 1
                        RightColIndexA = DAT_ArrayCol(Index).Index
                        Exit For
                    End If
                Next
                CKG.VScrollBar1.Visible = False
            End If
            ' Mirrors the vertical case: the horizontal bar sits on the frame's bottom edge from
            ' its left side, e.g. Bottom 300 and height 17 give Top 284, and it stops short of the
            ' vertical bar when that bar is shown.
            If DAT_HorizontalScrollVisible Then
                If CKG.HScrollBar1.Top <> DAT_GridFlameStyle.AreaRect.Bottom - CKG.HScrollBar1.Height + 1 Then
                    CKG.HScrollBar1.Top = DAT_GridFlameStyle.AreaRect.Bottom - CKG.HScrollBar1.Height + 1
                End If
                If CKG.HScrollBar1.Left <> DAT_GridFlameStyle.AreaRect.Left Then
                    CKG.HScrollBar1.Left = DAT_GridFlameStyle.AreaRect.Left
                End If
                If DAT_VerticalScrollVisible Then
                    If CKG.HScrollBar1.Width <> DAT_GridFlameStyle.AreaRect.Right - CKG.HScrollBar1.Left _
                     - CKG.VScrollBar1.Width + 1 Then
                        CKG.HScrollBar1.Width = DAT_GridFlameStyle.AreaRect.Right - CKG.HScrollBar1.Left _
                         - CKG.VScrollBar1.Width + 1
                    End If
                Else
                    If CKG.HScrollBar1.Width <> DAT_GridFlameStyle.AreaRect.Right - CKG.HScrollBar1.Left + 1 Then
                        CKG.HScrollBar1.Width = DAT_GridFlameStyle.AreaRect.Right - CKG.HScrollBar1.Left + 1
                    End If
                End If
                ' Rows are scanned bottom up in column 0; the last row whose top lies above the
                ' horizontal bar sets SeenRowsA and BottomRowIndexA.
                For Index = DAT_ArrayCell.GetUpperBound(0) To 0 Step -1
                    If DAT_ArrayCell(Index, 0).AreaRect.Top < CKG.HScrollBar1.Top Then
                        SeenRowsA = Index + 1
                        BottomRowIndexA = DAT_ArrayRow(Index).Index
                        Exit For
                    End If
                Next
                ScrollIndexA.MakeHScrollIndex()
                If CKG.HScrollBar1.Minimum <> ScrollIndexA.HScrollMinimum Then
                    CKG.HScrollBar1.Minimum = ScrollIndexA.HScrollMinimum
                End If
                If CKG.HScrollBar1.SmallChange <> HScrollBarSmallChangeA Then
                    CKG.HScrollBar1.SmallChange = HScrollBarSmallChangeA
                End If
                ' Same three range modes as the vertical bar, using the horizontal steps and
                ' LeftCol's line number.
                If ScrollBarSmallChangeForceA Then
                    If CKG.HScrollBar1.Maximum <> ScrollIndexA.HScrollMaximum Then
                        CKG.HScrollBar1.Maximum = ScrollIndexA.HScrollMaximum
                    End If
                    If CKG.HScrollBar1.LargeChange <> HScrollBarSmallChangeA Then
                        CKG.HScrollBar1.LargeChange = HScrollBarSmallChangeA
                    End If
                Else
                    If VariableScrollA Then
                        If CKG.HScrollBar1.Maximum <> ScrollIndexA.HScrollMaximum Then
                            CKG.HScrollBar1.Maximum = ScrollIndexA.HScrollMaximum
                        End If
                        If ScrollIndexA.ColLineNumber(CKG.DicGrid.LeftCol) >= ScrollIndexA.HScrollMaximum - HScrollBarLargeChangeA Then
                            If CKG.HScrollBar1.LargeChange <> HScrollBarSmallChangeA Then
                                CKG.HScrollBar1.LargeChange = HScrollBarSmallChangeA
                            End If
                        Else
                            If CKG.HScrollBar1.LargeChange <> HScrollBarLargeChangeA Then
                                CKG.HScrollBar1.LargeChange = HScrollBarLargeChangeA
                            End If
                        End If
                    Else
                        If CKG.HScrollBar1.Maximum <> ScrollIndexA.HScrollMaximum + HScrollBarLargeChangeA - 1 Then
                            CKG.HScrollBar1.Maximum = ScrollIndexA.HScrollMaximum + HScrollBarLargeChangeA - 1
                        End If
                        If CKG.HScrollBar1.LargeChange <> HScrollBarLargeChangeA Then
                            CKG.HScrollBar1.LargeChange = HScrollBarLargeChangeA
                        End If
                    End If
                End If
                ' LeftCol's line number becomes the thumb position; an out-of-range value is
                ' swallowed as in the vertical case.
                Try
                    Index = ScrollIndexA.ColLineNumber(CKG.DicGrid.LeftCol)
                    If CKG.HScrollBar1.Value <> Index Then
                        CKG.HScrollBar1.Value = Index
                    End If
                Catch ex As Exception

                End Try
                CKG.HScrollBar1.Visible = DAT_HorizontalScrollVisible
                If DAT_GridFlameStyle.BottomWidth > 0 Then
                    BGraphics.DrawLine(DOF_PenBottom, DOF_BottomLinePoints.x1, DOF_BottomLinePoints.y1, DOF_BottomLinePoints.x2, DOF_BottomLinePoints.y2)
                End If
            Else
                ' Without a horizontal bar, the frame's bottom edge is the cutoff for the seen-row
                ' count.
                For Index = DAT_ArrayCell.GetUpperBound(0) To 0 Step -1
                    If DAT_ArrayCell(Index, 0).AreaRect.Top < DAT_GridFlameStyle.AreaRect.Bottom Then
                        SeenRowsA = Index + 1
                        BottomRowIndexA = DAT_ArrayRow(Index).Index
                        Exit For
                    End If
                Next
                CKG.HScrollBar1.Visible = False
            End If

            ' AreaRect2 is the frame with the shown bars cut away. The -1 matches the one-pixel
            ' overlap used when placing them, so a 17-pixel bar removes 16 pixels.
            DAT_GridFlameStyle.AreaRect2 = DAT_GridFlameStyle.AreaRect

            If DAT_HorizontalScrollVisible Then
                DAT_GridFlameStyle.AreaRect2.Height -= (CKG.HScrollBar1.Height - 1)
            End If
            If DAT_VerticalScrollVisible Then
                DAT_GridFlameStyle.AreaRect2.Width -= (CKG.VScrollBar1.Width - 1)
            End If
        End If

        Dim ScrollCornerRect As Rectangle
        ' The square where both bars meet belongs to neither control, so it is filled with light
        ' grey on BGraphics.
        If DAT_HorizontalScrollVisible And DAT_VerticalScrollVisible Then
            ScrollCornerRect = New Rectangle(CKG.VScrollBar1.Left, CKG.HScrollBar1.Top, _
             CKG.VScrollBar1.Width, CKG.HScrollBar1.Height)
            Using ScrollCornerBrush As New SolidBrush(Color.FromArgb(237, 237, 237))
                BGraphics.FillRectangle(ScrollCornerBrush, ScrollCornerRect)
            End Using
        End If
        'パン。
        If PanVisibleA Then
            ' While panning, a marker is built from the NoMove cursor for the shown axes: the
            ' cursor is drawn on a pink-cleared bitmap, circled, and washed with half-transparent
            ' white. Every pixel matching the top-left pixel's colour is then made transparent
            ' before the bitmap is drawn onto BGraphics.
            If DAT_HorizontalScrollVisible And DAT_VerticalScrollVisible Then
                PanTransparentBrush = New SolidBrush(Color.FromArgb(128, 255, 255, 255))
                PanBitmap = New Bitmap(Cursors.NoMove2D.Size.Width, Cursors.NoMove2D.Size.Height, Imaging.PixelFormat.Format24bppRgb)
                PanGraphics = Graphics.FromImage(PanBitmap)
                PanGraphics.Clear(Color.Pink)
                PanRect.Size = PanBitmap.Size
                Cursors.NoMove2D.Draw(PanGraphics, PanRect)
            ElseIf DAT_HorizontalScrollVisible Then
                PanTransparentBrush = New SolidBrush(Color.FromArgb(128, 255, 255, 255))
                PanBitmap = New Bitmap(Cursors.NoMoveHoriz.Size.Width, Cursors.NoMoveHoriz.Size.Height, Imaging.PixelFormat.Format24bppRgb)
                PanGraphics = Graphics.FromImage(PanBitmap)
                PanGraphics.Clear(Color.Pink)
                PanRect.Size = PanBitmap.Size
                Cursors.NoMoveHoriz.Draw(PanGraphics, PanRect)
            ElseIf DAT_VerticalScrollVisible Then
                PanTransparentBrush = New SolidBrush(Color.FromArgb(128, 255, 255, 255))
                PanBitmap = New Bitmap(Cursors.NoMoveVert.Size.Width, Cursors.NoMoveVert.Size.Height, Imaging.PixelFormat.Format24bppRgb)
                PanGraphics = Graphics.FromImage(PanBitmap)
                PanGraphics.Clear(Color.Pink)
                PanRect.Size = PanBitmap.Size
                Cursors.NoMoveVert.Draw(PanGraphics, PanRect)
            Else
                ' With neither bar shown there is nothing to pan, so the marker is skipped; no
                ' bitmap or brush has been created on this path.
                Exit Sub
            End If
            ' The circle is one pixel smaller than the bitmap so its right and bottom edges stay
            ' inside; e.g. a 32×32 bitmap gives a 31×31 ellipse.
            PanPieRect.Height = PanRect.Height - 1
            PanPieRect.Width = PanRect.Width - 1
            PanGraphics.DrawEllipse(Pens.Black, PanPieRect)
            PanGraphics.FillRectangle(PanTransparentBrush, PanRect)
            PanBitmap.MakeTransparent(PanBitmap.GetPixel(0, 0))
            ' Subtracting half the size centres the bitmap on the anchor; e.g. width 32 and centre
            ' X 200 draw it at X 184.
            BGraphics.DrawImage(PanBitmap, CSng(PanCenterLocationA.X - PanBitmap.Width / 2), CSng(PanCenterLocationA.Y - PanBitmap.Height / 2))
            PanGraphics.Dispose()
            PanTransparentBrush.Dispose()
            PanBitmap.Dispose()
        End If
    End Sub
    ''' <summary>
    ''' Toggles panning. A call while PanningA is False, while the marker is showing, or with
    ''' exitPan ends panning and restores the default cursor. Otherwise it anchors at the click
    ''' point and loops, scrolling and redrawing, until PanVisibleA is cleared, for example by a
    ''' nested call to this method handled during DoEvents.
    ''' </summary>
    Private Sub DrawPan(ByVal e As MouseEventArgs, Optional ByVal exitPan As Boolean = False)
        If PanningA = False Or PanVisibleA = True Or exitPan Then
            If PanVisibleA Then
                CKG.Cursor = Cursors.Default
            End If
            PanVisibleA = False
        Else
            ' The click point is the anchor; every mouse offset in the loop is measured from here.
            PanCenterLocationA = e.Location
            PanVisibleA = True
            Dim Direction As Integer
            Dim SlopeY As Integer
            Do While True
                ' Any error while reading the mouse position or scrolling jumps to ExitDoPan and
                ' leaves the loop, with PanVisibleA still set.
                On Error GoTo ExitDoPan
                Direction = CKG.PointToClient(Control.MousePosition).X - PanCenterLocationA.X
                SlopeY = CKG.PointToClient(Control.MousePosition).Y - PanCenterLocationA.Y
                ' A dead zone of 22 pixels either side of the anchor on each shown axis keeps the
                ' grid still; beyond it scrolling starts.
                If (DAT_HorizontalScrollVisible And (Direction < -22 Or Direction > 22)) _
                 Or (DAT_VerticalScrollVisible And (SlopeY < -22 Or SlopeY > 22)) Then
                    If DAT_HorizontalScrollVisible And DAT_VerticalScrollVisible Then
                        ' With both bars, the straight-line distance from the anchor divided by
                        ' (21 - PanSpeedA) is the step, and the larger offset picks the axis. E.g.
                        ' offset (60, 20) with PanSpeedA 11 gives about 63.2 / 10 = 6.3, so
                        ' LeftCol grows by 6 and the cursor shows PanEast.
                        Dim SlopeValue As Double = Sqrt(Math.Pow(Direction, 2) + Math.Pow(SlopeY, 2)) / (21 - PanSpeedA)
                        ' Ties go horizontal: when the vertical offset's size equals the
                        ' horizontal one's, the grid scrolls east or west.
                        If Direction >= 0 And Math.Abs(SlopeY) <= Direction Then
                            CKG.Cursor = Cursors.PanEast
                            CKG.DicGrid.LeftCol += CInt(SlopeValue)
                        ElseIf Direction < 0 And Math.Abs(SlopeY) <= Math.Abs(Direction) Then
                            CKG.Cursor = Cursors.PanWest
                            CKG.DicGrid.LeftCol -= CInt(SlopeValue)
                        Else
                            If SlopeY > 0 Then
                                CKG.Cursor = Cursors.PanSouth
                                CKG.DicGrid.TopRow += CInt(SlopeValue)
                            Else
                                CKG.Cursor = Cursors.PanNorth
                                CKG.DicGrid.TopRow -= CInt(SlopeValue)
                            End If
                        End If
                    ElseIf DAT_HorizontalScrollVisible Then
                        If Direction >= 0 Then
                            CKG.Cursor = Cursors.PanEast
                        Else
                            CKG.Cursor = Cursors.PanWest
                        End If
                        ' With one bar, only that axis's offset counts, and its sign gives the
                        ' direction. CInt rounds half to even, so offset 25 over divisor 10 moves
                        ' 2 columns.
                        Direction = CInt(Direction / (21 - PanSpeedA))
                        CKG.DicGrid.LeftCol += Direction
                    ElseIf DAT_VerticalScrollVisible Then
                        If SlopeY >= 0 Then
                            CKG.Cursor = Cursors.PanSouth
                        Else
                            CKG.Cursor = Cursors.PanNorth
                        End If
                        SlopeY = CInt(SlopeY / (21 - PanSpeedA))
                        CKG.DicGrid.TopRow += SlopeY
                    Else
                        ' No bar is shown, so panning ends and the grid is redrawn without the
                        ' marker.
                        CKG.Cursor = Cursors.Default
                        PanVisibleA = False
                        On Error GoTo 0
                        Draw()
                        Exit Sub
                    End If
                Else
                    ' Inside the dead zone the cursor shows the NoMove shape for the shown axes,
                    ' and nothing scrolls.
                    If DAT_HorizontalScrollVisible And DAT_VerticalScrollVisible Then
                        CKG.Cursor = Cursors.NoMove2D
                    ElseIf DAT_HorizontalScrollVisible Then
                        CKG.Cursor = Cursors.NoMoveHoriz
                    ElseIf DAT_VerticalScrollVisible Then
                        CKG.Cursor = Cursors.NoMoveVert
                    Else
                        CKG.Cursor = Cursors.Default
                        PanVisibleA = False
                        On Error GoTo 0
                        Draw()
                        Exit Sub
                    End If
                End If
                ' Error trapping is off while DoEvents and Draw run, so their errors reach the
                ' caller instead of ending the loop quietly; it is turned back on before the 10 ms
                ' sleep.
                On Error GoTo 0
                ' DoEvents lets other input, including a click that clears PanVisibleA, be handled
                ' between steps.
                Application.DoEvents()
                If PanVisibleA = False Then
                    Draw()
                    Exit Sub
                Else
                    Draw()
                    On Error GoTo ExitDoPan
                    Thread.Sleep(10)
                End If
            Loop
' Reached only through On Error; the loop ends here with no redraw.
ExitDoPan:
            'Do nothing
        End If
    End Sub
    '
    ' スクロールの変数 start
    '
    'スクロール後の行の数
    'スクロール後の列の数
    'スクロール後の最下行のインデックス値。
    'スクロール後の最右列のインデックス値。
    '
    ' スクロールの変数 end
    '
    Private Function MergeAlready(ByVal row As Integer, ByVal col As Integer) As Boolean
        'すでにマージされているなら何もしない
        If MC_AlreadyMerge.GetUpperBound(1) = -1 Then
            ' Each second-dimension entry of MC_AlreadyMerge holds a row in slot 0 and a column in
            ' slot 1; an upper bound of -1 means no pairs are stored.
            Return False
        End If
        Dim Index As Integer
        ' A linear scan returns True at the first pair matching both row and col; duplicate pairs
        ' change nothing.
        For Index = 0 To MC_AlreadyMerge.GetUpperBound(1)
            If MC_AlreadyMerge(0, Index) = row And MC_AlreadyMerge(1, Index) = col Then
                Return True
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' A middle-button press starts panning, or stops it if the marker is already showing; any
    ''' other button ends panning.
    ''' </summary>
    Friend Sub Ckg_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
        If e.Button = MouseButtons.Middle Then
            DrawPan(e, False)
        Else
            DrawPan(e, True)
        End If
    End Sub
    ''' <summary>
    ''' Handles scroll events from either bar, and HvForEvents picks the axis. Large steps can jump
    ''' a screenful when PageScrollWhenLargeChangeA is set. Small steps and thumb tracking move
    ''' TopRow or LeftCol to the row or column for e.NewValue. ThumbPosition, First, Last and
    ''' EndScroll are ignored.
    ''' </summary>
    Friend Sub ScrollBar1_Scroll(ByVal sender As Object, ByRef e As ScrollEventArgs, ByVal HvForEvents As HV)
        ' Events that arrive while an earlier one is still being handled are dropped.
        If IsNowScrolling Then
            Exit Sub
        End If
        Dim RowOrColIndexA As Integer
        Select Case e.Type
            ' Without PageScrollWhenLargeChangeA, a large step falls through to the shared code
            ' below and is handled like a small step.
            Case ScrollEventType.LargeDecrement, ScrollEventType.LargeIncrement
                If PageScrollWhenLargeChangeA Then
                    IsNowScrolling = True
                    Select Case HvForEvents
                        Case HV.Vertical
                            Select Case e.Type
                                Case ScrollEventType.LargeDecrement
                                    RowOrColIndexA = ScrollIndexA.RowLineNumber(PreviewLargeDecrementRow(CKG.DicGrid.TopRow))
                                Case ScrollEventType.LargeIncrement
                                    RowOrColIndexA = ScrollIndexA.RowLineNumber(CKG.DicGrid.TopRow) + CKG.SeenRowLines - 2
                            End Select
                            CKG.DicGrid.TopRow = ScrollIndexA.Row(RowOrColIndexA)
                            CKG.DrawingA.Draw()
                            ' The tip reads line/maximum, and values of 0 or below are shown as 1.
                            If RowOrColIndexA <= 0 Then
                                CKG.LabelTip.Text = "1/" + ScrollIndexA.VScrollMaximum.ToString
                            Else
                                CKG.LabelTip.Text = RowOrColIndexA.ToString + "/" + ScrollIndexA.VScrollMaximum.ToString
                            End If
                            CKG.LabelTip.Refresh()
                        Case HV.Horizontal
                            Select Case e.Type
                                Case ScrollEventType.LargeDecrement
                                    ' PreviewLargeDecrementCol returns a column directly rather
                                    ' than a line number, and page right maps the advanced line
                                    ' back through ScrollIndexA.Col, so the tip below shows that
                                    ' column value. The grid is redrawn only if LeftCol actually
                                    ' changes.
                                    RowOrColIndexA = PreviewLargeDecrementCol(CKG.DicGrid.LeftCol)
                                Case ScrollEventType.LargeIncrement
                                    RowOrColIndexA = ScrollIndexA.Col(ScrollIndexA.ColLineNumber(CKG.DicGrid.LeftCol) + CKG.SeenColLines - 2)
                            End Select
                            If CKG.DicGrid.LeftCol <> RowOrColIndexA Then
                                CKG.DicGrid.LeftCol = RowOrColIndexA
                                CKG.DrawingA.Draw()
                                If RowOrColIndexA <= 0 Then
                                    CKG.LabelTip.Text = "1/" + ScrollIndexA.HScrollMaximum.ToString
                                Else
                                    CKG.LabelTip.Text = RowOrColIndexA.ToString + "/" + ScrollIndexA.HScrollMaximum.ToString
                                End If
                                CKG.LabelTip.Refresh()
                            End If
                    End Select
                    IsNowScrolling = False
                    Exit Sub
                End If
            ' Small steps and thumb tracking fall through to the shared code.
            Case ScrollEventType.SmallDecrement, ScrollEventType.SmallIncrement, ScrollEventType.ThumbTrack
            Case ScrollEventType.ThumbPosition, ScrollEventType.First, ScrollEventType.Last, _
             ScrollEventType.EndScroll
                Exit Sub
        End Select
        IsNowScrolling = True
        Select Case HvForEvents
            Case HV.Vertical
                ' With DrawWithScrollingA off, the grid is neither moved nor redrawn during these
                ' events, and only the tip text follows the thumb.
                If CKG.DrawWithScrollingA Then
                    If CKG.DicGrid.TopRow <> ScrollIndexA.Row(e.NewValue) Then
                        CKG.DicGrid.TopRow = ScrollIndexA.Row(e.NewValue)
                        CKG.DrawingA.Draw()
                    End If
                End If
                If e.NewValue <= 0 Then
                    CKG.LabelTip.Text = "1/" & ScrollIndexA.VScrollMaximum
                Else
                    CKG.LabelTip.Text = e.NewValue.ToString() & "/" & ScrollIndexA.VScrollMaximum
                End If
                CKG.LabelTip.Refresh()
            Case HV.Horizontal
                If CKG.DrawWithScrollingA Then
                    If CKG.DicGrid.LeftCol <> ScrollIndexA.Col(e.NewValue) Then
                        CKG.DicGrid.LeftCol = ScrollIndexA.Col(e.NewValue)
                        CKG.DrawingA.Draw()
                    End If
                End If
                If e.NewValue <= 0 Then
                    CKG.LabelTip.Text = "1/" & ScrollIndexA.HScrollMaximum
                Else
                    CKG.LabelTip.Text = e.NewValue.ToString() & "/" & ScrollIndexA.HScrollMaximum
                End If
                CKG.LabelTip.Refresh()
        End Select
        IsNowScrolling = False
    End Sub
    ''' <summary>
    ''' Finds the top row for a page up. Heights of visible fixed rows are summed first, then
    ''' visible rows from topRow upward are added until the total reaches AreaRect2's height, and
    ''' the row below the one that reached it is returned. E.g. fixed height 20, area 100 and
    ''' 30-pixel rows from topRow 10 give 50, 80, then 110 at row 8, so 9 is returned. If the rows
    ''' run out first, FixedRows is returned.
    ''' </summary>
    Friend Function PreviewLargeDecrementRow(ByVal topRow As Integer) As Integer
        Dim Index As Integer
        Dim BuiltWidty As Integer
        For Index = 0 To CKG.FixedRows - 1
            If CKG.DicVisible.GetValue(Index, -1, CellKind.Row) Then
                BuiltWidty += CKG.DicHeight.GetValue(Index, -1, CellKind.Row)
            End If
        Next
        ' A row counts only when DicVisible reports it visible, so hidden rows add no height and
        ' never become the answer.
        For Index = topRow To CKG.FixedRows Step -1
            If CKG.DicVisible.GetValue(Index, -1, CellKind.Row) Then
                BuiltWidty += CKG.DicHeight.GetValue(Index, -1, CellKind.Row)
                If BuiltWidty >= DAT_GridFlameStyle.AreaRect2.Height Then
                    Return Index + 1
                End If
            End If
        Next
        Return CKG.FixedRows
    End Function
    '
    ' スクロール位置の計算に関するクラス
    '
    '
    ' マウスがスクロールバー上にあるか
    '
End Class
End Namespace
