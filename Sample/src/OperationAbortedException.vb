''' <summary>
''' 処理中断例外
''' </summary>
Public Class OperationAbortedException
    Inherits System.ApplicationException

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub

    ''' <summary>
    ''' Keeps the triggering exception as InnerException, so the underlying cause is still available
    ''' when this exception is caught.
    ''' </summary>
    Public Sub New(ByVal message As String, ByVal inner As Exception)
        MyBase.New(message, inner)
    End Sub
End Class
