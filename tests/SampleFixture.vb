Imports System.Reflection
Imports Sample.My

''' <summary>
''' Drives the program's own forms as a user does: the default instances that the forms open, the
''' menu's double-click, and mouse messages at a place in a grid.
''' </summary>
Module SampleFixture
    ReadOnly Property Forms As MyProject.MyForms
        Get
            Return MyProject.Forms
        End Get
    End Property

    Function SampleForm(ByVal n As Integer) As Form
        Dim name As String = If(n = 10, "Sample10", "sample" & n.ToString("00"))
        Return CType(GetType(MyProject.MyForms).GetProperty(name).GetValue(Forms), Form)
    End Function

    ''' <summary>
    ''' Double-clicks row n of the menu, as sample02's grid reports it: on the focused row.
    ''' </summary>
    Sub DoubleClickMenuRow(ByVal n As Integer)
        Forms.sample02.Show()
        Forms.sample02.RaltaLia1.Focusing.SetFocus(n, 0)
        Raise(Forms.sample02.RaltaLia1, "OnDoubleClick", EventArgs.Empty)
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Calls a control's own On... method, which raises the event the grid handles.
    ''' </summary>
    Sub Raise(ByVal c As Control, ByVal method As String, ByVal e As EventArgs)
        GetType(Control).GetMethod(method, BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, {e.GetType}, Nothing).Invoke(c, {e})
    End Sub
End Module
