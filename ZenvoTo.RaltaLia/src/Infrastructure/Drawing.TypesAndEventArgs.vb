' Supports the grid control's drawing component and defines the public event-argument types it
' raises. The Drawing part keeps layout and style state: it changes margins and redraws, sizes a
' column to its widest text, and works out how far a page-left scroll can move. ScrollIndex
' converts between 1-based scroll line numbers and real row or column indexes, either from a
' cached array of visible rows or columns or by a fixed offset. A dirty flag keeps that cache, so
' MakeVScrollIndex or MakeHScrollIndex must run after rows or visibility change and before any
' lookup. Most of the other classes keep the owning control so they can raise localized errors,
' and several guard Cancel with a CanCancel flag that the control sets.
Option Explicit On
Option Infer Off
Imports System.Drawing.Printing
Imports System.Math
Imports ZenvoTo.RaltaLia.Infrastructure.Drawing
Namespace Infrastructure
    Partial Public Class Drawing
        ''' <summary>
        ''' The owning control. Every method here reads row and column counts, fixed counts and the
        ''' per-cell value, font, width and visibility dictionaries through it.
        ''' </summary>
        Private CKG As RaltaLia
        Private CkgKsFunc As ZenneRen
        Friend CalculationA As Calculation
#Region "Draw"
        ''' <summary>
        ''' Starts from the application-wide buffered graphics context that .NET shares across the
        ''' process.
        ''' </summary>
        Private BufferedGContext As BufferedGraphicsContext = BufferedGraphicsManager.Current
        ''' <summary>
        ''' The surface GetNeedColWidth measures strings on, so text widths follow this graphics
        ''' object's resolution and settings.
        ''' </summary>
        Private BGraphics As Graphics
        Private DI_BitmapA As Image = Nothing
        Private DFB_DAT_ArrayCell As New RectangleStyle
        ''' <summary>
        ''' Declared as a 4-by-0 array: the first dimension has four slots and the second starts
        ''' empty.
        ''' </summary>
        Private MC_AlreadyMerge(3, -1) As Integer
        Private DOF_RectForMargins As Rectangle
        Private DOF_BrushForMargins As SolidBrush
        Private DC_CommentPoint(2) As Point
        Private DC_GradientLine(2) As LinePoints
#End Region
#Region "DAT"
        ''' <summary>
        ''' Row and column layout records with indexes 0 through 100, so 101 entries each before any
        ''' resize.
        ''' </summary>
        Friend DAT_ArrayRow(100) As RCDat
        Friend DAT_ArrayCol(100) As RCDat
        Friend DAT_GridFlameStyle As New RectangleStyle
        ''' <summary>
        ''' Starts as an empty two-dimensional array with no cells.
        ''' </summary>
        Friend DAT_ArrayCell(-1, -1) As RectangleStyle
        Friend DAT_DicIndexToPosition As DictIndexToPosition
#End Region
#Region "ColorPallet"
        Private ShadowBackColorGradientA(2) As Single
        Private BrightBackColorGradientA(2) As Single
#End Region 'ColorPallet
        ''' <summary>
        ''' All four margins start at zero. Assigning through the Margins property also redraws.
        ''' </summary>
        Private MarginsA As New System.Drawing.Printing.Margins(0, 0, 0, 0)
        Friend PanSpeedA As Integer = 5
        Private ShadowStyleA As ShadowStyles = ShadowStyles.Color
        Private NeverDrawA As Boolean = False
        Private NeverReDrawA As Boolean = False
        Private VariableScrollA As Boolean = False
        Private PageScrollWhenLargeChangeA As Boolean = True
        ''' <summary>
        ''' Created in the constructor with the same owning control.
        ''' </summary>
        Friend ScrollIndexA As ScrollIndex
#Region "CODE"
        ''' <summary>
        ''' Setting a value replaces the margins object and at once asks the control's drawing
        ''' component to redraw. Changing fields on the returned Margins object in place does not
        ''' trigger that redraw. DEBUG builds also count each set.
        ''' </summary>
        Public Property Margins() As Margins
            Get
                Return MarginsA
            End Get
            Set(ByVal value As Margins)
#If DEBUG Then
                AddSetCodeCount(RaltaLiaAccessKind.MarginsDrawing)
#End If
                MarginsA = value
                CKG.DrawingA.Draw()
            End Set
        End Property
