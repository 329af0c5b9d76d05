' Holds the grid drawing class's shared state and settings. Scratch fields are grouped by the
' routine that uses them. Properties store or check scroll, pan, shadow, margin and color
' settings, and some pass their values straight through to CKG, its mouse size adjuster or
' ScrollIndexA. Merged cells are tracked in MC_AlreadyMerge, a four-row table: AddMergeAlready
' appends columns, GetMergedRowCol searches them and ReSetMergeAlready empties it, so a reset must
' come before the first add. DrawOuterFrame and DrawMarginsOutArea both paint onto BGraphics.
' DrawOuterFrame works out every side's end points before it picks a flat or shadowed style.
Imports ZenvoTo.RaltaLia.CalculationMethods
Imports ZenvoTo.RaltaLia.Classes
Imports ZenvoTo.RaltaLia.Enums
Imports ZenvoTo.RaltaLia.Structures
Imports ZenvoTo.RaltaLia.UserControls

Namespace Infrastructure
Partial Public Class Drawing



    ''' <summary>
    ''' Typed as Object, so any add-in value can be stored here and a reader must cast it before
    ''' use.
    ''' </summary>
    Friend AddInForEndOfDrawA As Object
    Friend AddInForFirstOfDrawA As Object

#Region "Drawing and Buffering"
    ''' <summary>
    ''' These fields and the scratch fields in the regions below outlive a single call, so each
    ''' routine must assign a value before reading it or it sees whatever the previous call left
    ''' behind.
    ''' </summary>
    Private GraphicA As Graphics
    Private BufferedG As BufferedGraphics

    Private IsNowDrawing As Boolean
    Private IsNowScrolling As Boolean

    Private DI_Hw As Integer
    Private DI_IconRect As Rectangle
    Private DI_IconPoint As Point
    Private DI_SolidBrush As SolidBrush
    Private DI_IconRect2 As Rectangle

    Private DFB_LoopR As Integer
    Private DFB_LoopC As Integer

    Private DWP_Rect As RectangleF
    Private DWP_ImageRect As RectangleF
    Private DWP_TotalHight As Single
    Private DWP_TotalWidth As Single
#End Region

#Region "DrawingMerge"
    ''' <summary>
    ''' Counters, indexes and running values for merged-cell drawing, kept as fields so they carry
    ''' from one pass to the next unless reassigned.
    ''' </summary>
    Private MC_CountsA As Integer
    Private MC_Index As Integer
    Private MC_OneTime As Boolean
    Private MC_TempInt32 As Integer
    Private MC_LoopR As Integer
    Private MC_LoopC As Integer
    Private MC_Merge As MergeInfo
    Private MC_RowIndex As Integer
    Private MC_ColIndex As Integer

    Private MC_LoopMergeDown As Integer
    Private MC_LoopMergeRight As Integer
    Private MC_TempLastRow As Integer
    Private MC_TempLastCol As Integer
    Private MC_MergeDown As Integer
    Private MC_MergeRight As Integer

    Private MC_TopViewRowPosA As Integer
    Private MC_LeftViewColPosA As Integer

    Private MC_IndexToPositionA As PositionInfo
    Private MC_DrawFlameA As HasLine
    Private MC_RowOrgIndex As Integer
    Private MC_ColOrgIndex As Integer
    Private MC_AreaRect As Rectangle

    Private MC_MaxTopWidth As Integer
    Private MC_MaxLeftWidth As Integer
    Private MC_MaxRightWidth As Integer
    Private MC_MaxBottomWidth As Integer

    Private MC_LoopI As Integer
    Private MC_MaxRightPos As Integer
    Private MC_MaxBottomPos As Integer
#End Region

#Region "DrawOuterFrame"
    ''' <summary>
    ''' The right and bottom lines get their own copies so the shadow style can shift them outward
    ''' without changing DF_RightLinePoints and DF_BottomLinePoints.
    ''' </summary>
    Private DOF_RectForShadow As Rectangle


    Private DOF_RightLinePoints As LinePoints
    Private DOF_BottomLinePoints As LinePoints
    Private DOF_PenRight As Pen
    Private DOF_PenBottom As Pen
#End Region

#Region "DrawCell"
    Private DC_SolidBrush As SolidBrush
    Private DC_ValueAreaRect As Rectangle
    Private DC_TempRect As Rectangle
    Private DC_TempRect2 As Rectangle
    Private DC_Pen As Pen

    Private DC_String As String
    Private DC_SmallWidthOrHeight As Integer

    Private DC_WallPaper As Image

    Private DC_TempDate As Date
    Private DC_TempDouble As Double
    Private DC_TempDecimal As Decimal
    Private DC_TempInt32 As Integer
    Private DC_TempInt32A As Integer
    Private DC_IsParseErr As Boolean
    Private DC_CheckBoxPoint As Point

    Private DC_LoopI As Integer
    Private DC_BarVal As Single
    Private DC_BoolErr As Boolean

    Private DC_BarColorA As Color

#End Region

#Region "DrawFrame"
    Private DF_PenTop As Pen
    Private DF_PenLeft As Pen
    Private DF_PenRight As Pen
    Private DF_PenBottom As Pen
    Private DF_PenShadow As Pen

    ''' <summary>
    ''' Holds 0 or 1. DrawOuterFrame sets it again for each side, to 1 when that side is wider than
    ''' one pixel, and adds it to that line's end point.
    ''' </summary>
    Private DF_DrawLineBugFix As Integer

    Private DF_TopLinePoints As LinePoints
    Private DF_BottomLinePoints As LinePoints
    Private DF_LeftLinePoints As LinePoints
    Private DF_RightLinePoints As LinePoints
    Private DF_ShadowLine As ShadowLinePoints
    Private DF_TopHas1 As HasLine
    Private DF_TopHas2 As HasLine
    Private DF_LeftHas1 As HasLine
    Private DF_LeftHas2 As HasLine
    Private DF_RightHas1 As HasLine
    Private DF_RightHas2 As HasLine
    Private DF_BottomHas1 As HasLine
    Private DF_BottomHas2 As HasLine

    Private DF_rectStyle As Drawing.RectangleStyle


#End Region

#Region "Drawing FromRowColOrCell in DrawCells(s)"
    Private DFRRectangleB As Rectangle
    Private DFRSolidBrush As SolidBrush
    Private DFRRect As Rectangle
    Private DFRTempWidthA As Integer
    Private DFRPositionInfo As PositionInfo
#End Region

#Region "Panning"
    Private PanGraphics As Graphics
    Private PanTransparentBrush As SolidBrush
    Private PanBitmap As Bitmap
    Private PanRect As Rectangle
    Private PanPieRect As Rectangle
#End Region

    '*****for Property*****
    'row or col property

    'grid flame style
    'cell style

    'IndexToPosition dictionary

    'ScrollBar Visible
    Private DAT_VerticalScrollVisible As Boolean
    Private DAT_HorizontalScrollVisible As Boolean

    'viewable MaxPosition
    Private DAT_RowViewMaxPos As Integer
    Private DAT_ColViewMaxPos As Integer

    'viewable MaxIndex
    Private DAT_RowViewMaxIndex As Integer
    Private DAT_ColViewMaxIndex As Integer

    ''' <summary>
    ''' True when either dimension of DAT_ArrayCell has upper bound -1, that is zero length, so a
    ''' 0-by-5 array counts as having no cell even though columns exist.
    ''' </summary>
    Friend Function IsNoCell() As Boolean
        If DAT_ArrayCell.GetUpperBound(0) = -1 OrElse DAT_ArrayCell.GetUpperBound(1) = -1 Then Return True
        Return False
    End Function

    'Drawing  
    Private PriorityLineA As HV
    ''' <summary>
    ''' Factors passed to CkgKsFunc.ColorLightnessChange for the inner shadow lines:
    ''' ShadowColorRatioA colors the left and top lines, BrightColorRatioA the right and bottom
    ''' ones.
    ''' </summary>
    Private ShadowColorRatioA As Single
    Private BrightColorRatioA As Single

    Friend PanVisibleA As Boolean
    Private PanCenterLocationA As Point
    Friend PanningA As Boolean

    Private VScrollBarLargeChangeA As Integer
    Private HScrollBarLargeChangeA As Integer
    Private VScrollBarSmallChangeA As Integer
    Private HScrollBarSmallChangeA As Integer
    Private ScrollBarSmallChangeForceA As Boolean

    Friend IsMouseOnScrollbar As Boolean

