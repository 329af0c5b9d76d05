' Renders several one-dimensional barcode symbologies, plus a code built from four kinds of bars,
' as System.Drawing bitmaps. The nested BarCodeBase holds the appearance state all of them share:
' bar height, margins, colors, caption flag and rotation. It also holds the M10W3 check-digit
' helpers. Its GetBarCodeImage turns a string of "1"/"0" modules into one-pixel vertical lines and
' then rotates the result. CODE128, CODE39 and NW7 only build such module strings and hand them
' over, while ITF, UPC_A, UPC_E, JAN and JapanPostal repeat the sizing, caption and rotation steps
' inline. EAN128_91 configures a private CODE128. Callers set properties and then call
' DrawBarCode, whose one-argument overload stores the value first.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing

''' <summary>
''' Namespace classification
''' </summary>
''' <remarks></remarks>
Public Class BarCode

    ''' <summary> 
    ''' 回転方向規定用 
    ''' </summary> 
    Enum Rotations
        ''' <summary>
        ''' Each member's value equals its angle in degrees, but the drawing code switches on the
        ''' member itself. A value outside these four matches no branch in the rotation steps, so
        ''' the drawing methods then return Nothing.
        ''' </summary>
        r0 = 0
        r90 = 90
        r180 = 180
        r270 = 270
    End Enum


#Region "abstract class"

    ''' <summary>
    ''' BarCode base class
    ''' </summary>
    ''' <remarks></remarks>
    Public MustInherit Class BarCodeBase
        ''' <summary>
        ''' Bar area height in pixels, margins excluded. The fields are Friend so that subclasses
        ''' and EAN128_91 read them directly. A negative height is rejected when drawing, not when
        ''' it is set.
        ''' </summary>
        Friend HeightA As Integer = 50
        ''' <summary>
        ''' Holds one Margins object. The Margins property hands it out and the four side properties
        ''' edit its members in place, so an object given to the Margins setter is shared, and later
        ''' changes made through either path are seen by both.
        ''' </summary>
        Friend MarginsA As New Margins(10, 10, 10, 10)
        ''' <summary>
        ''' Used for bars and caption text. Every drawing method creates its pen and brush from this
        ''' value at draw time.
        ''' </summary>
        Friend ForeColorA As Color = Color.Black
        ''' <summary>
        ''' Fills the whole bitmap, margins included, before anything else is drawn.
        ''' </summary>
        Friend BackColorA As Color = Color.White
        ''' <summary>
        ''' When true, a caption is drawn in the lower part of the bar area and the bars are
        ''' shortened to make room for it. UPC_A, UPC_E and JAN clear this field when SameBarHeight
        ''' is on, and the cleared value stays on the instance for later draws.
        ''' </summary>
        Friend WithValueCharA As Boolean = True
        ''' <summary>
        ''' Applied last, after bars and caption are drawn, by redrawing the finished bitmap onto a
        ''' new one.
        ''' </summary>
        Friend RotationA As Rotations = Rotations.r0

        ''' <summary>
        ''' Rotate BarCode
        ''' </summary>
        ''' <value></value>
        ''' <returns>Rotations value.  (initial value = Rotations.r0)</returns>
        ''' <remarks></remarks>
        Public Property Rotation() As Rotations
            Get
                Return RotationA
            End Get
            Set(ByVal value As Rotations)
                RotationA = value
            End Set
        End Property

        ''' <summary>
        ''' Print the code value
        ''' </summary>
        ''' <value></value>
        ''' <returns>Boolean.  (initial value = true)</returns>
        ''' <remarks></remarks>
        Public Property WithValueChar() As Boolean
            Get
                Return WithValueCharA
            End Get
            Set(ByVal value As Boolean)
                WithValueCharA = value
            End Set
        End Property

        ''' <summary>
        ''' The height of the barcode
        ''' </summary>
        ''' <value></value>
        ''' <returns>Integer.  (initial value = 50)</returns>
        ''' <remarks></remarks>
        Public Property Height() As Integer
            Get
                Return HeightA
            End Get
            Set(ByVal value As Integer)
                HeightA = value
            End Set
        End Property

        ''' <summary>
        ''' The color of the code area.
        ''' </summary>
        ''' <value></value>
        ''' <returns>Color.  (initial value = black)</returns>
        ''' <remarks></remarks>
        Public Property ForeColor() As Color
            Get
                Return ForeColorA
            End Get
            Set(ByVal value As Color)
                ForeColorA = value
            End Set
        End Property

        ''' <summary>
        ''' The color of the background area.
        ''' </summary>
        ''' <value></value>
        ''' <returns>Color.  (initial value = white)</returns>
        ''' <remarks></remarks>
        Public Property BackColor() As Color
            Get
                Return BackColorA
            End Get
            Set(ByVal value As Color)
                BackColorA = value
            End Set
        End Property

        ''' <summary>
        ''' bar code image margins.  (initial value = (left,up,right,bottom)=(10,10,10,10))
        ''' </summary>
        ''' <value></value>
        ''' <returns>Margins.</returns>
        ''' <remarks></remarks>
        Public Property Margins() As Margins
            Get
                Return MarginsA
            End Get
            Set(ByVal value As Margins)
                ' The reference is stored as is. If Nothing is stored, the side-margin properties
                ' and GetBarCodeImage throw when they read it.
                MarginsA = value
            End Set
        End Property

        ''' <summary>
        ''' bar code image bottom margins.  (initial value = 10)
        ''' </summary>
        ''' <value></value>
        ''' <returns>Integer.</returns>
        ''' <remarks></remarks>
        Public Property BottomMargin() As Integer
            Get
                Return MarginsA.Bottom
            End Get
            Set(ByVal value As Integer)
                ' Writes into the shared Margins object rather than replacing it, so any Margins
                ' instance previously given to the Margins setter changes too.
                MarginsA.Bottom = value
            End Set
        End Property

        ''' <summary>
        ''' bar code image top margins.  (initial value = 10)
        ''' </summary>
        ''' <value></value>
        ''' <returns>Integer.</returns>
        ''' <remarks></remarks>
        Public Property TopMargin() As Integer
            Get
                Return MarginsA.Top
            End Get
            Set(ByVal value As Integer)
                MarginsA.Top = value
            End Set
        End Property

        ''' <summary>
        ''' bar code image left margins.  (initial value = 10)
        ''' </summary>
        ''' <value></value>
        ''' <returns>Integer.</returns>
        ''' <remarks></remarks>
        Public Property LeftMargin() As Integer
            Get
                Return MarginsA.Left
            End Get
            Set(ByVal value As Integer)
                MarginsA.Left = value
            End Set
        End Property

        ''' <summary>
        ''' bar code image right margins.  (initial value = 10)
        ''' </summary>
        ''' <value></value>
        ''' <returns>Integer.</returns>
        ''' <remarks></remarks>
        Public Property RightMargin() As Integer
            Get
                Return MarginsA.Right
            End Get
            Set(ByVal value As Integer)
                MarginsA.Right = value
            End Set
        End Property

