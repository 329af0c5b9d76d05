' A demo form that fills an 8-by-3 grid control so that each cell shows a different way of
' displaying text: alignment, wrapping, trimming, font style, size and name, and format strings
' for numbers and dates. Load sets every cell and then calls Draw. Resize sizes the grid to the
' form and redraws it. Closing the form hides it and shows sample02. The link label opens the same
' address that Load puts in its text.
Option Explicit On
Option Strict On

Imports ZenvoTo.RaltaLia
Imports System.Drawing
Imports System.Text


Public Class sample14

    ''' <summary>
    ''' Runs whether the form is closed by ButtonClose or by the title bar, so sample02 becomes
    ''' visible again in either case.
    ''' </summary>
    Private Sub sample14_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        '
        'フォーム終了処理
        '
        sample02.Show()
        Me.Hide()
    End Sub

    Private Sub sample14_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        '
        'フォーム設定
        '
        Dim label_string As New StringBuilder
        ' The text comes from the same SampleCommon.LinkAddress call that LinkLabel1_LinkClicked
        ' opens, so the shown address and the opened one match.
        LinkLabel1.Text = SampleCommon.LinkAddress()
        Me.Icon = New Icon(My.Application.Info.DirectoryPath & "\RaltaLiaIcon.ico")
        Me.Height = 684
        Me.Width = 912
        ' Height and Width are set first because TopForCenter and LeftForCenter take them as
        ' arguments. Setting them in Load also raises Me_Resize before any cell is filled.
        Me.Top = Base.KsFormOperation.TopForCenter(Me.Height)
        Me.Left = Base.KsFormOperation.LeftForCenter(Me.Width)
        Me.Text = Me.Name & " - RaltaLia コントロール"
        label_string.AppendLine("文字のいろいろな表示方法")
        label_string.AppendLine("の設定が、行われています。")
        label_string.AppendLine("")
        label_string.AppendLine("セルの幅を変化させて、")
        label_string.AppendLine("お確かめください。")
        Label1.Text = label_string.ToString
        '
        'KsGridコントロール設定
        '
        With RaltaLia1
            ' The size is set before any cell is used. All indexes below stay within rows 0 to 7
            ' and columns 0 to 2.
            .Rows = 8
            .Cols = 3
            ' Rows of height 60 and columns of width 180 are small enough that the longer strings
            ' must wrap or be trimmed, which is what the label asks the user to see by changing
            ' cell widths.
            .Row(0, 7).Height = 60
            .Col(0, 2).Width = 180
            '
            '文字を中心に表示して、場合によっては、折り返す。
            '
            .Values.ValueString(0, 0) = "文字を中心に表示します。折り返します。"
            ' Row 0 keeps wrapping on. Row 1 repeats the same three alignments with NoWrap, so
            ' each pair differs only in wrapping.
            .Cell(0, 0).TextStyle.Alignment = StringAlignmentHV.CenterCenter
            '
            '文字を左中央に表示して、場合によっては、折り返す。
            '
            .Values.ValueString(0, 1) = "文字を左中央に表示します。折り返します。"
            .Cell(0, 1).TextStyle.Alignment = StringAlignmentHV.NearCenter
            '
            '文字を上中央に表示して、場合によっては、折り返す。
            '
            .Values.ValueString(0, 2) = "文字を上中央に表示します。折り返します。"
            .Cell(0, 2).TextStyle.Alignment = StringAlignmentHV.CenterNear
            '
            '文字を中央に表示するが折り返さない。
            '
            .Values.ValueString(1, 0) = "折り返しません。文字を中心に表示します。"
            .Cell(1, 0).TextStyle.Alignment = StringAlignmentHV.CenterCenter
            ' NoWrap keeps the text on one line, so any part that does not fit the width is cut
            ' off instead of moving to a new line.
            .Cell(1, 0).TextStyle.StringFormatFlags = StringFormatFlags.NoWrap
            '
            '文字を中央のやや左に表示するが折り返さない。
            '
            .Values.ValueString(1, 1) = "折り返しません。文字を左中央に表示します。"
            .Cell(1, 1).TextStyle.Alignment = StringAlignmentHV.NearCenter
            .Cell(1, 1).TextStyle.StringFormatFlags = StringFormatFlags.NoWrap
            '
            '文字を上のやや右に表示するが折り返さない。
            '
            .Values.ValueString(1, 2) = "折り返しません。文字を上中央に表示します。"
            .Cell(1, 2).TextStyle.Alignment = StringAlignmentHV.CenterNear
            .Cell(1, 2).TextStyle.StringFormatFlags = StringFormatFlags.NoWrap
            '
            '文字をトリムしてその場合に省略記号を示す。
            '
            .Values.ValueString(2, 0) = "トリムされた文字に省略記号を入れます。" & _
                "折り返します。文字を左上に表示します。" & _
                "トリムされた文字に省略記号を入れます。" & _
                "折り返します。文字を左上に表示します。" & _
                "トリムされた文字に省略記号を入れます。" & _
                "折り返します。文字を左上に表示します。" & _
                "トリムされた文字に省略記号を入れます。" & _
                "折り返します。文字を左上に表示します。"
            .Cell(2, 0).TextStyle.Alignment = StringAlignmentHV.NearCenter
            ' The text is repeated four times so that it overflows even with wrapping at a height
            ' of 60. EllipsisCharacter then ends the visible text with an ellipsis.
            .Cell(2, 0).TextStyle.StringTrimming = StringTrimming.EllipsisCharacter
            '
            '文字をトリムしてその場合に省略記号を示す。
            '
            .Values.ValueString(2, 1) = "トリムされた文字に省略記号を入れます。" & _
                "折り返しません。文字を左上に表示します。" & _
                "トリムされた文字に省略記号を入れます。" & _
                "折り返しません。文字を中心に表示します。"
            .Cell(2, 1).TextStyle.Alignment = StringAlignmentHV.NearCenter
            .Cell(2, 1).TextStyle.StringFormatFlags = StringFormatFlags.NoWrap
            ' Combined with NoWrap, the ellipsis is applied to a single line, not to the last
            ' wrapped line.
            .Cell(2, 1).TextStyle.StringTrimming = StringTrimming.EllipsisCharacter
            '
            '文字を中央部分をトリムしてその場合に省略記号を示す。
            '
            .Values.ValueString(2, 2) = "中央部分をトリムし省略記号を入れます。"
            .Cell(2, 2).TextStyle.StringFormatFlags = StringFormatFlags.NoWrap
            ' EllipsisPath keeps the start and end of the text and puts the ellipsis in the
            ' middle. No alignment is set here, so the control's default applies.
            .Cell(2, 2).TextStyle.StringTrimming = StringTrimming.EllipsisPath
            '
            '強調字体にする。
            '
            .Values.ValueString(3, 0) = "強調字体にします。"
            .Cell(3, 0).TextStyle.FontStyle = FontStyle.Bold
            '
            '斜体にする。
            '
            .Values.ValueString(3, 1) = "斜体にします。"
            .Cell(3, 1).TextStyle.FontStyle = FontStyle.Italic
            '
            'アンダーライン
            '
            .Values.ValueString(3, 2) = "アンダーラインを入れます。"
            .Cell(3, 2).TextStyle.FontStyle = FontStyle.Underline
            '
            '10ポイント
            '
            .Values.ValueString(4, 0) = "10ポイント。"
            .Cell(4, 0).TextStyle.FontSize = 10
            '
            '16ポイント
            '
            .Values.ValueString(4, 1) = "16ポイント。"
            .Cell(4, 1).TextStyle.FontSize = 16
            '
            '32ポイント
            '
            .Values.ValueString(4, 2) = "32ポイント。"
            .Cell(4, 2).TextStyle.FontSize = 32
            '
            '文字表示にフォント名を反映
            '
            .Values.ValueString(5, 0) = "ＭＳ Ｐ明朝"
            .Cell(5, 0).TextStyle.FontName = "ＭＳ Ｐ明朝"
            .Values.ValueString(5, 1) = "ＭＳ ゴシック"
            .Cell(5, 1).TextStyle.FontName = "ＭＳ ゴシック"
            .Values.ValueString(5, 2) = "Times New Roman"
            .Cell(5, 2).TextStyle.FontName = "Times New Roman"
            '
            '文字表示に書式を反映
            '
            .Values.ValueString(6, 0) = "1234567890"
            ' These are .NET format strings. If the control formats the text as a number, "#,000"
            ' gives 1,234,567,890, "c" gives a currency value, and the pattern on the last cell
            ' gives (123) 456 - 7890.
            .Cell(6, 0).TextStyle.FormatString = "#,000"
            .Values.ValueString(6, 1) = "1234567890"
            .Cell(6, 1).TextStyle.FormatString = "c"
            .Values.ValueString(6, 2) = "1234567890"
            .Cell(6, 2).TextStyle.FormatString = "(###) ### - ####"
            '
            '日付を表示
            '
            .Values.Value(7, 0) = Now
            .Cell(7, 0).TextStyle.FormatString = "d"
            .Values.Value(7, 1) = Now
            .Cell(7, 1).TextStyle.FormatString = "D"
            .Values.Value(7, 2) = Now
            .Cell(7, 2).TextStyle.FormatString = "yyyy gg"
            '
            'キャンバス描画実行
            '
            .Draw()

        End With

    End Sub

    Private Sub ButtonClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonClose.Click
        ' Closing raises FormClosed, which shows sample02 and hides this form.
        Me.Close()
    End Sub


    Private Sub Me_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        'フォームサイズ変更
        With RaltaLia1
            ' The grid keeps fixed margins, 290 narrower and 60 shorter than the form. It is
            ' redrawn at the new size.
            .Width = Me.Width - 290
            .Height = Me.Height - 60
            .Draw()
        End With
    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        LinkLabel1.LinkVisited = True
        ' LinkVisited is set first so the link shows as visited. Process.Start then opens the
        ' address through the shell.
        System.Diagnostics.Process.Start(SampleCommon.LinkAddress())
    End Sub
End Class