#Region "Viewable RowsCols Property"
    '***viewable seen row col***
    Private SeenRowsA As Integer
    Private SeenColsA As Integer
#End Region

#Region "LastViewedRow and Col"
    Private BottomRowIndexA As Integer
    Private RightColIndexA As Integer
#End Region

    '****Property****
    Public Property VariableScroll() As Boolean
        Get
            Return Me.VariableScrollA
        End Get
        Set(ByVal vValue As Boolean)
            Me.VariableScrollA = vValue
        End Set
    End Property


    Public Property PageScrollWhenLargeChange() As Boolean
        Get
            Return Me.PageScrollWhenLargeChangeA
        End Get
        Set(ByVal vValue As Boolean)
            Me.PageScrollWhenLargeChangeA = vValue
        End Set
    End Property

    Public Property ScrollBarSmallChangeForce() As Boolean
        Get
            Return Me.ScrollBarSmallChangeForceA
        End Get
        Set(ByVal vValue As Boolean)
            Me.ScrollBarSmallChangeForceA = vValue
        End Set
    End Property

    Public Property BarColor() As Color
        Get
            Return DC_BarColorA
        End Get
        Set(ByVal Value As Color)
            DC_BarColorA = Value
        End Set
    End Property

    Public Property NeverReDraw() As Boolean
        Get
            Return Me.NeverReDrawA
        End Get
        Set(ByVal vValue As Boolean)
            Me.NeverReDrawA = vValue
        End Set
    End Property


    Public Property NeverDraw() As Boolean
        Get
            Return Me.NeverDrawA
        End Get
        Set(ByVal vValue As Boolean)
            Me.NeverDrawA = vValue
        End Set
    End Property

    Public Property VScrollBarSmallChange() As Integer
        Get
            Return Me.VScrollBarSmallChangeA
        End Get
        Set(ByVal vValue As Integer)
            ' Zero and negative steps throw ArgumentException with the resource message Err011.
            ' The other three scroll-change setters below make the same check.
            If vValue <= 0 Then
                Throw New ArgumentException(CKG.ResMan.GetString("Err011"))
            End If
            Me.VScrollBarSmallChangeA = vValue
        End Set
    End Property

    Public Property HScrollBarSmallChange() As Integer
        Get
            Return Me.HScrollBarSmallChangeA
        End Get
        Set(ByVal vValue As Integer)
            If vValue <= 0 Then
                Throw New ArgumentException(CKG.ResMan.GetString("Err011"))
            End If
            Me.HScrollBarSmallChangeA = vValue
        End Set
    End Property

    Public Property VScrollBarLargeChange() As Integer
        Get
            Return Me.VScrollBarLargeChangeA
        End Get
        Set(ByVal vValue As Integer)
            If vValue <= 0 Then
                Throw New ArgumentException(CKG.ResMan.GetString("Err011"))
            End If
            Me.VScrollBarLargeChangeA = vValue
        End Set
    End Property

    Public Property HScrollBarLargeChange() As Integer
        Get
            Return Me.HScrollBarLargeChangeA
        End Get
        Set(ByVal vValue As Integer)
            If vValue <= 0 Then
                Throw New ArgumentException(CKG.ResMan.GetString("Err011"))
            End If
            Me.HScrollBarLargeChangeA = vValue
        End Set
    End Property
    Public Property Panning() As Boolean
        Get
            Return Me.PanningA
        End Get
        Set(ByVal vValue As Boolean)
            Me.PanningA = vValue
        End Set
    End Property


    'Drawing.Shadow.Sytle
    Public Property ShadowStyle() As ShadowStyles
        Get
            Return Me.ShadowStyleA
        End Get
        Set(ByVal vValue As ShadowStyles)
            Me.ShadowStyleA = vValue
        End Set
    End Property


    Public Property PanSpeed() As Integer
        Get
            Return Me.PanSpeedA
        End Get
        Set(ByVal vValue As Integer)
            ' Only 1 through 20 inclusive are accepted, so 0 or 21 throws. Or evaluates both
            ' comparisons, which does no harm for plain integers.
            If vValue < 1 Or 20 < vValue Then Throw New ArgumentException(CKG.ResMan.GetString("Err011"))

            Me.PanSpeedA = vValue
        End Set
    End Property

    Friend Property PanVisible() As Boolean
        Get
            Return Me.PanVisibleA
        End Get
        Set(ByVal vValue As Boolean)
            Me.PanVisibleA = vValue
        End Set
    End Property

    Friend Property PanCenterLocation() As Point
        Get
            Return Me.PanCenterLocationA
        End Get
        Set(ByVal vValue As Point)
            Me.PanCenterLocationA = vValue
        End Set
    End Property


    ''' <summary>
    ''' Returns PanVisibleA, so it follows PanVisible and not the Panning switch.
    ''' </summary>
    Public ReadOnly Property IsPaning() As Boolean
        Get
            Return PanVisibleA
        End Get
    End Property


    ''' <summary>
    ''' The four margin properties read and write MarginsA directly with no range check.
    ''' DrawMarginsOutArea skips any side whose value is zero or negative.
    ''' </summary>
    Public Property TopMargin() As Integer
        Get
            Return Me.MarginsA.Top
        End Get
        Set(ByVal vValue As Integer)
            Me.MarginsA.Top = vValue
        End Set
    End Property


    Public Property BottomMargin() As Integer
        Get
            Return Me.MarginsA.Bottom
        End Get
        Set(ByVal vValue As Integer)
            Me.MarginsA.Bottom = vValue
        End Set
    End Property


    Public Property LeftMargin() As Integer
        Get
            Return Me.MarginsA.Left
        End Get
        Set(ByVal vValue As Integer)
            Me.MarginsA.Left = vValue
        End Set
    End Property

    Public Property RightMargin() As Integer
        Get
            Return Me.MarginsA.Right
        End Get
        Set(ByVal vValue As Integer)
            Me.MarginsA.Right = vValue
        End Set
    End Property

    ''' <summary>
    ''' Read-only views of the visible row and column counts and the last visible indexes. They
    ''' change only when the class assigns the backing fields.
    ''' </summary>
    Public ReadOnly Property SeenRowLines() As Integer
        Get
            Return SeenRowsA
        End Get
    End Property


    Public ReadOnly Property SeenColLines() As Integer
        Get
            Return SeenColsA
        End Get
    End Property


    Public ReadOnly Property BottomRow() As Integer
        Get
            Return BottomRowIndexA
        End Get
    End Property


    Public ReadOnly Property RightCol() As Integer
        Get
            Return RightColIndexA
        End Get
    End Property

    Public Property PriorityLine() As HV
        Get
            Return PriorityLineA
        End Get
        Set(ByVal vValue As HV)
            PriorityLineA = vValue
        End Set
    End Property

    Public Property ShadowColorRatio() As Single
        Get
            Return ShadowColorRatioA
        End Get
        Set(ByVal vValue As Single)
            ShadowColorRatioA = vValue
        End Set
    End Property

    Public Property BrightColorRatio() As Single
        Get
            Return BrightColorRatioA
        End Get
        Set(ByVal vValue As Single)
            BrightColorRatioA = vValue
        End Set
    End Property

    ''' <summary>
    ''' Returns the stored array itself, so a caller who edits its elements changes the gradient
    ''' later drawing uses without going through the setter.
    ''' </summary>
    Public Property ShadowBackColorGradient() As Single()
        Get
            Return ShadowBackColorGradientA
        End Get
        Set(ByVal Value As Single())
            ShadowBackColorGradientA = Value
        End Set
    End Property


    Public Property BrightBackColorGradient() As Single()
        Get
            Return BrightBackColorGradientA
        End Get
        Set(ByVal Value As Single())
            BrightBackColorGradientA = Value
        End Set
    End Property

    ''' <summary>
    ''' Nothing is stored in this class. The value lives on CKG, and DrawWithResizing below likewise
    ''' lives on CKG.MouseA.SizeAdjuster.
    ''' </summary>
    Public Property DrawWithScrolling() As Boolean
        Get
            Return CKG.DrawWithScrolling
        End Get
        Set(ByVal vValue As Boolean)
            CKG.DrawWithScrolling = vValue
        End Set
    End Property

    Public Property DrawWithResizing() As Boolean
        Get
            Return CKG.MouseA.SizeAdjuster.DrawWithResizing
        End Get
        Set(ByVal vValue As Boolean)
            CKG.MouseA.SizeAdjuster.DrawWithResizing = vValue
        End Set
    End Property


    'when set value, set it for ScrollingIndex class.
    Public Property UseScrollIndex() As Scroll
        Get
            Return ScrollIndexA.UseScrollIndex
        End Get
        Set(ByVal vValue As Scroll)
            ScrollIndexA.UseScrollIndex = vValue
        End Set
    End Property

#Region "GetMergedRowCol"
    ''' <summary>
    ''' Searches the MC_AlreadyMerge columns in order for one whose slots 0 and 1 equal row and col,
    ''' and copies its slots 2 and 3 into rowPos and colPos. With no match, or an empty table, the
    ''' ByRef arguments keep the values the caller passed in, so callers should preset them. And
    ''' evaluates both comparisons, which does no harm here.
    ''' </summary>
    Private Sub GetMergedRowCol(ByVal row As Integer, ByVal col As Integer, ByRef rowPos As Integer, ByRef colPos As Integer)
        Dim loopCounter As Integer

        For loopCounter = 0 To MC_AlreadyMerge.GetUpperBound(1)
            If MC_AlreadyMerge(0, loopCounter) = row And MC_AlreadyMerge(1, loopCounter) = col Then
                rowPos = MC_AlreadyMerge(2, loopCounter)
                colPos = MC_AlreadyMerge(3, loopCounter)
                Exit Sub
            End If
        Next
    End Sub


    Private Sub ReSetMergeAlready()
        ' Four slots in dimension 0 (row, col, rowPos, colPos) and upper bound -1 in dimension 1,
        ' meaning zero entries. GetUpperBound(1) then returns -1 and the search loop runs no
        ' times.
        MC_AlreadyMerge = New Integer(3, -1) {}
    End Sub

    Private Sub AddMergeAlready(ByVal row As Integer, ByVal col As Integer, ByVal rowPos As Integer, ByVal colPos As Integer)
        ' ReDim Preserve may only grow the last dimension, which is why each entry is a column.
        ' Every add copies the whole table. From an empty table the upper bound goes from -1 to 0
        ' and the entry lands in column 0. A duplicate is appended as well, but the search returns
        ' the earlier one.
        ReDim Preserve MC_AlreadyMerge(3, MC_AlreadyMerge.GetUpperBound(1) + 1)

        MC_AlreadyMerge(0, MC_AlreadyMerge.GetUpperBound(1)) = row
        MC_AlreadyMerge(1, MC_AlreadyMerge.GetUpperBound(1)) = col
        MC_AlreadyMerge(2, MC_AlreadyMerge.GetUpperBound(1)) = rowPos
        MC_AlreadyMerge(3, MC_AlreadyMerge.GetUpperBound(1)) = colPos
    End Sub

#End Region

#Region "DrawOuterFrame"

    ''' <summary>
    ''' Works out the end points of every side with a positive width, then draws them in the style
    ''' chosen by rectStyle.Appearance. rectStyle is passed ByRef but only read. Sides with width
    ''' zero or less are neither measured nor drawn.
    ''' </summary>
    Private Sub DrawOuterFrame(ByRef rectStyle As Drawing.RectangleStyle)

        ' Pen settings are copied from rectStyle on each call. When the dash pattern is Nothing,
        ' this call assigns no pattern to the pen.
        If 0 < rectStyle.TopWidth Then
            DF_PenTop.Width = rectStyle.TopWidth
            DF_PenTop.Color = rectStyle.TopColor
            DF_PenTop.CompoundArray = rectStyle.TopCompoundArray
            DF_PenTop.DashStyle = rectStyle.TopDashStyle
            DF_PenTop.DashOffset = rectStyle.TopDashOffset
            If Not rectStyle.TopDashPattern Is Nothing Then
                DF_PenTop.DashPattern = rectStyle.TopDashPattern

            End If

            ' Recomputed inside each side's block from that side's own width, so the order of the
            ' four blocks does not affect it.
            If 1 < rectStyle.TopWidth Then
                DF_DrawLineBugFix = 1
            Else
                DF_DrawLineBugFix = 0
            End If
            'top
            DF_TopLinePoints.y1 = rectStyle.AreaRect.Top - Math.Ceiling(rectStyle.TopWidth / 2)
            DF_TopLinePoints.y2 = DF_TopLinePoints.y1
            ' With horizontal priority, Left 20, Right 100, LeftWidth 2, RightWidth 3 and TopWidth
            ' 2 give x1 = 18 and x2 = 100 - 1 + 3 + 1 = 103, so the top line runs over both
            ' corners.
            If PriorityLineA = HV.Horizontal Then
                DF_TopLinePoints.x1 = rectStyle.AreaRect.Left - rectStyle.LeftWidth
                DF_TopLinePoints.x2 = rectStyle.AreaRect.Right - 1 + rectStyle.RightWidth + DF_DrawLineBugFix
            Else
                DF_TopLinePoints.x1 = rectStyle.AreaRect.Left
                DF_TopLinePoints.x2 = rectStyle.AreaRect.Right - 1 + DF_DrawLineBugFix
            End If
            ' When start and end coincide, 0.1 is added to the end coordinate. Top and left test
            ' only for equality, while right and bottom also catch an end lying before the start.
            If DF_TopLinePoints.x1 = DF_TopLinePoints.x2 Then
                DF_TopLinePoints.x2 += 0.1
            End If
        End If

        If 0 < rectStyle.LeftWidth Then
            DF_PenLeft.Width = rectStyle.LeftWidth
            DF_PenLeft.Color = rectStyle.LeftColor
            DF_PenLeft.CompoundArray = rectStyle.LeftCompoundArray
            DF_PenLeft.DashStyle = rectStyle.LeftDashStyle
            DF_PenLeft.DashOffset = rectStyle.LeftDashOffset
            If Not rectStyle.LeftDashPattern Is Nothing Then
                DF_PenLeft.DashPattern = rectStyle.LeftDashPattern
            End If

            If 1 < rectStyle.LeftWidth Then
                DF_DrawLineBugFix = 1
            Else
                DF_DrawLineBugFix = 0
            End If
            'Left
            DF_LeftLinePoints.x1 = rectStyle.AreaRect.Left - Math.Ceiling(rectStyle.LeftWidth / 2)
            DF_LeftLinePoints.x2 = DF_LeftLinePoints.x1
            If PriorityLineA = HV.Vertical Then
                DF_LeftLinePoints.y1 = rectStyle.AreaRect.Top - rectStyle.TopWidth
                DF_LeftLinePoints.y2 = rectStyle.AreaRect.Bottom - 1 + rectStyle.BottomWidth + DF_DrawLineBugFix
            Else
                DF_LeftLinePoints.y1 = rectStyle.AreaRect.Top
                DF_LeftLinePoints.y2 = rectStyle.AreaRect.Bottom - 1 + DF_DrawLineBugFix
            End If
            If DF_LeftLinePoints.y1 = DF_LeftLinePoints.y2 Then
                DF_LeftLinePoints.y2 += 0.1
            End If
        End If

        If 0 < rectStyle.RightWidth Then
            DOF_PenRight.Width = rectStyle.RightWidth
            DOF_PenRight.Color = rectStyle.RightColor
            DOF_PenRight.CompoundArray = rectStyle.RightCompoundArray
            DOF_PenRight.DashStyle = rectStyle.RightDashStyle
            DOF_PenRight.DashOffset = rectStyle.RightDashOffset
            If Not rectStyle.RightDashPattern Is Nothing Then
                DOF_PenRight.DashPattern = rectStyle.RightDashPattern
            End If

            If 1 < rectStyle.RightWidth Then
                DF_DrawLineBugFix = 1
            Else
                DF_DrawLineBugFix = 0
            End If
            'right
            DF_RightLinePoints.x1 = rectStyle.AreaRect.Right + Math.Floor(rectStyle.RightWidth / 2)
            DF_RightLinePoints.x2 = DF_RightLinePoints.x1
            If PriorityLineA = HV.Vertical Then
                DF_RightLinePoints.y1 = rectStyle.AreaRect.Top - rectStyle.TopWidth
                DF_RightLinePoints.y2 = rectStyle.AreaRect.Bottom - 1 + rectStyle.BottomWidth + DF_DrawLineBugFix
            Else
                DF_RightLinePoints.y1 = rectStyle.AreaRect.Top
                DF_RightLinePoints.y2 = rectStyle.AreaRect.Bottom - 1 + DF_DrawLineBugFix
            End If
            ' The >= test also adds 0.1 to y2 when y1 lies past it, not only when the two are
            ' equal.
            If DF_RightLinePoints.y1 >= DF_RightLinePoints.y2 Then
                DF_RightLinePoints.y2 += 0.1
            End If
        End If

        If 0 < rectStyle.BottomWidth Then
            DOF_PenBottom.Width = rectStyle.BottomWidth
            DOF_PenBottom.Color = rectStyle.BottomColor
            DOF_PenBottom.CompoundArray = rectStyle.BottomCompoundArray
            DOF_PenBottom.DashStyle = rectStyle.BottomDashStyle
            DOF_PenBottom.DashOffset = rectStyle.BottomDashOffset
            If Not rectStyle.BottomDashPattern Is Nothing Then
                DOF_PenBottom.DashPattern = rectStyle.BottomDashPattern
            End If

            If 1 < rectStyle.BottomWidth Then
                DF_DrawLineBugFix = 1
            Else
                DF_DrawLineBugFix = 0
            End If
            'bottom
            DF_BottomLinePoints.y1 = rectStyle.AreaRect.Bottom + Math.Floor(rectStyle.BottomWidth / 2)
            DF_BottomLinePoints.y2 = DF_BottomLinePoints.y1
            If PriorityLineA = HV.Horizontal Then
                DF_BottomLinePoints.x1 = rectStyle.AreaRect.Left - rectStyle.LeftWidth
                DF_BottomLinePoints.x2 = rectStyle.AreaRect.Right - 1 + rectStyle.RightWidth + DF_DrawLineBugFix
            Else
                DF_BottomLinePoints.x1 = rectStyle.AreaRect.Left
                DF_BottomLinePoints.x2 = rectStyle.AreaRect.Right - 1 + DF_DrawLineBugFix
            End If
            If DF_BottomLinePoints.x1 >= DF_BottomLinePoints.x2 Then
                DF_BottomLinePoints.x2 += 0.1
            End If
        End If


        ' Flat draws the four lines at the computed points. Any other appearance draws them one
        ' pixel further out and then adds an inner line in a lightness-adjusted color.
        Select Case rectStyle.Appearance
            Case GridFrameAppearance.Flat
                If 0 < rectStyle.TopWidth Then
                    BGraphics.DrawLine(DF_PenTop, DF_TopLinePoints.x1, DF_TopLinePoints.y1, DF_TopLinePoints.x2, DF_TopLinePoints.y2)
                End If
                If 0 < rectStyle.BottomWidth Then
                    DOF_BottomLinePoints = DF_BottomLinePoints
                    BGraphics.DrawLine(DOF_PenBottom, DOF_BottomLinePoints.x1, DOF_BottomLinePoints.y1, DOF_BottomLinePoints.x2, DOF_BottomLinePoints.y2)
                End If
                If 0 < rectStyle.LeftWidth Then
                    BGraphics.DrawLine(DF_PenLeft, DF_LeftLinePoints.x1, DF_LeftLinePoints.y1, DF_LeftLinePoints.x2, DF_LeftLinePoints.y2)
                End If
                If 0 < rectStyle.RightWidth Then
                    DOF_RightLinePoints = DF_RightLinePoints
                    BGraphics.DrawLine(DOF_PenRight, DOF_RightLinePoints.x1, DOF_RightLinePoints.y1, DOF_RightLinePoints.x2, DOF_RightLinePoints.y2)
                End If
            Case Else   'shadow
                'draw out normal line
                If 0 < rectStyle.TopWidth Then
                    ' Moved one pixel outward and lengthened one pixel at each end, leaving room
                    ' for the inner shadow line drawn below it.
                    BGraphics.DrawLine(DF_PenTop, DF_TopLinePoints.x1 - 1, DF_TopLinePoints.y1 - 1, DF_TopLinePoints.x2 + 1, DF_TopLinePoints.y2 - 1)
                End If
                If 0 < rectStyle.BottomWidth Then
                    DOF_BottomLinePoints = DF_BottomLinePoints
                    DOF_BottomLinePoints.x1 -= 1
                    DOF_BottomLinePoints.y1 += 1
                    DOF_BottomLinePoints.x2 += 1
                    DOF_BottomLinePoints.y2 += 1
                    BGraphics.DrawLine(DOF_PenBottom, DOF_BottomLinePoints.x1, DOF_BottomLinePoints.y1, DOF_BottomLinePoints.x2, DOF_BottomLinePoints.y2)
                End If
                If 0 < rectStyle.LeftWidth Then
                    BGraphics.DrawLine(DF_PenLeft, DF_LeftLinePoints.x1 - 1, DF_LeftLinePoints.y1 - 1, DF_LeftLinePoints.x2 - 1, DF_LeftLinePoints.y2 + 1)
                End If
                If 0 < rectStyle.RightWidth Then
                    DOF_RightLinePoints = DF_RightLinePoints
                    DOF_RightLinePoints.x1 += 1
                    DOF_RightLinePoints.y1 -= 1
                    DOF_RightLinePoints.x2 += 1
                    DOF_RightLinePoints.y2 += 1
                    BGraphics.DrawLine(DOF_PenRight, DOF_RightLinePoints.x1, DOF_RightLinePoints.y1, DOF_RightLinePoints.x2, DOF_RightLinePoints.y2)
                End If

                'draw shadow line
                If -2 < rectStyle.AreaRect.Width Then
                    'color right width
                    If 0 < rectStyle.RightWidth Then
                        ' Inner lines use DF_PenShadow at whatever width it already has. The right
                        ' line takes BrightColorRatioA and the left ShadowColorRatioA. The -2 test
                        ' above still passes widths of 0 and -1.
                        DOF_RectForShadow = rectStyle.AreaRect
                        DF_PenShadow.Color = CkgKsFunc.ColorLightnessChange(rectStyle.RightColor, BrightColorRatioA)
                        BGraphics.DrawLine( _
                                            DF_PenShadow, DOF_RectForShadow.Right, DOF_RectForShadow.Top - 1, _
                                            DOF_RectForShadow.Right, DOF_RectForShadow.Bottom _
                                          )
                    End If
                    'color left width
                    If 0 < rectStyle.LeftWidth Then
                        DOF_RectForShadow = rectStyle.AreaRect
                        DF_PenShadow.Color = CkgKsFunc.ColorLightnessChange(rectStyle.LeftColor, ShadowColorRatioA)
                        BGraphics.DrawLine( _
                                              DF_PenShadow, DOF_RectForShadow.Left - 1, DOF_RectForShadow.Top - 1, _
                                              DOF_RectForShadow.Left - 1, DOF_RectForShadow.Bottom _
                                          )
                    End If
                End If

                ' The same test for height: any height above -2, including 0 and -1, lets the
                ' bottom and top inner lines draw.
                If -2 < rectStyle.AreaRect.Height Then
                    'color bottom width
                    If 0 < rectStyle.BottomWidth Then
                        ' The bottom inner line lies on AreaRect.Bottom and the top one a pixel
                        ' above AreaRect.Top, matching the right line on Right and the left one a
                        ' pixel left of Left.
                        DOF_RectForShadow = rectStyle.AreaRect
                        DF_PenShadow.Color = CkgKsFunc.ColorLightnessChange(rectStyle.BottomColor, BrightColorRatioA)
                        BGraphics.DrawLine( _
                            DF_PenShadow, DOF_RectForShadow.Left, DOF_RectForShadow.Bottom, _
                            DOF_RectForShadow.Right, DOF_RectForShadow.Bottom _
                            )
                    End If
                    'color top width
                    If 0 < rectStyle.TopWidth Then
                        DOF_RectForShadow = rectStyle.AreaRect
                        DF_PenShadow.Color = CkgKsFunc.ColorLightnessChange(rectStyle.TopColor, ShadowColorRatioA)
                        BGraphics.DrawLine( _
                            DF_PenShadow, DOF_RectForShadow.Left - 1, DOF_RectForShadow.Top - 1, _
                            DOF_RectForShadow.Right, DOF_RectForShadow.Top - 1 _
                            )
                    End If
                End If

        End Select

    End Sub

