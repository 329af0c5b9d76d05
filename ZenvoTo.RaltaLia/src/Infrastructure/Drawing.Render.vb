' Renders the grid onto the screen, a printed page, a caller's Graphics or the control itself in
' design mode. Each entry point first points the shared BGraphics field at its target and then
' calls DrawBase. DrawBase creates the pens and brushes, builds layout data and paints the
' wallpaper, cells, outer frame, focus and scrollbars in that order, then disposes the tools. The
' print and Graphics passes swap CKG's back colour (and, for print, its size and margins) and set
' NeverDrawA while they run, then restore the saved values. Screen drawing goes through a
' BufferedGraphics, which ReDraw can present again without repainting.
Option Explicit On
Option Strict On


Imports System.Drawing.Drawing2D


Namespace Infrastructure
    Partial Public Class Drawing

#Region "共通"

#End Region

#Region "DrawIcon"
#End Region

#Region "DrawWallPaper"
#End Region

#Region "DrawOuterFrame"
#End Region

#Region "DrawCells"
        ''' <summary>
        ''' Draws every laid-out position: all back colours first, then the content of plain cells
        ''' and merge anchors, then the frames, so that no fill covers a line drawn before it.
        ''' </summary>
        Private Sub DrawCells()
            ' On the empty 0×0 array that DrawBase builds when there are no cells, GetUpperBound
            ' returns -1, so none of the three passes runs.
            For DFB_LoopR = 0 To Me.DAT_ArrayCell.GetUpperBound(0)
                For DFB_LoopC = 0 To Me.DAT_ArrayCell.GetUpperBound(1)
                    Me.DrawCellBackColor(DFB_LoopR, DFB_LoopC)
                Next
            Next
            For DFB_LoopR = 0 To Me.DAT_ArrayCell.GetUpperBound(0)
                For DFB_LoopC = 0 To Me.DAT_ArrayCell.GetUpperBound(1)
                    ' DFB_DAT_ArrayCell is a field reused as scratch for each position, so its
                    ' value after this loop is the last cell visited.
                    DFB_DAT_ArrayCell = Me.DAT_ArrayCell(DFB_LoopR, DFB_LoopC)
                    If DFB_DAT_ArrayCell.MergeData.IsMerged = False Then Me.DrawCell(DFB_DAT_ArrayCell)
                Next
            Next
            ' The frame pass visits every position, merged ones included, so merged areas still
            ' get their lines.
            For DFB_LoopR = 0 To Me.DAT_ArrayCell.GetUpperBound(0)
                For DFB_LoopC = 0 To Me.DAT_ArrayCell.GetUpperBound(1)
                    Me.DrawFrame(DFB_LoopR, DFB_LoopC)
                Next
            Next
        End Sub
#End Region


