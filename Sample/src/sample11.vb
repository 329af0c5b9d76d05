' A sample form that sets up a 100-row RaltaLia grid, lets the user choose between number and
' string sorting for mouse-triggered sorts, and draws a red ellipse over the grid on request. Load
' fills the grid and the combo box, and the combo box then feeds SortTypeByMouse. Button1 installs
' the AddIn for end-of-draw painting, and closing the form shows sample02 again.
Imports Sample.Base
Imports ZenvoTo.RaltaLia
Imports System.Text

Public Class sample11

    Private Sub sample11_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        sample02.Show()
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Sizes and centres the form, fills Label1 with notes on sorting, copying and
    ''' AddInForEndOfDraw, then configures and fills the grid before its first Draw.
    ''' </summary>
    Private Sub sample11_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        Dim S As New StringBuilder

        With Me
            LinkLabel1.Text = LinkAddress()
            .Icon = New System.Drawing.Icon(My.Application.Info.DirectoryPath & "\RaltaLiaIcon.ico")
            .Height = 684
            .Width = 912
            .Top = KsFormOperation.TopForCenter(.Height)
            .Left = KsFormOperation.LeftForCenter(Me.Width)
            .Text = Me.Name & " - RaltaLia コントロール"
            S.AppendLine("ソートとコピー　他")
            S.AppendLine("")
            S.AppendLine("固定行(列)をクリックするとソートします。")
            S.AppendLine("")
            S.AppendLine(FewSpace() & "ソート方法は、数順、文字順より選択できます。")
            S.AppendLine("")
            S.AppendLine(FewSpace() & "下のコンボボックスで、選択できます。")
            S.AppendLine("")
            S.AppendLine("コピー")
            S.AppendLine("")
            S.AppendLine(FewSpace() & "他のサンプルでは、右クリックでコピーが出来ました。")
            S.AppendLine(FewSpace() & "このサンプルでは、右クリックでコピーが出来ない様設定しています。")
            S.AppendLine("")
            S.AppendLine("AddInForEndOfDraw")
            S.AppendLine("")
            S.AppendLine(FewSpace() & "描画の最後に任意の描画をすることができます。")
            S.AppendLine(FewSpace() & "円を描くをクリックしてください。")
            Label1.Text = S.ToString

            .ComboBox1.DropDownStyle = ComboBoxStyle.DropDownList
            .ComboBox1.Items.Add("ByNumber")
            .ComboBox1.Items.Add("ByString")
            ' Moving from no selection to index 0 raises SelectedIndexChanged, so the grid starts
            ' with ByNumber sorting without a separate assignment.
            .ComboBox1.SelectedIndex = 0
        End With
        With RaltaLia1
            .Rows = 100
            .Cols = 10
            .FixedRows = 1
            .FixedCols = 1
            .Sorting.SortByMouse = SortByMouseMethods.Both
            .User.UseKey_Ctrl_C = False
            ' Row 0 is the fixed header, so data fills rows 1 to 99 in columns 1 to 4 only.
            ' Integer division repeats values: for i = 7 the row holds 1, 2, 3 and 7, which gives
            ' sorts many equal keys.
            For i As Integer = 1 To 99
                .Values.ValueString(i, 1) = (i \ 4).ToString
                .Values.ValueString(i, 2) = (i \ 3).ToString
                .Values.ValueString(i, 3) = (i \ 2).ToString
                .Values.ValueString(i, 4) = i.ToString
            Next
            .Draw()
        End With
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        ' Matching is on the displayed text, so these cases must stay in step with the strings
        ' added in Load.
        Select Case ComboBox1.Text
            Case "ByNumber"
                RaltaLia1.Sorting.SortTypeByMouse = SortType.ByNumber
            Case "ByString"
                RaltaLia1.Sorting.SortTypeByMouse = SortType.ByString
        End Select
    End Sub


    Private Sub Me_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        With RaltaLia1
            ' The grid keeps a margin of 290 pixels in width and 60 in height on each resize.
            .Width = Me.Width - 290
            .Height = Me.Height - 60
            .Draw()
        End With
    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        LinkLabel1.LinkVisited = True
        System.Diagnostics.Process.Start(LinkAddress)
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        With RaltaLia1
            ' Each click installs a new AddIn instance and redraws, so the circle is painted at
            ' the end of every later Draw.
            .Drawing.AddInForEndOfDraw = New AddIn
            .Draw()
        End With
    End Sub

    Private Class AddIn
        Public Sub Draw(ByVal RaltaLia As RaltaLia, ByRef Graphics As Graphics)
            ' A 360-degree pie is a full ellipse fitted to the grid area, not counting its scroll
            ' bars.
            Graphics.DrawPie(Pens.Red, RaltaLia.Grid.AreaRectWithOutScrollBar, 0, 360)
        End Sub
    End Class

    Private Sub ButtonClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonClose.Click
        Me.Close()
    End Sub

End Class
