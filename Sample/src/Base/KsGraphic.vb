' Converts between System.Drawing.Color and the HSB, YCrCb and HLS colour models. HSB and YCrCb
' are computed here, while HLS goes through the SHLWAPI functions on their 0–240 scale, with
' IntRGBfromColor and ColorFromIntRGB packing and unpacking the integer RGB those functions use.
' Each model structure checks ranges in its setters and throws System.ArgumentException, so the
' overloads taking separate numbers validate before converting. ColorLightnessChange chains
' HLSfromColor, a luminance adjustment and ColorFromHLS.
Namespace Base
Friend Class KsGraphic

    ''' <summary>
    ''' Luma and two chroma components on a 0–255 scale, where 128 means no chroma for
    ''' ColorFromYCrCb; every setter rejects values outside 0 to 255 inclusive, and a default
    ''' instance holds all zeros.
    ''' </summary>
    Friend Structure ColorYCrCb

        Private YCrCb_Y As Single
        Private YCrCb_Cr As Single
        Private YCrCb_Cb As Single

        ''' <summary>
        ''' 輝度(0～255)を取得または設定します。
        ''' </summary>
        ''' <value>0～255の範囲の数値を設定できます</value>
        ''' <returns>輝度(0～255)</returns>
        Friend Property Y() As Single
            Get
                Y = YCrCb_Y
            End Get
            Set(ByVal value As Single)
                If value < 0 OrElse value > 255 Then
                    Throw New System.ArgumentException("値は、0から255までの範囲でなければなりません。")
                End If

                YCrCb_Y = value
            End Set
        End Property

        ''' <summary>
        ''' 色差(0～255)を取得または設定します。
        ''' </summary>
        ''' <value>0～255の範囲の数値を設定できます</value>
        ''' <returns>色差(0～255)</returns>
        Friend Property Cr() As Single
            Get
                Cr = YCrCb_Cr
            End Get
            Set(ByVal value As Single)
                If value < 0 OrElse value > 255 Then
                    Throw New System.ArgumentException("値は、0から255までの範囲でなければなりません。")
                End If

                YCrCb_Cr = value
            End Set
        End Property

        ''' <summary>
        ''' 色差(0～255)を取得または設定します。
        ''' </summary>
        ''' <value>0～255の範囲の数値を設定できます</value>
        ''' <returns>色差(0～255)</returns>
        Friend Property Cb() As Single
            Get
                Cb = YCrCb_Cb
            End Get
            Set(ByVal value As Single)
                If value < 0 OrElse value > 255 Then
                    Throw New System.ArgumentException("値は、0から255までの範囲でなければなりません。")
                End If

                YCrCb_Cb = value
            End Set
        End Property

    End Structure

    ''' <summary>
    ''' H is in degrees from 0 to 360 inclusive, and S and V are fractions from 0 to 1; 360 is
    ''' accepted and ColorFromHSB maps it to the same colour as 0.
    ''' </summary>
    Friend Structure ColorHSB

        Private hsb_H As Single
        Private hsb_S As Single
        Private hsb_V As Single

        ''' <summary>
        ''' 色相(0～360)を取得または設定します。
        ''' </summary>
        ''' <value>0～360の範囲の数値を設定できます</value>
        ''' <returns>色相(0～360)</returns>
        Friend Property H() As Single
            Get
                H = hsb_H
            End Get
            Set(ByVal value As Single)
                If value < 0 OrElse value > 360 Then
                    Throw New System.ArgumentException("値は、0から360までの範囲でなければなりません。")
                End If

                hsb_H = value
            End Set
        End Property

        ''' <summary>
        ''' 彩度(0～1)を取得または設定します。
        ''' </summary>
        ''' <value>0～1の範囲の数値を設定できます</value>
        ''' <returns>彩度(0～1)</returns>
        Friend Property S() As Single
            Get
                S = hsb_S
            End Get
            Set(ByVal value As Single)
                If value < 0 OrElse value > 1 Then
                    Throw New System.ArgumentException("値は、0から1までの範囲でなければなりません。")
                End If

                hsb_S = value
            End Set
        End Property

        ''' <summary>
        ''' 明度(0～1)を取得または設定します。
        ''' </summary>
        ''' <value>0～1の範囲の数値を設定できます</value>
        ''' <returns>明度(0～1)</returns>
        Friend Property V() As Single
            Get
                V = hsb_V
            End Get
            Set(ByVal value As Single)
                If value < 0 OrElse value > 1 Then
                    Throw New System.ArgumentException("値は、0から1までの範囲でなければなりません。")
                End If

                hsb_V = value
            End Set
        End Property

    End Structure

    ''' <summary>
    ''' HSB値をColor型へ変換
    ''' </summary>
    ''' <param name="hsb">HSB値</param>
    ''' <returns>Color型色毎</returns>
    Friend Overloads Shared Function ColorFromHSB(ByVal hsb As ColorHSB) As Color

        ' Hexagon-sector conversion: hue divided by 60 picks a sector, ff is the position inside
        ' it, and m, n and k are the lowest, falling and rising channels. E.g. H 90, S 1, V 1
        ' gives hh 1.5, i 1, ff 0.5, m 0 and n 127.5, and sector 1 yields (128, 255, 0), because
        ' assigning Single to Integer rounds half to even.
        Dim vV As Single
        Dim iR, iG, iB As Integer

        vV = hsb.V * 255
        If vV < 0 Then vV = 0
        If vV > 255 Then vV = 255

        ' Zero saturation is grey: every channel equals the scaled brightness and hue is ignored.
        If hsb.S <= 0 Then
            iR = vV
            iG = vV
            iB = vV
        Else
            Dim hh As Single
            Dim i As Single
            Dim m, n, k As Single

            hh = hsb.H / 60
            ' Cut with 0 digits uses Floor for positive values, and H is never negative, so this
            ' is the whole sector number, e.g. 1.5 becomes 1.
            i = CSng(KsMath.Round(hh, 0S, KsMath.RoundingMethods.Cut))

            Dim ff As Single = hh - i
            m = vV * (1 - hsb.S)
            n = vV * (1 - ff * hsb.S)
            k = vV * (1 - (1 - ff) * hsb.S)

            If m < 0 Then m = 0
            If m > 255 Then m = 255
            If n < 0 Then n = 0
            If n > 255 Then n = 255
            If k < 0 Then k = 0
            If k > 255 Then k = 255

            ' Case 6 only occurs when H is exactly 360, giving hh 6 and ff 0, so it shares sector
            ' 0 and produces the same colour as hue 0.
            Select Case CInt(i)
                Case 0, 6
                    iR = vV
                    iG = k
                    iB = m

                Case 1
                    iR = n
                    iG = vV
                    iB = m

                Case 2
                    iR = m
                    iG = vV
                    iB = k

                Case 3
                    iR = m
                    iG = n
                    iB = vV

                Case 4
                    iR = k
                    iG = m
                    iB = vV

                Case 5
                    iR = vV
                    iG = m
                    iB = n
            End Select
        End If

        Return Color.FromArgb(iR, iG, iB)

    End Function

    ''' <summary>
    ''' HSB値をColor型へ変換
    ''' </summary>
    ''' <param name="h">色相(0～360)</param>
    ''' <param name="s">彩度(0～1)</param>
    ''' <param name="v">明度(0～1)</param>
    ''' <returns>Color型色毎</returns>
    ''' <remarks>内部でColor型色毎に変換後返します</remarks>
    Friend Overloads Shared Function ColorFromHSB(ByVal h As Single, ByVal s As Single, ByVal v As Single) As Color

        ' Setting through the structure's properties makes out-of-range arguments throw before any
        ' conversion takes place.
        Dim hsb As ColorHSB
        hsb.H = h
        hsb.S = s
        hsb.V = v

        Return ColorFromHSB(hsb)

    End Function

    ''' <summary>
    ''' YCrCb値をColor型へ変換
    ''' </summary>
    ''' <param name="YCrCb">YCrCb値</param>
    ''' <returns>Color型色毎</returns>
    Friend Overloads Shared Function ColorFromYCrCb(ByVal YCrCb As ColorYCrCb) As Color

        Dim R As Integer
        Dim G As Integer
        Dim B As Integer

        ' Cr and Cb are shifted by 128 so that mid-scale means no colour, then BT.601-style
        ' coefficients rebuild RGB; e.g. Y 100 with Cr and Cb at 128 gives grey (100, 100, 100).
        Dim sngR As Single = YCrCb.Cr - 128
        Dim sngB As Single = YCrCb.Cb - 128

        R = CInt(YCrCb.Y + 1.402 * sngR)
        G = CInt(YCrCb.Y - 0.344 * sngB - 0.714 * sngR)
        B = CInt(YCrCb.Y + 1.772 * sngB)

        ' Some combinations leave 0–255, e.g. Y 255 with Cb 255 gives B of about 480, so each
        ' channel is clamped before Color.FromArgb, which rejects such values.
        If (R < 0) Then R = 0 Else If (255 < R) Then R = 255
        If (G < 0) Then G = 0 Else If (255 < G) Then G = 255
        If (B < 0) Then B = 0 Else If (255 < B) Then B = 255

        Return Color.FromArgb(R, G, B)


    End Function

    ''' <summary>
    ''' YCrCb値をColor型へ変換
    ''' </summary>
    ''' <param name="Y">輝度(0～255)</param>
    ''' <param name="Cr">色差(0～255)</param>
    ''' <param name="Cb">色差(0～255)</param>
    ''' <returns>Color型色毎</returns>
    Friend Overloads Shared Function ColorFromYCrCb(ByVal Y As Single, ByVal Cr As Single, ByVal Cb As Single) As Color

        ' As with the HSB overload, the setters validate Y, Cr and Cb before conversion.
        Dim YCrCb As ColorYCrCb
        YCrCb.Y = Y
        YCrCb.Cr = Cr
        YCrCb.Cb = Cb

        Return ColorFromYCrCb(YCrCb)

    End Function

    ''' <summary>
    ''' All three components use the 0–240 scale of the SHLWAPI colour functions, stored as Short to
    ''' match their parameters, and each setter rejects values outside it.
    ''' </summary>
    Friend Structure ColorHLS

        Private hls_H As Short
        Private hls_S As Short
        Private hls_L As Short

        ''' <summary>
        ''' 色相(0～240)を取得または設定します。
        ''' </summary>
        ''' <value>0～240の範囲の数値を設定できます</value>
        ''' <returns>色相(0～240)</returns>
        Friend Property H() As Short
            Get
                H = hls_H

            End Get
            Set(ByVal value As Short)
                If value < 0 OrElse value > 240 Then
                    Throw New System.ArgumentException("値は、0から240までの範囲でなければなりません。")
                End If

                hls_H = value

            End Set
        End Property

        ''' <summary>
        ''' 輝度(0～240)を取得または設定します。
        ''' </summary>
        ''' <value>0～240の範囲の数値を設定できます</value>
        ''' <returns>輝度(0～240)</returns>
        Friend Property L() As Short
            Get
                L = hls_L
            End Get
            Set(ByVal value As Short)
                If value < 0 OrElse value > 240 Then
                    Throw New System.ArgumentException("値は、0から240までの範囲でなければなりません。")
                End If

                hls_L = value
            End Set
        End Property

        ''' <summary>
        ''' 彩度(0～240)を取得または設定します。
        ''' </summary>
        ''' <value>0～240の範囲の数値を設定できます</value>
        ''' <returns>彩度(0～240)</returns>
        Friend Property S() As Short
            Get
                S = hls_S
            End Get
            Set(ByVal value As Short)
                If value < 0 OrElse value > 240 Then
                    Throw New System.ArgumentException("値は、0から240までの範囲でなければなりません。")
                End If

                hls_S = value
            End Set
        End Property

    End Structure

    ''' <summary>
    ''' スタンドアロン関数
    ''' </summary>
    ''' <param name="clrRGB">INTのRGB</param>
    ''' <param name="pwHue">色相</param>
    ''' <param name="pwLuminance">輝度</param>
    ''' <param name="pwSaturation">彩度</param>
    Public Declare Sub ColorRGBToHLS Lib "SHLWAPI" ( _
        ByVal clrRGB As Integer, _
        ByRef pwHue As Short, _
        ByRef pwLuminance As Short, _
        ByRef pwSaturation As Short)

    ''' <summary>
    ''' スタンドアロン関数
    ''' </summary>
    ''' <param name="wHue">色相</param>
    ''' <param name="wLuminance">輝度</param>
    ''' <param name="wSaturation">彩度</param>
    ''' <returns>INT型RGB値</returns>
    Public Declare Function ColorHLSToRGB Lib "SHLWAPI" ( _
        ByVal wHue As Short, _
        ByVal wLuminance As Short, _
        ByVal wSaturation As Short) As Integer

    ''' <summary>
    ''' HLS値をColor型へ変換
    ''' </summary>
    ''' <param name="hls">HLS値</param>
    ''' <returns>Color型色毎</returns>
    Friend Overloads Shared Function ColorFromHLS(ByVal hls As ColorHLS) As Color

        ' L is passed before S because ColorHLSToRGB takes hue, luminance, saturation; the packed
        ' integer it returns is unpacked by ColorFromIntRGB.
        Return ColorFromIntRGB(ColorHLSToRGB(hls.H, hls.L, hls.S))

    End Function


    ''' <summary>
    ''' HLS値をColor型へ変換
    ''' </summary>
    ''' <param name="h">色相(0～240)</param>
    ''' <param name="l">輝度(0～240)</param>
    ''' <param name="s">彩度(0～240)</param>
    ''' <returns>Color型色毎</returns>
    Friend Overloads Shared Function ColorFromHLS(ByVal h As Short, ByVal l As Short, ByVal s As Short) As Color

        ' The setters check the 0–240 range before the native call is made.
        Dim hls As ColorHLS
        hls.H = h
        hls.L = l
        hls.S = s

        Return ColorFromHLS(hls)

    End Function

    ''' <summary>
    ''' Color型色毎をHSB値へ変換
    ''' </summary>
    ''' <param name="color">Color型色毎</param>
    ''' <returns>HSB値</returns>
    Friend Shared Function HSBfromColor(ByVal color As Color) As ColorHSB

        ' Hue comes from which channel is largest and the signed difference of the other two over
        ' the range dlt; e.g. (255, 128, 0) gives mx 255, mn 0, dlt 255, hue about 30.1, S 1 and V
        ' 1.
        Dim mx As Integer = KsMath.Max(color.R, color.G, color.B)
        Dim mn As Integer = KsMath.Min(color.R, color.G, color.B)
        Dim dlt As Integer = mx - mn

        Dim hsb As ColorHSB
        If (mx - mn) > 0 Then

            If color.R = mx Then
                ' Adding 360 before Mod keeps hue non-negative when green is below blue, e.g. G −
                ' B = −dlt gives −60 + 360 = 300.
                hsb.H = CSng(((((CInt(color.G) - CInt(color.B)) / dlt) * 60) + 360) Mod 360)

            ElseIf color.G = mx Then
                hsb.H = CSng((((CInt(color.B) - CInt(color.R)) / dlt) * 60) + 120)

            ElseIf color.B = mx Then
                hsb.H = CSng((((CInt(color.R) - CInt(color.G)) / dlt) * 60) + 240)

            End If

        Else

            ' Grey has no dominant channel, so hue is fixed at 0.
            hsb.H = 0

        End If

        If mx > 0 Then
            hsb.S = CSng((mx - mn) / mx)
        Else
            hsb.S = 0
        End If

        hsb.V = CSng(mx / 255)

        Return hsb

    End Function

    ''' <summary>
    ''' Color型色毎をYCbrCb値へ変換
    ''' </summary>
    ''' <param name="color">Color型色毎</param>
    ''' <returns>YCbrCb値</returns>
    Friend Shared Function YCrCbFromColor(ByVal color As Color) As ColorYCrCb

        Dim YCrCb As ColorYCrCb

        ' Pure red or pure blue would give a chroma of 0.5 × 255 + 128 = 255.5, which the setter
        ' would reject, so Min caps Cr and Cb at 255; the lowest reachable values stay just above
        ' 0, so no lower cap is needed.
        YCrCb.Y = CSng(0.299R * color.R + 0.587R * color.G + 0.114R * color.B)
        YCrCb.Cr = CSng(System.Math.Min(255.0R, 0.5R * color.R - 0.419R * color.G - 0.081R * color.B + 128.0R))
        YCrCb.Cb = CSng(System.Math.Min(255.0R, -0.169R * color.R - 0.332R * color.G + 0.5R * color.B + 128.0R))

        Return YCrCb

    End Function

    ''' <summary>
    ''' Color型色毎をHLS値へ変換
    ''' </summary>
    ''' <param name="color">Color型色毎</param>
    ''' <returns>HLS値</returns>
    Friend Shared Function HLSfromColor(ByVal color As Color) As ColorHLS

        Dim IntColor As Integer = IntRGBfromColor(color)

        Dim hls As ColorHLS

        ' The native call fills hue, luminance and saturation in that order, which is why L comes
        ' before S here.
        ColorRGBToHLS(IntColor, hls.H, hls.L, hls.S)

        Return hls

    End Function

    ''' <summary>
    ''' Color型色毎をINT型RGB値へ変換
    ''' </summary>
    ''' <param name="color">Color型色毎</param>
    ''' <returns>INT型RGB値</returns>
    Friend Shared Function IntRGBfromColor(ByVal color As Color) As Integer

        ' Visual Basic's RGB puts red in the low byte, green in the next and blue in the third,
        ' the layout the SHLWAPI functions use; e.g. (255, 128, 0) becomes 33023.
        Return RGB(color.R, color.G, color.B)

    End Function

    ''' <summary>
    ''' INT型RGB値をColor型へ変換
    ''' </summary>
    ''' <param name="IntRGB">INT型RGB値</param>
    ''' <returns>Color型色毎</returns>
    Friend Shared Function ColorFromIntRGB(ByVal IntRGB As Integer) As Color

        ' Masks each byte and divides by its place value to undo RGB's packing, e.g. 33023 gives r
        ' 255, g 32768 / 256 = 128 and b 0; alpha is always set to 255.
        Dim r As Double = (IntRGB And 255)
        Dim g As Double = ((IntRGB And 65280) / 256)
        Dim b As Double = ((IntRGB And 16711680&) / (256 ^ 2))

        If r < 0 Then r = 0 Else If r > 255 Then r = 255
        If g < 0 Then g = 0 Else If g > 255 Then g = 255
        If b < 0 Then b = 0 Else If r > 255 Then b = 255

        Return Color.FromArgb(255, CInt(r), CInt(g), CInt(b))

    End Function

