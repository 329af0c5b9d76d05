' Draws one grid cell's border lines onto BGraphics, together with the short shadow strokes that
' surround them for cells whose appearance is Sunken or Rise. DrawFrame works in three steps.
' First, for each side the style enables, it loads that side's pen and computes the line's end
' points, moving each end in or out depending on which neighbouring lines meet there and on
' PriorityLineA. Second, it draws shadow strokes that reuse those points and neighbour flags.
' Third, it draws the main lines over the shadows. All working state lives in class fields, so the
' order of these steps matters.
Namespace Infrastructure


    Partial Public Class Drawing

        ''' <summary>
        ''' Every shadow colour in DrawFrame comes through this wrapper, which passes its arguments
        ''' unchanged to CkgKsFunc.ColorLightnessChange. The ratio is always BrightColorRatioA or
        ''' ShadowColorRatioA, and which one is used depends on the edge, the side of the line and
        ''' the appearance.
        ''' </summary>
        Private Function ColorLightnessChange(ByVal originColor As Color, ByVal ratio As Single) As Color
            Return CkgKsFunc.ColorLightnessChange(originColor, ratio)
        End Function


        ''' <summary>
        ''' Renders the frame of the cell at DAT_ArrayCell(DF_RowPos, DF_ColPos). Dimension 0 is the
        ''' row and dimension 1 is the column. Each neighbour lookup is guarded by GetUpperBound or
        ''' a &gt; 0 check, so the first and last rows and columns never index outside the array.
        ''' The pens, point sets, Has flags and DF_DrawLineBugFix are instance fields overwritten on
        ''' every call. Two calls on the same instance must therefore not run at once, and the
        ''' geometry blocks must run before the shadow blocks that read their results.
        ''' </summary>
        Private Sub DrawFrame(ByVal DF_RowPos As Integer, ByVal DF_ColPos As Integer)

            ' The side blocks below read this cell's widths, colours, dash settings and its
            ' AreaRectForFlame rectangle from DF_rectStyle. Neighbouring cells' widths are read
            ' straight from DAT_ArrayCell at the offset each check needs.
            DF_rectStyle = DAT_ArrayCell(DF_RowPos, DF_ColPos)

            '''''''''''''TOP'''''''''''''''
            If DF_rectStyle.DrawFlame.Top = True Then
                ' The top pen is a shared field reused for every cell. Its width, colour, compound
                ' array, dash style and dash offset are overwritten here before the final DrawLine
                ' at the bottom of the method uses them.
                DF_PenTop.Width = DF_rectStyle.TopWidth
                DF_PenTop.Color = DF_rectStyle.TopColor
                DF_PenTop.CompoundArray = DF_rectStyle.TopCompoundArray
                DF_PenTop.DashStyle = DF_rectStyle.TopDashStyle
                DF_PenTop.DashOffset = DF_rectStyle.TopDashOffset
                ' The order matters. In System.Drawing, assigning DashPattern switches the pen's
                ' DashStyle to Custom. Assigning DashStyle after the pattern would therefore
                ' replace the custom pattern with the stored style.
                If DF_rectStyle.TopDashPattern IsNot Nothing Then
                    DF_PenTop.DashPattern = DF_rectStyle.TopDashPattern
                End If

                ' DF_DrawLineBugFix is 1 for a line wider than one pixel and 0 otherwise. It is
                ' added to each far-end coordinate (Right - 1 + fix, Bottom - 1 + fix). A
                ' one-pixel line therefore stops on Right - 1, while a thicker one reaches Right.
                ' It is recomputed in every side block and every shadow block because each depends
                ' on its own side's width.
                If DF_rectStyle.TopWidth > 1 Then
                    DF_DrawLineBugFix = 1
                Else
                    DF_DrawLineBugFix = 0
                End If

                ' The top edge is horizontal. Both y values sit on the frame rectangle's Top, and
                ' only the x ends are moved by the corner rules below.
                DF_TopLinePoints.y1 = DF_rectStyle.AreaRectForFlame.Top
                DF_TopLinePoints.y2 = DF_TopLinePoints.y1

                ' DF_TopHas1 describes the left end of the top edge. Bottom means this cell has
                ' its own left line, and Left means the cell to the left has a top line. Right and
                ' Top are cleared unconditionally because this block never inspects those
                ' directions.
                DF_TopHas1.Right = False
                DF_TopHas1.Top = False

                If DF_rectStyle.LeftWidth > 0 Then
                    DF_TopHas1.Bottom = True
                Else
                    DF_TopHas1.Bottom = False
                End If

                ' Column 0 has no left neighbour, so Left stays False there instead of indexing
                ' column -1.
                If DF_ColPos > 0 Then
                    If DAT_ArrayCell(DF_RowPos, DF_ColPos - 1).TopWidth > 0 Then
                        DF_TopHas1.Left = True
                    Else
                        DF_TopHas1.Left = False
                    End If
                Else
                    DF_TopHas1.Left = False
                End If

                ' DF_TopHas2 mirrors DF_TopHas1 for the right end of the top edge. Bottom means
                ' this cell has its own right line, and Right means the next cell in the row has a
                ' top line.
                DF_TopHas2.Left = False
                DF_TopHas2.Top = False

                If DF_rectStyle.RightWidth > 0 Then
                    DF_TopHas2.Bottom = True
                Else
                    DF_TopHas2.Bottom = False
                End If

                ' GetUpperBound(1) is the index of the last column. In that column there is no
                ' right neighbour whose top width could be checked, so Right is left False.
                If DF_ColPos < DAT_ArrayCell.GetUpperBound(1) Then
                    If DAT_ArrayCell(DF_RowPos, DF_ColPos + 1).TopWidth > 0 Then
                        DF_TopHas2.Right = True
                    Else
                        DF_TopHas2.Right = False
                    End If
                Else
                    DF_TopHas2.Right = False
                End If

                ' PriorityLineA decides which line owns a corner. Under HV.Horizontal the top line
                ' is stretched outward over a vertical line meeting it. Under HV.Vertical it is
                ' pulled inward so the vertical line covers the corner. In both modes only the
                ' HasLineResult.Bottom result changes an end; any other result leaves the end on
                ' the rectangle corner.
                Select Case PriorityLineA
                    Case HV.Horizontal

                        Select Case DF_TopHas1.Result()
                            Case HasLineResult.Bottom
                                ' Example: with Left = 10 and LeftWidth = 3, x1 = 10 - Floor(1.5)
                                ' = 9. The top line then starts one pixel left of the rectangle,
                                ' over the outer part of the left line.
                                DF_TopLinePoints.x1 = DF_rectStyle.AreaRectForFlame.Left _
                                                      - Math.Floor(DF_rectStyle.LeftWidth / 2)
                            Case Else
                                DF_TopLinePoints.x1 = DF_rectStyle.AreaRectForFlame.Left
                        End Select

                        Select Case DF_TopHas2.Result()
                            Case HasLineResult.Bottom
                                ' Example: with Right = 50, TopWidth = 2 (fix 1) and RightWidth =
                                ' 3, x2 = 50 - 1 + 1 + Ceiling(1.5) = 52. Floor is used at the
                                ' left end and Ceiling at the right, so an odd width is split 1
                                ' and 2 between the two sides.
                                DF_TopLinePoints.x2 = DF_rectStyle.AreaRectForFlame.Right - 1 +
                                                      DF_DrawLineBugFix +
                                                      Math.Ceiling(DF_rectStyle.RightWidth / 2)
                            Case Else
                                DF_TopLinePoints.x2 = DF_rectStyle.AreaRectForFlame.Right - 1 +
                                                      DF_DrawLineBugFix
                        End Select

                    ' Under HV.Vertical the same flags pull the ends inward. The left and right
                    ' lines then run unbroken through both top corners, and the top line fits
                    ' between them.
                    Case HV.Vertical

                        Select Case DF_TopHas1.Result()
                            Case HasLineResult.Bottom
                                ' Example: with Left = 10 and LeftWidth = 3, x1 = 10 +
                                ' Ceiling(1.5) = 12. The top line starts just inside the left line
                                ' instead of running over it.
                                DF_TopLinePoints.x1 = DF_rectStyle.AreaRectForFlame.Left +
                                                      Math.Ceiling(DF_rectStyle.LeftWidth / 2)
                            Case Else
                                DF_TopLinePoints.x1 = DF_rectStyle.AreaRectForFlame.Left
                        End Select

                        Select Case DF_TopHas2.Result()
                            Case HasLineResult.Bottom
                                ' With Right = 50, TopWidth = 2 and RightWidth = 3, x2 = 50 - 1 +
                                ' 1 - Floor(1.5) = 49, which stops short of the right line.
                                DF_TopLinePoints.x2 = DF_rectStyle.AreaRectForFlame.Right - 1 +
                                                      DF_DrawLineBugFix -
                                                      Math.Floor(DF_rectStyle.RightWidth / 2)
                            Case Else
                                DF_TopLinePoints.x2 = DF_rectStyle.AreaRectForFlame.Right - 1 + DF_DrawLineBugFix
                        End Select

                End Select

                ' When the corner adjustments leave both ends on the same x, the far end is pushed
                ' 0.1 further. This keeps the segment's length above zero. The same guard follows
                ' every segment computed later in the method.
                If DF_TopLinePoints.x1 = DF_TopLinePoints.x2 Then
                    DF_TopLinePoints.x2 = DF_TopLinePoints.x2 + 0.1
                End If

            End If

            '''''''''''''BOTTOM'''''''''''''''
            If DF_rectStyle.DrawFlame.Bottom = True Then
                ' The bottom pen is loaded the same way as the top pen, including the
                ' pattern-after-style order. It is drawn only in the final line-draw step.
                DF_PenBottom.Width = DF_rectStyle.BottomWidth
                DF_PenBottom.Color = DF_rectStyle.BottomColor
                DF_PenBottom.CompoundArray = DF_rectStyle.BottomCompoundArray
                DF_PenBottom.DashStyle = DF_rectStyle.BottomDashStyle
                DF_PenBottom.DashOffset = DF_rectStyle.BottomDashOffset
                If DF_rectStyle.BottomDashPattern IsNot Nothing Then
                    DF_PenBottom.DashPattern = DF_rectStyle.BottomDashPattern
                End If

                If DF_rectStyle.BottomWidth > 1 Then
                    DF_DrawLineBugFix = 1
                Else
                    DF_DrawLineBugFix = 0
                End If

                ' The bottom edge lies on the rectangle's Bottom. The vertical lines' lower ends,
                ' by contrast, use Bottom - 1 + DF_DrawLineBugFix, so they meet this y only when
                ' their own width exceeds one.
                DF_BottomLinePoints.y1 = DF_rectStyle.AreaRectForFlame.Bottom

                DF_BottomLinePoints.y2 = DF_BottomLinePoints.y1

                ' At the left end of the bottom edge, up to three lines can meet. Top is this
                ' cell's own left line, Left is the left neighbour's bottom line, and Bottom is
                ' the left line of the cell in the next row. Right is cleared because nothing to
                ' the right of this end is inspected.
                DF_BottomHas1.Right = False
                DF_BottomHas1.Top = (DF_rectStyle.LeftWidth > 0)
                If DF_ColPos > 0 Then
                    DF_BottomHas1.Left = (DAT_ArrayCell(DF_RowPos, DF_ColPos - 1).BottomWidth > 0)
                Else
                    DF_BottomHas1.Left = False
                End If

                ' GetUpperBound(0) is the last row. In that row nothing below exists, so Bottom
                ' stays False and the later DF_RowPos + 1 lookups in the HasLineResult.Bottom and
                ' TopBottom branches are not reached.
                If DAT_ArrayCell.GetUpperBound(0) > DF_RowPos Then
                    DF_BottomHas1.Bottom = (DAT_ArrayCell(DF_RowPos + 1, DF_ColPos).LeftWidth > 0)
                Else
                    DF_BottomHas1.Bottom = False
                End If

                ' DF_BottomHas2 describes the right end. Top is this cell's own right line, Right
                ' is the bottom line of the next cell in the row, and Bottom is the right line of
                ' the cell below. Left is never set for this end.
                DF_BottomHas2.Left = False
                DF_BottomHas2.Top = (DF_rectStyle.RightWidth > 0)

                If DF_ColPos < DAT_ArrayCell.GetUpperBound(1) Then
                    DF_BottomHas2.Right = (DAT_ArrayCell(DF_RowPos, DF_ColPos + 1).BottomWidth > 0)
                Else
                    DF_BottomHas2.Right = False
                End If

                If DAT_ArrayCell.GetUpperBound(0) > DF_RowPos Then
                    DF_BottomHas2.Bottom = (DAT_ArrayCell(DF_RowPos + 1, DF_ColPos).RightWidth > 0)
                Else
                    DF_BottomHas2.Bottom = False
                End If

                ' The same corner rule as for the top edge applies, but a vertical line can now
                ' arrive from above, from below or from both. Each branch therefore measures the
                ' width of whichever line is actually present. Under HV.Horizontal a single
                ' vertical line makes the bottom line extend over that line's outer part.
                Select Case PriorityLineA
                    Case HV.Horizontal

                        Select Case DF_BottomHas1.Result()
                            Case HasLineResult.Top
                                DF_BottomLinePoints.x1 = DF_rectStyle.AreaRectForFlame.Left _
                                                         - Math.Floor(DF_rectStyle.LeftWidth / 2)
                            Case HasLineResult.Bottom
                                ' Only the cell below has a left line here, so its width decides
                                ' the overhang. For example, with Left = 10 and a lower LeftWidth
                                ' of 5, x1 = 10 - 2 = 8.
                                DF_BottomLinePoints.x1 = DF_rectStyle.AreaRectForFlame.Left _
                                                         - Math.Floor(DAT_ArrayCell(DF_RowPos + 1, DF_ColPos).LeftWidth / 2)
                            Case HasLineResult.TopBottom
                                ' When lines come from both above and below, the end moves inward
                                ' by half the thinner width, even under horizontal priority. For
                                ' example, LeftWidth 4 above and 2 below give Left + Ceiling(2 /
                                ' 2) = Left + 1.
                                DF_BottomLinePoints.x1 = DF_rectStyle.AreaRectForFlame.Left _
                                                         + Math.Ceiling(Min(DF_rectStyle.LeftWidth,
                                                          DAT_ArrayCell(DF_RowPos + 1, DF_ColPos).LeftWidth) / 2)
                            Case Else
                                DF_BottomLinePoints.x1 = DF_rectStyle.AreaRectForFlame.Left
                        End Select


                        Select Case DF_BottomHas2.Result()
                            Case HasLineResult.Top
                                ' Example: with Right = 50, BottomWidth = 1 (fix 0) and RightWidth
                                ' = 3, x2 = 50 - 1 + 0 + 2 = 51.
                                DF_BottomLinePoints.x2 = DF_rectStyle.AreaRectForFlame.Right - 1 + DF_DrawLineBugFix +
                                                         Math.Ceiling(DF_rectStyle.RightWidth / 2)
                            Case HasLineResult.Bottom
                                DF_BottomLinePoints.x2 = DF_rectStyle.AreaRectForFlame.Right - 1 +
                                                         DF_DrawLineBugFix + _
                                                         Math.Ceiling(DAT_ArrayCell(DF_RowPos + 1, DF_ColPos).RightWidth / 2)
                            Case HasLineResult.TopBottom
                                ' Both vertical lines present: the end is pulled back by half the
                                ' thinner width. For example, RightWidth 3 above and 5 below with
                                ' fix 1 give 50 - 1 + 1 - Floor(3 / 2) = 49.
                                DF_BottomLinePoints.x2 = DF_rectStyle.AreaRectForFlame.Right - 1 +
                                                         DF_DrawLineBugFix - _
                                                         Math.Floor(Min(DF_rectStyle.RightWidth,
                                                              DAT_ArrayCell(DF_RowPos + 1, DF_ColPos).RightWidth) / 2 _
                                                        )
                            Case Else
                                DF_BottomLinePoints.x2 = DF_rectStyle.AreaRectForFlame.Right - 1 + DF_DrawLineBugFix
                        End Select


                    ' Under HV.Vertical every case that has a vertical line pulls the end inward,
                    ' so the vertical lines keep the corner.
                    Case HV.Vertical

                        Select Case DF_BottomHas1.Result()
                            Case HasLineResult.Top
                                DF_BottomLinePoints.x1 = DF_rectStyle.AreaRectForFlame.Left _
                                                         + Math.Ceiling(DF_rectStyle.LeftWidth / 2)
                            Case HasLineResult.Bottom
                                DF_BottomLinePoints.x1 = DF_rectStyle.AreaRectForFlame.Left _
                                                         + Math.Ceiling(DAT_ArrayCell(DF_RowPos + 1, DF_ColPos).LeftWidth / 2)
                            ' TopLeftBottom is grouped with TopBottom. When the left neighbour's
                            ' bottom line also meets this corner, the end is still placed half the
                            ' thinner vertical width inside the rectangle.
                            Case HasLineResult.TopLeftBottom, HasLineResult.TopBottom
                                DF_BottomLinePoints.x1 = DF_rectStyle.AreaRectForFlame.Left _
                                                         + Math.Ceiling(Min(DF_rectStyle.LeftWidth,
                                                            DAT_ArrayCell(DF_RowPos + 1, DF_ColPos).LeftWidth) / 2)
                            Case Else
                                DF_BottomLinePoints.x1 = DF_rectStyle.AreaRectForFlame.Left
                        End Select


                        Select Case DF_BottomHas2.Result()
                            Case HasLineResult.Top
                                DF_BottomLinePoints.x2 = DF_rectStyle.AreaRectForFlame.Right - 1 + DF_DrawLineBugFix -
                                                         Math.Floor(DF_rectStyle.RightWidth / 2)
                            Case HasLineResult.Bottom
                                DF_BottomLinePoints.x2 = DF_rectStyle.AreaRectForFlame.Right - 1 +
                                                         DF_DrawLineBugFix -
                                                         Math.Floor(DAT_ArrayCell(DF_RowPos + 1, DF_ColPos).RightWidth / 2)
                            ' TopRightBottom is treated like TopBottom. A right neighbour's bottom
                            ' line meeting the corner does not change how far the end is pulled
                            ' back.
                            Case HasLineResult.TopBottom, HasLineResult.TopRightBottom
                                DF_BottomLinePoints.x2 = DF_rectStyle.AreaRectForFlame.Right - 1 +
                                                         DF_DrawLineBugFix -
                                                         Math.Floor(Min(DF_rectStyle.RightWidth,
                                                            DAT_ArrayCell(DF_RowPos + 1, DF_ColPos).RightWidth) / 2)
                            Case Else
                                DF_BottomLinePoints.x2 = DF_rectStyle.AreaRectForFlame.Right - 1 + DF_DrawLineBugFix
                        End Select

                End Select
                If DF_BottomLinePoints.x1 = DF_BottomLinePoints.x2 Then
                    DF_BottomLinePoints.x2 = DF_BottomLinePoints.x2 + 0.1
                End If
            End If
            '''''''''''''' RIGHT'''''''''''''''
            If DF_rectStyle.DrawFlame.Right = True Then
                ' The right pen is loaded from the Right* style properties. The same
                ' pattern-after-style order applies.
                DF_PenRight.Width = DF_rectStyle.RightWidth
                DF_PenRight.Color = DF_rectStyle.RightColor
                DF_PenRight.CompoundArray = DF_rectStyle.RightCompoundArray
                DF_PenRight.DashStyle = DF_rectStyle.RightDashStyle
                DF_PenRight.DashOffset = DF_rectStyle.RightDashOffset
                If DF_rectStyle.RightDashPattern IsNot Nothing Then
                    DF_PenRight.DashPattern = DF_rectStyle.RightDashPattern
                End If

                If DF_rectStyle.RightWidth > 1 Then
                    DF_DrawLineBugFix = 1
                Else
                    DF_DrawLineBugFix = 0
                End If

                ' The right edge is vertical at x = Right for both ends. Only y1 and y2 are
                ' adjusted by the corner rules that follow.
                DF_RightLinePoints.x1 = DF_rectStyle.AreaRectForFlame.Right
                DF_RightLinePoints.x2 = DF_RightLinePoints.x1

                ' DF_RightHas1 describes the top end of the right edge. Left is this cell's own
                ' top line, Top is the right line of the cell above, and Right is the top line of
                ' the next cell in the row. Bottom is cleared because nothing below this end is
                ' inspected.
                DF_RightHas1.Bottom = False
                If DF_rectStyle.TopWidth > 0 Then
                    DF_RightHas1.Left = True
                Else
                    DF_RightHas1.Left = False
                End If

                ' Row 0 has no row above, so Top stays False instead of indexing row -1.
                If DF_RowPos > 0 Then
                    DF_RightHas1.Top = (DAT_ArrayCell(DF_RowPos - 1, DF_ColPos).RightWidth > 0)
                Else
                    DF_RightHas1.Top = False
                End If

                If DAT_ArrayCell.GetUpperBound(1) > DF_ColPos Then
                    DF_RightHas1.Right = (DAT_ArrayCell(DF_RowPos, DF_ColPos + 1).TopWidth > 0)
                Else
                    DF_RightHas1.Right = False
                End If

                ' DF_RightHas2 describes the bottom end. Left is this cell's own bottom line,
                ' Bottom is the right line of the cell below, and Right is the bottom line of the
                ' next cell in the row. Top is cleared because nothing above this end is
                ' inspected.
                DF_RightHas2.Top = False
                If DF_rectStyle.BottomWidth > 0 Then
                    DF_RightHas2.Left = True
                Else
                    DF_RightHas2.Left = False
                End If

                If DAT_ArrayCell.GetUpperBound(0) > DF_RowPos Then
                    DF_RightHas2.Bottom = (DAT_ArrayCell(DF_RowPos + 1, DF_ColPos).RightWidth > 0)
                Else
                    DF_RightHas2.Bottom = False
                End If

                If DF_ColPos < DAT_ArrayCell.GetUpperBound(1) Then
                    DF_RightHas2.Right = (DAT_ArrayCell(DF_RowPos, DF_ColPos + 1).BottomWidth > 0)
                Else
                    DF_RightHas2.Right = False
                End If

                ' For a vertical edge the roles flip. Under HV.Horizontal the right line is
                ' shortened so it starts below, and ends above, the horizontal lines meeting it.
                ' Under HV.Vertical it is lengthened to run over them.
                Select Case PriorityLineA
                    Case HV.Horizontal

                        Select Case DF_RightHas1.Result()
                            Case HasLineResult.Left
                                ' Example: with Top = 20 and TopWidth = 3, y1 = 20 + Ceiling(1.5)
                                ' = 22, just below this cell's top line.
                                DF_RightLinePoints.y1 = DF_rectStyle.AreaRectForFlame.Top _
                                                        + Math.Ceiling(DF_rectStyle.TopWidth / 2)

                            Case HasLineResult.Right
                                DF_RightLinePoints.y1 = DF_rectStyle.AreaRectForFlame.Top _
                                                        + Math.Ceiling(DAT_ArrayCell(DF_RowPos, DF_ColPos + 1).TopWidth / 2)

                            ' TopLeftRight shares the LeftRight formula. Once horizontal lines
                            ' meet on both sides, a right line arriving from above does not change
                            ' the start: it is placed half the thinner horizontal width below Top.
                            Case HasLineResult.TopLeftRight, HasLineResult.LeftRight
                                DF_RightLinePoints.y1 = DF_rectStyle.AreaRectForFlame.Top _
                                                        + Math.Ceiling(Min(DF_rectStyle.TopWidth,
                                                          DAT_ArrayCell(DF_RowPos, DF_ColPos + 1).TopWidth) / 2)

                            Case Else
                                DF_RightLinePoints.y1 = DF_rectStyle.AreaRectForFlame.Top

                        End Select

                        Select Case DF_RightHas2.Result()
                            Case HasLineResult.Left
                                DF_RightLinePoints.y2 = DF_rectStyle.AreaRectForFlame.Bottom - 1 + DF_DrawLineBugFix _
                                                                        - Math.Floor(DF_rectStyle.BottomWidth / 2)
                            Case HasLineResult.Right
                                DF_RightLinePoints.y2 = DF_rectStyle.AreaRectForFlame.Bottom - 1 + DF_DrawLineBugFix _
                                                        - Math.Floor(DAT_ArrayCell(DF_RowPos, DF_ColPos + 1).BottomWidth / 2)

                            ' LeftRightBottom is grouped with LeftRight. The end is pulled up by
                            ' half the thinner bottom width, whether or not a right line continues
                            ' below.
                            Case HasLineResult.LeftRight, HasLineResult.LeftRightBottom
                                DF_RightLinePoints.y2 = DF_rectStyle.AreaRectForFlame.Bottom - 1 + DF_DrawLineBugFix _
                                                        - Math.Floor(Min(DF_rectStyle.BottomWidth,
                                                          DAT_ArrayCell(DF_RowPos, DF_ColPos + 1).BottomWidth) / 2)

                            Case Else
                                DF_RightLinePoints.y2 = DF_rectStyle.AreaRectForFlame.Bottom - 1 + DF_DrawLineBugFix
                        End Select

                    Case HV.Vertical

                        Select Case DF_RightHas1.Result()
                            Case HasLineResult.Left
                                ' Example: with Top = 20 and TopWidth = 3, y1 = 20 - Floor(1.5) =
                                ' 19. The right line then starts one pixel above the rectangle,
                                ' over the top line's upper part.
                                DF_RightLinePoints.y1 = DF_rectStyle.AreaRectForFlame.Top _
                                                        - Math.Floor(DF_rectStyle.TopWidth / 2)

                            Case HasLineResult.Right
                                DF_RightLinePoints.y1 = DF_rectStyle.AreaRectForFlame.Top _
                                                        - Math.Floor(DAT_ArrayCell(DF_RowPos, DF_ColPos + 1).TopWidth / 2)

                            ' With horizontal lines on both sides, the start still moves inward
                            ' under vertical priority, by half the thinner width. Any other
                            ' combination, including ones with a line from above, leaves it on
                            ' Top.
                            Case HasLineResult.LeftRight
                                DF_RightLinePoints.y1 = DF_rectStyle.AreaRectForFlame.Top _
                                                        + Math.Ceiling(Min(DF_rectStyle.TopWidth,
                                                          DAT_ArrayCell(DF_RowPos, DF_ColPos + 1).TopWidth) / 2)

                            Case Else
                                DF_RightLinePoints.y1 = DF_rectStyle.AreaRectForFlame.Top
                        End Select

                        Select Case DF_RightHas2.Result()
                            Case HasLineResult.Left
                                ' Example: with Bottom = 60, RightWidth = 2 (fix 1) and
                                ' BottomWidth = 3, y2 = 60 - 1 + 1 + 2 = 62, running over the
                                ' bottom line.
                                DF_RightLinePoints.y2 = DF_rectStyle.AreaRectForFlame.Bottom - 1 + DF_DrawLineBugFix _
                                                        + Math.Ceiling(DF_rectStyle.BottomWidth / 2)

                            Case HasLineResult.Right
                                DF_RightLinePoints.y2 = DF_rectStyle.AreaRectForFlame.Bottom - 1 + DF_DrawLineBugFix _
                                                        + Math.Ceiling(DAT_ArrayCell(DF_RowPos, DF_ColPos + 1).BottomWidth / 2)
                            Case HasLineResult.LeftRight
                                DF_RightLinePoints.y2 = DF_rectStyle.AreaRectForFlame.Bottom - 1 + DF_DrawLineBugFix _
                                                        - Math.Floor(Min(DF_rectStyle.BottomWidth,
                                                          DAT_ArrayCell(DF_RowPos, DF_ColPos + 1).BottomWidth) / 2)
                            Case Else
                                DF_RightLinePoints.y2 = DF_rectStyle.AreaRectForFlame.Bottom - 1 + DF_DrawLineBugFix

                        End Select

                End Select

                ' The zero-length guard is needed here too, because a short rectangle combined
                ' with wide crossing lines can bring y1 and y2 together.
                If DF_RightLinePoints.y1 = DF_RightLinePoints.y2 Then
                    DF_RightLinePoints.y2 = DF_RightLinePoints.y2 + 0.1
                End If
            End If


            ''''''''''''' LEFT'''''''''''''''
            If DF_rectStyle.DrawFlame.Left = True Then
                ' The left pen is loaded from the Left* style properties. The same
                ' pattern-after-style order applies.
                DF_PenLeft.Width = DF_rectStyle.LeftWidth
                DF_PenLeft.Color = DF_rectStyle.LeftColor
                DF_PenLeft.CompoundArray = DF_rectStyle.LeftCompoundArray
                DF_PenLeft.DashStyle = DF_rectStyle.LeftDashStyle
                DF_PenLeft.DashOffset = DF_rectStyle.LeftDashOffset
                If DF_rectStyle.LeftDashPattern IsNot Nothing Then
                    DF_PenLeft.DashPattern = DF_rectStyle.LeftDashPattern
                End If

                If DF_rectStyle.LeftWidth > 1 Then
                    DF_DrawLineBugFix = 1
                Else
                    DF_DrawLineBugFix = 0
                End If

                ' The left edge is vertical at x = Left for both ends.
                DF_LeftLinePoints.x1 = DF_rectStyle.AreaRectForFlame.Left
                DF_LeftLinePoints.x2 = DF_LeftLinePoints.x1

                ' For the left edge, each end checks only this cell's own horizontal line (Right)
                ' and the same-column neighbour's left line (Top for the cell above, Bottom for
                ' the cell below). The left neighbour's horizontal lines are not examined, so Left
                ' is always False.
                DF_LeftHas1.Bottom = False
                DF_LeftHas1.Left = False

                If DF_rectStyle.TopWidth > 0 Then
                    DF_LeftHas1.Right = True
                Else
                    DF_LeftHas1.Right = False
                End If

                If DF_RowPos > 0 Then
                    DF_LeftHas1.Top = (DAT_ArrayCell(DF_RowPos - 1, DF_ColPos).LeftWidth > 0)
                Else
                    DF_LeftHas1.Top = False
                End If

                DF_LeftHas2.Top = False
                DF_LeftHas2.Left = False

                If DF_rectStyle.BottomWidth > 0 Then
                    DF_LeftHas2.Right = True
                Else
                    DF_LeftHas2.Right = False
                End If

                If DF_RowPos < DAT_ArrayCell.GetUpperBound(0) Then
                    DF_LeftHas2.Bottom = (DAT_ArrayCell(DF_RowPos + 1, DF_ColPos).LeftWidth > 0)
                Else
                    DF_LeftHas2.Bottom = False
                End If

                ' Only HasLineResult.Right, meaning this cell's own top or bottom line alone,
                ' moves an end. Every other combination leaves the end on the rectangle. The
                ' direction follows the same priority rule as the right edge.
                Select Case PriorityLineA
                    Case HV.Horizontal

                        Select Case DF_LeftHas1.Result()
                            Case HasLineResult.Right
                                ' Example: with Top = 20 and TopWidth = 2, y1 = 20 + 1 = 21 under
                                ' horizontal priority. Under vertical priority the branch below
                                ' gives 20 - 1 = 19 instead.
                                DF_LeftLinePoints.y1 = DF_rectStyle.AreaRectForFlame.Top _
                                                       + Math.Ceiling(DF_rectStyle.TopWidth / 2)
                            Case Else
                                DF_LeftLinePoints.y1 = DF_rectStyle.AreaRectForFlame.Top
                        End Select

                        Select Case DF_LeftHas2.Result()
                            Case HasLineResult.Right
                                DF_LeftLinePoints.y2 = DF_rectStyle.AreaRectForFlame.Bottom - 1 + DF_DrawLineBugFix _
                                                       - Math.Floor(DF_rectStyle.BottomWidth / 2)
                            Case Else
                                DF_LeftLinePoints.y2 = DF_rectStyle.AreaRectForFlame.Bottom - 1 + DF_DrawLineBugFix
                        End Select

                    Case HV.Vertical

                        Select Case DF_LeftHas1.Result()
                            Case HasLineResult.Right
                                DF_LeftLinePoints.y1 = DF_rectStyle.AreaRectForFlame.Top _
                                                       - Math.Floor(DF_rectStyle.TopWidth / 2)
                            Case Else
                                DF_LeftLinePoints.y1 = DF_rectStyle.AreaRectForFlame.Top
                        End Select

                        Select Case DF_LeftHas2.Result()
                            Case HasLineResult.Right
                                DF_LeftLinePoints.y2 = DF_rectStyle.AreaRectForFlame.Bottom - 1 + DF_DrawLineBugFix _
                                                       + Math.Ceiling(DF_rectStyle.BottomWidth / 2)
                            Case Else
                                DF_LeftLinePoints.y2 = DF_rectStyle.AreaRectForFlame.Bottom - 1 + DF_DrawLineBugFix
                        End Select

                End Select
                ' The guard keeps the left segment's length above zero, as for the other three
                ' sides.
                If DF_LeftLinePoints.y1 = DF_LeftLinePoints.y2 Then
                    DF_LeftLinePoints.y2 = DF_LeftLinePoints.y2 + 0.1
                End If

            End If

            ''''''''''''SHADOW
            If DF_rectStyle.DrawFlame.Right = True Then
                ' The right-edge shadow pass starts here. It reads DF_RightLinePoints and the
                ' DF_RightHas flags, which the geometry block above fills under the same
                ' DrawFlame.Right condition. Its own DF_DrawLineBugFix is recomputed from
                ' RightWidth because the left-edge block last set it from LeftWidth.
                If DF_rectStyle.RightWidth > 1 Then
                    DF_DrawLineBugFix = 1
                Else
                    DF_DrawLineBugFix = 0
                End If

                'Right1

                If OrgMergeAppearance(DF_RowPos, DF_ColPos) Then

                    ' Right1 draws a line just inside the right line, on this cell's side, at x =
                    ' Right - Floor(w / 2) - 1; for example, Right 50 and width 3 give 48. The
                    ' enclosing If passes for any appearance value other than zero. When this cell
                    ' has its own top or bottom line, the ends start and stop inside those lines;
                    ' otherwise they follow the right line's ends.
                    DF_ShadowLine.x1 = DF_RightLinePoints.x1 - Math.Floor(DF_rectStyle.RightWidth / 2) - 1
                    DF_ShadowLine.x2 = DF_ShadowLine.x1

                    If DF_RightHas1.Left = True Then
                        DF_ShadowLine.y1 = DF_rectStyle.AreaRectForFlame.Top _
                                           + Math.Ceiling(DF_rectStyle.TopWidth / 2) + 1
                    Else
                        DF_ShadowLine.y1 = DF_RightLinePoints.y1
                    End If

                    If DF_RightHas2.Left = True Then
                        DF_ShadowLine.y2 = DF_rectStyle.AreaRectForFlame.Bottom _
                                           - Math.Floor(DF_rectStyle.BottomWidth / 2) - 2
                    Else
                        DF_ShadowLine.y2 = DF_RightLinePoints.y2 - DF_DrawLineBugFix
                    End If
                    If DF_ShadowLine.y1 = DF_ShadowLine.y2 Then
                        DF_ShadowLine.y2 = DF_ShadowLine.y2 + 0.1
                    End If


                    ' For this cell's side of its right line, Sunken uses the right frame colour
                    ' with BrightColorRatioA, and Rise uses the merged background colour with
                    ' ShadowColorRatioA. The pairing is reversed on the far side of the line and
                    ' on left and top edges, so opposite faces of a cell get opposite tones.
                    Select Case OrgMergeAppearance(DF_RowPos, DF_ColPos)
                        Case CellFrameAppearance.Sunken
                            DF_PenShadow.Color = ColorLightnessChange(DF_rectStyle.RightColor, _
                                                                      BrightColorRatioA)
                        Case CellFrameAppearance.Rise
                            DF_PenShadow.Color = ColorLightnessChange(OrgMergeBackColor(DF_RowPos, DF_ColPos), _
                                                                      ShadowColorRatioA)
                    End Select

                    BGraphics.DrawLine(DF_PenShadow, DF_ShadowLine.x1, _
                                       DF_ShadowLine.y1, DF_ShadowLine.x2, _
                                       DF_ShadowLine.y2)

                End If

                'Right2
                If DF_ColPos < DAT_ArrayCell.GetUpperBound(1) Then
                    If OrgMergeAppearance(DF_RowPos, DF_ColPos + 1) Then

                        ' Right2 shades the far side of the right line, inside the next column's
                        ' cell, at x = Right + Ceiling(w / 2); for example, width 3 at Right 50
                        ' gives 52. Its vertical extent is trimmed by the right neighbour's top
                        ' and bottom widths rather than by this cell's.
                        DF_ShadowLine.x1 = DF_RightLinePoints.x1 + Math.Ceiling(DF_rectStyle.RightWidth / 2)
                        DF_ShadowLine.x2 = DF_ShadowLine.x1

                        If DF_RightHas1.Right = True Then
                            DF_ShadowLine.y1 = DF_rectStyle.AreaRectForFlame.Top _
                                               + Math.Ceiling(DAT_ArrayCell(DF_RowPos, DF_ColPos + 1).TopWidth / 2)

                        Else
                            DF_ShadowLine.y1 = DF_RightLinePoints.y1
                        End If

                        If DF_RightHas2.Right = True Then
                            DF_ShadowLine.y2 = DF_rectStyle.AreaRectForFlame.Bottom _
                                               - Math.Floor(DAT_ArrayCell(DF_RowPos, DF_ColPos + 1).BottomWidth / 2) - 1
                        Else
                            DF_ShadowLine.y2 = DF_RightLinePoints.y2 - DF_DrawLineBugFix
                        End If
                        If DF_ShadowLine.y1 = DF_ShadowLine.y2 Then
                            DF_ShadowLine.y2 = DF_ShadowLine.y2 + 0.1
                        End If

                        ' The ratios here are the reverse of Right1's and follow the neighbour's
                        ' appearance and background colour. A Sunken neighbour takes
                        ' ShadowColorRatioA, and a Rise neighbour takes BrightColorRatioA.
                        Select Case OrgMergeAppearance(DF_RowPos, DF_ColPos + 1)
                            Case CellFrameAppearance.Sunken
                                DF_PenShadow.Color = ColorLightnessChange(DF_rectStyle.RightColor, _
                                                                          ShadowColorRatioA)
                            Case CellFrameAppearance.Rise
                                DF_PenShadow.Color = ColorLightnessChange(OrgMergeBackColor(DF_RowPos, DF_ColPos + 1), _
                                                                          BrightColorRatioA)
                        End Select

                        BGraphics.DrawLine(DF_PenShadow, DF_ShadowLine.x1, DF_ShadowLine.y1, _
                                           DF_ShadowLine.x2, DF_ShadowLine.y2)

                    End If
                Else
                    ' In the last column there is no cell to the right. Only a Sunken cell gets an
                    ' outer shade there, in its right frame colour with ShadowColorRatioA,
                    ' spanning the right line's full length.
                    If DF_rectStyle.Appearance = CellFrameAppearance.Sunken Then
                        DF_ShadowLine.x1 = DF_RightLinePoints.x1 + Math.Ceiling(DF_rectStyle.RightWidth / 2)
                        DF_ShadowLine.x2 = DF_ShadowLine.x1
                        DF_ShadowLine.y1 = DF_RightLinePoints.y1
                        DF_ShadowLine.y2 = DF_RightLinePoints.y2 - DF_DrawLineBugFix

                        If DF_ShadowLine.y1 = DF_ShadowLine.y2 Then
                            DF_ShadowLine.y2 = DF_ShadowLine.y2 + 0.1
                        End If

                        DF_PenShadow.Color = ColorLightnessChange(DF_rectStyle.RightColor, _
                                                                  ShadowColorRatioA)

                        BGraphics.DrawLine(DF_PenShadow, DF_ShadowLine.x1, DF_ShadowLine.y1, _
                                           DF_ShadowLine.x2, DF_ShadowLine.y2)
                    End If
                End If

                'Right3/Up
                If ((PriorityLineA = HV.Vertical) AndAlso (DF_RightHas1.Top = False)) _
                   OrElse Not (DF_RightHas1.Top = True _
                   Or DF_RightHas1.Left = True Or DF_RightHas1.Right = True) Then

                    ' Right3 and Right4 fill the gap above the top end of the right line with a
                    ' horizontal stub one pixel above y1. They run under vertical priority when no
                    ' right line comes from above, or under either priority when no line at all
                    ' meets that end.
                    DF_ShadowLine.y1 = DF_RightLinePoints.y1 - 1
                    DF_ShadowLine.y2 = DF_ShadowLine.y1

                    If DF_rectStyle.RightWidth > 1 Then

                        If DF_RowPos > 0 Then
                            If OrgMergeAppearance(DF_RowPos - 1, DF_ColPos) Then

                                ' Right3 shades the inner part of the line for the cell above,
                                ' from Right - Floor(w / 2) to Right - 1, and only when the width
                                ' exceeds one. For example, width 3 at Right 50 gives 49 to 49, so
                                ' the 0.1 guard widens it.
                                DF_ShadowLine.x1 = DF_RightLinePoints.x1 _
                                                   - Math.Floor(DF_rectStyle.RightWidth / 2)
                                DF_ShadowLine.x2 = DF_RightLinePoints.x1 - 1
                                If DF_ShadowLine.x1 = DF_ShadowLine.x2 Then
                                    DF_ShadowLine.x2 = DF_ShadowLine.x2 + 0.1
                                End If

                                Select Case OrgMergeAppearance(DF_RowPos - 1, DF_ColPos)
                                    Case CellFrameAppearance.Sunken
                                        DF_PenShadow.Color = ColorLightnessChange(DF_rectStyle.RightColor, _
                                                                                  BrightColorRatioA)
                                    Case CellFrameAppearance.Rise
                                        DF_PenShadow.Color = ColorLightnessChange(OrgMergeBackColor(DF_RowPos - 1, DF_ColPos), _
                                                                                  ShadowColorRatioA)
                                End Select

                                BGraphics.DrawLine(DF_PenShadow, DF_ShadowLine.x1, DF_ShadowLine.y1, _
                                                   DF_ShadowLine.x2, DF_ShadowLine.y2)

                            End If
                        End If
                    End If

                    'Right4/Up
                    If DF_RowPos > 0 Then
                        If DF_ColPos < DAT_ArrayCell.GetUpperBound(1) Then
                            If OrgMergeAppearance(DF_RowPos - 1, DF_ColPos + 1) Then

                                ' Right4 shades the outer part, from Right to Right + Ceiling(w /
                                ' 2) - 1, for the cell up and to the right. With width 1 both ends
                                ' equal Right, and the guard applies.
                                DF_ShadowLine.x1 = DF_RightLinePoints.x1
                                DF_ShadowLine.x2 = DF_RightLinePoints.x1 _
                                                   + Math.Ceiling(DF_rectStyle.RightWidth / 2) - 1
                                If DF_ShadowLine.x1 = DF_ShadowLine.x2 Then
                                    DF_ShadowLine.x2 = DF_ShadowLine.x2 + 0.1
                                End If

                                Select Case OrgMergeAppearance(DF_RowPos - 1, DF_ColPos + 1)
                                    Case CellFrameAppearance.Sunken
                                        DF_PenShadow.Color = ColorLightnessChange(DF_rectStyle.RightColor, _
                                                                                  BrightColorRatioA)
                                    Case CellFrameAppearance.Rise
                                        DF_PenShadow.Color = ColorLightnessChange(OrgMergeBackColor(DF_RowPos - 1, DF_ColPos + 1), _
                                                                                  ShadowColorRatioA)
                                End Select

                                BGraphics.DrawLine(DF_PenShadow, _
                                                   DF_ShadowLine.x1, _
                                                   DF_ShadowLine.y1, _
                                                   DF_ShadowLine.x2, _
                                                   DF_ShadowLine.y2)
                            End If
                        Else
                            ' In the last column there is no diagonal cell, so the cell directly
                            ' above decides. The stub is drawn only when that cell is Sunken, with
                            ' BrightColorRatioA on the right frame colour.
                            If OrgMergeAppearance(DF_RowPos - 1, DF_ColPos) = CellFrameAppearance.Sunken Then

                                DF_ShadowLine.x1 = DF_RightLinePoints.x1
                                DF_ShadowLine.x2 = DF_RightLinePoints.x1 _
                                                   + Math.Ceiling(DF_rectStyle.RightWidth / 2) - 1
                                If DF_ShadowLine.x1 = DF_ShadowLine.x2 Then
                                    DF_ShadowLine.x2 = DF_ShadowLine.x2 + 0.1
                                End If

                                DF_PenShadow.Color = ColorLightnessChange(DF_rectStyle.RightColor, _
                                                                          BrightColorRatioA)

                                BGraphics.DrawLine(DF_PenShadow, _
                                                   DF_ShadowLine.x1, _
                                                   DF_ShadowLine.y1, _
                                                   DF_ShadowLine.x2, _
                                                   DF_ShadowLine.y2)
                            End If

                        End If
                    End If
                End If


                'Right5/Down
                If ((PriorityLineA = HV.Vertical) AndAlso (DF_RightHas2.Bottom = False)) _
                   OrElse Not (DF_RightHas2.Bottom = True Or _
                   DF_RightHas2.Left = True Or DF_RightHas2.Right = True) Then

                    ' Right5 and Right6 mirror Right3 and Right4 at the bottom end of the right
                    ' line. The stub sits one pixel below the line's last pixel (y2 -
                    ' DF_DrawLineBugFix + 1), and the run condition uses the Has2 flags.
                    DF_ShadowLine.y1 = DF_RightLinePoints.y2 - DF_DrawLineBugFix + 1
                    DF_ShadowLine.y2 = DF_ShadowLine.y1

                    If DF_rectStyle.RightWidth > 1 Then
                        If DF_RowPos < DAT_ArrayCell.GetUpperBound(0) Then
                            If OrgMergeAppearance(DF_RowPos + 1, DF_ColPos) Then

                                DF_ShadowLine.x1 = DF_RightLinePoints.x1 _
                                                   - Math.Floor(DF_rectStyle.RightWidth / 2)
                                DF_ShadowLine.x2 = DF_RightLinePoints.x1 - 1
                                If DF_ShadowLine.x1 = DF_ShadowLine.x2 Then
                                    DF_ShadowLine.x2 = DF_ShadowLine.x2 + 0.1
                                End If

                                ' The lower neighbours take the same ratio pairing as Right2:
                                ' Sunken uses ShadowColorRatioA on the frame colour, and Rise uses
                                ' BrightColorRatioA on the merged background colour.
                                Select Case OrgMergeAppearance(DF_RowPos + 1, DF_ColPos)
                                    Case CellFrameAppearance.Sunken
                                        DF_PenShadow.Color = ColorLightnessChange(DF_rectStyle.RightColor, _
                                                                                  ShadowColorRatioA)
                                    Case CellFrameAppearance.Rise
                                        DF_PenShadow.Color = ColorLightnessChange(OrgMergeBackColor(DF_RowPos + 1, DF_ColPos), _
                                                                                  BrightColorRatioA)
                                End Select

                                BGraphics.DrawLine(DF_PenShadow, DF_ShadowLine.x1, DF_ShadowLine.y1, _
                                                   DF_ShadowLine.x2, DF_ShadowLine.y2)

                            End If
                        End If
                    End If

                    'Right6/Down
                    If DF_RowPos < DAT_ArrayCell.GetUpperBound(0) Then
                        If DF_ColPos < DAT_ArrayCell.GetUpperBound(1) Then
                            If OrgMergeAppearance(DF_RowPos + 1, DF_ColPos + 1) Then

                                DF_ShadowLine.x1 = DF_RightLinePoints.x1
                                DF_ShadowLine.x2 = DF_RightLinePoints.x1 _
                                                   + Math.Ceiling(DF_rectStyle.RightWidth / 2) - 1
                                If DF_ShadowLine.x1 = DF_ShadowLine.x2 Then
                                    DF_ShadowLine.x2 = DF_ShadowLine.x2 + 0.1
                                End If

                                Select Case OrgMergeAppearance(DF_RowPos + 1, DF_ColPos + 1)
                                    Case CellFrameAppearance.Sunken
                                        DF_PenShadow.Color = ColorLightnessChange(DF_rectStyle.RightColor, _
                                                                                  ShadowColorRatioA)
                                    Case CellFrameAppearance.Rise
                                        DF_PenShadow.Color = ColorLightnessChange(OrgMergeBackColor(DF_RowPos + 1, DF_ColPos + 1), _
                                                                                  BrightColorRatioA)
                                End Select

                                BGraphics.DrawLine(DF_PenShadow, DF_ShadowLine.x1, DF_ShadowLine.y1, _
                                                   DF_ShadowLine.x2, DF_ShadowLine.y2)

                            End If
                        Else
                            ' In the last column the cell directly below is tested instead of a
                            ' diagonal cell, and only its Sunken appearance draws a stub.
                            If OrgMergeAppearance(DF_RowPos + 1, DF_ColPos) = CellFrameAppearance.Sunken Then
                                DF_ShadowLine.x1 = DF_RightLinePoints.x1
                                DF_ShadowLine.x2 = DF_RightLinePoints.x1 _
                                                   + Math.Ceiling(DF_rectStyle.RightWidth / 2) - 1
                                If DF_ShadowLine.x1 = DF_ShadowLine.x2 Then
                                    DF_ShadowLine.x2 = DF_ShadowLine.x2 + 0.1
                                End If

                                DF_PenShadow.Color = ColorLightnessChange(DF_rectStyle.RightColor, _
                                                                          ShadowColorRatioA)

                                BGraphics.DrawLine(DF_PenShadow, DF_ShadowLine.x1, DF_ShadowLine.y1, _
                                                   DF_ShadowLine.x2, DF_ShadowLine.y2)

                            End If

                        End If

                    End If
                End If

            End If

            'bottom
            If DF_rectStyle.DrawFlame.Bottom = True Then

                ' The bottom-edge shadow pass mirrors the right-edge pass with x and y swapped.
                ' Bottom1 shades inside this cell above the line, and Bottom2 shades below it in
                ' the next row. Bottom3 and Bottom4 add vertical stubs left of the line's start,
                ' and Bottom5 and Bottom6 add them right of its end.
                If DF_rectStyle.BottomWidth > 1 Then
                    DF_DrawLineBugFix = 1
                Else
                    DF_DrawLineBugFix = 0
                End If

                'Bottom1/Left

                If OrgMergeAppearance(DF_RowPos, DF_ColPos) Then

                    ' Bottom1 sits at y = Bottom - Floor(w / 2) - 1; for example, Bottom 60 and
                    ' width 3 give 58. Its left end steps inside this cell's left line when that
                    ' line exists.
                    DF_ShadowLine.y1 = DF_BottomLinePoints.y1 - Math.Floor(DF_rectStyle.BottomWidth / 2) - 1
                    DF_ShadowLine.y2 = DF_ShadowLine.y1

                    If DF_BottomHas1.Top = True Then
                        DF_ShadowLine.x1 = DF_rectStyle.AreaRectForFlame.Left _
                                           + Math.Ceiling(DF_rectStyle.LeftWidth / 2) + 1
                    Else
                        DF_ShadowLine.x1 = DF_BottomLinePoints.x1
                    End If

                    If DF_BottomHas2.Top = True Then
                        DF_ShadowLine.x2 = DF_ShadowLine.x2 - Math.Floor(DF_rectStyle.RightWidth / 2)
                        DF_ShadowLine.x2 = DF_rectStyle.AreaRectForFlame.Right _
                                           - Math.Floor(DF_rectStyle.RightWidth / 2) - 1
                    Else
                        DF_ShadowLine.x2 = DF_BottomLinePoints.x2 - DF_DrawLineBugFix
                    End If
                    If DF_ShadowLine.x1 = DF_ShadowLine.x2 Then
                        DF_ShadowLine.x2 = DF_ShadowLine.x2 + 0.1
                    End If

                    Select Case OrgMergeAppearance(DF_RowPos, DF_ColPos)
                        Case CellFrameAppearance.Sunken
                            DF_PenShadow.Color = ColorLightnessChange(DF_rectStyle.BottomColor, _
                                                                      BrightColorRatioA)
                        Case CellFrameAppearance.Rise
                            DF_PenShadow.Color = ColorLightnessChange(OrgMergeBackColor(DF_RowPos, DF_ColPos), _
                                                                      ShadowColorRatioA)
                    End Select

                    BGraphics.DrawLine(DF_PenShadow, DF_ShadowLine.x1, DF_ShadowLine.y1, _
                                       DF_ShadowLine.x2, DF_ShadowLine.y2)
                End If

                'Bottom2/Left
                If DF_RowPos < DAT_ArrayCell.GetUpperBound(0) Then

                    If OrgMergeAppearance(DF_RowPos + 1, DF_ColPos) Then

                        ' Bottom2 sits below the line at y = Bottom + Ceiling(w / 2). Its ends are
                        ' trimmed by the left and right widths of the cell in the next row, and it
                        ' is coloured by that cell's appearance.
                        DF_ShadowLine.y1 = DF_BottomLinePoints.y1 _
                                           + Math.Ceiling(DF_rectStyle.BottomWidth / 2)
                        DF_ShadowLine.y2 = DF_ShadowLine.y1

                        If DF_BottomHas1.Bottom = True Then
                            DF_ShadowLine.x1 = DF_rectStyle.AreaRectForFlame.Left _
                                               + Math.Ceiling(DAT_ArrayCell(DF_RowPos + 1, DF_ColPos).LeftWidth / 2) + 1
                        Else
                            DF_ShadowLine.x1 = DF_BottomLinePoints.x1
                        End If

                        If DF_BottomHas2.Bottom = True Then
                            DF_ShadowLine.x2 = DF_rectStyle.AreaRectForFlame.Right _
                                               - Math.Floor(DAT_ArrayCell(DF_RowPos + 1, DF_ColPos).RightWidth / 2) - 1
                        Else
                            DF_ShadowLine.x2 = DF_BottomLinePoints.x2 - DF_DrawLineBugFix
                        End If

                        If DF_ShadowLine.x1 = DF_ShadowLine.x2 Then
                            DF_ShadowLine.x2 = DF_ShadowLine.x2 + 0.1
                        End If

                        Select Case OrgMergeAppearance(DF_RowPos + 1, DF_ColPos)
                            Case CellFrameAppearance.Sunken
                                DF_PenShadow.Color = ColorLightnessChange(DF_rectStyle.BottomColor, _
                                                                          ShadowColorRatioA)
                            Case CellFrameAppearance.Rise
                                DF_PenShadow.Color = ColorLightnessChange(OrgMergeBackColor(DF_RowPos + 1, DF_ColPos), _
                                                                          BrightColorRatioA)
                        End Select

                        BGraphics.DrawLine(DF_PenShadow, DF_ShadowLine.x1, DF_ShadowLine.y1, _
                                           DF_ShadowLine.x2, DF_ShadowLine.y2)

                    End If
                Else
                    ' In the last row there is no cell below. Only a Sunken cell gets an outer
                    ' shade, spanning the bottom line's full length, in its bottom frame colour
                    ' with ShadowColorRatioA.
                    If DF_rectStyle.Appearance = CellFrameAppearance.Sunken Then
                        DF_ShadowLine.x1 = DF_BottomLinePoints.x1
                        DF_ShadowLine.x2 = DF_BottomLinePoints.x2 - DF_DrawLineBugFix
                        DF_ShadowLine.y1 = DF_BottomLinePoints.y1 _
                                           + Math.Ceiling(DF_rectStyle.BottomWidth / 2)
                        DF_ShadowLine.y2 = DF_ShadowLine.y1

                        If DF_ShadowLine.x1 = DF_ShadowLine.x2 Then
                            DF_ShadowLine.x2 = DF_ShadowLine.x2 + 0.1
                        End If

                        DF_PenShadow.Color = ColorLightnessChange(DF_rectStyle.BottomColor, _
                                                                  ShadowColorRatioA)

                        BGraphics.DrawLine(DF_PenShadow, _
                                           DF_ShadowLine.x1, DF_ShadowLine.y1, _
                                           DF_ShadowLine.x2, DF_ShadowLine.y2)
                    End If
                End If


                'Bottom3/Left
                If ((PriorityLineA = HV.Horizontal) AndAlso _
                   (DF_BottomHas1.Left = False)) _
                   OrElse Not (DF_BottomHas1.Bottom = True Or DF_BottomHas1.Left = True Or _
                   DF_BottomHas1.Top = True) Then

                    ' Bottom3 runs under horizontal priority when the left neighbour has no bottom
                    ' line, or under either priority when no line meets the left end at all. It
                    ' places a vertical stub one pixel left of x1, shading the upper part of the
                    ' line for the left neighbour.
                    DF_ShadowLine.x1 = DF_BottomLinePoints.x1 - 1
                    DF_ShadowLine.x2 = DF_ShadowLine.x1

                    If DF_rectStyle.BottomWidth > 1 Then
                        If DF_ColPos > 0 Then
                            If OrgMergeAppearance(DF_RowPos, DF_ColPos - 1) Then

                                DF_ShadowLine.y1 = DF_BottomLinePoints.y1 _
                                                   - Math.Floor(DF_rectStyle.BottomWidth / 2)
                                DF_ShadowLine.y2 = DF_BottomLinePoints.y1 - 1
                                If DF_ShadowLine.y1 = DF_ShadowLine.y2 Then
                                    DF_ShadowLine.y2 = DF_ShadowLine.y2 + 0.1
                                End If

                                Select Case OrgMergeAppearance(DF_RowPos, DF_ColPos - 1)
                                    Case CellFrameAppearance.Sunken
                                        DF_PenShadow.Color = ColorLightnessChange(DF_rectStyle.BottomColor, _
                                                                                  BrightColorRatioA)
                                    Case CellFrameAppearance.Rise
                                        DF_PenShadow.Color = ColorLightnessChange(OrgMergeBackColor(DF_RowPos, DF_ColPos - 1), _
                                                                                  ShadowColorRatioA)

                                End Select

                                BGraphics.DrawLine(DF_PenShadow, DF_ShadowLine.x1, _
                                                   DF_ShadowLine.y1, DF_ShadowLine.x2, _
                                                   DF_ShadowLine.y2)
                            End If
                        End If
                    End If


                    'Bottom4/Left
                    If DF_RowPos < DAT_ArrayCell.GetUpperBound(0) AndAlso DF_ColPos > 0 Then

                        ' Bottom4 shades the lower part of the line, from Bottom to Bottom +
                        ' Ceiling(w / 2) - 1, for the cell down and to the left. In the last row
                        ' the ElseIf tests the left neighbour instead and draws only if it is
                        ' Sunken. In column 0 neither branch runs.
                        If OrgMergeAppearance(DF_RowPos + 1, DF_ColPos - 1) Then

                            DF_ShadowLine.y1 = DF_BottomLinePoints.y1
                            DF_ShadowLine.y2 = DF_BottomLinePoints.y1 _
                                               + Math.Ceiling(DF_rectStyle.BottomWidth / 2) - 1
                            If DF_ShadowLine.y1 = DF_ShadowLine.y2 Then
                                DF_ShadowLine.y2 = DF_ShadowLine.y2 + 0.1
                            End If

                            Select Case OrgMergeAppearance(DF_RowPos + 1, DF_ColPos - 1)
                                Case CellFrameAppearance.Sunken
                                    DF_PenShadow.Color = ColorLightnessChange(DF_rectStyle.BottomColor, _
                                                                              BrightColorRatioA)
                                Case CellFrameAppearance.Rise
                                    DF_PenShadow.Color = ColorLightnessChange(OrgMergeBackColor(DF_RowPos + 1, DF_ColPos - 1), _
                                                                              ShadowColorRatioA)
                            End Select

                            BGraphics.DrawLine(DF_PenShadow, _
                                               DF_ShadowLine.x1, _
                                               DF_ShadowLine.y1, DF_ShadowLine.x2, _
                                               DF_ShadowLine.y2)
                        End If
                    ElseIf DF_ColPos > 0 Then
                        If OrgMergeAppearance(DF_RowPos, DF_ColPos - 1) = CellFrameAppearance.Sunken Then

                            DF_ShadowLine.y1 = DF_BottomLinePoints.y1
                            DF_ShadowLine.y2 = DF_BottomLinePoints.y1 _
                                               + Math.Ceiling(DF_rectStyle.BottomWidth / 2) - 1
                            If DF_ShadowLine.y1 = DF_ShadowLine.y2 Then
                                DF_ShadowLine.y2 = DF_ShadowLine.y2 + 0.1
                            End If

                            DF_PenShadow.Color = ColorLightnessChange(DF_rectStyle.BottomColor, _
                                                                      BrightColorRatioA)

                            BGraphics.DrawLine(DF_PenShadow, _
                                               DF_ShadowLine.x1, DF_ShadowLine.y1, DF_ShadowLine.x2, _
                                               DF_ShadowLine.y2)

                        End If

                    End If

                End If


                'Bottom5/Right
                If ((PriorityLineA = HV.Horizontal) AndAlso (DF_BottomHas2.Right = False)) _
                   OrElse Not (DF_BottomHas2.Bottom = True Or _
                   DF_BottomHas2.Top = True Or DF_BottomHas2.Right = True) Then

                    ' Bottom5 places a vertical stub one pixel right of the line's last pixel. For
                    ' widths above one it shades the upper part for the right neighbour. In the
                    ' last column it falls back to this cell, but only when this cell is also in
                    ' the last row and is Sunken.
                    DF_ShadowLine.x1 = DF_BottomLinePoints.x2 - DF_DrawLineBugFix + 1
                    DF_ShadowLine.x2 = DF_ShadowLine.x1

                    If DF_rectStyle.BottomWidth > 1 Then
                        If DF_ColPos < DAT_ArrayCell.GetUpperBound(1) Then
                            If OrgMergeAppearance(DF_RowPos, DF_ColPos + 1) Then

                                DF_ShadowLine.y1 = DF_BottomLinePoints.y1 _
                                                   - Math.Floor(DF_rectStyle.BottomWidth / 2)
                                DF_ShadowLine.y2 = DF_BottomLinePoints.y1 - 1
                                If DF_ShadowLine.y1 = DF_ShadowLine.y2 Then
                                    DF_ShadowLine.y2 = DF_ShadowLine.y2 + 0.1
                                End If

                                Select Case OrgMergeAppearance(DF_RowPos, DF_ColPos + 1)
                                    Case CellFrameAppearance.Sunken
                                        DF_PenShadow.Color = ColorLightnessChange(DF_rectStyle.RightColor, _
                                                                                  ShadowColorRatioA)

                                    Case CellFrameAppearance.Rise
                                        DF_PenShadow.Color = ColorLightnessChange(OrgMergeBackColor(DF_RowPos, DF_ColPos + 1), _
                                                                                  BrightColorRatioA)
                                End Select

                                BGraphics.DrawLine(DF_PenShadow, DF_ShadowLine.x1, DF_ShadowLine.y1, _
                                                   DF_ShadowLine.x2, DF_ShadowLine.y2)
                            End If
                        ElseIf DF_RowPos = DAT_ArrayCell.GetUpperBound(0) Then
                            If OrgMergeAppearance(DF_RowPos, DF_ColPos) = CellFrameAppearance.Sunken Then

                                DF_ShadowLine.y1 = DF_BottomLinePoints.y1 _
                                                   - Math.Floor(DF_rectStyle.BottomWidth / 2)
                                DF_ShadowLine.y2 = DF_BottomLinePoints.y1 - 1
                                If DF_ShadowLine.y1 = DF_ShadowLine.y2 Then
                                    DF_ShadowLine.y2 = DF_ShadowLine.y2 + 0.1
                                End If

                                DF_PenShadow.Color = ColorLightnessChange(DF_rectStyle.BottomColor, _
                                                                          ShadowColorRatioA)

                                BGraphics.DrawLine(DF_PenShadow, DF_ShadowLine.x1, DF_ShadowLine.y1, _
                                                   DF_ShadowLine.x2, DF_ShadowLine.y2)
                            End If

                        End If
                    End If

                    'Bottom6/Right
                    If DF_RowPos < DAT_ArrayCell.GetUpperBound(0) AndAlso DF_ColPos < DAT_ArrayCell.GetUpperBound(1) Then
                        ' Bottom6 covers the lower part past the line's end and has three cases.
                        ' For interior cells, the diagonal cell decides. In the last row with a
                        ' column still to the right, the right neighbour decides. In the last
                        ' column, in any row, this cell's own Sunken appearance decides.
                        If OrgMergeAppearance(DF_RowPos + 1, DF_ColPos + 1) Then

                            DF_ShadowLine.y1 = DF_BottomLinePoints.y1
                            DF_ShadowLine.y2 = DF_BottomLinePoints.y1 _
                                               + Math.Ceiling(DF_rectStyle.BottomWidth / 2) - 1
                            If DF_ShadowLine.y1 = DF_ShadowLine.y2 Then
                                DF_ShadowLine.y2 = DF_ShadowLine.y2 + 0.1
                            End If

                            Select Case OrgMergeAppearance(DF_RowPos + 1, DF_ColPos + 1)
                                Case CellFrameAppearance.Sunken
                                    If DF_rectStyle.RightWidth <> 0 Then
                                        DF_PenShadow.Color = ColorLightnessChange(DF_rectStyle.RightColor, _
                                                                                  ShadowColorRatioA)
                                    End If

                                Case CellFrameAppearance.Rise
                                    DF_PenShadow.Color = ColorLightnessChange(OrgMergeBackColor(DF_RowPos + 1, DF_ColPos + 1), _
                                                                              BrightColorRatioA)
                            End Select

                            BGraphics.DrawLine(DF_PenShadow, DF_ShadowLine.x1, DF_ShadowLine.y1, _
                                               DF_ShadowLine.x2, DF_ShadowLine.y2)
                        End If
                    ElseIf DF_ColPos < DAT_ArrayCell.GetUpperBound(1) Then
                        If OrgMergeAppearance(DF_RowPos, DF_ColPos + 1) = CellFrameAppearance.Sunken Then
                            DF_ShadowLine.y1 = DF_BottomLinePoints.y1
                            DF_ShadowLine.y2 = DF_BottomLinePoints.y1 _
                                               + Math.Ceiling(DF_rectStyle.BottomWidth / 2) - 1
                            If DF_ShadowLine.y1 = DF_ShadowLine.y2 Then
                                DF_ShadowLine.y2 = DF_ShadowLine.y2 + 0.1
                            End If

                            DF_PenShadow.Color = ColorLightnessChange(DF_rectStyle.RightColor, _
                                                                      ShadowColorRatioA)

                            BGraphics.DrawLine(DF_PenShadow, DF_ShadowLine.x1, DF_ShadowLine.y1, _
                                               DF_ShadowLine.x2, DF_ShadowLine.y2)

                        End If
                    ElseIf OrgMergeAppearance(DF_RowPos, DF_ColPos) = CellFrameAppearance.Sunken Then
                        ' This branch is reached for every row of the last column, because both
                        ' earlier tests require a column to the right.
                        DF_ShadowLine.y1 = DF_BottomLinePoints.y1
                        DF_ShadowLine.y2 = DF_BottomLinePoints.y1 _
                                           + Math.Ceiling(DF_rectStyle.BottomWidth / 2) - 1
                        If DF_ShadowLine.y1 = DF_ShadowLine.y2 Then
                            DF_ShadowLine.y2 = DF_ShadowLine.y2 + 0.1
                        End If

                        DF_PenShadow.Color = ColorLightnessChange(DF_rectStyle.RightColor, _
                                                                  ShadowColorRatioA)

                        BGraphics.DrawLine(DF_PenShadow, DF_ShadowLine.x1, DF_ShadowLine.y1, _
                                           DF_ShadowLine.x2, DF_ShadowLine.y2)
                    End If
                End If
            End If


            'Left

            If DF_rectStyle.DrawFlame.Left = True Then
                ' The left-edge shadow pass draws three strokes. Left1 shades this cell's side,
                ' just right of the line. Left2 and Left3 add horizontal stubs above and below the
                ' line for the cells in the neighbouring rows. No stroke is drawn on the outer
                ' side of the left line.
                If DF_rectStyle.LeftWidth > 1 Then
                    DF_DrawLineBugFix = 1
                Else
                    DF_DrawLineBugFix = 0
                End If

                'Left1
                If OrgMergeAppearance(DF_RowPos, DF_ColPos) Then

                    ' Left1 sits at x = Left + Ceiling(w / 2); for example, Left 10 and width 3
                    ' give 12. Its ends step inside this cell's own top and bottom lines when
                    ' those exist.
                    DF_ShadowLine.x1 = DF_LeftLinePoints.x1 + Math.Ceiling(DF_rectStyle.LeftWidth / 2)
                    DF_ShadowLine.x2 = DF_ShadowLine.x1

                    If DF_LeftHas1.Right = True Then
                        DF_ShadowLine.y1 = DF_rectStyle.AreaRectForFlame.Top _
                                           + Math.Ceiling(DF_rectStyle.TopWidth / 2)
                    Else
                        DF_ShadowLine.y1 = DF_LeftLinePoints.y1
                    End If

                    If DF_LeftHas2.Right = True Then
                        DF_ShadowLine.y2 = DF_rectStyle.AreaRectForFlame.Bottom _
                                           - Math.Ceiling(DF_rectStyle.BottomWidth / 2)
                    Else
                        DF_ShadowLine.y2 = DF_LeftLinePoints.y2 - DF_DrawLineBugFix
                    End If
                    If DF_ShadowLine.y1 = DF_ShadowLine.y2 Then
                        DF_ShadowLine.y2 = DF_ShadowLine.y2 + 0.1
                    End If

                    ' On a left edge the inner side reverses the right edge's ratios: Sunken takes
                    ' ShadowColorRatioA on the left frame colour, and Rise takes BrightColorRatioA
                    ' on the merged background colour.
                    Select Case OrgMergeAppearance(DF_RowPos, DF_ColPos)
                        Case CellFrameAppearance.Sunken
                            DF_PenShadow.Color = ColorLightnessChange(DF_rectStyle.LeftColor, _
                                                                      ShadowColorRatioA)
                        Case CellFrameAppearance.Rise
                            DF_PenShadow.Color = ColorLightnessChange(OrgMergeBackColor(DF_RowPos, DF_ColPos), _
                                                                      BrightColorRatioA)
                    End Select

                    BGraphics.DrawLine(DF_PenShadow, DF_ShadowLine.x1, DF_ShadowLine.y1, _
                                       DF_ShadowLine.x2, DF_ShadowLine.y2)
                End If

                'Left2/Up


                If ((PriorityLineA = HV.Vertical) AndAlso (DF_LeftHas1.Top = False)) _
                   OrElse Not (DF_LeftHas1.Top = True Or DF_LeftHas1.Right = True) Then

                    ' Left2 runs under vertical priority when the cell above has no left line, or
                    ' when neither that line nor this cell's top line meets the end. It shades
                    ' Left to Left + Ceiling(w / 2) - 1, one pixel above y1, in the colour of the
                    ' cell above.
                    If DF_RowPos > 0 Then
                        If OrgMergeAppearance(DF_RowPos - 1, DF_ColPos) Then

                            DF_ShadowLine.x1 = DF_LeftLinePoints.x1
                            DF_ShadowLine.x2 = DF_LeftLinePoints.x1 + _
                                               Math.Ceiling(DF_rectStyle.LeftWidth / 2) - 1
                            DF_ShadowLine.y1 = DF_LeftLinePoints.y1 - 1
                            DF_ShadowLine.y2 = DF_ShadowLine.y1
                            If DF_ShadowLine.x1 = DF_ShadowLine.x2 Then
                                DF_ShadowLine.x2 = DF_ShadowLine.x2 + 0.1
                            End If

                            Select Case OrgMergeAppearance(DF_RowPos - 1, DF_ColPos)
                                Case CellFrameAppearance.Sunken
                                    DF_PenShadow.Color = ColorLightnessChange(DF_rectStyle.LeftColor, _
                                                                              BrightColorRatioA)
                                Case CellFrameAppearance.Rise
                                    DF_PenShadow.Color = ColorLightnessChange(OrgMergeBackColor(DF_RowPos - 1, DF_ColPos), _
                                                                              ShadowColorRatioA)
                            End Select

                            BGraphics.DrawLine(DF_PenShadow, DF_ShadowLine.x1, DF_ShadowLine.y1, _
                                               DF_ShadowLine.x2, DF_ShadowLine.y2)
                        End If
                    End If
                End If


                'Left3/Down

                If DF_RowPos < DAT_ArrayCell.GetUpperBound(0) Then
                    ' Left3 has no priority or neighbour-line condition. It is drawn whenever a
                    ' next row exists and that row's appearance at this column is nonzero, one
                    ' pixel below the left line's last pixel.
                    If OrgMergeAppearance(DF_RowPos + 1, DF_ColPos) Then
                        DF_ShadowLine.x1 = DF_LeftLinePoints.x1
                        DF_ShadowLine.x2 = DF_LeftLinePoints.x1 + _
                                           Math.Ceiling(DF_rectStyle.LeftWidth / 2) - 1

                        DF_ShadowLine.y1 = DF_LeftLinePoints.y2 - DF_DrawLineBugFix + 1
                        DF_ShadowLine.y2 = DF_ShadowLine.y1

                        If DF_ShadowLine.x1 = DF_ShadowLine.x2 Then
                            DF_ShadowLine.x2 = DF_ShadowLine.x2 + 0.1
                        End If

                        Select Case OrgMergeAppearance(DF_RowPos + 1, DF_ColPos)
                            Case CellFrameAppearance.Sunken
                                DF_PenShadow.Color = ColorLightnessChange(DF_rectStyle.LeftColor, _
                                                                          ShadowColorRatioA)
                            Case CellFrameAppearance.Rise
                                DF_PenShadow.Color = ColorLightnessChange(OrgMergeBackColor(DF_RowPos + 1, DF_ColPos), _
                                                                          BrightColorRatioA)
                        End Select

                        BGraphics.DrawLine(DF_PenShadow, DF_ShadowLine.x1, DF_ShadowLine.y1, _
                                           DF_ShadowLine.x2, DF_ShadowLine.y2)

                    End If
                End If
            End If


            'Top

            If DF_rectStyle.DrawFlame.Top = True Then
                ' The top-edge shadow pass draws Top1 inside the cell below the line, plus
                ' vertical stubs at each end for the left and right neighbours. DF_DrawLineBugFix
                ' is recomputed from TopWidth because later coordinates subtract it from
                ' DF_TopLinePoints.x2.
                If DF_rectStyle.TopWidth > 1 Then
                    DF_DrawLineBugFix = 1
                Else
                    DF_DrawLineBugFix = 0
                End If

                'Top1/Left

                If OrgMergeAppearance(DF_RowPos, DF_ColPos) Then

                    ' Top1 sits at y = Top + Ceiling(w / 2); for example, Top 20 and width 3 give
                    ' 22. With a Sunken appearance it takes ShadowColorRatioA, like the left
                    ' edge's inner side.
                    DF_ShadowLine.y1 = DF_TopLinePoints.y1 + Math.Ceiling(DF_rectStyle.TopWidth / 2)
                    DF_ShadowLine.y2 = DF_ShadowLine.y1

                    If DF_TopHas1.Bottom = True Then
                        DF_ShadowLine.x1 = DF_rectStyle.AreaRectForFlame.Left _
                                           + Math.Ceiling(DF_rectStyle.LeftWidth / 2) + 1
                    Else
                        DF_ShadowLine.x1 = DF_TopLinePoints.x1
                    End If

                    If DF_TopHas2.Bottom = True Then
                        DF_ShadowLine.x2 = DF_rectStyle.AreaRectForFlame.Right _
                                           - Math.Ceiling(DF_rectStyle.RightWidth / 2)
                    Else
                        DF_ShadowLine.x2 = DF_TopLinePoints.x2 - DF_DrawLineBugFix
                    End If
                    If DF_ShadowLine.x1 = DF_ShadowLine.x2 Then
                        DF_ShadowLine.x2 = DF_ShadowLine.x2 + 0.1
                    End If


                    Select Case OrgMergeAppearance(DF_RowPos, DF_ColPos)
                        Case CellFrameAppearance.Sunken
                            DF_PenShadow.Color = ColorLightnessChange(DF_rectStyle.TopColor, _
                                                                      ShadowColorRatioA)
                        Case CellFrameAppearance.Rise
                            DF_PenShadow.Color = ColorLightnessChange(OrgMergeBackColor(DF_RowPos, DF_ColPos), _
                                                                      BrightColorRatioA)
                    End Select

                    BGraphics.DrawLine(DF_PenShadow, DF_ShadowLine.x1, DF_ShadowLine.y1, _
                                       DF_ShadowLine.x2, DF_ShadowLine.y2)

                End If


                'Top2/Left

                If ((PriorityLineA = HV.Horizontal) AndAlso (DF_TopHas1.Left = False)) _
                   OrElse Not (DF_TopHas1.Bottom = True Or DF_TopHas1.Left = True) Then

                    If DF_ColPos > 0 Then
                        If OrgMergeAppearance(DF_RowPos, DF_ColPos - 1) Then

                            ' Top2 runs under horizontal priority without a top line to the left,
                            ' or when neither that line nor this cell's left line meets the end.
                            ' It shades Top to Top + Ceiling(w / 2) - 1, one pixel left of x1, for
                            ' the left neighbour.
                            DF_ShadowLine.x1 = DF_TopLinePoints.x1 - 1
                            DF_ShadowLine.x2 = DF_ShadowLine.x1
                            DF_ShadowLine.y1 = DF_TopLinePoints.y1
                            DF_ShadowLine.y2 = DF_TopLinePoints.y1 + _
                                               Math.Ceiling(DF_rectStyle.TopWidth / 2) - 1
                            If DF_ShadowLine.y1 = DF_ShadowLine.y2 Then
                                DF_ShadowLine.y2 = DF_ShadowLine.y2 + 0.1
                            End If

                            Select Case OrgMergeAppearance(DF_RowPos, DF_ColPos - 1)
                                Case CellFrameAppearance.Sunken
                                    DF_PenShadow.Color = ColorLightnessChange(DF_rectStyle.TopColor, _
                                                                              BrightColorRatioA)
                                Case CellFrameAppearance.Rise
                                    DF_PenShadow.Color = ColorLightnessChange(OrgMergeBackColor(DF_RowPos, DF_ColPos - 1), _
                                                                              ShadowColorRatioA)
                            End Select

                            BGraphics.DrawLine(DF_PenShadow, DF_ShadowLine.x1, DF_ShadowLine.y1, _
                                               DF_ShadowLine.x2, DF_ShadowLine.y2)

                        End If
                    End If
                End If

                'Top3/Right

                If ((PriorityLineA = HV.Horizontal) AndAlso (DF_TopHas2.Right = False)) _
                   OrElse Not (DF_TopHas2.Bottom = True Or DF_TopHas2.Right = True) Then

                    If DF_ColPos < DAT_ArrayCell.GetUpperBound(1) Then
                        If OrgMergeAppearance(DF_RowPos, DF_ColPos + 1) Then
                            ' Top3 mirrors Top2 at the right end. The stub sits one pixel past the
                            ' top line's last pixel (x2 - DF_DrawLineBugFix + 1) and is coloured
                            ' by the right neighbour's appearance.
                            DF_ShadowLine.x1 = DF_TopLinePoints.x2 - DF_DrawLineBugFix + 1
                            DF_ShadowLine.x2 = DF_ShadowLine.x1
                            DF_ShadowLine.y1 = DF_TopLinePoints.y1
                            DF_ShadowLine.y2 = DF_TopLinePoints.y1 + _
                                               Math.Ceiling(DF_rectStyle.TopWidth / 2) - 1
                            If DF_ShadowLine.y1 = DF_ShadowLine.y2 Then
                                DF_ShadowLine.y2 = DF_ShadowLine.y2 + 0.1
                            End If

                            Select Case OrgMergeAppearance(DF_RowPos, DF_ColPos + 1)
                                Case CellFrameAppearance.Sunken
                                    DF_PenShadow.Color = ColorLightnessChange(DF_rectStyle.TopColor, _
                                                                              ShadowColorRatioA)
                                Case CellFrameAppearance.Rise
                                    DF_PenShadow.Color = ColorLightnessChange(OrgMergeBackColor(DF_RowPos, DF_ColPos + 1), _
                                                                              BrightColorRatioA)
                            End Select

                            BGraphics.DrawLine(DF_PenShadow, DF_ShadowLine.x1, DF_ShadowLine.y1, _
                                               DF_ShadowLine.x2, DF_ShadowLine.y2)

                        End If
                    End If
                End If

            End If

            'shadow end

            'line draw

            If DF_rectStyle.DrawFlame.Bottom = True Then BGraphics.DrawLine(DF_PenBottom, DF_BottomLinePoints.x1, DF_BottomLinePoints.y1, DF_BottomLinePoints.x2, DF_BottomLinePoints.y2)
            ' The main lines are drawn after every shadow, so they paint over any shadow pixels
            ' they overlap. Bottom is drawn first and left last, so where lines overlap at a
            ' corner the later line's pixels are the ones that remain visible.
            If DF_rectStyle.DrawFlame.Right = True Then BGraphics.DrawLine(DF_PenRight, DF_RightLinePoints.x1, DF_RightLinePoints.y1, DF_RightLinePoints.x2, DF_RightLinePoints.y2)
            If DF_rectStyle.DrawFlame.Top = True Then BGraphics.DrawLine(DF_PenTop, DF_TopLinePoints.x1, DF_TopLinePoints.y1, DF_TopLinePoints.x2, DF_TopLinePoints.y2)
            If DF_rectStyle.DrawFlame.Left = True Then BGraphics.DrawLine(DF_PenLeft, DF_LeftLinePoints.x1, DF_LeftLinePoints.y1, DF_LeftLinePoints.x2, DF_LeftLinePoints.y2)

        End Sub


    End Class


End Namespace
