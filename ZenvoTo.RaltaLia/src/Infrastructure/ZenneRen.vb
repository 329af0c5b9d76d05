' Provides helpers for the RaltaLia control: colour conversion through the Windows SHLWAPI HLS
' routines, separator-based string fields, a record-wise quicksort for two-dimensional object
' arrays, and packing of row/column coordinates into Int64 keys. It also covers code-page byte
' conversion, rounding modes and a small infix arithmetic evaluator. The only state is the
' RaltaLia reference passed to the constructor, which supplies localized error text, the shadow
' style, grid sizes, row/column visibility and the index-to-position table. Evaluation runs in two
' stages: CnvRPN turns an infix string into comma-separated reverse Polish tokens, ranking
' operators with IsStrong, and CalcRPN splits those tokens with GetElement and reduces them on a
' stack. ArraySort hands string sorts straight to ArraySortA, but for numeric sorts it first
' separates records whose key is not numeric.
Imports ZenvoTo.RaltaLia.Define
Imports System.Runtime.InteropServices
Imports System.Drawing
Imports System.Text
Imports System.IO

Namespace Infrastructure
    Friend Class ZenneRen

        ''' <summary>
        ''' Owning control, assigned only in the constructor; read for ResMan error strings,
        ''' DrawingA settings, DicGrid sizes and DicVisible flags.
        ''' </summary>
        Private CKG As RaltaLia

        Friend Sub New(ByVal RaltaLiaA As RaltaLia)
            CKG = RaltaLiaA
        End Sub

#Region "Enumeration"
        ''' <summary>
        ''' The rounding behaviour of each member is defined by the Select Case in the two Round
        ''' overloads.
        ''' </summary>
        Friend Enum RoundingMethods As Byte
            Up
            Cut
            Round4Cut5Up
            BankersRounding
        End Enum
#End Region