#Region "DataForDrawing"
#End Region


        ''' <summary>
        ''' Paints an image into FlameRect in one of five placements, using DWP_Rect as the target
        ''' and DWP_ImageRect as the source crop; both are fields reused between calls.
        ''' </summary>
        Private Sub DrawWallPaper(ByVal FlameRect As RectangleF, ByVal WallPaper As System.Drawing.Image, ByVal WallPaperMethod As WallPaperPositions)
            '壁紙がなにも設定されていなかったら描画しない
            If WallPaper Is Nothing Then
                Exit Sub
            End If

            ' A WallPaperPositions value not listed below draws nothing.
            Select Case WallPaperMethod

                ' Compares aspect ratios with floating division. For a 100×200 image (ratio 2) in
                ' a 300×300 frame (ratio 1), the height is fitted: 300 high, 100×300/200 = 150
                ' wide, and X = (300−150)/2 = 75 past the left edge.
                Case WallPaperPositions.CenterAdjust
                    '要求された領域いっぱいの大きさに決めた中央に描画する
                    If WallPaper.Size.Height / WallPaper.Size.Width >= FlameRect.Height / FlameRect.Width Then
                        'FlameRectの方が横長
                        '高さを合わせる
                        Me.DWP_Rect.Height = FlameRect.Height
                        ' The whole image stays visible and keeps its proportions; the unused band
                        ' on each side is left unpainted.
                        Me.DWP_Rect.Width = CInt(WallPaper.Size.Width * (FlameRect.Height / WallPaper.Size.Height))
                        Me.DWP_Rect.Y = FlameRect.Top
                        Me.DWP_Rect.X = CInt((FlameRect.Width - Me.DWP_Rect.Width) / 2 + FlameRect.Left)
                    Else
                        'WallPaperの方が横長
                        '幅を合わせる
                        Me.DWP_Rect.Width = FlameRect.Width
                        ' Mirror of the other branch: the width is fitted and the image is centred
                        ' vertically, leaving bands above and below.
                        Me.DWP_Rect.Height = CInt(WallPaper.Size.Height * (FlameRect.Width / WallPaper.Size.Width))
                        Me.DWP_Rect.X = FlameRect.Left
                        Me.DWP_Rect.Y = CInt((FlameRect.Height - Me.DWP_Rect.Height) / 2 + FlameRect.Top)
                    End If
                    Me.BGraphics.DrawImage(WallPaper, Me.DWP_Rect)

                ' No scaling. Each axis is handled on its own: if the frame is shorter than the
                ' image, the middle of the image is cropped; if it is longer, the image is centred
                ' in the frame.
                Case WallPaperPositions.Center
                    '実画面の中央に描画する
                    Me.DWP_Rect = FlameRect
                    If FlameRect.Height > WallPaper.Size.Height Then
                        Me.DWP_Rect.Height = WallPaper.Size.Height
                    End If
                    If FlameRect.Width > WallPaper.Size.Width Then
                        Me.DWP_Rect.Width = WallPaper.Size.Width
                    End If
                    ' The source rect starts as a copy of the target, so its size matches the
                    ' target exactly and only its X and Y are reset below.
                    Me.DWP_ImageRect = Me.DWP_Rect
                    If Me.DWP_Rect.Height < WallPaper.Size.Height Then
                        ' Crops equally from top and bottom. With an image 400 high in a frame 300
                        ' high, the source starts at Y 50, and the target Y stays at the frame top
                        ' copied above.
                        Me.DWP_ImageRect.Y = (WallPaper.Size.Height - Me.DWP_Rect.Height) / 2
                    Else
                        ' With a frame 500 high and an image 400 high, the target Y is top + 50
                        ' and the whole image height is used.
                        Me.DWP_Rect.Y = ((FlameRect.Height - Me.DWP_Rect.Height) / 2) + FlameRect.Top
                        Me.DWP_ImageRect.Y = 0
                    End If
                    If Me.DWP_Rect.Width < WallPaper.Size.Width Then
                        Me.DWP_ImageRect.X = (WallPaper.Size.Width - Me.DWP_Rect.Width) / 2
                    Else
                        Me.DWP_Rect.X = ((FlameRect.Width - Me.DWP_Rect.Width) / 2) + FlameRect.Left
                        Me.DWP_ImageRect.X = 0
                    End If
                    Me.BGraphics.DrawImage(WallPaper, Me.DWP_Rect, Me.DWP_ImageRect, System.Drawing.GraphicsUnit.Pixel)

                ' Fills the frame row by row from its top left corner. The outer loop walks the
                ' rows and the inner loop walks the tiles of one row; tiles on the right and
                ' bottom edges are clipped to what is left of the frame.
                Case WallPaperPositions.Tile
                    '要求された領域をタイルを敷き詰めるように描画する
                    Me.DWP_TotalHight = 0
                    Do
                        ' Restarted for each row so every row begins at the left edge.
                        Me.DWP_TotalWidth = 0
                        Do
                            '描画する高さ
                            If FlameRect.Height - Me.DWP_TotalHight < WallPaper.Size.Height Then
                                Me.DWP_Rect.Height = FlameRect.Height - Me.DWP_TotalHight
                            Else
                                Me.DWP_Rect.Height = WallPaper.Size.Height
                            End If
                            '描画する幅
                            If FlameRect.Width - Me.DWP_TotalWidth < WallPaper.Size.Width Then
                                ' For a frame 250 wide and an image 100 wide, the tiles in a row
                                ' are 100, 100 and 50 wide; the last one shows only the left 50
                                ' pixels of the image.
                                Me.DWP_Rect.Width = FlameRect.Width - Me.DWP_TotalWidth
                            Else
                                Me.DWP_Rect.Width = WallPaper.Size.Width
                            End If
                            '描画するWallPaperから切り取る部分を設定
                            Me.DWP_ImageRect = Me.DWP_Rect
                            ' The source always starts at the image origin, so clipped tiles lose
                            ' their right or bottom part, never the left or top.
                            Me.DWP_ImageRect.Y = 0
                            Me.DWP_ImageRect.X = 0
                            '描画する場所 Toに指定された座標を左上とする
                            Me.DWP_Rect.X = Me.DWP_TotalWidth + FlameRect.Left
                            Me.DWP_Rect.Y = Me.DWP_TotalHight + FlameRect.Top
                            '描画
                            Me.BGraphics.DrawImage(WallPaper, Me.DWP_Rect, Me.DWP_ImageRect, System.Drawing.GraphicsUnit.Pixel)
                            Me.DWP_TotalWidth += Me.DWP_Rect.Width
                            ' A zero-width frame yields a zero-width tile, and the total 0 still
                            ' reaches the width, so the loop ends after one call.
                            If Me.DWP_TotalWidth >= FlameRect.Width Then
                                Exit Do
                            End If
                        Loop
                        ' Every tile in a row has the same height, so the last tile's height
                        ' advances the row position.
                        Me.DWP_TotalHight += Me.DWP_Rect.Height
                        If Me.DWP_TotalHight >= FlameRect.Height Then
                            Exit Do
                        End If
                    Loop

                ' Places the image at the frame's top left at its natural pixel size, cropping its
                ' right and bottom when the frame is smaller.
                Case WallPaperPositions.Original
                    '要求された領域内で実画面に合わせたサイズで左上に描画する
                    Me.DWP_Rect = FlameRect
                    If Me.DWP_Rect.Height > WallPaper.Size.Height Then
                        Me.DWP_Rect.Height = WallPaper.Size.Height
                    End If
                    If Me.DWP_Rect.Width > WallPaper.Size.Width Then
                        Me.DWP_Rect.Width = WallPaper.Size.Width
                    End If
                    Me.DWP_ImageRect = Me.DWP_Rect
                    Me.DWP_ImageRect.Y = 0
                    Me.DWP_ImageRect.X = 0
                    Me.BGraphics.DrawImage(WallPaper, Me.DWP_Rect, Me.DWP_ImageRect, System.Drawing.GraphicsUnit.Pixel)

                ' The image is scaled to the frame without keeping its proportions; DWP_Rect is
                ' set but the draw uses FlameRect directly.
                Case WallPaperPositions.Stretch
                    '要求された領域に引き伸ばして描画する
                    Me.DWP_Rect = FlameRect
                    Me.BGraphics.DrawImage(WallPaper, FlameRect)

            End Select

        End Sub


        ''' <summary>
        ''' Picks a square icon size from the cell's icon-size setting, draws the icon at the left
        ''' of the value area, and returns the width the drawing took.
        ''' </summary>
        Private Function DrawIcon(ByRef rectStyle As RectangleStyle, ByRef ValueAreaRect As Rectangle) As Integer

            ' A setting not matched below leaves DI_IconRect.Height at whatever the previous call
            ' left in the field.
            Select Case CKG.DicIconSize.GetValue(rectStyle.RowIndex, rectStyle.ColIndex, CellKind.Cell)
                ' The Fix cases set the size regardless of the value area, so a large icon can
                ' spill beyond a small cell.
                Case IconSizes.FixOriginSize
                    Me.DI_IconRect.Height = rectStyle.Icon.Height
                Case IconSizes.Fix16
                    Me.DI_IconRect.Height = 16
                Case IconSizes.Fix24
                    Me.DI_IconRect.Height = 24
                Case IconSizes.Fix32
                    Me.DI_IconRect.Height = 32
                Case IconSizes.Fix48
                    Me.DI_IconRect.Height = 48
                Case IconSizes.Fix72
                    Me.DI_IconRect.Height = 72
                Case IconSizes.Fix96
                    Me.DI_IconRect.Height = 96
                Case IconSizes.Fix128
                    Me.DI_IconRect.Height = 128
                Case IconSizes.Fix192
                    Me.DI_IconRect.Height = 192
                Case IconSizes.Fix256
                    Me.DI_IconRect.Height = 256
                ' Takes the largest step not above the shorter side of the value area, then caps
                ' it at the icon's own height. For a 40×30 area the shorter side is 30, which
                ' gives 24.
                Case IconSizes.ResizeOriginSize
                    If ValueAreaRect.Height > ValueAreaRect.Width Then
                        Me.DI_Hw = ValueAreaRect.Width
                    Else
                        Me.DI_Hw = ValueAreaRect.Height
                    End If
                    Select Case Me.DI_Hw
                        ' Below 8 the shorter side itself is used; the drawing step at the end
                        ' decides what such small sizes produce.
                        Case Is < 8 : Me.DI_IconRect.Height = Me.DI_Hw
                        Case Is < 16 : Me.DI_IconRect.Height = 8
                        Case Is < 24 : Me.DI_IconRect.Height = 16
                        Case Is < 32 : Me.DI_IconRect.Height = 24
                        Case Is < 48 : Me.DI_IconRect.Height = 32
                        Case Is < 72 : Me.DI_IconRect.Height = 48
                        Case Is < 96 : Me.DI_IconRect.Height = 72
                        Case Is < 128 : Me.DI_IconRect.Height = 96
                        Case Is < 192 : Me.DI_IconRect.Height = 128
                        Case Is < 256 : Me.DI_IconRect.Height = 192
                        Case Else : Me.DI_IconRect.Height = 256
                    End Select
                    If Me.DI_IconRect.Height > rectStyle.Icon.Size.Height Then
                        Me.DI_IconRect.Height = rectStyle.Icon.Size.Height
                    End If
                ' The Resize cases below use the same steps as ResizeOriginSize, but each stops at
                ' its own maximum and none is capped by the icon's own size. A 100×100 area under
                ' Resize48 gives 48.
                Case IconSizes.Resize16
                    If ValueAreaRect.Height > ValueAreaRect.Width Then
                        Me.DI_Hw = ValueAreaRect.Width
                    Else
                        Me.DI_Hw = ValueAreaRect.Height
                    End If
                    Select Case Me.DI_Hw
                        Case Is < 8 : Me.DI_IconRect.Height = Me.DI_Hw
                        Case Is < 16 : Me.DI_IconRect.Height = 8
                        Case Else : Me.DI_IconRect.Height = 16
                    End Select
                Case IconSizes.Resize24
                    If ValueAreaRect.Height > ValueAreaRect.Width Then
                        Me.DI_Hw = ValueAreaRect.Width
                    Else
                        Me.DI_Hw = ValueAreaRect.Height
                    End If
                    Select Case Me.DI_Hw
                        Case Is < 8 : Me.DI_IconRect.Height = Me.DI_Hw
                        Case Is < 16 : Me.DI_IconRect.Height = 8
                        Case Is < 24 : Me.DI_IconRect.Height = 16
                        Case Else : Me.DI_IconRect.Height = 24
                    End Select
                Case IconSizes.Resize32
                    If ValueAreaRect.Height > ValueAreaRect.Width Then
                        Me.DI_Hw = ValueAreaRect.Width
                    Else
                        Me.DI_Hw = ValueAreaRect.Height
                    End If
                    Select Case Me.DI_Hw
                        Case Is < 8 : Me.DI_IconRect.Height = Me.DI_Hw
                        Case Is < 16 : Me.DI_IconRect.Height = 8
                        Case Is < 24 : Me.DI_IconRect.Height = 16
                        Case Is < 32 : Me.DI_IconRect.Height = 24
                        Case Else : Me.DI_IconRect.Height = 32
                    End Select
                Case IconSizes.Resize48
                    If ValueAreaRect.Height > ValueAreaRect.Width Then
                        Me.DI_Hw = ValueAreaRect.Width
                    Else
                        Me.DI_Hw = ValueAreaRect.Height
                    End If
                    Select Case Me.DI_Hw
                        Case Is < 8 : Me.DI_IconRect.Height = Me.DI_Hw
                        Case Is < 16 : Me.DI_IconRect.Height = 8
                        Case Is < 24 : Me.DI_IconRect.Height = 16
                        Case Is < 32 : Me.DI_IconRect.Height = 24
                        Case Is < 48 : Me.DI_IconRect.Height = 32
                        Case Else : Me.DI_IconRect.Height = 48
                    End Select
                Case IconSizes.Resize72
                    If ValueAreaRect.Height > ValueAreaRect.Width Then
                        Me.DI_Hw = ValueAreaRect.Width
                    Else
                        Me.DI_Hw = ValueAreaRect.Height
                    End If
                    Select Case Me.DI_Hw
                        Case Is < 8 : Me.DI_IconRect.Height = Me.DI_Hw
                        Case Is < 16 : Me.DI_IconRect.Height = 8
                        Case Is < 24 : Me.DI_IconRect.Height = 16
                        Case Is < 32 : Me.DI_IconRect.Height = 24
                        Case Is < 48 : Me.DI_IconRect.Height = 32
                        Case Is < 72 : Me.DI_IconRect.Height = 48
                        Case Else : Me.DI_IconRect.Height = 72
                    End Select
                Case IconSizes.Resize96
                    If ValueAreaRect.Height > ValueAreaRect.Width Then
                        Me.DI_Hw = ValueAreaRect.Width
                    Else
                        Me.DI_Hw = ValueAreaRect.Height
                    End If
                    Select Case Me.DI_Hw
                        Case Is < 8 : Me.DI_IconRect.Height = Me.DI_Hw
                        Case Is < 16 : Me.DI_IconRect.Height = 8
                        Case Is < 24 : Me.DI_IconRect.Height = 16
                        Case Is < 32 : Me.DI_IconRect.Height = 24
                        Case Is < 48 : Me.DI_IconRect.Height = 32
                        Case Is < 72 : Me.DI_IconRect.Height = 48
                        Case Is < 96 : Me.DI_IconRect.Height = 72
                        Case Else : Me.DI_IconRect.Height = 96
                    End Select
                Case IconSizes.Resize128
                    If ValueAreaRect.Height > ValueAreaRect.Width Then
                        Me.DI_Hw = ValueAreaRect.Width
                    Else
                        Me.DI_Hw = ValueAreaRect.Height
                    End If
                    Select Case Me.DI_Hw
                        Case Is < 8 : Me.DI_IconRect.Height = Me.DI_Hw
                        Case Is < 16 : Me.DI_IconRect.Height = 8
                        Case Is < 24 : Me.DI_IconRect.Height = 16
                        Case Is < 32 : Me.DI_IconRect.Height = 24
                        Case Is < 48 : Me.DI_IconRect.Height = 32
                        Case Is < 72 : Me.DI_IconRect.Height = 48
                        Case Is < 96 : Me.DI_IconRect.Height = 72
                        Case Is < 128 : Me.DI_IconRect.Height = 96
                        Case Else : Me.DI_IconRect.Height = 128
                    End Select
                Case IconSizes.Resize192
                    If ValueAreaRect.Height > ValueAreaRect.Width Then
                        Me.DI_Hw = ValueAreaRect.Width
                    Else
                        Me.DI_Hw = ValueAreaRect.Height
                    End If
                    Select Case Me.DI_Hw
                        Case Is < 8 : Me.DI_IconRect.Height = Me.DI_Hw
                        Case Is < 16 : Me.DI_IconRect.Height = 8
                        Case Is < 24 : Me.DI_IconRect.Height = 16
                        Case Is < 32 : Me.DI_IconRect.Height = 24
                        Case Is < 48 : Me.DI_IconRect.Height = 32
                        Case Is < 72 : Me.DI_IconRect.Height = 48
                        Case Is < 96 : Me.DI_IconRect.Height = 72
                        Case Is < 128 : Me.DI_IconRect.Height = 96
                        Case Is < 192 : Me.DI_IconRect.Height = 128
                        Case Else : Me.DI_IconRect.Height = 192
                    End Select
                Case IconSizes.Resize256
                    If ValueAreaRect.Height > ValueAreaRect.Width Then
                        Me.DI_Hw = ValueAreaRect.Width
                    Else
                        Me.DI_Hw = ValueAreaRect.Height
                    End If
                    Select Case Me.DI_Hw
                        Case Is < 8 : Me.DI_IconRect.Height = Me.DI_Hw
                        Case Is < 16 : Me.DI_IconRect.Height = 8
                        Case Is < 24 : Me.DI_IconRect.Height = 16
                        Case Is < 32 : Me.DI_IconRect.Height = 24
                        Case Is < 48 : Me.DI_IconRect.Height = 32
                        Case Is < 72 : Me.DI_IconRect.Height = 48
                        Case Is < 96 : Me.DI_IconRect.Height = 72
                        Case Is < 128 : Me.DI_IconRect.Height = 96
                        Case Is < 192 : Me.DI_IconRect.Height = 128
                        Case Is < 256 : Me.DI_IconRect.Height = 192
                        Case Else : Me.DI_IconRect.Height = 256
                    End Select
            End Select
            '描画する原点
            Me.DI_IconRect.X = ValueAreaRect.Left
            ' The icon is always square, sized by the chosen height.
            Me.DI_IconRect.Width = Me.DI_IconRect.Height
            '縦方向の座標を調整
            If ValueAreaRect.Height > Me.DI_IconRect.Height Then
                ' Centred vertically only when the area is taller than the icon; otherwise the
                ' icon is pinned to the top and may run past the bottom.
                Me.DI_IconRect.Y = CInt((ValueAreaRect.Height - Me.DI_IconRect.Height) / 2.0) + ValueAreaRect.Top
            Else
                Me.DI_IconRect.Y = ValueAreaRect.Top
            End If

            ' From 8 up, the icon is converted to a bitmap for this one draw and disposed straight
            ' after.
            If Me.DI_IconRect.Height >= 8 Then
                '描画する高さが8以上だったら描画する
                Using iconBitmap As Bitmap = rectStyle.Icon.ToBitmap
                    Me.BGraphics.DrawImage(iconBitmap, Me.DI_IconRect)
                End Using
            ElseIf Me.DI_IconRect.Height > 3 Then
                '描画する高さが8より小さいけど4以上だったら4く感じの模様を描画する
                Me.DI_IconRect.X = ValueAreaRect.Left + CInt((ValueAreaRect.Width - 3) / 2.0)
                Me.DI_IconRect.Y = ValueAreaRect.Top + CInt((ValueAreaRect.Height - 3) / 2.0)
                Me.DI_IconRect.Height = 3
                Me.DI_IconRect.Width = Me.DI_IconRect.Height
                Me.DI_SolidBrush.Color = Color.FromArgb(115, 194, 115)
                Me.BGraphics.FillRectangle(Me.DI_SolidBrush, Me.DI_IconRect)
                ' Only the height is changed afterwards; the width stays 3, so this branch returns
                ' 3. Heights below 4 draw nothing and return that height.
                Me.DI_IconRect.Height = 5
            End If

            Return Me.DI_IconRect.Width

        End Function


        ''' <summary>
        ''' Prints the grid on one page. BackColor, Size and Margins are switched to the page's
        ''' values for the pass and put back afterwards; NeverDrawA keeps Draw from running a screen
        ''' pass with those values. The size is the page's less trim: the whole-grid printing passes
        ''' what it cut off the margin bounds, so that a page ends at its last whole column and row.
        ''' </summary>
        Friend Sub DrawForPrint(ByVal e As System.Drawing.Printing.PrintPageEventArgs, Optional ByVal trim As Size = Nothing)

            ' The saved margins, size and back colour are put back at the end so the screen pass
            ' sees the values it had before printing.
            Dim margintobeused As System.Drawing.Printing.Margins = Me.MarginsA
            Dim sizetobeused As Size = CKG.Size
            Dim colortobeused As Color = Me.CKG.BackColor
            Me.CKG.BackColor = Color.White
            ' An omitted trim is Nothing, which for Size means 0×0, so the full page bounds are
            ' used.
            Me.CKG.Size = e.PageBounds.Size - trim
            Me.MarginsA = e.PageSettings.Margins
            ' Set before DrawBase, so any Draw triggered during the print pass returns at once.
            Me.NeverDrawA = True

            '描画
            Me.BGraphics = e.Graphics
            Me.BGraphics.Clear(Color.White)
            Me.DrawBase(True)
            '余白の部分を白で塗る
            Me.BGraphics.FillRectangle(Brushes.White, New RectangleF(e.PageBounds.Size.Width - e.PageSettings.Margins.Right - 0.5F, 0, e.PageSettings.Margins.Right, e.PageBounds.Size.Height))
            Me.BGraphics.FillRectangle(Brushes.White, New RectangleF(0, e.PageBounds.Size.Height - e.PageSettings.Margins.Bottom - 0.5F, e.PageBounds.Size.Width, e.PageSettings.Margins.Bottom))

            ' Restored in the reverse order of setting; NeverDrawA is cleared first so the next
            ' screen Draw uses the restored values.
            Me.NeverDrawA = False
            Me.CKG.BackColor = colortobeused
            Me.CKG.Size = sizetobeused
            Me.MarginsA = margintobeused

        End Sub


        ''' <summary>
        ''' Renders the grid onto a caller's Graphics at the control's current size, on white and
        ''' without focus or scrollbars, since DrawBase is called with forPrint True.
        ''' </summary>
        Friend Sub DrawForGraphics(ByRef g As System.Drawing.Graphics)

            Dim sizetobeused As Size = CKG.Size
            Dim colortobeused As Color = Me.CKG.BackColor
            Me.CKG.BackColor = Color.White
            ' Keeps a screen Draw from running while BGraphics points at the caller's Graphics.
            Me.NeverDrawA = True

            '描画
            Me.BGraphics = g
            Me.BGraphics.Clear(Color.White)
            Me.DrawBase(True)

            Me.NeverDrawA = False
            Me.CKG.BackColor = colortobeused
            Me.CKG.Size = sizetobeused

        End Sub


        ''' <summary>
        ''' Paints straight onto the control without a buffer. Any error is swallowed, so
        ''' design-time rendering never throws.
        ''' </summary>
        Public Sub DrawForDesignMode()

            Try
                Me.BGraphics = Me.CKG.CreateGraphics()
                Me.BGraphics.Clear(Me.CKG.BackColor)
                Me.DrawBase(False)
            Catch ex As Exception
                'なにもしない
            End Try
            ' A separate Try makes the Graphics get disposed even when drawing failed part way.
            Try
                Me.BGraphics.Dispose()
            Catch ex As Exception
                'なにもしない
            End Try

        End Sub


        ''' <summary>
        ''' The screen entry point. It repaints the whole grid into an off-screen buffer and copies
        ''' it to the control in one step.
        ''' </summary>
        Public Sub Draw()

            ' IsNowDrawing stops re-entry, for example from the DoEvents call below raising
            ' another paint that reaches Draw.
            If Me.IsNowDrawing Then
                Exit Sub
            End If
            ' A zero or negative size would make an unusable buffer, so nothing is drawn.
            If CKG.Height <= 0 Then
                Exit Sub
            End If
            If CKG.Width <= 0 Then
                Exit Sub
            End If
            If Me.NeverDrawA Then
                Exit Sub
            End If
            Me.IsNowDrawing = True

            Try
                ' The previous buffer and Graphics are released before new ones are made; on the
                ' first call they are Nothing and the exception is ignored.
                Me.BufferedG.Dispose()
            Catch ex As Exception
                'なにもしない
            End Try
            Try
                Me.GraphicA.Dispose()
            Catch ex As Exception
                'なにもしない
            End Try

            Try
                Me.GraphicA = Me.CKG.CreateGraphics
                ' The buffer covers the control's display rectangle, and everything DrawBase
                ' paints goes to BGraphics, which is the buffer's surface.
                Me.BufferedG = Me.BufferedGContext.Allocate(Me.GraphicA, Me.CKG.DisplayRectangle)
                Me.BGraphics = Me.BufferedG.Graphics
            Catch ex As Exception
                ' The flag is cleared on this exit; otherwise every later Draw would return at the
                ' guard above.
                Me.IsNowDrawing = False
                Exit Sub
            End Try

            Me.BGraphics.Clear(Me.CKG.BackColor)
            Me.DrawBase(False)

            Try
                ' Copies the finished buffer to the control, so the user never sees a half-drawn
                ' frame.
                Me.BufferedG.Render()
            Catch ex As Exception
                'なにもしない
            End Try
            ' Pending messages are pumped unless the mouse is on a scrollbar.
            If Me.IsMouseOnScrollbar = False Then
                System.Windows.Forms.Application.DoEvents()
            End If

            ' Raised after the picture reaches the screen, so handlers see the new state.
            Me.CKG.OnDrawn(Me, New System.EventArgs)

            Me.IsNowDrawing = False

        End Sub

        ''' <summary>
        ''' Shared by every entry point. It creates the drawing tools, builds layout data and paints
        ''' the layers, with later layers covering earlier ones.
        ''' </summary>
        Private Sub DrawBase(forPrint As Boolean)

            ' Every pen and brush starts with an empty colour and width 1; each user has to set
            ' Color before drawing, as DrawIcon does for DI_SolidBrush.
            Me.DF_PenTop = New Pen(System.Drawing.Color.Empty, 1)
            Me.DF_PenBottom = New Pen(System.Drawing.Color.Empty, 1)
            Me.DF_PenLeft = New Pen(System.Drawing.Color.Empty, 1)
            Me.DF_PenRight = New Pen(System.Drawing.Color.Empty, 1)
            Me.DOF_PenBottom = New Pen(System.Drawing.Color.Empty, 1)
            Me.DOF_PenRight = New Pen(System.Drawing.Color.Empty, 1)
            Me.DF_PenShadow = New Pen(System.Drawing.Color.Empty, 1)
            Me.DC_SolidBrush = New SolidBrush(System.Drawing.Color.Empty)
            Me.DC_Pen = New Pen(System.Drawing.Color.Empty, 1)
            Me.DI_SolidBrush = New SolidBrush(System.Drawing.Color.Empty)

            ' The outer-frame data is built first because the wallpaper call below reads
            ' DAT_GridFlameStyle.AreaRect.
            Me.MakeDataForOuterFrame()
            ' The first add-in runs before anything is painted, so the grid layers are drawn over
            ' whatever it drew.
            Me.ExecuteAddInForFirstOfDraw()

            '壁紙を描く
            Me.DrawWallPaper(Me.DAT_GridFlameStyle.AreaRect, Me.CKG.DicGrid.WallPaperA, Me.CKG.DicGrid.WallPaperMethodA)

            ' Cell layout and cell painting run only when there is at least one row and one
            ' column.
            If Me.CKG.DicGrid.Rows > 0 AndAlso Me.CKG.DicGrid.Cols > 0 Then

                '描画位置を計算する
                Me.CalculationA.Calculate()
                '画面や印刷物に表示すべきデータを用意する
                Me.MakeDataForCell()
                '描画する前にフォーカスの再計算が必要であれば再計算する
                If forPrint = False Then
                    ' Focus is recalculated only for the screen, since printing draws no focus.
                    Me.CKG.FocusingA.CalcFocusForDraw()
                End If
                '個々のセルを描画する
                Me.DrawCells()

            Else

                'セルが存在しない場合の初期化
                Me.DAT_ArrayRow = CType(System.Array.CreateInstance(GetType(RCDat), 0), RCDat())
                Me.DAT_ArrayCol = CType(System.Array.CreateInstance(GetType(RCDat), 0), RCDat())
                Me.DAT_ArrayCell = CType(System.Array.CreateInstance(GetType(RectangleStyle), 0, 0), RectangleStyle(,))
                Me.DAT_VerticalScrollVisible = False
                Me.DAT_HorizontalScrollVisible = False

            End If

            '枠を描く
            Me.DrawOuterFrame(Me.DAT_GridFlameStyle)
            '合わせて、スクロールバーも描く
            If Me.IsNoCell = False AndAlso forPrint = False Then
                ' Focus and scrollbars are drawn only on screen and only when cells exist.
                Me.CKG.FocusingA.Draw()
                Me.DrawScrollBar()
            End If
            '用紙設定のマージンの外の部分を描く
            Me.DrawMarginsOutArea()

            ' The end add-in runs last, on top of every layer, and before the pens are disposed.
            Me.ExecuteAddInForEndOfDraw()

            ' The tools are disposed each pass because the next DrawBase call creates new ones.
            Me.DF_PenTop.Dispose()
            Me.DF_PenLeft.Dispose()
            Me.DF_PenRight.Dispose()
            Me.DF_PenBottom.Dispose()
            Me.DOF_PenBottom.Dispose()
            Me.DOF_PenRight.Dispose()
            Me.DF_PenShadow.Dispose()
            Me.DC_SolidBrush.Dispose()
            Me.DC_Pen.Dispose()
            Me.DI_SolidBrush.Dispose()

        End Sub


        ''' <summary>
        ''' Calls the end-of-draw add-in only when one is registered; its exceptions are swallowed
        ''' so a failing add-in cannot abort the pass.
        ''' </summary>
        Private Sub ExecuteAddInForEndOfDraw()
            If Me.AddInForEndOfDrawA IsNot Nothing Then
                Try
                    Me.CKG.ExecuteAddInA.AddInForEndOfDraw(Me.BGraphics)
                Catch ex As Exception
                    'なにもしない
                End Try
            End If
        End Sub


        ''' <summary>
        ''' Same guard and error handling as the end-of-draw call, used at the start of the pass.
        ''' </summary>
        Private Sub ExecuteAddInForFirstOfDraw()
            If Me.AddInForFirstOfDrawA IsNot Nothing Then
                Try
                    Me.CKG.ExecuteAddInA.AddInForFirstOfDraw(Me.BGraphics)
                Catch ex As Exception
                    'なにもしない
                End Try
            End If
        End Sub


        ''' <summary>
        ''' Rebuilds the outer-frame and cell data in the same order as DrawBase, without painting
        ''' anything.
        ''' </summary>
        Friend Sub MakeData()
            '緊急対処用 
            Me.MakeDataForOuterFrame()
            Me.MakeDataForCell()
        End Sub


        ''' <summary>
        ''' Presents the last buffer again without repainting it, unless NeverReDrawA is set; if no
        ''' buffer exists yet, the error is ignored.
        ''' </summary>
        Public Sub ReDraw()
            If Me.NeverReDrawA Then
                Exit Sub
            End If
            Try
                Me.BufferedG.Render()
            Catch ex As Exception
                'なにもしない
            End Try
        End Sub


    End Class
End Namespace
