' Loads a table of urban land price indexes from an Access database into a RaltaLia grid and
' highlights certain values. On Load, the form fills Label1 with help text, then sizes and centers
' itself, and shows FormInf as a progress notice. It then opens Sample1.mdb from the application
' directory through the ACE OLE DB provider and adds one grid row per record beneath four fixed
' header rows. Resize keeps the grid fitted to the form. Closing the form shows sample02 again and
' hides this one.
Imports ZenvoTo.RaltaLia
Imports System.Text
Imports System.Data.Odbc
Imports System.Data.OleDb
Imports Sample.Base


Public Class sample06

    ''' <summary>
    ''' Closing returns the user to sample02 and hides this form.
    ''' </summary>
    Private Sub sample06_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        sample02.Show()
        Me.Hide()
    End Sub


    Private Sub sample06_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim sb As New StringBuilder
        '上------------------------------------------------------------
        Me.LinkLabel1.Text = SampleCommon.LinkAddress()
        ' The icon file is read from the application's own directory, next to the executable.
        Me.Icon = New System.Drawing.Icon(My.Application.Info.DirectoryPath + "\RaltaLiaIcon.ico")
        Me.Height = 684
        Me.Width = 912
        ' Height and width are assigned first because TopForCenter and LeftForCenter are given
        ' those values to compute the centered position.
        Me.Top = KsFormOperation.TopForCenter(Me.Height)
        Me.Left = KsFormOperation.LeftForCenter(Me.Width)
        Me.Text = Me.Name + " - RaltaLia コントロール"
        sb.AppendLine("データベースの読み込み")
        sb.AppendLine("")
        sb.AppendLine("デバッグでは、動きが遅いですが、コンパイルすれば問題ありません。")
        sb.AppendLine("")
        sb.AppendLine("このフォームでは、")
        sb.AppendLine(SampleCommon.FewSpace() + "Microsoft.Jet.OLEDB.4.0のMDBを使用しています。")
        sb.AppendLine("")
        sb.AppendLine(SampleCommon.FewSpace() + "64bitWindowsでは、Microsoft.ACE.OLEDB.12.0をインストールして下さい。")
        sb.AppendLine("")
        sb.AppendLine(SampleCommon.FewSpace() + "PostgreSQLには、Npgsqlが便利です。")
        Me.Label1.Text = sb.ToString()
        '下------------------------------------------------------------


        Dim sqlstr As String
        Dim accessConnection As New Data.OleDb.OleDbConnection

        FormInf.Label1.Text = "データベースの読み込み中..."
        FormInf.Show()
        ' DoEvents lets FormInf paint before the blocking database work that follows in this same
        ' handler.
        My.Application.DoEvents()
        Dim cmd As System.Data.OleDb.OleDbCommand
        Dim reader As System.Data.OleDb.OleDbDataReader
        Dim mdbname As String = My.Application.Info.DirectoryPath
        mdbname += "\Sample1.mdb"

        'Microsoft.Jet.OLEDB.4.0 :32bit
        'Microsoft.ACE.OLEDB.12.0 :64bit,PC内にAccessが無くてもランタイムエンジンは無料
        accessConnection.ConnectionString = _
            "Provider=""Microsoft.ACE.OLEDB.12.0"";Data Source=""" + mdbname + """"
        Try
            ' If Open fails for any reason, the user is asked to install the ACE provider, the
            ' connection is disposed, FormInf is hidden, and no grid content is built.
            accessConnection.Open()
        Catch ex As Exception
            MessageBox.Show("Microsoft.ACE.OLEDB.12.0をインストールして下さい。")
            accessConnection.Dispose()
            FormInf.Hide()
            Exit Sub
        End Try

        cmd = accessConnection.CreateCommand

        sqlstr = "select * from IndexOfUrbanLandPrice"
        cmd.CommandText = sqlstr
        ' GetDouble is used on ordinals 0 to 9, so every column must hold a double; a null or
        ' other type throws.
        reader = cmd.ExecuteReader

        With RaltaLia1
            ' The grid starts with four rows and ten columns, and all four rows are fixed headers.
            ' Every cell defaults to the "0.0" format except column 0, which holds the year.
            .Rows = 4
            .Cols = 10
            .Grid.FixedLineBackColorAutoSet = False
            .FixedRows = 4
            .DefaultCell.TextStyle.Alignment = StringAlignmentHV.CenterCenter
            .DefaultCell.TextStyle.FormatString = "0.0"
            .Col(0).TextStyle.FormatString = ""
            .Row(0, 1).AllFrameStyle.Width = 0
            .Row(1).BottomFrameStyle.Width = 1
            .Row(2, 3).TextStyle.Alignment = StringAlignmentHV.NearCenter
            .Row(2, 3).BackColor = Color.AliceBlue
            ' The title spans all ten columns (0 to 9). The row 1 caption spans columns 0 to 8, so
            ' cell (1,9) stays separate as a pink legend swatch.
            .Cell(0, 0).MergeRight = 9
            .Cell(0, 0).TextStyle.Alignment = StringAlignmentHV.NearCenter
            .Cell(0, 0).TextStyle.FontSize = 16.0F
            .Cell(0, 0).TextStyle.FontStyle = FontStyle.Underline
            .Cell(1, 0).MergeRight = 8
            .Cell(1, 0).TextStyle.Alignment = StringAlignmentHV.CenterCenter
            .Cell(1, 9).BackColor = Color.LightPink

            ' Each region header covers three columns: 1 to 3, 4 to 6 and 7 to 9, matching the
            ' average, commercial and residential sub-headers in row 3.
            .Cell(2, 1).MergeRight = 2
            .Cell(2, 4).MergeRight = 2
            .Cell(2, 7).MergeRight = 2

            .Values.ValueString(0, 0) = "市街地価格指数"
            .Values.ValueString(1, 0) = "全国平均を下回るもの"
            .Values.ValueString(2, 1) = "全国"
            .Values.ValueString(2, 4) = "六大都"
            .Values.ValueString(2, 7) = "市街地"
            .Values.ValueString(3, 0) = "年"
            .Values.ValueString(3, 1) = "平均"
            .Values.ValueString(3, 2) = "商業地"
            .Values.ValueString(3, 3) = "住宅地"
            .Values.ValueString(3, 4) = "平均"
            .Values.ValueString(3, 5) = "商業地"
            .Values.ValueString(3, 6) = "住宅地"
            .Values.ValueString(3, 7) = "平均"
            .Values.ValueString(3, 8) = "商業地"
            .Values.ValueString(3, 9) = "住宅地"


            While reader.Read
                ' Each record adds one row, so .Rows - 1 is the new row's index; the first record
                ' lands at row 4.
                .Rows += 1
                .Values.ValueString(.Rows - 1, 0) = reader.GetDouble(0).ToString
                .Values.ValueString(.Rows - 1, 1) = reader.GetDouble(1).ToString
                .Values.ValueString(.Rows - 1, 2) = reader.GetDouble(2).ToString
                .Values.ValueString(.Rows - 1, 3) = reader.GetDouble(3).ToString
                .Values.ValueString(.Rows - 1, 4) = reader.GetDouble(4).ToString
                .Values.ValueString(.Rows - 1, 5) = reader.GetDouble(5).ToString
                .Values.ValueString(.Rows - 1, 6) = reader.GetDouble(6).ToString
                ' A six-cities or urban value is colored pink when the nationwide value in the
                ' same category is higher. For example, a nationwide average of 105.0 against a
                ' six-cities average of 98.5 colors column 4 of that row.
                If reader.GetDouble(1) > reader.GetDouble(4) Then
                    .Cell(.Rows - 1, 4).BackColor = Color.LightPink
                End If
                If reader.GetDouble(2) > reader.GetDouble(5) Then
                    .Cell(.Rows - 1, 5).BackColor = Color.LightPink
                End If
                If reader.GetDouble(3) > reader.GetDouble(6) Then
                    .Cell(.Rows - 1, 6).BackColor = Color.LightPink
                End If
                .Values.ValueString(.Rows - 1, 7) = reader.GetDouble(7).ToString
                .Values.ValueString(.Rows - 1, 8) = reader.GetDouble(8).ToString
                .Values.ValueString(.Rows - 1, 9) = reader.GetDouble(9).ToString
                If reader.GetDouble(1) > reader.GetDouble(7) Then
                    .Cell(.Rows - 1, 7).BackColor = Color.LightPink
                End If
                If reader.GetDouble(2) > reader.GetDouble(8) Then
                    .Cell(.Rows - 1, 8).BackColor = Color.LightPink
                End If
                If reader.GetDouble(3) > reader.GetDouble(9) Then
                    .Cell(.Rows - 1, 9).BackColor = Color.LightPink
                End If
            End While
            ' Drawing happens once, after every row has been added.
            .Draw()
        End With

        ' The reader is closed before the command and connection are released.
        reader.Close()

        cmd.Dispose()
        accessConnection.Close()
        accessConnection.Dispose()


        FormInf.Hide()

    End Sub

    Private Sub Me_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize

        With RaltaLia1
            ' The grid fills the form less 290 pixels of width and 60 of height, leaving space for
            ' the other controls.
            .Width = Me.Width - 290
            .Height = Me.Height - 60
            .Draw()
        End With

    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        LinkLabel1.LinkVisited = True
        ' ブラウザを開く
        System.Diagnostics.Process.Start(SampleCommon.LinkAddress())
    End Sub

    Private Sub ButtonClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonClose.Click
        ' Close raises FormClosed, which shows sample02 again.
        Me.Close()
    End Sub
End Class