#Region "Structure"
        ''' <summary>
        ''' Hue, saturation and luminance on the 0..240 scale used by the SHLWAPI routines; a new
        ''' value starts at 0,0,0.
        ''' </summary>
        Friend Structure ColorHLS
            Private hls_H As Short
            Private hls_S As Short
            Private hls_L As Short

            Friend Property H() As Short
                Get
                    Return Me.hls_H
                End Get
                Set(ByVal value As Short)
                    ' Every setter rejects values outside 0..240 with an ArgumentException, so a
                    ' ColorHLS built through its properties can always be passed to ColorHLSToRGB.
                    If value < 0 OrElse 240 < value Then
                        Throw New ArgumentException("Value is out of range.(Range is 0 to 240)")
                    End If
                    Me.hls_H = value
                End Set
            End Property

            Friend Property S() As Short
                Get
                    Return Me.hls_S
                End Get
                Set(ByVal value As Short)
                    If value < 0 OrElse 240 < value Then
                        Throw New ArgumentException("Value is out of range.(Range is 0 to 240)")
                    End If
                    Me.hls_S = value
                End Set
            End Property

            Friend Property L() As Short
                Get
                    Return Me.hls_L
                End Get
                Set(ByVal value As Short)
                    If value < 0 OrElse 240 < value Then
                        Throw New ArgumentException("Value is out of range.(Range is 0 to 240)")
                    End If
                    Me.hls_L = value
                End Set
            End Property
        End Structure

        ''' <summary>
        ''' One precedence entry for IsStrong; a smaller Order binds more tightly.
        ''' </summary>
        Private Structure Operators
            Friend OperatorName As String
            Friend Order As Integer
        End Structure
#End Region

#Region "Methode"
        ''' <summary>
        ''' The native order of the out parameters is hue, luminance, saturation, so callers must
        ''' pass L before S; clrRGB is a COLORREF with red in the low byte.
        ''' </summary>
        <DllImport("SHLWAPI", EntryPoint:="ColorRGBToHLS", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
        Private Shared Sub ColorRGBToHLS( _
              ByVal clrRGB As Integer, _
              ByRef pwHue As Short, _
              ByRef pwLuminance As Short, _
              ByRef pwSaturation As Short _
            )
        End Sub

        ''' <summary>
        ''' Takes luminance before saturation and returns a COLORREF (red in the low byte, blue in
        ''' the third byte).
        ''' </summary>
        <DllImport("SHLWAPI", EntryPoint:="ColorHLSToRGB", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
        Private Shared Function ColorHLSToRGB( _
              ByVal wHue As Short, _
              ByVal wLuminance As Short, _
              ByVal wSaturation As Short _
            ) As Integer
        End Function
#End Region

#Region "Color"
        Friend Function ColorFromHLS(ByVal hls As ColorHLS) As Color
            Dim RGB As Integer
            ' Arguments go in native order H, L, S, not in the field order of ColorHLS.
            RGB = ColorHLSToRGB(hls.H, hls.L, hls.S)
            Return ColorFromIntRGB(RGB)
        End Function

        Friend Function HLSfromColor(ByVal color As Color) As ColorHLS
            Dim RGB As Integer = IntRGBfromColor(color)
            Dim returnVal As ColorHLS = New ColorHLS
            ' Passing properties ByRef makes VB copy the native results back through the setters,
            ' so the 0..240 range check runs on each result.
            ColorRGBToHLS(RGB, returnVal.H, returnVal.L, returnVal.S)
            Return returnVal
        End Function

        Friend Function IntRGBfromColor(ByVal color As Color) As Integer
            ' The VB RGB function builds red + green*256 + blue*65536; for R=10, G=20, B=30 the
            ' result is 1971210. Alpha is dropped.
            Return RGB(CInt(color.R), CInt(color.G), CInt(color.B))
        End Function

        Friend Function ColorFromIntRGB(ByVal IntRGB As Integer) As Color
            Dim R As Double
            Dim G As Double
            Dim B As Double
            ' The low byte of a COLORREF is red, so the value held in B ends up as the red channel
            ' and the value held in R as the blue channel of the returned Color.
            B = (IntRGB And &HFF&)
            ' The mask clears the other bytes, so the division is exact: &H1400 / 256 = 20.
            G = (IntRGB And &HFF00&) / 256
            R = (IntRGB And &HFF0000) / 65536
            If B < 0 Then
                B = 0
            ElseIf B > 255 Then
                B = 255
            End If
            If G < 0 Then
                G = 0
            ElseIf G > 255 Then
                G = 255
            End If
            If R < 0 Then
                R = 0
            ElseIf B > 255 Then
                R = 255
            End If
            ' Alpha is fixed at 255; the first colour argument of FromArgb is red, so the low byte
            ' goes there.
            Return Color.FromArgb(255, CInt(B), CInt(G), CInt(R))
        End Function

        ''' <summary>
        ''' Moves luminance by ratio, from -1 (black) through 0 (unchanged) to 1 (full luminance);
        ''' with a grey shadow style the result is converted to grey.
        ''' </summary>
        Friend Function ColorLightnessChange(ByVal originColor As Color, ByVal ratio As Single) As Color
            Dim NewHLS As ColorHLS = HLSfromColor(originColor)
            Dim NewRGB As Color
            Dim resultValue As Integer

            ' Anything outside -1..1 throws with the localized Err010 text before any colour is
            ' changed.
            If ratio > 1 OrElse ratio < -1 Then
                Throw New ArgumentException(CKG.ResMan.GetString("Err010"))
            End If

            Select Case ratio
                ' A zero ratio returns the input as is, so its alpha and its colour survive even
                ' when the shadow style is grey.
                Case 0
                    Return originColor
                Case Is > 0 ' Bright
                    ' Brightening closes the stated share of the gap to 240: L=120 and ratio 0.5
                    ' give 120 + 60 = 180.
                    NewHLS.L = NewHLS.L + CShort((240 - NewHLS.L) * ratio)
                Case Is < 0 ' Dark
                    ' Darkening removes the stated share of L itself: L=120 and ratio -0.25 give
                    ' 120 - 30 = 90, and ratio -1 always gives 0.
                    NewHLS.L = CShort(NewHLS.L - NewHLS.L * -ratio)
            End Select

            ' The shadow style from DrawingA decides whether the adjusted colour keeps its hue or
            ' is reduced to grey.
            If CKG.DrawingA.ShadowStyle = ShadowStyles.Color Then
                Return Me.ColorFromHLS(NewHLS)
            Else
                NewRGB = Me.ColorFromHLS(NewHLS)
                ' Luma weights 0.3/0.59/0.11; pure red (255,0,0) becomes grey 77 on every channel,
                ' with alpha 255.
                resultValue = CInt(0.3 * NewRGB.R + 0.59 * NewRGB.G + 0.11 * NewRGB.B)
                Return Color.FromArgb(resultValue, resultValue, resultValue)
            End If
        End Function
#End Region

#Region "String"
        ''' <summary>
        ''' Splits parameter at every occurrence of separator and keeps empty fields: "a,,b" gives
        ''' {"a","","b"} and "a," gives {"a",""}. The result always has at least one element.
        ''' </summary>
        Friend Function GetElement(ByVal parameter As String, ByVal separator As String) As String()
            Dim sepLen As Integer = 0
            Dim elementCnt As Integer = 0
            Dim sepPos As Integer = 0
            Dim elementPos As Integer = 0
            Dim elementStr() As String

            ' An empty input yields one empty element, not an empty array, so callers can always
            ' read index 0.
            If parameter = "" Then
                ReDim elementStr(0)
                elementStr(0) = ""
                Return elementStr
            End If

            ' With no separator the whole input is the single element, which also prevents IndexOf
            ' from matching an empty string forever.
            If separator = "" Then
                ReDim elementStr(0)
                elementStr(0) = parameter
                Return elementStr
            End If
            sepLen = separator.Length

            Do
                sepPos = parameter.IndexOf(separator, elementPos)
                If sepPos = -1 Then
                    ' elementStr starts as Nothing, so GetUpperBound throws on the first append
                    ' and the Catch creates the one-element array; later appends grow it by one.
                    Try
                        ReDim Preserve elementStr(elementStr.GetUpperBound(0) + 1)
                    Catch ex As System.Exception
                        ReDim elementStr(0)
                    End Try
                    ' The text after the last separator becomes the final element, even when it is
                    ' empty.
                    elementStr(elementStr.GetUpperBound(0)) = parameter.Substring(elementPos)
                    Exit Do
                End If
                Try
                    ReDim Preserve elementStr(elementStr.GetUpperBound(0) + 1)
                Catch ex As System.Exception
                    ReDim elementStr(0)
                End Try
                elementStr(elementStr.GetUpperBound(0)) = parameter.Substring(elementPos, sepPos - elementPos)
                ' The search resumes after the whole separator, so multi-character separators are
                ' skipped as a unit.
                elementPos = sepPos + sepLen
                elementCnt += 1

            Loop
            Return elementStr
        End Function

        ''' <summary>
        ''' Returns the field at a zero-based index without building an array: for "a,b,c" with ",",
        ''' index 1 gives "b", index 2 gives "c" and index 5 gives "".
        ''' </summary>
        Friend Function GetElement(ByVal parameter As String, ByVal separator As String, ByVal index As Integer) As String
            Dim elementPos As Integer = 0
            Dim sepLen As Integer = 0
            Dim sepPos As Integer = 0
            Dim indexCnt As Integer = 0

            ' An empty input or a negative index gives "", and an empty separator returns the
            ' input as field 0 whatever the index.
            If parameter = "" Or index < 0 Then Return ""
            If separator = "" Then Return parameter

            sepLen = separator.Length

            ' Each pass skips one separator until indexCnt reaches index or no separator is left;
            ' elementPos then marks the start of the wanted field.
            Do
                sepPos = parameter.IndexOf(separator, elementPos)
                If sepPos = -1 Then Exit Do
                If indexCnt = index Then Exit Do
                elementPos = sepPos + sepLen
                indexCnt += 1
            Loop

            ' Fewer separators than index means the field does not exist.
            If indexCnt < index Then Return ""
            ' The last field has no separator after it, so it runs to the end of the string.
            If sepPos = -1 Then Return parameter.Substring(elementPos)
            Return parameter.Substring(elementPos, sepPos - elementPos)
        End Function

        ''' <summary>
        ''' Replaces the field at index and rejoins the fields; an index past the end pads with
        ''' empty fields, so setting index 3 of "a,b" to "x" gives "a,b,,x".
        ''' </summary>
        Friend Function SetElement(ByVal parameter As String, ByVal newElement As Object, ByVal separator As String, ByVal index As Integer) As String
            Dim elementStr() As String
            Dim arrayMaxIndex As Integer

            elementStr = GetElement(parameter, separator)
            Dim i As System.Int32 = 0
            arrayMaxIndex = elementStr.GetUpperBound(0)

            ' Nothing is stored as an empty field so that ToString can be called.
            If newElement Is Nothing Then
                newElement = ""
            End If

            If index <= arrayMaxIndex Then
                elementStr(index) = newElement.ToString
            Else
                ' ReDim Preserve leaves the new middle slots as Nothing, and string concatenation
                ' treats those as "".
                ReDim Preserve elementStr(index)
                elementStr(index) = newElement.ToString
                arrayMaxIndex = index
            End If

            ' Joins all fields with the separator, with no separator before the first field.
            For i = 0 To arrayMaxIndex
                If i = 0 Then
                    parameter = elementStr(i)
                Else
                    parameter = parameter & separator & elementStr(i)
                End If
            Next

            Return parameter
        End Function

        ''' <summary>
        ''' Joins ToString of each element with the separator; an empty array gives "", and every
        ''' element must be non-Nothing.
        ''' </summary>
        Friend Function SetElement(ByVal ArrayElements() As Object, ByVal separator As String) As String
            Dim returnVal As String = ""

            For i As Integer = 0 To ArrayElements.GetUpperBound(0)
                If i = 0 Then
                    returnVal = ArrayElements(i).ToString
                Else
                    returnVal = returnVal & separator & ArrayElements(i).ToString
                End If
            Next

            Return returnVal
        End Function

        Friend Function IsNothingOrBlank(ByVal str As String) As Boolean
            ' VB string equality already treats Nothing as equal to "", so the first test covers
            ' both cases.
            If str = "" OrElse str Is Nothing Then
                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' Quicksort over the second dimension: each column index is one record, and key picks the
        ''' first-dimension slot compared. Whole records are swapped, so their fields stay together;
        ''' lower and upper bound the record range, with -1 meaning the full range.
        ''' </summary>
        Private Sub ArraySortA(ByRef arrayObj(,) As Object, ByVal key As Integer, ByVal order As SortOrder, ByVal sortType As SortType, Optional ByVal lower As Integer = -1, Optional ByVal upper As Integer = -1)
            Dim leftPos As Integer = 0
            Dim rightPos As Integer = 0
            Dim maxIndex As Integer = arrayObj.GetUpperBound(0)
            ' pivot holds a copy of the middle record; exchange is scratch space for swapping one
            ' record.
            Dim pivot(maxIndex) As Object
            Dim exchange(maxIndex) As Object
            Dim i As Integer = 0

            If lower = -1 Then lower = 0
            If upper = -1 Then upper = arrayObj.GetUpperBound(1)
            ' An array with no records has upper bound -1 in the second dimension, so nothing is
            ' sorted.
            If upper = -1 Then Exit Sub

            For i = 0 To maxIndex
                ' The pivot is copied by value, so swaps in the loop below cannot change the value
                ' being compared against.
                pivot(i) = arrayObj(i, (lower + upper) \ 2)
            Next

            leftPos = lower
            rightPos = upper

            Do
                If order = SortOrder.Ascending Then
                    If sortType = SortType.ByNumber Then
                        ' Numeric keys are compared as Double, so fractions keep their order;
                        ' 1.2 sorts before 1.4.
                        While CDbl(arrayObj(key, leftPos)) < CDbl(pivot(key))
                            leftPos = leftPos + 1
                        End While

                        While CDbl(arrayObj(key, rightPos)) > CDbl(pivot(key))
                            rightPos = rightPos - 1
                        End While
                    Else
                        ' String keys use VB's relational operators, so the ordering follows the
                        ' project's Option Compare setting.
                        While CStr(arrayObj(key, leftPos)) < CStr(pivot(key))
                            leftPos = leftPos + 1
                        End While

                        While CStr(arrayObj(key, rightPos)) > CStr(pivot(key))
                            rightPos = rightPos - 1
                        End While
                    End If
                Else
                    ' The descending branches mirror the ascending ones with the comparisons
                    ' reversed.
                    If sortType = SortType.ByNumber Then
                        While CDbl(arrayObj(key, leftPos)) > CDbl(pivot(key))
                            leftPos = leftPos + 1
                        End While

                        While CDbl(arrayObj(key, rightPos)) < CDbl(pivot(key))
                            rightPos = rightPos - 1
                        End While
                    Else
                        While CStr(arrayObj(key, leftPos)) > CStr(pivot(key))
                            leftPos = leftPos + 1
                        End While

                        While CStr(arrayObj(key, rightPos)) < CStr(pivot(key))
                            rightPos = rightPos - 1
                        End While
                    End If
                End If

                ' The scans have crossed or met, so the range is partitioned: records left of
                ' leftPos are not after the pivot and records right of rightPos are not before it.
                If leftPos >= rightPos Then Exit Do
                ' All fields of the two records are swapped so that records are never split.
                For i = 0 To maxIndex
                    exchange(i) = arrayObj(i, leftPos)
                    arrayObj(i, leftPos) = arrayObj(i, rightPos)
                    arrayObj(i, rightPos) = exchange(i)
                Next
                ' Both cursors step past the swapped pair so the next scans cannot stop on the
                ' same records again.
                leftPos = leftPos + 1
                rightPos = rightPos - 1
            Loop

            ' Each side is sorted again only if it still holds at least two records.
            If lower < leftPos - 1 Then ArraySortA(arrayObj, key, order, sortType, lower, leftPos - 1)
            If upper > rightPos + 1 Then ArraySortA(arrayObj, key, order, sortType, rightPos + 1, upper)
        End Sub

        ''' <summary>
        ''' Sorts the records of arrayObj by field key. For ByNumber, records whose key is not
        ''' numeric are sorted as strings and kept apart: after the numbers when ascending, before
        ''' them when descending.
        ''' </summary>
        Friend Sub ArraySort(ByRef arrayObj(,) As Object, ByVal key As Integer, ByVal order As SortOrder, ByVal sortType As SortType, Optional ByVal lower As Integer = -1, Optional ByVal upper As Integer = -1)
            ' The key must name a first-dimension slot; otherwise it throws InvalidAccessException
            ' with the localized Err034 text.
            If key < 0 OrElse key > arrayObj.GetUpperBound(0) Then
                Throw New Define.InvalidAccessException(CKG.ResMan.GetString("Err034"))
            End If
            If sortType = Define.SortType.ByString Then
                ArraySortA(arrayObj, key, order, sortType, lower, upper)
            Else
                If lower = -1 Then lower = 0
                If upper = -1 Then upper = arrayObj.GetUpperBound(1)
                If upper = -1 Then Exit Sub

                Dim maxIndex As Integer = arrayObj.GetUpperBound(0)
                Dim valiantCount As Integer = 0
                Dim elementPos As Integer = 0
                Dim index As Integer = 0
                Dim notNumericCount As Integer = 0
                Dim numericCount As Integer = 0

                ' The first pass only counts records with non-numeric keys, so both partition
                ' arrays can be sized exactly.
                For elementPos = lower To upper
                    If Not IsNumeric(arrayObj(key, elementPos)) Then
                        valiantCount = valiantCount + 1
                    End If
                Next
                ' With no non-numeric records this array has upper bound -1, and ArraySortA
                ' returns at once for it; array3 behaves the same when no key is numeric.
                Dim array2(maxIndex, valiantCount - 1) As Object
                Dim array3(maxIndex, upper - lower - valiantCount) As Object
                ' Copies each record whole into one of the two partitions, keeping its order
                ' within that partition.
                For elementPos = lower To upper
                    If Not IsNumeric(arrayObj(key, elementPos)) Then
                        For index = 0 To maxIndex
                            array2(index, notNumericCount) = arrayObj(index, elementPos)
                        Next
                        notNumericCount = notNumericCount + 1
                    Else
                        For index = 0 To maxIndex
                            array3(index, numericCount) = arrayObj(index, elementPos)
                        Next
                        numericCount = numericCount + 1
                    End If
                Next

                ' Non-numeric keys cannot go through CDbl, so that partition is always compared as
                ' strings.
                ArraySortA(array2, key, order, Define.SortType.ByString)
                ArraySortA(array3, key, order, sortType)

                notNumericCount = 0
                numericCount = 0
                ' The last slot for numeric records: with lower=0, upper=4 and two non-numeric
                ' records, slots 0..2 take numbers and 3..4 take the rest.
                Dim addressBase As Integer = upper - valiantCount

                If order = SortOrder.Ascending Then
                    For elementPos = lower To upper
                        If elementPos <= addressBase Then
                            For index = 0 To maxIndex
                                arrayObj(index, elementPos) = array3(index, numericCount)
                            Next
                            numericCount = numericCount + 1
                        Else
                            For index = 0 To maxIndex
                                arrayObj(index, elementPos) = array2(index, notNumericCount)
                            Next
                            notNumericCount = notNumericCount + 1
                        End If
                    Next
                Else
                    For elementPos = lower To upper
                        ' When descending, the first valiantCount slots of the range take the
                        ' non-numeric records.
                        If elementPos <= lower + valiantCount - 1 Then
                            For index = 0 To maxIndex
                                arrayObj(index, elementPos) = array2(index, notNumericCount)
                            Next
                            notNumericCount = notNumericCount + 1
                        Else
                            For index = 0 To maxIndex
                                arrayObj(index, elementPos) = array3(index, numericCount)
                            Next
                            numericCount = numericCount + 1
                        End If
                    Next
                End If
            End If
        End Sub
#End Region

#Region "Cell"
        ''' <summary>
        ''' Decodes a key built by KeyInt64, setting row and col and returning the kind. Row keys
        ''' report col=-1 and column keys report row=-1.
        ''' </summary>
        Friend Function FromKeyInt64(ByVal key As Long, ByRef row As Integer, ByRef col As Integer) As CellKind
            Dim rowValue As Long

            Select Case key
                ' Cell keys are row*1000000000 + col, so every cell key is below 10^18; 3000000007
                ' decodes to row 3, col 7.
                Case Is < 1000000000000000000L
                    rowValue = CInt(Math.Floor(key / 1000000000))
                    row = CInt(rowValue)
                    col = CInt(key - rowValue * 1000000000L)
                    Return CellKind.Cell
                ' Row keys occupy 10^18 .. 2*10^18-1.
                Case Is < 2000000000000000000L
                    row = CInt(key - 1000000000000000000L)
                    col = -1
                    Return CellKind.Row
                ' Anything at or above 2*10^18 is read as a column key.
                Case Else
                    col = CInt(key - 2000000000000000000L)
                    row = -1
                    Return CellKind.Column
            End Select
        End Function

        ''' <summary>
        ''' Packs a coordinate into one Long sortable key. Row and column keys sit in separate high
        ''' bands, and a cell column must stay below 10^9 for the key to decode to the same
        ''' coordinate.
        ''' </summary>
        Friend Function KeyInt64(ByVal row As Long, ByVal col As Long, ByVal cellType As CellKind) As Long
            Select Case cellType
                Case CellKind.Row
                    Return 1000000000000000000L + row
                Case CellKind.Column
                    Return 2000000000000000000L + col
                Case CellKind.Cell
                    Return row * 1000000000L + col
                Case Else
                    Throw New InvalidOperationException("An unexpected error has occured.")
            End Select
        End Function

        ''' <summary>
        ''' Tests whether a key lies in the inclusive rectangle row1..row2, col1..col2, reading the
        ''' key as cellType. row and col are written only when it returns True. For row keys only
        ''' the row bounds are checked, and for column keys only the column bounds.
        ''' </summary>
        Friend Function IsInKeyInt64(ByVal Key As Long, ByVal row1 As Integer, ByVal col1 As Integer, ByVal row2 As Integer, ByVal col2 As Integer, ByVal cellType As CellKind, Optional ByRef row As Integer = -1, Optional ByRef col As Integer = -1) As Boolean
            Dim keyCol As Double
            Dim keyRow As Double

            Select Case cellType
                Case CellKind.Row
                    keyRow = Key - 1000000000000000000L
                    If keyRow >= row1 AndAlso keyRow <= row2 Then
                        row = CInt(keyRow)
                        Return True
                    End If
                    Return False
                Case CellKind.Column
                    keyCol = Key - 2000000000000000000L
                    If keyCol >= col1 AndAlso keyCol <= col2 Then
                        col = CInt(keyCol)
                        Return True
                    End If
                    Return False
                Case CellKind.Cell
                    ' The same split as FromKeyInt64: the row is the key divided by 10^9 and
                    ' rounded down, and the remainder is the column.
                    keyRow = Math.Floor(Key / 1000000000)
                    keyCol = Key - keyRow * 1000000000
                    If keyRow >= row1 AndAlso keyRow <= row2 AndAlso keyCol >= col1 AndAlso keyCol <= col2 Then
                        row = CInt(keyRow)
                        col = CInt(keyCol)
                        Return True
                    End If
                    Return False
                Case Else
                    Throw New InvalidOperationException("An unexpected error has occured.")
            End Select
        End Function

        ''' <summary>
        ''' Checks row and col against the grid size and throws the localized Err035 or Err038 text
        ''' when either is out of range.
        ''' </summary>
        Friend Function PosFromIndex(ByVal row As Integer, ByVal col As Integer) As PositionInfo
            If row < 0 OrElse row >= CKG.DicGrid.Rows Then
                Throw New Define.InvalidAccessException(CKG.ResMan.GetString("Err035"))
            End If
            If col < 0 OrElse col >= CKG.DicGrid.Cols Then
                Throw New Define.InvalidAccessException(CKG.ResMan.GetString("Err038"))
            End If
            ' The position itself comes from the index-to-position table that DrawingA keeps.
            Return CKG.DrawingA.DAT_DicIndexToPosition.GetValue(row, col)
        End Function

        ''' <summary>
        ''' Returns the nearest visible row after row, or row itself when none is left, so a result
        ''' equal to the input means nothing was found.
        ''' </summary>
        Friend Function NextVisibleRow(ByVal row As Integer) As Integer
            Dim pos As Integer = row

            Do
                pos += 1
                If pos >= CKG.DicGrid.Rows Then Return row
                If CKG.DicVisible.GetValue(pos, -1, CellKind.Row) Then Return pos
            Loop
        End Function

        ''' <summary>
        ''' Scans upward but stops before the fixed rows, so it never returns a fixed row; with no
        ''' visible row left it returns the input row.
        ''' </summary>
        Friend Function PreviousVisibleRow(ByVal row As Integer) As Integer
            Dim pos As Integer = row

            Do
                pos -= 1
                If pos < CKG.DicGrid.FixedRows Then Return row
                If CKG.DicVisible.GetValue(pos, -1, CellKind.Row) Then Return pos
            Loop
        End Function

        ''' <summary>
        ''' The column version of NextVisibleRow; it returns col when no later column is visible.
        ''' </summary>
        Friend Function NextVisibleCol(ByVal col As Integer) As Integer
            Dim pos As Integer = col

            Do
                pos += 1
                If pos >= CKG.DicGrid.Cols Then Return col
                If CKG.DicVisible.GetValue(-1, pos, CellKind.Column) Then Return pos
            Loop
        End Function

        ''' <summary>
        ''' The column version of PreviousVisibleRow; fixed columns are never returned.
        ''' </summary>
        Friend Function PreviousVisibleCol(ByVal col As Integer) As Integer
            Dim pos As Integer = col

            Do
                pos -= 1
                If pos < CKG.DicGrid.FixedCols Then Return col
                If CKG.DicVisible.GetValue(-1, pos, CellKind.Column) Then Return pos
            Loop
        End Function
#End Region

#Region "EncodeTranslate"
        Friend Function FromBytes(ByVal OriginBytes() As Byte, ByVal codePage As String) As String
            ' On Error Resume Next makes a failed GetEncoding leave encode as Encoding.Default, so
            ' an unknown code page name decodes with the default encoding. If GetString fails, the
            ' function returns Nothing.
            On Error Resume Next
            Dim encode As Encoding = Encoding.Default

            encode = Encoding.GetEncoding(codePage)
            Return encode.GetString(OriginBytes)
        End Function

        ''' <summary>
        ''' The same fallback as the name-based overload, but the code page is given by number.
        ''' </summary>
        Friend Function FromBytes(ByVal OriginBytes() As Byte, ByVal codePage As Integer) As String
            On Error Resume Next
            Dim encode As Encoding = Encoding.Default

            encode = Encoding.GetEncoding(codePage)
            Return encode.GetString(OriginBytes)
        End Function

        ''' <summary>
        ''' Decodes with Encoding.Default and returns Nothing when decoding fails.
        ''' </summary>
        Friend Function FromBytes(ByVal OriginBytes() As Byte) As String
            On Error Resume Next
            Dim encode As Encoding = Encoding.Default

            Return encode.GetString(OriginBytes)
        End Function

        ''' <summary>
        ''' Encodes with Encoding.Default and returns Nothing when encoding fails.
        ''' </summary>
        Friend Function ToBytes(ByVal OriginString As String) As Byte()
            On Error Resume Next
            Dim encode As Encoding = Encoding.Default

            Return encode.GetBytes(OriginString)
        End Function

        Friend Function ToBytes(ByVal OriginString As String, ByVal codePage As Integer) As Byte()
            ' Here encode has no default value: if GetEncoding fails, the GetBytes call fails as
            ' well and the function returns Nothing.
            On Error Resume Next
            Dim encode As Encoding

            encode = Encoding.GetEncoding(codePage)
            Return encode.GetBytes(OriginString)
        End Function

        Friend Function ToBytes(ByVal OriginString As String, ByVal codePage As String) As Byte()
            ' As with the numeric code page, an unknown name makes the function return Nothing.
            On Error Resume Next
            Dim encode As Encoding

            encode = Encoding.GetEncoding(codePage)
            Return encode.GetBytes(OriginString)
        End Function
