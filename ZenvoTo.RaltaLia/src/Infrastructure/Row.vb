' Row and Col let callers read and change the settings of a range of grid rows or columns held by
' a RaltaLia instance. Each object carries an inclusive index range (Row1..Row2 or Col1..Col2)
' that Friend code sets before use. Getters read the stored setting for the first index only.
' Setters write the same value to each index in the range through the matching dictionary on the
' owner, passing -1 for the other axis together with CellKind.Row or CellKind.Column. Add and
' Remove forward structural changes to the owner's KsgOperationA, and the frame and text style
' properties return new style objects that carry the current range.
Imports System.Windows.Forms

Namespace Infrastructure
    ''' <summary>
    ''' Wraps a range of rows of one RaltaLia grid. It stores only the owner and the range, so reads
    ''' and writes go straight to the owner's per-row dictionaries and nothing is cached here.
    ''' </summary>
    Public Class Row
        ''' <summary>
        ''' Owner whose dictionaries, resources and operations every member uses; it is assigned
        ''' only by the constructor.
        ''' </summary>
        Private CKG As RaltaLia
        ''' <summary>
        ''' Inclusive row range. For example, Row1 = 2 and Row2 = 4 makes each setter write rows 2,
        ''' 3 and 4. If Row1 &gt; Row2, the For loops run zero times, so setters change nothing
        ''' while getters still read Row1.
        ''' </summary>
        Friend Row1, Row2 As Integer
        ''' <summary>
        ''' Loop counter for the setters that write For LoopR = without As Integer. Setters that
        ''' write For LoopR As Integer declare a local that hides this field.
        ''' </summary>
        Private LoopR As Integer

        ' The following procedures are invoked by other modules, and are not declared as Friend.
        Public Sub Add(ByVal count As Integer)
            ' Insertion needs a single-row range. Row1 = Row2 = 5 passes. Row1 = 5 with Row2 = 6
            ' throws ArgumentException with the resource message Err013.
            If Row1 <> Row2 Then
                Throw New ArgumentException(CKG.ResMan.GetString("Err013"))
            End If
            ' Inserts relative to Row1, and count is passed on unchanged. How many rows are
            ' created and where they go is decided by KsgOperationA.Add.
            CKG.KsgOperationA.Add(Row1, count, CellKind.Row)
        End Sub

        Public Sub Remove()
            ' Removes the whole Row1..Row2 range in one call, with no single-row check unlike Add.
            CKG.KsgOperationA.Remove(Row1, Row2, CellKind.Row)
        End Sub

        Public Property MultiLine() As Boolean
            Get
                ' Reads only Row1. The -1 column marks a row-wide entry rather than a single cell.
                ' If rows in the range hold different values, the result reflects the first row
                ' alone.
                Return CKG.DicMultiLine.GetValue(Row1, -1, CellKind.Row)
            End Get
            Set(ByVal Value As Boolean)
                ' Writes the same value to each row from Row1 through Row2 inclusive, one Edit
                ' call per row.
                For LoopR As Integer = Row1 To Row2
                    CKG.DicMultiLine.Edit(LoopR, -1, CellKind.Row, Value)
                Next
            End Set
        End Property

        Public Property ImeMode() As ImeMode
            Get
                Return CKG.DicImeMode.GetValue(Row1, -1, CellKind.Row)
            End Get
            Set(ByVal Value As ImeMode)
                For LoopR As Integer = Row1 To Row2
                    CKG.DicImeMode.Edit(LoopR, -1, CellKind.Row, Value)
                Next
            End Set
        End Property

        Public Property CanFocus() As Boolean
            Get
                Return CKG.DicCanFocus.GetValue(Row1, -1, CellKind.Row)
            End Get
            Set(ByVal Value As Boolean)
                For LoopR As Integer = Row1 To Row2
                    CKG.DicCanFocus.Edit(LoopR, -1, CellKind.Row, Value)
                Next
            End Set
        End Property

        Public Property Editable() As Boolean
            Get
                Return CKG.DicEditable.GetValue(Row1, -1, CellKind.Row)
            End Get
            Set(ByVal Value As Boolean)
                For LoopR As Integer = Row1 To Row2
                    CKG.DicEditable.Edit(LoopR, -1, CellKind.Row, Value)
                Next
            End Set
        End Property

        Public Property IconSize() As IconSizes
            Get
                Return CKG.DicIconSize.GetValue(Row1, -1, CellKind.Row)
            End Get
            Set(ByVal Value As IconSizes)
                For LoopR As Integer = Row1 To Row2
                    CKG.DicIconSize.Edit(LoopR, -1, CellKind.Row, Value)
                Next
            End Set
        End Property

        Public Property ComboItem() As String()
            Get
                ' Returns whatever array DicComboItem holds for Row1. Callers receive that array
                ' object, not a fresh list built here.
                Return CKG.DicComboItem.GetValue(Row1, -1, CellKind.Row)
            End Get
            Set(ByVal Value As String())
                For LoopR As Integer = Row1 To Row2
                    ' The same array object is handed to Edit for each row in the range.
                    CKG.DicComboItem.Edit(LoopR, -1, CellKind.Row, Value)
                Next
            End Set
        End Property

        Public Property CellType() As CellTypes
            Get
                Return CKG.DicCellType.GetValue(Row1, -1, CellKind.Row)
            End Get
            Set(ByVal Value As CellTypes)
                For LoopR = Row1 To Row2
                    CKG.DicCellType.Edit(LoopR, -1, CellKind.Row, Value)
                Next
            End Set
        End Property

        Public Property WallPaper() As System.Drawing.Image
            Get
                Return CKG.DicWallPaper.GetValue(Row1, -1, CellKind.Row)
            End Get
            Set(ByVal Value As System.Drawing.Image)
                For LoopR = Row1 To Row2
                    CKG.DicWallPaper.Edit(LoopR, -1, CellKind.Row, Value)
                Next
            End Set
        End Property

        Public Property WallPaperPosition() As WallPaperPositions
            Get
                Return CKG.DicWallPaperMethod.GetValue(Row1, -1, CellKind.Row)
            End Get
            Set(ByVal Value As WallPaperPositions)
                For LoopR As Integer = Row1 To Row2
                    CKG.DicWallPaperMethod.Edit(LoopR, -1, CellKind.Row, Value)
                Next
            End Set
        End Property

        Public Property BackColorGradient() As BackColorGradient
            Get
                Return CKG.DicBackColorGradient.GetValue(Row1, -1, CellKind.Row)
            End Get
            Set(ByVal Value As BackColorGradient)
                For LoopR = Row1 To Row2
                    CKG.DicBackColorGradient.Edit(LoopR, -1, CellKind.Row, Value)
                Next
            End Set
        End Property

        Public Property Appearance() As CellFrameAppearance
            Get
                Return CKG.DicAppearance.GetValue(Row1, -1, CellKind.Row)
            End Get
            Set(ByVal Value As CellFrameAppearance)
                For LoopR = Row1 To Row2
                    CKG.DicAppearance.Edit(LoopR, -1, CellKind.Row, Value)
                Next
            End Set
        End Property

        Public Property Resizing() As Boolean
            Get
                ' Maps the stored ResizingMethods to a Boolean for rows: Both or Rows gives True,
                ' and any other value, such as None or Columns, gives False.
                Select Case CKG.DicResizing.GetValue(Row1, -1, CellKind.Row)
                    Case ResizingMethods.Both, ResizingMethods.Rows
                        Return True
                    Case Else
                        Return False
                End Select
            End Get
            Set(ByVal Value As Boolean)
                ' True stores Rows, not Both, so a row that held Both loses any column resizing
                ' setting. False stores None for each row in the range.
                If Value Then
                    For LoopR = Row1 To Row2
                        CKG.DicResizing.Edit(LoopR, -1, CellKind.Row, ResizingMethods.Rows)
                    Next
                Else
                    For LoopR = Row1 To Row2
                        CKG.DicResizing.Edit(LoopR, -1, CellKind.Row, ResizingMethods.None)
                    Next
                End If
            End Set
        End Property

        Public Property Visible() As Boolean
            Get
                Return CKG.DicVisible.GetValue(Row1, -1, CellKind.Row)
            End Get
            Set(ByVal Value As Boolean)
                For LoopR = Row1 To Row2
                    CKG.DicVisible.Edit(LoopR, -1, CellKind.Row, Value)
                Next
                ' After the rows change, flags the vertical scroll data as updated so scroll
                ' computations can account for rows shown or hidden. Height changes do not raise
                ' this flag.
                CKG.DrawingA.ScrollIndexA.UpdatedVScrollData = True
            End Set
        End Property

        Public Property Height() As Integer
            Get
                Return CKG.DicHeight.GetValue(Row1, -1, CellKind.Row)
            End Get
            Set(ByVal Value As Integer)
                ' Negative heights are clamped before storing. For example, -5 is written as 0 for
                ' each row in the range.
                If Value < 0 Then Value = 0
                For LoopR = Row1 To Row2
                    CKG.DicHeight.Edit(LoopR, -1, CellKind.Row, Value)
                Next
            End Set
        End Property

        Public Property BackColor() As System.Drawing.Color
            Get
                Return CKG.DicBackColor.GetValue(Row1, -1, CellKind.Row)
            End Get
            Set(ByVal Value As System.Drawing.Color)
                For LoopR = Row1 To Row2
                    CKG.DicBackColor.Edit(LoopR, -1, CellKind.Row, Value)
                Next
            End Set
        End Property

        Public Property ForeColor() As System.Drawing.Color
            Get
                Return CKG.DicForeColor.GetValue(Row1, -1, CellKind.Row)
            End Get
            Set(ByVal Value As System.Drawing.Color)
                For LoopR = Row1 To Row2
                    CKG.DicForeColor.Edit(LoopR, -1, CellKind.Row, Value)
                Next
            End Set
        End Property

        Public ReadOnly Property TopFrameStyle() As CellFrameStyle
            Get
                ' Builds a new CellFrameStyle on each access, copying the current Row1 and Row2.
                ' Changing this Row's range afterwards does not move an object already returned.
                ' Col1 = Col2 = -1 marks the style as row-wide.
                Dim CFS As New CellFrameStyle(CKG)
                CFS.CellTypeA = CellKind.Row : CFS.PositionA = Position.Top
                CFS.Row1 = Row1 : CFS.Row2 = Row2
                CFS.Col1 = -1 : CFS.Col2 = -1
                Return CFS
            End Get
        End Property

        Public ReadOnly Property BottomFrameStyle() As CellFrameStyle
            Get
                Dim CFS As New CellFrameStyle(CKG)
                CFS.CellTypeA = CellKind.Row : CFS.PositionA = Position.Bottom
                CFS.Row1 = Row1 : CFS.Row2 = Row2
                CFS.Col1 = -1 : CFS.Col2 = -1
                Return CFS
            End Get
        End Property

        Public ReadOnly Property LeftFrameStyle() As CellFrameStyle
            Get
                Dim CFS As New CellFrameStyle(CKG)
                CFS.CellTypeA = CellKind.Row : CFS.PositionA = Position.Left
                CFS.Row1 = Row1 : CFS.Row2 = Row2
                CFS.Col1 = -1 : CFS.Col2 = -1
                Return CFS
            End Get
        End Property

        Public ReadOnly Property RightFrameStyle() As CellFrameStyle
            Get
                Dim CFS As New CellFrameStyle(CKG)
                CFS.CellTypeA = CellKind.Row : CFS.PositionA = Position.Right
                CFS.Row1 = Row1 : CFS.Row2 = Row2
                CFS.Col1 = -1 : CFS.Col2 = -1
                Return CFS
            End Get
        End Property

        Public ReadOnly Property AllFrameStyle() As CellFrameStyle
            Get
                Dim CFS As New CellFrameStyle(CKG)
                CFS.CellTypeA = CellKind.Row : CFS.PositionA = Position.All
                CFS.Row1 = Row1 : CFS.Row2 = Row2
                CFS.Col1 = -1 : CFS.Col2 = -1
                Return CFS
            End Get
        End Property

        Public ReadOnly Property TextStyle() As TextStyle
            Get
                ' Same pattern as the frame styles. The returned TextStyle carries the row range
                ' at the time of the call, with columns set to -1.
                Dim T As New TextStyle(CKG)
                T.CellTypeA = CellKind.Row
                T.Row1 = Row1 : T.Row2 = Row2
                T.Col1 = -1 : T.Col2 = -1
                Return T
            End Get
        End Property

        ''' <summary>
        ''' Only stores the owner. Row1 and Row2 stay at their Integer default of 0, so a new Row
        ''' targets row 0 until Friend code sets the range.
        ''' </summary>
        Public Sub New(ByVal RaltaLiaA As RaltaLia)
            CKG = RaltaLiaA
        End Sub
    End Class

    ''' <summary>
    ''' Mirror of Row on the column axis. It passes -1 as the row index with CellKind.Column, stores
    ''' Width instead of Height, flags horizontal scroll data when Visible changes, and names its
    ''' top frame property FrameTopStyle.
    ''' </summary>
    Public Class Col
        Private CKG As RaltaLia
        ''' <summary>
        ''' Inclusive column range. Col1 = 1 and Col2 = 3 makes setters write columns 1, 2 and 3,
        ''' and Col1 &gt; Col2 makes setters do nothing.
        ''' </summary>
        Friend Col1, Col2 As Integer
        ''' <summary>
        ''' Counter for the setters whose For loops omit As Integer. The others declare a local of
        ''' the same name that hides it.
        ''' </summary>
        Private LoopC As Integer

        ' The following procedures are invoked by other modules, and are not declared as Friend.
        Public Sub Add(ByVal count As Integer)
            ' Insertion needs a single-column range. Otherwise ArgumentException is thrown with
            ' the Err013 resource message.
            If Col1 <> Col2 Then
                Throw New ArgumentException(CKG.ResMan.GetString("Err013"))
            End If
            ' Inserts relative to Col1, with count forwarded unchanged to KsgOperationA.Add.
            CKG.KsgOperationA.Add(Col1, count, CellKind.Column)
        End Sub

        Public Sub Remove()
            ' Removes Col1 through Col2 in a single call, without the single-column check Add
            ' performs.
            CKG.KsgOperationA.Remove(Col1, Col2, CellKind.Column)
        End Sub

        Public Property MultiLine() As Boolean
            Get
                ' Reads only Col1 with row -1, the column-wide entry. Other columns in the range
                ' are not consulted.
                Return CKG.DicMultiLine.GetValue(-1, Col1, CellKind.Column)
            End Get
            Set(ByVal Value As Boolean)
                ' One Edit per column in Col1..Col2, each given the same value.
                For LoopC As Integer = Col1 To Col2
                    CKG.DicMultiLine.Edit(-1, LoopC, CellKind.Column, Value)
                Next
            End Set
        End Property

        Public Property ImeMode() As ImeMode
            Get
                Return CKG.DicImeMode.GetValue(-1, Col1, CellKind.Column)
            End Get
            Set(ByVal Value As ImeMode)
                For LoopC As Integer = Col1 To Col2
                    CKG.DicImeMode.Edit(-1, LoopC, CellKind.Column, Value)
                Next
            End Set
        End Property

        Public Property CanFocus() As Boolean
            Get
                Return CKG.DicCanFocus.GetValue(-1, Col1, CellKind.Column)
            End Get
            Set(ByVal Value As Boolean)
                For LoopC As Integer = Col1 To Col2
                    CKG.DicCanFocus.Edit(-1, LoopC, CellKind.Column, Value)
                Next
            End Set
        End Property

        Public Property Editable() As Boolean
            Get
                Return CKG.DicEditable.GetValue(-1, Col1, CellKind.Column)
            End Get
            Set(ByVal Value As Boolean)
                For LoopC As Integer = Col1 To Col2
                    CKG.DicEditable.Edit(-1, LoopC, CellKind.Column, Value)
                Next
            End Set
        End Property

        Public Property IconSize() As IconSizes
            Get
                Return CKG.DicIconSize.GetValue(-1, Col1, CellKind.Column)
            End Get
            Set(ByVal Value As IconSizes)
                For LoopC As Integer = Col1 To Col2
                    CKG.DicIconSize.Edit(-1, LoopC, CellKind.Column, Value)
                Next
            End Set
        End Property

        Public Property ComboItem() As String()
            Get
                ' Hands back the array stored for Col1 as it is.
                Return CKG.DicComboItem.GetValue(-1, Col1, CellKind.Column)
            End Get
            Set(ByVal Value As String())
                For LoopC As Integer = Col1 To Col2
                    ' Each column in the range is given the same array object.
                    CKG.DicComboItem.Edit(-1, LoopC, CellKind.Column, Value)
                Next
            End Set
        End Property

        Public Property CellType() As CellTypes
            Get
                Return CKG.DicCellType.GetValue(-1, Col1, CellKind.Column)
            End Get
            Set(ByVal Value As CellTypes)
                For LoopC = Col1 To Col2
                    CKG.DicCellType.Edit(-1, LoopC, CellKind.Column, Value)
                Next
            End Set
        End Property

        Public Property WallPaper() As System.Drawing.Image
            Get
                Return CKG.DicWallPaper.GetValue(-1, Col1, CellKind.Column)
            End Get
            Set(ByVal Value As System.Drawing.Image)
                For LoopC = Col1 To Col2
                    CKG.DicWallPaper.Edit(-1, LoopC, CellKind.Column, Value)
                Next
            End Set
        End Property

        Public Property WallPaperPosition() As WallPaperPositions
            Get
                Return CKG.DicWallPaperMethod.GetValue(-1, Col1, CellKind.Column)
            End Get
            Set(ByVal Value As WallPaperPositions)
                For LoopC As Integer = Col1 To Col2
                    CKG.DicWallPaperMethod.Edit(-1, LoopC, CellKind.Column, Value)
                Next
            End Set
        End Property

        Public Property BackColorGradient() As BackColorGradient
            Get
                Return CKG.DicBackColorGradient.GetValue(-1, Col1, CellKind.Column)
            End Get
            Set(ByVal Value As BackColorGradient)
                For LoopC = Col1 To Col2
                    CKG.DicBackColorGradient.Edit(-1, LoopC, CellKind.Column, Value)
                Next
            End Set
        End Property

        Public Property Appearance() As CellFrameAppearance
            Get
                Return CKG.DicAppearance.GetValue(-1, Col1, CellKind.Column)
            End Get
            Set(ByVal Value As CellFrameAppearance)
                For LoopC = Col1 To Col2
                    CKG.DicAppearance.Edit(-1, LoopC, CellKind.Column, Value)
                Next
            End Set
        End Property

        Public Property Resizing() As Boolean
            Get
                ' Column resizing is True for Both or Columns and False for anything else,
                ' including Rows.
                Select Case CKG.DicResizing.GetValue(-1, Col1, CellKind.Column)
                    Case ResizingMethods.Both, ResizingMethods.Columns
                        Return True
                    Case Else
                        Return False
                End Select
            End Get
            Set(ByVal Value As Boolean)
                ' True stores Columns, so a column that held Both ends up with Columns. False
                ' stores None for each column in the range.
                If Value Then
                    For LoopC = Col1 To Col2
                        CKG.DicResizing.Edit(-1, LoopC, CellKind.Column, ResizingMethods.Columns)
                    Next
                Else
                    For LoopC = Col1 To Col2
                        CKG.DicResizing.Edit(-1, LoopC, CellKind.Column, ResizingMethods.None)
                    Next
                End If
            End Set
        End Property

        Public Property Visible() As Boolean
            Get
                Return CKG.DicVisible.GetValue(-1, Col1, CellKind.Column)
            End Get
            Set(ByVal Value As Boolean)
                For LoopC = Col1 To Col2
                    CKG.DicVisible.Edit(-1, LoopC, CellKind.Column, Value)
                Next
                ' Marks the horizontal scroll data as updated after visibility changes. Width
                ' changes do not set this flag.
                CKG.DrawingA.ScrollIndexA.UpdatedHScrollData = True
            End Set
        End Property

        Public Property Width() As Integer
            Get
                Return CKG.DicWidth.GetValue(-1, Col1, CellKind.Column)
            End Get
            Set(ByVal Value As Integer)
                ' Negative widths are stored as 0. For example, -12 becomes 0 for each column.
                If Value < 0 Then Value = 0
                For LoopC = Col1 To Col2
                    CKG.DicWidth.Edit(-1, LoopC, CellKind.Column, Value)
                Next
            End Set
        End Property

        Public Property BackColor() As System.Drawing.Color
            Get
                Return CKG.DicBackColor.GetValue(-1, Col1, CellKind.Column)
            End Get
            Set(ByVal Value As System.Drawing.Color)
                For LoopC = Col1 To Col2
                    CKG.DicBackColor.Edit(-1, LoopC, CellKind.Column, Value)
                Next
            End Set
        End Property

        Public Property ForeColor() As System.Drawing.Color
            Get
                Return CKG.DicForeColor.GetValue(-1, Col1, CellKind.Column)
            End Get
            Set(ByVal Value As System.Drawing.Color)
                For LoopC = Col1 To Col2
                    CKG.DicForeColor.Edit(-1, LoopC, CellKind.Column, Value)
                Next
            End Set
        End Property

        Public ReadOnly Property FrameTopStyle() As CellFrameStyle
            Get
                ' New object on each access holding the current Col1..Col2 with rows set to -1.
                ' Later changes to this Col's range do not reach it.
                Dim CFS As New CellFrameStyle(CKG)
                CFS.CellTypeA = CellKind.Column : CFS.PositionA = Position.Top
                CFS.Row1 = -1 : CFS.Row2 = -1
                CFS.Col1 = Col1 : CFS.Col2 = Col2
                Return CFS
            End Get
        End Property

        Public ReadOnly Property BottomFrameStyle() As CellFrameStyle
            Get
                Dim CFS As New CellFrameStyle(CKG)
                CFS.CellTypeA = CellKind.Column : CFS.PositionA = Position.Bottom
                CFS.Row1 = -1 : CFS.Row2 = -1
                CFS.Col1 = Col1 : CFS.Col2 = Col2
                Return CFS
            End Get
        End Property

        Public ReadOnly Property LeftFrameStyle() As CellFrameStyle
            Get
                Dim CFS As New CellFrameStyle(CKG)
                CFS.CellTypeA = CellKind.Column : CFS.PositionA = Position.Left
                CFS.Row1 = -1 : CFS.Row2 = -1
                CFS.Col1 = Col1 : CFS.Col2 = Col2
                Return CFS
            End Get
        End Property

        Public ReadOnly Property RightFrameStyle() As CellFrameStyle
            Get
                Dim CFS As New CellFrameStyle(CKG)
                CFS.CellTypeA = CellKind.Column : CFS.PositionA = Position.Right
                CFS.Row1 = -1 : CFS.Row2 = -1
                CFS.Col1 = Col1 : CFS.Col2 = Col2
                Return CFS
            End Get
        End Property

        Public ReadOnly Property AllFrameStyle() As CellFrameStyle
            Get
                Dim CFS As New CellFrameStyle(CKG)
                CFS.CellTypeA = CellKind.Column : CFS.PositionA = Position.All
                CFS.Row1 = -1 : CFS.Row2 = -1
                CFS.Col1 = Col1 : CFS.Col2 = Col2
                Return CFS
            End Get
        End Property

        Public ReadOnly Property TextStyle() As TextStyle
            Get
                ' Returns a fresh TextStyle bound to the current column range, with rows -1
                ' marking it column-wide.
                Dim T As New TextStyle(CKG)
                T.CellTypeA = CellKind.Column
                T.Row1 = -1 : T.Row2 = -1
                T.Col1 = Col1 : T.Col2 = Col2
                Return T
            End Get
        End Property

        ''' <summary>
        ''' Stores the owner only. Col1 and Col2 start at 0 until Friend code assigns the range.
        ''' </summary>
        Public Sub New(ByVal RaltaLiaA As RaltaLia)
            CKG = RaltaLiaA
        End Sub
    End Class
End Namespace
