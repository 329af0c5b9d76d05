''' <summary>
''' ApplicationException subclass whose constructors pass nothing, a message, or a message plus
''' inner exception to its base.
''' </summary>
Public Class NoObjectException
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
