' Exposes the grid-wide default cell settings of one RaltaLia instance as typed properties. It
' holds no values itself: every getter and setter goes straight to the matching store on the
' shared RaltaLia under the key row -1, column -1, CellKind.DefaultCell, so a change made here is
' seen by any other code reading that key. Enum-typed settings are kept in their stores as Integer
' and cast back on read. The frame and text style properties return helper objects aimed at the
' same default key rather than values.
Namespace Infrastructure

Public Class DefaultCell

    ''' <summary>
    ''' The RaltaLia whose stores back every property; it is set only by the constructor, and every
    ''' accessor dereferences it, so an instance built with Nothing throws on first use.
    ''' </summary>
    Private CKG As RaltaLia

#Region "Public"

#Region "ｾﾙ"

    ''' <summary>
    ''' Every property below uses the same (-1, -1, CellKind.DefaultCell) key in both getter and
    ''' setter; changing it in only one accessor would make that property read and write different
    ''' entries.
    ''' </summary>
    Public Property MultiLine() As Boolean
        Get
            Return CKG.DicMultiLine.GetValue(-1, -1, CellKind.DefaultCell)
        End Get
        Set(ByVal Value As Boolean)
            CKG.DicMultiLine.Edit(-1, -1, CellKind.DefaultCell, Value)
        End Set
    End Property

    ''' <summary>
    ''' Stored as Integer: the setter converts with CInt and the getter casts back with CType, which
    ''' does not check the value, so a number outside the enum's named members passes through
    ''' unchanged.
    ''' </summary>
    Public Property ImeMode() As System.Windows.Forms.ImeMode
        Get
            Return CType(CKG.DicImeMode.GetValue(-1, -1, CellKind.DefaultCell), System.Windows.Forms.ImeMode)
        End Get
        Set(ByVal Value As System.Windows.Forms.ImeMode)
            CKG.DicImeMode.Edit(-1, -1, CellKind.DefaultCell, CInt(Value))
        End Set
    End Property

    Public Property CanFocus() As Boolean
        Get
            Return CKG.DicCanFocus.GetValue(-1, -1, CellKind.DefaultCell)
        End Get
        Set(ByVal Value As Boolean)
            CKG.DicCanFocus.Edit(-1, -1, CellKind.DefaultCell, Value)
        End Set
    End Property

    Public Property Editable() As Boolean
        Get
            Return CKG.DicEditable.GetValue(-1, -1, CellKind.DefaultCell)
        End Get
        Set(ByVal Value As Boolean)
            CKG.DicEditable.Edit(-1, -1, CellKind.DefaultCell, Value)
        End Set
    End Property

    Public Property IconSize() As IconSizes
        Get
            Return CType(CKG.DicIconSize.GetValue(-1, -1, CellKind.DefaultCell), IconSizes)
        End Get
        Set(ByVal Value As IconSizes)
            CKG.DicIconSize.Edit(-1, -1, CellKind.DefaultCell, CInt(Value))
        End Set
    End Property

    ''' <summary>
    ''' The array goes to and from the store as is; this class neither validates it nor treats
    ''' Nothing specially.
    ''' </summary>
    Public Property ComboItem() As String()
        Get
            Return CKG.DicComboItem.GetValue(-1, -1, CellKind.DefaultCell)
        End Get
        Set(ByVal Value As String())
            CKG.DicComboItem.Edit(-1, -1, CellKind.DefaultCell, Value)
        End Set
    End Property

    Public Property CellType() As CellTypes
        Get
            Return CType(CKG.DicCellType.GetValue(-1, -1, CellKind.DefaultCell), CellTypes)
        End Get
        Set(ByVal Value As CellTypes)
            CKG.DicCellType.Edit(-1, -1, CellKind.DefaultCell, CInt(Value))
        End Set
    End Property

    Public Property WallPaper() As Image
        Get
            Return CKG.DicWallPaper.GetValue(-1, -1, CellKind.DefaultCell)
        End Get
        Set(ByVal Value As Image)
            CKG.DicWallPaper.Edit(-1, -1, CellKind.DefaultCell, Value)
        End Set
    End Property

    Public Property WallPaperPosition() As WallPaperPositions
        Get
            Return CType(CKG.DicWallPaperMethod.GetValue(-1, -1, CellKind.DefaultCell), WallPaperPositions)
        End Get
        Set(ByVal Value As WallPaperPositions)
            CKG.DicWallPaperMethod.Edit(-1, -1, CellKind.DefaultCell, CInt(Value))
        End Set
    End Property

    ''' <summary>
    ''' Negative heights are clamped before storing: setting -5 stores 0 and a later read returns 0.
    ''' Positive values are stored unchanged, with no upper limit.
    ''' </summary>
    Public Property Height() As Integer
        Get
            Return CKG.DicHeight.GetValue(-1, -1, CellKind.DefaultCell)
        End Get
        Set(ByVal Value As Integer)
            If Value < 0 Then Value = 0
            CKG.DicHeight.Edit(-1, -1, CellKind.DefaultCell, Value)
        End Set
    End Property

    ''' <summary>
    ''' Same clamp as Height: setting -1 stores 0, so a width set through this property is never
    ''' negative.
    ''' </summary>
    Public Property Width() As Integer
        Get
            Return CKG.DicWidth.GetValue(-1, -1, CellKind.DefaultCell)
        End Get
        Set(ByVal Value As Integer)
            If Value < 0 Then Value = 0
            CKG.DicWidth.Edit(-1, -1, CellKind.DefaultCell, Value)
        End Set
    End Property

    Public Property BackColor() As Color
        Get
            Return CKG.DicBackColor.GetValue(-1, -1, CellKind.DefaultCell)
        End Get
        Set(ByVal Value As Color)
            CKG.DicBackColor.Edit(-1, -1, CellKind.DefaultCell, Value)
        End Set
    End Property

    Public Property ForeColor() As Color
        Get
            Return CKG.DicForeColor.GetValue(-1, -1, CellKind.DefaultCell)
        End Get
        Set(ByVal Value As Color)
            CKG.DicForeColor.Edit(-1, -1, CellKind.DefaultCell, Value)
        End Set
    End Property

    Public Property BackColorGradient() As BackColorGradient
        Get
            Return CType(CKG.DicBackColorGradient.GetValue(-1, -1, CellKind.DefaultCell), BackColorGradient)
        End Get
        Set(ByVal Value As BackColorGradient)
            CKG.DicBackColorGradient.Edit(-1, -1, CellKind.DefaultCell, CInt(Value))
        End Set
    End Property

    Public Property Appearance() As CellFrameAppearance
        Get
            Return CType(CKG.DicAppearance.GetValue(-1, -1, CellKind.DefaultCell), CellFrameAppearance)
        End Get
        Set(ByVal Value As CellFrameAppearance)
            CKG.DicAppearance.Edit(-1, -1, CellKind.DefaultCell, CInt(Value))
        End Set
    End Property

    Public Property Resizing() As ResizingMethods
        Get
            Return CType(CKG.DicResizing.GetValue(-1, -1, CellKind.DefaultCell), ResizingMethods)
        End Get
        Set(ByVal Value As ResizingMethods)
            CKG.DicResizing.Edit(-1, -1, CellKind.DefaultCell, CInt(Value))
        End Set
    End Property

