Imports System.IO
Imports System.Text


Namespace Base
''' <summary>
''' Converts between strings, byte arrays, icons and images. The text converters return Nothing
''' instead of raising when conversion fails.
''' </summary>
Friend Class KsBytes

#Region "文字列⇔Byte配列変換"

    ''' <summary>
    ''' Byte配列 → 文字列変換                                     (文字コード化体系)
    ''' </summary>
    ''' <param name="OriginBytes">変換対象Byte配列</param>
    ''' <param name="codePage">文字コード化体系</param>
    ''' <returns>変換後文字列</returns>
    Friend Overloads Shared Function FromBytes(ByVal OriginBytes As Byte() _
, ByVal codePage As String) As String

        ' 処理中のエラーは無視する
        On Error Resume Next

        ' エラーを返す
        FromBytes = Nothing

        ' If GetEncoding fails on the next line, tempB stays Nothing. GetString then raises and
        ' the function returns Nothing.
        Dim tempB As Encoding = Nothing

        tempB = Encoding.GetEncoding(codePage)

        ' If GetString raises, for example on a Nothing array, execution resumes past Return and
        ' the function returns Nothing.
        Return tempB.GetString(OriginBytes)

    End Function

    ''' <summary>
    ''' Byte配列 → 文字列変換                                     (文字コード番号)
    ''' </summary>
    ''' <param name="OriginBytes">変換対象Byte配列</param>
    ''' <param name="codePage">文字コード番号</param>
    ''' <returns>変換後文字列</returns>
    Friend Overloads Shared Function FromBytes(ByVal OriginBytes As Byte() _
, ByVal codePage As Integer) As String

        ' 処理中のエラーは無視する
        On Error Resume Next

        ' エラーを返す
        FromBytes = Nothing

        Dim tempB As Encoding = Nothing

        ' An unknown code page number leaves tempB as Nothing, as in the overload above.
        tempB = Encoding.GetEncoding(codePage)

        Return tempB.GetString(OriginBytes)

    End Function

    ''' <summary>
    ''' Byte配列 → 文字列変換                                     (文字コード省略時)
    ''' </summary>
    ''' <param name="OriginBytes">変換対象Byte配列</param>
    ''' <returns>変換後文字列</returns>
    Friend Overloads Shared Function FromBytes(ByVal OriginBytes As Byte()) As String

        ' 処理中のエラーは無視する
        On Error Resume Next

        ' エラーを返す
        FromBytes = Nothing

        ' Encoding.Default is the machine's ANSI code page on .NET Framework, so the result
        ' depends on regional settings.
        Return Encoding.Default.GetString(OriginBytes)

    End Function

    ''' <summary>
    ''' 文字列 → Byte配列変換                                     (文字コード省略時)
    ''' </summary>
    ''' <param name="OriginString">変換対象文字列</param>
    ''' <returns>変換後Byte配列</returns>
    Friend Overloads Shared Function ToBytes(ByVal OriginString As String) As Byte()

        ' 処理中のエラーは無視する
        On Error Resume Next

        ' エラーを返す
        ToBytes = Nothing

        Return Encoding.Default.GetBytes(OriginString)

    End Function

    ''' <summary>
    ''' 文字列 → Byte配列変換                                     (文字コード番号)
    ''' </summary>
    ''' <param name="OriginString">変換対象文字列</param>
    ''' <param name="codePage">文字コード番号</param>
    ''' <returns>変換後Byte配列</returns>
    Friend Overloads Shared Function ToBytes(ByVal OriginString As String _
, ByVal codePage As Integer) As Byte()

        ' 処理中のエラーは無視する
        On Error Resume Next

        ' エラーを返す
        ToBytes = Nothing

        Dim tempB As Encoding

        ' tempB has no initial value here. A failing GetEncoding leaves it Nothing, GetBytes then
        ' raises, and the function returns Nothing.
        tempB = Encoding.GetEncoding(codePage)
        Return tempB.GetBytes(OriginString)

    End Function

    ''' <summary>
    ''' 文字列 → Byte配列変換                                     (文字コード化体系)
    ''' </summary>
    ''' <param name="OriginString">変換対象文字列</param>
    ''' <param name="codePage">文字コード化体系</param>
    ''' <returns>変換後Byte配列</returns>
    Friend Overloads Shared Function ToBytes(ByVal OriginString As String _
, ByVal codePage As String) As Byte()

        ' 処理中のエラーは無視する
        On Error Resume Next

        ' エラーを返す
        ToBytes = Nothing

        Dim tempB As Encoding

        tempB = Encoding.GetEncoding(codePage)
        Return tempB.GetBytes(OriginString)

    End Function