#Region "HLS値の明度(Luminance)増減処理"

    ''' <summary>
    ''' Color型色毎より、HLS値の明度(Luminance)増減処理を行い、Color型色毎を返す
    ''' </summary>
    ''' <param name="originColor">Color型色毎</param>
    ''' <param name="ratio">変化度が大きすぎるため暫定採用#####</param>
    ''' <returns>HLS値の明度(Luminance)増減処理後のColor型色毎</returns>
    Friend Shared Function ColorLightnessChange(ByVal originColor As Color, ByVal ratio As Single) As Color

        ' Moves luminance a fraction of the way toward 240 for a positive ratio or toward 0 for a
        ' negative one; e.g. L 120 with ratio 0.5 gives 120 + 60 = 180, and ratio −0.5 gives 60.
        Dim hls As ColorHLS = HLSfromColor(originColor)

        ' A ratio beyond ±1 would push L past 240 or below 0, so it is rejected; ratio 1 lands
        ' exactly on 240.
        If ratio > 1 OrElse ratio < -1 Then
            Throw New System.ArgumentException("ratioは、-1から1の範囲でなければなりません。")
        End If

        Select Case True

            '0の場合、何もしないのと同じ
            Case ratio = 0

                ' Returning the input skips the round trip through the 0–240 HLS scale.
                Return originColor

            '明るくする
            Case ratio > 0
                hls.L += CType((240 - hls.L) * ratio, Short)

            Case ratio < 0
                hls.L -= hls.L * -ratio

        End Select

        Return ColorFromHLS(hls)

    End Function

#End Region

End Class

End Namespace
