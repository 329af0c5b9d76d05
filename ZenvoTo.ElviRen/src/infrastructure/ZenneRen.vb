Namespace infrastructure
''' <summary>
''' Operates strings and arrays of strings.
''' </summary>
Friend Class ZenneRen

    ''' <summary>
    ''' Returns an array of String values containing those between the specified
    ''' delimiters which are contained in the input string.
    ''' </summary>
    ''' <param name="parameter">the String to search.</param>
    ''' <param name="separator">the String that delimits the search.</param>
    ''' <returns>The array of Strings between delimiters.</returns>
    Friend Shared Function GetElement(ByVal parameter As String, ByVal separator As String) As String()

        Dim Temp2() As String
        Dim Count As Integer = 0
        Dim StartSearch As Integer = 0
        Dim SeparatorLength As Integer = 0
        Dim SeekedPosition As Integer = 0

        ' Nothing compares equal to "" in Visual Basic, so null or empty input yields one empty
        ' element.
        If parameter = "" Then
            ReDim Temp2(0)
            Temp2(0) = ""
            Return Temp2
        End If

        If separator = "" Then
            ReDim Temp2(0)
            Temp2(0) = parameter
            Return Temp2
        End If
        SeparatorLength = separator.Length
        Do
            SeekedPosition = parameter.IndexOf(separator, StartSearch)
            If SeekedPosition = -1 Then
                Try
                    ReDim Preserve Temp2(Temp2.GetUpperBound(0) + 1)
                Catch ex As Exception
                    ReDim Temp2(0)
                End Try
                ' The text after the last separator is always added, so "a,b," gives "a", "b" and
                ' "".
                Temp2(Temp2.GetUpperBound(0)) = parameter.Substring(StartSearch)
                Exit Do
            End If
            ' On the first pass Temp2 is still Nothing, so GetUpperBound throws and the catch
            ' starts a one-element array; later passes grow it by one.
            Try
                ReDim Preserve Temp2(Temp2.GetUpperBound(0) + 1)
            Catch ex As Exception
                ReDim Temp2(0)
            End Try
            Temp2(Temp2.GetUpperBound(0)) = parameter.Substring(StartSearch, SeekedPosition - StartSearch)

            ' Skip the whole separator, so a multi-character separator is never matched again.
            StartSearch = SeekedPosition + SeparatorLength
            Count = Count + 1
        Loop
        Return Temp2
    End Function

    ''' <summary>
    ''' Returns the String value at the specified position in the given list, where
    ''' elements are separated by the specified separator.
    ''' </summary>
    ''' <param name="parameter">the String to search.</param>
    ''' <param name="separator">the String that delimits the search.</param>
    ''' <param name="index">the position of the String to return.</param>
    ''' <returns>The String value at the specified position in the list.</returns>
    Friend Shared Function GetElement(ByVal parameter As String, ByVal separator As String, ByVal index As Integer) As String

        Dim Count As Integer = 0
        Dim StartSearch As Integer = 0
        Dim SeparatorLength As Integer = 0
        Dim SeekedPosition As Integer = 0

        If parameter = "" Or index < 0 Then
            Return ""
        End If

        If separator = "" Then
            Return parameter
        End If
        SeparatorLength = separator.Length
        Do
            SeekedPosition = parameter.IndexOf(separator, StartSearch)
            If SeekedPosition = -1 Then
                Exit Do
            End If
            ' Stop with SeekedPosition marking the end of the requested element.
            If Count = index Then
                Exit Do
            End If
            StartSearch = SeekedPosition + SeparatorLength
            Count = Count + 1
        Loop
        ' Running out of separators first means the position lies past the last element: "a,b,c"
        ' with index 5 returns "".
        If Count < index Then
            Return ""
        End If
        ' No separator follows, so the element runs to the end: index 2 of "a,b,c" gives "c".
        If SeekedPosition = -1 Then
            Return parameter.Substring(StartSearch)
        End If
        Return parameter.Substring(StartSearch, SeekedPosition - StartSearch)
    End Function

End Class

End Namespace
