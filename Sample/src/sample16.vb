' Sets up a demo grid control with a background image, a merged logo cell and a merged caption
' cell, then lets Button1 render the control into a bitmap and save it as a JPEG on the desktop.
' Closing the form shows sample02 and hides this form instead of ending the program.
Imports ZenvoTo.RaltaLia
Imports System.Drawing.Imaging
Imports Sample.Base

Public Class sample16

    Private Sub sample16_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        sample02.Show()
        Me.Hide()
    End Sub

    Private Sub sample16_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim oSb As New System.Text.StringBuilder

        LinkLabel1.Text = SampleCommon.LinkAddress

        Me.Icon = New System.Drawing.Icon(My.Application.Info.DirectoryPath & "\RaltaLiaIcon.ico")

        ' Height and width are set before centering because the centering helpers take them as
        ' input.
        Me.Height = 684
        Me.Width = 912
        Me.Top = KsFormOperation.TopForCenter(Me.Height)
        Me.Left = KsFormOperation.LeftForCenter(Me.Width)
        Me.Text = Me.Name & " - RaltaLia コントロール"

        oSb.AppendLine("JPG への書き出し")
        oSb.AppendLine("を紹介します。")
        oSb.AppendLine("デスクトップへ RaltaLiaSample.jpgを書き出します。")
        Label1.Text = oSb.ToString

        With RaltaLia1
            .Grid.BackColor = System.Drawing.Color.White
            .Grid.WallPaper = New Bitmap(My.Application.Info.DirectoryPath & "/B.jpg")

            .Rows = 40
            .Cols = 20

            .DefaultCell.BackColor = System.Drawing.Color.Empty

            ' The top-left cell is merged with cells below and to the right, so the logo fills a
            ' block and CenterAdjust places it in that block.
            .Cell(1, 1).MergeDown = 2
            .Cell(1, 1).MergeRight = 1
            .Cell(1, 1).WallPaper = New Bitmap(My.Application.Info.DirectoryPath & "/RaltaLiaLogo.bmp")
            .Cell(1, 1).WallPaperPosition = WallPaperPositions.CenterAdjust

            .Cell(8, 1).MergeDown = 2
            .Cell(8, 1).MergeRight = 7
            .Cell(8, 1).BackColor = System.Drawing.Color.LightYellow
            .Cell(8, 1).Value = "デスクトップへ JPEG 画像として書き出します。"
            .Cell(8, 1).TextStyle.Alignment = StringAlignmentHV.CenterCenter
            .Cell(8, 1).TextStyle.FontSize = 14
            .Cell(8, 1).TextStyle.FontName = "Times New Roman"
            ' Draw is called once, after all grid and cell settings are made.
            .Draw()
        End With
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        With RaltaLia1
            ' Frame width is set to 0 only for the capture and set back to 1 afterwards, so the
            ' saved image has no frame lines while the on-screen grid keeps them.
            .Grid.AllFrameStyle.Width = 0
            ' The bitmap takes the control's own width and height, so the image matches the
            ' control on screen.
            Dim oBmp As New Bitmap(.Width, .Height)
            Dim oG As Graphics = Graphics.FromImage(oBmp)
            .Printing.DrawForGraphics(oG)
            .Grid.AllFrameStyle.Width = 1
            oBmp.Save(My.Computer.FileSystem.SpecialDirectories.Desktop & "/RaltaLiaSample.jpg", ImageFormat.Jpeg)
            oG.Dispose()
        End With
    End Sub

    Private Sub ButtonClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonClose.Click
        Me.Close()
    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        LinkLabel1.LinkVisited = True
        ' Opens the same address the link label shows.
        System.Diagnostics.Process.Start(SampleCommon.LinkAddress())
    End Sub

End Class