#End Region 'CODE
        ''' <summary>
        ''' Returns the column that a page-left step from leftCol would leave at the left edge.
        ''' Visible widths are summed from leftCol moving left until they fill AreaRect2.Width.
        ''' Example: one fixed column 50 wide, area 200, leftCol 5, columns 5, 4 and 3 each 60 wide:
        ''' 50+60=110, 170, then 230 reaches 200 at column 3, so 4 is returned.
        ''' </summary>
        Friend Function PreviewLargeDecrementCol( _
            ByVal leftCol As Integer) _
            As Integer
            Dim c As Integer
            Dim access As Integer

            ' Visible fixed columns use up width first because they stay on screen. A row index of
            ' -1 with CellKind.Column reads the column-level value.
            For c = 0 To CKG.FixedCols - 1
                If CKG.DicVisible.GetValue(-1, c, CellKind.Column) Then
                    access += CKG.DicWidth.GetValue(-1, c, CellKind.Column)
                End If
            Next c

            ' leftCol itself is counted. If leftCol is below FixedCols the loop does not run and
            ' the method falls through to FixedCols.
            For c = leftCol To CKG.FixedCols Step -1
                If CKG.DicVisible.GetValue(-1, c, CellKind.Column) Then
                    access += CKG.DicWidth.GetValue(-1, c, CellKind.Column)
                    If access >= DAT_GridFlameStyle.AreaRect2.Width Then
                        ' c is the column that made the total reach the area width, so it would
                        ' not fully fit. The column just to its right becomes the new left column.
                        Return c + 1
                    End If
                End If
            Next c

            ' The scrollable columns never filled the area, so the view can move all the way back
            ' to the first non-fixed column.
            Return CKG.FixedCols
        End Function 'PreviewLargeDecrementCol
#Region "ILLEGAL_USE"
        ''' <summary>
        ''' CKG is stored first because the index-to-position map, Calculation and ScrollIndex are
        ''' each built with it. The margin brush starts with Color.Empty.
        ''' </summary>
        Friend Sub New(ByVal RaltaLiaA As RaltaLia)
            CKG = RaltaLiaA
            CkgKsFunc = RaltaLiaA.ZenneRen
            DAT_DicIndexToPosition = New DictIndexToPosition(CKG)
            DOF_RectForMargins = New Rectangle
            DOF_BrushForMargins = New SolidBrush(Color.Empty)
            CalculationA = New Calculation(CKG)
            ScrollIndexA = New ScrollIndex(CKG)
        End Sub
#End Region
        ''' <summary>
        ''' Sizes the column that currently has focus.
        ''' </summary>
        Friend Sub WidthAdjust()
            WidthAdjust(CKG.FocusingA.Col)
        End Sub
        ''' <summary>
        ''' Sets the column width to the width GetNeedColWidth measures, then redraws.
        ''' </summary>
        Public Sub WidthAdjust(ByVal col As Integer)
            ' Above 10000 rows the measuring pass can take a while. The wait cursor is shown, and
            ' DoEvents gives the cursor change a chance to appear before the loop starts.
            If CKG.Rows > 10000 Then
                CKG.Cursor = Cursors.WaitCursor
                Application.DoEvents()
            End If

            ' CInt rounds the Single to the nearest integer, with ties going to the even value.
            ' For example, 67.8 becomes 68.
            CKG.Col(col).Width = CInt(GetNeedColWidth(col))

            ' The cursor is reset whatever the row count, so any cursor set before this call is
            ' replaced by the default.
            CKG.Cursor = Cursors.Default
            Application.DoEvents()
            Draw()
        End Sub
        ''' <summary>
        ''' Scans every row of the column and returns the widest measured cell text plus 10. If no
        ''' cell counts, it returns the current width unchanged. Example: visible texts measuring
        ''' 42.3 and 57.8 give 67.8.
        ''' </summary>
        Friend Function GetNeedColWidth( _
            ByVal col As Integer) _
            As Single

            Dim Contain As Boolean
            Dim row As Integer
            Dim textSize As SizeF
            Dim MaxWidth As Single = 0
            Dim cellFont As Font
            Dim cellValue As String

            For row = 0 To CKG.Rows - 1
                ' Merged or merging cells and hidden cells are skipped, so their text never widens
                ' the column.
                If Not CKG.DicMerge.GetValue(row, col).IsMergeOrMerged AndAlso CKG.DicVisible.GetValue(row, col, CellKind.Cell) Then
                    cellValue = CKG.DicValue.GetValue(row, col)
                    ' Each cell is measured in its own font, so a larger font on one cell can set
                    ' the width for the whole column.
                    cellFont = CKG.DicFont.GetValue(row, col, CellKind.Cell)
                    textSize = BGraphics.MeasureString(cellValue, cellFont)
                    ' Empty values are ignored even if they measure wider. Contain records that at
                    ' least one non-empty cell was measured.
                    If cellValue <> "" AndAlso MaxWidth < textSize.Width Then
                        MaxWidth = textSize.Width
                        Contain = True
                    End If
                End If
            Next row
            If Contain Then
                ' A fixed 10 units is added on top of the measured text width.
                Return MaxWidth + 10
            End If
            Return CKG.Col(col).Width
        End Function
        ''' <summary>
        ''' Layout record for one row or column: its index, its size and its start position.
        ''' </summary>
        Friend Structure RCDat
            Friend Index As Integer
            Friend Size As Integer
            Friend Location As Integer
            Friend UserResizing As Boolean
            ''' <summary>
            ''' Returns the last position the item covers, counting both ends. Location 10 and Size
            ''' 20 give 29, not 30.
            ''' </summary>
            Friend Function LocationPlusSize() As Integer
                Return Location + Size - 1
            End Function
        End Structure
        ''' <summary>
        ''' Holds everything needed to draw one cell or the grid frame: the rectangle areas, each
        ''' border side's width, colour, compound array, dash offset, dash pattern and dash style,
        ''' plus background, font, format, value, merge information and editing settings.
        ''' </summary>
        Friend Class RectangleStyle
            Friend IsInnerFrame As Boolean
            Friend AreaRect As Rectangle
            Friend AreaRectForFlame As Rectangle
            Friend ValueAreaRect As Rectangle
            Friend AreaRect2 As Rectangle
            Friend Appearance As Integer
            Friend TopWidth As Integer
            Friend TopColor As Color
            Friend TopCompoundArray() As Single
            Friend TopDashOffset As Single
            Friend TopDashPattern() As Single
            Friend TopDashStyle As System.Drawing.Drawing2D.DashStyle
            Friend LeftWidth As Integer
            Friend LeftColor As Color
            Friend LeftCompoundArray() As Single
            Friend LeftDashOffset As Single
            Friend LeftDashPattern() As Single
            Friend LeftDashStyle As System.Drawing.Drawing2D.DashStyle
            Friend RightWidth As Integer
            Friend RightColor As Color
            Friend RightCompoundArray() As Single
            Friend RightDashOffset As Single
            Friend RightDashPattern() As Single
            Friend RightDashStyle As System.Drawing.Drawing2D.DashStyle
            Friend BottomWidth As Integer
            Friend BottomColor As Color
            Friend BottomCompoundArray() As Single
            Friend BottomDashOffset As Single
            Friend BottomDashPattern() As Single
            Friend BottomDashStyle As System.Drawing.Drawing2D.DashStyle
            Friend BackColor As Color
            Friend BackColorGradient As Integer
            Friend RowIndex As Integer
            Friend ColIndex As Integer
            Friend RowPos As Integer
            Friend ColPos As Integer
            Friend Font As Font
            Friend Format As String
            Friend ForeColor As Color
            Friend Editable As Boolean
            Friend StringFormat As StringFormat
            Friend MergeData As MergeInfo
            Friend CellType As CellTypes
            Friend ImeMode As System.Windows.Forms.ImeMode
            Friend Value As String
            Friend Data As String
            Friend Comment As String
            Friend Expression As String
            Friend Icon As System.Drawing.Icon
            Friend ToolTip As String
            Friend DrawFlame As HasLine
            Friend StringAlignment As StringAlignment
            Public Sub New()
            End Sub
#Region "ILLEGAL_USE"
            ''' <summary>
            ''' Makes Object.MemberwiseClone usable within the assembly. The copy is shallow, so
            ''' array fields such as the dash patterns, the Font, the StringFormat and the Icon stay
            ''' shared with the source.
            ''' </summary>
            Friend Shadows Function MemberwiseClone() As Object
                Return MyBase.MemberwiseClone
            End Function
            ''' <summary>
            ''' Forwards to Object.Equals, which compares references. Two styles with identical
            ''' fields are still unequal unless they are the same instance.
            ''' </summary>
            Friend Shadows Function Equals(ByVal obj As Object) As Boolean
                Return MyBase.Equals(obj)
            End Function
