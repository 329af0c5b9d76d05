' Paints one grid cell's content onto the shared BGraphics surface, as a partial piece of the
' Drawing class. DrawCell is the main path: it carves the cell's AreaRect into a value area by
' cutting away 3-pixel gradient bands on the flagged edges, then an icon and any dropdown button.
' It then draws the wallpaper, the type-specific content (formatted text, checkbox, or progress
' bar) and a red comment corner into what remains. It writes the final value area back into the
' caller's RectangleStyle. All intermediate rectangles, pens, brushes and loop counters are DC_
' fields shared across calls, so each branch sets the ones it reads before drawing. The OrgMerge
' helpers resolve a merged cell to the cell its RowPos/ColPos point at, so every part of a merged
' block paints with the same settings.
Option Explicit On

Imports System.Drawing
Imports System.Windows.Forms
Imports VB = Microsoft.VisualBasic


Namespace Infrastructure
Partial Public Class Drawing


  '☆------------------------------------------------------------------------------------------------------------------------------
  '☆         Draw　TopLevel　Variables
  '☆------------------------------------------------------------------------------------------------------------------------------

  '☆------------------------------------------------------------------------------------------------------------------------------
  '☆         Draw　SubLevel　Every Rect Object
  '☆------------------------------------------------------------------------------------------------------------------------------

	Private Function Min(ByVal val1 As Integer, ByVal val2 As Integer) As Integer
		' Returns the smaller of the two values; on a tie val1 is returned, which is the same
		' number.
		If val1 > val2 Then
			Return val2
		Else
			Return val1
		End If
	End Function

	''' <summary>
	''' Fills the cell's frame rectangle with its background color; for a merged cell the color
	''' comes from the cell its merge position points at.
	''' </summary>
	Private Sub DrawCellBackColor(ByVal DF_RowPos As Integer, ByVal DF_ColPos As Integer)
		DC_SolidBrush.Color = OrgMergeBackColor(DF_RowPos, DF_ColPos)
		' Uses AreaRectForFlame, not AreaRect, so the fill covers the frame area that DrawCell
		' later paints over.
		DC_ValueAreaRect = DAT_ArrayCell(DF_RowPos, DF_ColPos).AreaRectForFlame
		BGraphics.FillRectangle(DC_SolidBrush, DC_ValueAreaRect)
	End Sub

    ''' <summary>
    ''' rectStyle is ByRef because the value area left after gradients, icon and dropdown button is
    ''' stored back into it at the end.
    ''' </summary>
    Private Sub DrawCell(ByRef rectStyle As RectangleStyle)
        DC_ValueAreaRect = rectStyle.AreaRect
        ' Each gradient edge flag reserves a 3-pixel band on that side; with all four flags an
        ' AreaRect of (10,20,50,30) becomes a value area of (13,23,44,24).
        If (rectStyle.BackColorGradient And BackColorGradient.Top) <> 0 Then
            DC_ValueAreaRect.Y = DC_ValueAreaRect.Y + 3
            DC_ValueAreaRect.Height = DC_ValueAreaRect.Height - 3
        End If
        If (rectStyle.BackColorGradient And BackColorGradient.Left) <> 0 Then
            DC_ValueAreaRect.X = DC_ValueAreaRect.X + 3
            DC_ValueAreaRect.Width = DC_ValueAreaRect.Width - 3
        End If
        If (rectStyle.BackColorGradient And BackColorGradient.Right) <> 0 Then
            DC_ValueAreaRect.Width = DC_ValueAreaRect.Width - 3
        End If
        If (rectStyle.BackColorGradient And BackColorGradient.Bottom) <> 0 Then
            DC_ValueAreaRect.Height = DC_ValueAreaRect.Height - 3
        End If

        ' If the bands leave less than 3 pixels in either direction, no gradient lines are drawn
        ' and the whole AreaRect is used as the value area.
        If DC_ValueAreaRect.Height < 3 Or DC_ValueAreaRect.Width < 3 Then
            DC_ValueAreaRect = rectStyle.AreaRect
        Else
            If (rectStyle.BackColorGradient And BackColorGradient.Top) <> 0 Then
                ' Top band: three horizontal lines on rows Top, Top+1 and Top+2, each running from
                ' Left to Right-1.
                DC_GradientLine(0).x1 = rectStyle.AreaRect.Left
                DC_GradientLine(0).y1 = rectStyle.AreaRect.Top
                DC_GradientLine(0).x2 = rectStyle.AreaRect.Right - 1
                DC_GradientLine(0).y2 = DC_GradientLine(0).y1
                DC_GradientLine(1).x1 = DC_GradientLine(0).x1
                DC_GradientLine(1).y1 = rectStyle.AreaRect.Top + 1
                DC_GradientLine(1).x2 = DC_GradientLine(0).x2
                DC_GradientLine(1).y2 = DC_GradientLine(1).y1
                DC_GradientLine(2).x1 = DC_GradientLine(0).x1
                DC_GradientLine(2).y1 = rectStyle.AreaRect.Top + 2
                DC_GradientLine(2).x2 = DC_GradientLine(0).x2
                DC_GradientLine(2).y2 = DC_GradientLine(2).y1
                ' When a side band also exists, the inner rows are shortened by 1 and 2 pixels so
                ' the top and side bands meet along a diagonal instead of overlapping.
                If (rectStyle.BackColorGradient And BackColorGradient.Left) <> 0 Then
                    DC_GradientLine(1).x1 += 1
                    DC_GradientLine(2).x1 += 2
                End If
                If (rectStyle.BackColorGradient And BackColorGradient.Right) <> 0 Then
                    DC_GradientLine(1).x2 -= 1
                    DC_GradientLine(2).x2 -= 2
                End If
                ' Line i gets the back color with its lightness changed by
                ' BrightBackColorGradientA(i), so the top and left bands use the bright table.
                For DC_LoopI = 0 To 2
                    DC_Pen.Color = CkgKsFunc.ColorLightnessChange( _
                       rectStyle.BackColor, BrightBackColorGradientA(DC_LoopI))
                    BGraphics.DrawLine( _
                       pen:=DC_Pen, _
                       x1:=DC_GradientLine(DC_LoopI).x1, _
                       y1:=DC_GradientLine(DC_LoopI).y1, _
                       x2:=DC_GradientLine(DC_LoopI).x2, _
                       y2:=DC_GradientLine(DC_LoopI).y2)
                Next '(DC_LoopI)
            End If
            ' Left band: three vertical lines at Left, Left+1 and Left+2, from Top to Bottom-1.
            If (rectStyle.BackColorGradient And BackColorGradient.Left) <> 0 Then
                DC_GradientLine(0).x1 = rectStyle.AreaRect.Left
                DC_GradientLine(0).y1 = rectStyle.AreaRect.Top
                DC_GradientLine(0).x2 = DC_GradientLine(0).x1
                DC_GradientLine(0).y2 = rectStyle.AreaRect.Bottom - 1
                DC_GradientLine(1).x1 = rectStyle.AreaRect.Left + 1
                DC_GradientLine(1).y1 = DC_GradientLine(0).y1
                DC_GradientLine(1).x2 = DC_GradientLine(1).x1
                DC_GradientLine(1).y2 = DC_GradientLine(0).y2
                DC_GradientLine(2).x1 = rectStyle.AreaRect.Left + 2
                DC_GradientLine(2).y1 = DC_GradientLine(0).y1
                DC_GradientLine(2).x2 = DC_GradientLine(2).x1
                DC_GradientLine(2).y2 = DC_GradientLine(0).y2
                ' With a top band, the columns start 1, 2 and 3 pixels lower, which keeps them
                ' below the top band's diagonal corner.
                If (rectStyle.BackColorGradient And BackColorGradient.Top) <> 0 Then
                    DC_GradientLine(0).y1 += 1
                    DC_GradientLine(1).y1 += 2
                    DC_GradientLine(2).y1 += 3
                End If
                If (rectStyle.BackColorGradient And BackColorGradient.Bottom) <> 0 Then
                    DC_GradientLine(0).y2 -= 1
                    DC_GradientLine(1).y2 -= 2
                    DC_GradientLine(2).y2 -= 3
                End If
                For DC_LoopI = 0 To 2
                    DC_Pen.Color = CkgKsFunc.ColorLightnessChange( _
                       rectStyle.BackColor, BrightBackColorGradientA(DC_LoopI))
                    BGraphics.DrawLine( _
                       pen:=DC_Pen, _
                       x1:=DC_GradientLine(DC_LoopI).x1, _
                       y1:=DC_GradientLine(DC_LoopI).y1, _
                       x2:=DC_GradientLine(DC_LoopI).x2, _
                       y2:=DC_GradientLine(DC_LoopI).y2)
                Next '(DC_LoopI)
            End If
            ' Right band: columns Right-3, Right-2 and Right-1, colored from the
            ' ShadowBackColorGradientA table.
            If (rectStyle.BackColorGradient And BackColorGradient.Right) <> 0 Then
                DC_GradientLine(0).x1 = rectStyle.AreaRect.Right - 3
                DC_GradientLine(0).y1 = rectStyle.AreaRect.Top
                DC_GradientLine(0).x2 = DC_GradientLine(0).x1
                DC_GradientLine(0).y2 = rectStyle.AreaRect.Bottom - 1
                DC_GradientLine(1).x1 = rectStyle.AreaRect.Right - 2
                DC_GradientLine(1).y1 = DC_GradientLine(0).y1
                DC_GradientLine(1).x2 = DC_GradientLine(1).x1
                DC_GradientLine(1).y2 = DC_GradientLine(0).y2
                DC_GradientLine(2).x1 = rectStyle.AreaRect.Right - 1
                DC_GradientLine(2).y1 = DC_GradientLine(0).y1
                DC_GradientLine(2).x2 = DC_GradientLine(2).x1
                DC_GradientLine(2).y2 = DC_GradientLine(0).y2
                ' The offsets run 3, 2, 1 because the outermost column here is index 2, so the
                ' diagonal joins the top band's corner from the other side.
                If (rectStyle.BackColorGradient And BackColorGradient.Top) <> 0 Then
                    DC_GradientLine(0).y1 += 3
                    DC_GradientLine(1).y1 += 2
                    DC_GradientLine(2).y1 += 1
                End If
                If (rectStyle.BackColorGradient And BackColorGradient.Bottom) <> 0 Then
                    DC_GradientLine(0).y2 -= 3
                    DC_GradientLine(1).y2 -= 2
                    DC_GradientLine(2).y2 -= 1
                End If
                For DC_LoopI = 0 To 2
                    DC_Pen.Color = CkgKsFunc.ColorLightnessChange( _
                       rectStyle.BackColor, ShadowBackColorGradientA(DC_LoopI))
                    BGraphics.DrawLine( _
                       pen:=DC_Pen, _
                       x1:=DC_GradientLine(DC_LoopI).x1, _
                       y1:=DC_GradientLine(DC_LoopI).y1, _
                       x2:=DC_GradientLine(DC_LoopI).x2, _
                       y2:=DC_GradientLine(DC_LoopI).y2)
                Next '(DC_LoopI)
            End If
            ' Bottom band: rows Bottom-3, Bottom-2 and Bottom-1, also shaded from the shadow
            ' table.
            If (rectStyle.BackColorGradient And BackColorGradient.Bottom) <> 0 Then
                DC_GradientLine(0).x1 = rectStyle.AreaRect.Left
                DC_GradientLine(0).y1 = rectStyle.AreaRect.Bottom - 3
                DC_GradientLine(0).x2 = rectStyle.AreaRect.Right - 1
                DC_GradientLine(0).y2 = DC_GradientLine(0).y1
                DC_GradientLine(1).x1 = DC_GradientLine(0).x1
                DC_GradientLine(1).y1 = rectStyle.AreaRect.Bottom - 2
                DC_GradientLine(1).x2 = DC_GradientLine(0).x2
                DC_GradientLine(1).y2 = DC_GradientLine(1).y1
                DC_GradientLine(2).x1 = DC_GradientLine(0).x1
                DC_GradientLine(2).y1 = rectStyle.AreaRect.Bottom - 1
                DC_GradientLine(2).x2 = DC_GradientLine(0).x2
                DC_GradientLine(2).y2 = DC_GradientLine(2).y1
                ' Only rows 0 and 1 are shortened, by 2 and 1, so the outermost bottom row still
                ' spans the full width.
                If (rectStyle.BackColorGradient And BackColorGradient.Left) <> 0 Then
                    DC_GradientLine(0).x1 += 2
                    DC_GradientLine(1).x1 += 1
                End If
                If (rectStyle.BackColorGradient And BackColorGradient.Right) <> 0 Then
                    DC_GradientLine(0).x2 -= 2
                    DC_GradientLine(1).x2 -= 1
                End If
                For DC_LoopI = 0 To 2
                    DC_Pen.Color = CkgKsFunc.ColorLightnessChange( _
                       rectStyle.BackColor, ShadowBackColorGradientA(DC_LoopI))
                    BGraphics.DrawLine( _
                       pen:=DC_Pen, _
                       x1:=DC_GradientLine(DC_LoopI).x1, _
                       y1:=DC_GradientLine(DC_LoopI).y1, _
                       x2:=DC_GradientLine(DC_LoopI).x2, _
                       y2:=DC_GradientLine(DC_LoopI).y2)
                Next '(DC_LoopI)
            End If
        End If


        ' The wallpaper is looked up per row and column for the Cell kind and drawn into the value
        ' area after the gradient bands are cut away, using the stored method for the same cell.
        DC_WallPaper = CKG.DicWallPaper.GetValue(rectStyle.RowIndex, rectStyle.ColIndex, CellKind.Cell)
        If DC_WallPaper IsNot Nothing Then
            DrawWallPaper(DC_ValueAreaRect, DC_WallPaper, CKG.DicWallPaperMethod.GetValue(rectStyle.RowIndex, rectStyle.ColIndex, CellKind.Cell))
        End If
        DC_WallPaper = Nothing '項目変数は常にNothingにしておく

        ' DrawIcon returns the width it used, and the value area is shifted right by that amount
        ' so text and controls start after the icon.
        If rectStyle.Icon IsNot Nothing Then
            DC_TempInt32 = DrawIcon(rectStyle, DC_ValueAreaRect)
            DC_ValueAreaRect.X = DC_ValueAreaRect.X + DC_TempInt32
            DC_ValueAreaRect.Width = DC_ValueAreaRect.Width - DC_TempInt32
        End If

        Select Case rectStyle.CellType
            '''' Dropdown＆DropDownListの描画
            Case CellTypes.DropDown, CellTypes.DropDownList
                ' A full dropdown button image (15x16) is drawn only when the value area is at
                ' least the combo editor's height both tall and wide. It is placed 15 pixels in
                ' from the right and centered against the editor height, plus 2.
                If DC_ValueAreaRect.Height >= CKG.ComboBoxEditer.Height AndAlso DC_ValueAreaRect.Width >= CKG.ComboBoxEditer.Height Then
                    DC_TempRect.X = DC_ValueAreaRect.Right - 15
                    DC_TempRect.Y = DC_ValueAreaRect.Top + CInt((DC_ValueAreaRect.Height - CKG.ComboBoxEditer.Height) / 2) + 2
                    DC_TempRect.Height = 16
                    DC_TempRect.Width = 15
                    ' Major OS versions of 5 or lower get the classic combo image; anything newer
                    ' gets the vista image.
                    Select Case CKG.OSMajorVersion
                        Case Is <= 5
                            BGraphics.DrawImage(My.Resources.combo, DC_TempRect)
                        Case Else
                            BGraphics.DrawImage(My.Resources.vistaCombo, DC_TempRect)
                    End Select
                Else
                    ' If the area is too small for the button, a centered 3x3 filled square 5
                    ' pixels from the right edge marks the cell as a dropdown instead.
                    DC_TempRect.X = DC_ValueAreaRect.Right - 5
                    DC_TempRect.Y = DC_ValueAreaRect.Top + CInt((DC_ValueAreaRect.Height - 3) / 2)
                    DC_TempRect.Height = 3
                    DC_TempRect.Width = DC_TempRect.Height
                    DC_SolidBrush.Color = Color.FromArgb(193, 211, 251)
                    BGraphics.FillRectangle(DC_SolidBrush, DC_TempRect)
                End If
                ' The 17-pixel button column is removed from the text area whichever marker was
                ' drawn, so the text that follows never runs under the button.
                DC_ValueAreaRect.Width = DC_ValueAreaRect.Width - 17
        End Select

        Select Case rectStyle.CellType
                '''' テキストボックス系の描画  Dropdown時,DropDownList時も同じ処理 Value,Format,Color
            Case CellTypes.TextBox, CellTypes.DropDown, CellTypes.DropDownList, CellTypes.None
                ' Text is drawn only for a positive value area; dropdown cells reach this after
                ' losing 17 pixels, which can leave the width at or below zero.
                If DC_ValueAreaRect.Width > 0 AndAlso DC_ValueAreaRect.Height > 0 Then
                    ' Formatting is tried only when both Format and Value are non-blank; otherwise
                    ' the raw value is drawn.
                    If CKG.ZenneRen.IsNothingOrBlank(rectStyle.Format) = False AndAlso rectStyle.Value <> "" Then
                        Try
                            ' The value is tried in turn as a Date, a Decimal and a Double, and
                            ' finally as a String.Format argument; the first step that succeeds
                            ' sets DC_IsParseErr to False, and that stops the later steps.
                            DC_TempDate = Date.Parse(rectStyle.Value)
                            DC_String = DC_TempDate.ToString(rectStyle.Format)
                            ' A result identical to the format text means the format had no
                            ' placeholder that consumed the value, so the step counts as failed
                            ' and the raw value is kept.
                            If DC_String = rectStyle.Format Then
                                DC_String = rectStyle.Value
                                DC_IsParseErr = True
                                Exit Try
                            End If
                            DC_IsParseErr = False
                        Catch ex As Exception
                            DC_IsParseErr = True
                        End Try
                        ' Reached when the date step threw or echoed the format text.
                        If DC_IsParseErr = True Then
                            Try
                                DC_TempDecimal = Decimal.Parse(rectStyle.Value)
                                DC_String = DC_TempDecimal.ToString(rectStyle.Format)
                                If DC_String = rectStyle.Format Then
                                    DC_String = rectStyle.Value
                                    DC_IsParseErr = True
                                    Exit Try
                                End If
                                DC_IsParseErr = False
                            Catch ex As Exception
                                DC_IsParseErr = True
                            End Try
                        End If
                        ' Reached only when both the date and decimal steps failed.
                        If DC_IsParseErr = True Then
                            Try
                                DC_TempDouble = Double.Parse(rectStyle.Value)
                                DC_String = DC_TempDouble.ToString(rectStyle.Format)
                                If DC_String = rectStyle.Format Then
                                    DC_String = rectStyle.Value
                                    DC_IsParseErr = True
                                    Exit Try
                                End If
                                DC_IsParseErr = False
                            Catch ex As Exception
                                DC_IsParseErr = True
                            End Try
                        End If
                        If DC_IsParseErr = True Then
                            Try
                                ' Composite formatting as the last resort: Value "abc" with Format
                                ' "{0} pcs" fails all three parses and is drawn as "abc pcs".
                                DC_String = String.Format(rectStyle.Format, rectStyle.Value)
                                If DC_String = rectStyle.Format Then
                                    DC_String = rectStyle.Value
                                    DC_IsParseErr = True
                                End If
                            Catch ex As Exception
                                ' A format string that String.Format rejects falls back to the raw
                                ' value.
                                DC_String = rectStyle.Value
                            End Try
                        End If
                    Else
                        DC_String = rectStyle.Value
                    End If
                    ' The string is drawn in the value area with the cell's own font, fore color
                    ' and StringFormat, so alignment and wrapping come from rectStyle.
                    DC_SolidBrush.Color = rectStyle.ForeColor
                    BGraphics.DrawString(DC_String, rectStyle.Font, DC_SolidBrush, DC_ValueAreaRect, rectStyle.StringFormat)
                End If

                '''' ズバリisType=Checkbox時の処理  呼び出し側で調整をつける
            Case CellTypes.CheckBox
                ' The checkbox size is chosen from the shorter side of the value area.
                If DC_ValueAreaRect.Width > DC_ValueAreaRect.Height Then
                    DC_TempInt32A = DC_ValueAreaRect.Height
                Else
                    DC_TempInt32A = DC_ValueAreaRect.Width
                End If
                Select Case DC_TempInt32A
                    ' Sides over 13 pixels get a 13x13 checkbox image centered in the area; for
                    ' example, a 40x20 area places it at Left+14, Top+4 (the halves round to
                    ' even).
                    Case Is > 13
                        DC_CheckBoxPoint.X = DC_ValueAreaRect.Left + CInt((DC_ValueAreaRect.Width - 13) / 2)
                        DC_CheckBoxPoint.Y = DC_ValueAreaRect.Top + CInt((DC_ValueAreaRect.Height - 13) / 2)
                        Select Case CKG.OSMajorVersion
                            Case Is <= 5
                                Try
                                    ' Value "0" means unchecked, an empty value means
                                    ' indeterminate, and any other text means checked.
                                    Select Case rectStyle.Value
                                        Case Is = "0"
                                            BGraphics.DrawImage(My.Resources.Unchecked, DC_CheckBoxPoint)
                                        Case Is = ""
                                            BGraphics.DrawImage(My.Resources.Indeterminate, DC_CheckBoxPoint)
                                        Case Else
                                            BGraphics.DrawImage(My.Resources.Checked, DC_CheckBoxPoint)
                                    End Select
                                Catch ex As Exception
                                    ' If drawing fails, the indeterminate image is drawn instead.
                                    BGraphics.DrawImage(My.Resources.Indeterminate, DC_CheckBoxPoint)
                                End Try
                            Case Else
                                Try
                                    Select Case rectStyle.Value
                                        Case Is = "0"
                                            BGraphics.DrawImage(My.Resources.vistaUnchecked, DC_CheckBoxPoint)
                                        Case Is = ""
                                            BGraphics.DrawImage(My.Resources.vistaIndeterminate, DC_CheckBoxPoint)
                                        Case Else
                                            BGraphics.DrawImage(My.Resources.vistaChecked, DC_CheckBoxPoint)
                                    End Select
                                Catch ex As Exception
                                    BGraphics.DrawImage(My.Resources.vistaIndeterminate, DC_CheckBoxPoint)
                                End Try
                        End Select
                    ' Sides from 4 to 13 pixels get only a centered 3x3 colored square; green on
                    ' older OS versions and blue on newer ones. Smaller areas draw nothing.
                    Case Is > 3
                        DC_TempRect.X = DC_ValueAreaRect.Left + CInt((DC_ValueAreaRect.Width - 3) / 2)
                        DC_TempRect.Y = DC_ValueAreaRect.Top + CInt((DC_ValueAreaRect.Height - 3) / 2)
                        DC_TempRect.Height = 3
                        DC_TempRect.Width = DC_TempRect.Height
                        Select Case CKG.OSMajorVersion
                            Case Is <= 5
                                DC_SolidBrush.Color = Color.FromArgb(115, 194, 115)
                            Case Else
                                DC_SolidBrush.Color = Color.FromArgb(42, 147, 190)
                        End Select
                        BGraphics.FillRectangle(DC_SolidBrush, DC_TempRect)
                End Select

                '''' ProgressBarの時
            Case CellTypes.ProgressBar
                ' DC_BoolErr collects every reason the bar value cannot be shown, so that "N/A" is
                ' drawn in its place.
                DC_BoolErr = False
                ' Wider areas leave a 1-pixel margin on the left and 2 on the right; widths of 1
                ' to 5 use the full width minus 1. A zero width leaves X as it was, since the zero
                ' width skips all drawing below.
                Select Case DC_ValueAreaRect.Width
                    Case Is > 5
                        DC_TempRect.X = DC_ValueAreaRect.Left + 1
                        DC_TempRect.Width = DC_ValueAreaRect.Width - 3
                    Case Is > 0
                        DC_TempRect.X = DC_ValueAreaRect.Left
                        DC_TempRect.Width = DC_ValueAreaRect.Width - 1
                    Case Else
                        DC_TempRect.Width = 0
                End Select
                ' The bar is at most 18 pixels tall and centered vertically; shorter areas use
                ' their height minus 1 from the top.
                Select Case DC_ValueAreaRect.Height
                    Case Is > 17
                        DC_TempRect.Y = DC_ValueAreaRect.Top + CInt((DC_ValueAreaRect.Height - 18) / 2)
                        DC_TempRect.Height = 18
                    Case Is > 0
                        DC_TempRect.Y = DC_ValueAreaRect.Top
                        DC_TempRect.Height = DC_ValueAreaRect.Height - 1
                    Case Else
                        DC_TempRect.Height = 0
                End Select

                If DC_TempRect.Height > 0 AndAlso DC_TempRect.Width > 0 Then
                    DC_Pen.Color = rectStyle.ForeColor
                    ' The outline uses the fore color; DrawRectangle covers Width+1 by Height+1
                    ' pixels, so the inner rectangle starts 1 pixel inside it and is 1 smaller.
                    BGraphics.DrawRectangle(DC_Pen, DC_TempRect)
                    DC_TempRect2 = DC_TempRect
                    DC_TempRect2.X += 1
                    DC_TempRect2.Y += 1
                    DC_TempRect2.Height -= 1
                    DC_TempRect2.Width -= 1
                    Try
                        ' The fill fraction comes from Data, while the text drawn over the bar
                        ' comes from Value, so the two can differ.
                        If IsNumeric(rectStyle.Data) Then
                            DC_BarVal = CType(rectStyle.Data, Single)
                            If DC_BarVal >= 0 AndAlso DC_BarVal <= 1 Then
                                ' Only fractions from 0 to 1 are drawn; an area 100 wide gives an
                                ' outline 97 wide and an inner width of 96, so Data 0.5 fills 48
                                ' pixels.
                                DC_TempRect2.Width = DC_TempRect2.Width * DC_BarVal
                                DC_SolidBrush.Color = DC_BarColorA
                                BGraphics.FillRectangle(DC_SolidBrush, DC_TempRect2)
                                If DC_TempRect.Height > 0 AndAlso DC_TempRect.Width > 0 Then
                                    DC_SolidBrush.Color = rectStyle.ForeColor
                                    BGraphics.DrawString(rectStyle.Value, rectStyle.Font, DC_SolidBrush, DC_TempRect, rectStyle.StringFormat)
                                End If
                            Else
                                DC_BoolErr = True
                            End If
                        Else
                            DC_BoolErr = True
                        End If
                    Catch ex As Exception
                        DC_BoolErr = True
                    End Try
                    ' Non-numeric Data, a fraction outside 0 to 1, or an exception all draw "N/A"
                    ' in the outline rectangle instead of the value text.
                    If DC_BoolErr = True Then
                        If DC_TempRect.Height > 0 AndAlso DC_TempRect.Width > 0 Then
                            DC_SolidBrush.Color = rectStyle.ForeColor
                            BGraphics.DrawString("N/A", rectStyle.Font, DC_SolidBrush, DC_TempRect, rectStyle.StringFormat)
                        End If
                    End If
                End If
        End Select

        ' A non-empty comment puts a red triangle in the top-right corner of the value area, sized
        ' from its shorter side.
        If rectStyle.Comment <> "" Then
            If DC_ValueAreaRect.Height < DC_ValueAreaRect.Width Then
                DC_SmallWidthOrHeight = DC_ValueAreaRect.Height
            Else
                DC_SmallWidthOrHeight = DC_ValueAreaRect.Width
            End If
            DC_CommentPoint(0).X = DC_ValueAreaRect.Right
            DC_CommentPoint(0).Y = DC_ValueAreaRect.Top
            DC_CommentPoint(1).Y = DC_ValueAreaRect.Top
            DC_CommentPoint(2).X = DC_ValueAreaRect.Right
            ' Sides under 3 get no marker, 3 to 6 get 2-pixel legs, 7 to 9 get side minus 5, and
            ' 10 or more get 5; a side of 8 gives legs of 3 pixels.
            Select Case DC_SmallWidthOrHeight
                Case Is >= 3
                    Select Case DC_SmallWidthOrHeight
                        Case Is < 7
                            DC_CommentPoint(1).X = DC_ValueAreaRect.Right - 2
                            DC_CommentPoint(2).Y = DC_ValueAreaRect.Top + 2
                            BGraphics.FillPolygon(Brushes.Red, DC_CommentPoint)
                        Case Is < 10
                            DC_CommentPoint(1).X = DC_ValueAreaRect.Right - (DC_SmallWidthOrHeight - 5)
                            DC_CommentPoint(2).Y = DC_ValueAreaRect.Top + (DC_SmallWidthOrHeight - 5)
                            BGraphics.FillPolygon(Brushes.Red, DC_CommentPoint)
                        Case Else
                            DC_CommentPoint(1).X = DC_ValueAreaRect.Right - 5
                            DC_CommentPoint(2).Y = DC_ValueAreaRect.Top + 5
                            BGraphics.FillPolygon(Brushes.Red, DC_CommentPoint)
                    End Select
            End Select
        End If
        ' The caller receives the area left after the gradient bands, icon and dropdown button,
        ' which editors can use to line up with the drawn text.
        rectStyle.ValueAreaRect = DC_ValueAreaRect
    End Sub


  ''' ↓OrgMergeAppearanceはAppearanceのみの宣言のつもり
  Private Function OrgMergeAppearance(ByVal rowpos As Integer, ByVal colpos As Integer) As Integer
	  ' When merged, the Appearance is read from the cell at this cell's stored RowPos/ColPos
	  ' rather than from the cell itself, so all parts of the block share one value.
	  If DAT_ArrayCell(rowpos, colpos).MergeData.IsMerged Then
		  Return DAT_ArrayCell(DAT_ArrayCell(rowpos, colpos).RowPos, DAT_ArrayCell(rowpos, colpos).ColPos).Appearance
	  Else
		  Return DAT_ArrayCell(rowpos, colpos).Appearance
	  End If
  End Function
  ''' <summary>
  ''' Same lookup as OrgMergeAppearance for the back color; DrawCellBackColor relies on it so every
  ''' part of a merged block fills with the same color.
  ''' </summary>
  Private Function OrgMergeBackColor(ByVal rowpos As Integer, ByVal colpos As Integer) As Color
	  If DAT_ArrayCell(rowpos, colpos).MergeData.IsMerged Then
		  Return DAT_ArrayCell(DAT_ArrayCell(rowpos, colpos).RowPos, DAT_ArrayCell(rowpos, colpos).ColPos).BackColor
	  Else
		  Return DAT_ArrayCell(rowpos, colpos).BackColor
	  End If
  End Function

End Class
End Namespace
