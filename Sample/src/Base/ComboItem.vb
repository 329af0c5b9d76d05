' Pairs a display string with an integer value; the constructor sets both together, and each stays
' readable and writable afterwards through its own property backed by a private field.
Namespace Base
Friend Class ComboItem

    Public Sub New(ByVal Text As String, ByVal Data As Integer)

        TextA = Text
        DataA = Data

    End Sub

    Private TextA As String
    Public Property Text() As String
        Get
            Return TextA
        End Get
        Set(ByVal Value As String)
            TextA = Value
        End Set
    End Property

    Private DataA As Integer
    Public Property Data() As Integer
        Get
            Return DataA
        End Get
        Set(ByVal Value As Integer)
            DataA = Value
        End Set
    End Property

End Class

End Namespace