#Region "Common method"

        ''' <summary>
        ''' Calculate the checksum for M10W3 method.
        ''' </summary>
        ''' <param name="Value">Value includes no checksum. ValueMust be 19digit or less of the number</param>
        ''' <returns>The check digit</returns>
        ''' <exception cref="System.ArgumentException"></exception>
        ''' <remarks></remarks>
        Public Function CalcM10W3(ByVal Value As Long) As Integer
            ' Formats the number in decimal and reuses the string overload; its one-digit result
            ' always converts back. A negative number puts a minus sign into the string, and the
            ' digit conversion then throws.
            Return CInt(CalcM10W3(Value.ToString))
        End Function

        ''' <summary>
        ''' Calculate the checksum for M10W3 method.
        ''' </summary>
        ''' <param name="Value">Value includes no checksum. Value Must be 19digit or less of the number</param>
        ''' <returns>String of the check digit</returns>
        ''' <exception cref="System.ArgumentException"></exception>
        ''' <remarks></remarks>
        Public Function CalcM10W3(ByVal Value As String) As String
            ' CheckSumBef collects the digits at odd positions counted from the right (rightmost
            ' is 1) and is tripled afterwards; ans collects the digits at even positions.
            Dim CheckSumBef As Integer = 0
            Dim x, y As Integer
            Dim ans As Integer = 0

            ' Walks right to left so that positions are fixed from the check end, and leading
            ' zeros do not change the sum. Example "123": 3 and 1 are at odd positions (4, times 3
            ' is 12) and 2 is at an even position, for a total of 14. The digit is therefore 10 -
            ' 4 = 6.
            For x = Value.Length - 1 To 0 Step -1
                If (Value.Length - x) Mod 2 = 1 Then
                    ' Each character goes through CStr and then CInt, so any non-digit character
                    ' throws a conversion exception.
                    CheckSumBef += CInt(CStr(Value(x)))
                Else
                    ans += CInt(CStr(Value(x)))
                End If
            Next x

            CheckSumBef *= 3
            ans += CheckSumBef

            ' Distance to the next multiple of ten. The If below folds 10 back to 0 so the result
            ' stays a single digit. An empty string sums to 0 and yields "0".
            y = 10 - (ans Mod 10)

            If y = 10 Then
                y = 0
            End If

            Return y.ToString
        End Function

        ''' <summary>
        ''' Add the checksum for M10W3 method.
        ''' </summary>
        ''' <param name="Value">Value includes no checksum. Value Must be 19digit or less of the number</param>
        ''' <returns>value which added a check digit</returns>
        ''' <exception cref="System.ArgumentException"></exception>
        ''' <remarks></remarks>
        Public Function AddM10W3(ByVal Value As Long) As Long
            ' Shifts the number one decimal place and adds the digit: 123 becomes 1230 + 6 = 1236.
            Return Value * 10 + CalcM10W3(Value)
        End Function

        ''' <summary>
        ''' Add the checksum for M10W3 method.
        ''' </summary>
        ''' <param name="Value">Value includes no checksum. Value Must be 19digit or less of the number</param>
        ''' <returns>value which added a check digit</returns>
        ''' <exception cref="System.ArgumentException"></exception>
        ''' <remarks></remarks>
        Public Function AddM10W3(ByVal Value As String) As String
            ' Appends the digit as text, so leading zeros survive: "0123" becomes "01236".
            Value &= CalcM10W3(Value)
            Return Value
        End Function

        ''' <summary>
        ''' Verifi CheckDigit for M10W3 method.
        ''' </summary>
        ''' <param name="Value">Value includes the checksum. ValueMust be 19digit or less of the number</param>
        ''' <returns>Boolean.true=OK.false=NG</returns>
        ''' <exception cref="System.ArgumentException"></exception> 
        ''' <remarks></remarks>
        Public Function VerifiM10W3(ByVal Value As Long) As Boolean
            ' Goes through the decimal string, so leading zeros of the intended code are lost and
            ' the last decimal digit of the Long is taken as the check digit.
            Return VerifiM10W3(Value.ToString)
        End Function

        ''' <summary>
        ''' Verifi CheckDigit for M10W3 method.
        ''' </summary>
        ''' <param name="Value">Value includes the checksum. ValueMust be 19digit or less of the number</param>
        ''' <returns>Boolean.true=OK.false=NG</returns>
        ''' <exception cref="System.ArgumentException"></exception> 
        ''' <remarks></remarks>
        Public Function VerifiM10W3(ByVal Value As String) As Boolean
            ' Drops the last character, recomputes the digit for the rest and compares the whole
            ' string. "1236" rebuilds as "123" + "6" and matches. An empty string makes Substring
            ' throw, because the requested length becomes -1.
            Return Value = AddM10W3(Value.Substring(0, Value.Length - 1))
        End Function

        ''' <summary>
        ''' Turns a module string into the bitmap. Each character is one pixel column: "1" draws a
        ''' bar and any other character leaves background. printCher is the caption text. The image
        ''' is the module count plus the left and right margins wide, and HeightA plus the top and
        ''' bottom margins tall. The caller owns the returned Bitmap.
        ''' </summary>
        Protected Friend Function GetBarCodeImage(ByVal symbolData As String, ByVal printCher As String) As Image
            Dim flameSize As Size
            Dim codeSize As Size
            Dim GridWidth As Integer = 0
            ' offset is the number of pixels cut from the bottom of every bar when a caption is
            ' drawn; it stays 0 otherwise.
            Dim offset As Integer = 0

            ' Rejects a negative bar height before any sizing is done.
            If HeightA < 0 Then
                Throw New ArgumentException("Invalid height.")
            End If

            flameSize.Height = HeightA
            ' One pixel per module. A 100-character module string with the default 10-pixel
            ' margins and default height of 50 gives a 120 by 70 bitmap.
            flameSize.Width = symbolData.Length

            codeSize.Height = flameSize.Height + MarginsA.Top + MarginsA.Bottom
            codeSize.Width = flameSize.Width + MarginsA.Left + MarginsA.Right

            Dim BarCodeImage As New Bitmap(codeSize.Width, codeSize.Height, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
            Dim Grap As Graphics = Graphics.FromImage(BarCodeImage)
            ' Clears the whole bitmap, margins included, to the background color before drawing.
            Grap.Clear(BackColorA)

            If WithValueCharA Then
                Dim printCherSize As SizeF
                Dim fnt As New Font(FontFamily.GenericMonospace, 8)

                ' Keeps nine pixels free at the bottom of the bar area for the 8-point text. With
                ' Height 50, bars run from row Top to row Top + 40 and the text starts at Top +
                ' 39.
                offset = 9
                Dim b As New SolidBrush(ForeColorA)

                printCherSize = Grap.MeasureString(printCher, fnt)
                ' When the caption fits the full image width, it is centered on the whole bitmap,
                ' margins included. Otherwise it is laid into a rectangle as wide as the bar area,
                ' starting at the left margin, where DrawString wraps or clips it.
                If codeSize.Width >= printCherSize.Width Then
                    Grap.DrawString(printCher, fnt, b, (codeSize.Width - printCherSize.Width) / 2, MarginsA.Top + flameSize.Height - 11)
                Else
                    Grap.DrawString(printCher, fnt, b, New RectangleF(MarginsA.Left, MarginsA.Top + flameSize.Height - 11, flameSize.Width, 20))
                End If
                ' The brush and font are created per call and disposed as soon as the caption is
                ' drawn.
                b.Dispose()
                fnt.Dispose()
            End If

            Dim pen As New Pen(ForeColorA)
            For GridWidth = 0 To symbolData.Length - 1
                Select Case CStr(symbolData(GridWidth))
                    Case "1"
                        ' Each bar is one column, GridWidth + Left, running from row Top to row
                        ' Top + Height - 1 - offset.
                        Grap.DrawLine(pen, GridWidth + MarginsA.Left, MarginsA.Top, GridWidth + MarginsA.Left, MarginsA.Top + flameSize.Height - 1 - offset)
                    Case Else
                End Select
            Next
            pen.Dispose()
            Grap.Dispose()
            ' Stays Nothing as the result when RotationA matches none of the cases below.
            Dim RotateImage As Bitmap = Nothing

            ' r0 returns the drawn bitmap itself. The other cases draw it onto a new bitmap with a
            ' three-point DrawImage, whose points give where the source's upper-left, upper-right
            ' and lower-left corners land.
            Select Case RotationA
                Case Rotations.r0
                    Return BarCodeImage
                Case Rotations.r90
                    RotateImage = New Bitmap(BarCodeImage.Height, BarCodeImage.Width, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
                    Dim BarCodePointR90(2) As Point
                    ' r90: the upper-left corner goes to the top-right and the top edge runs down
                    ' the right side. This is a clockwise quarter turn into a bitmap as wide as
                    ' the source was tall.
                    BarCodePointR90(0) = New Point(BarCodeImage.Height, 0)
                    BarCodePointR90(1) = New Point(BarCodeImage.Height, BarCodeImage.Width)
                    BarCodePointR90(2) = New Point(0, 0)
                    Grap = Graphics.FromImage(RotateImage)
                    Grap.DrawImage(BarCodeImage, BarCodePointR90)
                    Grap.Dispose()
                Case Rotations.r180
                    RotateImage = New Bitmap(BarCodeImage.Width, BarCodeImage.Height, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
                    Dim BarCodePointR180(2) As Point
                    ' r180: upper-left lands at the bottom-right and upper-right at the
                    ' bottom-left, turning the image upside down in a bitmap of the same size.
                    BarCodePointR180(0) = New Point(BarCodeImage.Width, BarCodeImage.Height)
                    BarCodePointR180(1) = New Point(0, BarCodeImage.Height)
                    BarCodePointR180(2) = New Point(BarCodeImage.Width, 0)
                    Grap = Graphics.FromImage(RotateImage)
                    Grap.DrawImage(BarCodeImage, BarCodePointR180)
                    Grap.Dispose()
                Case Rotations.r270
                    RotateImage = New Bitmap(BarCodeImage.Height, BarCodeImage.Width, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
                    Dim BarCodePointR270(2) As Point
                    ' r270: upper-left lands at the bottom-left and the top edge runs up the left
                    ' side, a counter-clockwise quarter turn.
                    BarCodePointR270(0) = New Point(0, BarCodeImage.Width)
                    BarCodePointR270(1) = New Point(0, 0)
                    BarCodePointR270(2) = New Point(BarCodeImage.Height, BarCodeImage.Width)
                    Grap = Graphics.FromImage(RotateImage)
                    Grap.DrawImage(BarCodeImage, BarCodePointR270)
                    Grap.Dispose()
            End Select

            Return RotateImage
        End Function

#End Region
    End Class

#End Region

#Region "Code128"

    ''' <summary>
    ''' Code128 code sets
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum CodeSets
        ''' <summary>
        ''' Order matters for the default: a CODE128 whose StartChar was never set uses CodeA, the
        ''' first member.
        ''' </summary>
        CodeA
        CodeB
        CodeC
    End Enum

    ''' <summary>
    ''' Code128 BarCode
    ''' </summary>
    ''' <remarks></remarks>
    Public Class CODE128
        Inherits BarCodeBase
        ''' <summary>
        ''' The raw text to encode, escape-delimited keyword names included. It is kept between
        ''' calls so the parameterless DrawBarCode can redraw it.
        ''' </summary>
        Private ValueA As String
        ''' <summary>
        ''' Delimiter handed to GetElement when the value is split into elements; Nothing until set.
        ''' </summary>
        Private EscapeCharA As String
        ''' <summary>
        ''' Set selected by the start symbol; StringArrayToNumberArray begins decoding in it.
        ''' </summary>
        Private CodeSetA As CodeSets
        ''' <summary>
        ''' One row per symbol value 0–106. Column 0 is the value as text and columns 1, 2 and 3 are
        ''' what the symbol means in sets A, B and C. Column 4 lists the widths, in modules, of
        ''' alternating bar and space runs, starting with a bar.
        ''' </summary>
        Private BarSymbols(106, 4) As String


        ''' <summary>
        ''' Draw the barcode and make the image
        ''' </summary>
        ''' <param name="value">Value of the bar code.</param>
        ''' <returns>Drew barcode</returns>
        ''' <exception cref="System.ArgumentException"></exception>
        ''' <remarks></remarks>
        Public Function DrawBarCode(ByVal value As String) As Image
            ' The stored value replaces any earlier one and stays for later parameterless calls.
            ValueA = value
            Return DrawBarCode()
        End Function

        ''' <summary>
        ''' Draw the barcode and make the image
        ''' </summary>
        ''' <returns>Drew barcode</returns>
        ''' <exception cref="System.ArgumentException"></exception>
        ''' <remarks></remarks>
        Public Function DrawBarCode() As Image
            ' printCher starts as Nothing; the & operator treats it as empty when the first data
            ' character is appended.
            Dim printCher As String = Nothing
            Dim x As Integer
            If HeightA < 0 Then
                Throw New ArgumentException("Invalid height.")
            End If
            ' The pipeline runs text to tokens (start token first), then tokens to symbol values
            ' (check and stop appended), then values to a module string for GetBarCodeImage.
            Dim codeValue As String() = ValueToStringArray(ValueA)

            Dim codeNumber As Integer() = StringArrayToNumberArray(codeValue)
            Dim symbolValue As String = DataSymbolFromNumberArray(codeNumber)

            ' Only tokens of one or two characters reach the caption. Keyword tokens such as
            ' START(CODE C), CODE B, SHIFT or FNC1 are longer, so Continue For skips them and the
            ' caption shows only the data characters.
            For x = 0 To codeValue.GetUpperBound(0)
                Select Case codeValue(x).Length
                    Case 1

                    Case 2

                    Case Else
                        Continue For
                End Select
                printCher &= codeValue(x)
            Next

            ' Margins, colors and rotation all come from the base-class fields of this instance.
            Return MyBase.GetBarCodeImage(symbolValue, printCher)
        End Function


        ''' <summary>
        ''' Builds the module string. For each symbol value it reads the width digits in column 4
        ''' and writes that many "1" or "0" characters, alternating bar and space. The alternation
        ''' state carries across symbols, and each six-width pattern has an even number of runs, so
        ''' each of those symbols starts with a bar.
        ''' </summary>
        Private Function DataSymbolFromNumberArray(ByVal value As Integer()) As String
            Dim symbol As String
            Dim x, y, z As Integer
            Dim work As String
            ' Ten space modules of quiet zone; the closing ten are added after the loop.
            Dim ans As String = "0000000000"

            ' Starts as space so that the first toggle makes the first run a bar.
            symbol = "0"

            For x = 0 To value.GetUpperBound(0)
                ' Symbol values index the table directly, so a value outside 0–106 throws
                ' IndexOutOfRangeException. Example: 105 has widths 2,1,1,2,3,2 and becomes
                ' "11010011100", eleven modules.
                work = BarSymbols(value(x), 4)
                For y = 0 To work.Length - 1
                    If symbol = "0" Then
                        symbol = "1"
                    Else
                        symbol = "0"
                    End If
                    ' Each width digit becomes a repeat count, so widths 1–4 produce one to four
                    ' identical module characters.
                    For z = 0 To CInt(CStr(work(y))) - 1
                        ans &= symbol
                    Next
                Next

            Next

            ' The stop pattern at row 106 has seven widths and so ends on a bar, which puts this
            ' quiet zone right after a bar.
            ans &= "0000000000"

            Return ans
        End Function


        ''' <summary>
        ''' Splits the value into tokens. The first token is the start keyword for CodeSetA, keyword
        ''' names are kept whole, and every other element is broken into single characters.
        ''' </summary>
        Private Function ValueToStringArray(ByVal value As String) As String()
            Dim x, y As Integer
            ' Starts with one slot for the start token; every later token grows the array by one
            ' with ReDim Preserve.
            Dim ans As String() = New String(0) {}
            Dim element As String()
            Dim escapeStrings As String = Me.EscapeCharA


            ' The start keyword comes from StartChar, not from the text, so the property fixes the
            ' set the value begins in.
            Select Case Me.CodeSetA
                Case CodeSets.CodeA
                    ans(0) = "START(CODE A)"
                Case CodeSets.CodeB
                    ans(0) = "START(CODE B)"
                Case CodeSets.CodeC
                    ans(0) = "START(CODE C)"
            End Select

            ' The escape string is handed to GetElement, which returns the elements walked below.
            ' Only elements exactly equal to a keyword name are kept whole.
            element = ElviRen.infrastructure.ZenneRen.GetElement(value, escapeStrings)

            For x = 0 To element.GetUpperBound(0)
                ' Every keyword case does the same append. A new keyword needs its own Case;
                ' otherwise it falls to Case Else and is encoded character by character.
                Select Case element(x)
                    Case "FNC1"
                        ReDim Preserve ans(ans.GetUpperBound(0) + 1)
                        ans(ans.GetUpperBound(0)) = element(x)
                    Case "FNC2"
                        ReDim Preserve ans(ans.GetUpperBound(0) + 1)
                        ans(ans.GetUpperBound(0)) = element(x)
                    Case "FNC3"
                        ReDim Preserve ans(ans.GetUpperBound(0) + 1)
                        ans(ans.GetUpperBound(0)) = element(x)
                    Case "FNC4"
                        ReDim Preserve ans(ans.GetUpperBound(0) + 1)
                        ans(ans.GetUpperBound(0)) = element(x)
                    Case "SHIFT"
                        ReDim Preserve ans(ans.GetUpperBound(0) + 1)
                        ans(ans.GetUpperBound(0)) = element(x)
                    Case "CODE A"
                        ReDim Preserve ans(ans.GetUpperBound(0) + 1)
                        ans(ans.GetUpperBound(0)) = element(x)
                    Case "CODE B"
                        ReDim Preserve ans(ans.GetUpperBound(0) + 1)
                        ans(ans.GetUpperBound(0)) = element(x)
                    Case "CODE C"
                        ReDim Preserve ans(ans.GetUpperBound(0) + 1)
                        ans(ans.GetUpperBound(0)) = element(x)
                    Case "START(CODE A)"
                        ReDim Preserve ans(ans.GetUpperBound(0) + 1)
                        ans(ans.GetUpperBound(0)) = element(x)
                    Case "START(CODE B)"
                        ReDim Preserve ans(ans.GetUpperBound(0) + 1)
                        ans(ans.GetUpperBound(0)) = element(x)
                    Case "START(CODE C)"
                        ReDim Preserve ans(ans.GetUpperBound(0) + 1)
                        ans(ans.GetUpperBound(0)) = element(x)
                    Case "STOP"
                        ReDim Preserve ans(ans.GetUpperBound(0) + 1)
                        ans(ans.GetUpperBound(0)) = element(x)
                    Case Else
                        ' Non-keyword text becomes one token per character, each Char stored as a
                        ' one-character string.
                        For y = 0 To element(x).Length - 1
                            ReDim Preserve ans(ans.GetUpperBound(0) + 1)
                            ans(ans.GetUpperBound(0)) = element(x)(y)
                        Next
                End Select
            Next
            Return ans
        End Function


        ''' <summary>
        ''' Maps tokens to symbol values while tracking the active set, then appends the check value
        ''' and the stop value 106. x is the running weighted sum: the start value counts once, and
        ''' each following symbol value is multiplied by its position 1, 2, 3 and so on.
        ''' </summary>
        Private Function StringArrayToNumberArray(ByVal value As String()) As Integer()
            Dim ans(0) As Integer
            Dim x As Integer
            Dim weight As Integer
            Dim printCher As String = Nothing
            Dim codeSet, codeSetBck As CodeSets
            Dim shift As Boolean
            Dim change As Boolean

            x = 0
            ' Weight 1 belongs to the first symbol after the start.
            weight = 1

            Select Case value(0)
                Case "START(CODE A)"
                    codeSet = CodeSets.CodeA
                    ans(0) = 103
                Case "START(CODE B)"
                    codeSet = CodeSets.CodeB
                    ans(0) = 104
                Case "START(CODE C)"
                    codeSet = CodeSets.CodeC
                    ans(0) = 105
            End Select
            ' Seeds the sum with the start value itself; the CStr/CInt round trip leaves the
            ' number unchanged.
            x = CInt(CStr(ans(0)))

            For count As Integer = 1 To value.GetUpperBound(0)

                Select Case codeSet
                    ' Set C reads digits in pairs: characters collect in printCher until it holds
                    ' at least two, then the pair is looked up in column 3. A keyword token is
                    ' already long enough and is looked up at once when nothing is pending, so
                    ' "CODE B" in set C resolves to 100. A keyword arriving while one digit is
                    ' pending is joined to it, and the lookup throws.
                    Case CodeSets.CodeC
                        printCher &= value(count)
                        If printCher.Length >= 2 Then
                            ReDim Preserve ans(ans.GetUpperBound(0) + 1)
                            ans(ans.GetUpperBound(0)) = GetCharNumber(printCher, codeSet)
                            x += ans(ans.GetUpperBound(0)) * weight
                            weight += 1
                            change = True
                            ' A SHIFT applies to exactly one symbol: after that symbol is encoded,
                            ' the saved set is restored.
                            If shift Then
                                codeSet = codeSetBck
                                shift = False
                            End If
                        End If
                    Case Else
                        ' Sets A and B encode one token per symbol.
                        printCher = value(count)
                        ReDim Preserve ans(ans.GetUpperBound(0) + 1)
                        ans(ans.GetUpperBound(0)) = GetCharNumber(printCher, codeSet)
                        x += ans(ans.GetUpperBound(0)) * weight
                        weight += 1
                        change = True
                        If shift Then
                            codeSet = codeSetBck
                            shift = False
                        End If
                End Select

                ' After encoding, the token itself may change the set for the tokens that follow.
                ' In set C, printCher holds the accumulated text, so a keyword is recognized only
                ' when it arrived with no digit pending.
                Select Case printCher
                    Case "CODE A"
                        codeSet = CodeSets.CodeA
                    Case "CODE B"
                        codeSet = CodeSets.CodeB
                    Case "CODE C"
                        codeSet = CodeSets.CodeC
                    Case "SHIFT"
                        shift = True
                        codeSetBck = codeSet
                        ' SHIFT swaps between A and B and saves the previous set. In set C the set
                        ' is left as it is, but the saved set is still restored after the next
                        ' symbol.
                        Select Case codeSet
                            Case CodeSets.CodeA
                                codeSet = CodeSets.CodeB
                            Case CodeSets.CodeB
                                codeSet = CodeSets.CodeA
                        End Select
                End Select

                ' printCher is cleared only after a symbol was emitted, so a single pending set C
                ' digit carries into the next iteration to pair with the following one.
                If change Then
                    printCher = Nothing
                    change = False
                End If

            Next

            ReDim Preserve ans(ans.GetUpperBound(0) + 1)
            ' Check value: weighted sum modulo 103. Example: START(CODE C) with pairs "12" and
            ' "34" gives 105 + 12*1 + 34*2 = 185, and 185 mod 103 = 82. The final array is 105,
            ' 12, 34, 82, 106.
            ans(ans.GetUpperBound(0)) = x Mod 103

            ReDim Preserve ans(ans.GetUpperBound(0) + 1)
            ' Stop value, always the last element.
            ans(ans.GetUpperBound(0)) = 106

            Return ans
        End Function


        ''' <summary>
        ''' Finds a token's symbol value in the chosen set by scanning that set's column (1 for A, 2
        ''' for B, 3 for C) from the top and parsing column 0 of the first match. The same name can
        ''' sit on different rows per set: FNC4 is 101 in set A and 100 in set B.
        ''' </summary>
        Private Function GetCharNumber(ByVal Value As String, ByVal CodeSet As CodeSets) As Integer
            Dim x As Integer
            Dim ans As String = Nothing

            Select Case CodeSet

                Case CodeSets.CodeA
                    For x = 0 To 106
                        If BarSymbols(x, 1) = Value Then
                            ans = BarSymbols(x, 0)
                            Exit For
                        End If
                    Next

                Case CodeSets.CodeB
                    For x = 0 To 106
                        If BarSymbols(x, 2) = Value Then
                            ans = BarSymbols(x, 0)
                            Exit For
                        End If
                    Next

                Case CodeSets.CodeC
                    For x = 0 To 106
                        If BarSymbols(x, 3) = Value Then
                            ans = BarSymbols(x, 0)
                            Exit For
                        End If
                    Next

            End Select

            ' A miss leaves ans as Nothing, which fails this test, so an unknown token or pair
            ' throws ArgumentException.
            If ans <> "" Then
                Return CInt(ans)
            Else
                Throw New ArgumentException("Invalid Code.")
            End If
        End Function


        ''' <summary>
        ''' Same per-set scan as GetCharNumber, but returns the width pattern from column 4 instead
        ''' of the value.
        ''' </summary>
        Private Function CharSymbol(ByVal Value As String, ByVal CodeSet As CodeSets) As String
            Dim x As Integer
            Dim ans As String = Nothing
            Select Case CodeSet
                Case CodeSets.CodeA
                    For x = 0 To 106
                        If BarSymbols(x, 1) = Value Then
                            ans = BarSymbols(x, 4)
                            Exit For
                        End If
                    Next
                Case CodeSets.CodeB
                    For x = 0 To 106
                        If BarSymbols(x, 2) = Value Then
                            ans = BarSymbols(x, 4)
                            Exit For
                        End If
                    Next
                Case CodeSets.CodeC
                    For x = 0 To 106
                        If BarSymbols(x, 3) = Value Then
                            ans = BarSymbols(x, 4)
                            Exit For
                        End If
                    Next
            End Select

            If ans <> "" Then
                Return ans
            Else
                Throw New ArgumentException("Invalid Code.")
            End If
        End Function


        ''' <summary>
        ''' Fills the 107-row table. Column 3 holds the digit pairs "00" to "99" on rows 0–99.
        ''' Columns 1 and 2 share printable characters on rows 0–63; after that, set A holds control
        ''' characters and set B lower-case letters and symbols. From row 96 the rows carry keyword
        ''' names, which differ by set on rows 100 and 101.
        ''' </summary>
        Private Sub IniBarSymbols()
            BarSymbols(0, 0) = "0"
            BarSymbols(0, 1) = " "
            BarSymbols(0, 2) = " "
            BarSymbols(0, 3) = "00"
            BarSymbols(0, 4) = "212222"

            BarSymbols(1, 0) = "1"
            BarSymbols(1, 1) = "!"
            BarSymbols(1, 2) = "!"
            BarSymbols(1, 3) = "01"
            BarSymbols(1, 4) = "222122"

            BarSymbols(2, 0) = "2"
            BarSymbols(2, 1) = ControlChars.Quote
            BarSymbols(2, 2) = ControlChars.Quote
            BarSymbols(2, 3) = "02"
            BarSymbols(2, 4) = "222221"

            BarSymbols(3, 0) = "3"
            BarSymbols(3, 1) = "#"
            BarSymbols(3, 2) = "#"
            BarSymbols(3, 3) = "03"
            BarSymbols(3, 4) = "121223"

            BarSymbols(4, 0) = "4"
            BarSymbols(4, 1) = "$"
            BarSymbols(4, 2) = "$"
            BarSymbols(4, 3) = "04"
            BarSymbols(4, 4) = "121322"

            BarSymbols(5, 0) = "5"
            BarSymbols(5, 1) = "%"
            BarSymbols(5, 2) = "%"
            BarSymbols(5, 3) = "05"
            BarSymbols(5, 4) = "131222"

            BarSymbols(6, 0) = "6"
            BarSymbols(6, 1) = "&"
            BarSymbols(6, 2) = "&"
            BarSymbols(6, 3) = "06"
            BarSymbols(6, 4) = "122213"

            BarSymbols(7, 0) = "7"
            BarSymbols(7, 1) = "'"
            BarSymbols(7, 2) = "'"
            BarSymbols(7, 3) = "07"
            BarSymbols(7, 4) = "122312"

            BarSymbols(8, 0) = "8"
            BarSymbols(8, 1) = "("
            BarSymbols(8, 2) = "("
            BarSymbols(8, 3) = "08"
            BarSymbols(8, 4) = "132212"

            BarSymbols(9, 0) = "9"
            BarSymbols(9, 1) = ")"
            BarSymbols(9, 2) = ")"
            BarSymbols(9, 3) = "09"
            BarSymbols(9, 4) = "221213"

            BarSymbols(10, 0) = "10"
            BarSymbols(10, 1) = "*"
            BarSymbols(10, 2) = "*"
            BarSymbols(10, 3) = "10"
            BarSymbols(10, 4) = "221312"

            BarSymbols(11, 0) = "11"
            BarSymbols(11, 1) = "+"
            BarSymbols(11, 2) = "+"
            BarSymbols(11, 3) = "11"
            BarSymbols(11, 4) = "231212"

            BarSymbols(12, 0) = "12"
            BarSymbols(12, 1) = ","
            BarSymbols(12, 2) = ","
            BarSymbols(12, 3) = "12"
            BarSymbols(12, 4) = "112232"

            BarSymbols(13, 0) = "13"
            BarSymbols(13, 1) = "-"
            BarSymbols(13, 2) = "-"
            BarSymbols(13, 3) = "13"
            BarSymbols(13, 4) = "122132"

            BarSymbols(14, 0) = "14"
            BarSymbols(14, 1) = "."
            BarSymbols(14, 2) = "."
            BarSymbols(14, 3) = "14"
            BarSymbols(14, 4) = "122231"

            BarSymbols(15, 0) = "15"
            BarSymbols(15, 1) = "/"
            BarSymbols(15, 2) = "/"
            BarSymbols(15, 3) = "15"
            BarSymbols(15, 4) = "113222"

            BarSymbols(16, 0) = "16"
            BarSymbols(16, 1) = "0"
            BarSymbols(16, 2) = "0"
            BarSymbols(16, 3) = "16"
            BarSymbols(16, 4) = "123122"

            BarSymbols(17, 0) = "17"
            BarSymbols(17, 1) = "1"
            BarSymbols(17, 2) = "1"
            BarSymbols(17, 3) = "17"
            BarSymbols(17, 4) = "123221"

            BarSymbols(18, 0) = "18"
            BarSymbols(18, 1) = "2"
            BarSymbols(18, 2) = "2"
            BarSymbols(18, 3) = "18"
            BarSymbols(18, 4) = "223211"

            BarSymbols(19, 0) = "19"
            BarSymbols(19, 1) = "3"
            BarSymbols(19, 2) = "3"
            BarSymbols(19, 3) = "19"
            BarSymbols(19, 4) = "221132"

            BarSymbols(20, 0) = "20"
            BarSymbols(20, 1) = "4"
            BarSymbols(20, 2) = "4"
            BarSymbols(20, 3) = "20"
            BarSymbols(20, 4) = "221231"

            BarSymbols(21, 0) = "21"
            BarSymbols(21, 1) = "5"
            BarSymbols(21, 2) = "5"
            BarSymbols(21, 3) = "21"
            BarSymbols(21, 4) = "213212"

            BarSymbols(22, 0) = "22"
            BarSymbols(22, 1) = "6"
            BarSymbols(22, 2) = "6"
            BarSymbols(22, 3) = "22"
            BarSymbols(22, 4) = "223112"

            BarSymbols(23, 0) = "23"
            BarSymbols(23, 1) = "7"
            BarSymbols(23, 2) = "7"
            BarSymbols(23, 3) = "23"
            BarSymbols(23, 4) = "312131"

            BarSymbols(24, 0) = "24"
            BarSymbols(24, 1) = "8"
            BarSymbols(24, 2) = "8"
            BarSymbols(24, 3) = "24"
            BarSymbols(24, 4) = "311222"

            BarSymbols(25, 0) = "25"
            BarSymbols(25, 1) = "9"
            BarSymbols(25, 2) = "9"
            BarSymbols(25, 3) = "25"
            BarSymbols(25, 4) = "321122"

            BarSymbols(26, 0) = "26"
            BarSymbols(26, 1) = ":"
            BarSymbols(26, 2) = ":"
            BarSymbols(26, 3) = "26"
            BarSymbols(26, 4) = "321221"

            BarSymbols(27, 0) = "27"
            BarSymbols(27, 1) = ";"
            BarSymbols(27, 2) = ";"
            BarSymbols(27, 3) = "27"
            BarSymbols(27, 4) = "312212"

            BarSymbols(28, 0) = "28"
            BarSymbols(28, 1) = "<"
            BarSymbols(28, 2) = "<"
            BarSymbols(28, 3) = "28"
            BarSymbols(28, 4) = "322112"

            BarSymbols(29, 0) = "29"
            BarSymbols(29, 1) = "="
            BarSymbols(29, 2) = "="
            BarSymbols(29, 3) = "29"
            BarSymbols(29, 4) = "322211"

            BarSymbols(30, 0) = "30"
            BarSymbols(30, 1) = ">"
            BarSymbols(30, 2) = ">"
            BarSymbols(30, 3) = "30"
            BarSymbols(30, 4) = "212123"

            BarSymbols(31, 0) = "31"
            BarSymbols(31, 1) = "?"
            BarSymbols(31, 2) = "?"
            BarSymbols(31, 3) = "31"
            BarSymbols(31, 4) = "212321"

            BarSymbols(32, 0) = "32"
            BarSymbols(32, 1) = "@"
            BarSymbols(32, 2) = "@"
            BarSymbols(32, 3) = "32"
            BarSymbols(32, 4) = "232121"

            BarSymbols(33, 0) = "33"
            BarSymbols(33, 1) = "A"
            BarSymbols(33, 2) = "A"
            BarSymbols(33, 3) = "33"
            BarSymbols(33, 4) = "111323"

            BarSymbols(34, 0) = "34"
            BarSymbols(34, 1) = "B"
            BarSymbols(34, 2) = "B"
            BarSymbols(34, 3) = "34"
            BarSymbols(34, 4) = "131123"

            BarSymbols(35, 0) = "35"
            BarSymbols(35, 1) = "C"
            BarSymbols(35, 2) = "C"
            BarSymbols(35, 3) = "35"
            BarSymbols(35, 4) = "131321"

            BarSymbols(36, 0) = "36"
            BarSymbols(36, 1) = "D"
            BarSymbols(36, 2) = "D"
            BarSymbols(36, 3) = "36"
            BarSymbols(36, 4) = "112313"

            BarSymbols(37, 0) = "37"
            BarSymbols(37, 1) = "E"
            BarSymbols(37, 2) = "E"
            BarSymbols(37, 3) = "37"
            BarSymbols(37, 4) = "132113"

            BarSymbols(38, 0) = "38"
            BarSymbols(38, 1) = "F"
            BarSymbols(38, 2) = "F"
            BarSymbols(38, 3) = "38"
            BarSymbols(38, 4) = "132311"

            BarSymbols(39, 0) = "39"
            BarSymbols(39, 1) = "G"
            BarSymbols(39, 2) = "G"
            BarSymbols(39, 3) = "39"
            BarSymbols(39, 4) = "211313"

            BarSymbols(40, 0) = "40"
            BarSymbols(40, 1) = "H"
            BarSymbols(40, 2) = "H"
            BarSymbols(40, 3) = "40"
            BarSymbols(40, 4) = "231113"

            BarSymbols(41, 0) = "41"
            BarSymbols(41, 1) = "I"
            BarSymbols(41, 2) = "I"
            BarSymbols(41, 3) = "41"
            BarSymbols(41, 4) = "231311"

            BarSymbols(42, 0) = "42"
            BarSymbols(42, 1) = "J"
            BarSymbols(42, 2) = "J"
            BarSymbols(42, 3) = "42"
            BarSymbols(42, 4) = "112133"

            BarSymbols(43, 0) = "43"
            BarSymbols(43, 1) = "K"
            BarSymbols(43, 2) = "K"
            BarSymbols(43, 3) = "43"
            BarSymbols(43, 4) = "112331"

            BarSymbols(44, 0) = "44"
            BarSymbols(44, 1) = "L"
            BarSymbols(44, 2) = "L"
            BarSymbols(44, 3) = "44"
            BarSymbols(44, 4) = "132131"

            BarSymbols(45, 0) = "45"
            BarSymbols(45, 1) = "M"
            BarSymbols(45, 2) = "M"
            BarSymbols(45, 3) = "45"
            BarSymbols(45, 4) = "113123"

            BarSymbols(46, 0) = "46"
            BarSymbols(46, 1) = "N"
            BarSymbols(46, 2) = "N"
            BarSymbols(46, 3) = "46"
            BarSymbols(46, 4) = "113321"

            BarSymbols(47, 0) = "47"
            BarSymbols(47, 1) = "O"
            BarSymbols(47, 2) = "O"
            BarSymbols(47, 3) = "47"
            BarSymbols(47, 4) = "133121"

            BarSymbols(48, 0) = "48"
            BarSymbols(48, 1) = "P"
            BarSymbols(48, 2) = "P"
            BarSymbols(48, 3) = "48"
            BarSymbols(48, 4) = "313121"

            BarSymbols(49, 0) = "49"
            BarSymbols(49, 1) = "Q"
            BarSymbols(49, 2) = "Q"
            BarSymbols(49, 3) = "49"
            BarSymbols(49, 4) = "211331"

            BarSymbols(50, 0) = "50"
            BarSymbols(50, 1) = "R"
            BarSymbols(50, 2) = "R"
            BarSymbols(50, 3) = "50"
            BarSymbols(50, 4) = "231131"

            BarSymbols(51, 0) = "51"
            BarSymbols(51, 1) = "S"
            BarSymbols(51, 2) = "S"
            BarSymbols(51, 3) = "51"
            BarSymbols(51, 4) = "213113"

            BarSymbols(52, 0) = "52"
            BarSymbols(52, 1) = "T"
            BarSymbols(52, 2) = "T"
            BarSymbols(52, 3) = "52"
            BarSymbols(52, 4) = "213311"

            BarSymbols(53, 0) = "53"
            BarSymbols(53, 1) = "U"
            BarSymbols(53, 2) = "U"
            BarSymbols(53, 3) = "53"
            BarSymbols(53, 4) = "213131"

            BarSymbols(54, 0) = "54"
            BarSymbols(54, 1) = "V"
            BarSymbols(54, 2) = "V"
            BarSymbols(54, 3) = "54"
            BarSymbols(54, 4) = "311123"

            BarSymbols(55, 0) = "55"
            BarSymbols(55, 1) = "W"
            BarSymbols(55, 2) = "W"
            BarSymbols(55, 3) = "55"
            BarSymbols(55, 4) = "311321"

            BarSymbols(56, 0) = "56"
            BarSymbols(56, 1) = "X"
            BarSymbols(56, 2) = "X"
            BarSymbols(56, 3) = "56"
            BarSymbols(56, 4) = "331121"

            BarSymbols(57, 0) = "57"
            BarSymbols(57, 1) = "Y"
            BarSymbols(57, 2) = "Y"
            BarSymbols(57, 3) = "57"
            BarSymbols(57, 4) = "312113"

            BarSymbols(58, 0) = "58"
            BarSymbols(58, 1) = "Z"
            BarSymbols(58, 2) = "Z"
            BarSymbols(58, 3) = "58"
            BarSymbols(58, 4) = "312311"

            BarSymbols(59, 0) = "59"
            BarSymbols(59, 1) = "["
            BarSymbols(59, 2) = "["
            BarSymbols(59, 3) = "59"
            BarSymbols(59, 4) = "332111"

            BarSymbols(60, 0) = "60"
            BarSymbols(60, 1) = "\"
            BarSymbols(60, 2) = "\"
            BarSymbols(60, 3) = "60"
            BarSymbols(60, 4) = "314111"

            BarSymbols(61, 0) = "61"
            BarSymbols(61, 1) = "]"
            BarSymbols(61, 2) = "]"
            BarSymbols(61, 3) = "61"
            BarSymbols(61, 4) = "221411"

            BarSymbols(62, 0) = "62"
            BarSymbols(62, 1) = "^"
            BarSymbols(62, 2) = "^"
            BarSymbols(62, 3) = "62"
            BarSymbols(62, 4) = "431111"

            BarSymbols(63, 0) = "63"
            BarSymbols(63, 1) = "_"
            BarSymbols(63, 2) = "_"
            BarSymbols(63, 3) = "63"
            BarSymbols(63, 4) = "111224"

            BarSymbols(64, 0) = "64"
            BarSymbols(64, 1) = ControlChars.NullChar
            BarSymbols(64, 2) = "`"
            BarSymbols(64, 3) = "64"
            BarSymbols(64, 4) = "111422"

            BarSymbols(65, 0) = "65"
            BarSymbols(65, 1) = ChrW(1)
            BarSymbols(65, 2) = "a"
            BarSymbols(65, 3) = "65"
            BarSymbols(65, 4) = "121124"

            BarSymbols(66, 0) = "66"
            BarSymbols(66, 1) = ChrW(2)
            BarSymbols(66, 2) = "b"
            BarSymbols(66, 3) = "66"
            BarSymbols(66, 4) = "121421"

            BarSymbols(67, 0) = "67"
            BarSymbols(67, 1) = ChrW(3)
            BarSymbols(67, 2) = "c"
            BarSymbols(67, 3) = "67"
            BarSymbols(67, 4) = "141122"

            BarSymbols(68, 0) = "68"
            BarSymbols(68, 1) = ChrW(4)
            BarSymbols(68, 2) = "d"
            BarSymbols(68, 3) = "68"
            BarSymbols(68, 4) = "141221"

            BarSymbols(69, 0) = "69"
            BarSymbols(69, 1) = ChrW(5)
            BarSymbols(69, 2) = "e"
            BarSymbols(69, 3) = "69"
            BarSymbols(69, 4) = "112214"

            BarSymbols(70, 0) = "70"
            BarSymbols(70, 1) = ChrW(6)
            BarSymbols(70, 2) = "f"
            BarSymbols(70, 3) = "70"
            BarSymbols(70, 4) = "112412"

            BarSymbols(71, 0) = "71"
            BarSymbols(71, 1) = ChrW(7)
            BarSymbols(71, 2) = "g"
            BarSymbols(71, 3) = "71"
            BarSymbols(71, 4) = "122114"

            BarSymbols(72, 0) = "72"
            BarSymbols(72, 1) = ControlChars.Back
            BarSymbols(72, 2) = "h"
            BarSymbols(72, 3) = "72"
            BarSymbols(72, 4) = "122411"

            BarSymbols(73, 0) = "73"
            BarSymbols(73, 1) = ControlChars.Tab
            BarSymbols(73, 2) = "i"
            BarSymbols(73, 3) = "73"
            BarSymbols(73, 4) = "142112"

            BarSymbols(74, 0) = "74"
            BarSymbols(74, 1) = ControlChars.Lf
            BarSymbols(74, 2) = "j"
            BarSymbols(74, 3) = "74"
            BarSymbols(74, 4) = "142211"

            BarSymbols(75, 0) = "75"
            BarSymbols(75, 1) = ControlChars.VerticalTab
            BarSymbols(75, 2) = "k"
            BarSymbols(75, 3) = "75"
            BarSymbols(75, 4) = "241211"

            BarSymbols(76, 0) = "76"
            BarSymbols(76, 1) = ControlChars.FormFeed
            BarSymbols(76, 2) = "l"
            BarSymbols(76, 3) = "76"
            BarSymbols(76, 4) = "221114"

            BarSymbols(77, 0) = "77"
            BarSymbols(77, 1) = ControlChars.Cr
            BarSymbols(77, 2) = "m"
            BarSymbols(77, 3) = "77"
            BarSymbols(77, 4) = "413111"

            BarSymbols(78, 0) = "78"
            BarSymbols(78, 1) = ChrW(14)
            BarSymbols(78, 2) = "n"
            BarSymbols(78, 3) = "78"
            BarSymbols(78, 4) = "241112"

            BarSymbols(79, 0) = "79"
            BarSymbols(79, 1) = ChrW(15)
            BarSymbols(79, 2) = "o"
            BarSymbols(79, 3) = "79"
            BarSymbols(79, 4) = "134111"

            BarSymbols(80, 0) = "80"
            BarSymbols(80, 1) = ChrW(16)
            BarSymbols(80, 2) = "p"
            BarSymbols(80, 3) = "80"
            BarSymbols(80, 4) = "111242"

            BarSymbols(81, 0) = "81"
            BarSymbols(81, 1) = ChrW(17)
            BarSymbols(81, 2) = "q"
            BarSymbols(81, 3) = "81"
            BarSymbols(81, 4) = "121142"

            BarSymbols(82, 0) = "82"
            BarSymbols(82, 1) = ChrW(18)
            BarSymbols(82, 2) = "r"
            BarSymbols(82, 3) = "82"
            BarSymbols(82, 4) = "121241"

            BarSymbols(83, 0) = "83"
            BarSymbols(83, 1) = ChrW(19)
            BarSymbols(83, 2) = "s"
            BarSymbols(83, 3) = "83"
            BarSymbols(83, 4) = "114212"

            BarSymbols(84, 0) = "84"
            BarSymbols(84, 1) = ChrW(20)
            BarSymbols(84, 2) = "t"
            BarSymbols(84, 3) = "84"
            BarSymbols(84, 4) = "124112"

            BarSymbols(85, 0) = "85"
            BarSymbols(85, 1) = ChrW(21)
            BarSymbols(85, 2) = "u"
            BarSymbols(85, 3) = "85"
            BarSymbols(85, 4) = "124211"

            BarSymbols(86, 0) = "86"
            BarSymbols(86, 1) = ChrW(22)
            BarSymbols(86, 2) = "v"
            BarSymbols(86, 3) = "86"
            BarSymbols(86, 4) = "411212"

            BarSymbols(87, 0) = "87"
            BarSymbols(87, 1) = ChrW(23)
            BarSymbols(87, 2) = "w"
            BarSymbols(87, 3) = "87"
            BarSymbols(87, 4) = "421112"

            BarSymbols(88, 0) = "88"
            BarSymbols(88, 1) = ChrW(24)
            BarSymbols(88, 2) = "x"
            BarSymbols(88, 3) = "88"
            BarSymbols(88, 4) = "421211"

            BarSymbols(89, 0) = "89"
            BarSymbols(89, 1) = ChrW(25)
            BarSymbols(89, 2) = "y"
            BarSymbols(89, 3) = "89"
            BarSymbols(89, 4) = "212141"

            BarSymbols(90, 0) = "90"
            BarSymbols(90, 1) = ChrW(26)
            BarSymbols(90, 2) = "z"
            BarSymbols(90, 3) = "90"
            BarSymbols(90, 4) = "214121"

            BarSymbols(91, 0) = "91"
            BarSymbols(91, 1) = ChrW(27)
            BarSymbols(91, 2) = "{"
            BarSymbols(91, 3) = "91"
            BarSymbols(91, 4) = "412121"

            BarSymbols(92, 0) = "92"
            BarSymbols(92, 1) = ChrW(28)
            BarSymbols(92, 2) = "|"
            BarSymbols(92, 3) = "92"
            BarSymbols(92, 4) = "111143"

            BarSymbols(93, 0) = "93"
            BarSymbols(93, 1) = ChrW(29)
            BarSymbols(93, 2) = "}"
            BarSymbols(93, 3) = "93"
            BarSymbols(93, 4) = "111341"

            BarSymbols(94, 0) = "94"
            BarSymbols(94, 1) = ChrW(30)
            BarSymbols(94, 2) = "~"
            BarSymbols(94, 3) = "94"
            BarSymbols(94, 4) = "131141"

            BarSymbols(95, 0) = "95"
            BarSymbols(95, 1) = ChrW(31)
            BarSymbols(95, 2) = ChrW(127)
            BarSymbols(95, 3) = "95"
            BarSymbols(95, 4) = "114113"

            BarSymbols(96, 0) = "96"
            BarSymbols(96, 1) = "FNC3"
            BarSymbols(96, 2) = "FNC3"
            BarSymbols(96, 3) = "96"
            BarSymbols(96, 4) = "114311"

            BarSymbols(97, 0) = "97"
            BarSymbols(97, 1) = "FNC2"
            BarSymbols(97, 2) = "FNC2"
            BarSymbols(97, 3) = "97"
            BarSymbols(97, 4) = "411113"

            BarSymbols(98, 0) = "98"
            BarSymbols(98, 1) = "SHIFT"
            BarSymbols(98, 2) = "SHIFT"
            BarSymbols(98, 3) = "98"
            BarSymbols(98, 4) = "411311"

            BarSymbols(99, 0) = "99"
            BarSymbols(99, 1) = "CODE C"
            BarSymbols(99, 2) = "CODE C"
            BarSymbols(99, 3) = "99"
            BarSymbols(99, 4) = "113141"

            BarSymbols(100, 0) = "100"
            BarSymbols(100, 1) = "CODE B"
            BarSymbols(100, 2) = "FNC4"
            BarSymbols(100, 3) = "CODE B"
            BarSymbols(100, 4) = "114131"

            BarSymbols(101, 0) = "101"
            BarSymbols(101, 1) = "FNC4"
            BarSymbols(101, 2) = "CODE A"
            BarSymbols(101, 3) = "CODE A"
            BarSymbols(101, 4) = "311141"

            BarSymbols(102, 0) = "102"
            BarSymbols(102, 1) = "FNC1"
            BarSymbols(102, 2) = "FNC1"
            BarSymbols(102, 3) = "FNC1"
            BarSymbols(102, 4) = "411131"

            BarSymbols(103, 0) = "103"
            BarSymbols(103, 1) = "START(CODE A)"
            BarSymbols(103, 2) = "START(CODE A)"
            BarSymbols(103, 3) = "START(CODE A)"
            BarSymbols(103, 4) = "211412"

            BarSymbols(104, 0) = "104"
            BarSymbols(104, 1) = "START(CODE B)"
            BarSymbols(104, 2) = "START(CODE B)"
            BarSymbols(104, 3) = "START(CODE B)"
            BarSymbols(104, 4) = "211214"

            BarSymbols(105, 0) = "105"
            BarSymbols(105, 1) = "START(CODE C)"
            BarSymbols(105, 2) = "START(CODE C)"
            BarSymbols(105, 3) = "START(CODE C)"
            BarSymbols(105, 4) = "211232"

            BarSymbols(106, 0) = "106"
            BarSymbols(106, 1) = "STOP"
            BarSymbols(106, 2) = "STOP"
            BarSymbols(106, 3) = "STOP"
            BarSymbols(106, 4) = "2331112"
        End Sub

        ''' <summary>
        ''' The lookup table is built per instance in the constructor, so each CODE128 carries its
        ''' own copy.
        ''' </summary>
        Public Sub New()
            IniBarSymbols()
        End Sub

        ''' <summary>
        ''' The value of the bar code.  
        ''' </summary> 
        ''' <remarks></remarks>
        Public Property Value() As String
            Get
                Return ValueA
            End Get
            Set(ByVal value As String)
                ValueA = value
            End Set
        End Property

        ''' <summary>
        ''' Delimiter for keyword names inside Value; Nothing until set.
        ''' </summary>
        Public Property EscapeChar() As String
            Get
                Return EscapeCharA
            End Get
            Set(ByVal value As String)
                EscapeCharA = value
            End Set
        End Property

        ''' <summary>
        ''' Chooses the start symbol and the set decoding begins in; defaults to CodeA.
        ''' </summary>
        Public Property StartChar() As CodeSets
            Get
                Return CodeSetA
            End Get
            Set(ByVal value As CodeSets)
                CodeSetA = value
            End Set
        End Property

    End Class

#End Region

#Region "Gs1-128"


    ''' <summary>
    ''' Draws a fixed-layout value of at least 44 characters as a CODE128 symbol beginning with FNC1
    ''' in set C. It then writes a two-line caption of its own under the bars and rotates the
    ''' result. With CheckSum on, the whole value is first verified with M10W3 on its last digit.
    ''' </summary>
    Public Class EAN128_91
        Inherits BarCodeBase
        ''' <summary>
        ''' Text encoded after FNC1. The caption reads positions 0 through 43, so the value must be
        ''' at least 44 characters long.
        ''' </summary>
        Private ValueA As String
        ''' <summary>
        ''' When True, the last character must be the M10W3 check digit of everything before it.
        ''' </summary>
        Private CheckSumA As Boolean = True
        ''' <summary>
        '''  Draw the barcode and make the image
        ''' </summary>
        ''' <param name="value">Value of the bar code.</param>
        ''' <returns>Drew barcode</returns>
        ''' <exception cref="System.ArgumentException"></exception>
        ''' <remarks></remarks>
        Public Function DrawBarCode(ByVal value As String) As Image
            ValueA = value
            Return DrawBarCode()
        End Function

        ''' <summary>
        '''  Draw the barcode and make the image
        ''' </summary>
        ''' <returns>Drew barcode</returns>
        ''' <exception cref="System.ArgumentException"></exception>
        ''' <remarks></remarks>
        Public Function DrawBarCode() As Image
            ' A fresh CODE128 per call, so nothing from earlier draws carries over. This object's
            ' base-class settings are copied onto it below.
            Dim Code128 As New CODE128

            ' The string overload verifies. A value containing non-digits throws during the digit
            ' conversion rather than returning False.
            If CheckSumA AndAlso Not VerifiM10W3(ValueA) Then
                Throw New ArgumentException("Invalid check digit.")
            End If

            Code128.BackColor = BackColorA
            Code128.ForeColor = ForeColorA

            Code128.LeftMargin = LeftMargin
            Code128.RightMargin = RightMargin
            Code128.TopMargin = TopMargin
            ' Moves 25 pixels from bar height to bottom margin, which keeps the total image height
            ' at Height + TopMargin + BottomMargin while reserving a band for the caption. A
            ' Height below 25 makes the inner height negative, and the inner DrawBarCode throws.
            Code128.BottomMargin = BottomMargin + 25

            Code128.Height = Height - 25
            ' Set C encodes the digits in pairs. FNC1 is written between two copies of the
            ' EscapeChar set two lines below.
            Code128.StartChar = CodeSets.CodeC
            Code128.Value = "*FNC1*" & ValueA
            Code128.EscapeChar = "*"
            ' The inner caption is off; this method draws its own two-line caption into the
            ' reserved band.
            Code128.WithValueChar = False
            ' The inner symbol stays unrotated so that the caption can be placed by fixed
            ' coordinates. Rotation is applied at the end, to bars and caption together.
            Code128.Rotation = Rotations.r0

            Dim img As Image = Code128.DrawBarCode
            ' Caption by fixed positions. First line: the first two characters in parentheses,
            ' then six, a dash and 22 characters. After a line break: six, one, six and one
            ' characters separated by dashes. Positions run to index 43, so a shorter value makes
            ' Substring throw.
            Dim printCher As String = "("
            printCher &= ValueA.Substring(0, 2)
            printCher &= ")"
            printCher &= ValueA.Substring(2, 6)
            printCher &= "-"
            printCher &= ValueA.Substring(8, 22)
            printCher &= ControlChars.CrLf
            printCher &= ValueA.Substring(30, 6)
            printCher &= "-"
            printCher &= ValueA.Substring(36, 1)
            printCher &= "-"
            printCher &= ValueA.Substring(37, 6)
            printCher &= "-"
            printCher &= ValueA.Substring(43, 1)

            Dim Grap As Graphics = Graphics.FromImage(img)
            Dim Font As New Font(FontFamily.GenericMonospace, 10)
            Dim b As New SolidBrush(ForeColorA)
            Dim printCherSize As SizeF = Grap.MeasureString(printCher, Font)

            ' Placed 10 pixels right of the left margin, at row TopMargin + Height - 25. That is
            ' the first row below the inner bars, whose last row is one above it.
            Grap.DrawString(printCher, Font, b, New RectangleF(LeftMargin + 10, TopMargin + Height - 25, printCherSize.Width, printCherSize.Height))
            Font.Dispose()
            b.Dispose()
            Grap.Dispose()

            Dim RotateImage As Bitmap = Nothing

            ' Same three-point rotation as GetBarCodeImage, applied to the captioned image.
            Select Case RotationA
                Case Rotations.r0
                    Return img
                Case Rotations.r90
                    RotateImage = New Bitmap(img.Height, img.Width, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
                    Dim BarCodePointR90(2) As Point
                    BarCodePointR90(0) = New Point(img.Height, 0)
                    BarCodePointR90(1) = New Point(img.Height, img.Width)
                    BarCodePointR90(2) = New Point(0, 0)
                    Grap = Graphics.FromImage(RotateImage)
                    Grap.DrawImage(img, BarCodePointR90)
                    Grap.Dispose()
                Case Rotations.r180
                    RotateImage = New Bitmap(img.Width, img.Height, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
                    Dim BarCodePointR180(2) As Point
                    BarCodePointR180(0) = New Point(img.Width, img.Height)
                    BarCodePointR180(1) = New Point(0, img.Height)
                    BarCodePointR180(2) = New Point(img.Width, 0)
                    Grap = Graphics.FromImage(RotateImage)
                    Grap.DrawImage(img, BarCodePointR180)
                    Grap.Dispose()
                Case Rotations.r270
                    RotateImage = New Bitmap(img.Height, img.Width, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
                    Dim BarCodePointR270(2) As Point
                    BarCodePointR270(0) = New Point(0, img.Width)
                    BarCodePointR270(1) = New Point(0, 0)
                    BarCodePointR270(2) = New Point(img.Height, img.Width)
                    Grap = Graphics.FromImage(RotateImage)
                    Grap.DrawImage(img, BarCodePointR270)
                    Grap.Dispose()
            End Select

            Return RotateImage
        End Function

        ''' <summary>
        ''' The value of the bar code. 
        ''' </summary>
        ''' <returns>String. </returns>
        ''' <remarks></remarks>
        Public Property Value() As String
            Get
                Return ValueA
            End Get
            Set(ByVal value As String)
                ValueA = value
            End Set
        End Property
        ''' <summary>
        ''' Check digit
        ''' </summary>
        ''' <returns>True=make a checksum,False=no checksum</returns>
        ''' <remarks></remarks>
        Public Property CheckSum() As Boolean
            Get
                Return CheckSumA
            End Get
            Set(ByVal value As Boolean)
                CheckSumA = value
            End Set
        End Property
    End Class

#End Region


#Region "Code39"

    ''' <summary>
    ''' Code39 BarCode
    ''' </summary>
    ''' <remarks></remarks>
    Public Class CODE39
        Inherits BarCodeBase
        ''' <summary>
        ''' Full text to draw, start and stop asterisks included; the caption shows it unchanged.
        ''' </summary>
        Private ValueA As String
        ''' <summary>
        ''' When True, DrawBarCode requires the check character just before the closing asterisk.
        ''' </summary>
        Private CheckSumA As Boolean = True
        ''' <summary>
        ''' 44 rows. Column 0 is the check value, column 1 the character, and column 2 its 15-module
        ''' pattern ("1" bar, "0" space). Row 43 is the asterisk, with value -1.
        ''' </summary>
        Private BarSymbols(43, 2) As String

        ''' <summary>
        ''' Verification check digit
        ''' </summary>
        ''' <param name="Value">Value includes the checksum. Value Must be 19digit or less of the alphanumeric</param>
        ''' <returns>Boolean.true=OK.false=NG</returns>
        ''' <exception cref="System.ArgumentException"></exception> 
        ''' <remarks></remarks>
        Public Function VerifiM43(ByVal Value As String) As Boolean
            ' Expects the check character second from the end, just before the closing asterisk.
            ' It is cut out and the rest is recomputed: "*ABL*" yields "L" and "*AB*", whose check
            ' is L, so the result is True.
            Dim CheckDigit As String
            CheckDigit = Value.Substring(Value.Length - 2, 1)
            Value = Value.Remove(Value.Length - 2, 1)

            If CheckDigit = CalcM43(Value) Then
                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' Add a check digit
        ''' </summary>
        ''' <param name="Value">Value includes the checksum. Value Must be 19digit or less of the alphanumeric</param>
        ''' <returns>Value with a check digit</returns>
        ''' <remarks></remarks>
        Public Function AddM43(ByVal Value As String) As String
            ' Inserts the computed character before the last one: "*AB*" becomes "*ABL*". The
            ' value must already carry both asterisks, which CalcM43 enforces.
            Dim CheckDigit As String
            CheckDigit = CalcM43(Value)
            Value = Value.Insert(Value.Length - 1, CheckDigit)
            Return Value
        End Function

        ''' <summary>
        ''' Calculate the checksum for M43 method.
        ''' </summary>
        ''' <param name="Value">Value includes no checksum. Value Must be 19digit or less of the alphanumeric</param>
        ''' <returns>String of the check digit</returns>
        ''' <exception cref="System.ArgumentException"></exception>
        ''' <remarks></remarks>
        Public Function CalcM43(ByVal Value As String) As String
            Dim x, a As Integer

            ' At least a start, one character and a stop are needed; "**" and shorter strings
            ' throw.
            If Value.Length < 3 Then
                Throw New ArgumentException("No data.")
            End If

            ' Both the first and the last character must be asterisks.
            If CStr(Value(0)) <> "*" Or CStr(Value(Value.Length - 1)) <> "*" Then
                Throw New ArgumentException("No start code or stop code.")
            End If

            ' Sums the values of the characters between the asterisks. An inner asterisk throws,
            ' because its table value -1 is also CdNumber's not-found marker. Example "*AB*": A is
            ' 10 and B is 11, so the sum is 21.
            For x = 1 To Value.Length - 2
                a += CdNumber(Value(x))
            Next

            ' The remainder 0–42 selects the check character from rows 0–42, so it is never the
            ' asterisk. A remainder of 21 gives L.
            Return BarSymbols(a Mod 43, 1)
        End Function

        ''' <summary>
        ''' Draw the barcode and make the image
        ''' </summary>
        ''' <param name="value">Value of the bar code.</param>
        ''' <returns>Drew barcode</returns>
        ''' <exception cref="System.ArgumentException"></exception>
        ''' <remarks></remarks>
        Public Function DrawBarCode(ByVal value As String) As Image
            ValueA = value
            Return DrawBarCode()
        End Function

        ''' <summary>
        ''' Draw the barcode and make the image
        ''' </summary>
        ''' <returns>Drew barcode</returns>
        ''' <exception cref="System.ArgumentException"></exception>
        ''' <remarks></remarks>
        Public Function DrawBarCode() As Image

            ' With CheckSum off, the value is drawn as given and needs no check character. Nothing
            ' on this path adds asterisks, so the caller supplies them.
            If CheckSumA AndAlso Not VerifiM43(ValueA) Then
                Throw New ArgumentException("Invalid check digit.")
            End If

            ' The full value, asterisks included, becomes the caption.
            Return MyBase.GetBarCodeImage(DataSymbol(), ValueA)
        End Function


        ''' <summary>
        ''' Concatenates each character's pattern with one space module between characters and wraps
        ''' the result in ten-module quiet zones. "*A*" gives 10 + 15 + 1 + 15 + 1 + 15 + 10 = 67
        ''' modules.
        ''' </summary>
        Private Function DataSymbol() As String
            Dim x As Integer
            Dim ans As String = "0000000000"
            Dim work As String = Nothing

            For x = 0 To ValueA.Length - 1
                ' work starts as Nothing, which this test treats as empty, so no separator
                ' precedes the first character.
                If work = "" Then
                    work &= CharSymbol(ValueA(x))
                Else
                    work &= "0" & CharSymbol(ValueA(x))
                End If
            Next

            ans &= work & "0000000000"

            Return ans
        End Function


        ''' <summary>
        ''' The row index equals the check value for rows 0–42; lookups scan rows 0–43 in order.
        ''' </summary>
        Private Sub IniBarSymbols()
            BarSymbols(0, 0) = "0"
            BarSymbols(0, 1) = "0"
            BarSymbols(0, 2) = "101000111011101"

            BarSymbols(1, 0) = "1"
            BarSymbols(1, 1) = "1"
            BarSymbols(1, 2) = "111010001010111"

            BarSymbols(2, 0) = "2"
            BarSymbols(2, 1) = "2"
            BarSymbols(2, 2) = "101110001010111"

            BarSymbols(3, 0) = "3"
            BarSymbols(3, 1) = "3"
            BarSymbols(3, 2) = "111011100010101"

            BarSymbols(4, 0) = "4"
            BarSymbols(4, 1) = "4"
            BarSymbols(4, 2) = "101000111010111"

            BarSymbols(5, 0) = "5"
            BarSymbols(5, 1) = "5"
            BarSymbols(5, 2) = "111010001110101"

            BarSymbols(6, 0) = "6"
            BarSymbols(6, 1) = "6"
            BarSymbols(6, 2) = "101110001110101"


            BarSymbols(7, 0) = "7"
            BarSymbols(7, 1) = "7"
            BarSymbols(7, 2) = "101000101110111"


            BarSymbols(8, 0) = "8"
            BarSymbols(8, 1) = "8"
            BarSymbols(8, 2) = "111010001011101"


            BarSymbols(9, 0) = "9"
            BarSymbols(9, 1) = "9"
            BarSymbols(9, 2) = "101110001011101"


            BarSymbols(10, 0) = "10"
            BarSymbols(10, 1) = "A"
            BarSymbols(10, 2) = "111010100010111"


            BarSymbols(11, 0) = "11"
            BarSymbols(11, 1) = "B"
            BarSymbols(11, 2) = "101110100010111"


            BarSymbols(12, 0) = "12"
            BarSymbols(12, 1) = "C"
            BarSymbols(12, 2) = "111011101000101"


            BarSymbols(13, 0) = "13"
            BarSymbols(13, 1) = "D"
            BarSymbols(13, 2) = "101011100010111"


            BarSymbols(14, 0) = "14"
            BarSymbols(14, 1) = "E"
            BarSymbols(14, 2) = "111010111000101"


            BarSymbols(15, 0) = "15"
            BarSymbols(15, 1) = "F"
            BarSymbols(15, 2) = "101110111000101"


            BarSymbols(16, 0) = "16"
            BarSymbols(16, 1) = "G"
            BarSymbols(16, 2) = "101010001110111"


            BarSymbols(17, 0) = "17"
            BarSymbols(17, 1) = "H"
            BarSymbols(17, 2) = "111010100011101"


            BarSymbols(18, 0) = "18"
            BarSymbols(18, 1) = "I"
            BarSymbols(18, 2) = "101110100011101"


            BarSymbols(19, 0) = "19"
            BarSymbols(19, 1) = "J"
            BarSymbols(19, 2) = "101011100011101"


            BarSymbols(20, 0) = "20"
            BarSymbols(20, 1) = "K"
            BarSymbols(20, 2) = "111010101000111"


            BarSymbols(21, 0) = "21"
            BarSymbols(21, 1) = "L"
            BarSymbols(21, 2) = "101110101000111"


            BarSymbols(22, 0) = "22"
            BarSymbols(22, 1) = "M"
            BarSymbols(22, 2) = "111011101010001"


            BarSymbols(23, 0) = "23"
            BarSymbols(23, 1) = "N"
            BarSymbols(23, 2) = "101011101000111"


            BarSymbols(24, 0) = "24"
            BarSymbols(24, 1) = "O"
            BarSymbols(24, 2) = "111010111010001"


            BarSymbols(25, 0) = "25"
            BarSymbols(25, 1) = "P"
            BarSymbols(25, 2) = "101110111010001"


            BarSymbols(26, 0) = "26"
            BarSymbols(26, 1) = "Q"
            BarSymbols(26, 2) = "101010111000111"


            BarSymbols(27, 0) = "27"
            BarSymbols(27, 1) = "R"
            BarSymbols(27, 2) = "111010101110001"


            BarSymbols(28, 0) = "28"
            BarSymbols(28, 1) = "S"
            BarSymbols(28, 2) = "101110101110001"


            BarSymbols(29, 0) = "29"
            BarSymbols(29, 1) = "T"
            BarSymbols(29, 2) = "101011101110001"


            BarSymbols(30, 0) = "30"
            BarSymbols(30, 1) = "U"
            BarSymbols(30, 2) = "111000101010111"


            BarSymbols(31, 0) = "31"
            BarSymbols(31, 1) = "V"
            BarSymbols(31, 2) = "100011101010111"


            BarSymbols(32, 0) = "32"
            BarSymbols(32, 1) = "W"
            BarSymbols(32, 2) = "111000111010101"


            BarSymbols(33, 0) = "33"
            BarSymbols(33, 1) = "X"
            BarSymbols(33, 2) = "100010111010111"


            BarSymbols(34, 0) = "34"
            BarSymbols(34, 1) = "Y"
            BarSymbols(34, 2) = "111000101110101"


            BarSymbols(35, 0) = "35"
            BarSymbols(35, 1) = "Z"
            BarSymbols(35, 2) = "100011101110101"


            BarSymbols(36, 0) = "36"
            BarSymbols(36, 1) = "-"
            BarSymbols(36, 2) = "100010101110111"


            BarSymbols(37, 0) = "37"
            BarSymbols(37, 1) = "."
            BarSymbols(37, 2) = "111000101011101"


            BarSymbols(38, 0) = "38"
            BarSymbols(38, 1) = " "
            BarSymbols(38, 2) = "100011101011101"


            BarSymbols(39, 0) = "39"
            BarSymbols(39, 1) = "$"
            BarSymbols(39, 2) = "100010001000101"


            BarSymbols(40, 0) = "40"
            BarSymbols(40, 1) = "/"
            BarSymbols(40, 2) = "100010001010001"


            BarSymbols(41, 0) = "41"
            BarSymbols(41, 1) = "+"
            BarSymbols(41, 2) = "100010100010001"


            BarSymbols(42, 0) = "42"
            BarSymbols(42, 1) = "%"
            BarSymbols(42, 2) = "101000100010001"


            BarSymbols(43, 0) = "-1"
            BarSymbols(43, 1) = "*"
            BarSymbols(43, 2) = "100010111011101"
        End Sub


        ''' <summary>
        ''' Upper-cases the character before the scan, so lower-case letters draw with their
        ''' upper-case patterns while the caption keeps the original case. Unknown characters throw.
        ''' </summary>
        Private Function CharSymbol(ByVal Character As Char) As String
            Dim x As Integer
            Dim ans As String = Nothing

            For x = 0 To 43
                If BarSymbols(x, 1) = CStr(Character).ToUpper Then
                    ans = BarSymbols(x, 2)
                    Exit For
                End If
            Next

            If ans = "" Then
                Throw New ArgumentException("Invalid Number.")
            End If

            Return ans
        End Function


        ''' <summary>
        ''' Returns column 0 of the matching row. -1 doubles as the not-found marker, so the
        ''' asterisk row also makes this method throw.
        ''' </summary>
        Private Function CdNumber(ByVal Character As Char) As Integer
            Dim x As Integer
            Dim ans As Integer = -1

            For x = 0 To 43
                If BarSymbols(x, 1) = CStr(Character).ToUpper Then
                    ans = CInt(BarSymbols(x, 0))
                    Exit For
                End If
            Next

            If ans = -1 Then
                Throw New ArgumentException("Invalid Number.")
            End If

            Return ans
        End Function

        ''' <summary>
        ''' The value of the bar code.  
        ''' </summary>
        ''' <remarks></remarks>
        Public Property Value() As String
            Get
                Return ValueA
            End Get
            Set(ByVal value As String)
                ValueA = value
            End Set
        End Property
        ''' <summary>
        ''' Check digit
        ''' </summary>
        ''' <remarks></remarks>
        Public Property CheckSum() As Boolean
            Get
                Return CheckSumA
            End Get
            Set(ByVal value As Boolean)
                CheckSumA = value
            End Set
        End Property

        ''' <summary>
        ''' Builds the table per instance before any lookup can run.
        ''' </summary>
        Public Sub New()
            IniBarSymbols()
        End Sub

    End Class

#End Region


#Region "NW7"

    ''' <summary>
    ''' NW7 BarCode
    ''' </summary>
    ''' <remarks></remarks>
    Public Class NW7
        Inherits BarCodeBase
        ''' <summary>
        ''' Full text, start and stop letters included; it becomes the caption unchanged.
        ''' </summary>
        Private ValueA As String
        Private CheckSumA As Boolean = True
        ''' <summary>
        ''' 20 rows. Column 0 is the check value, column 1 the character, and column 2 its module
        ''' pattern. Digits, "-" and "$" take 11 modules; the letters A–D and the other four symbols
        ''' take 13.
        ''' </summary>
        Private BarSymbols(19, 2) As String

        ''' <summary>
        ''' Verification check digit
        ''' </summary>
        ''' <param name="Value">Value includes the checksum. Value Must be 19digit or less of the alphanumeric</param>
        ''' <returns>Boolean.true=OK.false=NG</returns>
        ''' <exception cref="System.ArgumentException"></exception> 
        ''' <remarks></remarks>
        Public Function VerifiM16(ByVal Value As String) As Boolean
            ' Same placement rule as CODE39: the check character is second from the end, before
            ' the stop letter. For "A1.B", the "." is cut out, leaving "A1B", whose check is ".",
            ' so the result is True.
            Dim CheckDigit As String
            CheckDigit = Value.Substring(Value.Length - 2, 1)
            Value = Value.Remove(Value.Length - 2, 1)

            If CheckDigit = CalcM16(Value) Then
                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' Add a check digit
        ''' </summary>
        ''' <param name="Value">Value includes the checksum. Value Must be 19digit or less of the alphanumeric</param>
        ''' <returns>Value with a check digit</returns>
        ''' <remarks></remarks>
        Public Function AddM16(ByVal Value As String) As String
            ' Inserts the check character before the last character: "A1B" becomes "A1.B".
            Dim CheckDigit As String
            CheckDigit = CalcM16(Value)
            Value = Value.Insert(Value.Length - 1, CheckDigit)
            Return Value
        End Function

        ''' <summary>
        ''' Calculate the checksum for M16 method.
        ''' </summary>
        ''' <param name="Value">Value includes no checksum. Value Must be 19digit or less of the alphanumeric</param>
        ''' <returns>String of the check digit</returns>
        ''' <exception cref="System.ArgumentException"></exception>
        ''' <remarks></remarks>
        Public Function CalcM16(ByVal Value As String) As String
            Dim x, a As Integer

            If Value.Length < 3 Then
                Throw New ArgumentException("No data.")
            End If

            ' The first and the last character must each be A, B, C or D, in either case.
            Select Case CStr(Value(0)).ToUpper
                Case "A", "B", "C", "D"
                Case Else
                    Throw New ArgumentException("No start code or stop code.")
            End Select

            Select Case CStr(Value(Value.Length - 1)).ToUpper
                Case "A", "B", "C", "D"
                Case Else
                    Throw New ArgumentException("No start code or stop code.")
            End Select

            ' Unlike CODE39, the start and stop letters are part of the sum. Example "A1B": 16 + 1
            ' + 17 = 34.
            For x = 0 To Value.Length - 1
                a += CdNumber(Value(x))
            Next

            ' The check value is (16 - sum mod 16) mod 16. For a sum of 34, 34 mod 16 = 2, so row
            ' 14 gives the check character "."; a remainder of 0 selects "0".
            x = a Mod 16
            If x = 0 Then
                Return BarSymbols(0, 1)
            Else
                Return BarSymbols(16 - x, 1)
            End If
        End Function

        ''' <summary>
        ''' Draw the barcode and make the image
        ''' </summary>
        ''' <param name="value">Value of the bar code.</param>
        ''' <returns>Drew barcode</returns>
        ''' <exception cref="System.ArgumentException"></exception>
        ''' <remarks></remarks>
        Public Function DrawBarCode(ByVal value As String) As Image
            ValueA = value
            Return DrawBarCode()
        End Function

        ''' <summary>
        ''' Draw the barcode and make the image
        ''' </summary>
        ''' <returns>Drew barcode</returns>
        ''' <exception cref="System.ArgumentException"></exception>
        ''' <remarks></remarks>
        Public Function DrawBarCode() As Image

            ' The whole value, check included, is verified; with CheckSum off it is drawn as
            ' given.
            If CheckSumA AndAlso Not VerifiM16(ValueA) Then
                Throw New ArgumentException("Invalid check digit.")
            End If

            Return MyBase.GetBarCodeImage(DataSymbol(), ValueA)
        End Function


        ''' <summary>
        ''' Same assembly as CODE39: patterns separated by one space module, inside ten-module quiet
        ''' zones.
        ''' </summary>
        Private Function DataSymbol() As String
            Dim x As Integer
            Dim ans As String = "0000000000"
            Dim work As String = Nothing

            For x = 0 To ValueA.Length - 1
                If work = "" Then
                    work &= CharSymbol(ValueA(x))
                Else
                    work &= "0" & CharSymbol(ValueA(x))
                End If
            Next

            ans &= work & "0000000000"

            Return ans
        End Function


        Private Sub IniBarSymbols()
            BarSymbols(0, 0) = "0"
            BarSymbols(0, 1) = "0"
            BarSymbols(0, 2) = "10101000111"

            BarSymbols(1, 0) = "1"
            BarSymbols(1, 1) = "1"
            BarSymbols(1, 2) = "10101110001"

            BarSymbols(2, 0) = "2"
            BarSymbols(2, 1) = "2"
            BarSymbols(2, 2) = "10100010111"

            BarSymbols(3, 0) = "3"
            BarSymbols(3, 1) = "3"
            BarSymbols(3, 2) = "11100010101"

            BarSymbols(4, 0) = "4"
            BarSymbols(4, 1) = "4"
            BarSymbols(4, 2) = "10111010001"

            BarSymbols(5, 0) = "5"
            BarSymbols(5, 1) = "5"
            BarSymbols(5, 2) = "11101010001"

            BarSymbols(6, 0) = "6"
            BarSymbols(6, 1) = "6"
            BarSymbols(6, 2) = "10001010111"


            BarSymbols(7, 0) = "7"
            BarSymbols(7, 1) = "7"
            BarSymbols(7, 2) = "10001011101"


            BarSymbols(8, 0) = "8"
            BarSymbols(8, 1) = "8"
            BarSymbols(8, 2) = "10001110101"


            BarSymbols(9, 0) = "9"
            BarSymbols(9, 1) = "9"
            BarSymbols(9, 2) = "11101000101"


            BarSymbols(10, 0) = "10"
            BarSymbols(10, 1) = "-"
            BarSymbols(10, 2) = "10100011101"


            BarSymbols(11, 0) = "11"
            BarSymbols(11, 1) = "$"
            BarSymbols(11, 2) = "10111000101"


            BarSymbols(12, 0) = "12"
            BarSymbols(12, 1) = ":"
            BarSymbols(12, 2) = "1110101110111"


            BarSymbols(13, 0) = "13"
            BarSymbols(13, 1) = "/"
            BarSymbols(13, 2) = "1110111010111"


            BarSymbols(14, 0) = "14"
            BarSymbols(14, 1) = "."
            BarSymbols(14, 2) = "1110111011101"


            BarSymbols(15, 0) = "15"
            BarSymbols(15, 1) = "+"
            BarSymbols(15, 2) = "1011101110111"


            BarSymbols(16, 0) = "16"
            BarSymbols(16, 1) = "A"
            BarSymbols(16, 2) = "1011100010001"


            BarSymbols(17, 0) = "17"
            BarSymbols(17, 1) = "B"
            BarSymbols(17, 2) = "1000100010111"


            BarSymbols(18, 0) = "18"
            BarSymbols(18, 1) = "C"
            BarSymbols(18, 2) = "1010001000111"


            BarSymbols(19, 0) = "19"
            BarSymbols(19, 1) = "D"
            BarSymbols(19, 2) = "1010001110001"
        End Sub


        ''' <summary>
        ''' Case-insensitive lookup; unknown characters throw.
        ''' </summary>
        Private Function CharSymbol(ByVal Character As Char) As String
            Dim x As Integer
            Dim ans As String = Nothing

            For x = 0 To 19
                If BarSymbols(x, 1) = CStr(Character).ToUpper Then
                    ans = BarSymbols(x, 2)
                    Exit For
                End If
            Next

            If ans = "" Then
                Throw New ArgumentException("Invalid Number.")
            End If

            Return ans
        End Function


        ''' <summary>
        ''' Returns column 0 of the matching row; a miss leaves -1 and throws.
        ''' </summary>
        Private Function CdNumber(ByVal Character As Char) As Integer
            Dim x As Integer
            Dim ans As Integer = -1

            For x = 0 To 19
                If BarSymbols(x, 1) = CStr(Character).ToUpper Then
                    ans = CInt(BarSymbols(x, 0))
                    Exit For
                End If
            Next

            If ans = -1 Then
                Throw New ArgumentException("Invalid Number.")
            End If

            Return ans
        End Function

        ''' <summary>
        ''' The value of the bar code. 
        ''' </summary>
        ''' <remarks></remarks>
        Public Property Value() As String
            Get
                Return ValueA
            End Get
            Set(ByVal value As String)
                ValueA = value
            End Set
        End Property
        ''' <summary>
        ''' Check digit
        ''' </summary>
        ''' <remarks></remarks>
        Public Property CheckSum() As Boolean
            Get
                Return CheckSumA
            End Get
            Set(ByVal value As Boolean)
                CheckSumA = value
            End Set
        End Property

        Public Sub New()
            IniBarSymbols()
        End Sub

    End Class

#End Region

#Region "JapanPostal"


    ''' <summary>
    ''' Draws a code made of four kinds of bars, each one unit wide, with its own layout instead of
    ''' GetBarCodeImage. Characters map to one or two code names, and the list is padded or cut to
    ''' twenty entries. A mod-19 check code and START/STOP are added, and each code name expands to
    ''' a sequence of bar kinds. Only RatioA, the colors and the rotation affect the output.
    ''' </summary>
    Public Class JapanPostal
        Inherits BarCodeBase
        ''' <summary>
        ''' Text to encode; letters are accepted in either case.
        ''' </summary>
        Private ValueA As String
        ''' <summary>
        ''' Column 1 is a code name, column 0 its check value (-1 for START and STOP), and column 2
        ''' the bar kinds it draws, one digit 1–4 per bar.
        ''' </summary>
        Private BarSymbols(20, 2) As String
        ''' <summary>
        ''' One row per input character: column 0 is the character, column 1 the first code name,
        ''' and column 2 an optional second code, empty for digits and the hyphen.
        ''' </summary>
        Private CombinationSymbols(36, 2) As String
        ''' <summary>
        ''' Pixel unit. Bars are one unit wide with one unit between them, and the image is ten
        ''' units tall.
        ''' </summary>
        Private RatioA As Integer = 2

        ''' <summary>
        ''' Letters A–J map to CC1 plus a digit 0–9, K–T to CC2 plus 0–9, and U–Z to CC3 plus 0–5.
        ''' Digits and the hyphen map to themselves alone.
        ''' </summary>
        Private Sub IniCombinationSymbols()
            CombinationSymbols(0, 0) = "0"
            CombinationSymbols(0, 1) = "0"
            CombinationSymbols(0, 2) = ""

            CombinationSymbols(1, 0) = "1"
            CombinationSymbols(1, 1) = "1"
            CombinationSymbols(1, 2) = ""

            CombinationSymbols(2, 0) = "2"
            CombinationSymbols(2, 1) = "2"
            CombinationSymbols(2, 2) = ""

            CombinationSymbols(3, 0) = "3"
            CombinationSymbols(3, 1) = "3"
            CombinationSymbols(3, 2) = ""

            CombinationSymbols(4, 0) = "4"
            CombinationSymbols(4, 1) = "4"
            CombinationSymbols(4, 2) = ""

            CombinationSymbols(5, 0) = "5"
            CombinationSymbols(5, 1) = "5"
            CombinationSymbols(5, 2) = ""

            CombinationSymbols(6, 0) = "6"
            CombinationSymbols(6, 1) = "6"
            CombinationSymbols(6, 2) = ""

            CombinationSymbols(7, 0) = "7"
            CombinationSymbols(7, 1) = "7"
            CombinationSymbols(7, 2) = ""

            CombinationSymbols(8, 0) = "8"
            CombinationSymbols(8, 1) = "8"
            CombinationSymbols(8, 2) = ""

            CombinationSymbols(9, 0) = "9"
            CombinationSymbols(9, 1) = "9"
            CombinationSymbols(9, 2) = ""

            CombinationSymbols(10, 0) = "-"
            CombinationSymbols(10, 1) = "-"
            CombinationSymbols(10, 2) = ""

            CombinationSymbols(11, 0) = "A"
            CombinationSymbols(11, 1) = "CC1"
            CombinationSymbols(11, 2) = "0"

            CombinationSymbols(12, 0) = "B"
            CombinationSymbols(12, 1) = "CC1"
            CombinationSymbols(12, 2) = "1"

            CombinationSymbols(13, 0) = "C"
            CombinationSymbols(13, 1) = "CC1"
            CombinationSymbols(13, 2) = "2"

            CombinationSymbols(14, 0) = "D"
            CombinationSymbols(14, 1) = "CC1"
            CombinationSymbols(14, 2) = "3"

            CombinationSymbols(15, 0) = "E"
            CombinationSymbols(15, 1) = "CC1"
            CombinationSymbols(15, 2) = "4"

            CombinationSymbols(16, 0) = "F"
            CombinationSymbols(16, 1) = "CC1"
            CombinationSymbols(16, 2) = "5"

            CombinationSymbols(17, 0) = "G"
            CombinationSymbols(17, 1) = "CC1"
            CombinationSymbols(17, 2) = "6"

            CombinationSymbols(18, 0) = "H"
            CombinationSymbols(18, 1) = "CC1"
            CombinationSymbols(18, 2) = "7"

            CombinationSymbols(19, 0) = "I"
            CombinationSymbols(19, 1) = "CC1"
            CombinationSymbols(19, 2) = "8"

            CombinationSymbols(20, 0) = "J"
            CombinationSymbols(20, 1) = "CC1"
            CombinationSymbols(20, 2) = "9"

            CombinationSymbols(21, 0) = "K"
            CombinationSymbols(21, 1) = "CC2"
            CombinationSymbols(21, 2) = "0"

            CombinationSymbols(22, 0) = "L"
            CombinationSymbols(22, 1) = "CC2"
            CombinationSymbols(22, 2) = "1"

            CombinationSymbols(23, 0) = "M"
            CombinationSymbols(23, 1) = "CC2"
            CombinationSymbols(23, 2) = "2"

            CombinationSymbols(24, 0) = "N"
            CombinationSymbols(24, 1) = "CC2"
            CombinationSymbols(24, 2) = "3"

            CombinationSymbols(25, 0) = "O"
            CombinationSymbols(25, 1) = "CC2"
            CombinationSymbols(25, 2) = "4"

            CombinationSymbols(26, 0) = "P"
            CombinationSymbols(26, 1) = "CC2"
            CombinationSymbols(26, 2) = "5"

            CombinationSymbols(27, 0) = "Q"
            CombinationSymbols(27, 1) = "CC2"
            CombinationSymbols(27, 2) = "6"

            CombinationSymbols(28, 0) = "R"
            CombinationSymbols(28, 1) = "CC2"
            CombinationSymbols(28, 2) = "7"

            CombinationSymbols(29, 0) = "S"
            CombinationSymbols(29, 1) = "CC2"
            CombinationSymbols(29, 2) = "8"

            CombinationSymbols(30, 0) = "T"
            CombinationSymbols(30, 1) = "CC2"
            CombinationSymbols(30, 2) = "9"

            CombinationSymbols(31, 0) = "U"
            CombinationSymbols(31, 1) = "CC3"
            CombinationSymbols(31, 2) = "0"

            CombinationSymbols(32, 0) = "V"
            CombinationSymbols(32, 1) = "CC3"
            CombinationSymbols(32, 2) = "1"

            CombinationSymbols(33, 0) = "W"
            CombinationSymbols(33, 1) = "CC3"
            CombinationSymbols(33, 2) = "2"

            CombinationSymbols(34, 0) = "X"
            CombinationSymbols(34, 1) = "CC3"
            CombinationSymbols(34, 2) = "3"

            CombinationSymbols(35, 0) = "Y"
            CombinationSymbols(35, 1) = "CC3"
            CombinationSymbols(35, 2) = "4"

            CombinationSymbols(36, 0) = "Z"
            CombinationSymbols(36, 1) = "CC3"
            CombinationSymbols(36, 2) = "5"
        End Sub


        ''' <summary>
        ''' Digits, the hyphen and CC1–CC8 each draw three bars; START and STOP draw two.
        ''' </summary>
        Private Sub IniBarSymbols()
            BarSymbols(0, 0) = "0"
            BarSymbols(0, 1) = "0"
            BarSymbols(0, 2) = "144"

            BarSymbols(1, 0) = "1"
            BarSymbols(1, 1) = "1"
            BarSymbols(1, 2) = "114"

            BarSymbols(2, 0) = "2"
            BarSymbols(2, 1) = "2"
            BarSymbols(2, 2) = "132"

            BarSymbols(3, 0) = "3"
            BarSymbols(3, 1) = "3"
            BarSymbols(3, 2) = "312"

            BarSymbols(4, 0) = "4"
            BarSymbols(4, 1) = "4"
            BarSymbols(4, 2) = "123"

            BarSymbols(5, 0) = "5"
            BarSymbols(5, 1) = "5"
            BarSymbols(5, 2) = "141"

            BarSymbols(6, 0) = "6"
            BarSymbols(6, 1) = "6"
            BarSymbols(6, 2) = "321"


            BarSymbols(7, 0) = "7"
            BarSymbols(7, 1) = "7"
            BarSymbols(7, 2) = "213"


            BarSymbols(8, 0) = "8"
            BarSymbols(8, 1) = "8"
            BarSymbols(8, 2) = "231"


            BarSymbols(9, 0) = "9"
            BarSymbols(9, 1) = "9"
            BarSymbols(9, 2) = "411"


            BarSymbols(10, 0) = "10"
            BarSymbols(10, 1) = "-"
            BarSymbols(10, 2) = "414"


            BarSymbols(11, 0) = "11"
            BarSymbols(11, 1) = "CC1"
            BarSymbols(11, 2) = "324"


            BarSymbols(12, 0) = "12"
            BarSymbols(12, 1) = "CC2"
            BarSymbols(12, 2) = "342"


            BarSymbols(13, 0) = "13"
            BarSymbols(13, 1) = "CC3"
            BarSymbols(13, 2) = "234"


            BarSymbols(14, 0) = "14"
            BarSymbols(14, 1) = "CC4"
            BarSymbols(14, 2) = "432"


            BarSymbols(15, 0) = "15"
            BarSymbols(15, 1) = "CC5"
            BarSymbols(15, 2) = "243"


            BarSymbols(16, 0) = "16"
            BarSymbols(16, 1) = "CC6"
            BarSymbols(16, 2) = "423"


            BarSymbols(17, 0) = "17"
            BarSymbols(17, 1) = "CC7"
            BarSymbols(17, 2) = "441"


            BarSymbols(18, 0) = "18"
            BarSymbols(18, 1) = "CC8"
            BarSymbols(18, 2) = "111"

            BarSymbols(19, 0) = "-1"
            BarSymbols(19, 1) = "START"
            BarSymbols(19, 2) = "13"

            BarSymbols(20, 0) = "-1"
            BarSymbols(20, 1) = "STOP"
            BarSymbols(20, 2) = "31"
        End Sub

        ''' <summary>
        ''' Exact, case-sensitive match on the code name. Names that GetBarSymbolCodeArray produces
        ''' are all in the table; any other name throws.
        ''' </summary>
        Private Function GetBarSymbol(ByVal code As String) As String
            Dim ans As String = Nothing

            For x As Integer = 0 To 20
                If BarSymbols(x, 1) = code Then
                    ans = BarSymbols(x, 2)
                    Exit For
                End If
            Next

            If ans = "" Then
                Throw New ArgumentException("Invalid Code.")
            End If

            Return ans
        End Function

        ''' <summary>
        ''' Check value of a code name. START and STOP carry -1, which is also the not-found marker,
        ''' so this is called only on data and padding entries.
        ''' </summary>
        Private Function CdNumber(ByVal code As String) As Integer
            Dim ans As Integer = -1

            For x As Integer = 0 To 20
                If BarSymbols(x, 1) = code Then
                    ans = CInt(BarSymbols(x, 0))
                    Exit For
                End If
            Next

            If ans = -1 Then
                Throw New ArgumentException("Invalid Number.")
            End If

            Return ans
        End Function

        ''' <summary>
        ''' Upper-cases the character and returns its two-element pair from CombinationSymbols.
        ''' Characters outside 0–9, the hyphen and A–Z throw.
        ''' </summary>
        Private Function GetSymbolCodeArray(ByVal Chr As String) As String()
            Dim ans(1) As String
            For x As Integer = 0 To 36
                If CombinationSymbols(x, 0) = Chr.ToUpper Then
                    ans(0) = CombinationSymbols(x, 1)
                    ans(1) = CombinationSymbols(x, 2)
                    Return ans
                End If
            Next

            Throw New ArgumentException("Invalid Value.")
        End Function

        ''' <summary>
        ''' Builds exactly 23 code names: START at index 0, data and padding at 1–20, the check code
        ''' at 21 and STOP at 22.
        ''' </summary>
        Private Function GetBarSymbolCodeArray(ByVal value As String) As String()
            Dim x As Integer
            Dim ans As String()
            Dim weight As Integer
            Dim checkDigit As Integer
            Dim work As String()

            ReDim work(1)


            ReDim ans(0)
            ans(0) = "START"

            ' A letter adds two entries, so when letters are present the twenty data slots hold
            ' fewer than twenty characters.
            For x = 0 To value.Length - 1
                work = GetSymbolCodeArray(value(x))
                ReDim Preserve ans(ans.GetUpperBound(0) + 1)
                ans(ans.GetUpperBound(0)) = work(0)
                If work(1) <> "" Then
                    ReDim Preserve ans(ans.GetUpperBound(0) + 1)
                    ans(ans.GetUpperBound(0)) = work(1)
                End If
            Next

            ' Shorter lists are filled with CC4 up to index 22, and longer ones are cut at index
            ' 22. Data beyond index 20 is therefore dropped, and indices 21 and 22 are overwritten
            ' below.
            Select Case ans.GetUpperBound(0)
                Case Is < 22
                    x = ans.GetUpperBound(0) + 1
                    ReDim Preserve ans(22)

                    For count As Integer = x To 22
                        ans(count) = "CC4"
                    Next
                Case Is > 22
                    ReDim Preserve ans(22)
            End Select


            ' Sums the check values over indices 1–20. Example "123-4": 1 + 2 + 3 + 10 + 4 = 20,
            ' plus fifteen CC4 pads at 14 each, for a total of 230.
            For x = 1 To 20
                checkDigit += CdNumber(ans(x))
            Next

            ' Distance to the next multiple of 19, folded to 0 when the sum already is a multiple.
            ' 230 mod 19 = 2, so weight is 17, and row 17 (CC7) becomes the check code at index
            ' 21.
            weight = 19 - (checkDigit Mod 19)
            If weight = 19 Then
                weight = 0
            End If

            'check digit
            ans(21) = BarSymbols(weight, 1)
            ' STOP always closes the list.
            ans(22) = "STOP"

            Return ans
        End Function


        ''' <summary>
        '''  Draw the barcode and make the image
        ''' </summary>
        ''' <param name="value">Value of the bar code.</param>
        ''' <returns>Drew barcode</returns>
        ''' <exception cref="System.ArgumentException"></exception>
        ''' <remarks></remarks>
        Public Function DrawBarCode(ByVal value As String) As Image
            ValueA = value
            Return DrawBarCode()
        End Function

        ''' <summary>
        '''  Draw the barcode and make the image
        ''' </summary>
        ''' <returns>Drew barcode</returns>
        ''' <exception cref="System.ArgumentException"></exception>
        ''' <remarks></remarks>
        Public Function DrawBarCode() As Image
            ' Draws the 23 codes as bars. The x position starts at two units, and each bar
            ' advances it by two units: one for the bar and one gap. START and STOP give two bars
            ' each and the other 21 codes three, 67 bars in all, so the last bar ends at unit 135
            ' of a 137-unit-wide image.
            Dim symbolArray() As String
            Dim x, y, Sepalation As Integer
            Dim symbol As String
            Dim BarCodeImage, RotateImage As Bitmap
            Dim Grap As Graphics
            Dim bc As SolidBrush

            ' Sepalation is the running x position; starting at two units leaves a left margin.
            Sepalation = 2 * RatioA

            symbolArray = GetBarSymbolCodeArray(ValueA)

            ' Width is 6 units per code minus one unit, 137 units for 23 codes, and height is 10
            ' units. At the default RatioA of 2 the image is 274 by 20 pixels.
            BarCodeImage = New Bitmap(((symbolArray.GetUpperBound(0) + 1) * RatioA * 6) - RatioA, 10 * RatioA, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
            Grap = Graphics.FromImage(BarCodeImage)
            Grap.Clear(BackColorA)
            bc = New SolidBrush(ForeColorA)

            For x = 0 To symbolArray.GetUpperBound(0)
                symbol = GetBarSymbol(symbolArray(x))

                For y = 0 To symbol.Length - 1

                    ' Measured from the top: kind 1 spans units 2–8 (full), kind 2 units 2–6
                    ' (upper), kind 3 units 4–8 (lower) and kind 4 units 4–6 (middle).
                    Select Case CStr(symbol(y))
                        Case "1"
                            Grap.FillRectangle(bc, New Rectangle(Sepalation, 2 * RatioA, RatioA, 6 * RatioA))
                        Case "2"
                            Grap.FillRectangle(bc, New Rectangle(Sepalation, 2 * RatioA, RatioA, 4 * RatioA))
                        Case "3"
                            Grap.FillRectangle(bc, New Rectangle(Sepalation, 4 * RatioA, RatioA, 4 * RatioA))
                        Case "4"
                            Grap.FillRectangle(bc, New Rectangle(Sepalation, 4 * RatioA, RatioA, 2 * RatioA))
                        Case Else
                            Throw New ArgumentException("Invalid BarSymbol.")
                    End Select

                    Sepalation += RatioA * 2

                Next

            Next

            bc.Dispose()
            Grap.Dispose()
            RotateImage = Nothing

            ' Same three-point rotation as GetBarCodeImage.
            Select Case RotationA
                Case Rotations.r0
                    Return BarCodeImage
                Case Rotations.r90
                    RotateImage = New Bitmap(BarCodeImage.Height, BarCodeImage.Width, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
                    Dim BarCodePointR90(2) As Point
                    BarCodePointR90(0) = New Point(BarCodeImage.Height, 0)
                    BarCodePointR90(1) = New Point(BarCodeImage.Height, BarCodeImage.Width)
                    BarCodePointR90(2) = New Point(0, 0)
                    Grap = Graphics.FromImage(RotateImage)
                    Grap.DrawImage(BarCodeImage, BarCodePointR90)
                    Grap.Dispose()
                Case Rotations.r180
                    RotateImage = New Bitmap(BarCodeImage.Width, BarCodeImage.Height, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
                    Dim BarCodePointR180(2) As Point
                    BarCodePointR180(0) = New Point(BarCodeImage.Width, BarCodeImage.Height)
                    BarCodePointR180(1) = New Point(0, BarCodeImage.Height)
                    BarCodePointR180(2) = New Point(BarCodeImage.Width, 0)
                    Grap = Graphics.FromImage(RotateImage)
                    Grap.DrawImage(BarCodeImage, BarCodePointR180)
                    Grap.Dispose()
                Case Rotations.r270
                    RotateImage = New Bitmap(BarCodeImage.Height, BarCodeImage.Width, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
                    Dim BarCodePointR270(2) As Point
                    BarCodePointR270(0) = New Point(0, BarCodeImage.Width)
                    BarCodePointR270(1) = New Point(0, 0)
                    BarCodePointR270(2) = New Point(BarCodeImage.Height, BarCodeImage.Width)
                    Grap = Graphics.FromImage(RotateImage)
                    Grap.DrawImage(BarCodeImage, BarCodePointR270)
                    Grap.Dispose()
            End Select

            Return RotateImage
        End Function

        ''' <summary>
        ''' The size of the 1 bar
        ''' </summary>
        ''' <returns>Integer</returns>
        ''' <remarks></remarks>
        Public Property Size() As Integer
            Get
                Return RatioA
            End Get
            Set(ByVal value As Integer)
                RatioA = value
            End Set
        End Property
        ''' <summary>
        ''' The value of the bar code.
        ''' </summary>
        ''' <remarks></remarks>
        Public Property Value() As String
            Get
                Return ValueA
            End Get
            Set(ByVal value As String)
                ValueA = value
            End Set
        End Property

        ''' <summary>
        ''' Both lookup tables are filled before any drawing can run.
        ''' </summary>
        Public Sub New()
            IniBarSymbols()
            IniCombinationSymbols()
        End Sub

#Region "Prohibition"

        ''' <summary>
        ''' Printing the numeric to the bar code.
        ''' </summary>
        ''' <value></value>
        ''' <returns>This property cannot use it.</returns>
        ''' <remarks></remarks>
        ''' <exception cref="NoObjectException"></exception>
        Public Shadows Property WithValueChar() As Boolean
            Get
                ' Shadows hides the member only when the object is typed as JapanPostal; through a
                ' BarCodeBase reference the inherited property still works. This class's drawing
                ' ignores it either way.
                Throw New NoObjectException("This property cannot use it.")
            End Get
            Set(ByVal value As Boolean)
                Throw New NoObjectException("This property cannot use it.")
            End Set
        End Property

        ''' <summary>
        ''' The height of the barcode
        ''' </summary>
        ''' <value></value>
        ''' <returns>This property cannot use it.</returns>
        ''' <remarks></remarks>
        ''' <exception cref="NoObjectException"></exception>
        Public Shadows Property Height() As Integer
            Get
                ' Drawing never reads HeightA here; the image height comes from RatioA alone.
                Throw New NoObjectException("This property cannot use it.")
            End Get
            Set(ByVal value As Integer)
                Throw New NoObjectException("This property cannot use it.")
            End Set
        End Property

        ''' <summary>
        ''' bar code image margins.
        ''' </summary>
        ''' <value></value>
        ''' <returns>This property cannot use it.</returns>
        ''' <remarks></remarks>
        ''' <exception cref="NoObjectException"></exception>
        Public Shadows Property Margins() As Margins
            Get
                ' Bars are placed from fixed unit offsets, so margins have no effect; access
                ' through this type throws NoObjectException.
                Throw New NoObjectException("This property cannot use it.")
            End Get
            Set(ByVal value As Margins)
                Throw New NoObjectException("This property cannot use it.")
            End Set
        End Property

        ''' <summary>
        ''' bar code image bottom margins.
        ''' </summary>
        ''' <value></value>
        ''' <returns>This property cannot use it.</returns>
        ''' <remarks></remarks>
        ''' <exception cref="NoObjectException"></exception>
        Public Shadows Property BottomMargin() As Integer
            Get
                Throw New NoObjectException("This property cannot use it.")
            End Get
            Set(ByVal value As Integer)
                Throw New NoObjectException("This property cannot use it.")
            End Set
        End Property

        ''' <summary>
        ''' bar code image top margins.
        ''' </summary>
        ''' <value></value>
        ''' <returns>This property cannot use it.</returns>
        ''' <remarks></remarks>
        ''' <exception cref="NoObjectException"></exception>
        Public Shadows Property TopMargin() As Integer
            Get
                Throw New NoObjectException("This property cannot use it.")
            End Get
            Set(ByVal value As Integer)
                Throw New NoObjectException("This property cannot use it.")
            End Set
        End Property

        ''' <summary>
        ''' bar code image left margins.
        ''' </summary>
        ''' <value></value>
        ''' <returns>This property cannot use it.</returns>
        ''' <remarks></remarks>
        ''' <exception cref="NoObjectException"></exception>
        Public Shadows Property LeftMargin() As Integer
            Get
                Throw New NoObjectException("This property cannot use it.")
            End Get
            Set(ByVal value As Integer)
                Throw New NoObjectException("This property cannot use it.")
            End Set
        End Property

        ''' <summary>
        ''' bar code image right margins.
        ''' </summary>
        ''' <value></value>
        ''' <returns>This property cannot use it.</returns>
        ''' <remarks></remarks>
        ''' <exception cref="NoObjectException"></exception>
        Public Shadows Property RightMargin() As Integer
            Get
                Throw New NoObjectException("This property cannot use it.")
            End Get
            Set(ByVal value As Integer)
                Throw New NoObjectException("This property cannot use it.")
            End Set
        End Property

#End Region

    End Class


#End Region

#Region "ITF"

    ''' <summary>
    ''' N⽐について。　N=2.0の場合は 2, N=2.5の場合は2point5, N=3.0の場合は 3と設定
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum N_ratios
        ''' <summary>
        ''' Chooses module counts for narrow and wide elements: n2 uses 1 and 2, n2point5 uses 2 and
        ''' 5, and n3 uses 1 and 3. The same choice sets the quiet zone and frame widths.
        ''' </summary>
        n2
        n2point5
        n3
    End Enum

    ''' <summary>
    ''' Encodes digits in pairs, with the first digit's five widths going to bars and the second's
    ''' to the spaces between them. Start and stop patterns, quiet zones and optional frame bars
    ''' surround the digits. It draws with its own routine.
    ''' </summary>
    Public Class ITF
        Inherits BarCodeBase
        ''' <summary>
        ''' The number to encode. Odd digit counts get a leading zero; other leading zeros of the
        ''' intended code are lost because the value is a Long.
        ''' </summary>
        Private ValueA As Long
        Private CheckSumA As Boolean = True
        ''' <summary>
        ''' Narrow/wide ratio; it also decides the quiet zone and frame widths.
        ''' </summary>
        Private N_A As N_ratios = N_ratios.n2point5
        ''' <summary>
        ''' When True, solid blocks are added at both outer ends of the module string, and
        ''' horizontal bars are drawn across the top and bottom of the bar area.
        ''' </summary>
        Private DrawFlameA As Boolean = True
        ''' <summary>
        ''' When True, the caption is grouped with spaces counted from the right.
        ''' </summary>
        Private Space_in_valueA As Boolean = True


        ''' <summary>
        '''  Draw the barcode and make the image
        ''' </summary>
        ''' <returns>Drew barcode</returns>
        ''' <exception cref="System.ArgumentException"></exception>
        ''' <remarks></remarks>
        Public Function DrawBarCode() As Image
            ' Repeats GetBarCodeImage's sizing, caption and rotation steps, adding the horizontal
            ' frame bars before rotating.
            Dim flameSize As Size
            Dim codeSize As Size
            Dim offset As Integer = 0
            Dim space As Integer = 0
            Dim GridWidth As Integer
            Dim BarCodeImage As Bitmap
            Dim RotateImage As Bitmap
            Dim Grap As Graphics
            Dim printCher As String
            Dim printCherSize As SizeF
            Dim FlameHeight As Integer

            If HeightA < 0 Then
                Throw New ArgumentException("Invalid height.")
            End If

            ' Verifies the last decimal digit of the Long as the M10W3 check digit.
            If CheckSumA AndAlso Not VerifiM10W3(ValueA) Then
                Throw New ArgumentException("Invalid check digit.")
            End If

            ' Module string from DataSymbol; a negative value throws on its minus sign.
            Dim symbolData As String = DataSymbol(ValueA)
            printCher = ValueA.ToString

            ' Pads the caption to an even digit count, matching the leading zero that DataSymbol
            ' adds.
            If printCher.Length Mod 2 = 1 Then
                printCher = "0" & printCher
            End If

            ' Groups the caption from the right: the last digit stands alone, then come groups of
            ' five. "01234567" becomes "01 23456 7".
            If Space_in_valueA Then
                Dim work As String

                work = CStr(printCher(printCher.Length - 1))
                ' Starting at 5 puts a space between the last digit and the one before it on the
                ' first pass.
                space = 5
                For GridWidth = printCher.Length - 2 To 0 Step -1
                    If space = 5 Then
                        work = " " & work
                        space = 0
                    End If
                    work = CStr(printCher(GridWidth)) & work
                    space += 1
                Next
                printCher = work
            End If

            flameSize.Height = HeightA
            ' One pixel per module, as in GetBarCodeImage.
            flameSize.Width = symbolData.Length

            codeSize.Height = flameSize.Height + MarginsA.Top + MarginsA.Bottom
            codeSize.Width = flameSize.Width + MarginsA.Left + MarginsA.Right

            BarCodeImage = New Bitmap(codeSize.Width, codeSize.Height, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
            Grap = Graphics.FromImage(BarCodeImage)
            Grap.Clear(BackColorA)

            If WithValueCharA Then
                Dim fnt As New Font(FontFamily.GenericMonospace, 8)

                ' Nine pixels are left below the bars for the caption.
                offset = 9
                Dim b As New SolidBrush(ForeColorA)

                printCherSize = Grap.MeasureString(printCher, fnt)
                ' Always centered on the full image width; unlike GetBarCodeImage, there is no
                ' fallback rectangle for wide text.
                Grap.DrawString(printCher, fnt, b, (codeSize.Width - printCherSize.Width) / 2, MarginsA.Top + flameSize.Height - 11)
                b.Dispose()
                fnt.Dispose()
            End If

            Dim pen As New Pen(ForeColorA)
            For GridWidth = 0 To symbolData.Length - 1
                Select Case CStr(symbolData(GridWidth))
                    Case "1"
                        Grap.DrawLine(pen, GridWidth + MarginsA.Left, MarginsA.Top, GridWidth + MarginsA.Left, MarginsA.Top + flameSize.Height - 1 - offset)
                    Case Else
                End Select
            Next

            ' Frame thickness per ratio: rows 0 to FlameHeight inclusive, that is 4, 10 or 6 rows.
            ' These equal the widths of the side blocks that DataSymbol adds.
            If DrawFlameA Then
                Select Case N_A
                    Case N_ratios.n2
                        FlameHeight = 3
                    Case N_ratios.n2point5
                        FlameHeight = 9
                    Case N_ratios.n3
                        FlameHeight = 5
                End Select
                For GridWidth = 0 To FlameHeight
                    ' Top frame rows start at the top margin, and bottom frame rows end at the
                    ' last bar row. Both span the whole module string, quiet zones included.
                    Grap.DrawLine(pen, MarginsA.Left, MarginsA.Top + GridWidth, symbolData.Length - 1 + MarginsA.Left, MarginsA.Top + GridWidth)
                    Grap.DrawLine(pen, MarginsA.Left, MarginsA.Top + flameSize.Height - 1 - offset + GridWidth - FlameHeight, symbolData.Length - 1 + MarginsA.Left, MarginsA.Top + flameSize.Height - 1 - offset + GridWidth - FlameHeight)
                Next
            End If

            pen.Dispose()
            Grap.Dispose()
            RotateImage = Nothing
            ' Same three-point rotation as GetBarCodeImage.
            Select Case RotationA
                Case Rotations.r0
                    Return BarCodeImage
                Case Rotations.r90
                    RotateImage = New Bitmap(BarCodeImage.Height, BarCodeImage.Width, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
                    Dim BarCodePointR90(2) As Point
                    BarCodePointR90(0) = New Point(BarCodeImage.Height, 0)
                    BarCodePointR90(1) = New Point(BarCodeImage.Height, BarCodeImage.Width)
                    BarCodePointR90(2) = New Point(0, 0)
                    Grap = Graphics.FromImage(RotateImage)
                    Grap.DrawImage(BarCodeImage, BarCodePointR90)
                    Grap.Dispose()
                Case Rotations.r180
                    RotateImage = New Bitmap(BarCodeImage.Width, BarCodeImage.Height, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
                    Dim BarCodePointR180(2) As Point
                    BarCodePointR180(0) = New Point(BarCodeImage.Width, BarCodeImage.Height)
                    BarCodePointR180(1) = New Point(0, BarCodeImage.Height)
                    BarCodePointR180(2) = New Point(BarCodeImage.Width, 0)
                    Grap = Graphics.FromImage(RotateImage)
                    Grap.DrawImage(BarCodeImage, BarCodePointR180)
                    Grap.Dispose()
                Case Rotations.r270
                    RotateImage = New Bitmap(BarCodeImage.Height, BarCodeImage.Width, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
                    Dim BarCodePointR270(2) As Point
                    BarCodePointR270(0) = New Point(0, BarCodeImage.Width)
                    BarCodePointR270(1) = New Point(0, 0)
                    BarCodePointR270(2) = New Point(BarCodeImage.Height, BarCodeImage.Width)
                    Grap = Graphics.FromImage(RotateImage)
                    Grap.DrawImage(BarCodeImage, BarCodePointR270)
                    Grap.Dispose()
            End Select
            Return RotateImage
        End Function

        ''' <summary>
        '''  Draw the barcode and make the image
        ''' </summary>
        ''' <param name="value">Value of the bar code.</param>
        ''' <returns>Drew barcode</returns>
        ''' <exception cref="System.ArgumentException"></exception>
        ''' <remarks></remarks>
        Public Function DrawBarCode(ByVal value As Long) As Image
            ValueA = value
            Return DrawBarCode()
        End Function

        ''' <summary>
        ''' Set bar ratio value
        ''' </summary>
        ''' <value>N_ratios</value>
        ''' <returns>N_ratios.n2.n2point5.n3 </returns>
        ''' <remarks></remarks>
        Public Property N_ratio() As N_ratios
            Get
                Return N_A
            End Get
            Set(ByVal value As N_ratios)
                N_A = value
            End Set
        End Property

        ''' <summary>
        ''' Builds the module string in two steps. First comes a width string ("0" narrow, "1"
        ''' wide): start pattern "0000", the interleaved digit pairs and the stop pattern "100".
        ''' Then each width becomes modules, even positions as bars and odd ones as spaces, wrapped
        ''' in quiet zones and optional side blocks.
        ''' </summary>
        Private Function DataSymbol(ByVal value As Long) As String
            Dim x, y As Integer
            Dim work As String = value.ToString
            Dim symlinkStartStop As String
            Dim ans As String = "0000"
            Dim symlinkChar As String() = New String(1) {}

            symlinkStartStop = Nothing

            ' Digits are consumed in pairs, so an odd count gets a leading zero.
            If work.Length Mod 2 = 1 Then
                work = "0" & work
            End If

            ' Example "12": 1 is "10001" and 2 is "01001". Taking one width from each in turn
            ' gives "1001000011".
            For x = 0 To work.Length - 1
                If x Mod 2 = 0 Then
                    symlinkChar(0) = CharSymbol(work(x))
                Else
                    symlinkChar(1) = CharSymbol(work(x))
                    For y = 0 To 4
                        ans &= CStr(symlinkChar(0)(y))
                        ans &= CStr(symlinkChar(1)(y))
                    Next
                End If
            Next
            ' Stop widths: wide bar, narrow space, narrow bar. The width string always has odd
            ' length, so it starts and ends on a bar.
            ans &= "100"

            If DrawFlameA Then
                Select Case N_A
                    Case N_ratios.n2
                        symlinkStartStop = "1111"
                    Case N_ratios.n2point5
                        symlinkStartStop = "1111111111"
                    Case N_ratios.n3
                        symlinkStartStop = "111111"
                End Select
            End If

            ' Quiet zone of 10 modules (20 for n2point5) between the side block and the symbol.
            Select Case N_A
                Case N_ratios.n2
                    symlinkStartStop &= "0000000000"
                Case N_ratios.n2point5
                    symlinkStartStop &= "00000000000000000000"
                Case N_ratios.n3
                    symlinkStartStop &= "0000000000"
            End Select

            ' Even positions are bars and odd ones spaces, because the start pattern begins with a
            ' bar. With n3, the stop "100" becomes "111" + "0" + "1".
            For x = 0 To ans.Length - 1
                If x Mod 2 = 0 Then
                    symlinkStartStop &= SymbolModule(ans(x), True)
                Else
                    symlinkStartStop &= SymbolModule(ans(x), False)
                End If
            Next

            Select Case N_A
                Case N_ratios.n2
                    symlinkStartStop &= "0000000000"
                Case N_ratios.n2point5
                    symlinkStartStop &= "00000000000000000000"
                Case N_ratios.n3
                    symlinkStartStop &= "0000000000"
            End Select

            If DrawFlameA Then
                Select Case N_A
                    Case N_ratios.n2
                        symlinkStartStop &= "1111"
                    Case N_ratios.n2point5
                        symlinkStartStop &= "1111111111"
                    Case N_ratios.n3
                        symlinkStartStop &= "111111"
                End Select
            End If

            Return symlinkStartStop
        End Function

        ''' <summary>
        ''' Converts one width character into module characters. Narrow is 1, 2 or 1 modules and
        ''' wide is 2, 5 or 3 modules, for n2, n2point5 and n3. Bars use "1" and spaces "0". Any
        ''' character other than "0" or "1" returns Nothing.
        ''' </summary>
        Private Function SymbolModule(ByVal width As Char, ByVal isBlackBar As Boolean) As String
            'Variable declaration
            Dim ans As String = Nothing

            Select Case CStr(width)
                Case "0"
                    If isBlackBar Then
                        Select Case N_A
                            Case N_ratios.n2
                                ans = "1"
                            Case N_ratios.n2point5
                                ans = "11"
                            Case N_ratios.n3
                                ans = "1"
                        End Select
                    Else
                        Select Case N_A
                            Case N_ratios.n2
                                ans = "0"
                            Case N_ratios.n2point5
                                ans = "00"
                            Case N_ratios.n3
                                ans = "0"
                        End Select
                    End If
                Case "1"
                    If isBlackBar Then
                        Select Case N_A
                            Case N_ratios.n2
                                ans = "11"
                            Case N_ratios.n2point5
                                ans = "11111"
                            Case N_ratios.n3
                                ans = "111"
                        End Select
                    Else
                        Select Case N_A
                            Case N_ratios.n2
                                ans = "00"
                            Case N_ratios.n2point5
                                ans = "00000"
                            Case N_ratios.n3
                                ans = "000"
                        End Select
                    End If
            End Select

            Return ans
        End Function


        ''' <summary>
        ''' Five widths per digit, with "1" marking a wide element; each pattern has exactly two
        ''' wide elements. Non-digits throw.
        ''' </summary>
        Private Function CharSymbol(ByVal Number As Char) As String
            Dim ans As String = Nothing


            Select Case CStr(Number)
                Case "0"
                    ans = "00110"
                Case "1"
                    ans = "10001"
                Case "2"
                    ans = "01001"
                Case "3"
                    ans = "11000"
                Case "4"
                    ans = "00101"
                Case "5"
                    ans = "10100"
                Case "6"
                    ans = "01100"
                Case "7"
                    ans = "00011"
                Case "8"
                    ans = "10010"
                Case "9"
                    ans = "01010"
                Case Else
                    Throw New ArgumentException("Invalid Number.")
            End Select

            Return ans
        End Function

        ''' <summary>
        ''' The value of the bar code.  
        ''' </summary>
        ''' <remarks></remarks>
        Public Property Value() As Long
            Get
                Return ValueA
            End Get
            Set(ByVal value As Long)
                ValueA = value
            End Set
        End Property
        ''' <summary>
        ''' Check digit.
        ''' </summary>
        ''' <returns>True=make a checksum,False=no checksum.  (initial value = True.)</returns>
        ''' <remarks></remarks>
        Public Property CheckSum() As Boolean
            Get
                Return CheckSumA
            End Get
            Set(ByVal value As Boolean)
                CheckSumA = value
            End Set
        End Property

        Public Property Space_in_value() As Boolean
            Get
                Return Space_in_valueA
            End Get
            Set(ByVal value As Boolean)
                Space_in_valueA = value
            End Set
        End Property

        Public Property DrawFlame() As Boolean
            Get
                Return DrawFlameA
            End Get
            Set(ByVal value As Boolean)
                DrawFlameA = value
            End Set
        End Property
    End Class

#End Region

#Region "UPC-A"

    ''' <summary>
    ''' Draws a twelve-digit code in a fixed 113-module layout with its own routine. The layout has
    ''' nine quiet modules and a guard on each side, six left digits from one pattern table, a
    ''' center guard, and six right digits from another table. Guard modules are marked "2" and
    ''' drawn longer than data bars.
    ''' </summary>
    Public Class UPC_A
        Inherits BarCodeBase
        ''' <summary>
        ''' Number to encode; values shorter than twelve digits are drawn with leading zeros.
        ''' </summary>
        Private ValueA As Long
        Private CheckSumA As Boolean = True
        ''' <summary>
        ''' When True, data bars are drawn at guard length and the caption is switched off on the
        ''' instance.
        ''' </summary>
        Private SameBarHeightA As Boolean = False

        ''' <summary>
        '''  Draw the barcode and make the image
        ''' </summary>
        ''' <param name="value">Value of the bar code.</param>
        ''' <returns>Drew barcode</returns>
        ''' <exception cref="System.ArgumentException"></exception>
        ''' <remarks></remarks>
        Public Function DrawBarCode(ByVal value As Long) As Image
            ValueA = value
            Return DrawBarCode()
        End Function

        ''' <summary>
        '''  Draw the barcode and make the image
        ''' </summary>
        ''' <returns>Drew barcode</returns>
        ''' <exception cref="System.ArgumentException"></exception>
        ''' <remarks></remarks>
        Public Function DrawBarCode() As Image
            ' Repeats GetBarCodeImage's sizing and rotation steps, but with two bar lengths and a
            ' two-part caption.
            Dim flameSize As Size
            Dim codeSize As Size
            Dim BarCodeImage As Bitmap
            Dim RotateImage As Bitmap
            Dim Grap As Graphics
            Dim offset As Integer = 0
            Dim symbol, symbolOddEven, printCher As String
            Dim x As Integer

            If HeightA < 0 Then
                Throw New ArgumentException("Invalid height.")
            End If

            ' The last digit of the Long is verified as the M10W3 check digit; leading zeros do
            ' not affect the sum.
            If CheckSumA AndAlso Not VerifiM10W3(ValueA) Then
                Throw New ArgumentException("Invalid check digit.")
            End If

            flameSize.Height = HeightA

            Select Case ValueA
                ' Twelve digits at most; larger values throw. Module count: 12 + 6×7 + 5 + 6×7 +
                ' 12 = 113, matching flameSize.Width.
                Case Is <= 999999999999
                    flameSize.Width = 113
                    printCher = ValueA.ToString("000000000000")
                    ' One parity character per digit: "0" selects the left table for digits 0–5,
                    ' and "2" the right table for digits 6–11.
                    symbolOddEven = "000000222222"
                    symbol = "000000000202"
                    For x = 0 To 11
                        ' The center guard "02020" goes between the sixth and the seventh digit.
                        If x = 6 Then
                            symbol &= "02020"
                        End If
                        symbol &= CharSymbol(printCher(x), symbolOddEven(x))
                    Next
                    symbol &= "202000000000"
                Case Else
                    Throw New ArgumentException("Invalid value.")
            End Select

            If SameBarHeightA Then
                ' Turning every data module into a guard module makes all bars the same length.
                ' WithValueCharA stays False on the instance for later draws too.
                symbol = symbol.Replace("1"c, "2"c)
                MyBase.WithValueCharA = False
            End If

            codeSize.Height = flameSize.Height + MarginsA.Top + MarginsA.Bottom
            codeSize.Width = flameSize.Width + MarginsA.Left + MarginsA.Right

            BarCodeImage = New Bitmap(codeSize.Width, codeSize.Height, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
            Grap = Graphics.FromImage(BarCodeImage)
            Grap.Clear(BackColorA)

            ' Without a caption, offset 3 lengthens all bars by three pixels. With one, data bars
            ' end at Top + Height - 9, guard bars at Top + Height - 4, and the text starts at Top
            ' + Height - 11.
            offset = 3
            If WithValueCharA Then
                Dim fnt As New Font(FontFamily.GenericMonospace, 8)
                Dim work As String
                Dim b As New SolidBrush(ForeColorA)
                offset = 0
                '数字部分作成
                work = ""
                For x = 0 To 5
                    work &= CStr(printCher(x))
                Next
                ' The x positions 22 and 68 are fixed bitmap columns, not offset by LeftMargin. At
                ' the default margin of 10 they fall at modules 12 and 58; the left half starts at
                ' module 12 and the right half at module 59.
                Grap.DrawString(work, fnt, b, 22, MarginsA.Top + flameSize.Height - 11)
                work = ""
                For x = 6 To 11
                    work &= CStr(printCher(x))
                Next
                Grap.DrawString(work, fnt, b, 68, MarginsA.Top + flameSize.Height - 11)
                b.Dispose()
                fnt.Dispose()
            End If

            Dim pen As New Pen(ForeColorA)
            For x = 0 To symbol.Length - 1
                Select Case CStr(symbol(x))
                    Case "1"
                        ' "1" marks a data module and "2" a guard module; "0" and any other
                        ' character stay background.
                        Grap.DrawLine(pen, x + MarginsA.Left, MarginsA.Top, x + MarginsA.Left, MarginsA.Top + flameSize.Height - 9 + offset)
                    Case "2"
                        Grap.DrawLine(pen, x + MarginsA.Left, MarginsA.Top, x + MarginsA.Left, MarginsA.Top + flameSize.Height - 4 + offset)
                    Case Else
                End Select

            Next
            pen.Dispose()
            Grap.Dispose()
            RotateImage = Nothing
            Select Case RotationA
                Case Rotations.r0
                    Return BarCodeImage
                Case Rotations.r90
                    RotateImage = New Bitmap(BarCodeImage.Height, BarCodeImage.Width, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
                    Dim BarCodePointR90(2) As Point
                    BarCodePointR90(0) = New Point(BarCodeImage.Height, 0)
                    BarCodePointR90(1) = New Point(BarCodeImage.Height, BarCodeImage.Width)
                    BarCodePointR90(2) = New Point(0, 0)
                    Grap = Graphics.FromImage(RotateImage)
                    Grap.DrawImage(BarCodeImage, BarCodePointR90)
                    Grap.Dispose()
                Case Rotations.r180
                    RotateImage = New Bitmap(BarCodeImage.Width, BarCodeImage.Height, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
                    Dim BarCodePointR180(2) As Point
                    BarCodePointR180(0) = New Point(BarCodeImage.Width, BarCodeImage.Height)
                    BarCodePointR180(1) = New Point(0, BarCodeImage.Height)
                    BarCodePointR180(2) = New Point(BarCodeImage.Width, 0)
                    Grap = Graphics.FromImage(RotateImage)
                    Grap.DrawImage(BarCodeImage, BarCodePointR180)
                    Grap.Dispose()
                Case Rotations.r270
                    RotateImage = New Bitmap(BarCodeImage.Height, BarCodeImage.Width, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
                    Dim BarCodePointR270(2) As Point
                    BarCodePointR270(0) = New Point(0, BarCodeImage.Width)
                    BarCodePointR270(1) = New Point(0, 0)
                    BarCodePointR270(2) = New Point(BarCodeImage.Height, BarCodeImage.Width)
                    Grap = Graphics.FromImage(RotateImage)
                    Grap.DrawImage(BarCodeImage, BarCodePointR270)
                    Grap.Dispose()
            End Select
            Return RotateImage
        End Function

        ''' <summary>
        ''' Returns the seven-module pattern of a digit. Parity "0" uses the left table, whose
        ''' patterns start with a space, and "2" the right table, whose patterns start with a bar.
        ''' Other parity characters throw.
        ''' </summary>
        Private Function CharSymbol(ByVal Number As Char, ByVal SymbolOddEven As Char) As String
            Dim ans As String = Nothing

            Select Case CStr(SymbolOddEven)
                Case "0"
                    Select Case CStr(Number)
                        Case "0"
                            ans = "0001101"
                        Case "1"
                            ans = "0011001"
                        Case "2"
                            ans = "0010011"
                        Case "3"
                            ans = "0111101"
                        Case "4"
                            ans = "0100011"
                        Case "5"
                            ans = "0110001"
                        Case "6"
                            ans = "0101111"
                        Case "7"
                            ans = "0111011"
                        Case "8"
                            ans = "0110111"
                        Case "9"
                            ans = "0001011"
                        Case Else
                            Throw New ArgumentException("Invalid Number.")
                    End Select
                Case "2"
                    Select Case CStr(Number)
                        Case "0"
                            ans = "1110010"
                        Case "1"
                            ans = "1100110"
                        Case "2"
                            ans = "1101100"
                        Case "3"
                            ans = "1000010"
                        Case "4"
                            ans = "1011100"
                        Case "5"
                            ans = "1001110"
                        Case "6"
                            ans = "1010000"
                        Case "7"
                            ans = "1000100"
                        Case "8"
                            ans = "1001000"
                        Case "9"
                            ans = "1110100"
                        Case Else
                            Throw New ArgumentException("Invalid Number.")
                    End Select
                Case Else
                    Throw New ArgumentException("Invalid SymbolOddEven.")
            End Select

            Return ans
        End Function


        ''' <summary>
        ''' Looks up a six-character parity pattern for a digit and appends twelve more parity
        ''' characters, returning 18 characters. Non-digits throw.
        ''' </summary>
        Private Function SymbolOddEven(ByVal Number As Char) As String
            Dim ans As String = Nothing
            Select Case CStr(Number)
                Case "0"
                    ans = "000000"
                Case "1"
                    ans = "001011"
                Case "2"
                    ans = "001101"
                Case "3"
                    ans = "001110"
                Case "4"
                    ans = "010011"
                Case "5"
                    ans = "011001"
                Case "6"
                    ans = "011100"
                Case "7"
                    ans = "010101"
                Case "8"
                    ans = "010110"
                Case "9"
                    ans = "011010"
                Case Else
                    Throw New ArgumentException("Invalid Number.")
            End Select
            ans &= "000000222222"
            Return ans
        End Function

        ''' <summary>
        ''' The value of the bar code.  
        ''' </summary>
        ''' <remarks></remarks>
        Public Property Value() As Long
            Get
                Return ValueA
            End Get
            Set(ByVal value As Long)
                ValueA = value
            End Set
        End Property
        ''' <summary>
        ''' Check digit.
        ''' </summary>
        ''' <returns>True=make a checksum,False=no checksum.</returns>
        ''' <remarks></remarks>
        Public Property CheckSum() As Boolean
            Get
                Return CheckSumA
            End Get
            Set(ByVal value As Boolean)
                CheckSumA = value
            End Set
        End Property

        Public Property SameBarHeight() As Boolean
            Get
                Return SameBarHeightA
            End Get
            Set(ByVal value As Boolean)
                SameBarHeightA = value
            End Set
        End Property
    End Class
#End Region

#Region "UPC-E"

    ''' <summary>
    ''' Draws an eight-digit short code: a leading 0, six data digits and a check digit. The check
    ''' digit's parity pattern chooses between two tables for the six data digits, and validity is
    ''' checked by expanding the code to the twelve-digit form. The class also hides the base M10W3
    ''' calculators with versions that take the seven digits before the check.
    ''' </summary>
    Public Class UPC_E
        Inherits BarCodeBase
        ''' <summary>
        ''' Integer value. The leading 0 of the code is not stored; zero-padding to eight digits
        ''' restores it.
        ''' </summary>
        Private ValueA As Integer
        Private CheckSumA As Boolean = True
        Private SameBarHeightA As Boolean = False

        ''' <summary>
        '''  Draw the barcode and make the image
        ''' </summary>
        ''' <param name="value">Value of the bar code.</param>
        ''' <returns>Drew barcode</returns>
        ''' <exception cref="System.ArgumentException"></exception>
        ''' <remarks></remarks>
        Public Function DrawBarCode(ByVal value As Integer) As Image
            ValueA = value
            Return DrawBarCode()
        End Function

        ''' <summary>
        '''  Draw the barcode and make the image
        ''' </summary>
        ''' <returns>Drew barcode</returns>
        ''' <exception cref="System.ArgumentException"></exception>
        ''' <remarks></remarks>
        Public Function DrawBarCode() As Image
            ' Same drawing steps as UPC_A, with one eight-digit caption group.
            Dim flameSize As Size
            Dim codeSize As Size
            Dim BarCodeImage As Bitmap
            Dim RotateImage As Bitmap
            Dim Grap As Graphics
            Dim offset As Integer = 0
            Dim symbol, symbolOddEven, printCher As String
            Dim x As Integer

            If HeightA < 0 Then
                Throw New ArgumentException("Invalid height.")
            End If
            ' UPCEtoUPCA returns -1 when the value is not a valid short code, including when the
            ' check digit is wrong.
            If CheckSumA AndAlso UPCEtoUPCA(ValueA) < 0 Then
                Throw New ArgumentException("Invalid check digit.")
            End If

            flameSize.Height = HeightA

            Select Case ValueA
                ' Eight digits at most; larger values throw. printCher(0) is the number-system
                ' digit and printCher(7) the check digit, so only digits 1–6 become bar patterns.
                Case Is <= 99999999
                    flameSize.Width = 81
                    printCher = ValueA.ToString("00000000")
                    ' The check digit picks the parity string; position x - 1 of that string
                    ' decides the table for data digit x.
                    symbolOddEven = Me.SymbolOddEven(printCher(7))
                    ' Seven quiet modules, then the opening guard "202".
                    symbol = "0000000202"
                    For x = 1 To 6
                        symbol &= CharSymbol(printCher(x), symbolOddEven(x - 1))
                    Next
                    ' Closing guard "020202", then four quiet modules.
                    symbol &= "0202020000"
                Case Else
                    Throw New ArgumentException("Invalid value.")
            End Select

            If SameBarHeightA Then
                symbol = symbol.Replace("1"c, "2"c)
                MyBase.WithValueCharA = False
            End If

            codeSize.Height = flameSize.Height + MarginsA.Top + MarginsA.Bottom
            codeSize.Width = flameSize.Width + MarginsA.Left + MarginsA.Right

            BarCodeImage = New Bitmap(codeSize.Width, codeSize.Height, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
            Grap = Graphics.FromImage(BarCodeImage)
            Grap.Clear(BackColorA)

            offset = 3
            If WithValueCharA Then
                Dim fnt As New Font(FontFamily.GenericMonospace, 8)
                Dim work As String
                Dim b As New SolidBrush(ForeColorA)
                offset = 0
                '数字部分作成
                work = ""
                For x = 0 To 7
                    work &= CStr(printCher(x))
                Next
                ' All eight digits in one run, starting at fixed column 19.
                Grap.DrawString(work, fnt, b, 19, MarginsA.Top + flameSize.Height - 11)
                b.Dispose()
                fnt.Dispose()
            End If

            Dim pen As New Pen(ForeColorA)
            For x = 0 To symbol.Length - 1
                Select Case CStr(symbol(x))
                    Case "1"
                        Grap.DrawLine(pen, x + MarginsA.Left, MarginsA.Top, x + MarginsA.Left, MarginsA.Top + flameSize.Height - 9 + offset)
                    Case "2"
                        Grap.DrawLine(pen, x + MarginsA.Left, MarginsA.Top, x + MarginsA.Left, MarginsA.Top + flameSize.Height - 4 + offset)
                    Case Else
                End Select

            Next
            pen.Dispose()
            Grap.Dispose()
            RotateImage = Nothing
            Select Case RotationA
                Case Rotations.r0
                    Return BarCodeImage
                Case Rotations.r90
                    RotateImage = New Bitmap(BarCodeImage.Height, BarCodeImage.Width, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
                    Dim BarCodePointR90(2) As Point
                    BarCodePointR90(0) = New Point(BarCodeImage.Height, 0)
                    BarCodePointR90(1) = New Point(BarCodeImage.Height, BarCodeImage.Width)
                    BarCodePointR90(2) = New Point(0, 0)
                    Grap = Graphics.FromImage(RotateImage)
                    Grap.DrawImage(BarCodeImage, BarCodePointR90)
                    Grap.Dispose()
                Case Rotations.r180
                    RotateImage = New Bitmap(BarCodeImage.Width, BarCodeImage.Height, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
                    Dim BarCodePointR180(2) As Point
                    BarCodePointR180(0) = New Point(BarCodeImage.Width, BarCodeImage.Height)
                    BarCodePointR180(1) = New Point(0, BarCodeImage.Height)
                    BarCodePointR180(2) = New Point(BarCodeImage.Width, 0)
                    Grap = Graphics.FromImage(RotateImage)
                    Grap.DrawImage(BarCodeImage, BarCodePointR180)
                    Grap.Dispose()
                Case Rotations.r270
                    RotateImage = New Bitmap(BarCodeImage.Height, BarCodeImage.Width, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
                    Dim BarCodePointR270(2) As Point
                    BarCodePointR270(0) = New Point(0, BarCodeImage.Width)
                    BarCodePointR270(1) = New Point(0, 0)
                    BarCodePointR270(2) = New Point(BarCodeImage.Height, BarCodeImage.Width)
                    Grap = Graphics.FromImage(RotateImage)
                    Grap.DrawImage(BarCodeImage, BarCodePointR270)
                    Grap.Dispose()
            End Select
            Return RotateImage
        End Function

        ''' <summary>
        ''' Parity "1" selects the first table and "0" the second; any other character throws.
        ''' </summary>
        Private Function CharSymbol(ByVal Number As Char, ByVal SymbolOddEven As Char) As String
            Dim ans As String = Nothing

            Select Case CStr(SymbolOddEven)
                Case "1"
                    Select Case CStr(Number)
                        Case "0"
                            ans = "0001101"
                        Case "1"
                            ans = "0011001"
                        Case "2"
                            ans = "0010011"
                        Case "3"
                            ans = "0111101"
                        Case "4"
                            ans = "0100011"
                        Case "5"
                            ans = "0110001"
                        Case "6"
                            ans = "0101111"
                        Case "7"
                            ans = "0111011"
                        Case "8"
                            ans = "0110111"
                        Case "9"
                            ans = "0001011"
                        Case Else
                            Throw New ArgumentException("Invalid Number.")
                    End Select
                Case "0"
                    Select Case CStr(Number)
                        Case "0"
                            ans = "0100111"
                        Case "1"
                            ans = "0110011"
                        Case "2"
                            ans = "0011011"
                        Case "3"
                            ans = "0100001"
                        Case "4"
                            ans = "0011101"
                        Case "5"
                            ans = "0111001"
                        Case "6"
                            ans = "0000101"
                        Case "7"
                            ans = "0010001"
                        Case "8"
                            ans = "0001001"
                        Case "9"
                            ans = "0010111"
                        Case Else
                            Throw New ArgumentException("Invalid Number.")
                    End Select
                Case Else
                    Throw New ArgumentException("Invalid SymbolOddEven.")
            End Select

            Return ans
        End Function


        ''' <summary>
        ''' Six parity characters per check digit; "0" yields "000111".
        ''' </summary>
        Private Function SymbolOddEven(ByVal Number As Char) As String
            Dim ans As String = Nothing
            Select Case CStr(Number)
                Case "0"
                    ans = "000111"
                Case "1"
                    ans = "001011"
                Case "2"
                    ans = "001101"
                Case "3"
                    ans = "001110"
                Case "4"
                    ans = "010011"
                Case "5"
                    ans = "011001"
                Case "6"
                    ans = "011100"
                Case "7"
                    ans = "010101"
                Case "8"
                    ans = "010110"
                Case "9"
                    ans = "011010"
                Case Else
                    Throw New ArgumentException("Invalid Number.")
            End Select

            Return ans
        End Function

        ''' <summary>
        ''' The value of the bar code.  
        ''' </summary>
        ''' <remarks></remarks>
        Public Property Value() As Integer
            Get
                Return ValueA
            End Get
            Set(ByVal value As Integer)
                ValueA = value
            End Set
        End Property
        ''' <summary>
        ''' Check digit.
        ''' </summary>
        ''' <returns>True=make a checksum,False=no checksum.</returns>
        ''' <remarks></remarks>
        Public Property CheckSum() As Boolean
            Get
                Return CheckSumA
            End Get
            Set(ByVal value As Boolean)
                CheckSumA = value
            End Set
        End Property

        Public Property SameBarHeight() As Boolean
            Get
                Return SameBarHeightA
            End Get
            Set(ByVal value As Boolean)
                SameBarHeightA = value
            End Set
        End Property

        ''' <summary>
        ''' Returns the expanded twelve-digit number, or -1 when expansion or verification fails.
        ''' </summary>
        Private Function UPCEtoUPCA(ByVal UPCEcode As Integer) As Long
            Return CLng(UPCEtoUPCA(UPCEcode.ToString))
        End Function

        ''' <summary>
        ''' Expands an eight-digit short code to twelve digits by the rule chosen by digit 6 (the
        ''' last data digit), then verifies the M10W3 check digit on the result. Example "01234565":
        ''' digit 6 is 6, giving "012345000065", whose check digit computes to 5, so that string is
        ''' returned.
        ''' </summary>
        Private Function UPCEtoUPCA(ByVal UPCEcode As String) As String
            ' Non-numeric text and strings of more than eight characters return "-1" instead of
            ' throwing.
            If Not IsNumeric(UPCEcode) Then
                Return "-1"
            End If

            If UPCEcode.Length > 8 Then
                Return "-1"
            End If

            ' Shorter input is zero-padded on the left, restoring the leading number-system 0 lost
            ' by Integer storage.
            If UPCEcode.Length < 8 Then
                UPCEcode = UPCEcode.PadLeft(8, "0"c)
            End If

            Dim digit As Char() = UPCEcode.ToCharArray
            Dim ans As String

            ' Only number system 0 is accepted.
            If digit(0) <> "0"c Then
                Return "-1"
            End If

            ' When digit 6 is 0, 1 or 2, it is placed after the first two data digits and followed
            ' by four zeros. For 3 and 4 the run of zeros moves further right. For 5–9, four zeros
            ' come before it at the end.
            Select Case digit(6)
                Case "0"c, "1"c, "2"c
                    ans = CStr(digit(0)) & CStr(digit(1)) & CStr(digit(2)) & CStr(digit(6)) & "0000" & CStr(digit(3)) & CStr(digit(4)) & CStr(digit(5)) & CStr(digit(7))
                Case "3"c
                    ans = CStr(digit(0)) & CStr(digit(1)) & CStr(digit(2)) & CStr(digit(3)) & "00000" & CStr(digit(4)) & CStr(digit(5)) & CStr(digit(7))
                Case "4"c
                    ans = CStr(digit(0)) & CStr(digit(1)) & CStr(digit(2)) & CStr(digit(3)) & CStr(digit(4)) & "00000" & CStr(digit(5)) & CStr(digit(7))
                Case "5"c, "6"c, "7"c, "8"c, "9"c
                    ans = CStr(digit(0)) & CStr(digit(1)) & CStr(digit(2)) & CStr(digit(3)) & CStr(digit(4)) & CStr(digit(5)) & "0000" & CStr(digit(6)) & CStr(digit(7))
                Case Else
                    Return "-1"
            End Select

            ' The inherited VerifiM10W3 is not replaced by the Overloads members below, so it
            ' checks the full twelve-digit form with the base calculation.
            If VerifiM10W3(ans) Then
                Return ans
            Else
                Return "-1"
            End If
        End Function

        ''' <summary>
        ''' Calculate the checksum for M10W3 method.
        ''' </summary>
        ''' <param name="Value">Value includes no checksum. value must be 19digit or less of the number</param>
        ''' <returns>The check digit</returns>
        ''' <exception cref="System.ArgumentException"></exception>
        ''' <remarks></remarks>
        Public Overloads Function CalcM10W3(ByVal Value As Integer) As Integer
            ' Returns the result as Integer; an invalid short code gives -1.
            Return CInt(CalcM10W3(Value.ToString))
        End Function

        ''' <summary>
        ''' Calculate the checksum for M10W3 method.
        ''' </summary>
        ''' <param name="Value">Value includes no checksum. Value Must be 19digit or less of the number</param>
        ''' <returns>String of the check digit</returns>
        ''' <exception cref="System.ArgumentException"></exception>
        ''' <remarks></remarks>
        Public Overloads Function CalcM10W3(ByVal Value As String) As String
            ' Takes the seven digits before the check, expands them like UPCEtoUPCA but without
            ' the check digit, and computes the check with the base method. Example: "0123456"
            ' expands to "01234500006", whose digit is 5.
            If Not IsNumeric(Value) Then
                Return "-1"
            End If

            If Value.Length > 7 Then
                Return "-1"
            End If

            If Value.Length < 7 Then
                Value = Value.PadLeft(7, "0"c)
            End If

            Dim digit As Char() = Value.ToCharArray
            Dim ans As String

            If digit(0) <> "0"c Then
                Return "-1"
            End If

            Select Case digit(6)
                Case "0"c, "1"c, "2"c
                    ans = CStr(digit(0)) & CStr(digit(1)) & CStr(digit(2)) & CStr(digit(6)) & "0000" & CStr(digit(3)) & CStr(digit(4)) & CStr(digit(5))
                Case "3"c
                    ans = CStr(digit(0)) & CStr(digit(1)) & CStr(digit(2)) & CStr(digit(3)) & "00000" & CStr(digit(4)) & CStr(digit(5))
                Case "4"c
                    ans = CStr(digit(0)) & CStr(digit(1)) & CStr(digit(2)) & CStr(digit(3)) & CStr(digit(4)) & "00000" & CStr(digit(5))
                Case "5"c, "6"c, "7"c, "8"c, "9"c
                    ans = CStr(digit(0)) & CStr(digit(1)) & CStr(digit(2)) & CStr(digit(3)) & CStr(digit(4)) & CStr(digit(5)) & "0000" & CStr(digit(6))
                Case Else
                    Return "-1"
            End Select

            ' MyBase is required here: this class's own CalcM10W3(String) would see eleven
            ' characters, more than seven, and return "-1".
            Return MyBase.CalcM10W3(ans)
        End Function

        ''' <summary>
        ''' Add the checksum for M10W3 method.
        ''' </summary>
        ''' <param name="Value">Value includes no checksum. Value Must be 19digit or less of the number</param>
        ''' <returns>value which added a check digit</returns>
        ''' <exception cref="System.ArgumentException"></exception>
        ''' <remarks></remarks>
        Public Overloads Function AddM10W3(ByVal Value As Integer) As Integer
            ' Appends the digit arithmetically: 123456 becomes 1234560 + 5 = 1234565, which
            ' printed with eight digits is "01234565".
            Return Value * 10 + CalcM10W3(Value)
        End Function

        ''' <summary>
        ''' Add the checksum for M10W3 method.
        ''' </summary>
        ''' <param name="Value">Value includes no checksum. Value Must be 19digit or less of the number</param>
        ''' <returns>value which added a check digit</returns>
        ''' <exception cref="System.ArgumentException"></exception>
        ''' <remarks></remarks>
        Public Overloads Function AddM10W3(ByVal Value As String) As String
            ' Appends as text: "0123456" becomes "01234565".
            Value &= CalcM10W3(Value)
            Return Value
        End Function

    End Class
#End Region

#Region "JAN"

    ''' <summary>
    ''' Draws an eight-digit or a thirteen-digit code, depending on the size of the value. Both
    ''' layouts use the same digit tables as UPC_A. In the long form the first digit is not drawn as
    ''' bars; instead, through SymbolOddEven, it chooses the tables for the left half.
    ''' </summary>
    Public Class JAN

        Inherits BarCodeBase
        Private ValueA As Long
        Private CheckSumA As Boolean = True
        Private SameBarHeightA As Boolean = False

        ''' <summary>
        '''  Draw the barcode and make the image
        ''' </summary>
        ''' <param name="value">Value of the bar code.</param>
        ''' <returns>Drew barcode</returns>
        ''' <exception cref="System.ArgumentException"></exception>
        ''' <remarks></remarks>
        Public Function DrawBarCode(ByVal value As Long) As Image
            ValueA = value
            Return DrawBarCode()
        End Function

        ''' <summary>
        '''  Draw the barcode and make the image
        ''' </summary>
        ''' <returns>Drew barcode</returns>
        ''' <exception cref="System.ArgumentException"></exception>
        ''' <remarks></remarks>
        Public Function DrawBarCode() As Image
            ' Same drawing steps as UPC_A; the judge flag records which layout was chosen so the
            ' caption can follow it.
            Dim flameSize As Size
            Dim codeSize As Size
            Dim BarCodeImage As Bitmap
            Dim RotateImage As Bitmap
            Dim Grap As Graphics
            Dim offset As Integer = 0
            Dim symbol, symbolOddEven, printCher As String
            Dim x As Integer
            Dim judge As Boolean

            If HeightA < 0 Then
                Throw New ArgumentException("Invalid height.")
            End If
            If CheckSumA AndAlso Not VerifiM10W3(ValueA) Then
                Throw New ArgumentException("Invalid check digit.")
            End If

            flameSize.Height = HeightA

            Select Case ValueA
                ' Values up to 99999999 always take the eight-digit layout: 10 + 4×7 + 5 + 4×7 +
                ' 10 = 81 modules.
                Case Is <= 99999999
                    judge = True
                    flameSize.Width = 81
                    printCher = ValueA.ToString("00000000")
                    ' The first four digits use the left table and the last four the right table.
                    symbolOddEven = "00002222"
                    symbol = "0000000202"
                    For x = 0 To 7
                        If x = 4 Then
                            symbol &= "02020"
                        End If
                        symbol &= CharSymbol(printCher(x), symbolOddEven(x))
                    Next
                    symbol &= "2020000000"

                ' Larger values up to thirteen digits use the 113-module layout; anything larger
                ' throws.
                Case Is <= 9999999999999
                    flameSize.Width = 113
                    printCher = ValueA.ToString("0000000000000")
                    ' The leading digit is read only for its parity string. The remaining twelve
                    ' digits are drawn, which is why printCher is indexed from 1.
                    symbolOddEven = Me.SymbolOddEven(printCher(0))
                    symbol = "000000000202"
                    For x = 0 To 11
                        If x = 6 Then
                            symbol &= "02020"
                        End If
                        symbol &= CharSymbol(printCher(x + 1), symbolOddEven(x))
                    Next
                    symbol &= "202000000000"
                Case Else
                    Throw New ArgumentException("Invalid value.")
            End Select

            If SameBarHeightA Then
                symbol = symbol.Replace("1"c, "2"c)
                MyBase.WithValueCharA = False
            End If

            codeSize.Height = flameSize.Height + MarginsA.Top + MarginsA.Bottom
            codeSize.Width = flameSize.Width + MarginsA.Left + MarginsA.Right

            BarCodeImage = New Bitmap(codeSize.Width, codeSize.Height, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
            Grap = Graphics.FromImage(BarCodeImage)
            Grap.Clear(BackColorA)

            offset = 3
            If WithValueCharA Then
                Dim fnt As New Font(FontFamily.GenericMonospace, 8)
                Dim work As String
                Dim b As New SolidBrush(ForeColorA)
                offset = 0
                '数字部分作成
                If judge Then
                    work = ""
                    For x = 0 To 3
                        work &= CStr(printCher(x))
                    Next
                    Grap.DrawString(work, fnt, b, 19, MarginsA.Top + flameSize.Height - 11)
                    work = ""
                    For x = 4 To 7
                        work &= CStr(printCher(x))
                    Next
                    Grap.DrawString(work, fnt, b, 51, MarginsA.Top + flameSize.Height - 11)
                Else
                    ' The leading digit of the long form is shown on its own at column 10, and
                    ' only when it is not 0.
                    work = CStr(printCher(0))
                    If work <> "0" Then
                        Grap.DrawString(work, fnt, b, 10, MarginsA.Top + flameSize.Height - 11)
                    End If
                    work = ""
                    For x = 1 To 6
                        work &= CStr(printCher(x))
                    Next
                    Grap.DrawString(work, fnt, b, 22, MarginsA.Top + flameSize.Height - 11)
                    work = ""
                    For x = 7 To 12
                        work &= CStr(printCher(x))
                    Next
                    Grap.DrawString(work, fnt, b, 68, MarginsA.Top + flameSize.Height - 11)
                End If

                b.Dispose()
                fnt.Dispose()
            End If

            Dim pen As New Pen(ForeColorA)
            For x = 0 To symbol.Length - 1
                Select Case CStr(symbol(x))
                    Case "1"
                        Grap.DrawLine(pen, x + MarginsA.Left, MarginsA.Top, x + MarginsA.Left, MarginsA.Top + flameSize.Height - 9 + offset)
                    Case "2"
                        Grap.DrawLine(pen, x + MarginsA.Left, MarginsA.Top, x + MarginsA.Left, MarginsA.Top + flameSize.Height - 4 + offset)
                    Case Else
                End Select

            Next

            pen.Dispose()
            Grap.Dispose()
            RotateImage = Nothing
            Select Case RotationA
                Case Rotations.r0
                    Return BarCodeImage
                Case Rotations.r90
                    RotateImage = New Bitmap(BarCodeImage.Height, BarCodeImage.Width, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
                    Dim BarCodePointR90(2) As Point
                    BarCodePointR90(0) = New Point(BarCodeImage.Height, 0)
                    BarCodePointR90(1) = New Point(BarCodeImage.Height, BarCodeImage.Width)
                    BarCodePointR90(2) = New Point(0, 0)
                    Grap = Graphics.FromImage(RotateImage)
                    Grap.DrawImage(BarCodeImage, BarCodePointR90)
                    Grap.Dispose()
                Case Rotations.r180
                    RotateImage = New Bitmap(BarCodeImage.Width, BarCodeImage.Height, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
                    Dim BarCodePointR180(2) As Point
                    BarCodePointR180(0) = New Point(BarCodeImage.Width, BarCodeImage.Height)
                    BarCodePointR180(1) = New Point(0, BarCodeImage.Height)
                    BarCodePointR180(2) = New Point(BarCodeImage.Width, 0)
                    Grap = Graphics.FromImage(RotateImage)
                    Grap.DrawImage(BarCodeImage, BarCodePointR180)
                    Grap.Dispose()
                Case Rotations.r270
                    RotateImage = New Bitmap(BarCodeImage.Height, BarCodeImage.Width, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
                    Dim BarCodePointR270(2) As Point
                    BarCodePointR270(0) = New Point(0, BarCodeImage.Width)
                    BarCodePointR270(1) = New Point(0, 0)
                    BarCodePointR270(2) = New Point(BarCodeImage.Height, BarCodeImage.Width)
                    Grap = Graphics.FromImage(RotateImage)
                    Grap.DrawImage(BarCodeImage, BarCodePointR270)
                    Grap.Dispose()
            End Select
            Return RotateImage
        End Function

        ''' <summary>
        ''' Parity "0" and "1" select the two left-half tables and "2" the right-half table; other
        ''' characters throw.
        ''' </summary>
        Private Function CharSymbol(ByVal Number As Char, ByVal SymbolOddEven As Char) As String
            Dim ans As String = Nothing

            Select Case CStr(SymbolOddEven)
                Case "0"
                    Select Case CStr(Number)
                        Case "0"
                            ans = "0001101"
                        Case "1"
                            ans = "0011001"
                        Case "2"
                            ans = "0010011"
                        Case "3"
                            ans = "0111101"
                        Case "4"
                            ans = "0100011"
                        Case "5"
                            ans = "0110001"
                        Case "6"
                            ans = "0101111"
                        Case "7"
                            ans = "0111011"
                        Case "8"
                            ans = "0110111"
                        Case "9"
                            ans = "0001011"
                        Case Else
                            Throw New ArgumentException("Invalid Number.")
                    End Select
                Case "1"
                    Select Case CStr(Number)
                        Case "0"
                            ans = "0100111"
                        Case "1"
                            ans = "0110011"
                        Case "2"
                            ans = "0011011"
                        Case "3"
                            ans = "0100001"
                        Case "4"
                            ans = "0011101"
                        Case "5"
                            ans = "0111001"
                        Case "6"
                            ans = "0000101"
                        Case "7"
                            ans = "0010001"
                        Case "8"
                            ans = "0001001"
                        Case "9"
                            ans = "0010111"
                        Case Else
                            Throw New ArgumentException("Invalid Number.")
                    End Select
                Case "2"
                    Select Case CStr(Number)
                        Case "0"
                            ans = "1110010"
                        Case "1"
                            ans = "1100110"
                        Case "2"
                            ans = "1101100"
                        Case "3"
                            ans = "1000010"
                        Case "4"
                            ans = "1011100"
                        Case "5"
                            ans = "1001110"
                        Case "6"
                            ans = "1010000"
                        Case "7"
                            ans = "1000100"
                        Case "8"
                            ans = "1001000"
                        Case "9"
                            ans = "1110100"
                        Case Else
                            Throw New ArgumentException("Invalid Number.")
                    End Select
                Case Else
                    Throw New ArgumentException("Invalid SymbolOddEven.")
            End Select

            Return ans
        End Function


        ''' <summary>
        ''' Six parity characters for the left half come from the leading digit, followed by
        ''' "222222" for the right half, twelve in all. A leading "0" draws every left digit from
        ''' the first table.
        ''' </summary>
        Private Function SymbolOddEven(ByVal Number As Char) As String
            Dim ans As String = Nothing
            Select Case CStr(Number)
                Case "0"
                    ans = "000000"
                Case "1"
                    ans = "001011"
                Case "2"
                    ans = "001101"
                Case "3"
                    ans = "001110"
                Case "4"
                    ans = "010011"
                Case "5"
                    ans = "011001"
                Case "6"
                    ans = "011100"
                Case "7"
                    ans = "010101"
                Case "8"
                    ans = "010110"
                Case "9"
                    ans = "011010"
                Case Else
                    Throw New ArgumentException("Invalid Number.")
            End Select
            ans &= "222222"
            Return ans
        End Function

        ''' <summary>
        ''' The value of the bar code.  
        ''' </summary>
        ''' <remarks></remarks>
        Public Property Value() As Long
            Get
                Return ValueA
            End Get
            Set(ByVal value As Long)
                ValueA = value
            End Set
        End Property
        ''' <summary>
        ''' Check digit.
        ''' </summary>
        ''' <returns>True=make a checksum,False=no checksum.</returns>
        ''' <remarks></remarks>
        Public Property CheckSum() As Boolean
            Get
                Return CheckSumA
            End Get
            Set(ByVal value As Boolean)
                CheckSumA = value
            End Set
        End Property

        Public Property SameBarHeight() As Boolean
            Get
                Return SameBarHeightA
            End Get
            Set(ByVal value As Boolean)
                SameBarHeightA = value
            End Set
        End Property
    End Class
#End Region


End Class