#End Region

#Region "Byte配列ハンドリング関数"

    ''' <summary>
    ''' Byte配列サイズ調整
    ''' </summary>
    ''' <param name="bytes">Byte配列</param>
    ''' <param name="newSize">新しいサイズ</param>
    ''' <returns>サイズ調整後のByte配列</returns>
    Friend Shared Function AdjustmentBytesArray(ByVal bytes As Byte() _
, ByVal newSize As Integer) As Byte()

        Dim idx As Integer
        ' Sized to newSize. Bytes not copied below stay zero, which supplies the padding.
        Dim newBytes(newSize - 1) As Byte

        Select Case bytes.Length

            ' Example: {1, 2} with newSize 4 gives {1, 2, 0, 0}.
            Case Is < newSize
                ' バイト数が不足している場合、その分ヌル値を追加

                For idx = 0 To bytes.Length - 1
                    newBytes(idx) = bytes(idx)
                Next

            ' Example: {1, 2, 3} with newSize 2 gives {1, 2}.
            Case Is > newSize
                ' バイト数が超過している場合、その分を削除

                For idx = 0 To newSize - 1
                    newBytes(idx) = bytes(idx)
                Next

            ' Returns the caller's own array, not a copy. Changes to the result also change the
            ' input.
            Case newSize
                ' バイト数がちょうどの場合何もしない

                Return bytes

        End Select

        Return newBytes
    End Function

    ''' <summary>
    ''' Byte配列追加
    ''' </summary>
    ''' <param name="bytes1">Byte配列１</param>
    ''' <param name="bytes2">Byte配列２</param>
    ''' <returns>Byte配列１にByte配列２が追加された配列</returns>
    Friend Shared Function AppendByte(ByVal bytes1 As Byte(), ByVal bytes2 As Byte()) As Byte()

        Dim idx As Integer
        Dim newLen As Integer

        ' Example: 3 + 2 bytes give 5. bytes2 lands at indexes 3 and 4. Neither argument may be
        ' Nothing.
        newLen = bytes1.Length + bytes2.Length

        Dim newBytes(newLen - 1) As Byte

        For idx = 0 To newLen - 1

            If idx < bytes1.Length Then

                newBytes(idx) = bytes1(idx)

            Else

                newBytes(idx) = bytes2(idx - bytes1.Length)

            End If
        Next

        Return newBytes

    End Function

#End Region

#Region "Byte変換関数"

    ''' <summary>
    ''' Iconコントロール (アイコン) 用Byte配列 → Icon変換
    ''' </summary>
    ''' <param name="ByteArray">Byte配列</param>
    Friend Shared Function IconFromByte(ByVal ByteArray As Byte()) As Icon

        Dim stream As New MemoryStream(ByteArray)

        Return New Icon(stream)

    End Function

    ''' <summary>
    ''' Icon → Byteコントロール (アイコン)
    ''' </summary>
    ''' <param name="Icon">Iconコントロール</param>
    Friend Shared Function IconToByte(ByVal Icon As Icon) As Byte()

        Dim stream As New MemoryStream()

        Icon.Save(stream)
        Return stream.ToArray()

    End Function

    ''' <summary>
    ''' Imageコントロール用Byte配列 → Image変換
    ''' </summary>
    ''' <param name="ByteArray">Byte配列</param>
    Friend Shared Function ImageFromByte(ByVal ByteArray As Byte()) As Image

        Dim stream As New MemoryStream(ByteArray)

        ' False turns off embedded colour management. GDI+ may read from the stream while the
        ' Bitmap lives, so the stream stays open here.
        Return New Bitmap(stream, False)

    End Function

    ''' <summary>
    ''' Image → Byteコントロール
    ''' </summary>
    ''' <param name="Image">Imageコントロール</param>
    Friend Shared Function ImageToByte(ByVal Image As Image) As Byte()

        Dim stream As New MemoryStream()

        ' Always saved as BMP, whatever the source format, so the bytes can be larger than the
        ' original file.
        Image.Save(stream, System.Drawing.Imaging.ImageFormat.Bmp)
        Return stream.ToArray()

    End Function

#End Region

End Class

End Namespace