#End Region

#Region "Bytes"
        ''' <summary>
        ''' Copies bytes into a buffer of newSize, padding with zeros or cutting off the end:
        ''' {1,2,3} becomes {1,2,3,0,0} for size 5 and {1,2} for size 2.
        ''' </summary>
        Friend Function AdjustmentBytesArray(ByVal bytes() As Byte, ByVal newSize As Integer) As Byte()
            Dim returnBuff(newSize - 1) As Byte
            Dim pos As Integer
            Dim oldBuffLen As Integer

            oldBuffLen = bytes.Length

            If oldBuffLen < newSize Then
                For pos = 0 To bytes.Length - 1
                    returnBuff(pos) = bytes(pos)
                Next
            ElseIf oldBuffLen > newSize Then
                For pos = 0 To newSize - 1
                    returnBuff(pos) = bytes(pos)
                Next
            ElseIf oldBuffLen = newSize Then
                Return bytes
            End If

            Return returnBuff
        End Function

        ''' <summary>
        ''' Returns bytes1 followed by bytes2 in a new array.
        ''' </summary>
        Friend Function AppendByte(ByVal bytes1() As Byte, ByVal bytes2() As Byte) As Byte()
            Dim pos As Integer
            Dim maxPos As Integer
            Dim returnBuff() As Byte

            maxPos = bytes1.Length + bytes2.Length
            ReDim returnBuff(maxPos - 1)

            For pos = 0 To maxPos - 1
                If pos < bytes1.Length Then
                    returnBuff(pos) = bytes1(pos)
                Else
                    ' Past the end of bytes1 the index is shifted: with lengths 2 and 3, pos 2
                    ' reads bytes2(0).
                    returnBuff(pos) = bytes2(pos - bytes1.Length)
                End If
            Next

            Return returnBuff
        End Function

        Friend Function IconFromByte(ByVal ByteArray() As Byte) As Icon
            ' The stream is not disposed here; the icon is read from it.
            Dim mem As MemoryStream = New MemoryStream(ByteArray)

            Return New Icon(mem)
        End Function

        Friend Function IconToByte(ByVal Icon As Icon) As Byte()
            Dim mem As MemoryStream = New MemoryStream

            Icon.Save(mem)
            Return mem.ToArray
        End Function

        Friend Function ImageFromByte(ByVal ByteArray() As Byte) As Image
            Dim mem As MemoryStream = New MemoryStream(ByteArray)

            ' The stream stays undisposed because a Bitmap built from a stream needs that stream
            ' for its lifetime; False turns off colour correction.
            Return New Bitmap(mem, False)
        End Function

        Friend Function ImageToByte(ByVal Image As Image) As Byte()
            Dim mem As MemoryStream = New MemoryStream

            ' Any image is stored as BMP bytes, whatever its original format.
            Image.Save(mem, System.Drawing.Imaging.ImageFormat.Bmp)
            Return mem.ToArray
        End Function
#End Region

#Region "Rounding"
        ''' <summary>
        ''' Rounds to pointRounding decimal places; a negative count rounds to tens, hundreds and so
        ''' on, because the scale becomes 0.1, 0.01 and so on.
        ''' </summary>
        Friend Function Round(ByVal value As Double, ByVal pointRounding As Short, ByVal roundingMethod As RoundingMethods) As Double
            Dim tempDouble As Double

            tempDouble = 10 ^ pointRounding

            Select Case roundingMethod
                Case RoundingMethods.Cut
                    ' Cut truncates toward zero: 2.567 at 2 places gives 2.56, and -2.567 gives
                    ' -2.56.
                    If 0 < value Then
                        Return Math.Floor(value * tempDouble) / tempDouble
                    Else
                        Return Math.Ceiling(value * tempDouble) / tempDouble
                    End If
                Case RoundingMethods.Up
                    ' A value already on the grid is returned as is, so a product such as 2.56*100
                    ' cannot be pushed up a step by Ceiling; otherwise it rounds away from zero,
                    ' so 2.561 gives 2.57 and -2.561 gives -2.57.
                    If Math.Round(value * tempDouble) / tempDouble = value Then Return value
                    If 0 < value Then
                        Return Math.Ceiling(value * tempDouble) / tempDouble
                    Else
                        Return Math.Floor(value * tempDouble) / tempDouble
                    End If
                Case RoundingMethods.Round4Cut5Up
                    ' Halves go away from zero: 2.5 at 0 places gives 3 and -2.5 gives -3.
                    If 0 < value Then
                        Return Math.Floor(value * tempDouble + 0.5) / tempDouble
                    Else
                        Return Math.Ceiling(value * tempDouble - 0.5) / tempDouble
                    End If
                Case RoundingMethods.BankersRounding
                    ' Math.Round with no mode rounds halves to even: 2.5 gives 2 and 3.5 gives 4.
                    Return Math.Round(value * tempDouble) / tempDouble
                Case Else
                    Return value
            End Select
        End Function

        ''' <summary>
        ''' The same modes in Decimal arithmetic, so the scaled value is exact.
        ''' </summary>
        Friend Function Round(ByVal value As Decimal, ByVal pointRounding As Short, ByVal roundingMethod As RoundingMethods) As Decimal
            Dim tempDecimal As Decimal

            ' The power is computed as Double and converted implicitly to Decimal.
            tempDecimal = 10 ^ pointRounding

            Select Case roundingMethod
                Case RoundingMethods.Cut
                    If 0 < value Then
                        Return Math.Floor(value * tempDecimal) / tempDecimal
                    Else
                        Return Math.Ceiling(value * tempDecimal) / tempDecimal
                    End If
                Case RoundingMethods.Up
                    ' Without the equality shortcut of the Double overload, a value already on the
                    ' grid still stays unchanged, because the Decimal product is an exact whole
                    ' number.
                    If 0 < value Then
                        Return Math.Ceiling(value * tempDecimal) / tempDecimal
                    Else
                        Return Math.Floor(value * tempDecimal) / tempDecimal
                    End If
                Case RoundingMethods.Round4Cut5Up
                    If 0 < value Then
                        Return Math.Floor(value * tempDecimal + 0.5D) / tempDecimal
                    Else
                        Return Math.Ceiling(value * tempDecimal - 0.5D) / tempDecimal
                    End If
                Case RoundingMethods.BankersRounding
                    Return Math.Round(value * tempDecimal) / tempDecimal
                Case Else
                    Return value
            End Select
        End Function
