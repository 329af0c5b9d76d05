' Shows one barcode per grid row, each drawn by an ElviRen barcode class and set as the wallpaper
' of column 1 beside its symbology name in column 0. Load sizes the form, builds the eight rows
' and draws once. The print button whitens the default background, previews the whole grid with
' one-inch margins, then restores the lavender background and redraws. Closing the form shows
' sample02 again.
Imports ZenvoTo.RaltaLia
Imports System.Drawing.Printing
Imports ZenvoTo.ElviRen.BarCode

Public Class sample13

    Private Sub sample13_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        '----------------------------------------------------------------------
        '終了処理
        '  呼び出し元へ戻る
        '----------------------------------------------------------------------
        sample02.Show()
        Me.Hide()
    End Sub

    Private Sub sample13_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '----------------------------------------------------------------------
        'ローケイション、サイズ等を調整した後に値を設定する
        '----------------------------------------------------------------------
        Dim ss As New System.Text.StringBuilder

        LinkLabel1.Text = SampleCommon.LinkAddress

        'アイコン
        Me.Icon = New Icon(My.Application.Info.DirectoryPath & "\RaltaLiaIcon.ico")

        'フォームの位置と大きさ
        Me.Height = 684
        Me.Width = 912
        Me.Top = Base.KsFormOperation.TopForCenter(Me.Height)
        Me.Left = Base.KsFormOperation.LeftForCenter(Me.Width)

        'フォームのタイトルを設定
        Me.Text = Me.Name & " - RaltaLia コントロール"

        ss.AppendLine("バーコードの表示と印刷")
        ss.AppendLine("等の設定が、行われています。")
        ss.AppendLine("")
        ss.AppendLine("このサンプルでは、原寸で表示していますが、")
        ss.AppendLine("プリンターの性能によっては、")
        ss.AppendLine("ストレッチしても、判読可能です。")
        ss.AppendLine("")

        Label1.Text = ss.ToString

        Button1.Text = "印刷"

        'RaltaLia1 のグリッドの初期化
        With RaltaLia1
            .DefaultCell.BackColor = Color.Lavender
            .DefaultCell.WallPaperPosition = WallPaperPositions.CenterAdjust

            .Rows = 8
            .Cols = 2

            ' Every row is 90 high so each image gets the same band; rows 0 to 7 match the eight
            ' barcodes set below.
            .Row(0, 7).Height = 90

            .Col(0).Width = 75
            .Col(1).Width = 390

            Dim cd As New ZenvoTo.ElviRen.BarCode.CODE128
            ' Code set B of Code 128 covers lowercase letters, which the sample data contains.
            cd.StartChar = CodeSets.CodeB
            .Cell(0, 0).Value = "CODE128"
            .Cell(0, 1).WallPaper = cd.DrawBarCode("1234567890asdf")

            Dim cd39 As New ZenvoTo.ElviRen.BarCode.CODE39
            .Cell(1, 0).Value = "CODE39"
            ' The asterisks are the Code 39 start and stop character; the text passes through
            ' AddM43 before it is drawn.
            .Cell(1, 1).WallPaper = cd39.DrawBarCode(cd39.AddM43("*1234567890asdf*"))

            Dim ean91 As New ZenvoTo.ElviRen.BarCode.EAN128_91
            .Cell(2, 0).Value = "EAN128_91"
            .Cell(2, 1).WallPaper = ean91.DrawBarCode("91908082032710036040000057850807091510793282")

            Dim _ITF As New ZenvoTo.ElviRen.BarCode.ITF
            .Cell(3, 0).Value = "ITF"
            ' ITF and JAN take numeric values rather than strings; the two JAN rows reuse one
            ' instance for a 13-digit and an 8-digit value.
            .Cell(3, 1).WallPaper = _ITF.DrawBarCode(34987306989055)

            Dim _JAN As New ZenvoTo.ElviRen.BarCode.JAN
            .Cell(4, 0).Value = "JAN"
            .Cell(4, 1).WallPaper = _JAN.DrawBarCode(4901085057704)
            .Cell(5, 0).Value = "JAN"
            .Cell(5, 1).WallPaper = _JAN.DrawBarCode(40329055)

            Dim _JapanPostal As New ZenvoTo.ElviRen.BarCode.JapanPostal
            .Cell(6, 0).Value = "JapanPostal"
            .Cell(6, 1).WallPaper = _JapanPostal.DrawBarCode("65900681-22")

            Dim _NW7 As New ZenvoTo.ElviRen.BarCode.NW7
            .Cell(7, 0).Value = "NW7"
            ' As with Code 39, the NW7 text is passed through AddM16 before drawing.
            .Cell(7, 1).WallPaper = _NW7.DrawBarCode(_NW7.AddM16("a1234567890a"))

            .Draw()
        End With
    End Sub

    Private Sub ButtonClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonClose.Click
        '----------------------------------------------------------------------
        '閉じる
        '----------------------------------------------------------------------
        Close()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' The lavender fill is dropped so it does not appear in the preview or on paper.
        RaltaLia1.DefaultCell.BackColor = Color.White

        PrintPreviewDialog1.Document = RaltaLia1.Printing.PrintDocumentForAll

        ' Margins are in hundredths of an inch, so 100 on each side gives one inch.
        PrintPreviewDialog1.Document.DefaultPageSettings.Margins = _
            New Margins(100, 100, 100, 100)

        PrintPreviewDialog1.ShowDialog()

        ' Runs only after the modal preview closes; Draw repaints the grid with the restored
        ' color.
        RaltaLia1.DefaultCell.BackColor = Color.Lavender
        RaltaLia1.Draw()

    End Sub


    Private Sub Me_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        '--------------------------------------------------
        'フォームのサイズ変更に伴いグリッドを調整する
        '  フォームの Resize イベント宣言で使用
        '--------------------------------------------------
        With RaltaLia1
            ' Keeps the grid 290 pixels narrower and 60 shorter than the form, redrawing at each
            ' resize.
            .Width = Me.Width - 290
            .Height = Me.Height - 60
            .Draw()
        End With
    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        '------------------------------------------------------------------------
        'リンクラベルをクリックした場合サポート・ウェブページを表示する
        '  LinkLabel1_LinkClicked 宣言で使用
        '------------------------------------------------------------------------
        LinkLabel1.LinkVisited = True
        System.Diagnostics.Process.Start(SampleCommon.LinkAddress)
    End Sub

End Class
