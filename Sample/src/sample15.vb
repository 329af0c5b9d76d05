''' <summary>
''' A Windows Forms demo that fills a RaltaLia grid with 8 rows and 6 columns of "row_col" text,
''' then lets buttons save and restore the grid's cell values and its row and column sizes. Cell
''' values round-trip either through a CSV text file or through the two-dimensional string array
''' held in DataArray, while widths and heights each go to their own text file. Every save handler
''' gets a path from SaveFileDialog1, which starts on the desktop, writes the string the grid
''' returns and closes the writer. Every load handler reads the whole file with the system default
''' encoding, passes the text to the grid and redraws it. Loading from the array works only after
''' the array button has stored data in the same form instance.
''' </summary>
Public Class sample15

    ''' <summary>
    ''' Assigned only by Button3 and read only by Button4; it stays Nothing until Button3 runs,
    ''' which is the case Button4 checks for.
    ''' </summary>
    Private DataArray(,) As String

#Region "基本"

    ''' <summary>
    ''' On close the form hands control back to sample02 by showing it, then hides itself.
    ''' </summary>
    Private Sub sample15_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Call sample02.Show()
        Call Me.Hide()
    End Sub

    Private Sub sample15_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim stb As New System.Text.StringBuilder
        Me.LinkLabel1.Text = SampleCommon.LinkAddress()                   ' リンクアドレス設定
        Me.Icon = New System.Drawing.Icon(My.Application.Info.DirectoryPath & "\RaltaLiaIcon.ico")            ' アイコンを設定

        ' The size is set before Top and Left because the centering helpers take the height and
        ' width as their input.
        Me.Height = 684
        Me.Width = 912
        Me.Top = Base.KsFormOperation.TopForCenter(Me.Height)       ' トップ位置設定
        Me.Left = Base.KsFormOperation.LeftForCenter(Me.Width)      ' レフト位置設定
        Me.Text = Me.Name & " - RaltaLia コントロール"                ' キャプション設定

        stb.AppendLine("データの書き出し")
        stb.AppendLine("CSVへ書き出し")
        stb.AppendLine("CSVより読み込み")
        stb.AppendLine("行、列の幅の書き出し")
        stb.AppendLine("行、列の幅の読み込み")
        stb.AppendLine("配列へ書き出し")
        stb.AppendLine("配列より読み込み")
        stb.AppendLine("を紹介します。")
        Me.Label1.Text = stb.ToString

        Dim R As Integer
        Dim C As Integer
        With Me.RaltaLia1
            .Rows = 8
            .Cols = 6
            ' Each cell gets its zero-based row and column, so row 2, column 5 reads "2_5", which
            ' shows at a glance whether a reload puts each value back in the same cell.
            For R = 0 To .Rows - 1
                For C = 0 To .Cols - 1
                    .Values.ValueString(R, C) = R.ToString & "_" & C.ToString
                Next
            Next
            .DefaultCell.MultiLine = True       ' 複数行表示可能とする
            .Draw()                                         ' 描画
        End With
    End Sub

    Private Sub ButtonClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonClose.Click
        Call Me.Close()
    End Sub

    ''' <summary>
    ''' The grid keeps a fixed margin relative to the form: at the initial 912 by 684 size it
    ''' becomes 622 wide and 624 high, and it is redrawn at every resize.
    ''' </summary>
    Private Sub Me_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        With Me.RaltaLia1
            .Width = Me.Width - 290
            .Height = Me.Height - 60
            .Draw()
        End With
    End Sub

#End Region

#Region "リンク"

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        ' The link is marked visited before the address is opened through the shell.
        Me.LinkLabel1.LinkVisited = True
        System.Diagnostics.Process.Start(SampleCommon.LinkAddress())
    End Sub


#End Region

    ''' <summary>
    ''' Saves the grid's cell values as CSV text; the False argument replaces any existing file
    ''' content instead of appending to it.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim FileName As String
        With Me.SaveFileDialog1
            .FileName = "RaltaLiaCSV.txt"
            .DefaultExt = "txt"
            .AddExtension = True
            .InitialDirectory = My.Computer.FileSystem.SpecialDirectories.Desktop
            ' Any result other than OK, such as Cancel, exits before a file is opened, so nothing
            ' is written.
            If .ShowDialog() <> DialogResult.OK Then Exit Sub
            FileName = .FileName
        End With
        Dim SW As System.IO.StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(FileName, False)      ' ファイルを開く
        Call SW.Write(Me.RaltaLia1.Values.ToCSV)                      ' 書き出し処理を行う
        Call SW.Close()                                                     ' ファイルを閉じる
        Call SW.Dispose()                                                   ' リソース破棄
    End Sub

    ''' <summary>
    ''' Loads CSV text back into the grid; the Finally block closes the reader even when FromCSV or
    ''' Draw throws.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim FileName As String
        With Me.OpenFileDialog1
            .FileName = "RaltaLiaCSV.txt"
            .DefaultExt = "txt"
            .AddExtension = True
            .InitialDirectory = My.Computer.FileSystem.SpecialDirectories.Desktop
            If .ShowDialog() <> DialogResult.OK Then Exit Sub
            FileName = .FileName
        End With
        Dim SR As System.IO.StreamReader = My.Computer.FileSystem.OpenTextFileReader(FileName, System.Text.Encoding.Default)   ' ファイルを読み込む
        Try
            Call Me.RaltaLia1.Values.FromCSV(SR.ReadToEnd)                ' 読み込み処理を行う
            ' Draw is needed so the parsed values appear on screen.
            Call Me.RaltaLia1.Draw()                                      ' 描画
        Finally
            Call SR.Close()                                             ' ファイルを閉じる
            Call SR.Dispose()                                           ' リソース破棄
        End Try
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' Stores the result of ToArray for Button4 to load later; pressing the button again
        ' replaces the stored array.
        Me.DataArray = Me.RaltaLia1.Values.ToArray
        ' Enters the debugger, when one is attached, right after the copy is taken, so DataArray
        ' can be examined before it is loaded back.
        If System.Diagnostics.Debugger.IsAttached Then Call System.Diagnostics.Debugger.Break()
    End Sub

    ''' <summary>
    ''' Refuses with a warning when nothing has been stored, since FromArray would otherwise get
    ''' Nothing.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        If Me.DataArray Is Nothing Then
            MessageBox.Show("配列へ書き出しを行ってください。", "sample", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        With Me.RaltaLia1
            ' Rows and Cols are set to zero before FromArray, so the grid is emptied before the
            ' stored array is loaded into it.
            .Rows = 0
            .Cols = 0
            .Values.FromArray(Me.DataArray)
            Call .Draw()
        End With
    End Sub

    ''' <summary>
    ''' Saves the string returned by GetAllWidth to a text file, with the same dialog, overwrite and
    ''' close steps as the CSV save.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button5.Click
        Dim FileName As String
        With Me.SaveFileDialog1
            .FileName = "RaltaLiaWidth.txt"
            .DefaultExt = "txt"
            .AddExtension = True
            .InitialDirectory = My.Computer.FileSystem.SpecialDirectories.Desktop
            If .ShowDialog() <> DialogResult.OK Then Exit Sub
            FileName = .FileName
        End With
        Dim SW As System.IO.StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(FileName, False)      ' ファイルを開く
        Call SW.Write(Me.RaltaLia1.Grid.GetAllWidth)              ' 列幅 取得
        Call SW.Close()                                         ' ファイルを閉じる
        Call SW.Dispose()                                       ' リソース破棄
    End Sub

    ''' <summary>
    ''' Reads the whole width file and hands it to SetAllWidth, then redraws so the new widths show;
    ''' the reader is closed in Finally whether or not parsing succeeds.
    ''' </summary>
    Private Sub Button6_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button6.Click
        Dim FileName As String
        With Me.OpenFileDialog1
            .FileName = "RaltaLiaWidth.txt"
            .DefaultExt = "txt"
            .AddExtension = True
            .InitialDirectory = My.Computer.FileSystem.SpecialDirectories.Desktop
            If .ShowDialog() <> DialogResult.OK Then Exit Sub
            FileName = .FileName
        End With
        Dim SR As System.IO.StreamReader = My.Computer.FileSystem.OpenTextFileReader(FileName, System.Text.Encoding.Default)   ' ファイルを読み込む
        Try
            Call Me.RaltaLia1.Grid.SetAllWidth(SR.ReadToEnd, True)          ' 列幅設定
            Call Me.RaltaLia1.Draw()                                  ' 描画
        Finally
            Call SR.Close()                                         ' ファイルを閉じる
            Call SR.Dispose()                                       ' リソース破棄
        End Try
    End Sub

    ''' <summary>
    ''' Saves the string returned by GetAllHeight, following the same steps as the width save but
    ''' under its own default file name.
    ''' </summary>
    Private Sub Button7_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button7.Click
        Dim FileName As String
        With Me.SaveFileDialog1
            .FileName = "RaltaLiaHeight.txt"
            .DefaultExt = "txt"
            .AddExtension = True
            .InitialDirectory = My.Computer.FileSystem.SpecialDirectories.Desktop
            If .ShowDialog() <> DialogResult.OK Then Exit Sub
            FileName = .FileName
        End With
        Dim SW As System.IO.StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(FileName, False)      ' ファイルを開く
        Call SW.Write(Me.RaltaLia1.Grid.GetAllHeight)             ' 行の高さ 取得
        Call SW.Close()                                         ' ファイルを閉じる
        Call SW.Dispose()                                       ' リソース破棄
    End Sub

    ''' <summary>
    ''' Restores row heights from the text written by Button7 and redraws; the Finally block closes
    ''' the reader even if SetAllHeight throws.
    ''' </summary>
    Private Sub Button8_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button8.Click
        Dim FileName As String
        With Me.OpenFileDialog1
            .FileName = "RaltaLiaHeight.txt"
            .DefaultExt = "txt"
            .AddExtension = True
            .InitialDirectory = My.Computer.FileSystem.SpecialDirectories.Desktop
            If .ShowDialog() <> DialogResult.OK Then Exit Sub
            FileName = .FileName
        End With
        Dim SR As System.IO.StreamReader = My.Computer.FileSystem.OpenTextFileReader(FileName, System.Text.Encoding.Default)   ' ファイルを読み込む
        Try
            Call Me.RaltaLia1.Grid.SetAllHeight(SR.ReadToEnd, True)   ' 行の高さ設定
            Call Me.RaltaLia1.Draw()                                  ' 描画
        Finally
            Call SR.Close()                                         ' ファイルを閉じる
            Call SR.Dispose()                                       ' リソース破棄
        End Try
    End Sub
End Class
