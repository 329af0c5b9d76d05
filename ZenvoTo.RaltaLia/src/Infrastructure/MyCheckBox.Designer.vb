Namespace Infrastructure
Friend Class MyCheckBox
    Inherits System.Windows.Forms.CheckBox

    Protected Overrides Function IsInputKey(ByVal keyData As Keys) As Boolean
        Select Case keyData
            Case Keys.Up, Keys.Down, Keys.Left, Keys.Right
                Return True
        End Select

        Select Case keyData
            Case Keys.Up Or Keys.Shift, Keys.Down Or Keys.Shift, Keys.Left Or Keys.Shift, Keys.Right Or Keys.Shift
                Return True
        End Select

        Return False
    End Function

    Friend Sub New(ByVal Name As String)
        Me.Name = Name
    End Sub
End Class
End Namespace
