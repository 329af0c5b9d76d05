' Static Windows Forms helpers: centring coordinates computed against the primary screen's working
' area, a per-key filter for numeric input, and a pass-through to Application.DoEvents.
Namespace Base
Friend Class KsFormOperation

    ''' <summary>
    ''' Top プロパティの設定値算出(フォームを中央表示する場合)
    ''' </summary>
    ''' <param name="formHeight">フォームの高さ</param>
    ''' <returns>Topプロパティ設定値</returns>
    Friend Shared Function TopForCenter(ByVal formHeight As Integer) As Integer

        ' Centres the form in the working area and adds its Top so that space taken by a top
        ' taskbar is skipped; e.g. working height 1040, top 40 and form 400 gives 320 + 40 = 360.
        Return CInt((Windows.Forms.SystemInformation.WorkingArea.Height - formHeight) _
                            / 2 + Windows.Forms.SystemInformation.WorkingArea.Top)

    End Function

    ''' <summary>
    ''' Left プロパティの設定値算出(フォームを中央表示する場合)
    ''' </summary>
    ''' <param name="formWidth">フォームの幅</param>
    ''' <returns>Leftプロパティ設定値</returns>
    Friend Shared Function LeftForCenter(ByVal formWidth As Integer) As Integer

        ' The same calculation on the horizontal axis; CInt rounds half values to even, so (1025 -
        ' 400) / 2 = 312.5 becomes 312.
        Return CInt((Windows.Forms.SystemInformation.WorkingArea.Width - formWidth) _
                            / 2 + Windows.Forms.SystemInformation.WorkingArea.Left)

    End Function

    ''' <summary>
    ''' 数値入力チェックのためのパラメータ制御関数
    ''' </summary>
    ''' <param name="KeyChar">入力文字</param>
    ''' <param name="withMinus">符合を許容する場合、true</param>
    ''' <param name="withPoint">少数点を許容する場合、true</param>
    ''' <returns>判定後文字列</returns>
    ''' <remarks>KeyPress イベントプロシージャからコールされることを想定</remarks>
    Friend Shared Function OnlyNum(ByVal KeyChar As Char, ByVal withMinus As Boolean _
                             , ByVal withPoint As Boolean) As Char

        ' 数字は許容
        If Char.IsDigit(KeyChar) Then
            Return KeyChar
        End If

        '符号を許容する場合
        If withMinus AndAlso KeyChar = "-" Then
            Return KeyChar
        End If

        '少数点を許容する場合
        If withPoint AndAlso KeyChar = "." Then
            Return KeyChar
        End If

        ' Any other character, including control keys such as Backspace, yields vbNullChar. Only
        ' the single key is checked, so '-' and '.' pass at any position and any number of times.
        Return vbNullChar

    End Function

    ''' <summary>
    ''' DoEventsの呼び出し
    ''' </summary>
    Friend Shared Sub DoEvents()

        Windows.Forms.Application.DoEvents()

    End Sub

End Class

End Namespace
