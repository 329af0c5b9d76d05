Option Explicit On
Option Strict On

Imports ZenvoTo.RaltaLia
Imports System.Data.OleDb
Public Class sample09
    ''' <summary>
    ''' Closing this form shows Sample02 again, so the user goes back to it.
    ''' </summary>
    Private Sub sample09_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Sample02.Show()
        Me.Hide()
    End Sub

    Private Sub sample09_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '
        '説明
        '
        Dim SText As New System.Text.StringBuilder

        '
        'リンク
        '
        Me.LinkLabel1.Text = SampleCommon.LinkAddress()

        '
        'アイコン設定
        '
        Me.Icon = New Drawing.Icon(My.Application.Info.DirectoryPath + "\RaltaLiaIcon.ico")

        '
        '位置とサイズ
        '
        Me.Height = 684
        Me.Width = 912
        ' Places the form centred using its already set height and width, so the size must be set
        ' first.
        Me.Top = Base.KsFormOperation.TopForCenter(Me.Height)
        Me.Left = Base.KsFormOperation.LeftForCenter(Me.Width)

        '
        'タイトル
        '
        Me.Text = Me.Name + " - RaltaLia コントロール"

        '
        'Label1 の設定
        '
        SText.AppendLine("セルのスタイル")
        SText.AppendLine("")
        SText.AppendLine("このフォームでは、RaltaLia でのグラフと壁紙の表示方法を紹介します。")
        SText.AppendLine("")
        SText.AppendLine("Sample08で、紹介した、グラフとは違うものです。")
        SText.AppendLine("")
        SText.AppendLine(SampleCommon.FewSpace + "円グラフ (PieChartクラス)")
        SText.AppendLine(SampleCommon.FewSpace + "棒グラフ (BarChartクラス)")
        SText.AppendLine("")
        SText.AppendLine("等の設定が、行われています。")

        '
        'Label1
        '
        Me.Label1.Text = SText.ToString

        '
        'Sampele1.mdb ファイルから、住宅着工統計のデータを読み込み、表示する。
        '
        Dim oleDbCon As New OleDb.OleDbConnection
        Dim sqlText As String

        FormInf.Label1.Text = "データベースの読み込み中..."
        FormInf.Show()
        ' Lets the status form paint before the connection open and the query block the UI thread.
        My.Application.DoEvents()

        '
        'データベースに接続します。
        '
        Dim path As String = My.Application.Info.DirectoryPath
        path += "\Sample1.mdb"

        ' The provider and the path are each wrapped in double quotes, so a folder path with
        ' spaces still parses as a single Data Source value.
        oleDbCon.ConnectionString _
          = "Provider=""Microsoft.ACE.OLEDB.12.0"";Data Source=""" _
          + path + """"

        ' If opening fails, the connection is disposed, the status form is hidden, and Load
        ' returns before any grid layout or Draw happens.
        Try
            oleDbCon.Open()
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show("Microsoft.ACE.OLEDB.12.0をインストールして下さい。")
            oleDbCon.Dispose()
            FormInf.Hide()
            Exit Sub
        End Try

        'コマンドの作成
        Dim oleDbCmd As OleDb.OleDbCommand = oleDbCon.CreateCommand()

        'SQL文を作成
        sqlText = "select y,src,w,rc,r from ken2"
        ' The columns y, src, w, rc and r are read back by name inside the loop below.
        oleDbCmd.CommandText = sqlText

        'コマンドの実行と、読み込み
        Dim oleDbReader As OleDbDataReader = oleDbCmd.ExecuteReader()

        'グラフにする為の構造体
        Dim pie(3) As PieChart.PieChartElement
        ' Both four-slot arrays (indices 0 to 3) are shared by all three years. The labels and
        ' colours are set once here, and only Value and Highlight change on each pass.
        Dim bar(3) As BarChart.BarChartElement

        '
        'SRC
        '
        pie(0).Text = "SRC"
        pie(1).Text = "RC"
        pie(2).Text = "R"
        pie(3).Text = "W"

        pie(0).PieColor = Drawing.Color.LightSalmon
        pie(1).PieColor = Drawing.Color.LightYellow
        ' White text is set only for the two darker slices, R and W, and is copied to their legend
        ' cells later.
        pie(2).ForeColor = Drawing.Color.White
        pie(2).PieColor = Drawing.Color.LightSkyBlue
        pie(3).ForeColor = Drawing.Color.White
        pie(3).PieColor = Drawing.Color.LightSeaGreen

        '
        'バー
        '
        bar(0).Text = "SRC"
        bar(1).Text = "RC"
        bar(2).Text = "R"
        bar(3).Text = "W"

        bar(0).BarColor = Drawing.Color.LightSalmon
        bar(1).BarColor = Drawing.Color.LightYellow
        bar(2).ForeColor = Drawing.Color.White
        bar(2).BarColor = Drawing.Color.LightSkyBlue
        bar(3).ForeColor = Drawing.Color.White
        bar(3).BarColor = Drawing.Color.LightSeaGreen

        With Me.RaltaLia1

            '
            'サイズ変更
            '
            .Rows = 8
            ' The 8 by 6 grid holds three column pairs, one per year. Row 0 is the title, row 1
            ' the pie, row 2 the year, rows 3 to 6 the legend with its values, and row 7 the bar
            ' chart and photo.
            .Cols = 6

            '
            'セルとカラーのサイズ設定
            '
            .Row(0).Height = 40
            .Row(1).Height = 200
            .Row(7).Height = 120

            '
            '文字整列の設定
            '
            .Row(2).TextStyle.Alignment = StringAlignmentHV.CenterCenter
            .Col(0).TextStyle.Alignment = StringAlignmentHV.CenterCenter
            .Col(2).TextStyle.Alignment = StringAlignmentHV.CenterCenter
            .Col(4).TextStyle.Alignment = StringAlignmentHV.CenterCenter

            ' The odd columns hold the numbers, so they are right aligned.
            .Col(1).TextStyle.Alignment = StringAlignmentHV.FarCenter
            .Col(3).TextStyle.Alignment = StringAlignmentHV.FarCenter
            .Col(5).TextStyle.Alignment = StringAlignmentHV.FarCenter

            '
            'セルの大きさの設定
            '
            .Col(0).Width = 80
            .Col(1).Width = 120
            .Col(1).TextStyle.FormatString = "#,###"

            .Col(2).Width = 80
            .Col(3).Width = 120

            .Col(4).Width = 80
            .Col(5).Width = 120

            '
            'タイトルの設定
            '
            .Cell(0, 0).MergeRight = 5
            .Cell(0, 0).TextStyle.Alignment = StringAlignmentHV.CenterCenter
            .Cell(0, 0).TextStyle.FontSize = 16
            .Cell(0, 0).TextStyle.FontStyle = Drawing.FontStyle.Underline

            ' Each pie cell in row 1 and each year cell in row 2 spans its column pair.
            .Cell(1, 0).MergeRight = 1
            .Cell(1, 2).MergeRight = 1
            .Cell(1, 4).MergeRight = 1

            .Cell(2, 0).MergeRight = 1
            .Cell(2, 2).MergeRight = 1
            .Cell(2, 4).MergeRight = 1

            .Values.ValueString(0, 0) = "住宅着工構造別統計"

            '
            '一行目
            '
            For i As Integer = 0 To 2
                oleDbReader.Read()

                '
                'pie 要素と　bar 要素の設定
                '
                pie(0).Value = CType(oleDbReader.Item("src"), Integer)
                pie(1).Value = CType(oleDbReader.Item("rc"), Integer)
                pie(2).Value = CType(oleDbReader.Item("r"), Integer)
                pie(3).Value = CType(oleDbReader.Item("w"), Integer)

                '
                'pie(2) に　ハイライトを表示
                '
                If i = 1 Then
                    pie(2).Highlight = True
                Else
                    pie(2).Highlight = False
                End If

                '
                'pie の設定
                '
                Dim pies As New PieChart()
                ' The chart image is sized to the cell's inner rectangle, so it fills the cell it
                ' is drawn into.
                pies.Size = .Cell(1, i * 2).InnerRectSize
                pies.StartAngle = -90
                ' The image is rendered right after this, before the next pass overwrites the
                ' shared values.
                pies.Elements = pie

                '
                'pie を壁紙として書き込む
                '
                .Cell(1, i * 2).WallPaper = pies.DrawImage

                '
                'bar要素の設定
                '
                bar(0).Value = CType(oleDbReader.Item("src"), Integer)
                bar(1).Value = CType(oleDbReader.Item("rc"), Integer)
                bar(2).Value = CType(oleDbReader.Item("r"), Integer)
                bar(3).Value = CType(oleDbReader.Item("w"), Integer)

                '
                'bar の設定
                '
                Dim bars As New BarChart
                bars.Size = .Cell(7, i * 2).InnerRectSize
                bars.Minimum = 0
                ' A fixed 0 to 1600000 range gives all three bar charts the same scale, so bar
                ' heights can be compared across years.
                bars.Maximum = 1600000
                bars.LeftMargin = 10
                bars.RightMargin = 10
                bars.Elements = bar

                '
                'bar を壁紙として書き込む
                '
                .Cell(7, i * 2).WallPaper = bars.DrawImage

                '
                'それぞれの年度と　色などを書き込む
                '
                .Values.ValueString(2, i * 2) = _
                  oleDbReader.Item("y").ToString + " 年度"

                ' Legend rows 3 to 6 reuse each slice's text and colours, so the legend matches
                ' the pie.
                .Values.ValueString(3, i * 2) = pie(0).Text
                .Cell(3, i * 2).BackColor = pie(0).PieColor

                .Values.ValueString(4, i * 2) = pie(1).Text
                .Cell(4, i * 2).BackColor = pie(1).PieColor

                .Values.ValueString(5, i * 2) = pie(2).Text
                .Cell(5, i * 2).BackColor = pie(2).PieColor
                .Cell(5, i * 2).ForeColor = pie(2).ForeColor

                .Values.ValueString(6, i * 2) = pie(3).Text
                .Cell(6, i * 2).BackColor = pie(3).PieColor
                .Cell(6, i * 2).ForeColor = pie(3).ForeColor

                '
                '数値を書き込む
                '
                .Values.ValueString(3, i * 2 + 1) = pie(0).Value.ToString
                .Values.ValueString(4, i * 2 + 1) = pie(1).Value.ToString
                .Values.ValueString(5, i * 2 + 1) = pie(2).Value.ToString
                .Values.ValueString(6, i * 2 + 1) = pie(3).Value.ToString
            Next

            'Reader,Command,Connection のクローズ
            oleDbReader.Close()
            ' Closed in reverse order of creation: reader, then command, then connection.
            oleDbCmd.Dispose()
            oleDbCon.Close()
            oleDbCon.Dispose()

            '
            'RaltaLia の下部に壁紙を表示
            '
            Dim bitmap As System.Drawing.Bitmap
            ' A single bitmap instance is assigned to all three odd cells in row 7.
            bitmap = New System.Drawing.Bitmap( _
              My.Application.Info.DirectoryPath + "/GSOZAI0726.jpg")

            Me.RaltaLia1.Cell(7, 1).WallPaper = bitmap
            Me.RaltaLia1.Cell(7, 3).WallPaper = bitmap
            Me.RaltaLia1.Cell(7, 5).WallPaper = bitmap

            ' The same picture is shown centred, stretched and tiled, one mode per cell.
            Me.RaltaLia1.Cell(7, 1).WallPaperPosition = WallPaperPositions.Center
            Me.RaltaLia1.Cell(7, 3).WallPaperPosition = WallPaperPositions.Stretch
            Me.RaltaLia1.Cell(7, 5).WallPaperPosition = WallPaperPositions.Tile

            'ドローメソッドの呼出
            'Show を使う場合でも、ドローメソッドを呼び出さないと表示されない。
            .Draw()

        End With
        ' Reached only after a successful load, and matches the Hide on the failure path.
        FormInf.Hide()

    End Sub

    Private Sub Me_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize
        With Me.RaltaLia1
            ' The grid keeps fixed margins from the form. At the initial 912 by 684, it becomes
            ' 622 wide and 624 high, and it is redrawn to show the new size.
            .Width = Me.Width - 290
            .Height = Me.Height - 60
            .Draw()
        End With
    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        ' Marks the link visited, then opens the same address that Load put in the label text.
        Me.LinkLabel1.LinkVisited = True
        System.Diagnostics.Process.Start(SampleCommon.LinkAddress)
    End Sub

    Private Sub ButtonClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonClose.Click
        Me.Close()
    End Sub
End Class
