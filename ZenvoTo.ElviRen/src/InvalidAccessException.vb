''' <summary>
''' Indicates an invalid access.
''' </summary>
Public Class InvalidAccessException
    Inherits ApplicationException


    ''' <summary>
    ''' Creates a new <see cref="InvalidAccessException"/> instance.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Creates a new <see cref="InvalidAccessException"/> instance.
    ''' </summary>
    ''' <param name="message">the error message.</param>
    Public Sub New(ByVal message As String)
        ' The message is stored by ApplicationException and is returned through its Message
        ' property.
        MyBase.New(message)

    End Sub

    ''' <summary>
    ''' Creates a new <see cref="InvalidAccessException"/> instance.
    ''' </summary>
    ''' <param name="message">the error message.</param>
    ''' <param name="inner">the inner exception.</param>
    Public Sub New(ByVal message As String, ByVal inner As Exception)
        ' The inner exception stays reachable through InnerException, so the failure that caused
        ' this one is not lost.
        MyBase.New(message, inner)

    End Sub

End Class
