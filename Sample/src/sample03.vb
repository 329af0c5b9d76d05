' Shows a RaltaLia grid filled with every System.Drawing.KnownColor and lets three buttons switch
' how all cells are drawn. Load sizes and centres the form, writes the explanatory label, then
' calls ListKnownColors to lay out the colour table. Each button and the Resize handler change a
' grid property and then call Draw. Closing the form brings sample02 back instead of leaving the
' user with no window.
Imports Sample.Base.KsFormOperation
Imports ZenvoTo.RaltaLia

Public Class sample03

    ''' <summary>
    ''' Runs after the form has closed; it shows the default sample02 instance so the user returns
    ''' to that form.
    ''' </summary>
    Private Sub sample03_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        sample02.Show()
        Me.Hide()
    End Sub

    Private Sub sample03_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim s As New System.Text.StringBuilder

        LinkLabel1.Text = SampleCommon.LinkAddress()
        Me.Icon = New System.Drawing.Icon(My.Application.Info.DirectoryPath + "\RaltaLiaIcon.ico")
        ' Changing Height and Width here raises Resize, so the grid is resized and drawn before
        ' its rows and columns are set up below.
        Me.Height = 684
        Me.Width = 912
        ' Top and Left are taken from the final size, so they must be set after Height and Width.
        Me.Top = TopForCenter(Me.Height)
        Me.Left = LeftForCenter(Me.Width)
        Me.Text = Me.Name + " - RaltaLia コントロール"

        s.AppendLine("セルの表示方法")
        s.AppendLine("")
        s.AppendLine("下のボタンを押すことにより、セルの表示方法が、変わります。。")
        s.AppendLine("特に、色つきのセルにご注目下さい。")
        s.AppendLine("")
        s.AppendLine("DefaultCellは、設定の無いセルの初期プロパティーを設定します。")
        s.AppendLine("")
        s.AppendLine("このフォームでは、")
        s.AppendLine(SampleCommon.FewSpace() + "DefaultCell")
        s.AppendLine(SampleCommon.FewSpace() + "セルの表示方法")
        s.AppendLine("等の設定が、行われています。")
        Label1.Text = s.ToString

        Button1.Text = "Flat"
        Button2.Text = "Rise"
        Button3.Text = "Sunken"

        ' Called last so the grid is filled only after the form and its text are ready.
        Call ListKnownColors()
    End Sub

    ''' <summary>
    ''' Each of the three buttons only changes DefaultCell.Appearance, which affects cells without
    ''' their own setting, and then redraws.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        With RaltaLia1
            .DefaultCell.Appearance = CellFrameAppearance.Flat
            .Draw()
        End With
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        With RaltaLia1
            .DefaultCell.Appearance = CellFrameAppearance.Rise
            .Draw()
        End With
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        With RaltaLia1
            .DefaultCell.Appearance = CellFrameAppearance.Sunken
            .Draw()
        End With
    End Sub

    ''' <summary>
    ''' Lays the KnownColor names out in five column pairs of 35 rows: an even column holds a swatch
    ''' whose BackColor is the named colour, and the next column holds the name.
    ''' </summary>
    Private Sub ListKnownColors()
        Dim colorValues As Array = [Enum].GetValues(GetType(System.Drawing.KnownColor))

        Dim kcList(colorValues.Length - 1) As System.Drawing.KnownColor
        Dim i As Integer

        ' GetValues returns an untyped Array, so it is copied into a typed KnownColor array before
        ' indexing.
        Array.Copy(colorValues, kcList, colorValues.Length)

        With RaltaLia1
            .Rows = 35
            .Cols = 10

            .DefaultCell.Height = 20

            ' Widths alternate 50 for the swatch and 133 for the name, giving 5 × 183 = 915 pixels
            ' in total.
            .Col(0).Width = 50
            .Col(1).Width = 133
            .Col(2).Width = 50
            .Col(3).Width = 133
            .Col(4).Width = 50
            .Col(5).Width = 133
            .Col(6).Width = 50
            .Col(7).Width = 133
            .Col(8).Width = 50
            .Col(9).Width = 133

            For i = 0 To kcList.Length - 1

                ' Select Case takes the first matching Case, so each block of 35 indexes goes to
                ' one column pair; for example i = 40 falls under "< 70" and goes to row 5,
                ' columns 2 and 3.
                Select Case i
                    Case Is < 35
                        .Cell(i, 1).Value = kcList(i).ToString
                        ' Color.FromName is given the enum member's name, so it returns that same
                        ' known colour.
                        .Cell(i, 0).BackColor = System.Drawing.Color.FromName(kcList(i).ToString)
                    Case Is < 70
                        .Cell(i - 35, 3).Value = kcList(i).ToString
                        .Cell(i - 35, 2).BackColor = System.Drawing.Color.FromName(kcList(i).ToString)
                    Case Is < 105
                        .Cell(i - 70, 5).Value = kcList(i).ToString
                        .Cell(i - 70, 4).BackColor = System.Drawing.Color.FromName(kcList(i).ToString)
                    Case Is < 140
                        .Cell(i - 105, 7).Value = kcList(i).ToString
                        .Cell(i - 105, 6).BackColor = System.Drawing.Color.FromName(kcList(i).ToString)

                    ' Every index from 140 up goes to columns 8 and 9 at row i − 140.
                    Case Else
                        .Cell(i - 140, 9).Value = kcList(i).ToString
                        .Cell(i - 140, 8).BackColor = System.Drawing.Color.FromName(kcList(i).ToString)
                End Select
            Next

            .Draw()
        End With
    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        LinkLabel1.LinkVisited = True
        System.Diagnostics.Process.Start(SampleCommon.LinkAddress())
    End Sub

    ''' <summary>
    ''' Keeps the grid 290 pixels narrower and 60 pixels shorter than the form, and redraws it at
    ''' the new size.
    ''' </summary>
    Private Sub Me_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        With RaltaLia1
            .Width = Me.Width - 290
            .Height = Me.Height - 60
            .Draw()
        End With
    End Sub

    Private Sub ButtonClose_Click(sender As Object, e As EventArgs) Handles ButtonClose.Click
        Me.Close()
    End Sub
End Class
