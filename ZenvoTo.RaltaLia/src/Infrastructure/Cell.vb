' Exposes one cell, or a rectangular block of cells, of a RaltaLia grid as a set of properties and
' operations, while holding no cell data itself: every read and write goes through the grid object
' kept in CKG, whose per-attribute stores are keyed by row, column and CellKind.Cell. Getters
' consult only the top-left cell (Row1, Col1), while setters either loop over every cell from
' (Row1, Col1) to (Row2, Col2) inclusive or hand that whole range to ValuesA in a single call. The
' geometry properties map the cell through ZenneRen and DrawingA to a rectangle in the grid's
' parent coordinates. Merging runs as a validate, check, clear and rewrite sequence over DicMerge,
' and the MergeRight and MergeDown setters drive it. The constructor stores only the grid, so code
' in the same assembly must fill the range fields before the object addresses anything other than
' (0,0).
Imports ZenvoTo.RaltaLia.ToolBox

Namespace Infrastructure
    Public Class Cell

        ''' <summary>
        ''' Owning grid. Every property reads and writes that grid's stores, so a Cell is only a
        ''' view onto the grid's data and keeps no copy of cell settings.
        ''' </summary>
        Dim CKG As RaltaLia

        ''' <summary>
        ''' Inclusive range bounds, set from outside after construction. Getters read (Row1, Col1)
        ''' only, and setters visit Row1 to Row2 by Col1 to Col2. If Row1 &gt; Row2 or Col1 &gt;
        ''' Col2, the setter loops run zero times and nothing is written.
        ''' </summary>
        Friend Row1 As Integer
        Friend Col1 As Integer
        ''' <summary>
        ''' When Row2 and Col2 equal Row1 and Col1, the object stands for a single cell. FlameRect,
        ''' GetInnerRect, Merge and MergeOpen require that, but CopyTo compares only the rows.
        ''' </summary>
        Friend Row2 As Integer
        Friend Col2 As Integer

        ''' <summary>
        ''' Scratch merge records kept as fields rather than locals. DeleteMerge fills MergeData,
        ''' Merge builds MergeNewData and MergedNewData, and CheckMerge overwrites CheckMergeData
        ''' for each cell it visits, so after a call each field holds only the last value written.
        ''' </summary>
        Dim MergeData As MergeInfo
        ''' <summary>
        ''' MergeNewData is written to the origin cell of a block, and its MergeRight and MergeDown
        ''' give the block size. MergedNewData is written to every other cell of the block and
        ''' points back to the origin through MergeRow and MergeCol.
        ''' </summary>
        Dim MergeNewData As MergeInfo
        Dim MergedNewData As MergeInfo
        Dim CheckMergeData As MergeInfo

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' 複数行表示するか、否かを取得設定します。
        ''' </summary>
        ''' -----------------------------------------------------------------------------
        Public Property MultiLine() As Boolean
            Get
                ' Only the top-left cell is consulted, so a range whose cells differ reports the
                ' value at (Row1, Col1).
                Return CKG.DicMultiLine.GetValue(Row1, Col1, CellKind.Cell)
            End Get
            Set(ByVal value As Boolean)
                ' The setter writes every cell of the inclusive range. For example, with Row1=2,
                ' Row2=3, Col1=3 and Col2=4, Edit runs for (2,3), (2,4), (3,3) and (3,4).
                For R As Integer = Row1 To Row2
                    For C As Integer = Col1 To Col2
                        CKG.DicMultiLine.Edit(R, C, CellKind.Cell, value)
                    Next
                Next
            End Set
        End Property
        Public ReadOnly Property FlameRect() As System.Drawing.Rectangle
            Get
                ' Only a single cell has one frame rectangle. A wider range throws
                ' ArgumentException with the Err014 resource text before any layout lookup.
                If Me.Row1 = Me.Row2 AndAlso Me.Col1 = Me.Col2 Then
                Else
                    Throw New ArgumentException(CKG.ResMan.GetString("Err014"))
                End If

                Dim pos As PositionInfo
                ' PosFromIndex maps the grid index to its place in the drawn layout. OutOfRow and
                ' OutOfCol tell whether the cell lies inside the visible area on each axis.
                pos = CKG.ZenneRen.PosFromIndex(Me.Row1, Me.Col1)
                If pos.OutOfCol = OutOfRangePos.InRect AndAlso pos.OutOfRow = OutOfRangePos.InRect Then
                Else
                    ' A cell outside on either axis yields Nothing, which for a Rectangle is the
                    ' empty rectangle with zero position and size. It is returned before the
                    ' Left/Top shift below, so it stays equal to Rectangle.Empty.
                    Return Nothing
                End If
                Dim result As System.Drawing.Rectangle
                ' Unlike GetInnerRect, this does not call DrawingA.MakeData first, so it reads
                ' whatever drawing data was last built. Any failure while reading DAT_ArrayCell is
                ' rethrown as InvalidAccessException with the Err044 text.
                Try
                    ' The lookup uses the display position (RowPos, ColPos) returned by
                    ' PosFromIndex, not the grid index held in Row1 and Col1.
                    result = CKG.DrawingA.DAT_ArrayCell(pos.RowPos, pos.ColPos).AreaRectForFlame
                Catch ex As Exception
                    Throw New InvalidAccessException(CKG.ResMan.GetString("Err044"))
                End Try

                ' Clips a cell that runs past the right edge of AreaRect2. With X=50, Width=100
                ' (Right 150) and AreaRect2.Right=120, Width becomes 70. Only the far edges are
                ' clipped; X and Y keep their values.
                If result.Right > CKG.DrawingA.DAT_GridFlameStyle.AreaRect2.Right Then
                    result.Width = CKG.DrawingA.DAT_GridFlameStyle.AreaRect2.Right - result.X
                End If
                ' The same clipping is applied to the bottom edge. For example, Y=200 and
                ' Height=30 against AreaRect2.Bottom=220 gives Height 20.
                If result.Bottom > CKG.DrawingA.DAT_GridFlameStyle.AreaRect2.Bottom Then
                    result.Height = CKG.DrawingA.DAT_GridFlameStyle.AreaRect2.Bottom - result.Y
                End If
                ' Shifts the rectangle by the grid's Left and Top. Continuing the example with
                ' Left=10, X goes from 50 to 60 while the clipped width of 70 is kept.
                result.X += CKG.Left
                result.Y += CKG.Top
                Return result

            End Get
        End Property
        ''' <summary>
        ''' Follows the same clip-and-shift steps as FlameRect, but on the cell's AreaRect, and only
        ''' after GetInnerRect has rebuilt the drawing data with MakeData.
        ''' </summary>
        Public ReadOnly Property InnerRect() As System.Drawing.Rectangle
            Get
                Dim result As System.Drawing.Rectangle
                Dim nullrect As System.Drawing.Rectangle
                result = GetInnerRect()
                nullrect = Nothing
                ' A cell outside the visible area comes back as the empty rectangle. Returning it
                ' at once keeps it from being shifted by Left/Top, so it still compares equal to
                ' Rectangle.Empty.
                If result = nullrect Then
                    Return nullrect
                End If
                ' Clipping here also requires AreaRect2.Right to be positive. While that area has
                ' no width, the rectangle passes through unclipped instead of being cut to zero or
                ' a negative width.
                If CKG.DrawingA.DAT_GridFlameStyle.AreaRect2.Right > 0 AndAlso result.Right > CKG.DrawingA.DAT_GridFlameStyle.AreaRect2.Right Then
                    result.Width = CKG.DrawingA.DAT_GridFlameStyle.AreaRect2.Right - result.X
                End If
                ' The bottom edge follows the same rule, clipping only when AreaRect2.Bottom is
                ' positive and the cell extends below it.
                If CKG.DrawingA.DAT_GridFlameStyle.AreaRect2.Bottom > 0 AndAlso result.Bottom > CKG.DrawingA.DAT_GridFlameStyle.AreaRect2.Bottom Then
                    result.Height = CKG.DrawingA.DAT_GridFlameStyle.AreaRect2.Bottom - result.Y
                End If
                ' This is the same offset into the grid's parent coordinates that FlameRect
                ' applies.
                result.X += CKG.Left
                result.Y += CKG.Top
                Return result
            End Get
        End Property

        ''' <summary>
        ''' Shared by InnerRect and InnerRectSize. It checks for a single cell, rebuilds the drawing
        ''' data, and returns the cell's AreaRect at its display position without clipping or
        ''' shifting. It returns the empty rectangle when the cell is not inside the visible area.
        ''' </summary>
        Private Function GetInnerRect() As System.Drawing.Rectangle
            Dim pos As PositionInfo
            Dim result As System.Drawing.Rectangle

            If Me.Row1 = Me.Row2 AndAlso Me.Col1 = Me.Col2 Then
            Else
                ' Same single-cell rule and Err014 text as FlameRect.
                Throw New ArgumentException(CKG.ResMan.GetString("Err014"))
            End If

            ' MakeData runs before the position lookup, so DAT_ArrayCell is read from freshly
            ' built drawing data. This happens on every read of InnerRect and of InnerRectSize.
            CKG.DrawingA.MakeData()

            pos = CKG.ZenneRen.PosFromIndex(Me.Row1, Me.Col1)
            If pos.OutOfCol = OutOfRangePos.InRect AndAlso pos.OutOfRow = OutOfRangePos.InRect Then
            Else
                ' The empty rectangle signals an out-of-view cell to both callers.
                Return Nothing
            End If
            Try
                ' Any exception from the array lookup becomes InvalidAccessException with the
                ' Err044 text.
                result = CKG.DrawingA.DAT_ArrayCell(pos.RowPos, pos.ColPos).AreaRect
            Catch ex As Exception
                Throw New InvalidAccessException(CKG.ResMan.GetString("Err044"))
            End Try
            Return result
        End Function


        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' セルのサイズを取得します。
        ''' </summary>
        ''' <value>
        ''' <list type="table">
        ''' <listheader>
        ''' <term>項目</term>
        ''' <description>内容</description>
        ''' </listheader>
        ''' <item>
        ''' <term>Height</term>
        ''' <description>セルの高さを取得します。</description>
        ''' </item>
        ''' <item>
        ''' <term>Width</term>
        ''' <description>セルの幅を取得します。</description>
        ''' </item>
        ''' </list>
        ''' </value>
        ''' -----------------------------------------------------------------------------
        Public ReadOnly Property InnerRectSize() As System.Drawing.Size
            Get
                Dim working As System.Drawing.Rectangle
                Dim result As System.Drawing.Size

                ' The size is taken straight from GetInnerRect, so unlike InnerRect it is not
                ' clipped to AreaRect2. A cell outside the visible area gives 0 by 0, and a range
                ' of more than one cell throws.
                working = GetInnerRect()
                result.Height = working.Height
                result.Width = working.Width

                Return result
            End Get
        End Property

        ''' <summary>
        ''' Copies this cell's settings onto the cell at (destinationRow, destinationCol) by
        ''' assigning through that cell's own property setters, so each setter's rules apply there.
        ''' This includes Merge's validation when withMerge is True. All source values come from
        ''' (Row1, Col1).
        ''' </summary>
        Public Sub CopyTo(ByVal destinationRow As Integer, ByVal destinationCol As Integer, Optional ByVal withValue As Boolean = True, Optional ByVal withFrameStyle As Boolean = True, Optional ByVal withMerge As Boolean = True)
            ' Only the rows are compared. A source whose Row1 differs from Row2 throws with the
            ' Err015 text.
            If Row1 <> Row2 Then
                Throw New ArgumentException(CKG.ResMan.GetString("Err015"))
            End If
            ' The destination must lie within 0..Rows-1 and 0..Cols-1 of DicGrid. With Rows=10,
            ' destinationRow=10 throws InvalidAccessException with the Err045 text before anything
            ' is written.
            If destinationRow < 0 OrElse destinationRow >= CKG.DicGrid.Rows OrElse destinationCol < 0 OrElse destinationCol >= CKG.DicGrid.Cols Then
                Throw New InvalidAccessException(CKG.ResMan.GetString("Err045"))
            End If
            ' The With target is the object the grid hands back for the destination position, and
            ' each assignment below goes through its setters. The right-hand sides read this
            ' cell's top-left values.
            With CKG.Cell(destinationRow, destinationCol)
                .BackColorGradient = Me.BackColorGradient
                .Appearance = Me.Appearance
                .BackColor = Me.BackColor
                .ForeColor = Me.ForeColor
                .WallPaper = Me.WallPaper
                .WallPaperPosition = Me.WallPaperPosition
                .Editable = Me.Editable
                ' The destination receives the same array instance that this cell's getter
                ' returns.
                .ComboItem = Me.ComboItem
                .IconSize = Me.IconSize
                .CellType = Me.CellType
                .ImeMode = Me.ImeMode
                .MultiLine = Me.MultiLine
                ' MergeDown is set before MergeRight, and each setter calls Merge with the
                ' destination's other current extent, so the block is built in two steps. A source
                ' block of right 1 and down 1 on an unmerged destination runs Merge(0,1) and then
                ' Merge(1,1). Either step can throw if the block overlaps another merge or leaves
                ' the grid.
                If withMerge Then
                    .MergeDown = Me.MergeDown
                    .MergeRight = Me.MergeRight
                End If
                ' The unqualified MergeDown and MergeRight here belong to this source cell, not
                ' the destination. Borders are therefore copied only when the source has both
                ' extents at 0. Each CopyTo on a frame style writes into the destination's
                ' matching edge.
                If withFrameStyle AndAlso MergeDown = 0 AndAlso MergeRight = 0 Then
                    Me.TopFrameStyle.CopyTo(.TopFrameStyle)
                    Me.LeftFrameStyle.CopyTo(.LeftFrameStyle)
                    Me.RightFrameStyle.CopyTo(.RightFrameStyle)
                    Me.BottomFrameStyle.CopyTo(.BottomFrameStyle)
                End If
                ' The text style is copied whatever the flags are.
                Me.TextStyle.CopyTo(.TextStyle)
            End With
            If withValue Then
                ' Cell values go through ValuesA.CopyTo from (Row1, Col1) to the destination, with
                ' all six of its flags passed as True.
                CKG.ValuesA.CopyTo(Me.Row1, Me.Col1, destinationRow, destinationCol, True, True, True, True, True, True)
            End If
        End Sub

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' IMEモードを取得設定します。
        ''' </summary>
        ''' -----------------------------------------------------------------------------
        Public Property ImeMode() As System.Windows.Forms.ImeMode
            Get
                ' Same pattern as MultiLine: the top-left cell is read, and the whole range is
                ' written.
                Return CKG.DicImeMode.GetValue(Row1, Col1, CellKind.Cell)
            End Get
            Set(ByVal value As System.Windows.Forms.ImeMode)
                For R As Integer = Row1 To Row2
                    For C As Integer = Col1 To Col2
                        ' One Edit call per cell, each with the same ImeMode value.
                        CKG.DicImeMode.Edit(R, C, CellKind.Cell, value)
                    Next
                Next
            End Set
        End Property
        Public Property CanFocus() As Boolean
            Get
                ' Reads the focus flag stored for the top-left cell only.
                Return CKG.DicCanFocus.GetValue(Row1, Col1, CellKind.Cell)
            End Get
            Set(ByVal value As Boolean)
                For R As Integer = Row1 To Row2
                    For C As Integer = Col1 To Col2
                        ' Writes the flag to every cell of the range, so a block can be made
                        ' unfocusable in one assignment.
                        CKG.DicCanFocus.Edit(R, C, CellKind.Cell, value)
                    Next
                Next
            End Set
        End Property
        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' 編集可能かどうかを設定取得します。
        ''' </summary>
        '''<example>
        '''<code>
        '''Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        '''    RaltaLia1.Cell(4, 3).Editable = False
        '''End Sub
        '''</code>
        '''</example>
        ''' -----------------------------------------------------------------------------
        Public Property Editable() As Boolean
            Get
                ' Reads the editable flag of the top-left cell from DicEditable.
                Return CKG.DicEditable.GetValue(Row1, Col1, CellKind.Cell)
            End Get
            Set(ByVal value As Boolean)
                For R As Integer = Row1 To Row2
                    For C As Integer = Col1 To Col2
                        ' Every cell of the range is given the same editable flag.
                        CKG.DicEditable.Edit(R, C, CellKind.Cell, value)
                    Next
                Next
            End Set
        End Property

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' アイコンのサイズを設定取得します。
        ''' </summary>
        ''' <value>
        ''' <list type="table">
        ''' <listheader>
        ''' <term>定数</term>
        ''' <description>内容</description>
        ''' </listheader>
        ''' <item>
        ''' <term>IconSizes.Icon16</term>
        ''' <description>16*16ピクセルです。</description>
        ''' </item>
        ''' <item>
        ''' <term>IconSizes.Icon32</term>
        ''' <description>32*32ピクセルです。</description>
        ''' </item>
        ''' <item>
        ''' <term>IconSizes.Icon64</term>
        ''' <description>64*64ピクセルです。</description>
        ''' </item>
        ''' </list>
        ''' </value>
        ''' -----------------------------------------------------------------------------
        Public Property IconSize() As IconSizes
            Get
                ' The icon size is read from DicIconSize at the top-left cell, separately from the
                ' Icon image itself, which lives in ValuesA.
                Return CKG.DicIconSize.GetValue(Row1, Col1, CellKind.Cell)
            End Get
            Set(ByVal value As IconSizes)
                For R As Integer = Row1 To Row2
                    For C As Integer = Col1 To Col2
                        ' Each cell in the range gets the same IconSizes value.
                        CKG.DicIconSize.Edit(R, C, CellKind.Cell, value)
                    Next
                Next
            End Set
        End Property

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' アイコンを設定取得します。
        ''' </summary>
        ''' -----------------------------------------------------------------------------
        Public Property Icon() As System.Drawing.Icon
            Get
                ' Value-side properties delegate to ValuesA instead of a Dic store. The getter
                ' passes the top-left index, and the setter passes the whole range in one indexed
                ' assignment, so the loop over cells is left to ValuesA.
                Return CKG.ValuesA.Icon(Row1, Col1)
            End Get
            Set(ByVal value As System.Drawing.Icon)
                ' A single four-index assignment sets the icon for the range from (Row1, Col1) to
                ' (Row2, Col2).
                CKG.ValuesA.Icon(Row1, Col1, Row2, Col2) = value
            End Set
        End Property
        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' セルのヒントを設定取得します。
        ''' </summary>
        ''' -----------------------------------------------------------------------------
        Public Property CellToolTip() As String
            Get
                ' The tooltip text is read from ValuesA for the top-left cell.
                Return CKG.ValuesA.CellToolTip(Row1, Col1)
            End Get
            Set(ByVal value As String)
                ' The same text is assigned to the whole range in one ValuesA call.
                CKG.ValuesA.CellToolTip(Row1, Col1, Row2, Col2) = value
            End Set
        End Property
        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' コンボボックスの項目を設定取得します。
        ''' </summary>
        ''' <value>コンボボックスの項目を表す文字列の配列</value>
        ''' -----------------------------------------------------------------------------
        Public Property ComboItem() As String()
            Get
                ' Combo items come from DicComboItem at the top-left cell.
                Return CKG.DicComboItem.GetValue(Row1, Col1, CellKind.Cell)
            End Get
            Set(ByVal value As String())
                For R As Integer = Row1 To Row2
                    For C As Integer = Col1 To Col2
                        ' Every cell in the range receives the same array instance that was passed
                        ' in.
                        CKG.DicComboItem.Edit(R, C, CellKind.Cell, value)
                    Next
                Next
            End Set
        End Property
        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' セルの種類を設定取得します。
        ''' </summary>
        ''' <value>
        ''' <list type="table">
        ''' <listheader>
        ''' <term>定数</term>
        ''' <description>セルの種類</description>
        ''' </listheader>
        ''' <item>
        ''' <term>CellTypes.TextBox</term>
        ''' <description>セルに入力できる単純なテキストボックス</description>
        ''' </item>
        ''' <item>
        ''' <term>CellTypes.ProgressBar</term>
        ''' <description>プログレスバー</description>
        ''' </item>
        ''' <item>
        ''' <term>CellTypes.ComboBox</term>
        ''' <description>コンボボックス</description>
        ''' </item>
        ''' <item>
        ''' <term>CellTypes.Check</term>
        ''' <description>チェックボックス</description>
        ''' </item>
        ''' <item>
        ''' <term>CellTypes.Reservation</term>
        ''' <description>セルを完全に非表示にする非表示型</description>
        ''' </item>
        ''' <item>
        ''' <term>CellTypes.Spin</term>
        ''' <description>数値の増減を行うスピンコントロール</description>
        ''' </item>
        ''' <item>
        ''' <term>CellTypes.Icons</term>
        ''' <description>アイコン<seealso cref="CellType(System.Int32,System.Int32,System.Int32,System.Int32)">CellType(FromH, FromV, ToH, ToV)</seealso>プロパティ</description>
        ''' </item>
        ''' <item>
        ''' <term>CellTypes.Color</term>
        ''' <description>色を選択するための、カラーミニチュア</description>
        ''' </item>
        ''' <item>
        ''' <term>CellTypes.WallPaper</term>
        ''' <description><seealso cref="WallPaper(System.Int32,System.Int32,System.Int32,System.Int32)">WallPaper(FromH, FromV, ToH, ToV)</seealso>プロパティ</description>
        ''' </item>
        ''' <item>
        ''' <term>CellTypes.Line</term>
        ''' <description>線の太さを選択する、線選択型</description>
        ''' </item>
        ''' <item>
        ''' <term>CellTypes.InFrameType</term>
        ''' <description>グリッド枠外通知型</description>
        ''' </item>
        ''' <item>
        ''' <term>CellTypes.OutFrameType</term>
        ''' <description>グリッド枠内通知型</description>
        ''' </item>
        ''' </list>
        ''' </value>
        ''' <example>
        ''' <code>
        ''' Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        '''    RaltaLia1.Cell(4, 3).CellType = CellType.CheckBox
        '''End Sub
        ''' </code>
        ''' </example>
        ''' -----------------------------------------------------------------------------
        Public Property CellType() As CellTypes
            Get
                ' Reads the cell type of the top-left cell.
                Return CKG.DicCellType.GetValue(Row1, Col1, CellKind.Cell)
            End Get
            Set(ByVal value As CellTypes)
                For R As Integer = Row1 To Row2
                    For C As Integer = Col1 To Col2
                        ' Stores the type for each cell in turn before the ProgressBar check
                        ' below.
                        CKG.DicCellType.Edit(R, C, CellKind.Cell, value)
                        ' Choosing ProgressBar also centres text both ways across the whole range.
                        ' TextStyle builds a new style object for the full range on each read, so
                        ' this alignment is reapplied once per visited cell. Other types leave the
                        ' alignment alone, and switching away from ProgressBar does not restore an
                        ' earlier alignment.
                        If value = CellTypes.ProgressBar Then
                            TextStyle.Alignment = StringAlignmentHV.CenterCenter
                        End If
                    Next
                Next
            End Set
        End Property


#Region "背景"

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' 壁紙を設定取得します。
        ''' </summary>
        ''' <value>背景に表示したい壁紙の<seealso cref="System.Drawing.Image">イメージ</seealso></value>
        ''' <example>
        ''' <code>
        ''' Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        '''    Dim FromH As Integer
        '''    Dim FromV As Integer
        '''    Dim ToH As Integer
        '''    Dim ToV As Integer
        '''    Dim img As System.Drawing.Image
        '''    RaltaLia1.IconSize(FromH, FromV, ToH, ToV) = img
        '''    RaltaLia1.WallPaperPosition(FromH, FromV, ToH, ToV) = WallPaperPositions.LargeFit
        '''End Sub
        ''' 
        ''' 実行結果
        ''' 
        ''' .OpenFileDialogコントロールを利用して、.SetData/.GetDataメソッドでイメージを格納します。
        ''' .WallPaperPositionプロパティにて、壁紙を表示する位置を指定することができます。
        ''' 
        ''' </code>
        ''' </example>
        ''' -----------------------------------------------------------------------------
        Public Property WallPaper() As System.Drawing.Image
            Get
                ' Reads the wallpaper image stored for the top-left cell.
                Return CKG.DicWallPaper.GetValue(Row1, Col1, CellKind.Cell)
            End Get
            Set(ByVal value As System.Drawing.Image)
                For R As Integer = Row1 To Row2
                    For C As Integer = Col1 To Col2
                        ' The same Image instance is stored for every cell of the range.
                        CKG.DicWallPaper.Edit(R, C, CellKind.Cell, value)
                    Next
                Next
            End Set
        End Property

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' 壁紙を表示する位置を設定取得します。
        ''' </summary>
        ''' <value>壁紙を表示する位置を表す<seealso cref="WallPaperPositions">WallPaperPositions構造体</seealso></value>
        ''' -----------------------------------------------------------------------------
        Public Property WallPaperPosition() As WallPaperPositions
            Get
                ' The value is held in DicWallPaperMethod, so the property name and the store name
                ' differ.
                Return CKG.DicWallPaperMethod.GetValue(Row1, Col1, CellKind.Cell)
            End Get
            Set(ByVal value As WallPaperPositions)
                For R As Integer = Row1 To Row2
                    For C As Integer = Col1 To Col2
                        ' Each cell gets the same position setting, so a range shares one
                        ' wallpaper layout.
                        CKG.DicWallPaperMethod.Edit(R, C, CellKind.Cell, value)
                    Next
                Next
            End Set
        End Property
