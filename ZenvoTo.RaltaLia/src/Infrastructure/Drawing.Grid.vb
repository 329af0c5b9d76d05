' Builds the style record for the grid's outer frame from the control's size, border style and
' margins and from CKG's per-side frame settings. The usable area rectangle is worked out first.
' Then each side's pen settings are copied, and the finished area is stored again as the frame's
' area. All results go into the shared DAT_GridFlameStyle field, which this method overwrites in
' place.
Imports System.Drawing
Imports System.Drawing.Printing

Namespace Infrastructure
    Partial Public Class Drawing

        Private Sub MakeDataForOuterFrame()
            DAT_GridFlameStyle.IsInnerFrame = False
            DAT_GridFlameStyle.Appearance = CInt(CKG.DicGrid.AppearanceA)
            DAT_GridFlameStyle.BackColor = CKG.BackColor
            ' X and Y must be set before Width and Height, because those read .Left and .Top. For
            ' example, a control 200 wide with a left frame of 2, left and right margins of 3, and
            ' a right frame of 2 gives X 5 and width 190.
            With DAT_GridFlameStyle.AreaRect
                .X = CKG.DicGrid.LeftFrameStyle.Width + MarginsA.Left
                .Y = CKG.DicGrid.TopFrameStyle.Width + MarginsA.Top
                .Width = CKG.Width - .Left - CKG.DicGrid.RightFrameStyle.Width - MarginsA.Right
                .Height = CKG.Height - .Top - CKG.DicGrid.BottomFrameStyle.Width - MarginsA.Bottom
                ' Leaves room for the control's own border: 2 pixels for a single line and 4 for a
                ' 3D edge. Any other border style takes nothing.
                Select Case CKG.BorderStyle
                    Case BorderStyle.FixedSingle
                        .Width -= 2
                        .Height -= 2
                    Case BorderStyle.Fixed3D
                        .Width -= 4
                        .Height -= 4
                End Select
                ' A non-flat appearance insets the area by one pixel on every side. With a
                ' FixedSingle border, the 190 width above becomes 188 and then 186, and X moves
                ' from 5 to 6.
                If DAT_GridFlameStyle.Appearance <> GridFrameAppearance.Flat Then
                    .X += 1
                    .Y += 1
                    .Width -= 2
                    .Height -= 2
                End If
            End With
            With DAT_GridFlameStyle
                .TopWidth = CKG.DicGrid.TopFrameStyle.Width
                .TopColor = CKG.DicGrid.TopFrameStyle.Color
                ' Pen details are copied only for a side with positive width. A zero-width side
                ' keeps whatever compound array, dash style and dash values the record already
                ' held.
                If .TopWidth > 0 Then
                    .TopCompoundArray = CKG.DicGrid.TopFrameStyle.CompoundArray
                    .TopDashStyle = CKG.DicGrid.TopFrameStyle.DashStyle
                    ' A solid line needs no pattern, so only the offset is reset to zero and any
                    ' earlier pattern stays as it was.
                    If .TopDashStyle <> Drawing2D.DashStyle.Solid Then
                        .TopDashOffset = CKG.DicGrid.TopFrameStyle.DashOffset
                        .TopDashPattern = CKG.DicGrid.TopFrameStyle.DashPattern
                    Else
                        .TopDashOffset = 0.0F
                    End If
                End If
                .LeftWidth = CKG.DicGrid.LeftFrameStyle.Width
                .LeftColor = CKG.DicGrid.LeftFrameStyle.Color
                If .LeftWidth > 0 Then
                    .LeftCompoundArray = CKG.DicGrid.LeftFrameStyle.CompoundArray
                    .LeftDashStyle = CKG.DicGrid.LeftFrameStyle.DashStyle
                    If .LeftDashStyle <> Drawing2D.DashStyle.Solid Then
                        .LeftDashOffset = CKG.DicGrid.LeftFrameStyle.DashOffset
                        .LeftDashPattern = CKG.DicGrid.LeftFrameStyle.DashPattern
                    Else
                        .LeftDashOffset = 0.0F
                    End If
                End If
                .RightWidth = CKG.DicGrid.RightFrameStyle.Width
                .RightColor = CKG.DicGrid.RightFrameStyle.Color
                If .RightWidth > 0 Then
                    .RightCompoundArray = CKG.DicGrid.RightFrameStyle.CompoundArray
                    .RightDashStyle = CKG.DicGrid.RightFrameStyle.DashStyle
                    If .RightDashStyle <> Drawing2D.DashStyle.Solid Then
                        .RightDashOffset = CKG.DicGrid.RightFrameStyle.DashOffset
                        .RightDashPattern = CKG.DicGrid.RightFrameStyle.DashPattern
                    Else
                        .RightDashOffset = 0.0F
                    End If
                End If
                .BottomWidth = CKG.DicGrid.BottomFrameStyle.Width
                .BottomColor = CKG.DicGrid.BottomFrameStyle.Color
                If .BottomWidth > 0 Then
                    .BottomCompoundArray = CKG.DicGrid.BottomFrameStyle.CompoundArray
                    .BottomDashStyle = CKG.DicGrid.BottomFrameStyle.DashStyle
                    If .BottomDashStyle <> Drawing2D.DashStyle.Solid Then
                        .BottomDashOffset = CKG.DicGrid.BottomFrameStyle.DashOffset
                        .BottomDashPattern = CKG.DicGrid.BottomFrameStyle.DashPattern
                    Else
                        .BottomDashOffset = 0.0F
                    End If
                End If
                ' Takes the area after all border and appearance insets.
                .AreaRectForFlame = .AreaRect
            End With
        End Sub

    End Class
End Namespace
