Imports Sample.Base

''' <summary>
''' Shows the RaltaLia1 grid in a centred 912 by 684 window, keeps the grid sized to the form on
''' every resize, and shows sample02 again when closed.
''' </summary>
Public Class Sample10

    ''' <summary>
    ''' Closing this form brings sample02 back.
    ''' </summary>
    Private Sub Sample10_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        sample02.Show()
        Me.Hide()
    End Sub

    Private Sub Sample10_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.LinkLabel1.Text = SampleCommon.LinkAddress()
        ' The icon file must sit in the application folder, or loading it throws.
        Me.Icon = New System.Drawing.Icon(My.Application.Info.DirectoryPath + "\RaltaLiaIcon.ico")
        Me.Height = 684
        Me.Width = 912
        ' Height and Width are set first because the centring calls take the new size.
        Me.Top = KsFormOperation.TopForCenter(Me.Height)
        Me.Left = KsFormOperation.LeftForCenter(Me.Width)
        Me.Text = Me.Name + " - RaltaLia コントロール"
    End Sub

    Private Sub Me_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize
        With RaltaLia1
            ' The grid leaves 290 pixels beside it and 60 below, so the initial 912 by 684 window
            ' gives a 622 by 624 grid.
            .Width = Me.Width - 290
            .Height = Me.Height - 60
            .Draw()
        End With
    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        LinkLabel1.LinkVisited = True
        ' Opens the same address that LinkLabel1 shows.
        System.Diagnostics.Process.Start(SampleCommon.LinkAddress())
    End Sub

    Private Sub ButtonClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonClose.Click
        Me.Close()
    End Sub

End Class
