' Shows a grid demo form that loads yearly land-price index values from the Access file
' Sample1.mdb through OLE DB. It fills a RaltaLia grid whose columns each use a different cell
' style: text box, progress bar, check box, drop-down, drop-down list and icon. Load reads every
' record in one pass and records the largest value, closes the database, then makes a second pass
' over the grid rows, setting each row's ratio to that maximum and its band-dependent cells.
' Closing the form shows sample02 again.
Option Explicit On
Option Strict On
Public Class sample08
    Private Sub sample08_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        sample02.Show()
        ' The form is hidden rather than disposed after sample02 is shown again.
        Me.Hide()
    End Sub

    Private Sub sample08_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim mySb As New System.Text.StringBuilder
        Me.LinkLabel1.Text = SampleCommon.LinkAddress()

        'Icon
        Me.Icon = New System.Drawing.Icon(My.Application.Info.DirectoryPath & "\RaltaLiaIcon.ico")

        'この辺
        Me.Height = 684
        Me.Width = 912
        ' Top and Left are computed from the Height and Width just assigned, so the size has to be
        ' set before these calls.
        Me.Top = Base.KsFormOperation.TopForCenter(Me.Height)
        Me.Left = Base.KsFormOperation.LeftForCenter(Me.Width)
        Me.Text = Me.Name & " - RaltaLia コントロール"

        '文章
        mySb.AppendLine("セルのスタイル")
        mySb.AppendLine("")
        mySb.AppendLine("デバッグでは、動きが遅いですが、コンパイルすれば問題ありません。")
        mySb.AppendLine("sample6 と同じデータを使用します。")
        mySb.AppendLine("")
        mySb.AppendLine("このフォームでは、RaltaLia の色々な入力方法を紹介します。")
        mySb.AppendLine("")
        mySb.AppendLine(SampleCommon.FewSpace() & "Textbox スタイル")
        mySb.AppendLine(SampleCommon.FewSpace() & "BarChart スタイル")
        mySb.AppendLine(SampleCommon.FewSpace() & "CheckBox スタイル")
        mySb.AppendLine(SampleCommon.FewSpace() & "DropDown スタイル")
        mySb.AppendLine(SampleCommon.FewSpace() & "DropDownList スタイル")
        mySb.AppendLine(SampleCommon.FewSpace() & "Icon スタイル")
        mySb.AppendLine("")
        mySb.AppendLine("等の設定が、行われています。")
        mySb.AppendLine("")
        mySb.AppendLine("グラフで無い所は、ダブルクリックで、編集できます。")
        mySb.AppendLine("")
        mySb.AppendLine("赤三角は、コメントを表示します。")
        mySb.AppendLine("コメントは、編集できます。")
        Me.Label1.Text = mySb.ToString()

        '===================================================
        Dim sth As String
        Dim con As New System.Data.OleDb.OleDbConnection
        Dim cmd As System.Data.OleDb.OleDbCommand
        Dim dtR As System.Data.OleDb.OleDbDataReader

        'データベース処理
        FormInf.Label1.Text = "データベースの読み込み中..."
        ' DoEvents lets the progress form paint before the blocking database work starts.
        FormInf.Show()
        My.Application.DoEvents()

        '->データベースへ接続
        Dim dbfile As String = My.Application.Info.DirectoryPath
        dbfile = dbfile & "\Sample1.mdb"
        con.ConnectionString = "Provider=""Microsoft.ACE.OLEDB.12.0"";Data Source=""" & _
                                dbfile & """"
        ' If the ACE provider is missing or the file cannot be opened, a message is shown, the
        ' progress form is hidden and Load exits, leaving the grid unbuilt.
        Try
            con.Open()
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show("Microsoft.ACE.OLEDB.12.0をインストールして下さい。")
            con.Dispose()
            FormInf.Hide()
            Exit Sub
        End Try

        'データの取得
        cmd = con.CreateCommand
        sth = "select year,CountryAllUsageAverage from IndexOfUrbanLandPrice"
        cmd.CommandText = sth
        dtR = cmd.ExecuteReader

        'KsGrid作成
        With Me.RaltaLia1
            Dim r As Integer
            Dim max As Single

            'プロパティ設定
            .Rows = 1
            .FixedRows = 1
            .DefaultCell.Height = 40
            .Cols = 6
            .Col(0).TextStyle.Alignment = StringAlignmentHV.CenterCenter
            .Col(1).Width = 145
            .Col(3).Width = 100
            .Col(4).Width = 100
            .Col(5).Width = 100

            .Row(0).CellType = CellTypes.TextBox
            .Values.ValueString(0, 0) = "年"
            .Values.ValueString(0, 1) = "全国市街地価格指数平均"
            '指数のスタイルを設定
            .Col(1).CellType = CellTypes.ProgressBar
            .Col(1).TextStyle.Alignment = StringAlignmentHV.CenterCenter
            .Col(1).TextStyle.FormatString = "#.0"
            .Col(2).CellType = CellTypes.CheckBox
            .Col(3).CellType = CellTypes.Dropdown
            .Col(4).CellType = CellTypes.DropDownList
            .Col(5).CellType = CellTypes.TextBox

            '他の欄名入力
            .Row(0).CellType = CellTypes.TextBox
            .Row(0).TextStyle.Alignment = StringAlignmentHV.FarCenter
            .Values.ValueString(0, 2) = "購入"
            .Values.ValueString(0, 3) = "感想1"
            .Values.ValueString(0, 4) = "感想2"
            .Values.ValueString(0, 5) = "感想3"

            ' The same four-item list feeds both combo columns, so their choices stay identical.
            Dim arrst(3) As String
            arrst(0) = "とても高い"
            arrst(1) = "普通"
            arrst(2) = "とても安い"
            arrst(3) = "分からない"
            .Col(3).ComboItem = arrst
            .Col(4).ComboItem = arrst


            '最大値を求める
            While dtR.Read = True
                .Rows += 1
                .Values.ValueString(.Rows - 1, 0) = dtR("year").ToString
                .Values.ValueString(.Rows - 1, 1) = dtR("CountryAllUsageAverage").ToString

                If max < CSng(dtR("CountryAllUsageAverage")) Then
                    max = CSng(dtR("CountryAllUsageAverage"))
                End If
            End While

            'データベース解放
            dtR.Close()
            cmd.Dispose()
            con.Close()
            con.Dispose()

            '数値を入れる
            Dim f As Single
            ' This pass reads the values back from the grid's text, because the reader is already
            ' closed. For example, with max 200, a row holding 190 gives f = 0.95.
            For r = 1 To .Rows - 1 Step 1
                'バーチャート値を入れる
                f = CSng(.Values.ValueString(r, 1)) / max
                ' The ratio goes into Data, while ValueString keeps the original index text that
                ' was read from the database.
                .Values.Data(r, 1) = f.ToString

                ' Bands are tested from highest to lowest, and the first match wins. With max 200:
                ' 190 gives 0.95 (top band), 150 gives 0.75, 130 gives 0.65, and 100 gives 0.5,
                ' which falls to Case Else.
                Select Case f
                    Case Is > 0.9F
                        .Values.ValueString(r, 2) = "0"
                        .Values.ValueString(r, 3) = "とても高い"
                        .Values.ValueString(r, 4) = "とても高い"
                        .Values.ValueString(r, 5) = "もうだめだ"
                        ' Only top-band rows receive a comment on their bar cell.
                        .Values.Comment(r, 1) = "これが、バブルです。"
                        .Values.Icon(r, 5) = New System.Drawing.Icon(My.Application.Info.DirectoryPath & "\FACE04.ico")

                    Case Is > 0.7F
                        .Values.ValueString(r, 2) = ""
                        .Values.ValueString(r, 3) = "普通"
                        .Values.ValueString(r, 4) = "普通"
                        .Values.ValueString(r, 5) = "頑張れば"
                        .Values.Icon(r, 5) = New System.Drawing.Icon(My.Application.Info.DirectoryPath & "\FACE01.ico")

                    Case Is > 0.6F
                        .Values.ValueString(r, 2) = "0、空白以外、何んでも良い"
                        .Values.ValueString(r, 3) = "分からない"
                        .Values.ValueString(r, 4) = "分からない"
                        .Values.ValueString(r, 5) = "大丈夫"
                        .Values.Icon(r, 5) = New System.Drawing.Icon(My.Application.Info.DirectoryPath & "\FACE02.ico")

                    Case Else
                        .Values.ValueString(r, 2) = "0、空白以外、何んでも良い"
                        .Values.ValueString(r, 3) = "とても安い"
                        .Values.ValueString(r, 4) = "とても安い"
                        .Values.ValueString(r, 5) = "ルンルン"
                        .Values.Icon(r, 5) = New System.Drawing.Icon(My.Application.Info.DirectoryPath & "\FACE05.ico")
                End Select
            Next r
            .Draw()
        End With
        FormInf.Hide()
    End Sub

    Private Sub Me_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        With Me.RaltaLia1
            ' The grid is kept 290 pixels narrower and 60 pixels shorter than the form, and it is
            ' redrawn after each resize.
            .Width = Me.Width - 290
            .Height = Me.Height - 60
            .Draw()
        End With
    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        Me.LinkLabel1.LinkVisited = True
        ' Opens the same address that Load placed in the link label's text.
        System.Diagnostics.Process.Start(SampleCommon.LinkAddress())
    End Sub

    Private Sub ButtonClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonClose.Click
        ' Close raises FormClosed, which brings sample02 back into view.
        Me.Close()
    End Sub
End Class
