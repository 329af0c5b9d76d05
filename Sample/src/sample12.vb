' Fills a RaltaLia grid with vote rows from the Access file beside the executable and lets cell
' expressions compute the average, the standard deviation and each row's deviation score. Load
' opens an OLE DB connection through the ACE provider and shows FormInf while one reader streams
' rows into the grid. It then appends the two summary rows and draws. The per-row formula finds
' those summary rows by offset from the final row count, so they must come after the last record.
' Closing the form shows sample02 again.
Imports ZenvoTo.RaltaLia

''' <summary>
''' Reads vote results from Sample1.mdb into RaltaLia1 and lets grid expressions compute the average,
''' the standard deviation and each candidate's deviation score.
''' </summary>
Public Class sample12

    Private Sub sample12_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        '----------------------------------------------------------------------
        '終了処理
        '  呼び出し元へ戻る
        '----------------------------------------------------------------------
        sample02.Show()
        Me.Hide()
    End Sub

    Private Sub sample12_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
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

        ss.AppendLine("項目計算式")
        ss.AppendLine("")
        ss.AppendLine("デバッグでは、動きが遅いですが、コンパイルすれば問題ありません。")
        ss.AppendLine("")
        ss.AppendLine("        .Values.Expression")
        ss.AppendLine("")
        ss.AppendLine("等の設定が、行われています。")

        Label1.Text = ss.ToString

        Dim sql As String

        Dim cn As New System.Data.OleDb.OleDbConnection
        Dim cm As System.Data.OleDb.OleDbCommand
        Dim dr As System.Data.OleDb.OleDbDataReader
        Dim str As String = My.Application.Info.DirectoryPath
        str &= "\Sample1.mdb"
        ' The path is wrapped in double quotes so that a directory name with spaces stays one
        ' value in the connection string.
        cn.ConnectionString = "Provider=""Microsoft.ACE.OLEDB.12.0"";Data Source=""" & str & """"

        ' If the provider is missing or the file cannot be opened, the user is told and Load
        ' returns before the grid is set up.
        Try
            cn.Open()
        Catch ex As Exception
            MessageBox.Show("Microsoft.ACE.OLEDB.12.0をインストールして下さい。")
            cn.Dispose()
            FormInf.Hide()
            Return
        End Try

        cm = cn.CreateCommand

        FormInf.Label1.Text = "データベースの読み込み中..."
        ' DoEvents lets FormInf paint its message before the reader blocks the UI thread.
        FormInf.Show()
        My.Application.DoEvents()

        'RaltaLia1 のグリッドの初期化
        With RaltaLia1
            .DefaultCell.Appearance = CellFrameAppearance.Rise
            .Cols = 5
            .Rows = 2
            .FixedRows = 2

            .Col(1, 2).Width = 125                          '固定幅は、アラインメントの設定結果を
            .Col(4).TextStyle.FormatString = "0.00"         '印刷に反映できない。こちらが推奨。
            .DefaultCell.TextStyle.Alignment = StringAlignmentHV.FarFar
            .Col(3, 4).TextStyle.Alignment = StringAlignmentHV.FarCenter
            .Row(0, 1).TextStyle.Alignment = StringAlignmentHV.CenterCenter
            .Col(0, 2).Width = 110
            ' The title spans columns 0 to 4, and the name header spans columns 0 and 1 because
            ' each name arrives as two fields.
            .Cell(0, 0).MergeRight = 4
            .Values(0, 0) = "平成１９年芦屋市議会議員選挙"
            .Cell(1, 0).MergeRight = 1
            .Values(1, 0) = "候補者氏名"
            .Values(1, 2) = "所属党派"
            .Values(1, 3) = "得票数 "
            .Values(1, 4) = "偏差値"

            sql = "select name1,name2,group,gotvote "
            sql &= "from vote "
            sql &= "order by gotvote desc"

            cm.CommandText = sql
            dr = cm.ExecuteReader

            While dr.Read

                ' Each record adds one row, so .Rows - 1 is the row just added; the first record
                ' lands on row 2, below the two fixed rows.
                .Rows += 1
                .Values(.Rows - 1, 0) = dr("name1").ToString
                .Values(.Rows - 1, 1) = dr("name2").ToString
                .Values(.Rows - 1, 2) = dr("group").ToString
                .Values(.Rows - 1, 3) = dr("gotvote").ToString

                ' curRow is this row, rows-2 the average row and rows-1 the deviation row, which
                ' holds only once both summary rows are appended. For 1200 votes, an average of
                ' 1000 and a deviation of 400: 10 * (1200 - 1000) / 400 + 50 = 55.
                .Values.Expression(.Rows - 1, 4) = "10 * (cell(curRow,3) - cell(rows-2,3)) / cell(rows-1,3) + 50"

            End While

            .Rows += 1
            .Values(.Rows - 1, 0) = "平均"
            ' With three records the grid ends with 7 rows: candidates on rows 2 to 4, the average
            ' on row 5 and the deviation on row 6, so the range 2 to rows-3 covers only vote
            ' counts.
            .Values.Expression(.Rows - 1, 3) = "average(2,curCol,rows-3,curCol)"

            .Rows += 1
            .Values(.Rows - 1, 0) = "標準偏差"
            .Cell(.Rows - 1, 3).TextStyle.FormatString = "0.00"
            .Values.Expression(.Rows - 1, 3) = "stdiv(2,curCol,rows-3,curCol)"

            ' Any exception from Draw is discarded, so the reader, command and connection below
            ' are still closed.
            Try
                .Draw()
            Catch ex As System.Exception
            End Try
        End With

        dr.Close()
        cm.Dispose()
        cn.Close()
        cn.Dispose()

        FormInf.Hide()
    End Sub

    Private Sub Me_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        '--------------------------------------------------
        'フォームのサイズ変更に伴いグリッドを調整する
        '  フォームの Resize イベント宣言で使用
        '--------------------------------------------------
        With RaltaLia1
            ' The grid stays 290 pixels narrower and 60 shorter than the form; at the initial 912
            ' by 684 it is 622 by 624.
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

    Private Sub ButtonClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonClose.Click
        '----------------------------------------------------------------------
        '閉じる
        '----------------------------------------------------------------------
        Close()
    End Sub
End Class
