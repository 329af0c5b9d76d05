' Three-way Min and Max for Byte, Integer and Single, plus rounding of Double and Decimal to a
' chosen number of decimal places by one of four methods. Rounding scales the value by 10 to the
' power of the digit count, applies Floor, Ceiling or Math.Round to the scaled value, and divides
' back.
Namespace Base
''' <summary>
''' 数学系クラス
''' </summary>
Friend Class KsMath

    ''' <summary>
    ''' Byte型 最小値取得
    ''' </summary>
    ''' <param name="val1">比較値1</param>
    ''' <param name="val2">比較値2</param>
    ''' <param name="val3">最小値(比較値3)</param>
    ''' <returns>最小値</returns>
    Friend Overloads Shared Function Min(ByVal val1 As Byte, ByVal val2 As Byte, ByVal val3 As Byte) As Byte

        ' Compares the smaller of the first two values against the third; on a tie val3 is
        ' returned, which is equal anyway.
        Min = If(Math.Min(val1, val2) < val3, Math.Min(val1, val2), val3)

    End Function

    ''' <summary>
    ''' Byte型 最大値取得
    ''' </summary>
    ''' <param name="val1">比較値1</param>
    ''' <param name="val2">比較値2</param>
    ''' <param name="val3">最大値(比較値3)</param>
    ''' <returns>最大値</returns>
    Friend Overloads Shared Function Max(ByVal val1 As Byte, ByVal val2 As Byte, ByVal val3 As Byte) As Byte

        Max = If(Math.Max(val1, val2) > val3, Math.Max(val1, val2), val3)

    End Function

    ''' <summary>
    ''' Integer型 最小値取得
    ''' </summary>
    ''' <param name="val1">比較値1</param>
    ''' <param name="val2">比較値2</param>
    ''' <param name="val3">最小値(比較値3)</param>
    ''' <returns>最小値</returns>
    Friend Overloads Shared Function Min(ByVal val1 As Integer, ByVal val2 As Integer, ByVal val3 As Integer) As Integer

        Min = If(Math.Min(val1, val2) < val3, Math.Min(val1, val2), val3)

    End Function

    ''' <summary>
    ''' Integer型 最大値取得
    ''' </summary>
    ''' <param name="val1">比較値1</param>
    ''' <param name="val2">比較値2</param>
    ''' <param name="val3">最大値(比較値3)</param>
    ''' <returns>最大値</returns>
    Friend Overloads Shared Function Max(ByVal val1 As Integer, ByVal val2 As Integer, ByVal val3 As Integer) As Integer

        Max = If(Math.Max(val1, val2) > val3, Math.Max(val1, val2), val3)

    End Function

    ''' <summary>
    ''' Single型 最小値取得
    ''' </summary>
    ''' <param name="val1">比較値1</param>
    ''' <param name="val2">比較値2</param>
    ''' <param name="val3">最小値(比較値3)</param>
    ''' <returns>最小値</returns>
    Friend Overloads Shared Function Min(ByVal val1 As Single, ByVal val2 As Single, ByVal val3 As Single) As Single

        Min = If(Math.Min(val1, val2) >= val3, val3, Math.Min(val1, val2))

    End Function

    ''' <summary>
    ''' Single型 最大値取得
    ''' </summary>
    ''' <param name="val1">比較値1</param>
    ''' <param name="val2">比較値2</param>
    ''' <param name="val3">最大値(比較値3)</param>
    ''' <returns>最大値</returns>
    Friend Overloads Shared Function Max(ByVal val1 As Single, ByVal val2 As Single, ByVal val3 As Single) As Single

        Max = If(Math.Max(val1, val2) <= val3, val3, Math.Max(val1, val2))

    End Function

    ''' <summary>
    ''' Up rounds away from zero and Cut rounds toward zero, each choosing Ceiling or Floor from the
    ''' sign of the value.
    ''' </summary>
    Public Enum RoundingMethods As Byte
        ''' <summary>切り上げ</summary>
        Up
        ''' <summary>切り捨て</summary>
        Cut
        ''' <summary>5以下は切捨て、6以上は切り上げ</summary>
        Round4Cut5Up
        ''' <summary>5の場合、偶数側へ丸め</summary>
        BankersRounding
    End Enum

    ''' <summary>
    ''' Double型 丸め
    ''' </summary>
    ''' <param name="value">対象値</param>
    ''' <param name="pointRounding">小数点以下の有効桁数</param>
    ''' <param name="roundingMethod">丸め方法</param>
    ''' <returns>丸め後の値</returns>
    Friend Overloads Shared Function Round(ByVal value As Double, ByVal pointRounding As Short, ByVal roundingMethod As RoundingMethods) As Double

        Dim roundingValue As Double
        Dim calcValue As Double

        ' Negative digit counts round to tens, hundreds and so on, e.g. −1 gives a factor of 0.1.
        calcValue = Math.Pow(10, pointRounding)

        Select Case roundingMethod
            Case RoundingMethods.Up
                ' Values already exact at the requested digits are returned unchanged because
                ' scaling can overshoot: 1.1 × 100 is 110.00000000000001 in Double, and Ceiling
                ' would turn it into 1.11.
                If Math.Round(value * calcValue) / calcValue = value Then Return value
                If value > 0 Then
                    ' E.g. 2.341 at 2 digits gives 2.35, and −2.341 gives −2.35.
                    roundingValue = Math.Ceiling(value * calcValue) / calcValue
                Else
                    roundingValue = Math.Floor(value * calcValue) / calcValue
                End If

            Case RoundingMethods.Cut
                If value > 0 Then
                    ' E.g. 2.349 at 2 digits gives 2.34, and −2.349 gives −2.34.
                    roundingValue = Math.Floor(value * calcValue) / calcValue
                Else
                    roundingValue = Math.Ceiling(value * calcValue) / calcValue
                End If

            Case RoundingMethods.Round4Cut5Up
                If value > 0 Then
                    ' Half away from zero: 1.25 at 1 digit becomes 12.5 + 0.5 = 13, giving 1.3,
                    ' and −1.25 gives −1.3.
                    roundingValue = Math.Floor(value * calcValue + 0.5) / calcValue
                Else
                    roundingValue = Math.Ceiling(value * calcValue - 0.5) / calcValue
                End If

            Case RoundingMethods.BankersRounding
                ' Math.Round here rounds half to even, so 1.25 at 1 digit gives 1.2 while 1.75
                ' gives 1.8.
                roundingValue = Math.Round(value * calcValue) / calcValue

        End Select

        ' An enum value matching no case leaves roundingValue at its default, so 0 is returned.
        Return roundingValue

    End Function

    ''' <summary>
    ''' Decimal型 丸め
    ''' </summary>
    ''' <param name="value">対象値</param>
    ''' <param name="pointRounding">小数点以下の有効桁数</param>
    ''' <param name="roundingMethod">丸め方法</param>
    ''' <returns>丸め後の値</returns>
    Friend Overloads Shared Function Round(ByVal value As Decimal, ByVal pointRounding As Short, ByVal roundingMethod As RoundingMethods) As Decimal

        Dim roundingValue As Decimal
        Dim calcValue As Decimal

        ' Math.Pow returns Double, which is converted implicitly to Decimal; the Decimal overloads
        ' of Floor, Ceiling and Round then keep the rest of the arithmetic in Decimal.
        calcValue = Math.Pow(10, pointRounding)

        Select Case roundingMethod
            Case RoundingMethods.Up
                If value > 0 Then
                    roundingValue = Math.Ceiling(value * calcValue) / calcValue
                Else
                    roundingValue = Math.Floor(value * calcValue) / calcValue
                End If

            Case RoundingMethods.Cut
                If value > 0 Then
                    roundingValue = Math.Floor(value * calcValue) / calcValue
                Else
                    roundingValue = Math.Ceiling(value * calcValue) / calcValue
                End If

            Case RoundingMethods.Round4Cut5Up
                If value > 0 Then
                    roundingValue = Math.Floor(value * calcValue + 0.5D) / calcValue
                Else
                    roundingValue = Math.Ceiling(value * calcValue - 0.5D) / calcValue
                End If

            Case RoundingMethods.BankersRounding
                roundingValue = Math.Round(value * calcValue) / calcValue

        End Select

        Return roundingValue

    End Function

End Class

End Namespace
