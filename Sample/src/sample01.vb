''' <summary>
''' Sets up the startup form: it sizes and positions itself, fills a label with a description of the
''' grid features shown, then configures a RaltaLia grid and draws it once at the end of Load. The
''' grid gets a white background, a wallpaper image, a merged logo cell and a merged, centred
''' greeting cell with its own font. The menu button shows sample02 and hides this form, which stays
''' alive so that sample02 can show it again when it closes. Resizing the form resizes the grid and
''' redraws it.
''' </summary>
Public Class sample01

    Private Sub sample01_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load

        LinkLabel1.Text = LinkAddress()
        ' The icon and the grid images are loaded from the application directory, so a missing
        ' file makes the constructor throw and Load stops at that point.
        Me.Icon = New Drawing.Icon(My.Application.Info.DirectoryPath & "\RaltaLiaIcon.ico")

        ' Height and Width are set before Top and Left because the position helpers are given
        ' these sizes.
        Me.Height = 684
        Me.Width = 912
        Me.Top = Base.KsFormOperation.TopForCenter(Me.Height)
        Me.Left = Base.KsFormOperation.LeftForCenter(Me.Width)

        Me.Text = Me.Name & " - RaltaLia コントロール"

        Dim sb As New System.Text.StringBuilder

        sb.AppendLine("RaltaLia コントロール へ ようこそ。")
        sb.AppendLine("")
        sb.AppendLine("")
        sb.AppendLine("このフォームでは、")
        sb.AppendLine(FewSpace() & "グリッドの背景色")
        sb.AppendLine(FewSpace() & "グリッドの壁紙")
        sb.AppendLine(FewSpace() & "セルの背景色")
        sb.AppendLine(FewSpace() & "文字の設定")
        sb.AppendLine(FewSpace() & "センタリング")
        sb.AppendLine(FewSpace() & "Font")
        sb.AppendLine(FewSpace() & "FontSize")
        sb.AppendLine("等の設定が、行われています。")
        sb.AppendLine("")
        sb.AppendLine("")
        sb.AppendLine("下のメニューボタンを押すと、サンプルのメニューが、表示されます。")

        Label1.Text = sb.ToString

        Button1.Text = "メニュー"

        With RaltaLia1

            .Grid.BackColor = Color.White
            .Grid.WallPaper = New Bitmap(My.Application.Info.DirectoryPath & "/B.jpg")

            .Rows = 40
            .Cols = 20

            .DefaultCell.BackColor = Color.Empty

            ' The merge counts and wallpaper are set on the anchor cell (1,1). The same applies to
            ' (8,2) below, which also carries the value and text style for its merged block.
            .Cell(1, 1).MergeDown = 2
            .Cell(1, 1).MergeRight = 1
            .Cell(1, 1).WallPaper = New Bitmap(My.Application.Info.DirectoryPath & "/RaltaLiaLogo.bmp")
            .Cell(1, 1).WallPaperPosition = ZenvoTo.RaltaLia.WallPaperPositions.Stretch

            .Cell(8, 2).MergeDown = 2
            .Cell(8, 2).MergeRight = 5
            .Cell(8, 2).BackColor = Color.AliceBlue

            .Cell(8, 2).Value = "RaltaLia コントロール へ ようこそ。"
            .Cell(8, 2).TextStyle.Alignment = ZenvoTo.RaltaLia.StringAlignmentHV.CenterCenter
            .Cell(8, 2).TextStyle.FontSize = 14
            .Cell(8, 2).TextStyle.FontName = "Times New Roman"

            ' Draw is called once, after every setting, so the grid appears with all of them
            ' applied.
            .Draw()

        End With


    End Sub

    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click

        sample02.Show()
        ' The form is hidden, not closed, so the same instance can be shown again later.
        Me.Hide()

    End Sub

    Private Sub LinkLabel1_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked

        LinkLabel1.LinkVisited = True
        ' 既定のブラウザで指定された URL の Web ページを表示します。
        System.Diagnostics.Process.Start(LinkAddress())

    End Sub

    Private Sub Me_Resize(sender As System.Object, e As System.EventArgs) Handles Me.Resize

        With RaltaLia1

            ' The grid tracks the form size with fixed margins. At the Load size of 912 by 684 it
            ' becomes 622 wide and 624 high.
            .Width = Me.Width - 290
            .Height = Me.Height - 60
            .Draw()

        End With

    End Sub

End Class