#End Region


    ''' <summary>
    ''' Friend and write-only, so code outside the assembly cannot toggle it. Besides storing the
    ''' flag, it marks both horizontal and vertical scroll data as updated, so code checking those
    ''' flags sees them raised after a visibility change.
    ''' </summary>
    Friend WriteOnly Property Visible() As Boolean
        Set(ByVal Value As Boolean)
            CKG.DicVisible.Edit(-1, -1, CellKind.DefaultCell, Value)
            CKG.DrawingA.ScrollIndexA.UpdatedHScrollData = True
            CKG.DrawingA.ScrollIndexA.UpdatedVScrollData = True
        End Set
    End Property

#Region "ﾌﾚｰﾑ"

    ''' <summary>
    ''' Each read builds a new CellFrameStyle bound to the same RaltaLia and aimed at the default
    ''' cell's top edge, with all four range bounds at -1. Nothing is cached, so two reads give two
    ''' separate objects with the same target.
    ''' </summary>
    Public ReadOnly Property TopFrameStyle() As CellFrameStyle
        Get
            Dim FrameStyle As New CellFrameStyle(CKG)
            FrameStyle.CellTypeA = CellKind.DefaultCell
            FrameStyle.PositionA = Position.Top
            FrameStyle.Row1 = -1
            FrameStyle.Row2 = -1
            FrameStyle.Col1 = -1
            FrameStyle.Col2 = -1
            Return FrameStyle
        End Get
    End Property

    ''' <summary>
    ''' Same construction as TopFrameStyle, with Position.Bottom.
    ''' </summary>
    Public ReadOnly Property BottomFrameStyle() As CellFrameStyle
        Get
            Dim FrameStyle As New CellFrameStyle(CKG)
            FrameStyle.CellTypeA = CellKind.DefaultCell
            FrameStyle.PositionA = Position.Bottom
            FrameStyle.Row1 = -1
            FrameStyle.Row2 = -1
            FrameStyle.Col1 = -1
            FrameStyle.Col2 = -1
            Return FrameStyle
        End Get
    End Property

    ''' <summary>
    ''' Same construction, with Position.Left.
    ''' </summary>
    Public ReadOnly Property LeftFrameStyle() As CellFrameStyle
        Get
            Dim FrameStyle As New CellFrameStyle(CKG)
            FrameStyle.CellTypeA = CellKind.DefaultCell
            FrameStyle.PositionA = Position.Left
            FrameStyle.Row1 = -1
            FrameStyle.Row2 = -1
            FrameStyle.Col1 = -1
            FrameStyle.Col2 = -1
            Return FrameStyle
        End Get
    End Property

    ''' <summary>
    ''' Same construction, with Position.Right.
    ''' </summary>
    Public ReadOnly Property RightFrameStyle() As CellFrameStyle
        Get
            Dim FrameStyle As New CellFrameStyle(CKG)
            FrameStyle.CellTypeA = CellKind.DefaultCell
            FrameStyle.PositionA = Position.Right
            FrameStyle.Row1 = -1
            FrameStyle.Row2 = -1
            FrameStyle.Col1 = -1
            FrameStyle.Col2 = -1
            Return FrameStyle
        End Get
    End Property

    ''' <summary>
    ''' Same construction, with Position.All in place of a single edge.
    ''' </summary>
    Public ReadOnly Property AllFrameStyle() As CellFrameStyle
        Get
            Dim FrameStyle As New CellFrameStyle(CKG)
            FrameStyle.CellTypeA = CellKind.DefaultCell
            FrameStyle.PositionA = Position.All
            FrameStyle.Row1 = -1
            FrameStyle.Row2 = -1
            FrameStyle.Col1 = -1
            FrameStyle.Col2 = -1
            Return FrameStyle
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Like the frame style getters but with no edge position: a fresh TextStyle on every read,
    ''' bound to CKG and the default-cell key with rows and columns at -1.
    ''' </summary>
    Public ReadOnly Property TextStyle() As TextStyle
        Get
            Dim FontStyle As New TextStyle(CKG)
            FontStyle.CellTypeA = CellKind.DefaultCell
            FontStyle.Row1 = -1
            FontStyle.Row2 = -1
            FontStyle.Col1 = -1
            FontStyle.Col2 = -1
            Return FontStyle

        End Get
    End Property

#End Region


#Region "Private"

    ''' <summary>
    ''' Only keeps the reference; nothing is read from the RaltaLia until a property is used.
    ''' </summary>
    Public Sub New(ByVal RaltaLiaA As RaltaLia)
        CKG = RaltaLiaA
    End Sub

#End Region

End Class

End Namespace
