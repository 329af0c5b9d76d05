' Previews and prints a RaltaLia grid from a sample form. Load sizes and centers the form, fills
' Label1 with notes, loads RaltaLia1 through IndexOfUrbanLandPrice and draws it. Button1 and
' Button2 preview documents supplied by RaltaLia1.Printing. Button3 previews the form's
' PrintDocument1, whose PrintPage handler hands drawing to DrawForPrint. Closing the form returns
' to sample02.
Option Explicit On
Option Infer Off
Option Strict On

Imports ZenvoTo.RaltaLia
Imports Sample.Base
Imports System.Drawing.Printing
Imports System.Text

Public Class sample07

    ''' <summary>
    ''' Both ButtonClose and the window frame lead here, which redisplays sample02.
    ''' </summary>
    Private Sub sample07_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        sample02.Show()
        Me.Hide()
    End Sub

    Private Sub sample07_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'コメント設定
        Dim sb As New StringBuilder()

        'リンク設定
        LinkLabel1.Text = LinkAddress()

        'アイコン設定
        Me.Icon = New System.Drawing.Icon(My.Application.Info.DirectoryPath + "\RaltaLiaIcon.ico")

        '大きさ等の変更
        With Me
            ' Size is set before Top and Left because the centering helpers are given the new
            ' Height and Width.
            .Height = 684
            .Width = 912
            .Top = KsFormOperation.TopForCenter(.Height)
            .Left = KsFormOperation.LeftForCenter(.Width)
            .Text = Me.Name + " - RaltaLia コントロール"
        End With

        'コメント設定
        sb.AppendLine("印刷")
        sb.AppendLine("")
        sb.AppendLine("デバッグでは、動きが遅いですが、コンパイルすれば問題ありません。")
        sb.AppendLine("sample6 と同じデータを使用します。")
        sb.AppendLine("")
        sb.AppendLine("Button1 では、PrintDocument を利用し1ページの印刷をしています。")
        sb.AppendLine("")
        sb.AppendLine("Button2 では、PrintDocument を利用し1ページに収まらない部分を2ページ目に印刷をしています。 ")
        sb.AppendLine("")
        sb.AppendLine("このフォームでは、RaltaLia 内臓の")
        sb.AppendLine(FewSpace() + "PrintDialog")
        sb.AppendLine(FewSpace() + "PrintPreviewDialog")
        sb.AppendLine(FewSpace() + "PrintDocument")
        sb.AppendLine("等の設定が、行われています。")
        Label1.Text = sb.ToString()

        'sample6 と同じデータを使用する。
        IndexOfUrbanLandPrice(RaltaLia1)
        ' Row height and frame width are changed after loading and before Draw renders the grid.
        RaltaLia1.DefaultCell.Height = 40
        RaltaLia1.Grid.AllFrameStyle.Width = 0
        RaltaLia1.Draw()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        '２ページ目以降は印刷しない。
        PrintPreviewDialog1.Document = RaltaLia1.Printing.PrintDocument
        ' Margins are in hundredths of an inch, so 100 leaves one inch on each side.
        PrintPreviewDialog1.Document.DefaultPageSettings.Margins = New Margins(100, 100, 100, 100)
        PrintPreviewDialog1.ShowDialog()
        ' ShowDialog blocks until the preview closes, so disposal follows use, and each click
        ' fetches the document again.
        PrintPreviewDialog1.Document.Dispose()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        '表の全てを２ページ目に印刷をする。
        PrintPreviewDialog1.Document = RaltaLia1.Printing.PrintDocumentForAll
        PrintPreviewDialog1.Document.DefaultPageSettings.Margins = New Margins(100, 100, 100, 100)
        PrintPreviewDialog1.ShowDialog()
        PrintPreviewDialog1.Document.Dispose()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        'PrintDocument を利用し印刷を事前にダイヤログを作成。
        PrintPreviewDialog1.Document = PrintDocument1
        PrintPreviewDialog1.Document.DefaultPageSettings.Margins = New Margins(100, 100, 100, 100)
        PrintPreviewDialog1.ShowDialog()
    End Sub

    ''' <summary>
    ''' This runs once per rendered page, and DrawForPrint draws through the Graphics carried in e.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        '印刷のタイミングで実行される。
        RaltaLia1.Printing.DrawForPrint(sender, e, False)
    End Sub

    Private Sub Me_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        With RaltaLia1
            ' This keeps fixed strips beside and below the grid, so the initial 912 by 684 form
            ' gives a 622 by 624 grid.
            .Width = Me.Width - 290
            .Height = Me.Height - 60
            .Draw()
        End With
    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        LinkLabel1.LinkVisited = True
        System.Diagnostics.Process.Start(LinkAddress())
    End Sub

    Private Sub ButtonClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonClose.Click
        Me.Close()
    End Sub

End Class