#End Region
        End Class

    End Class

#Region "ScrollIndex"
    ''' <summary>
    ''' Converts between 1-based scroll line numbers and real row or column indexes. When
    ''' UseScrollIndex covers an axis, lookups go through a cached ascending array of visible
    ''' non-fixed indexes. Otherwise a plain offset from the fixed count is used.
    ''' </summary>
    Friend Class ScrollIndex

        Private CKG As RaltaLia

        ''' <summary>
        ''' Dirty flags. MakeVScrollIndex and MakeHScrollIndex rebuild only while these are True and
        ''' then clear them, so callers must set them back to True whenever rows, columns or their
        ''' visibility change.
        ''' </summary>
        Friend UpdatedVScrollData As Boolean = True
        Friend UpdatedHScrollData As Boolean = True

        Private VScrollIndex() As Integer
        Private HScrollIndex() As Integer

        ''' <summary>
        ''' Both axes use the cached index by default.
        ''' </summary>
        Private UseScrollIndexA As Scroll = Scroll.Both
        Friend Property UseScrollIndex() As Scroll
            Get
                Return UseScrollIndexA
            End Get
            Set(ByVal value As Scroll)
                UseScrollIndexA = value
            End Set
        End Property

        ''' <summary>
        ''' The maximums are written only by the Make routines. Both minimums are fixed at 1 because
        ''' line numbers start at 1.
        ''' </summary>
        Private VScrollMaximumA As Integer
        Private VScrollMinimumA As Integer = 1
        Private HScrollMaximumA As Integer
        Private HScrollMinimumA As Integer = 1

        Friend ReadOnly Property VScrollMinimum() As Integer
            Get
                Return VScrollMinimumA
            End Get
        End Property
        Friend ReadOnly Property HScrollMinimum() As Integer
            Get
                Return HScrollMinimumA
            End Get
        End Property
        ''' <summary>
        ''' With the index, this is the number of visible scrollable rows from the last build.
        ''' Without it, every non-fixed row counts, hidden or not.
        ''' </summary>
        Friend ReadOnly Property VScrollMaximum() As Integer
            Get
                Select Case UseScrollIndex
                    Case Scroll.Vertical, Scroll.Both
                        Return VScrollMaximumA
                    Case Else
                        Return CKG.Rows - CKG.FixedRows
                End Select
            End Get
        End Property
        Friend ReadOnly Property HScrollMaximum() As Integer
            Get
                Select Case UseScrollIndex
                    Case Scroll.Horizontal, Scroll.Both
                        Return HScrollMaximumA
                    Case Else
                        Return CKG.Cols - CKG.FixedCols
                End Select
            End Get
        End Property
        Friend Function RowLineNumber( _
            ByVal row As Integer) _
            As Integer

            Dim a As Integer
            Select Case UseScrollIndex
                Case Scroll.Vertical, Scroll.Both
                    ' Binary search works because the Make routine fills the array in increasing
                    ' index order.
                    a = Array.BinarySearch(VScrollIndex, row)
                    If a < 0 Then
                        Return 1
                    Else
                        Return a + 1
                    End If
                Case Else
                    Return row - CKG.FixedRows + 1
            End Select
        End Function 'RowLineNumber
        Friend Function Row( _
            ByVal lineNumber As Integer) _
            As Integer

            Dim a As Integer
            Select Case UseScrollIndex
                Case Scroll.Vertical, Scroll.Both
                    a = lineNumber - 1
                    ' Line numbers below 1 are clamped to the first visible row instead of
                    ' indexing out of range.
                    If a < 0 Then
                        Return VScrollIndex(0)
                    End If
                    If a > VScrollIndex.GetUpperBound(0) Then
                        Return VScrollIndex(VScrollIndex.GetUpperBound(0))
                    Else
                        Return VScrollIndex(lineNumber - 1)
                    End If
                Case Else
                    If lineNumber + CKG.FixedRows - 1 < 0 Then
                        ' Nothing assigned to an Integer is 0, so negative results come back as
                        ' row 0.
                        Return Nothing
                    Else
                        Return lineNumber + CKG.FixedRows - 1
                    End If
            End Select
        End Function 'Row
        Friend Function ColLineNumber( _
            ByVal col As Integer) _
            As Integer

            Dim a As Integer
            Select Case UseScrollIndex
                Case Scroll.Horizontal, Scroll.Both
                    a = Array.BinarySearch(HScrollIndex, col)
                    If a < 0 Then
                        Return 1
                    Else
                        Return a + 1
                    End If
                Case Else
                    Return col - CKG.FixedCols + 1
            End Select
        End Function 'ColLineNumber
        ''' <summary>
        ''' Column counterpart of Row, clamping line numbers outside the range to the first or last
        ''' visible column.
        ''' </summary>
        Friend Function Col( _
            ByVal lineNumber As Integer) _
            As Integer

            Dim a As Integer
            Select Case UseScrollIndex
                Case Scroll.Horizontal, Scroll.Both
                    a = lineNumber - 1
                    If a < 0 Then
                        Return HScrollIndex(0)
                    End If
                    If a > HScrollIndex.GetUpperBound(0) Then
                        Return HScrollIndex(HScrollIndex.GetUpperBound(0))
                    Else
                        Return HScrollIndex(lineNumber - 1)
                    End If
                Case Else
                    If lineNumber + CKG.FixedCols - 1 < 0 Then
                        ' Negative results become 0, the same value Row gives through Nothing.
                        Return 0
                    Else
                        Return lineNumber + CKG.FixedCols - 1
                    End If
            End Select
        End Function 'Col
        ''' <summary>
        ''' Rebuilds the visible-row index only for Vertical or Both and only when the dirty flag is
        ''' set. Otherwise the array and maximum from the previous build stay in place.
        ''' </summary>
        Friend Sub MakeVScrollIndex()
            Select Case UseScrollIndex
                Case Scroll.Vertical, Scroll.Both
                    If UpdatedVScrollData Then
                        Dim j As Integer = -1
                        Dim i As Integer
                        ' Sized for every row first. Fixed and hidden rows are skipped, so fewer
                        ' slots end up used, and the array is trimmed afterwards.
                        ReDim VScrollIndex(CKG.Rows - 1)
                        For i = CKG.FixedRows To CKG.Rows - 1
                            If CKG.DicVisible.GetValue(i, -1, CellKind.Row) Then
                                j = j + 1
                                VScrollIndex(j) = i
                            End If
                        Next i
                        ' If no row is visible, j stays -1, the array becomes empty and the
                        ' maximum becomes 0.
                        ReDim Preserve VScrollIndex(j)
                        VScrollMaximumA = j + 1
                        UpdatedVScrollData = False
                    End If
            End Select
        End Sub
        ''' <summary>
        ''' Same rebuild for columns, using column-level visibility and the Horizontal or Both
        ''' setting.
        ''' </summary>
        Friend Sub MakeHScrollIndex()
            Select Case UseScrollIndex
                Case Scroll.Horizontal, Scroll.Both
                    If UpdatedHScrollData Then
                        Dim j As Integer = -1
                        Dim i As Integer
                        ReDim HScrollIndex(CKG.Cols - 1)
                        For i = CKG.FixedCols To CKG.Cols - 1
                            If CKG.DicVisible.GetValue(-1, i, CellKind.Column) Then
                                j = j + 1
                                HScrollIndex(j) = i
                            End If
                        Next i
                        ReDim Preserve HScrollIndex(j)
                        HScrollMaximumA = j + 1
                        UpdatedHScrollData = False
                    End If
            End Select
        End Sub
#Region "Create_Instance"
        Public Sub New(ByVal RaltaLiaA As RaltaLia)
            CKG = RaltaLiaA
        End Sub
#End Region
    End Class
#End Region 'ScrollIndex
End Namespace
#Region "CellChangeEventArgs"
''' <summary>
''' Passed when the current cell or selection changes. The control fills the Friend fields for the
''' new and previous positions, and a handler can adjust the New…1 and New…2 values, ShowInRect and,
''' when allowed, Cancel.
''' </summary>
Public Class CellChangeEventArgs
    Inherits EventArgs
    Private CKG As RaltaLia
    Sub New(ByVal RaltaLiaA As RaltaLia)
        CKG = RaltaLiaA
    End Sub