#End Region


#Region "値"

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' 値を設定取得します
        ''' </summary>
        ''' -----------------------------------------------------------------------------
        Public Property Value() As Object
            Get
                ' Indexed read of ValuesA at the top-left cell.
                Return CKG.ValuesA(Row1, Col1)
            End Get
            Set(ByVal value As Object)
                ' The four-index form assigns one value to the whole range in a single call.
                CKG.ValuesA(Row1, Col1, Row2, Col2) = value
            End Set
        End Property
        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' コメントを設定取得します.
        ''' </summary>
        ''' <para>セルの値とは別に、コメントとしてセルに設定しておくことができる文字列型値です。</para>
        ''' -----------------------------------------------------------------------------
        Public Property Comment() As String
            Get
                ' The comment is kept in ValuesA alongside the value and read from the top-left
                ' cell.
                Return CKG.ValuesA.Comment(Row1, Col1)
            End Get
            Set(ByVal value As String)
                ' Assigns one comment string to every cell of the range through ValuesA.
                CKG.ValuesA.Comment(Row1, Col1, Row2, Col2) = value
            End Set
        End Property

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' 任意の値を設定取得します.
        ''' </summary>
        ''' <para>Dataに設定した値は、Gridの表示上にて利用されることがありません。よって<seealso cref="CellType">CellTypeプロパティ</seealso>でCellTypes.Reservationを指定することもできます。</para>
        ''' -----------------------------------------------------------------------------
        Public Property Data() As String
            Get
                ' Reads the free Data string of the top-left cell from ValuesA.
                Return CKG.ValuesA.Data(Row1, Col1)
            End Get
            Set(ByVal value As String)
                ' Sets the Data string across the range in one ValuesA call.
                CKG.ValuesA.Data(Row1, Col1, Row2, Col2) = value
            End Set
        End Property

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' 値を取得する場合に利用する関数もしくは計算式を設定取得します.
        ''' </summary>
        ''' <para>
        ''' 値を取得する場合に、関数もしくは数式からGrid上の値を利用して計算し、戻り値を返します。<seealso cref="GridCommon.Value(System.Int32,System.Int32,System.Int32,System.Int32)">Value(FromH, FromV, ToH, ToV)</seealso>のセットでもgetでも起動します。
        ''' </para>
        ''' -----------------------------------------------------------------------------
        Public Property Expression() As String
            Get
                ' Returns the expression text stored for the top-left cell, not its evaluated
                ' result.
                Return CKG.ValuesA.Expression(Row1, Col1)
            End Get
            Set(ByVal value As String)
                ' Assigns the same expression text to the whole range through ValuesA.
                CKG.ValuesA.Expression(Row1, Col1, Row2, Col2) = value
            End Set
        End Property

#End Region
        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' 背景のグラデーションの種類を設定取得します.
        ''' </summary>
        ''' <para>
        ''' 最小値=<seealso cref="BackColorGradient.Vertical">BackColorGradient.Vertical=0</seealso>
        ''' <seealso cref="BackColorGradient.Vertical">BackColorGradient.Vertical=0</seealso>:縦方向にグラデーション。
        ''' <seealso cref="BackColorGradient.Hollizontal">BackColorGradient.Hollizontal=1</seealso>:横方向にグラデーション<br />
        ''' <seealso cref="BackColorGradient.Crosciform">BackColorGradient.Crosciform=2</seealso>:中央から楕円上にグラデーション<br />
        ''' <seealso cref="BackColorGradient.DiaginalDescending">BackColorGradient.DiaginalDescending=3</seealso>:斜め方向にグラデーション(←上から下)<br />
        ''' <seealso cref="BackColorGradient.DiaginalAscending">BackColorGradient.DiaginalAscending=4</seealso>:斜め方向にグラデーション(←下から上)<br />
        ''' <seealso cref="BackColorGradient.None">BackColorGradient.None=6</seealso>:グラデーションの解除<br />
        ''' 最大値</para>
        ''' <example>
        ''' <code>
        ''' G.BackColorGradient.Vertical
        ''' G.BackColorGradient.Hollizontal
        ''' G.BackColorGradient.Crosciform
        ''' G.BackColorGradient.DiaginalDescending
        ''' G.BackColorGradient.DiaginalAscending
        ''' G.BackColorGradient.None
        ''' </code>
        ''' </example>
        ''' -----------------------------------------------------------------------------
        Public Property BackColorGradient() As BackColorGradient
            Get
                ' Reads the gradient kind of the top-left cell.
                Return CKG.DicBackColorGradient.GetValue(Row1, Col1, CellKind.Cell)
            End Get
            Set(ByVal value As BackColorGradient)
                For R As Integer = Row1 To Row2
                    For C As Integer = Col1 To Col2
                        ' Writes the gradient kind into every cell of the range.
                        CKG.DicBackColorGradient.Edit(R, C, CellKind.Cell, value)
                    Next
                Next
            End Set
        End Property
        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' 外枠の形状を設定取得します.
        ''' </summary>
        ''' <para>=<seealso cref="CellFrameAppearance.LowHigh">CellFrameAppearance.LowHigh</seealso>:低段<br />
        ''' =<seealso cref="CellFrameAppearance.HighLow">CellFrameAppearance.HighLow</seealso>:高段<br />
        ''' =<seealso cref="CellFrameAppearance.UmbilicateLowHigh">CellFrameAppearance.UmbilicateLowHigh</seealso>:へその緒低段<br />
        ''' =<seealso cref="CellFrameAppearance.UmbilicateHighLow">CellFrameAppearance.UmbilicateHighLow</seealso>:へその緒高段<br />
        ''' =<seealso cref="CellFrameAppearance.Line">CellFrameAppearance.Line</seealso>:標準型<br />
        ''' <seealso cref="CellFrameAppearance.Line">CellFrameAppearance.Line</seealso>は設定可能ですが透過しません。</para>
        ''' <example>
        ''' <code>
        ''' G.Appearance=<seealso cref="CellFrameAppearance.LowHigh">CellFrameAppearance.LowHigh</seealso>
        ''' G.Appearance=<seealso cref="CellFrameAppearance.HighLow">CellFrameAppearance.HighLow</seealso>
        ''' G.Appearance=<seealso cref="CellFrameAppearance.UmbilicateLowHigh">CellFrameAppearance.UmbilicateLowHigh</seealso>
        ''' G.Appearance=<seealso cref="CellFrameAppearance.UmbilicateHighLow">CellFrameAppearance.UmbilicateHighLow</seealso>
        ''' G.Appearance=<seealso cref="CellFrameAppearance.Line">CellFrameAppearance.Line</seealso>
        ''' </code>
        ''' </example>
        ''' -----------------------------------------------------------------------------
        Public Property Appearance() As CellFrameAppearance
            Get
                ' Reads the frame appearance stored for the top-left cell.
                Return CKG.DicAppearance.GetValue(Row1, Col1, CellKind.Cell)
            End Get
            Set(ByVal value As CellFrameAppearance)
                For R As Integer = Row1 To Row2
                    For C As Integer = Col1 To Col2
                        ' The same appearance is applied to each cell in the range.
                        CKG.DicAppearance.Edit(R, C, CellKind.Cell, value)
                    Next
                Next
            End Set
        End Property
        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' 背景色を設定取得します.
        ''' </summary>
        ''' <example>
        ''' <code>
        ''' <seealso cref="System.Drawing.Color">System.Drawing.Color</seealso>構造体にて色を指定します。
        ''' G.BackColor=System.Drawing.Color.Blue
        ''' </code>
        ''' </example>
        ''' -----------------------------------------------------------------------------
        Public Property BackColor() As System.Drawing.Color
            Get
                ' Reads the background colour of the top-left cell.
                Return CKG.DicBackColor.GetValue(Row1, Col1, CellKind.Cell)
            End Get
            Set(ByVal value As System.Drawing.Color)
                For R As Integer = Row1 To Row2
                    For C As Integer = Col1 To Col2
                        ' Every cell in the range gets the same background colour.
                        CKG.DicBackColor.Edit(R, C, CellKind.Cell, value)
                    Next
                Next
            End Set
        End Property
        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' 前景色を設定取得します.
        ''' </summary>
        ''' <example>
        ''' <code>
        ''' <seealso cref="System.Drawing.Color">System.Drawing.Color</seealso>構造体にて色を指定します。
        ''' G.ForeColor=System.Drawing.Color.Blue
        ''' </code>
        ''' </example>
        ''' -----------------------------------------------------------------------------
        Public Property ForeColor() As System.Drawing.Color
            Get
                ' Reads the text colour of the top-left cell.
                Return CKG.DicForeColor.GetValue(Row1, Col1, CellKind.Cell)
            End Get
            Set(ByVal value As System.Drawing.Color)
                For R As Integer = Row1 To Row2
                    For C As Integer = Col1 To Col2
                        ' Writes the text colour into every cell of the range.
                        CKG.DicForeColor.Edit(R, C, CellKind.Cell, value)
                    Next
                Next
            End Set
        End Property

        ''' <summary>
        ''' Scans every cell of the proposed block, from row to row+mdown and col to col+mright. It
        ''' throws ArgumentException with the Err024 text plus the position, such as " R6C7", when a
        ''' cell belongs to a block whose origin is elsewhere or is itself the origin of another
        ''' block. Cells already in this origin's own block pass, which lets an existing merge be
        ''' resized. It returns True when nothing conflicts.
        ''' </summary>
        Private Function CheckMerge(ByVal row As Integer, ByVal col As Integer, ByVal mright As Integer, ByVal mdown As Integer) As Boolean
            For R As Integer = row To row + mdown
                For C As Integer = col To col + mright
                    CheckMergeData = CKG.DicMerge.GetValue(R, C)
                    ' IsMerged marks a covered cell, and its MergeRow and MergeCol must point to
                    ' this origin. Widening an origin at (5,5) from MergeRight 1 to 2 passes at
                    ' (5,6), which points to (5,5), while (5,7) must not belong to any block.
                    If CheckMergeData.IsMerged And (CheckMergeData.MergeRow <> row Or CheckMergeData.MergeCol <> col) Then
                        Throw New ArgumentException(CKG.ResMan.GetString("Err024") & " R" & R.ToString & "C" & C.ToString)
                    ElseIf CheckMergeData.IsMerge Then
                        If R <> row OrElse C <> col Then
                            Throw New ArgumentException(CKG.ResMan.GetString("Err024") & " R" & R.ToString & "C" & C.ToString)
                        End If
                    End If
                Next
            Next
            Return True
        End Function

        ''' <summary>
        ''' Removes the DicMerge entries for the block starting at (row, col), sized by the
        ''' MergeDown and MergeRight stored there. An origin with right 1 and down 2 covers 2
        ''' columns by 3 rows, so Delete runs six times. When both stored extents are 0, only (row,
        ''' col) is deleted.
        ''' </summary>
        Private Sub DeleteMerge(ByVal row As Integer, ByVal col As Integer)
            MergeData = CKG.DicMerge.GetValue(row, col)
            For R As Integer = row To row + MergeData.MergeDown
                For C As Integer = col To col + MergeData.MergeRight
                    CKG.DicMerge.Delete(R, C, CellKind.Cell)
                Next
            Next
        End Sub


        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' マージを行います。設定の出来るタイミングについては、<seealso cref="ColOperation.Merge(System.Int32,System.Int32)">Merge()メソッド</seealso>をご参照下さい。
        ''' </summary>
        ''' <overloads>Merge()</overloads>
        ''' <param name="mright">マージする横幅を指定します。</param>
        ''' <param name="mdown">マージする縦幅を指定します。</param>
        ''' <para>マージ行の設定に伴って、グリッド枠線スタイルを除く一切合切のプロパティが削除されます。</para>
        ''' <para>ヘッダ枠はマージできません。</para>
        ''' <para>現在編集状態にあるセルを含む範囲をマージする場合、例外が発生します。</para>
        ''' <example>
        ''' <code>
        ''' Cell(5,5).Merge(1,1)'5行5列目のセルを横1縦1許可目でマージ<br />
        ''' </code>
        ''' </example>
        ''' <remarks>
        ''' <para>
        ''' マージされたセルの手前のセルはそのまま手前に反映され、あとで追加されたセルは手前のセルに重なります。<br />
        ''' また、マージされたセルのうちアクティブセルのX軸Y軸の両面に影がかかった状態では、マージされたセルのうちセル左上端以外の文字と罫線は薄くなります(ダイアログボックスが表示された状態)<br />
        ''' なお、<seealso cref="MergeRight">MergeRightプロパティ</seealso>・<seealso cref="MergeDown">MergeDownプロパティ</seealso>、<seealso cref="MergeOpen">MergeOpen</seealso>メソッドもございます。
        ''' </para>
        ''' <para>
        ''' <list type="table">
        ''' <listheader>
        ''' <term>エラーメッセージ</term>
        ''' <description>内容</description>
        ''' </listheader>
        ''' <item>
        ''' <term>マージなどを行う範囲を一つのセルのみで指定してください。</term>
        ''' <description>範囲の開始位置を表す行・列番号と終了位置を表す行・列番号とは同じでなければいけません。</description>
        ''' </item>
        ''' <item>
        ''' <term>マージの横幅は、０から始まる整数で指定してください。</term>
        ''' <description>値が負なのでエラーになります。</description>
        ''' </item>
        ''' <item>
        ''' <term>マージの縦幅は、０から始まる整数で指定してください。</term>
        ''' <description>値が負なのでエラーになります。</description>
        ''' </item>
        ''' <item>
        ''' <term>マージなどを行う範囲が、ヘッダ枠とグリッド枠を超えています。</term>
        ''' <description>ヘッダ枠内とグリッド枠内を超えてマージを行おうとしているのでエラーになります。</description>
        ''' </item>
        ''' <item>
        ''' <term>マージなどを行う範囲が、グリッドの範囲を超えています。</term>
        ''' <description>グリッド枠物理外部に該当するエリアをマージの対象にしようとしているのでエラーになります。</description>
        ''' </item>
        ''' <item>
        ''' <term>グリッドの大きさを超えるサイズをマージすることはできません。</term>
        ''' <description>行数と列数は限られているので、マージで超過してエラーになります。</description>
        ''' </item>
        ''' <item>
        ''' <term>編集状態にあるセルが範囲内に含まれるマージを行うことはできません。</term>
        ''' <description>一度<seealso cref="CellPositionA.Editing">Editing()メソッド</seealso>で編集状態を破棄して下さい。</description>
        ''' </item>
        ''' <item>
        ''' <term>マージしようとしている範囲にオートフィルターが設定されたセルが存在します。</term>
        ''' <description>一度<seealso cref="CellPositionA.Editing">Editing()メソッド</seealso>で編集状態を破棄して下さい。</description>
        ''' </item>
        ''' </list>
        ''' </para>
        ''' </remarks>
        ''' -----------------------------------------------------------------------------
        Private Sub Merge(ByVal mright As Integer, ByVal mdown As Integer)
            ' Rebuilds the block whose origin is this cell, with mright extra columns and mdown
            ' extra rows. The order is fixed: validate inputs and bounds, check for overlap, clear
            ' the old block, then write new entries and reset covered cells. Clearing before
            ' writing is what lets a block shrink without leaving stale covered cells. Only a
            ' single cell is accepted here, and a wider range throws with the Err016 text.
            If Me.Row1 = Me.Row2 AndAlso Me.Col1 = Me.Col2 Then
            Else
                Throw New ArgumentException(CKG.ResMan.GetString("Err016"))
            End If

            ' Negative extents are rejected, width with the Err018 text and height with the Err019
            ' text.
            If mright < 0 Then
                Throw New ArgumentException(CKG.ResMan.GetString("Err018"))
            ElseIf mdown < 0 Then
                Throw New ArgumentException(CKG.ResMan.GetString("Err019"))
            ElseIf Me.Row1 < CKG.DicGrid.FixedRows AndAlso Me.Row1 + mdown >= CKG.DicGrid.FixedRows Then
                Throw New ArgumentException(CKG.ResMan.GetString("Err020"))
            ElseIf Me.Col1 < CKG.DicGrid.FixedCols AndAlso Me.Col1 + mright >= CKG.DicGrid.FixedCols Then
                Throw New ArgumentException(CKG.ResMan.GetString("Err021"))
            ElseIf Me.Row1 + mdown > CKG.DicGrid.Rows - 1 Then
                Throw New ArgumentException(CKG.ResMan.GetString("Err022"))
            ElseIf Me.Col1 + mright > CKG.DicGrid.Cols - 1 Then
                Throw New ArgumentException(CKG.ResMan.GetString("Err023"))

            End If

            ' Overlap is tested before anything changes. A conflicting block makes CheckMerge
            ' throw, so a rejected merge leaves DicMerge as it was.
            If CheckMerge(Me.Row1, Me.Col1, mright, mdown) = False Then
                Exit Sub
            End If

            ' Both records start from MergeNothing, so fields not set here keep that blank value.
            ' The origin record carries the current and original extents, while the covered-cell
            ' record carries the origin's position and the original extents.
            MergeNewData = CKG.DicMerge.MergeNothing
            MergeNewData.MergeRight = mright
            MergeNewData.MergeDown = mdown
            MergeNewData.MergeOrgRight = mright
            MergeNewData.MergeOrgDown = mdown

            MergedNewData = CKG.DicMerge.MergeNothing
            MergedNewData.MergeRow = Me.Row1
            MergedNewData.MergeCol = Me.Col1
            MergedNewData.MergeOrgRight = mright
            MergedNewData.MergeOrgDown = mdown

            ' Clears the previous block, sized by the extents still stored at the origin, before
            ' the new block is written.
            DeleteMerge(Me.Row1, Me.Col1)

            ' Extents of 0 and 0 mean no block. After the clear the cell is left unmerged, which
            ' is how setting MergeRight and MergeDown back to 0 undoes a merge.
            If mright = 0 And mdown = 0 Then
                Exit Sub
            End If
            ' Walks the new block. For example, Merge(1,1) on (5,5) visits (5,5), (5,6), (6,5) and
            ' (6,6) in that order.
            For R As Integer = Me.Row1 To Me.Row1 + mdown
                For C As Integer = Me.Col1 To Me.Col1 + mright
                    If R = Me.Row1 And C = Me.Col1 Then
                        ' Only the origin gets the record that holds the block size.
                        CKG.DicMerge.Edit(R, C, MergeNewData)
                    Else
                        ' Each covered cell points back to the origin, and its own cell properties
                        ' are removed through DeleteCellProperty before its borders are set.
                        CKG.DicMerge.Edit(R, C, MergedNewData)
                        CKG.KsgOperationA.DeleteCellProperty(R, C, True, True, True, True)
                        '罫線は、外枠に合わせる
                        If R = Me.Row1 Then
                            ' Covered cells on the block's top row take the origin's top border.
                            ' Each part is assigned only when it differs. CompoundArray is
                            ' compared by reference, so an equal but separate array is still
                            ' assigned.
                            If CKG.Cell(R, C).TopFrameStyle.Color <> TopFrameStyle.Color Then CKG.Cell(R, C).TopFrameStyle.Color = TopFrameStyle.Color
                            If CKG.Cell(R, C).TopFrameStyle.CompoundArray IsNot TopFrameStyle.CompoundArray Then CKG.Cell(R, C).TopFrameStyle.CompoundArray = TopFrameStyle.CompoundArray
                            If CKG.Cell(R, C).TopFrameStyle.Width <> TopFrameStyle.Width Then CKG.Cell(R, C).TopFrameStyle.Width = TopFrameStyle.Width
                        End If
                        If C = Me.Col1 Then
                            ' Covered cells in the first column take the origin's left border. In
                            ' the Merge(1,1) example, (6,5) gets left and bottom, (5,6) gets top
                            ' and right, and (6,6) gets bottom and right.
                            If CKG.Cell(R, C).LeftFrameStyle.Color <> LeftFrameStyle.Color Then CKG.Cell(R, C).LeftFrameStyle.Color = LeftFrameStyle.Color
                            If CKG.Cell(R, C).LeftFrameStyle.CompoundArray IsNot LeftFrameStyle.CompoundArray Then CKG.Cell(R, C).LeftFrameStyle.CompoundArray = LeftFrameStyle.CompoundArray
                            If CKG.Cell(R, C).LeftFrameStyle.Width <> LeftFrameStyle.Width Then CKG.Cell(R, C).LeftFrameStyle.Width = LeftFrameStyle.Width

                        End If
                        If R = Me.Row1 + mdown Then
                            ' The block's last row takes the origin's own bottom border, so the
                            ' origin cell's settings define the whole outer frame of the block.
                            If CKG.Cell(R, C).BottomFrameStyle.Color <> BottomFrameStyle.Color Then CKG.Cell(R, C).BottomFrameStyle.Color = BottomFrameStyle.Color
                            If CKG.Cell(R, C).BottomFrameStyle.CompoundArray IsNot BottomFrameStyle.CompoundArray Then CKG.Cell(R, C).BottomFrameStyle.CompoundArray = BottomFrameStyle.CompoundArray
                            If CKG.Cell(R, C).BottomFrameStyle.Width <> BottomFrameStyle.Width Then CKG.Cell(R, C).BottomFrameStyle.Width = BottomFrameStyle.Width

                        End If
                        If C = Me.Col1 + mright Then
                            ' The block's last column takes the origin's right border in the same
                            ' way, so in a one-row block every covered cell but the last keeps
                            ' only the top and bottom borders.
                            If CKG.Cell(R, C).RightFrameStyle.Color <> RightFrameStyle.Color Then CKG.Cell(R, C).RightFrameStyle.Color = RightFrameStyle.Color
                            If CKG.Cell(R, C).RightFrameStyle.CompoundArray IsNot RightFrameStyle.CompoundArray Then CKG.Cell(R, C).RightFrameStyle.CompoundArray = RightFrameStyle.CompoundArray
                            If CKG.Cell(R, C).RightFrameStyle.Width <> RightFrameStyle.Width Then CKG.Cell(R, C).RightFrameStyle.Width = RightFrameStyle.Width

                        End If
                    End If
                Next
            Next
        End Sub
        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' 指定された範囲でマージを行います。
        ''' </summary>
        ''' <value>
        ''' <list type="table">
        ''' <listheader>
        ''' <term>型</term>
        ''' <description>範囲</description>
        ''' </listheader>
        ''' <item>
        ''' <term>Integer</term>
        ''' <description>０から始まる整数。</description>
        ''' </item>
        ''' </list>
        ''' </value>
        ''' <para>マージ行の設定に伴って、グリッド枠線スタイルを除く一切合切のプロパティが削除されます。</para>
        ''' <para>ヘッダ枠はマージできません。</para>
        ''' <para>現在編集状態にあるセルを含む範囲をマージする場合、例外が発生します。</para>
        ''' <example>
        ''' <code>
        ''' Cell(5,5).MergeRight = 1'5行5列目のセルを横幅1でマージ
        ''' </code>
        ''' </example>
        ''' <remarks>
        ''' <para>
        ''' マージされたセルの手前のセルはそのまま手前に反映され、あとで追加されたセルは手前のセルに重なります。<br />
        ''' また、マージされたセルのうちアクティブセルのX軸Y軸の両面に影がかかった状態では、マージされたセルのうちセル左上端以外の文字と罫線は薄くなります(ダイアログボックスが表示された状態)<br />
        ''' なお、<seealso cref="MergeDown">MergeDownプロパティ</seealso>・<seealso cref="MergeOpen">MergeOpen</seealso>メソッドもございます。
        ''' </para>
        ''' <para>
        ''' <list type="table">
        ''' <listheader>
        ''' <term>エラーメッセージ</term>
        ''' <description>内容</description>
        ''' </listheader>
        ''' <item>
        ''' <term>マージなどを行う範囲を一つのセルのみで指定してください。</term>
        ''' <description>範囲の開始位置を表す行・列番号と終了位置を表す行・列番号とは同じでなければいけません。</description>
        ''' </item>
        ''' <item>
        ''' <term>マージの横幅は、０から始まる整数で指定してください。</term>
        ''' <description>値が負なのでエラーになります。</description>
        ''' </item>
        ''' <item>
        ''' <term>マージなどを行う範囲が、グリッド枠を超えています。</term>
        ''' <description>ヘッダ枠内とグリッド枠内を超えてマージを行おうとしているのでエラーになります。</description>
        ''' </item>
        ''' <item>
        ''' <term>編集状態にあるセルが範囲内に含まれるマージを行うことはできません。</term>
        ''' <description>一度<seealso cref="CellPositionA.Editing">Editing()メソッド</seealso>で編集状態を破棄して下さい。</description>
        ''' </item>
        ''' <item>
        ''' <term>マージしようとしている範囲にオートフィルターが設定されたセルが存在します。</term>
        ''' <description>一度<seealso cref="CellPositionA.Editing">Editing()メソッド</seealso>で編集状態を破棄して下さい。</description>
        ''' </item>
        ''' </list>
        ''' </para>
        ''' </remarks>
        ''' -----------------------------------------------------------------------------
        Public Property MergeRight() As Integer
            Get
                ' Reads the stored width extent at (Row1, Col1) from DicMerge.
                Return CKG.DicMerge.GetValue(Row1, Col1).MergeRight
            End Get
            Set(ByVal value As Integer)
                ' Keeps the stored MergeDown and rebuilds the block with the new width. For
                ' example, MergeRight = 0 on a block with down 1 leaves a block one column wide
                ' and two rows high.
                Merge(value, CKG.DicMerge.GetValue(Row1, Col1).MergeDown)
            End Set
        End Property
        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' 指定された範囲でマージを行います。
        ''' </summary>
        ''' <value>
        ''' <list type="table">
        ''' <listheader>
        ''' <term>型</term>
        ''' <description>範囲</description>
        ''' </listheader>
        ''' <item>
        ''' <term>Integer</term>
        ''' <description>０から始まる整数。</description>
        ''' </item>
        ''' </list>
        ''' </value>
        ''' <para>マージ行の設定に伴って、グリッド枠線スタイルを除く一切合切のプロパティが削除されます。</para>
        ''' <para>ヘッダ枠はマージできません。</para>
        ''' <para>現在編集状態にあるセルを含む範囲をマージする場合、例外が発生します。</para>
        ''' <example>
        ''' <code>
        ''' Cell(5,5).MergeDown = 1'5行5列目のセルを縦幅1でマージ
        ''' </code>
        ''' </example>
        ''' <remarks>
        ''' <para>
        ''' マージされたセルの手前のセルはそのまま手前に反映され、あとで追加されたセルは手前のセルに重なります。<br />
        ''' また、マージされたセルのうちアクティブセルのX軸Y軸の両面に影がかかった状態では、マージされたセルのうちセル左上端以外の文字と罫線は薄くなります(ダイアログボックスが表示された状態)<br />
        ''' なお、<seealso cref="MergeRight">MergeRightプロパティ</seealso>・<seealso cref="MergeOpen">MergeOpen</seealso>メソッドもございます。
        ''' </para>
        ''' <para>
        ''' <list type="table">
        ''' <listheader>
        ''' <term>エラーメッセージ</term>
        ''' <description>内容</description>
        ''' </listheader>
        ''' <item>
        ''' <term>マージなどを行う範囲を一つのセルのみで指定してください。</term>
        ''' <description>範囲の開始位置を表す行・列番号と終了位置を表す行・列番号とは同じでなければいけません。</description>
        ''' </item>
        ''' <item>
        ''' <term>マージの高さは、０から始まる整数で指定してください。</term>
        ''' <description>値が負なのでエラーになります。</description>
        ''' </item>
        ''' <item>
        ''' <term>マージなどを行う範囲が、グリッド枠を超えています。</term>
        ''' <description>ヘッダ枠内とグリッド枠内を超えてマージを行おうとしているのでエラーになります。</description>
        ''' </item>
        ''' <item>
        ''' <term>編集状態にあるセルが範囲内に含まれるマージを行うことはできません。</term>
        ''' <description>一度<seealso cref="CellPositionA.Editing">Editing()メソッド</seealso>で編集状態を破棄して下さい。</description>
        ''' </item>
        ''' <item>
        ''' <term>マージしようとしている範囲にオートフィルターが設定されたセルが存在します。</term>
        ''' <description>一度<seealso cref="CellPositionA.Editing">Editing()メソッド</seealso>で編集状態を破棄して下さい。</description>
        ''' </item>
        ''' </list>
        ''' </para>
        ''' </remarks>
        ''' -----------------------------------------------------------------------------
        Public Property MergeDown() As Integer
            Get
                ' Reads the stored height extent at (Row1, Col1).
                Return CKG.DicMerge.GetValue(Row1, Col1).MergeDown
            End Get
            Set(ByVal value As Integer)
                ' Keeps the stored MergeRight and rebuilds the block with the new height, passing
                ' through the same validation as a fresh merge.
                Merge(CKG.DicMerge.GetValue(Row1, Col1).MergeRight, value)
            End Set
        End Property

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' マージを解除します。
        ''' </summary>
        ''' <remarks>
        ''' <para>
        ''' <list type="table">
        ''' <listheader>
        ''' <term>エラーメッセージ</term>
        ''' <description>内容</description>
        ''' </listheader>
        ''' <item>
        ''' <term>マージを解除する範囲を一つのセルのみで指定してください。</term>
        ''' <description>範囲の開始位置を表す行・列番号と終了位置を表す行・列番号とは同じでなければいけません。</description>
        ''' </item>
        ''' <item>
        ''' <term>マージが設定されていないセルに対して、マージを解除することはできません。</term>
        ''' <description>マージされていない範囲のマージを解除しようとして失敗します。</description>
        ''' </item>
        ''' </list>
        ''' </para>
        ''' </remarks>
        ''' -----------------------------------------------------------------------------
        Public Sub MergeOpen()
            ' Only a single cell is accepted here, and a wider range throws with the Err017 text.
            ' The block that is cleared is sized by the extents stored at this cell.
            If Me.Row1 = Me.Row2 AndAlso Me.Col1 = Me.Col2 Then
            Else
                Throw New ArgumentException(CKG.ResMan.GetString("Err017"))
            End If
            DeleteMerge(Me.Row1, Me.Col1)
        End Sub


        ''' --------------------------------------------------------------------------------
        ''' <summary>ヘッダ枠のスタイル。罫線色や、罫線の太さ、境界線の形状を表します。</summary>
        ''' --------------------------------------------------------------------------------
        Public ReadOnly Property TopFrameStyle() As CellFrameStyle
            Get
                ' A new CellFrameStyle is built on every read, tied to the grid, tagged with the
                ' Top edge and given this cell's range. The property name serves as the return
                ' variable, so nothing is cached between reads and two reads never return the same
                ' instance.
                TopFrameStyle = New CellFrameStyle(CKG)
                TopFrameStyle.CellTypeA = CellKind.Cell
                TopFrameStyle.PositionA = Position.Top
                TopFrameStyle.Row1 = Me.Row1
                TopFrameStyle.Row2 = Me.Row2
                TopFrameStyle.Col1 = Me.Col1
                TopFrameStyle.Col2 = Me.Col2
            End Get
        End Property
        ''' --------------------------------------------------------------------------------
        ''' <summary>ヘッダ枠のスタイル。罫線色や、罫線の太さ、境界線の形状を表します。</summary>
        ''' --------------------------------------------------------------------------------
        Public ReadOnly Property BottomFrameStyle() As CellFrameStyle
            Get
                ' Same construction as TopFrameStyle, tagged with Position.Bottom.
                BottomFrameStyle = New CellFrameStyle(CKG)
                BottomFrameStyle.CellTypeA = CellKind.Cell
                BottomFrameStyle.PositionA = Position.Bottom
                BottomFrameStyle.Row1 = Me.Row1
                BottomFrameStyle.Row2 = Me.Row2
                BottomFrameStyle.Col1 = Me.Col1
                BottomFrameStyle.Col2 = Me.Col2
            End Get
        End Property
        ''' --------------------------------------------------------------------------------
        ''' <summary>ヘッダ枠のスタイル。罫線色や、罫線の太さ、境界線の形状を表します。</summary>
        ''' --------------------------------------------------------------------------------
        Public ReadOnly Property LeftFrameStyle() As CellFrameStyle
            Get
                ' Same construction, tagged with Position.Left.
                LeftFrameStyle = New CellFrameStyle(CKG)
                LeftFrameStyle.CellTypeA = CellKind.Cell
                LeftFrameStyle.PositionA = Position.Left
                LeftFrameStyle.Row1 = Me.Row1
                LeftFrameStyle.Row2 = Me.Row2
                LeftFrameStyle.Col1 = Me.Col1
                LeftFrameStyle.Col2 = Me.Col2
            End Get
        End Property
        ''' --------------------------------------------------------------------------------
        ''' <summary>ヘッダ枠のスタイル。罫線色や、罫線の太さ、境界線の形状を表します。</summary>
        ''' --------------------------------------------------------------------------------
        Public ReadOnly Property RightFrameStyle() As CellFrameStyle
            Get
                ' Same construction, tagged with Position.Right.
                RightFrameStyle = New CellFrameStyle(CKG)
                RightFrameStyle.CellTypeA = CellKind.Cell
                RightFrameStyle.PositionA = Position.Right
                RightFrameStyle.Row1 = Me.Row1
                RightFrameStyle.Row2 = Me.Row2
                RightFrameStyle.Col1 = Me.Col1
                RightFrameStyle.Col2 = Me.Col2
            End Get
        End Property


        ''' --------------------------------------------------------------------------------
        ''' <summary>ヘッダ枠のスタイル。罫線色や、罫線の太さ、境界線の形状を表します。</summary>
        ''' --------------------------------------------------------------------------------
        Public ReadOnly Property AllFrameStyle() As CellFrameStyle
            Get
                ' Tagged with Position.All instead of a single edge, and likewise rebuilt on every
                ' read.
                AllFrameStyle = New CellFrameStyle(CKG)
                AllFrameStyle.CellTypeA = CellKind.Cell
                AllFrameStyle.PositionA = Position.All
                AllFrameStyle.Row1 = Me.Row1
                AllFrameStyle.Row2 = Me.Row2
                AllFrameStyle.Col1 = Me.Col1
                AllFrameStyle.Col2 = Me.Col2
            End Get
        End Property

        ''' --------------------------------------------------------------------------------
        ''' <summary>文字列のスタイルを表すオブジェクト。フォント、色、傾き、配置を表します。</summary>
        ''' --------------------------------------------------------------------------------
        Public ReadOnly Property TextStyle() As TextStyle
            Get
                ' A new TextStyle for this range is built on each read. CellType's setter relies
                ' on this when it sets Alignment across the whole range.
                TextStyle = New TextStyle(CKG)
                TextStyle.CellTypeA = CellKind.Cell
                TextStyle.Row1 = Me.Row1
                TextStyle.Row2 = Me.Row2
                TextStyle.Col1 = Me.Col1
                TextStyle.Col2 = Me.Col2
            End Get
        End Property


        ''' <summary>
        ''' Stores only the grid. Row1 through Col2 stay 0 until code in the assembly sets them, so
        ''' a fresh Cell addresses (0,0).
        ''' </summary>
        Public Sub New(ByVal RaltaLiaA As RaltaLia)
            CKG = RaltaLiaA
        End Sub
    End Class
End Namespace