#End Region

    ''' <summary>
    ''' Paints each positive margin as a strip in CKG.BackColor along the full edge of the control.
    ''' Corner squares are painted by both strips that meet there. Width 300 and RightMargin 10 give
    ''' a strip starting at X 290, 10 wide and full height.
    ''' </summary>
    Private Sub DrawMarginsOutArea()
        DOF_BrushForMargins.Color = CKG.BackColor
        'top
        If 0 < MarginsA.Top Then
            DOF_RectForMargins.X = 0
            DOF_RectForMargins.Y = 0
            DOF_RectForMargins.Width = CKG.Width
            DOF_RectForMargins.Height = MarginsA.Top

            BGraphics.FillRectangle(DOF_BrushForMargins, DOF_RectForMargins)
        End If

        'left
        If 0 < MarginsA.Left Then
            DOF_RectForMargins.X = 0
            DOF_RectForMargins.Y = 0
            DOF_RectForMargins.Width = MarginsA.Left
            DOF_RectForMargins.Height = CKG.Height

            BGraphics.FillRectangle(DOF_BrushForMargins, DOF_RectForMargins)
        End If

        'right
        If 0 < MarginsA.Right Then
            DOF_RectForMargins.X = CKG.Width - MarginsA.Right
            DOF_RectForMargins.Y = 0
            DOF_RectForMargins.Width = MarginsA.Right
            DOF_RectForMargins.Height = CKG.Height

            BGraphics.FillRectangle(DOF_BrushForMargins, DOF_RectForMargins)
        End If

        'bottom
        If 0 < MarginsA.Bottom Then
            DOF_RectForMargins.X = 0
            DOF_RectForMargins.Y = CKG.Height - MarginsA.Bottom
            DOF_RectForMargins.Width = CKG.Width
            DOF_RectForMargins.Height = MarginsA.Bottom

            BGraphics.FillRectangle(DOF_BrushForMargins, DOF_RectForMargins)
        End If
    End Sub


End Class
End Namespace
