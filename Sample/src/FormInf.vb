''' <summary>
''' On load, the form sets its top and left from KsFormOperation results for its own height and
''' width, and it brings itself to the front whenever activated.
''' </summary>
Public Class FormInf

    Private Sub FormInf_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        Me.BringToFront()
    End Sub

    Private Sub FormInf_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Top = Global.Sample.Base.KsFormOperation.TopForCenter(Me.Height)
        Me.Left = Global.Sample.Base.KsFormOperation.LeftForCenter(Me.Width)
    End Sub
End Class