#Region "IntensivePropeties"
    ''' <summary>
    ''' Filled directly by the control before raising the event. Of these, only the New…1, New…2 and
    ''' ShowInRect properties can be written back by a handler.
    ''' </summary>
    Friend NewRowA As Integer, NewRow1A As Integer, NewRow2A As Integer
    Friend NewColA As Integer, NewCol1A As Integer, NewCol2A As Integer
    Friend LastRowA As Integer, LastRow1A As Integer, LastRow2A As Integer
    Friend LastColA As Integer, LastCol1A As Integer, LastCol2A As Integer
    Friend ShowInRectA As Boolean
#End Region 'IntensivePropeties
#Region "ExtensionPropeties"
    Friend IsVisibleA As Boolean
    Friend CancelA As Boolean
    Friend CanCancelA As Boolean
    Public ReadOnly Property CanCancel() As Boolean
        Get

            Return CanCancelA
        End Get
    End Property
    ''' <summary>
    ''' Handlers should check CanCancel first. Setting Cancel, even to False, throws when cancelling
    ''' is not allowed for this raise.
    ''' </summary>
    Public Property Cancel() As Boolean
        Get

            Return CancelA
        End Get
        Set(ByVal value As Boolean)

            ' The message is read from the control's resources under Err030.
            If Not CanCancelA Then
                Throw New InvalidOperationException(CKG.ResMan.GetString("Err030"))
            End If
            CancelA = value
        End Set
    End Property
