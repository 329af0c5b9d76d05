' Stand-in for the Access provider behind System.Data.OleDb, which Mono does not implement.
' It holds only the members that samples 06, 08, 09 and 12 call. The data file (Sample1.mdb) is
' plain text: a [table] line, a line of comma-separated column names, then one line per row.
' A value that reads as a number is a Double, any other value a String.
Imports System.Globalization
Imports System.IO
Imports System.Linq
Imports System.Text.RegularExpressions

Namespace System.Data.OleDb

    Public Class OleDbConnection

        Private dataFile As String

        ''' <summary>Provider=...;Data Source=... with each value optionally in double quotes.</summary>
        Public Property ConnectionString As String

        ''' <summary>Finds the Data Source file; a "\" in its path is taken as this system's separator.</summary>
        Public Sub Open()
            ' Only Data Source is read and Provider is ignored, so a string with no provider opens
            ' here, whereas the real OleDbConnection throws ArgumentException for it; a file that
            ' is not there gives FileNotFoundException, where the real provider raises an
            ' OleDbException.
            Dim path As String = Nothing
            For Each part As String In ConnectionString.Split(";"c)
                Dim eq As Integer = part.IndexOf("="c)
                If eq > 0 AndAlso String.Equals(part.Substring(0, eq).Trim(), "Data Source", StringComparison.OrdinalIgnoreCase) Then
                    path = part.Substring(eq + 1).Trim().Trim(""""c).Replace("\"c, IO.Path.DirectorySeparatorChar)
                End If
            Next
            If path Is Nothing OrElse Not File.Exists(path) Then
                Throw New FileNotFoundException("Could not find file '" & path & "'.", path)
            End If
            dataFile = path
        End Sub

        Public Function CreateCommand() As OleDbCommand
            Return New OleDbCommand(Me)
        End Function

        Public Sub Close()
            dataFile = Nothing
        End Sub

        Public Sub Dispose()
            Close()
        End Sub

        ''' <summary>Reads one table of the data file: its column names and its rows.</summary>
        Friend Function ReadTable(ByVal table As String, ByRef columns As String()) As List(Of Object())
            Dim rows As List(Of Object()) = Nothing
            Dim lines As String() = File.ReadAllLines(dataFile)
            For i As Integer = 0 To lines.Length - 1
                Dim line As String = lines(i).Trim()
                If line.StartsWith("[") Then
                    If rows IsNot Nothing Then Exit For
                    If String.Equals(line.Trim("["c, "]"c), table, StringComparison.OrdinalIgnoreCase) Then
                        i += 1
                        columns = lines(i).Split(","c).Select(Function(c) c.Trim()).ToArray()
                        rows = New List(Of Object())
                    End If
                ElseIf rows IsNot Nothing AndAlso line <> "" Then
                    rows.Add(line.Split(","c).Select(AddressOf ToValue).ToArray())
                End If
            Next
            ' The real provider reports an unknown table, and an unknown column as well, as an
            ' OleDbException rather than an InvalidOperationException.
            If rows Is Nothing Then
                Throw New InvalidOperationException("Cannot find the input table '" & table & "'.")
            End If
            Return rows
        End Function

        Private Shared Function ToValue(ByVal text As String) As Object
            Dim d As Double
            text = text.Trim()
            If Double.TryParse(text, NumberStyles.Float, CultureInfo.InvariantCulture, d) Then Return d
            Return text
        End Function
    End Class

    Public Class OleDbCommand

        Private ReadOnly connection As OleDbConnection

        Public Property CommandText As String

        Friend Sub New(ByVal connection As OleDbConnection)
            Me.connection = connection
        End Sub

        ''' <summary>Runs "select list|* from table [order by column [asc|desc]]".</summary>
        Public Function ExecuteReader() As OleDbDataReader
            ' Only this one select form is parsed and anything else throws, while the real command
            ' passes the whole statement to the provider.
            Dim m As Match = Regex.Match(CommandText,
                "^\s*select\s+(.+?)\s+from\s+(\w+)(?:\s+order\s+by\s+(\w+)(?:\s+(asc|desc))?)?\s*$",
                RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            If Not m.Success Then
                Throw New InvalidOperationException("Syntax error in SQL statement: " & CommandText)
            End If

            Dim tableColumns As String() = Nothing
            Dim rows As List(Of Object()) = connection.ReadTable(m.Groups(2).Value, tableColumns)

            If m.Groups(3).Success Then
                Dim key As Integer = ColumnIndex(tableColumns, m.Groups(3).Value)
                If String.Equals(m.Groups(4).Value, "desc", StringComparison.OrdinalIgnoreCase) Then
                    rows = rows.OrderByDescending(Function(r) r(key), Comparer(Of Object).Default).ToList()
                Else
                    rows = rows.OrderBy(Function(r) r(key), Comparer(Of Object).Default).ToList()
                End If
            End If

            Dim names As String() = tableColumns
            If m.Groups(1).Value.Trim() <> "*" Then
                names = m.Groups(1).Value.Split(","c).Select(Function(c) c.Trim()).ToArray()
            End If
            Dim picks As Integer() = names.Select(Function(c) ColumnIndex(tableColumns, c)).ToArray()
            Dim result As List(Of Object()) = rows.Select(Function(r) picks.Select(Function(p) r(p)).ToArray()).ToList()
            Return New OleDbDataReader(names, result)
        End Function

        Private Shared Function ColumnIndex(ByVal columns As String(), ByVal name As String) As Integer
            For i As Integer = 0 To columns.Length - 1
                If String.Equals(columns(i), name, StringComparison.OrdinalIgnoreCase) Then Return i
            Next
            Throw New InvalidOperationException("Unknown column '" & name & "'.")
        End Function

        Public Sub Dispose()
        End Sub
    End Class

    Public Class OleDbDataReader

        Private ReadOnly names As String()
        Private ReadOnly rows As List(Of Object())
        Private current As Integer = -1

        Friend Sub New(ByVal names As String(), ByVal rows As List(Of Object()))
            Me.names = names
            Me.rows = rows
        End Sub

        Public Function Read() As Boolean
            current += 1
            Return current < rows.Count
        End Function

        ''' <summary>The field of the current row by column name: a Double or a String.</summary>
        Default Public ReadOnly Property Item(ByVal name As String) As Object
            Get
                For i As Integer = 0 To names.Length - 1
                    If String.Equals(names(i), name, StringComparison.OrdinalIgnoreCase) Then Return rows(current)(i)
                Next
                Throw New IndexOutOfRangeException(name)
            End Get
        End Property

        Public Function GetDouble(ByVal ordinal As Integer) As Double
            Return DirectCast(rows(current)(ordinal), Double)
        End Function

        Public Sub Close()
        End Sub
    End Class

End Namespace
