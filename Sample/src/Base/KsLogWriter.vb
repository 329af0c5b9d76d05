' Buffers new log lines in memory, and on Write rewrites the file with the newest existing lines
' followed by the buffered ones, trimmed toward the line limit given at construction. Write reads
' the current file first and does not empty the buffer, so ClearNewLog must run between writes if
' each line should appear only once.
Imports System.IO

Namespace Base
Friend Class KsLogWriter

    Private FileNameA As String, MaxLinesA As Integer
    Private ArrayNewLog(-1) As String, ArrayLogFile(-1) As String

    Friend ReadOnly Property FileName() As String
        Get
            Return FileNameA
        End Get
    End Property

    Friend ReadOnly Property MaxLines() As Integer
        Get
            Return MaxLinesA
        End Get
    End Property

    Friend ReadOnly Property NewLogLines() As Integer
        Get
            Return ArrayNewLog.GetUpperBound(0) + 1
        End Get
    End Property

    Friend Sub ClearNewLog()
        ReDim ArrayNewLog(-1)
    End Sub

    Friend Sub AddNewLog(ByVal value As String)
        ' ReDim to the current count adds one slot, because the upper bound becomes the old count;
        ' the new count minus one then indexes that slot.
        ReDim Preserve ArrayNewLog(NewLogLines)
        ArrayNewLog(NewLogLines - 1) = value
    End Sub

    Private Sub ReadLogFile()
        ReDim ArrayLogFile(-1)
        Dim Sw As StreamReader

        Try
            Sw = My.Computer.FileSystem.OpenTextFileReader(FileNameA)
        Catch ex As Exception
            ' A missing or unreadable file leaves the array empty, so Write treats the log as new.
            Return
        End Try

        Do Until Sw.EndOfStream
            ReDim Preserve ArrayLogFile(ArrayLogFile.GetUpperBound(0) + 1)
            ArrayLogFile(ArrayLogFile.GetUpperBound(0)) = Sw.ReadLine
        Loop
        Sw.Close()
        Sw.Dispose()
    End Sub

    Friend Sub Write()

        ReadLogFile()

        Dim LogLines As Integer = ArrayLogFile.GetUpperBound(0) + 1
        Dim StartNum, i As Integer

        StartNum = LogLines + NewLogLines - MaxLinesA
        If StartNum < 0 Then StartNum = 0

        With My.Computer.FileSystem.OpenTextFileWriter(FileNameA, False)
            If LogLines > 0 Then
                For i = StartNum To LogLines - 1
                    .WriteLine(ArrayLogFile(i))
                Next
            End If
            If NewLogLines > 0 Then
                For i = 0 To NewLogLines - 1
                    .WriteLine(ArrayNewLog(i))
                Next
            End If
            .Close()
            .Dispose()
        End With

    End Sub

    Sub New(ByVal filename As String, ByVal maxLines As Integer)
        FileNameA = filename
        MaxLinesA = maxLines
    End Sub

End Class

End Namespace
