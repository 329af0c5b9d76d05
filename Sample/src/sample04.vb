Imports Sample.Base.KsFormOperation
Imports ZenvoTo.RaltaLia

Public Class sample04

    Private Sub sample04_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        sample02.Show()
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Builds a 16 × 6 grid that demonstrates per-side frame width, colour and CompoundArray
    ''' settings. Cells get alternating background colours so that cells with zero-width frames
    ''' still show where each cell ends. Closing the form returns to sample02, and resizing keeps
    ''' the grid fitted to the form.
    ''' </summary>
    Private Sub sample04_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim s As New System.Text.StringBuilder
        Dim Row As Integer
        Dim Col As Integer

        LinkLabel1.Text = SampleCommon.LinkAddress()
        Me.Icon = New System.Drawing.Icon(My.Application.Info.DirectoryPath & "\RaltaLiaIcon.ico")
        ' Setting the size raises Resize, which sizes and draws the grid before the settings below
        ' are applied.
        Me.Height = 684
        Me.Width = 912
        Me.Top = TopForCenter(Me.Height)
        Me.Left = LeftForCenter(Me.Width)
        Me.Text = Me.Name & " - RaltaLia コントロール"

        s.AppendLine("セルのフレーム操作")
        s.AppendLine("")
        s.AppendLine("セルのフレームは、各辺ごとに自由に設定できます。")
        s.AppendLine("セルのフレームの幅が、0の時は、マージされているように見えますが、わかり易いように、背景色を交互に設定しました。")
        s.AppendLine("")
        s.AppendLine("このフォームでは、")
        s.AppendLine(SampleCommon.FewSpace() & "幅")
        s.AppendLine(SampleCommon.FewSpace() & "色")
        s.AppendLine(SampleCommon.FewSpace() & "CompoundArray")
        s.AppendLine("等の設定が、行われています。")
        Label1.Text = s.ToString

        With RaltaLia1
            .Rows = 16
            .Cols = 6


            For Row = 0 To .Rows - 1
                For Col = 0 To .Cols - 1
                    ' An even Row + Col gives LightYellow and an odd one gives Beige, for example
                    ' (0,0) is LightYellow and (0,1) is Beige, so neighbouring cells always
                    ' differ.
                    If (Row + Col) Mod 2 = 0 Then
                        .Cell(Row, Col).BackColor = System.Drawing.Color.LightYellow
                    Else
                        .Cell(Row, Col).BackColor = System.Drawing.Color.Beige
                    End If
                    ' The tooltip shows the cell's position as "row_col", for example "3_5".
                    .Values.CellToolTip(Row, Col) = Row.ToString() & "_" & Col.ToString()
                Next Col
            Next Row
            ' These defaults cover frames that have no setting of their own; the per-cell changes
            ' below override single cells or single sides.
            .DefaultCell.AllFrameStyle.Color = System.Drawing.Color.Blue
            .DefaultCell.Appearance = CellFrameAppearance.Flat

            ' Four cells with every side set to width 0, so the label text says they look merged;
            ' only the alternating colours separate them.
            .Cell(1, 1).AllFrameStyle.Width = 0
            .Cell(1, 3).AllFrameStyle.Width = 0
            .Cell(3, 1).AllFrameStyle.Width = 0
            .Cell(3, 3).AllFrameStyle.Width = 0

            ' Only the top side of (4,2) is removed, which joins it visually to the cell above.
            .Cell(4, 2).TopFrameStyle.Width = 0

            ' Each side of (2,2) gets its own colour, which shows that sides are set
            ' independently.
            .Cell(2, 2).TopFrameStyle.Color = System.Drawing.Color.Cyan
            .Cell(2, 2).LeftFrameStyle.Color = System.Drawing.Color.Green
            .Cell(2, 2).RightFrameStyle.Color = System.Drawing.Color.Pink
            .Cell(2, 2).BottomFrameStyle.Color = System.Drawing.Color.Red

            ' The four-argument Cell form sets a frame property across several cells in one call.
            .Cell(0, 4, 4, 4).RightFrameStyle.Width = 3

            ' Read as Pen.CompoundArray values, the pairs 0–0.2 and 0.7–1 mark the filled bands,
            ' so the 5-pixel bottom line would appear as two strokes with a gap between them.
            Dim fstyles As Single() = New Single() {0.0F, 0.2F, 0.7F, 1.0F}
            .Cell(4, 0, 4, 4).BottomFrameStyle.Width = 5
            .Cell(4, 0, 4, 4).BottomFrameStyle.CompoundArray = fstyles

            ' AllFrameStyle sets width 5 on all four sides first, and the per-side colour lines
            ' then change only the colours.
            .Cell(6, 1).AllFrameStyle.Width = 5
            .Cell(6, 1).TopFrameStyle.Color = System.Drawing.Color.Cyan
            .Cell(6, 1).LeftFrameStyle.Color = System.Drawing.Color.Green
            .Cell(6, 1).RightFrameStyle.Color = System.Drawing.Color.Yellow
            .Cell(6, 1).BottomFrameStyle.Color = System.Drawing.Color.Red

            .Cell(6, 3).AllFrameStyle.Width = 5
            .Cell(6, 3).TopFrameStyle.Color = System.Drawing.Color.Cyan
            .Cell(6, 3).LeftFrameStyle.Color = System.Drawing.Color.Green
            .Cell(6, 3).RightFrameStyle.Color = System.Drawing.Color.Yellow
            .Cell(6, 3).BottomFrameStyle.Color = System.Drawing.Color.Red


            ' These settings remove the sides that face (9,2) or face each other, and (9,2) loses
            ' all its frames, so the cells around it run into one another.
            .Cell(8, 1).BottomFrameStyle.Width = 0
            .Cell(8, 1).RightFrameStyle.Width = 0

            .Cell(8, 3).LeftFrameStyle.Width = 0
            .Cell(8, 3).BottomFrameStyle.Width = 0

            .Cell(9, 2).AllFrameStyle.Width = 0

            .Cell(10, 1).RightFrameStyle.Width = 0
            .Cell(10, 1).TopFrameStyle.Width = 0

            .Cell(10, 3).LeftFrameStyle.Width = 0
            .Cell(10, 3).TopFrameStyle.Width = 0

            ' One Draw after all the settings renders them together.
            .Draw()

        End With
    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        LinkLabel1.LinkVisited = True
        System.Diagnostics.Process.Start(SampleCommon.LinkAddress())
    End Sub

    ''' <summary>
    ''' Same sizing rule as the Load path: the grid is kept 290 pixels narrower and 60 pixels
    ''' shorter than the form, then redrawn.
    ''' </summary>
    Private Sub Me_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        With RaltaLia1
            .Width = Me.Width - 290
            .Height = Me.Height - 60
            .Draw()
        End With
    End Sub

    Private Sub ButtonClose_Click(sender As Object, e As EventArgs) Handles ButtonClose.Click
        Me.Close()
    End Sub
End Class
