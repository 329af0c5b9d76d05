Imports ZenvoTo.ElviRen
Imports ZenvoTo.ElviRen.BarCode

' Expected bars come from each symbology's published tables, written as bar/space run widths
' (wide = 3 narrow for CODE39/NW7); check digits are worked out by hand in the comments.
' Defaults: margins 10, Height 50, value text on (bars stop 9 rows early), black on white.
Public Class ElviRenTests
    Const Black As Integer = &HFF000000, White As Integer = &HFFFFFFFF
    Const E91 As String = "91908082032710036040000057850807091510793282"

    ' Row y as "1" fore colour, "0" back colour, "?" other (e.g. anti-aliased text).
    Private Shared Function Bits(img As Image, y As Integer, Optional fore As Integer = Black, Optional back As Integer = White) As String
        Dim b = CType(img, Bitmap), s As New Text.StringBuilder
        For x = 0 To b.Width - 1
            Dim c = b.GetPixel(x, y).ToArgb
            s.Append(If(c = fore, "1"c, If(c = back, "0"c, "?"c)))
        Next
        Return s.ToString
    End Function

    ' Run widths of a row, quiet zones trimmed: "0110100" -> "211".
    Private Shared Function Runs(s As String) As String
        s = s.Trim("0"c)
        Dim r As New Text.StringBuilder, n = 1
        For i = 1 To s.Length
            If i < s.Length AndAlso s(i) = s(i - 1) Then n += 1 Else r.Append(n) : n = 1
        Next
        Return r.ToString
    End Function

    Private Shared Function R(spaced As String) As String
        Return spaced.Replace(" ", "")
    End Function

    Private Shared Sub Bad(f As Func(Of Object))
        Assert.Throws(Of ArgumentException)(f)
    End Sub

    ' What sample13 draws (check characters included), plus UPC-A and UPC-E.
    Private Shared Function Make(kind As String) As BarCodeBase
        Select Case kind
            Case "CODE128" : Return New CODE128 With {.StartChar = CodeSets.CodeB, .Value = "1234567890asdf"}
            Case "CODE39" : Return New CODE39 With {.Value = "*1234567890asdfP*"}
            Case "EAN128_91" : Return New EAN128_91 With {.Value = E91}
            Case "ITF" : Return New ITF With {.Value = 34987306989055}
            Case "JAN13" : Return New JAN With {.Value = 4901085057704}
            Case "JAN8" : Return New JAN With {.Value = 40329055}
            Case "JapanPostal" : Return New JapanPostal With {.Value = "65900681-22"}
            Case "NW7" : Return New NW7 With {.Value = "a12345678903a"}
            Case "UPC_A" : Return New UPC_A With {.Value = 36000291452}
            Case Else : Return New UPC_E With {.Value = 1234565}
        End Select
    End Function

    Private Shared Function Draw(b As BarCodeBase) As Bitmap
        Dim o As Object = b
        Return o.DrawBarCode() ' late bound: each class has a parameterless DrawBarCode
    End Function

    Private Class Raw ' exposes the shared renderer
        Inherits BarCodeBase
        Public Function Img(symbolData As String, text As String) As Image
            Return GetBarCodeImage(symbolData, text)
        End Function
    End Class

    '--- the sample13 barcodes ----------------------------------------------------------------

    <Fact>
    Public Sub Code128_SampleCodeB()
        ' Start B 104, data = ASCII - 32; check (104 + sum value x position) Mod 103 = 4844 Mod 103 = 3.
        Dim img = New CODE128 With {.StartChar = CodeSets.CodeB}.DrawBarCode("1234567890asdf")
        Assert.Equal(New Size(20 + 16 * 11 + 13 + 20, 70), img.Size)
        Assert.Equal(R("211214 123221 223211 221132 221231 213212 223112 312131 311222 321122 123122 " &
                       "121124 114212 141221 112412 121223 2331112"), Runs(Bits(img, 30)))
        Assert.Equal(20, Bits(img, 30).IndexOf("1"c))
        Assert.Equal(Bits(img, 10), Bits(img, 48)) ' bars rows 10..50, text from row 49
        Assert.Equal("10", Bits(img, 50)(20) & Bits(img, 51)(20))
        Assert.Matches("[1?]", Bits(img, 53)) ' value text below the bars
        ' SHIFT in set B takes one character from set A: start B 104, SHIFT 98, tab 73, a 65;
        ' check (104 + 98 + 73 x 2 + 65 x 3) Mod 103 = 28.
        img = New CODE128 With {.StartChar = CodeSets.CodeB, .EscapeChar = "*"}.DrawBarCode("*SHIFT*" & vbTab & "a")
        Assert.Equal(R("211214 411311 142112 121124 322112 2331112"), Runs(Bits(img, 30)))
    End Sub

    <Fact>
    Public Sub Code39_SampleWithAddM43()
        ' 1..9,0 = 45; A 10, S 28, D 13, F 15: 111 Mod 43 = 25 = "P". Lower case reads as upper.
        Dim c As New CODE39
        Dim v = c.AddM43("*1234567890asdf*")
        Assert.Equal("*1234567890asdfP*", v)
        Assert.True(c.VerifiM43(v))
        Dim img = c.DrawBarCode(v)
        Assert.Equal(New Size(20 + 17 * 16 - 1 + 20, 70), img.Size)
        Assert.Equal(R("1311313111 3113111131 1133111131 3133111111 1113311131 3113311111 1133311111 " &
            "1113113131 3113113111 1133113111 1113313111 3111131131 1131113311 1111331131 1131331111 " &
            "1131311311 131131311"), Runs(Bits(img, 30)))
        Assert.Equal(Bits(img, 30), Bits(c.DrawBarCode("*1234567890ASDFP*"), 30))
    End Sub

    <Fact>
    Public Sub Ean128_91_Sample()
        ' Weights 3,1 from the right over the first 43 digits give the final "2". Code C: START C,
        ' FNC1, 22 digit pairs, check (105 + 102 + sum pair x (i + 2)) Mod 103 = 71, stop.
        Dim e As New EAN128_91
        Assert.True(e.VerifiM10W3(E91))
        Dim img = e.DrawBarCode(E91)
        Assert.Equal(New Size(20 + 25 * 11 + 13 + 20, 70), img.Size)
        Assert.Equal(R("211232 411131 412121 214121 111242 121241 121223 312212 221312 121223 314111 " &
            "231113 212222 212222 312113 124211 132212 122312 221213 113222 221312 134111 232121 " &
            "121241 122114 2331112"), Runs(Bits(img, 25)))
        Assert.Equal(Bits(img, 10), Bits(img, 34)) ' bars get Height - 25 rows, then two text lines
        Assert.Equal("10", Bits(img, 34)(307) & Bits(img, 35)(307))
        Assert.Matches("[1?]", Bits(img, 40) & Bits(img, 41))
    End Sub

    <Theory>
    <InlineData(N_ratios.n2, 1, 2, 10, 4)>
    <InlineData(N_ratios.n2point5, 2, 5, 20, 10)>
    <InlineData(N_ratios.n3, 1, 3, 10, 6)>
    Public Sub Itf_Sample(ratio As N_ratios, narrow As Integer, wide As Integer, quiet As Integer, endBar As Integer)
        ' Check: 3498730698905 weighted 3,1 from the right = 155 -> 5. Start NNNN, pairs
        ' interleaved (bars = 1st digit, spaces = 2nd), stop WNN; quiet zone 10 narrow.
        Dim p = "NNWWN WNNNW NWNNW WWNNN NNWNW WNWNN NWWNN NNNWW WNNWN NWNWN".Split(" "c), d = "34987306989055", f = "NNNN"
        For i = 0 To 12 Step 2
            For k = 0 To 4
                f &= p(Val(d(i)))(k) & p(Val(d(i + 1)))(k)
            Next
        Next
        f &= "WNN"
        Dim frame = New String("1"c, endBar) & New String("0"c, quiet), sym = frame
        For i = 0 To f.Length - 1
            sym &= New String(If(i Mod 2 = 0, "1"c, "0"c), If(f(i) = "W"c, wide, narrow))
        Next
        sym &= StrReverse(frame)
        Dim img = New ITF With {.N_ratio = ratio}.DrawBarCode(34987306989055)
        Dim pad = New String("0"c, 10), bearer = pad & New String("1"c, sym.Length) & pad
        Assert.Equal(New Size(sym.Length + 20, 70), img.Size)
        Assert.Equal(pad & sym & pad, Bits(img, 30))
        Assert.Equal(bearer, Bits(img, 10 + endBar - 1)) ' bearers as thick as the end bars
        Assert.Equal(bearer, Bits(img, 50))
        img = New ITF With {.N_ratio = ratio, .DrawFlame = False}.DrawBarCode(34987306989055)
        Assert.Equal(pad & sym.Substring(endBar, sym.Length - 2 * endBar) & pad, Bits(img, 10))
    End Sub

    <Fact>
    Public Sub Jan_13And8DigitsOnOneInstance()
        ' 490108505770 -> 96 -> check 4, first digit 4 = parity LGLLGG; 4032905 -> 65 -> check 5.
        Dim j As New JAN
        Assert.Equal(4, j.CalcM10W3(490108505770))
        Dim img = j.DrawBarCode(4901085057704)
        Assert.Equal(New Size(133, 70), img.Size)
        Assert.Equal(19, Bits(img, 30).IndexOf("1"c))
        Assert.Equal("11131121123222132113121132111111321112311312131232111132111", Runs(Bits(img, 30)))
        img = j.DrawBarCode(40329055)
        Assert.Equal(New Size(101, 70), img.Size)
        Assert.Equal(17, Bits(img, 30).IndexOf("1"c))
        Assert.Equal("1111132321114112122111113112321112311231111", Runs(Bits(img, 30)))
        ' Text off: data bars end at row 54, guard bars (x 17) at row 59.
        j.WithValueChar = False
        img = j.DrawBarCode(40329055)
        Assert.Equal("1010", Bits(img, 54)(21) & Bits(img, 55)(21) & Bits(img, 59)(17) & Bits(img, 60)(17))
        j.WithValueChar = True : j.SameBarHeight = True ' all bars guard height; turns the text off
        Assert.Equal("1"c, Bits(j.DrawBarCode(40329055), 59)(21))
        Assert.False(j.WithValueChar)
        Assert.Equal("11132111411111432113211321111111212231122221113212312122111",
                     Runs(Bits(New UPC_A().DrawBarCode(36000291452), 30)))
        ' UPC-E 01234565 -> 012345000065, check 5, parity EOOOEE.
        Assert.Equal("111122221221411231113211114111111", Runs(Bits(New UPC_E().DrawBarCode(1234565), 30)))
    End Sub

    ' Japan Post bar kinds at Size 2, read in rows 5 (upper) and 13 (lower) of each bar column.
    Private Shared Function PostBars(img As Image) As String
        Dim up = Bits(img, 5), dn = Bits(img, 13), s = ""
        For x = 4 To up.Length - 5 Step 4
            s &= If(up(x) = "1"c, If(dn(x) = "1"c, "1", "2"), If(dn(x) = "1"c, "3", "4"))
        Next
        Return s
    End Function

    <Fact>
    Public Sub JapanPostal_Sample()
        ' 6590068 1-22 + 9 x CC4 (14): sum 175, Mod 19 = 4, check 15 = CC5. Bars: 1 long, 2 upper,
        ' 3 lower, 4 timing; START 13, STOP 31, - 414, CC4 432, CC5 243.
        Dim j As New JapanPostal
        Dim img = j.DrawBarCode("65900681-22")
        Assert.Equal(New Size(274, 20), img.Size)
        Assert.Equal(R("13 321 141 411 144 144 321 231 114 414 132 132 ") & StrDup(9, "x").Replace("x", "432") & "243" & "31", PostBars(img))
        Assert.Equal("0000" & StrDup(67, "x").Replace("x", "1100") & "00", Bits(img, 9))
        ' "a" = CC1 + 0 (324 144); 11 + 18 x 14 = 263, Mod 19 = 16, check 3 = 312.
        Assert.Equal("13324144" & StrDup(18, "x").Replace("x", "432") & "31231", PostBars(j.DrawBarCode("a")))
        j.Size = 3
        Assert.Equal(New Size(23 * 18 - 3, 30), j.DrawBarCode().Size)
        Assert.Throws(Of NoObjectException)(Sub() j.Height = 10)
        Assert.Throws(Of NoObjectException)(Function() j.Margins)
        Bad(Function() j.DrawBarCode("6590068#"))
        j.Size = 0
        Bad(Function() j.DrawBarCode("1"))
    End Sub

    <Fact>
    Public Sub Nw7_SampleWithAddM16()
        ' a 16 + 1..9,0 (45) + a 16 = 77, Mod 16 = 13, check 16 - 13 = 3.
        Dim n As New NW7
        Dim v = n.AddM16("a1234567890a")
        Assert.Equal("a12345678903a", v)
        Assert.True(n.VerifiM16(v))
        Dim img = n.DrawBarCode(v)
        Assert.Equal(New Size(20 + 2 * 13 + 11 * 11 + 12 + 20, 70), img.Size)
        Assert.Equal(R("11331311 11113311 11131131 33111111 11311311 31111311 13111131 13113111 13311111 " &
                       "31131111 11111331 33111111 1133131"), Runs(Bits(img, 30)))
    End Sub

    <Fact>
    Public Sub UPC_E_CheckDigitZeroParityAndWrongCheckDigit()
        ' Check digit 0 needs parity EEEOOO ("000111").
        ' 01366630 -> 013600000660, check 0: 1,3,6 even (G), 6,6,3 odd (L).
        Assert.Equal("111122211414111111411141411111111", Runs(Bits(New UPC_E().DrawBarCode(1366630), 30)))
        ' A wrong UPC-E check digit is an argument error.
        Bad(Function() New UPC_E().DrawBarCode(1234560))
    End Sub

    '--- shared renderer and common settings --------------------------------------------------

    <Fact>
    Public Sub DrawBarCode_EqualsGetBarCodeImageOfStandardModules()
        Dim q = New String("0"c, 10), r As New Raw
        ' CODE39 "*A*", one-module gaps; the text keeps the asterisks.
        Dim star = "100010111011101"
        Same(r.Img(q & star & "0111010100010111" & "0" & star & q, "*A*"), New CODE39 With {.CheckSum = False}.DrawBarCode("*A*"))
        ' CODE128 B "A": start 104, A 33, check (104 + 33) Mod 103 = 34, stop.
        Same(r.Img(q & "11010010000" & "10100011000" & "10001011000" & "1100011101011" & q, "A"),
             New CODE128 With {.StartChar = CodeSets.CodeB}.DrawBarCode("A"))
        ' NW7 "a1a" without check.
        Same(r.Img(q & "1011100010001" & "0" & "10101110001" & "0" & "1011100010001" & q, "a1a"),
             New NW7 With {.CheckSum = False}.DrawBarCode("a1a"))
        ' Renderer alone: margins (l, r, t, b) = (1, 2, 3, 4), Height 20.
        r.Margins = New Printing.Margins(1, 2, 3, 4) : r.Height = 20
        Dim img = r.Img("0110", "")
        Assert.Equal(New Size(7, 27), img.Size)
        Assert.Equal("0011000 0011000 0000000", Bits(img, 3) & " " & Bits(img, 13) & " " & Bits(img, 14)) ' text on: 11 rows
        r.WithValueChar = False
        img = r.Img("0110", "")
        Assert.Equal("0011000 0000000", Bits(img, 22) & " " & Bits(img, 23))
    End Sub

    Private Shared Sub Same(a As Bitmap, b As Bitmap)
        Assert.Equal(a.Size, b.Size)
        For y = 0 To a.Height - 1
            Assert.Equal(Bits(a, y), Bits(b, y))
        Next
    End Sub

    Public Shared ReadOnly Kinds As New TheoryData(Of String) From {
        "CODE128", "CODE39", "EAN128_91", "ITF", "JAN13", "JAN8", "JapanPostal", "NW7", "UPC_A", "UPC_E"}

    <Theory, MemberData(NameOf(Kinds))>
    Public Sub Rotation_TurnsTheR0ImageExactly(kind As String)
        Dim b = Make(kind), src = Draw(b), w = src.Width, h = src.Height
        For Each rot In {Rotations.r90, Rotations.r180, Rotations.r270}
            b.Rotation = rot
            Dim dst = Draw(b), bad = 0
            Assert.Equal(If(rot = Rotations.r180, src.Size, New Size(h, w)), dst.Size)
            For y = 0 To h - 1
                For x = 0 To w - 1
                    Dim p = If(rot = Rotations.r90, New Point(h - 1 - y, x),
                            If(rot = Rotations.r180, New Point(w - 1 - x, h - 1 - y), New Point(y, w - 1 - x)))
                    If src.GetPixel(x, y).ToArgb <> dst.GetPixel(p.X, p.Y).ToArgb Then bad += 1
                Next
            Next
            Assert.Equal(0, bad)
        Next
        b.Rotation = CType(45, Rotations)
        Assert.Null(Draw(b)) ' an undefined rotation gives Nothing
    End Sub

    <Theory, MemberData(NameOf(Kinds))>
    Public Sub Colours_ReplaceBlackAndWhite(kind As String)
        Dim b = Make(kind), y = If(kind = "JapanPostal", 9, 25), plain = Bits(Draw(b), y)
        b.ForeColor = Color.Red : b.BackColor = Color.Yellow
        Dim img = Draw(b)
        Assert.Contains("1", plain)
        Assert.Equal(plain, Bits(img, y, Color.Red.ToArgb, Color.Yellow.ToArgb))
        Assert.Equal(Color.Yellow.ToArgb, img.GetPixel(0, 0).ToArgb)
    End Sub

    <Theory, MemberData(NameOf(Kinds))>
    Public Sub Margins_MoveTheBars_NegativeHeightThrows(kind As String)
        If kind = "JapanPostal" Then Return ' its margins and Height throw (see above)
        Dim b = Make(kind), img = Draw(b)
        b.LeftMargin = 3 : b.TopMargin = 4 : b.RightMargin = 5 : b.BottomMargin = 6
        Dim m = Draw(b)
        Assert.Equal(New Size(img.Width - 12, img.Height - 10), m.Size)
        Assert.Equal(Bits(img, 25).Substring(7, m.Width), Bits(m, 19))
        Assert.Equal(New String("0"c, m.Width), Bits(m, 3))
        b.Height = -1
        Bad(Function() Draw(b))
    End Sub

    '--- argument checks ------------------------------------------------------------------------

    <Fact>
    Public Sub ArgumentChecks()
        Dim c128 As New CODE128 With {.StartChar = CodeSets.CodeA}
        Bad(Function() c128.DrawBarCode("a")) ' lower case is not in set A
        c128.StartChar = CodeSets.CodeC
        Bad(Function() c128.DrawBarCode("12a4"))
        c128.EscapeChar = "*"
        Bad(Function() c128.DrawBarCode("1*FNC1*2")) ' lone digit before FNC1
        Dim c39 As New CODE39
        Bad(Function() c39.DrawBarCode("*ABX*")) ' check should be L
        Bad(Function() c39.DrawBarCode("*A#L*"))
        Bad(Function() c39.CalcM43("AB*"))
        c39.CheckSum = False
        Bad(Function() c39.DrawBarCode("*a_*"))
        Dim nw As New NW7
        Bad(Function() nw.DrawBarCode("A121A")) ' check should be "/"
        Bad(Function() nw.CalcM16("E12A"))
        nw.CheckSum = False
        Bad(Function() nw.DrawBarCode("A1#A"))
        Dim e As New EAN128_91
        Bad(Function() e.DrawBarCode(E91.Substring(0, 43) & "3"))
        e.Height = 24 ' the bars need Height >= 25
        Bad(Function() e.DrawBarCode(E91))
        Bad(Function() New ITF().DrawBarCode(34987306989054))
        Bad(Function() New ITF With {.CheckSum = False}.DrawBarCode(-12))
        Bad(Function() New JAN().DrawBarCode(4901085057705))
        Bad(Function() New JAN With {.CheckSum = False}.DrawBarCode(12345678901234))
        Bad(Function() New UPC_A().DrawBarCode(36000291453))
        Bad(Function() New UPC_A With {.CheckSum = False}.DrawBarCode(1234567890123))
        Bad(Function() New UPC_E With {.CheckSum = False}.DrawBarCode(123456789))
    End Sub
End Class
