' Builds the menu form: a three-column grid lists the sample forms, one per row, with a fixed
' header row and whole-row focusing. Double-clicking a row shows the form whose number matches
' that row index and hides this menu. Row 2 is this form, so it is left out of both the tooltips
' and the double-click handling. Closing the menu, by the close button or otherwise, shows
' sample01 again. Resizing keeps the grid tied to the form size, using the same margins as
' sample01.
Imports ZenvoTo.RaltaLia

Public Class sample02


    ''' <summary>
    ''' sample01 hid itself when it opened this menu, so closing the menu brings it back.
    ''' </summary>
    Private Sub sample02_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        sample01.Show()
        Me.Hide()

    End Sub


    Private Sub sample02_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load

        LinkLabel1.Text = LinkAddress()
        Me.Icon = New Drawing.Icon(My.Application.Info.DirectoryPath & "\RaltaLiaIcon.ico")

        Me.Height = 684
        Me.Width = 912
        Me.Top = Base.KsFormOperation.TopForCenter(Me.Height)
        Me.Left = Base.KsFormOperation.LeftForCenter(Me.Width)

        Me.Text = Me.Name & " - RaltaLia コントロール"

        Dim sb As New System.Text.StringBuilder

        sb.AppendLine("メニュー")
        sb.AppendLine("")
        sb.AppendLine("ダブルクリックで、フォームが開きます。")
        sb.AppendLine("")
        sb.AppendLine("このフォームでは、")
        sb.AppendLine(FewSpace() & "固定行")
        sb.AppendLine(FewSpace() & "グラディエーション")
        sb.AppendLine(FewSpace() & "値設定")
        sb.AppendLine(FewSpace() & "センタリング")
        sb.AppendLine(FewSpace() & "行選択")
        sb.AppendLine("等の設定が、行われています。")
        sb.AppendLine("")
        sb.AppendLine("１列目の項目にマウスを重ねると、セルツールチップが、表示されます。")

        Label1.Text = sb.ToString

        With RaltaLia1

            ' Seventeen rows give the header row 0 plus rows 1 to 16, one per sample. The three
            ' columns hold name, description and reference.
            .Rows = 17

            .Cols = 3

            ' One fixed row turns row 0 into the header, and the next line centres its text.
            .FixedRows = 1

            .Focusing.FocusingMethod = ZenvoTo.RaltaLia.FocusingMethods.ByRow

            .Row(0).TextStyle.Alignment = ZenvoTo.RaltaLia.StringAlignmentHV.CenterCenter

            ' Only columns 1 and 2 get explicit widths; column 0 keeps the grid's default width.
            .Col(1).Width = 160
            .Col(2).Width = 380

            ' ValueString takes the row first and then the column. Each sample's row index equals
            ' the number in its name, and the double-click handler depends on that match.
            .Values.ValueString(0, 0) = "名称"
            .Values.ValueString(0, 1) = "説明"
            .Values.ValueString(0, 2) = "参考"

            .Values.ValueString(1, 0) = "sample01"
            .Values.ValueString(1, 1) = "最初のフォームです。"
            .Values.ValueString(1, 2) = "グリッドの壁紙、マージ"

            .Values.ValueString(2, 0) = "sample02"
            .Values.ValueString(2, 1) = "現在のフォームです。"
            .Values.ValueString(2, 2) = "固定行、グラディエーション、値設定"

            .Values.ValueString(3, 0) = "sample03"
            .Values.ValueString(3, 1) = "セルの表示方法"
            .Values.ValueString(3, 2) = "フラット、浮き出し、窪み、背景色、ツールチップ"

            .Values.ValueString(4, 0) = "sample04"
            .Values.ValueString(4, 1) = "セルのフレーム操作"
            .Values.ValueString(4, 2) = "色、幅"

            .Values.ValueString(5, 0) = "sample05"
            .Values.ValueString(5, 1) = "フォーカスの操作"
            .Values.ValueString(5, 2) = "FocusingMethods , SelectionMethod"

            .Values.ValueString(6, 0) = "sample06"
            .Values.ValueString(6, 1) = "データベースの読み込み"
            .Values.ValueString(6, 2) = "OleDbConnection の 利用"

            .Values.ValueString(7, 0) = "sample07"
            .Values.ValueString(7, 1) = "印刷"
            .Values.ValueString(7, 2) = "このフォームでは、RaltaLia の印刷方法を紹介します。"

            .Values.ValueString(8, 0) = "sample08"
            .Values.ValueString(8, 1) = "セルのスタイル"
            .Values.ValueString(8, 2) = "このフォームでは、RaltaLia の色々な入力方法を紹介します。"

            .Values.ValueString(9, 0) = "sample09"
            .Values.ValueString(9, 1) = "グラフと壁紙"
            .Values.ValueString(9, 2) = "このフォームでは、グラフと壁紙の表示方法を紹介します。"

            .Values.ValueString(10, 0) = "sample10"
            .Values.ValueString(10, 1) = "イベント"
            .Values.ValueString(10, 2) = "このフォームでは、イベントを紹介します。"

            .Values.ValueString(11, 0) = "sample11"
            .Values.ValueString(11, 1) = "ソートとコピー　他"
            .Values.ValueString(11, 2) = "このフォームでは、ソートとコピー　他を紹介します。"

            .Values.ValueString(12, 0) = "sample12"
            .Values.ValueString(12, 1) = "項目計算式"
            .Values.ValueString(12, 2) = "このフォームでは、項目計算式を紹介します。"

            .Values.ValueString(13, 0) = "sample13"
            .Values.ValueString(13, 1) = "バーコード"
            .Values.ValueString(13, 2) = "このフォームでは、バーコードの印刷を紹介します。"

            .Values.ValueString(14, 0) = "sample14"
            .Values.ValueString(14, 1) = "文字の表示方法の設定"
            .Values.ValueString(14, 2) = "このフォームでは、色々な文字の表示方法を紹介します。"

            .Values.ValueString(15, 0) = "sample15"
            .Values.ValueString(15, 1) = "データの書き出し"
            .Values.ValueString(15, 2) = "データの書き出しと行、列の幅の書き出しを紹介します。"

            .Values.ValueString(16, 0) = "sample16"
            .Values.ValueString(16, 1) = "JPG へ書き出し"
            .Values.ValueString(16, 2) = "JPG へ書き出し紹介します。"

            ' The range form covers column 0 from row 3 to the last row, 16. Row 1 is set on its
            ' own, so row 2 (this form) gets no tooltip.
            .Values.CellToolTip(3, 0, .Rows - 1, 0) = "ダブルクリックで、フォームが開きます。"
            .Values.CellToolTip(1, 0) = "ダブルクリックで、フォームが開きます。"

            .Draw()

        End With

    End Sub

    ''' <summary>
    ''' e.Row1 is treated as the double-clicked row. Row 2 is this form and row 0 is the header,
    ''' which falls to Case Else, so both exit without showing or hiding anything.
    ''' </summary>
    Private Sub RaltaLia1_DoubleClick(sender As Object, e As ZenvoTo.RaltaLia.CellsEventArgs) Handles RaltaLia1.DoubleClick

        Select Case e.Row1

            Case 2

                Exit Sub

            Case 1

                sample01.Show()

            Case 3

                sample03.Show()

            Case 4

                sample04.Show()

            Case 5

                sample05.Show()

            Case 6

                sample06.Show()

            Case 7

                sample07.Show()

            Case 8

                sample08.Show()

            Case 9

                sample09.Show()

            Case 10

                Sample10.Show()

            Case 11

                sample11.Show()

            Case 12

                sample12.Show()

            Case 13

                sample13.Show()

            Case 14

                sample14.Show()

            Case 15

                sample15.Show()

            Case 16

                sample16.Show()

            Case Else

                Exit Sub

        End Select

        ' This line is reached only after one of the Show calls, so the menu hides only when
        ' another form has opened in its place.
        Me.Hide()

    End Sub

    Private Sub LinkLabel1_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked

        LinkLabel1.LinkVisited = True
        ' 既定のブラウザで指定された URL の Web ページを表示します。
        System.Diagnostics.Process.Start(LinkAddress())

    End Sub

    Private Sub Me_Resize(sender As System.Object, e As System.EventArgs) Handles Me.Resize

        With RaltaLia1

            ' These are the same margins as in sample01, so at 912 by 684 the grid becomes 622 by
            ' 624.
            .Width = Me.Width - 290
            .Height = Me.Height - 60
            .Draw()

        End With

    End Sub

    Private Sub ButtonClose_Click(sender As System.Object, e As System.EventArgs) Handles ButtonClose.Click

        ' Close raises FormClosed, and that handler shows sample01 again.
        Me.Close()

    End Sub
End Class