#End Region 'ExtensionPropeties
    Public ReadOnly Property NewRow() As Integer
        Get

            Return NewRowA
        End Get
    End Property
    ''' <summary>
    ''' Handler-writable, unlike NewRow, so the control can read back a changed value after the
    ''' event returns.
    ''' </summary>
    Public Property NewRow1() As Integer
        Get

            Return NewRow1A
        End Get
        Set(ByVal value As Integer)

            NewRow1A = value
        End Set
    End Property
    Public Property NewRow2() As Integer
        Get

            Return NewRow2A
        End Get
        Set(ByVal value As Integer)

            NewRow2A = value
        End Set
    End Property
    Public ReadOnly Property NewCol() As Integer
        Get

            Return NewColA
        End Get
    End Property
    Public Property NewCol1() As Integer
        Get

            Return NewCol1A
        End Get
        Set(ByVal value As Integer)

            NewCol1A = value
        End Set
    End Property
    Public Property NewCol2() As Integer
        Get

            Return NewCol2A
        End Get
        Set(ByVal value As Integer)

            NewCol2A = value
        End Set
    End Property
    ''' <summary>
    ''' The previous position is read-only for handlers.
    ''' </summary>
    Public ReadOnly Property LastRow() As Integer
        Get

            Return LastRowA
        End Get
    End Property
    Public ReadOnly Property LastRow1() As Integer
        Get

            Return LastRow1A
        End Get
    End Property
    Public ReadOnly Property LastRow2() As Integer
        Get

            Return LastRow2A
        End Get
    End Property
    Public ReadOnly Property LastCol() As Integer
        Get

            Return LastColA
        End Get
    End Property
    Public ReadOnly Property LastCol1() As Integer
        Get

            Return LastCol1A
        End Get
    End Property
    Public ReadOnly Property LastCol2() As Integer
        Get

            Return LastCol2A
        End Get
    End Property
    Public Property ShowInRect() As Boolean
        Get

            Return ShowInRectA
        End Get
        Set(ByVal value As Boolean)

            ShowInRectA = value
        End Set
    End Property
    Public ReadOnly Property IsVisible() As Boolean
        Get

            Return IsVisibleA
        End Get
    End Property
#Region "ILLEGAL_USE"
#End Region
End Class
#End Region
#Region "CellEventArgs"
''' <summary>
''' Plain cell-position arguments with no cancel support and no reference to the control. All four
''' values are set through the Friend fields.
''' </summary>
Public Class CellEventArgs
    Inherits EventArgs
    Public Sub New()
    End Sub
#Region "IntensivePropeties"
    Friend NewRowA As Integer
    Friend NewColA As Integer
    Friend LastRowA As Integer
    Friend LastColA As Integer
#End Region 'IntensivePropeties
    Public ReadOnly Property NewRow() As Integer
        Get

            Return NewRowA
        End Get
    End Property
    Public ReadOnly Property NewCol() As Integer
        Get

            Return NewColA
        End Get
    End Property
    Public ReadOnly Property LastRow() As Integer
        Get

            Return LastRowA
        End Get
    End Property
    Public ReadOnly Property LastCol() As Integer
        Get

            Return LastColA
        End Get
    End Property
End Class
#End Region
#Region "ResizeEventArgs"
''' <summary>
''' Passed when a row or column is resized. Row, Col and Split are read-only, and Cancel is guarded
''' by CanCancel.
''' </summary>
Public Class ResizeEventArgs
    Inherits EventArgs
    Private CKG As RaltaLia
    Sub New(ByVal RaltaLiaA As RaltaLia)
        CKG = RaltaLiaA
    End Sub
#Region "IntensivePropeties"
    Friend RowA As Integer
    Friend ColA As Integer
    Friend SplitA As HV
#End Region 'IntensivePropeties
#Region "ExtensionPropeties"
    Friend CancelA As Boolean
    Friend CanCancelA As Boolean
#End Region 'ExtensionPropeties
    Public ReadOnly Property Row() As Integer
        Get

            Return RowA
        End Get
    End Property
    Public ReadOnly Property Col() As Integer
        Get

            Return ColA
        End Get
    End Property
    Public ReadOnly Property Split() As HV
        Get

            Return SplitA
        End Get
    End Property
    Public ReadOnly Property CanCancel() As Boolean
        Get

            Return CanCancelA
        End Get
    End Property
    ''' <summary>
    ''' Throws with the Err031 resource message when the control raised the event without allowing
    ''' cancel.
    ''' </summary>
    Public Property Cancel() As Boolean
        Get

            Return CancelA
        End Get
        Set(ByVal value As Boolean)

            If Not CanCancelA Then
                Throw New InvalidOperationException(CKG.ResMan.GetString("Err031"))
            End If
            CancelA = value
        End Set
    End Property
#Region "ILLEGAL_USE"
#End Region
End Class
#End Region
#Region "ExitEditableEventArgs"
''' <summary>
''' Passed when editing ends. It carries the old and new text; a handler may rewrite NewValue or
''' change Update, but cannot change OldValue.
''' </summary>
Public Class ExitEditableEventArgs
    Inherits EventArgs
    Private CKG As RaltaLia
    Sub New(ByVal RaltaLiaA As RaltaLia)
        CKG = RaltaLiaA
    End Sub
#Region "IntensivePropeties"
    Friend RowA As Integer
    Friend ColA As Integer
    Friend CellTypeA As CellTypes
    Friend UpdateA As Boolean
    Friend NewValueA As String
    Friend OldValueA As String
#End Region 'IntensivePropeties
    Public ReadOnly Property OldValue() As String
        Get

            Return OldValueA
        End Get
    End Property 'oldValue
    ''' <summary>
    ''' Writable so a handler can replace the text that was entered.
    ''' </summary>
    Public Property NewValue() As String
        Get

            Return NewValueA
        End Get
        Set(ByVal value As String)

            NewValueA = value
        End Set
    End Property 'NewValue
    Public ReadOnly Property CellType() As CellTypes
        Get

            Return CellTypeA
        End Get
    End Property
    Public ReadOnly Property Row() As Integer
        Get

            Return RowA
        End Get
    End Property
    Public ReadOnly Property Col() As Integer
        Get

            Return ColA
        End Get
    End Property
    ''' <summary>
    ''' A flag the handler can change. The control sets its starting value through UpdateA.
    ''' </summary>
    Public Property Update() As Boolean
        Get

            Return UpdateA
        End Get
        Set(ByVal value As Boolean)

            UpdateA = value
        End Set
    End Property
#Region "ILLEGAL_USE"
#End Region
End Class
#End Region
#Region "EnterEditableEventArgs"
''' <summary>
''' Passed before a cell enters edit mode. Unlike the CanCancel-guarded classes, Cancel here can
''' always be set.
''' </summary>
Public Class EnterEditableEventArgs
    Inherits EventArgs
    Private CKG As RaltaLia
    Sub New(ByVal RaltaLiaA As RaltaLia)
        CKG = RaltaLiaA
    End Sub
#Region "IntensivePropeties"
    Friend RowA As Integer
    Friend ColA As Integer
    Friend CellTypeA As CellTypes
    Friend CancelA As Boolean
#End Region 'IntensivePropeties
    Public ReadOnly Property CellType() As CellTypes
        Get

            Return CellTypeA
        End Get
    End Property
    Public ReadOnly Property Row() As Integer
        Get

            Return RowA
        End Get
    End Property
    Public ReadOnly Property Col() As Integer
        Get

            Return ColA
        End Get
    End Property
    Public Property Cancel() As Boolean
        Get

            Return CancelA
        End Get
        Set(ByVal value As Boolean)

            CancelA = value
        End Set
    End Property
#Region "ILLEGAL_USE"
#End Region
End Class
#End Region
#Region "ExitCommentEditableEventArgs"
''' <summary>
''' Comment-editing counterpart of ExitEditableEventArgs, without a cell type or update flag.
''' </summary>
Public Class ExitCommentEditableEventArgs
    Inherits EventArgs
    Private CKG As RaltaLia
    Sub New(ByVal RaltaLiaA As RaltaLia)
        CKG = RaltaLiaA
    End Sub
