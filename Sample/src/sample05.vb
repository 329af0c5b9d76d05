'*********************************************************************
' RaltaLia Ver3 サンプル
' コントロールの操作
'*********************************************************************

Imports System.Text
Imports ZenvoTo.RaltaLia
Imports Sample.Base

''' <summary>
''' Runs a demo form where two drop-down lists set how the grid RaltaLia1 focuses cells under the
''' mouse and how clicks on its fixed rows and columns select. Load fills both lists, picks their
''' first entries and gives the grid the matching defaults, a shape with 2 fixed rows and 1 fixed
''' column, then draws it. Each list's change handler maps the chosen text to the enum member of the
''' same name. Resize keeps the grid fitted to the form, and closing the form brings sample02 back.
''' </summary>
Public Class sample05

    ''' <summary>
    ''' Handles every close path, ButtonClose or the window's own close box, by showing sample02
    ''' again.
    ''' </summary>
    Private Sub sample05_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        sample02.Show()
        Me.Hide()

    End Sub

    Private Sub sample05_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim sb As New StringBuilder()

        LinkLabel1.Text = LinkAddress()

        '---------------------------------------------------------
        '	フォームタイトル、アイコン等
        '---------------------------------------------------------
        Me.Icon = New System.Drawing.Icon(My.Application.Info.DirectoryPath & "\RaltaLiaIcon.ico")
        ' Setting the size raises Resize, which refits the grid to these dimensions.
        Me.Height = 684
        Me.Width = 912

        ' Centering takes the height and width just set, so it must come after them.
        Me.Top = KsFormOperation.TopForCenter(Me.Height)
        Me.Left = KsFormOperation.LeftForCenter(Me.Width)

        Me.Text = Me.Name & " - RaltaLia コントロール"

        Label2.Text = "Focusing.FocusingMethod"
        Label3.Text = "Focusing.SelectionMethod"

        ' DropDownList lets the text be only one of the added items, so the change handler's
        ' Select Case meets one of its labels.
        ComboBox1.DropDownStyle = ComboBoxStyle.DropDownList
        ComboBox1.Items.Add("None") 'フォーカスなし（デフォルト）

        ComboBox1.Items.Add("ByAlone") '単独セルのフォーカス

        ComboBox1.Items.Add("ByRange") '範囲選択のフォーカス


        '固定行(列)がある場合設定可能
        ComboBox1.Items.Add("ByRow") '行のフォーカス
        ComboBox1.Items.Add("ByCol") '列のフォーカス
        ComboBox1.Items.Add("ByRowAlone") '行及び単独セルのフォーカス
        ComboBox1.Items.Add("ByColAlone") '列及び単独セルのフォーカス

        ' Setting the index raises SelectedIndexChanged, which already sets FocusingMethod to None
        ' before the With block repeats it.
        ComboBox1.SelectedIndex = 0

        ComboBox2.DropDownStyle = ComboBoxStyle.DropDownList

        ComboBox2.Items.Add("NotUse") '固定行(列)による非選択（デフォルト）
        ComboBox2.Items.Add("ByRowByColumn") '行及び列全体の選択
        ComboBox2.Items.Add("WithSelectAll") 'ドラッグでの全体の選択

        ComboBox2.SelectedIndex = 0


        sb.AppendLine("フォーカスの操作")
        sb.AppendLine("")
        sb.AppendLine("マウス操作でのフォーカスを設定は、Focusing.FocusingMethods のコンボボックス")
        sb.AppendLine("")
        sb.AppendLine("固定行(列)をクリックしてのフォーカスを設定は、Focusing.SelectionMethod のコンボボックス")
        sb.AppendLine("")
        sb.AppendLine("で、プロパティーを変えて、お試し下さい。")
        sb.AppendLine("")
        sb.AppendLine("このフォームでは、")
        sb.AppendLine(FewSpace() & "セルの背景色")
        sb.AppendLine(FewSpace() & "セルの背景色のグラディエーション")
        sb.AppendLine(FewSpace() & "Focusing.FocusingMethods")
        sb.AppendLine(FewSpace() & "Focusing.SelectionMethod")

        sb.AppendLine("等の設定が、行われています。")

        Label1.Text = sb.ToString

        Label4.Text = "上記設定後、セル選択してください。"

        With Me.RaltaLia1
            ' These match the lists' first entries, so the lists and the grid agree at start.
            .Focusing.FocusingMethod = FocusingMethods.None
            .Focusing.SelectionMethod = SelectionMethods.NotUse

            .Rows = 16
            .Cols = 6
            .FixedRows = 2
            .FixedCols = 1

            ' Shape is set before Draw so the first paint uses it.
            .Draw()
        End With

    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged

        ' Case labels must equal the strings added in Load, or no case runs and the grid keeps its
        ' previous setting.
        Dim operators As String = ComboBox1.Text

        Select Case operators

            Case "None" 'フォーカスなし（デフォルト）

                RaltaLia1.Focusing.FocusingMethod = FocusingMethods.None

            Case "ByAlone" '単独セルのフォーカス

                RaltaLia1.Focusing.FocusingMethod = FocusingMethods.ByAlone

            Case "ByRange" '範囲選択のフォーカス

                RaltaLia1.Focusing.FocusingMethod = FocusingMethods.ByRange

            Case "ByRow" '行のフォーカス

                RaltaLia1.Focusing.FocusingMethod = FocusingMethods.ByRow

            Case "ByCol" '列のフォーカス

                RaltaLia1.Focusing.FocusingMethod = FocusingMethods.ByCol

            Case "ByRowAlone" '行及び単独セルのフォーカス

                RaltaLia1.Focusing.FocusingMethod = FocusingMethods.ByRowAlone

            Case "ByColAlone" '列及び単独セルのフォーカス

                RaltaLia1.Focusing.FocusingMethod = FocusingMethods.ByColAlone

        End Select

    End Sub

    Private Sub ComboBox2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox2.SelectedIndexChanged

        ' Same mapping as for ComboBox1, here for SelectionMethod.
        Dim operators As String = ComboBox2.Text

        Select Case operators

            Case "NotUse" '固定行(列)による非選択（デフォルト）

                RaltaLia1.Focusing.SelectionMethod = SelectionMethods.NotUse

            Case "ByRowByColumn" '行及び列全体の選択

                RaltaLia1.Focusing.SelectionMethod = SelectionMethods.ByRowByColumn

            Case "WithSelectAll" 'ドラッグでの全体の選択

                RaltaLia1.Focusing.SelectionMethod = SelectionMethods.WithSelectAll

        End Select

    End Sub

    Private Sub Me_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize

        With RaltaLia1
            ' At the start size 912 by 684 the grid becomes 622 wide (912 − 230 − 60) and 624
            ' high.
            .Width = Me.Width - (115 * 2) - 60
            .Height = Me.Height - 60

            .Draw()
        End With

    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked

        ' Opens the same LinkAddress() value the label shows, through the system's default
        ' handler.
        LinkLabel1.LinkVisited = True
        System.Diagnostics.Process.Start(LinkAddress())

    End Sub

    Private Sub ButtonClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonClose.Click

        ' Closing raises FormClosed, which shows sample02.
        Me.Close()

    End Sub
End Class
