''' <summary>
''' Application exception whose three constructors pass nothing, a message, or a message and inner
''' cause to ApplicationException.
''' </summary>
Public Class ArgumentException
    Inherits System.ApplicationException

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub

    Public Sub New(ByVal message As String, ByVal inner As Exception)
        MyBase.New(message, inner)
    End Sub
End Class