#Region "IntensivePropeties"
    Friend RowA As Integer
    Friend ColA As Integer
    Friend NewValueA As String
    Friend OldValueA As String
#End Region 'IntensivePropeties
    Public ReadOnly Property OldValue() As String
        Get

            Return OldValueA
        End Get
    End Property
    Public Property NewValue() As String
        Get

            Return NewValueA
        End Get
        Set(ByVal value As String)

            NewValueA = value
        End Set
    End Property
    Public ReadOnly Property Row() As Integer
        Get

            Return RowA
        End Get
    End Property
    Public ReadOnly Property Col() As Integer
        Get

            Return ColA
        End Get
    End Property
#Region "ILLEGAL_USE"
#End Region
End Class
#End Region
#Region "EnterCommentEditableEventArgs"
''' <summary>
''' Passed before a comment is edited. Cancel is freely settable with no CanCancel check.
''' </summary>
Public Class EnterCommentEditableEventArgs
    Inherits EventArgs
    Private CKG As RaltaLia
    Sub New(ByVal RaltaLiaA As RaltaLia)
        CKG = RaltaLiaA
    End Sub
#Region "IntensivePropeties"
    Friend RowA As Integer
    Friend ColA As Integer
    Friend CancelA As Boolean
#End Region 'IntensivePropeties
    Public ReadOnly Property Row() As Integer
        Get

            Return RowA
        End Get
    End Property
    Public ReadOnly Property Col() As Integer
        Get

            Return ColA
        End Get
    End Property
    Public Property Cancel() As Boolean
        Get

            Return CancelA
        End Get
        Set(ByVal value As Boolean)

            CancelA = value
        End Set
    End Property
#Region "ILLEGAL_USE"
#End Region
End Class
#End Region
#Region "SortEventArgs"
''' <summary>
''' Describes a sort of up to three keys, each with an order and a sort type, plus an HV value.
''' Every key setting is writable by handlers.
''' </summary>
Public Class SortEventArgs
    Inherits EventArgs
    Private CKG As RaltaLia
    Sub New(ByVal RaltaLiaA As RaltaLia)
        CKG = RaltaLiaA
    End Sub
#Region "IntensivePropeties"
    Friend CancelA As Boolean
    Friend CanCancelA As Boolean
#End Region 'IntensivePropeties
#Region "ExtensionPropeties"
    Public ReadOnly Property CanCancel() As Boolean
        Get

            Return CanCancelA
        End Get
    End Property
    Public Property Cancel() As Boolean
        Get

            Return CancelA
        End Get
        Set(ByVal value As Boolean)

            ' Uses the same Err031 resource message as ResizeEventArgs when cancelling is not
            ' allowed.
            If Not CanCancelA Then
                Throw New InvalidOperationException(CKG.ResMan.GetString("Err031"))
            End If
            CancelA = value
        End Set
    End Property
#End Region 'ExtensionPropeties
    ''' <summary>
    ''' Three parallel key settings: keyN, keyNorder and keyNsorttype describe the same key
    ''' together.
    ''' </summary>
    Private key1A, key2A, key3A As Integer
    Private key1orderA, key2orderA, key3orderA As SortOrder
    Private key1sorttypeA, key2sorttypeA, key3sorttypeA As SortType
    Private HVA As HV
    Public Property key1() As Integer
        Get
            Return key1A
        End Get
        Set(ByVal value As Integer)

            key1A = value
        End Set
    End Property
    Public Property key2() As Integer
        Get

            Return key2A
        End Get
        Set(ByVal value As Integer)

            key2A = value
        End Set
    End Property
    Public Property key3() As Integer
        Get

            Return key3A
        End Get
        Set(ByVal value As Integer)

            key3A = value
        End Set
    End Property
    Public Property key1order() As SortOrder
        Get

            Return key1orderA
        End Get
        Set(ByVal value As SortOrder)

            key1orderA = value
        End Set
    End Property
    Public Property key2order() As SortOrder
        Get

            Return key2orderA
        End Get
        Set(ByVal value As SortOrder)

            key2orderA = value
        End Set
    End Property
    Public Property key3order() As SortOrder
        Get

            Return key3orderA
        End Get
        Set(ByVal value As SortOrder)

            key3orderA = value
        End Set
    End Property
    Public Property key1sorttype() As SortType
        Get

            Return key1sorttypeA
        End Get
        Set(ByVal value As SortType)

            key1sorttypeA = value
        End Set
    End Property
    Public Property key2sorttype() As SortType
        Get

            Return key2sorttypeA
        End Get
        Set(ByVal value As SortType)

            key2sorttypeA = value
        End Set
    End Property
    Public Property key3sorttype() As SortType
        Get

            Return key3sorttypeA
        End Get
        Set(ByVal value As SortType)

            key3sorttypeA = value
        End Set
    End Property
    Public Property HV() As HV
        Get

            Return HVA
        End Get
        Set(ByVal value As HV)

            HVA = value
        End Set
    End Property
#Region "ILLEGAL_USE"
#End Region
End Class
#End Region
#Region "ContextMenuStripClickEventArgs"
''' <summary>
''' Passed when a context-menu item is clicked. It gives the item's Name and Text and the cell area
''' the menu applies to, and Cancel is guarded by CanCancel.
''' </summary>
Public Class ContextMenuStripClickEventArgs
    Inherits EventArgs
    Private CKG As RaltaLia
    Sub New(ByVal RaltaLiaA As RaltaLia)
        CKG = RaltaLiaA
    End Sub
#Region "IntensivePropeties"
    ''' <summary>
    ''' Set by the control before raising the event. The Row1 to Col2 properties read it on every
    ''' call.
    ''' </summary>
    Friend CellArea As Infrastructure.CellArea
    Friend Name As String
    Friend Text As String
#End Region 'IntensivePropeties
#Region "ExtensionPropeties"
    Friend CancelA As Boolean
    Friend CanCancelA As Boolean
    Public ReadOnly Property CanCancel() As Boolean
        Get

            Return CanCancelA
        End Get
    End Property
    Public Property Cancel() As Boolean
        Get

            Return CancelA
        End Get
        Set(ByVal value As Boolean)

            If Not CanCancelA Then
                Throw New InvalidOperationException(CKG.ResMan.GetString("Err031"))
            End If
            CancelA = value
        End Set
    End Property
#End Region 'ExtensionPropeties
    ''' <summary>
    ''' Reads through CellArea, so the bounds always match whatever area the control assigned.
    ''' </summary>
    Public ReadOnly Property Row1() As Integer
        Get

            Return CellArea.Row1
        End Get
    End Property
    Public ReadOnly Property Row2() As Integer
        Get

            Return CellArea.Row2
        End Get
    End Property
    Public ReadOnly Property Col1() As Integer
        Get

            Return CellArea.Col1
        End Get
    End Property
    Public ReadOnly Property Col2() As Integer
        Get

            Return CellArea.Col2
        End Get
    End Property