#End Region

#Region "Evaluation Calculate"
        ''' <summary>
        ''' Returns replace for Nothing or DBNull; otherwise it converts value with CType, which
        ''' throws when value cannot become T.
        ''' </summary>
        Friend Function NVL(Of T)(ByVal value As Object, ByVal replace As T) As T
            If IsNothing(value) OrElse IsDBNull(value) Then Return replace
            Return CType(value, T)
        End Function

        ''' <summary>
        ''' "1+2*3" becomes "1,2,3,*,+" and evaluates to 7. Operators are single characters (^ * / m
        ''' + -, where m is modulo), and parentheses group terms.
        ''' </summary>
        Friend Function EvalCalc(ByVal Expression As String) As Double
            Return CalcRPN(CnvRPN(Expression))
        End Function

        Private Function CalcRPN(ByVal RPN As String) As Double
            Dim stackEval() As Double = {}
            Dim element() As String
            Dim pos As Integer
            Dim num1 As Double, num2 As Double, result As Double

            ' CnvRPN passes any text containing "NaN" through unchanged, and here it becomes a NaN
            ' result.
            If RPN.IndexOf("NaN") >= 0 Then
                Return Double.NaN
            End If

            ' エレメント配列にする
            element = GetElement(RPN, ",")

            ' Evaluate実行
            For pos = 0 To element.GetUpperBound(0)
                ' Tokens are read with the invariant culture because CnvRPN emits numbers made
                ' only of digits, '.' and a leading sign.
                If Double.TryParse(element(pos), System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, num1) Then
                    ReDim Preserve stackEval(stackEval.GetUpperBound(0) + 1)
                    stackEval(stackEval.GetUpperBound(0)) = num1
                Else
                    ' The deeper operand is the left one, so "5,2,-" gives 3, not -3.
                    num1 = stackEval(stackEval.GetUpperBound(0) - 1)
                    num2 = stackEval(stackEval.GetUpperBound(0))
                    ' Drops both operands; with exactly two on the stack the array becomes empty
                    ' (upper bound -1) before the result is pushed.
                    ReDim Preserve stackEval(stackEval.GetUpperBound(0) - 2)
                    Select Case element(pos)
                        Case "*"
                            result = num1 * num2
                        Case "/"
                            ' Double division, so dividing by zero gives Infinity or NaN rather
                            ' than an exception.
                            result = num1 / num2
                        Case "+"
                            result = num1 + num2
                        Case "-"
                            result = num1 - num2
                        Case "m"    ' mod
                            ' Mod on Double keeps fractions: 7.5 m 2 gives 1.5.
                            result = num1 Mod num2
                        Case "^"
                            result = num1 ^ num2
                    End Select
                    ReDim Preserve stackEval(stackEval.GetUpperBound(0) + 1)
                    stackEval(stackEval.GetUpperBound(0)) = result
                End If
            Next

            ' For a well-formed expression the only item left on the stack is the result.
            Return stackEval(0)
        End Function

        ''' <summary>
        ''' Shunting-yard conversion. The first pass sorts characters into number tokens ("n") and
        ''' one-character operator tokens ("o"). The second pass emits numbers at once and holds
        ''' operators in buffString, a stack with its top at the end of the string, until a weaker
        ''' or equal operator or ')' forces them out.
        ''' </summary>
        Private Function CnvRPN(ByVal Expn As String) As String
            Dim isNumberBefore As Boolean
            Dim stackString(,) As String = New String(1, -1) {}
            Dim tempString, beforeChar As String
            Dim pos As Integer
            Dim buffString As String = ""
            Dim tempChar As String

            ' 関数の戻り値をNaNにする
            beforeChar = ""
            tempString = ""
            If Expn.IndexOf("NaN") >= 0 Then
                Return Expn
            End If
            ' Lower case is needed because the modulo operator is matched only as "m".
            Expn = Expn.ToLower

            ' 式の最初の文字が英数文字ならバッファに追加する
            For pos = 0 To Expn.Length - 1
                tempChar = Expn.Substring(pos, 1)
                ' Consecutive digits and '.' join one number token; a new token is opened only
                ' when the previous character was not part of a number.
                If (IsNumeric(tempChar) OrElse tempChar = ".") Then
                    If Not isNumberBefore Then
                        ReDim Preserve stackString(1, stackString.GetUpperBound(1) + 1)
                    End If
                    stackString(0, stackString.GetUpperBound(1)) += Expn.Substring(pos, 1)
                    stackString(1, stackString.GetUpperBound(1)) = "n"
                    isNumberBefore = True
                ElseIf (Not IsNumeric(beforeChar) AndAlso Not beforeChar = ")") _
                    AndAlso (tempChar = "-" OrElse tempChar = "+") Then
                    ' A '+' or '-' at the start, or after an operator or '(', is a sign and begins
                    ' a number: "2*-3" yields the tokens 2, *, -3. After a digit or ')' it is
                    ' binary.
                    If Not isNumberBefore Then
                        ReDim Preserve stackString(1, stackString.GetUpperBound(1) + 1)
                    End If
                    stackString(0, stackString.GetUpperBound(1)) += Expn.Substring(pos, 1)
                    stackString(1, stackString.GetUpperBound(1)) = "n"
                    isNumberBefore = True
                Else
                    ' Every other character becomes its own operator token; whitespace is not
                    ' skipped.
                    ReDim Preserve stackString(1, stackString.GetUpperBound(1) + 1)
                    stackString(0, stackString.GetUpperBound(1)) += Expn.Substring(pos, 1)
                    stackString(1, stackString.GetUpperBound(1)) = "o"
                    isNumberBefore = False
                End If
                beforeChar = tempChar
            Next

            For pos = 0 To stackString.GetUpperBound(1)
                If stackString(1, pos) = "n" Then
                    tempString += stackString(0, pos) & ","
                ElseIf stackString(0, pos) = ")" Then
                    Do
                        tempChar = buffString.Substring(buffString.Length - 1)
                        If tempChar = "(" Then
                            buffString = buffString.Substring(0, buffString.Length - 1)
                            Exit Do
                        End If
                        tempString += tempChar & ","
                        buffString = buffString.Substring(0, buffString.Length - 1)
                    Loop
                ElseIf stackString(0, pos) = "(" Then
                    ' '(' is only pushed; its order of 99 makes every real operator stop popping
                    ' at it.
                    buffString += stackString(0, pos)
                Else
                    Do
                        If buffString = "" Then Exit Do
                        ' Pops while the stacked operator binds at least as tightly, so equal
                        ' ranks are left-associative: 2^3^2 gives (2^3)^2 = 64.
                        If IsStrong(stackString(0, pos), buffString.Substring(buffString.Length - 1)) Then Exit Do
                        tempString += buffString.Substring(buffString.Length - 1) & ","
                        buffString = buffString.Substring(0, buffString.Length - 1)
                    Loop
                    buffString += stackString(0, pos)
                End If
            Next
            ' Operators still held are emitted from the top down.
            For pos = buffString.Length - 1 To 0 Step -1
                tempString += buffString.Substring(pos, 1) & ","
            Next
            ' Drops the trailing comma left by the last token.
            Return tempString.Substring(0, tempString.Length - 1)
        End Function

        ''' <summary>
        ''' Returns True when OrgOper binds more tightly than ComparOper, that is, when its Order
        ''' number is smaller. The table is rebuilt on each call.
        ''' </summary>
        Private Function IsStrong(ByVal OrgOper As String, ByVal ComparOper As String) As Boolean
            Dim operatorList(7) As Operators
            Dim comparStrongPos, orgStrongPos As Integer
            Dim pos As Integer
            Dim flgFind As Boolean

            ' Ranks: ^ is 1, * and / are 2, m is 3, + and - are 4, and parentheses are 99.
            operatorList(0).OperatorName = "^"
            operatorList(0).Order = 1

            operatorList(1).OperatorName = "*"
            operatorList(1).Order = 2
            operatorList(2).OperatorName = "/"
            operatorList(2).Order = 2

            operatorList(3).OperatorName = "m"
            operatorList(3).Order = 3
            operatorList(4).OperatorName = "+"
            operatorList(4).Order = 4
            operatorList(5).OperatorName = "-"
            operatorList(5).Order = 4

            operatorList(6).OperatorName = ")"
            operatorList(6).Order = 99
            operatorList(7).OperatorName = "("
            operatorList(7).Order = 99

            For pos = 0 To 7
                If operatorList(pos).OperatorName = OrgOper Then
                    orgStrongPos = operatorList(pos).Order
                    flgFind = True
                End If
                If operatorList(pos).OperatorName = ComparOper Then
                    comparStrongPos = operatorList(pos).Order
                End If
            Next

            ' Only an unknown OrgOper throws; an unknown ComparOper keeps order 0 and is treated
            ' as binding at least as tightly.
            If Not flgFind Then
                Throw New ArgumentException("")
            End If

            ' Equal ranks give False, which makes CnvRPN pop the stacked operator first.
            If orgStrongPos >= comparStrongPos Then
                Return False
            Else
                Return True
            End If
        End Function
#End Region

    End Class
End Namespace
