' Copies a rectangular range of grid cells to the system clipboard as tab- and CRLF-separated
' text, and pastes such text back into the grid. Each cell's comment, expression, data, icon,
' tooltip, text style, colors and wallpaper travel alongside in a temp file. ToClipboard writes
' the text, then ToKsgClip writes that side file and records its path, the text's hash and the
' copy time under HKCU\Software\ZenvoTo\RaltaLia, a key every instance shares. FromClipBoard
' splits the text into cells and then calls FromKsgClip, which applies the side file only while
' the clipboard text still hashes to the recorded number. The With* switches choose what a paste
' restores, and OpenClearKsgClip and ClearKsgClip delete side files together with their registry
' values.
Namespace Infrastructure
Public Class KsClipboard
	''' <summary>
	''' Time, hash and temp file path of this instance's most recent copy. IsMyClipboard compares
	''' them with the shared registry values to tell whether the clipboard still holds that copy.
	''' </summary>
	Private MyClipTime As DateTime
	Private MyClipSeqA As Integer
	Private MyClipFileA As String
	''' <summary>
	''' Set by OpenRegRaltaLia and released by CloseRegRaltaLia; they are usable only between those
	''' two calls.
	''' </summary>
	Private RegSoftware As Microsoft.Win32.RegistryKey
	Private RegZenvoTo As Microsoft.Win32.RegistryKey
	Private RegRaltaLia As Microsoft.Win32.RegistryKey

	''' <summary>
	''' Each With* switch defaults to True and lets FromKsgClip restore one property of the copied
	''' cells; a False switch leaves that property of the target cell as it was. Only pasting reads
	''' these switches, and copying always saves every property.
	''' </summary>
	Private WithCommentA As Boolean = True
	Public Property WithComment() As Boolean
		Get
			Return WithCommentA
		End Get
		Set(ByVal Value As Boolean)
			WithCommentA = Value
		End Set
	End Property
	Private WithExpressionA As Boolean = True
	Public Property WithExpression() As Boolean
		Get
			Return WithExpressionA
		End Get
		Set(ByVal Value As Boolean)
			WithExpressionA = Value
		End Set
	End Property
	Private WithDataA As Boolean = True
	Public Property WithData() As Boolean
		Get
			Return WithDataA
		End Get
		Set(ByVal Value As Boolean)
			WithDataA = Value
		End Set
	End Property
	Private WithIconA As Boolean = True
	Public Property WithIcon() As Boolean
		Get
			Return WithIconA
		End Get
		Set(ByVal Value As Boolean)
			WithIconA = Value
		End Set
	End Property
	Private WithCellToolTipA As Boolean = True
	Public Property WithCellToolTip() As Boolean
		Get
			Return WithCellToolTipA
		End Get
		Set(ByVal Value As Boolean)
			WithCellToolTipA = Value
		End Set
	End Property
	Private WithFontFamilyNameA As Boolean = True
	Public Property WithFontFamilyName() As Boolean
		Get
			Return WithFontFamilyNameA
		End Get
		Set(ByVal Value As Boolean)
			WithFontFamilyNameA = Value
		End Set
	End Property
	Private WithFontSizeA As Boolean = True
	Public Property WithFontSize() As Boolean
		Get
			Return WithFontSizeA
		End Get
		Set(ByVal Value As Boolean)
			WithFontSizeA = Value
		End Set
	End Property
	Private WithFontStyleA As Boolean = True
	Public Property WithFontStyle() As Boolean
		Get
			Return WithFontStyleA
		End Get
		Set(ByVal Value As Boolean)
			WithFontStyleA = Value
		End Set
	End Property
	Private WithFormatStringA As Boolean = True
	Public Property WithFormatString() As Boolean
		Get
			Return WithFormatStringA
		End Get
		Set(ByVal Value As Boolean)
			WithFormatStringA = Value
		End Set
	End Property
	Private WithStringAlignmentA As Boolean = True
	Public Property WithStringAlignment() As Boolean
		Get
			Return WithStringAlignmentA
		End Get
		Set(ByVal Value As Boolean)
			WithStringAlignmentA = Value
		End Set
	End Property
	Private WithStringFormatFlagsA As Boolean = True
	Public Property WithStringFormatFlags() As Boolean
		Get
			Return WithStringFormatFlagsA
		End Get
		Set(ByVal Value As Boolean)
			WithStringFormatFlagsA = Value
		End Set
	End Property
	Private WithStringLineAlignmentA As Boolean = True
	Public Property WithStringLineAlignment() As Boolean
		Get
			Return WithStringLineAlignmentA
		End Get
		Set(ByVal Value As Boolean)
			WithStringLineAlignmentA = Value
		End Set
	End Property
	Private WithStringTrimmingA As Boolean = True
	Public Property WithStringTrimming() As Boolean
		Get
			Return WithStringTrimmingA
		End Get
		Set(ByVal Value As Boolean)
			WithStringTrimmingA = Value
		End Set
	End Property
	Private WithBackColorA As Boolean = True
	Public Property WithBackColor() As Boolean
		Get
			Return WithBackColorA
		End Get
		Set(ByVal Value As Boolean)
			WithBackColorA = Value
		End Set
	End Property
	Private WithBackColorGradientA As Boolean = True
	Public Property WithBackColorGradient() As Boolean
		Get
			Return WithBackColorGradientA
		End Get
		Set(ByVal Value As Boolean)
			WithBackColorGradientA = Value
		End Set
	End Property
	Private WithForeColorA As Boolean = True
	Public Property WithForeColor() As Boolean
		Get
			Return WithForeColorA
		End Get
		Set(ByVal Value As Boolean)
			WithForeColorA = Value
		End Set
	End Property
	Private WithWallPaperA As Boolean = True
	Public Property WithWallPaper() As Boolean
		Get
			Return WithWallPaperA
		End Get
		Set(ByVal Value As Boolean)
			WithWallPaperA = Value
		End Set
	End Property

	''' <summary>
	''' The RaltaLia passed to the constructor; every cell store, the grid's clipboard instance and
	''' the helper routines are reached through it.
	''' </summary>
	Private CKG As RaltaLia

	' Stands for the system's clipboard sequence number: a number taken from the clipboard's text,
	' so it changes whenever other text is put there, by this or any other program. It is kept
	' positive, as FromKsgClip reads it back from the file unsigned.
	Private Function GetClipboardSequenceNumber() As Integer
		' Masking the sign bit turns a negative hash such as -5 into 2147483643, so the result can
		' never equal the -1 that SetText returns on failure.
		GetClipboardSequenceNumber = System.Windows.Forms.Clipboard.GetText.GetHashCode And &H7FFFFFFF
	End Function

	Private Function SetText(ByVal strValue As String) As Integer
		' Clipboard.SetText throws when the clipboard cannot be set, for example while another
		' program holds it open; the -1 result tells ToClipboard to write no side file.
		Try
			System.Windows.Forms.Clipboard.SetText(strValue)

			SetText = GetClipboardSequenceNumber()
		Catch e As Exception
			SetText = -1
		End Try
	End Function

	Friend Sub Clear()
		' Clears the system clipboard and then this instance's side file, so no saved formatting
		' is left to match later text.
		System.Windows.Forms.Clipboard.Clear()
		ClearKsgClip()
	End Sub

	Friend Function ContainsText() As Boolean
		ContainsText = System.Windows.Forms.Clipboard.ContainsText
	End Function

	Private Function GetText() As String
		GetText = System.Windows.Forms.Clipboard.GetText
	End Function

	''' <summary>
	''' One cell's record as FromKsgClip reads it back from the side file. BackColorE and ForeColorE
	''' are True when the color was Color.Empty, and in that case no ARGB bytes follow in the file.
	''' LoopR and LoopC hold the source row and column, but pasting places records by their position
	''' in the array and does not use them.
	''' </summary>
	Private Class CopyData
		Public LoopR As Integer
		Public LoopC As Integer
		Public Comment As String
		Public Expression As String
		Public Data As String
		Public IconSize As Integer
		Public IconByteCounts As Integer
		Public Icon As System.Drawing.Icon
		Public CellToolTip As String
		Public FontFamilyName As String
		Public FontSize As Single
		Public FontStyle As Integer
		Public FormatString As String
		Public StringAlignment As Integer
		Public StringFormatFlags As Integer
		Public StringLineAlignment As Integer
		Public StringTrimming As Integer
		Public BackColorE As Boolean
		Public BackColor As Color
		Public BackColorGradient As Integer
		Public ForeColorE As Boolean
		Public ForeColor As Color
		Public WallPaperPosition As Integer
		Public WallPaperByteCounts As Integer
		Public WallPaper As Image
	End Class

	Friend Sub New(ByVal RaltaLiaA As RaltaLia)
		CKG = RaltaLiaA
	End Sub

	''' <summary>
	''' Opens HKCU\Software\ZenvoTo\RaltaLia for writing and creates any missing level. Every call
	''' must be paired with CloseRegRaltaLia.
	''' </summary>
	Private Sub OpenRegRaltaLia()
		' Each level is opened writable. When a level is missing it is created and then opened
		' again, because the key that CreateSubKey returns is not kept.
		RegSoftware = Microsoft.Win32.Registry.CurrentUser.OpenSubKey _
										("Software", True)
		If RegSoftware Is Nothing Then
			Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software")
			RegSoftware = Microsoft.Win32.Registry.CurrentUser.OpenSubKey _
										("Software", True)
		End If
		RegZenvoTo = RegSoftware.OpenSubKey _
										("ZenvoTo", True)
		If RegZenvoTo Is Nothing Then
			RegSoftware.CreateSubKey("ZenvoTo")
			RegZenvoTo = RegSoftware.OpenSubKey _
										("ZenvoTo", True)
		End If
		RegRaltaLia = RegZenvoTo.OpenSubKey _
										("RaltaLia", True)
		If RegRaltaLia Is Nothing Then
			RegZenvoTo.CreateSubKey("RaltaLia")
			RegRaltaLia = RegZenvoTo.OpenSubKey _
										("RaltaLia", True)
		End If
	End Sub

	''' <summary>
	''' Closes the three keys opened by OpenRegRaltaLia, innermost first.
	''' </summary>
	Private Sub CloseRegRaltaLia(ByVal RegRaltaLia As Microsoft.Win32.RegistryKey)
		' The key to close arrives as a parameter that hides the field of the same name; the
		' callers here pass that field.
		RegRaltaLia.Close()
		RegZenvoTo.Close()
		RegSoftware.Close()
	End Sub

	Public Sub ToClipboard( _
	ByVal row1 As Integer, _
	ByVal col1 As Integer)
		' A single cell is copied as a 1×1 range.
		ToClipboard(row1, col1, row1, col1)
	End Sub

	Public Sub ToClipboard( _
	ByVal row1 As Integer, _
	ByVal col1 As Integer, _
	ByVal row2 As Integer, _
	ByVal col2 As Integer)

		' The range is checked before the clipboard, the registry or any file is touched.
		If CKG.ValuesA.IsInvalidAccess(row1, col1, row2, col2) Then Throw New InvalidAccessException(CKG.ValuesA.IsInvalidAccessErrMessage)

		Dim R As Integer
		Dim C As Integer
		Dim ColDTA As String = ""
		Dim RowDTA As String = ""

		' Builds the text: cells are joined by tabs and rows by CRLF. Tabs inside a value are
		' removed, and CRLF pairs are stripped from the row built so far, so a value cannot add
		' columns or rows. Example: values "a" and "b<tab>c" in one row give "a<tab>bc".
		For R = row1 To row2
			ColDTA = ""
			For C = col1 To col2
				If C <> col1 Then
					ColDTA &= vbTab & CKG.DicValue.GetValue(R, C).Replace(vbTab, "")
				Else
					ColDTA &= CKG.DicValue.GetValue(R, C).Replace(vbTab, "")
				End If
				ColDTA = ColDTA.Replace(vbCrLf, "")
			Next
			If R <> row1 Then
				RowDTA &= vbCrLf & ColDTA
			Else
				RowDTA &= ColDTA
			End If
		Next
		' The trailing CRLF leaves a blank final piece after splitting, and FromClipBoard does not
		' count it as a row.
		RowDTA &= vbCrLf

		' Side files from earlier copies are removed first, while the fixed registry values are
		' kept. The clipboard is then cleared and set through the grid's clipboard instance, which
		' may be a different object from this one.
		OpenClearKsgClip()
		CKG.ClipboardA.Clear()
		' The returned hash is what ties the side file to this exact text.
		MyClipSeqA = CKG.ClipboardA.SetText(RowDTA)

		' When setting the text fails, neither the side file nor the registry values are written.
		If MyClipSeqA = -1 Then Exit Sub

		ToKsgClip(row1, col1, row2, col2)

	End Sub

	''' <summary>
	''' Writes the side file. FromKsgClip reads the fields back in exactly this order and with
	''' matching types, so any change here must be made there too.
	''' </summary>
	Private Sub ToKsgClip( _
	ByVal row1 As Integer, _
	ByVal col1 As Integer, _
	ByVal row2 As Integer, _
	ByVal col2 As Integer)

		'データファイルが無ければ作成されます。
		MyClipFileA = My.Computer.FileSystem.GetTempFileName
		Dim fileStream As New System.IO.FileStream(MyClipFileA, System.IO.FileMode.Open)
		Dim writer As New System.IO.BinaryWriter(fileStream)

		' Header: the clipboard hash, then the row and column counts. For rows 1..2 and columns
		' 4..6 this writes 2 and 3. One record per cell follows, row by row.
		writer.Write(MyClipSeqA)
		writer.Write(row2 - row1 + 1)
		writer.Write(col2 - col1 + 1)

		Dim R As Integer
		Dim C As Integer
		Dim arData() As Byte
		For R = row1 To row2
			For C = col1 To col2
				' Each record starts with the cell's grid row and column. Missing strings are
				' written as "" through NVL, and style values missing on the cell fall back to the
				' grid default, so every field is present in each record.
				writer.Write(R)
				writer.Write(C)
				writer.Write(CKG.ZenneRen.NVL(CKG.DicValComment.GetValue(R, C), ""))
				writer.Write(CKG.ZenneRen.NVL(CKG.DicValExpression.GetValue(R, C), ""))
				writer.Write(CKG.ZenneRen.NVL(CKG.DicValData.GetValue(R, C), ""))
				writer.Write(CKG.ZenneRen.NVL(CKG.Cell(R, C).IconSize, _
																				CKG.DefaultCell.IconSize))
				Dim Icon As System.Drawing.Icon = CKG.DicValIcon.GetValue(R, C)
				' A binary object is written as a byte count followed by its bytes. A count of 0
				' marks "no icon", and no bytes follow it.
				If Icon Is Nothing Then
					writer.Write(0)
				Else
					arData = CKG.ZenneRen.IconToByte(Icon)
					writer.Write(arData.GetLength(0))
					writer.Write(arData)
				End If
				writer.Write(CKG.ZenneRen.NVL(CKG.DicValCellToolTip.GetValue(R, C), ""))
				writer.Write(CKG.ZenneRen.NVL(CKG.Cell(R, C).TextStyle.FontName, CKG.DefaultCell.TextStyle.FontName))
				writer.Write(CKG.ZenneRen.NVL(CKG.Cell(R, C).TextStyle.FontSize, CKG.DefaultCell.TextStyle.FontSize))
				writer.Write(CKG.ZenneRen.NVL(CKG.Cell(R, C).TextStyle.FontStyle, CKG.DefaultCell.TextStyle.FontStyle))
				writer.Write(CKG.ZenneRen.NVL(CKG.Cell(R, C).TextStyle.FormatString, ""))
				writer.Write(CKG.ZenneRen.NVL(CKG.Cell(R, C).TextStyle.StringAlignment, CKG.DefaultCell.TextStyle.StringAlignment))
				writer.Write(CKG.ZenneRen.NVL(CKG.Cell(R, C).TextStyle.StringFormatFlags, CKG.DefaultCell.TextStyle.StringFormatFlags))
				writer.Write(CKG.ZenneRen.NVL(CKG.Cell(R, C).TextStyle.StringLineAlignment, CKG.DefaultCell.TextStyle.StringLineAlignment))
				writer.Write(CKG.ZenneRen.NVL(CKG.Cell(R, C).TextStyle.StringTrimming, CKG.DefaultCell.TextStyle.StringTrimming))
				Dim Color As Color = CKG.DicBackColor.GetValue(R, C, CellKind.Cell)
				' A color is written as a Boolean that is True for Color.Empty. The A, R, G and B
				' bytes follow only when that Boolean is False.
				If Color = Color.Empty Then
					writer.Write(True)
				Else
					writer.Write(False)
					writer.Write(Color.A)
					writer.Write(Color.R)
					writer.Write(Color.G)
					writer.Write(Color.B)
				End If
				writer.Write(CKG.ZenneRen.NVL(CKG.Cell(R, C).BackColorGradient, CKG.DefaultCell.BackColorGradient))
				Color = CKG.DicForeColor.GetValue(R, C, CellKind.Cell)
				If Color = Color.Empty Then
					writer.Write(True)
				Else
					writer.Write(False)
					writer.Write(Color.A)
					writer.Write(Color.R)
					writer.Write(Color.G)
					writer.Write(Color.B)
				End If
				writer.Write(CKG.ZenneRen.NVL(CKG.Cell(R, C).WallPaperPosition, CKG.DefaultCell.WallPaperPosition))
				Dim oWallPaper As System.Drawing.Image = CKG.DicWallPaper.GetValue(R, C, CellKind.Cell)
				' The wallpaper uses the same count-then-bytes layout as the icon, with 0 meaning
				' none.
				If oWallPaper Is Nothing Then
					writer.Write(0)
				Else
					arData = CKG.ZenneRen.ImageToByte(oWallPaper)
					writer.Write(arData.GetLength(0))
					writer.Write(arData)
				End If
			Next
		Next

		writer.Close()
		fileStream.Close()
		fileStream.Dispose()

		' ClipSeq and ClipFile describe the latest copy. A value named by the file path holds its
		' hash; FromKsgClip reads the hash from there, and OpenClearKsgClip later uses the name to
		' find and delete the file. Seq stores the copy time so that IsMyClipboard can tell this
		' copy apart from a later one made by another instance.
		OpenRegRaltaLia()
		RegRaltaLia.SetValue("ClipSeq", MyClipSeqA, Microsoft.Win32.RegistryValueKind.DWord)
		RegRaltaLia.SetValue("ClipFile", MyClipFileA, Microsoft.Win32.RegistryValueKind.String)
		RegRaltaLia.SetValue(MyClipFileA, MyClipSeqA, Microsoft.Win32.RegistryValueKind.DWord)
		' The same time is kept in the field so IsMyClipboard can compare it with the registry.
		MyClipTime = Now()
		RegRaltaLia.SetValue("Seq", MyClipTime.ToBinary, Microsoft.Win32.RegistryValueKind.QWord)
		CloseRegRaltaLia(RegRaltaLia)

	End Sub

	''' <summary>
	''' Deletes only this instance's last side file and its path-named registry value, ignoring
	''' failures such as a file that is already gone. ClipSeq, ClipFile and Seq are left unchanged.
	''' </summary>
	Private Sub ClearKsgClip()
		OpenRegRaltaLia()
		Dim Vals() As String = RegRaltaLia.GetValueNames()
		Try
			My.Computer.FileSystem.DeleteFile(MyClipFileA)
		Catch e As Exception
		End Try
		Try
			RegRaltaLia.DeleteValue(MyClipFileA)
		Catch e As Exception
		End Try
		CloseRegRaltaLia(RegRaltaLia)
	End Sub

	''' <summary>
	''' Any registry value whose name is not one of the six fixed names is treated as a side-file
	''' path. Both the file and the value are deleted, with errors ignored. This sweeps up files
	''' left by earlier copies, including those from other instances that share the key.
	''' </summary>
	Friend Sub OpenClearKsgClip()
		OpenRegRaltaLia()
		Dim Vals() As String = RegRaltaLia.GetValueNames()
		Dim J As Integer
		For J = 0 To Vals.GetUpperBound(0)
			Select Case Vals(J)
				Case "ClipSeq"
				Case "ClipFile"
				Case "Seq"
				Case "LUKey"
				Case "LUId"
				Case "LInf"
				Case Else
					Try
						My.Computer.FileSystem.DeleteFile(Vals(J))
					Catch e As Exception
					End Try
					Try
						RegRaltaLia.DeleteValue(Vals(J))
					Catch e As Exception
					End Try
			End Select
		Next
		CloseRegRaltaLia(RegRaltaLia)
	End Sub

	Public Sub FromClipBoard( _
	ByVal row1 As Integer, _
	ByVal col1 As Integer, _
	ByVal withFocus As Boolean, _
	ByVal forceRect As Boolean, _
	ByVal forceEditable As Boolean)
		' A single target cell; the range is resized later to the size of the clipboard text.
		FromClipBoard(row1, col1, row1, col1, withFocus, forceRect, forceEditable)
	End Sub

	Public Sub FromClipBoard( _
	ByVal row1 As Integer, _
	ByVal col1 As Integer, _
	ByVal row2 As Integer, _
	ByVal col2 As Integer, _
	ByVal withFocus As Boolean, _
	ByVal forceRect As Boolean, _
	ByVal forceEditable As Boolean)

		' The range is checked before the clipboard is read.
		If CKG.ValuesA.IsInvalidAccess(row1, col1, row2, col2) Then Throw New InvalidAccessException(CKG.ValuesA.IsInvalidAccessErrMessage)

		' When there is no clipboard text, only the side file is consulted, over the range as
		' given.
		Dim RowDTA As String = CKG.ClipboardA.GetText
		If CKG.ZenneRen.IsNothingOrBlank(RowDTA) Then
			FromKsgClip(row1, col1, row2, col2, forceEditable)
			Exit Sub
		End If

		Dim cntCols As Integer = 0
		' The row count is the split's upper bound plus one only when the last piece is not blank.
		' Example: "a<tab>b CRLF c<tab>d CRLF" splits into three pieces, the last one empty, so
		' CntRows is 2.
		Dim arDataR() As String = CKG.ZenneRen.GetElement(RowDTA, vbCrLf)
		Dim CntRows As Integer = arDataR.GetUpperBound(0)
		If Not CKG.ZenneRen.IsNothingOrBlank(arDataR(CntRows)) Then CntRows += 1
		' A mismatch in rows asks whether to paste anyway; the message says the size or shape of
		' the clipboard data differs from the given area. Answering Yes sets forceRect, so the
		' column check that follows does not ask again.
		If Not forceRect Then
			If (row2 - row1) <> (CntRows - 1) Then
				If MessageBox.Show( _
							"クリップボードに保存されているデータの大きさや形が、指定された" & _
							"領域と異なります。貼り付けますか?", "ご案内", MessageBoxButtons.YesNo, _
							MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1) <> _
						DialogResult.Yes Then
					Exit Sub
				Else
					forceRect = True
				End If
			End If
		End If
		Dim arDataC(CntRows - 1)() As String
		Dim R As Integer
		' The column count is the widest row. Rows with 3 and 2 fields have upper bounds 2 and 1,
		' which gives cntCols = 3.
		For R = 0 To CntRows - 1
			arDataC(R) = CKG.ZenneRen.GetElement(arDataR(R), vbTab)
			If cntCols < arDataC(R).GetUpperBound(0) Then cntCols = arDataC(R).GetUpperBound(0)
		Next
		cntCols += 1
		If Not forceRect Then
			If (col2 - col1) <> (cntCols - 1) Then
				If MessageBox.Show( _
							"クリップボードに保存されているデータの大きさや形が、指定された" & _
							"領域と異なります。貼り付けますか?", "ご案内", MessageBoxButtons.YesNo, _
							MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1) <> _
						DialogResult.Yes Then
					Exit Sub
				Else
					forceRect = True
				End If
			End If
		End If
		' The target range is resized to the pasted shape, then cut off at the grid's last row and
		' column.
		row2 = row1 + CntRows - 1
		col2 = col1 + cntCols - 1
		If row2 > CKG.DicGrid.Rows - 1 Then row2 = CKG.DicGrid.Rows - 1
		If col2 > CKG.DicGrid.Cols - 1 Then col2 = CKG.DicGrid.Cols - 1

		Dim C As Integer
		For R = row1 To row2
			For C = col1 To col2
				' Only editable cells are written unless forceEditable is set. Any exception from
				' an edit is swallowed, including the out-of-range index a shorter row raises, so
				' such a cell keeps its value.
				If forceEditable OrElse CKG.DicEditable.GetValue(R, C, CellKind.Cell) Then
					Try
						CKG.DicValue.Edit(R, C, arDataC(R - row1)(C - col1))
					Catch e As Exception
					End Try
				End If
			Next
		Next

		' Formatting is applied after the values and over the same resized range.
		FromKsgClip(row1, col1, row2, col2, forceEditable)

		If withFocus Then
			CKG.FocusingA.SetFocus(row1, col1, row2, col2, False)
		End If

	End Sub

	''' <summary>
	''' Reads the side file named in the registry and applies its records to the range. The file is
	''' dropped through ClearKsgClip when the clipboard hash, the file itself or its header hash
	''' does not match.
	''' </summary>
	Private Sub FromKsgClip( _
	ByVal row1 As Integer, _
	ByVal col1 As Integer, _
	ByVal row2 As Integer, _
	ByVal col2 As Integer, _
	ByVal forceEditable As Boolean)

		OpenRegRaltaLia()

		Dim CopyDataArray(,) As CopyData

		' The path comes from ClipFile, and the hash from the registry value named by that path.
		Dim MyClipFile As String = _
						RegRaltaLia.GetValue("ClipFile", "").ToString
		Dim MyClipSeq As Integer = _
						RegRaltaLia.GetValue(MyClipFile)
		Dim MyClipTime As DateTime = _
						DateTime.FromBinary(RegRaltaLia.GetValue("Seq"))
		' Any other text put on the clipboard since the copy, by any program, changes the sequence
		' number, so the saved formatting no longer matches the clipboard text and is thrown away.
		If GetClipboardSequenceNumber <> MyClipSeq Then
			ClearKsgClip()
			Exit Sub
		End If

		Dim fileStream As System.IO.FileStream
		Try
			' When the file cannot be opened, its registry value is cleared and the paste keeps
			' only the text.
			fileStream = New System.IO.FileStream(MyClipFile, System.IO.FileMode.Open)
		Catch e As Exception
			ClearKsgClip()
			Exit Sub
		End Try
		Dim reader As New System.IO.BinaryReader(fileStream)

		' The header hash must equal the registry hash before any record is read.
		If MyClipSeq <> reader.ReadUInt32 Then
			reader.Close()
			fileStream.Close()
			fileStream.Dispose()
			ClearKsgClip()
			Exit Sub
		End If

		ReDim CopyDataArray(0 To 0, 0 To 0)
		Dim Rows As Integer
		Dim Cols As Integer
		Dim CopyData As CopyData
		Dim R As Integer
		Dim C As Integer
		Dim arData() As Byte

		Rows = reader.ReadInt32
		Cols = reader.ReadInt32

		' The array is sized from the file header, and target cells index it by their offset from
		' row1 and col1.
		ReDim CopyDataArray(0 To Rows - 1, 0 To Cols - 1)
		For R = 0 To Rows - 1
			For C = 0 To Cols - 1
				CopyData = New CopyData
				CopyData.LoopR = reader.ReadInt32
				CopyData.LoopC = reader.ReadInt32
				CopyData.Comment = reader.ReadString
				CopyData.Expression = reader.ReadString
				CopyData.Data = reader.ReadString
				CopyData.IconSize = reader.ReadInt32
				CopyData.IconByteCounts = reader.ReadInt32
				' Bytes are read only when the count is above 0, matching the 0 marker the writer
				' uses for "no icon".
				If CopyData.IconByteCounts > 0 Then
					arData = reader.ReadBytes(CopyData.IconByteCounts)
					CopyData.Icon = CKG.ZenneRen.IconFromByte(arData)
				End If
				CopyData.CellToolTip = reader.ReadString
				CopyData.FontFamilyName = reader.ReadString
				CopyData.FontSize = reader.ReadSingle
				CopyData.FontStyle = reader.ReadInt32
				CopyData.FormatString = reader.ReadString
				CopyData.StringAlignment = reader.ReadInt32
				CopyData.StringFormatFlags = reader.ReadInt32
				CopyData.StringLineAlignment = reader.ReadInt32
				CopyData.StringTrimming = reader.ReadInt32
				CopyData.BackColorE = reader.ReadBoolean
				' The reads run left to right into FromArgb(A, R, G, B), which is the order
				' ToKsgClip wrote the bytes.
				If CopyData.BackColorE = False Then
					CopyData.BackColor = _
								Color.FromArgb(reader.ReadByte, reader.ReadByte, reader.ReadByte, reader.ReadByte)
				Else
					CopyData.BackColor = Color.Empty
				End If
				CopyData.BackColorGradient = reader.ReadInt32
				CopyData.ForeColorE = reader.ReadBoolean
				If CopyData.ForeColorE = False Then
					CopyData.ForeColor = _
								Color.FromArgb(reader.ReadByte, reader.ReadByte, reader.ReadByte, reader.ReadByte)
				Else
					CopyData.ForeColor = Color.Empty
				End If
				CopyData.WallPaperPosition = reader.ReadInt32
				CopyData.WallPaperByteCounts = reader.ReadInt32
				If CopyData.WallPaperByteCounts > 0 Then
					arData = reader.ReadBytes(CopyData.WallPaperByteCounts)
					CopyData.WallPaper = CKG.ZenneRen.ImageFromByte(arData)
				End If
				CopyDataArray(R, C) = CopyData
			Next
		Next
		reader.Close()
		fileStream.Close()
		fileStream.Dispose()

		For R = row1 To row2
			For C = col1 To col2
				If forceEditable OrElse CKG.DicEditable.GetValue(R, C, CellKind.Cell) Then
					' An empty comment, expression, data or tooltip deletes the cell's entry
					' instead of storing "".
					If WithComment Then
						If CopyDataArray(R - row1, C - col1).Comment <> "" Then
							CKG.DicValComment.Edit(R, C, CopyDataArray(R - row1, C - col1).Comment)
						Else
							CKG.DicValComment.Delete(R, C)
						End If
					End If
					If WithExpression Then
						If CopyDataArray(R - row1, C - col1).Expression <> "" Then
							CKG.DicValExpression.Edit(R, C, CopyDataArray(R - row1, C - col1).Expression)
						Else
							CKG.DicValExpression.Delete(R, C)
						End If
					End If
					If WithData Then
						If CopyDataArray(R - row1, C - col1).Data <> "" Then
							CKG.DicValData.Edit(R, C, CopyDataArray(R - row1, C - col1).Data)
						Else
							CKG.DicValData.Delete(R, C)
						End If
					End If
					If WithIcon Then
						' The icon size is applied even when no icon was copied, and a missing
						' icon deletes the target's icon.
						CKG.DicIconSize.Edit(R, C, CellKind.Cell, CopyDataArray(R - row1, C - col1).IconSize)
						If CopyDataArray(R - row1, C - col1).Icon Is Nothing Then
							CKG.DicValIcon.Delete(R, C)
						Else
							CKG.DicValIcon.Edit(R, C, CopyDataArray(R - row1, C - col1).Icon)
						End If
					End If
					If WithCellToolTip Then
						If CopyDataArray(R - row1, C - col1).CellToolTip <> "" Then
							CKG.DicValCellToolTip.Edit(R, C, CopyDataArray(R - row1, C - col1).CellToolTip)
						Else
							CKG.DicValCellToolTip.Delete(R, C)
						End If
					End If
					If WithFontFamilyName Then
						CKG.Cell(R, C).TextStyle.FontName = CopyDataArray(R - row1, C - col1).FontFamilyName
					End If
					If WithFontSize Then
						CKG.Cell(R, C).TextStyle.FontSize = CopyDataArray(R - row1, C - col1).FontSize
					End If
					If WithFontStyle Then
						CKG.Cell(R, C).TextStyle.FontStyle = CopyDataArray(R - row1, C - col1).FontStyle
					End If
					If WithFormatString Then
						CKG.Cell(R, C).TextStyle.FormatString = CopyDataArray(R - row1, C - col1).FormatString
					End If
					If WithStringAlignment Then
						CKG.Cell(R, C).TextStyle.StringAlignment = CopyDataArray(R - row1, C - col1).StringAlignment
					End If
					If WithStringFormatFlags Then
						CKG.Cell(R, C).TextStyle.StringFormatFlags = CopyDataArray(R - row1, C - col1).StringFormatFlags
					End If
					If WithStringLineAlignment Then
						CKG.Cell(R, C).TextStyle.StringLineAlignment = CopyDataArray(R - row1, C - col1).StringLineAlignment
					End If
					If WithStringTrimming Then
						CKG.Cell(R, C).TextStyle.StringTrimming = CopyDataArray(R - row1, C - col1).StringTrimming
					End If
					' Colors are written back as read, so a copied Color.Empty is passed to Edit
					' as is.
					If WithBackColor Then
						CKG.DicBackColor.Edit(R, C, CellKind.Cell, CopyDataArray(R - row1, C - col1).BackColor)
					End If
					If WithBackColorGradient Then
						CKG.DicBackColorGradient.Edit(R, C, CellKind.Cell, CopyDataArray(R - row1, C - col1).BackColorGradient)
					End If
					If WithForeColor Then
						CKG.DicForeColor.Edit(R, C, CellKind.Cell, CopyDataArray(R - row1, C - col1).ForeColor)
					End If
					If WithWallPaper Then
						' The wallpaper position is always set, and a missing image is stored as
						' Nothing.
						CKG.DicWallPaperMethod.Edit(R, C, CellKind.Cell, CopyDataArray(R - row1, C - col1).WallPaperPosition)
						If CopyDataArray(R - row1, C - col1).WallPaper Is Nothing Then
							CKG.DicWallPaper.Edit(R, C, CellKind.Cell, Nothing)
						Else
							CKG.DicWallPaper.Edit(R, C, CellKind.Cell, CopyDataArray(R - row1, C - col1).WallPaper)
						End If
					End If
				End If
			Next
		Next

	End Sub

	''' <summary>
	''' Removes every per-cell entry from each store that copying reads, and also the font,
	''' string-format and format stores, for editable cells or for all cells when forceEditable is
	''' set. It must run after ToClipboard, because ToKsgClip reads these stores.
	''' </summary>
	Friend Sub DeleteForCut( _
	ByVal row1 As Integer, _
	ByVal col1 As Integer, _
	ByVal row2 As Integer, _
	ByVal col2 As Integer, _
	ByVal forceEditable As Boolean)

		Dim R As Integer
		Dim C As Integer
		For R = row1 To row2
			For C = col1 To col2
				If forceEditable OrElse CKG.DicEditable.GetValue(R, C, CellKind.Cell) Then
					CKG.DicValue.Delete(R, C)
					CKG.DicValComment.Delete(R, C)
					CKG.DicValExpression.Delete(R, C)
					CKG.DicValData.Delete(R, C)
					CKG.DicValIcon.Delete(R, C)
					CKG.DicValCellToolTip.Delete(R, C)
					CKG.DicFont.Delete(R, C, CellKind.Cell)
					CKG.DicBackColor.Delete(R, C, CellKind.Cell)
					CKG.DicBackColorGradient.Delete(R, C, CellKind.Cell)
					CKG.DicForeColor.Delete(R, C, CellKind.Cell)
					CKG.DicStringFormat.Delete(R, C, CellKind.Cell)
					CKG.DicFormat.Delete(R, C, CellKind.Cell)
					CKG.DicWallPaper.Delete(R, C, CellKind.Cell)
					CKG.DicWallPaperMethod.Delete(R, C, CellKind.Cell)
					CKG.DicIconSize.Delete(R, C, CellKind.Cell)
				End If
			Next
		Next

	End Sub

	''' <summary>
	''' Tells whether the clipboard still holds this instance's latest copy. If it does not, this
	''' instance's side file is cleared.
	''' </summary>
	Friend Function IsMyClipboard() As Boolean
		OpenRegRaltaLia()
		Dim MCT As DateTime = _
							DateTime.FromBinary(RegRaltaLia.GetValue("Seq"))
		' Missing values are created with defaults: an empty path, a ClipSeq of -1, which can
		' never equal a masked hash, and a Seq one day in the past.
		If RegRaltaLia.GetValue("ClipFile") Is Nothing Then
			RegRaltaLia.SetValue("ClipFile", "", Microsoft.Win32.RegistryValueKind.String)
		End If
		Dim MCF As String = RegRaltaLia.GetValue("ClipFile").ToString
		If RegRaltaLia.GetValue("ClipSeq") Is Nothing Then
			RegRaltaLia.SetValue("ClipSeq", -1, Microsoft.Win32.RegistryValueKind.DWord)
		End If
		Dim MCS As Integer = RegRaltaLia.GetValue("ClipSeq")
		If RegRaltaLia.GetValue("Seq") Is Nothing Then
			RegRaltaLia.SetValue("Seq", Now().AddDays(-1).ToBinary, Microsoft.Win32.RegistryValueKind.QWord)
		End If
		MCT = DateTime.FromBinary(RegRaltaLia.GetValue("Seq"))
		' True only when the registry hash, the current clipboard hash and this instance's hash
		' all agree, the registry time equals this instance's copy time, and a file path is
		' recorded. A later copy by another instance rewrites Seq, which makes this False.
		If MCS = MyClipSeqA AndAlso GetClipboardSequenceNumber = MyClipSeqA Then
			If MCT = MyClipTime AndAlso MCF <> "" Then
				IsMyClipboard = True
				Exit Function
			End If
		End If
		ClearKsgClip()
		IsMyClipboard = False
	End Function

End Class
End Namespace