#Region "ILLEGAL_USE"
#End Region
End Class
#End Region
#Region "CellMouseEventArgs"
''' <summary>
''' Standard mouse arguments extended with the grid row and column under the pointer.
''' </summary>
Public Class CellMouseEventArgs
    Inherits MouseEventArgs
    Private RowA As Integer
    Private ColA As Integer
    Public ReadOnly Property Row() As Integer
        Get

            Return RowA
        End Get
    End Property
    Public ReadOnly Property Col() As Integer
        Get

            Return ColA
        End Get
    End Property
    Public Sub New( _
        ByVal button As MouseButtons, _
        ByVal clicks As Integer, _
        ByVal x As Integer, _
        ByVal y As Integer, _
        ByVal delta As Integer, _
        ByVal Row As Integer, _
        ByVal Col As Integer)

        ' Button, clicks, position and wheel delta go to MouseEventArgs unchanged. Only Row and
        ' Col are stored here.
        MyBase.New(button, clicks, x, y, delta)
        RowA = Row
        ColA = Col
    End Sub
End Class
#End Region
#Region "CellsEventArgs"
''' <summary>
''' Immutable cell rectangle given by two corner positions, all four fixed at construction.
''' </summary>
Public Class CellsEventArgs
    Inherits EventArgs
    Private Row1A As Integer
    Private Col1A As Integer
    Private Row2A As Integer
    Private Col2A As Integer
    Public ReadOnly Property Row1() As Integer
        Get

            Return Row1A
        End Get
    End Property
    Public ReadOnly Property Col1() As Integer
        Get

            Return Col1A
        End Get
    End Property
    Public ReadOnly Property Row2() As Integer
        Get

            Return Row2A
        End Get
    End Property
    Public ReadOnly Property Col2() As Integer
        Get

            Return Col2A
        End Get
    End Property

    Public Sub New( _
        ByVal Row1 As Integer, _
        ByVal Col1 As Integer, _
        ByVal Row2 As Integer, _
        ByVal Col2 As Integer)
        Row1A = Row1
        Col1A = Col1
        Row2A = Row2
        Col2A = Col2
    End Sub
End Class
#End Region
Namespace Infrastructure
#Region "ExecuteAddIn"
    ''' <summary>
    ''' Passes a Graphics surface to the add-in objects held by the control's drawing component, one
    ''' at the start of a draw and one at the end. Each add-in receives the control and the surface.
    ''' </summary>
    Friend Class ExecuteAddIn

        Private CKG As RaltaLia

        ''' <summary>
        ''' Calls the end-of-draw add-in with the control and the Graphics currently being drawn on.
        ''' </summary>
        Friend Sub AddInForEndOfDraw(ByVal GraphicsA As Graphics)
            CKG.DrawingA.AddInForEndOfDrawA.Draw(CKG, GraphicsA)
        End Sub
        ''' <summary>
        ''' Calls the first-of-draw add-in the same way, before the grid's own drawing.
        ''' </summary>
        Friend Sub AddInForFirstOfDraw(ByVal GraphicsA As Graphics)
            CKG.DrawingA.AddInForFirstOfDrawA.Draw(CKG, GraphicsA)
        End Sub
        Friend Sub New(ByVal RaltaLiaA As RaltaLia)
            CKG = RaltaLiaA
        End Sub
    End Class
#End Region 'ExecuteAddIn
End Namespace
