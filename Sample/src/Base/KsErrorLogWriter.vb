' Appends exception details to a text file named at construction and can later trim that file to
' its newest lines. Write keeps the last exception it logged, readable through ex, and then
' appends it. Arrangement rewrites the file so that only its tail remains.
Imports System.IO

Namespace Base
Friend Class KsErrorLogWriter

    Private FileNameA As String
    Private e As Exception

    Friend ReadOnly Property ex() As Exception
        Get
            Return e
        End Get
    End Property

    Friend Sub Write(ByVal ex As Exception)
        e = ex
        Dim errStr As String
        errStr = ex.ToString
        ' Each entry is the full exception text followed by its Source on a new line, and it is
        ' added to the end because the writer opens in append mode.
        errStr &= vbCrLf & ex.Source

        With My.Computer.FileSystem.OpenTextFileWriter(FileNameA, True)
            .WriteLine(errStr)
            .Close()
            .Dispose()
        End With
    End Sub

    Friend ReadOnly Property FileName() As String
        Get
            Return FileNameA
        End Get
    End Property

    ''' <summary>
    ''' Reads every line into an array, then, if the file has more than lineNumber lines, overwrites
    ''' it with only the last lineNumber of them; e.g. 10 lines with lineNumber 3 keeps indices 7 to
    ''' 9. A file that cannot be opened is left untouched.
    ''' </summary>
    Friend Sub Arrangement(ByVal lineNumber As Integer)
        Dim LogArray(-1) As String

        Dim Sr As StreamReader
        Try
            Sr = My.Computer.FileSystem.OpenTextFileReader(FileNameA)
        Catch ex As Exception
            Return
        End Try
        Do Until Sr.EndOfStream
            ReDim Preserve LogArray(LogArray.GetUpperBound(0) + 1)
            LogArray(LogArray.GetUpperBound(0)) = Sr.ReadLine
        Loop
        Sr.Close()
        Sr.Dispose()
        If LogArray.GetUpperBound(0) < lineNumber Then Exit Sub

        Dim i As Integer

        With My.Computer.FileSystem.OpenTextFileWriter(FileNameA, False)
            For i = LogArray.GetUpperBound(0) - lineNumber + 1 To LogArray.GetUpperBound(0)
                .WriteLine(LogArray(i))
            Next
            .Close()
            .Dispose()
        End With
    End Sub

    Sub New(ByVal filename As String)
        FileNameA = filename
    End Sub

End Class

End Namespace
