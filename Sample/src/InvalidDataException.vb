''' <summary>
''' Application exception forwarding no arguments, a message, or a message with inner exception to
''' ApplicationException.
''' </summary>
Public Class InvalidDataException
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
