' Exposes the control's focus, function and sort helpers, builds every internal helper object,
' gives them their starting settings, and routes keyboard, mouse, paint and timer events to those
' helpers before re-raising them as the control's own events. Construction runs in a fixed order:
' a few fields are set, the designer components are built, SetNewClass creates the helpers (each
' one handed Me), and InitializeKfg then writes defaults onto them. InitializeKfg cannot run
' first, because it dereferences the objects that SetNewClass creates. The mouse handlers read
' MouseA.Row and MouseA.Col before MouseA sees the event, so subscribers get the cell MouseA held
' at that moment.
Imports ZenvoTo.RaltaLia.Infrastructure
Partial Public Class RaltaLia
    Inherits System.Windows.Forms.UserControl
    ''' <summary>
    ''' Returns the helper that SetNewClass creates in the constructor, so any fully constructed
    ''' control hands back a non-Nothing object here; Functions and Sorting below work the same way.
    ''' </summary>
    Public ReadOnly Property Focusing() As ZenvoTo.RaltaLia.Infrastructure.Focusing
        Get
            Return FocusingA
        End Get
    End Property
    Public ReadOnly Property Functions() As ZenvoTo.RaltaLia.Infrastructure.Functions
        Get
            Return FunctionsA
        End Get
    End Property
    Public ReadOnly Property Sorting() As ZenvoTo.RaltaLia.Infrastructure.Sorting
        Get
            Return SortingA
        End Get
    End Property
    ''' <summary>
    ''' The setter only stores the flag and triggers no redraw itself. InitializeKfg sets it to True
    ''' for each new control.
    ''' </summary>
    Public Property DrawWithScrolling() As Boolean
        Get
            Return DrawWithScrollingA
        End Get
        Set(ByVal Value As Boolean)
            DrawWithScrollingA = Value
        End Set
    End Property
    ''' <summary>
    ''' Delegates the whole repaint to the drawing helper; this method adds no checks of its own.
    ''' </summary>
    Public Sub Draw()
        Drawing.Draw()
    End Sub
    ''' <summary>
    ''' Forwards a single-cell focus request to FocusingA; showInRect is passed through unchanged.
    ''' </summary>
    Public Sub SetFocus(ByVal row As Integer, ByVal col As Integer, ByVal showInRect As Boolean)
        FocusingA.SetFocus(row, col, showInRect)
    End Sub
    ''' <summary>
    ''' Range form of SetFocus: (row1, col1) and (row2, col2) are handed to FocusingA as the two
    ''' corners, and showInRect defaults to False when omitted.
    ''' </summary>
    Public Sub SetFocus(ByVal row1 As Integer, ByVal col1 As Integer, ByVal row2 As Integer, ByVal col2 As Integer, Optional showInRect As Boolean = False)
        FocusingA.SetFocus(row1, col1, row2, col2, showInRect)
    End Sub
    ''' <summary>
    ''' Clears focus by passing -1 for all four corners, which lies outside any zero-or-above row or
    ''' column index.
    ''' </summary>
    Public Sub SetNoFocus()
        FocusingA.SetFocus(-1, -1, -1, -1)
    End Sub
    ''' <summary>
    ''' Pre-increments the counter, so after construction (which sets it to 0) successive calls
    ''' return 1, 2, 3 and so on. Each caller therefore gets a value larger than every earlier one.
    ''' </summary>
    Friend Function SeqPriorityOrder() As Integer
        SeqPriorityOrderA = SeqPriorityOrderA + 1
        Return SeqPriorityOrderA
    End Function
    ''' <summary>
    ''' Creates each helper and passes it Me so it can reach the rest of the control. Every Dict*
    ''' object also gets an integer; the 38 values 0 through 37 are each used exactly once. Grid,
    ''' Values and the later helpers take no such number.
    ''' </summary>
    Private Sub SetNewClass()

        ' ResourceManager only opens the named resources "ZenvoTo.RaltaLia.RaltaLia" in this
        ' assembly when a lookup is made, so a missing resource fails at that later call, not
        ' here.
        ResMan = New System.Resources.ResourceManager("ZenvoTo.RaltaLia.RaltaLia", System.Reflection.Assembly.GetExecutingAssembly())
        ZenneRen = New ZenvoTo.RaltaLia.Infrastructure.ZenneRen(Me)
        ExecuteAddInA = New ZenvoTo.RaltaLia.Infrastructure.ExecuteAddIn(Me)
        DicGrid = New ZenvoTo.RaltaLia.Infrastructure.Grid(Me)
        DicMerge = New ZenvoTo.RaltaLia.Infrastructure.DictMerge(Me, 0)
        DicValue = New ZenvoTo.RaltaLia.Infrastructure.DictValue(Me)
        DicValComment = New ZenvoTo.RaltaLia.Infrastructure.DictValueString(Me, 1)
        DicValExpression = New ZenvoTo.RaltaLia.Infrastructure.DictValueString(Me, 2)
        DicValData = New ZenvoTo.RaltaLia.Infrastructure.DictValueString(Me, 28)
        DicValIcon = New ZenvoTo.RaltaLia.Infrastructure.DictValueIcon(Me, 30)
        DicValCellToolTip = New ZenvoTo.RaltaLia.Infrastructure.DictValueString(Me, 35)
        ' The attribute dictionaries from here on also take FramePosition.NotFrame, including the
        ' frame color, width and compound-array ones.
        DicCanFocus = New ZenvoTo.RaltaLia.Infrastructure.DictBoolean(Me, 36, FramePosition.NotFrame)
        DicEditable = New ZenvoTo.RaltaLia.Infrastructure.DictBoolean(Me, 33, FramePosition.NotFrame)
        DicComboItem = New ZenvoTo.RaltaLia.Infrastructure.DictStringArray(Me, 31, FramePosition.NotFrame)
        DicFont = New ZenvoTo.RaltaLia.Infrastructure.DictFont(Me, 3, FramePosition.NotFrame)
        DicBackColor = New ZenvoTo.RaltaLia.Infrastructure.DictColor(Me, 4, FramePosition.NotFrame)
        DicVisible = New ZenvoTo.RaltaLia.Infrastructure.DictBoolean(Me, 5, FramePosition.NotFrame)
        DicHeight = New ZenvoTo.RaltaLia.Infrastructure.DictInt32(Me, 6, FramePosition.NotFrame)
        DicWidth = New ZenvoTo.RaltaLia.Infrastructure.DictInt32(Me, 7, FramePosition.NotFrame)
        DicAppearance = New ZenvoTo.RaltaLia.Infrastructure.DictInt32(Me, 8, FramePosition.NotFrame)
        DicBackColorGradient = New ZenvoTo.RaltaLia.Infrastructure.DictInt32(Me, 9, FramePosition.NotFrame)
        DicForeColor = New ZenvoTo.RaltaLia.Infrastructure.DictColor(Me, 10, FramePosition.NotFrame)
        DicStringFormat = New ZenvoTo.RaltaLia.Infrastructure.DictStringFormat(Me, 11, FramePosition.NotFrame)
        DicFormat = New ZenvoTo.RaltaLia.Infrastructure.DictString(Me, 12, FramePosition.NotFrame)
        DicResizing = New ZenvoTo.RaltaLia.Infrastructure.DictInt32(Me, 13, FramePosition.NotFrame)
        DicWallPaper = New ZenvoTo.RaltaLia.Infrastructure.DictImage(Me, 14, FramePosition.NotFrame)
        DicWallPaperMethod = New ZenvoTo.RaltaLia.Infrastructure.DictInt32(Me, 15, FramePosition.NotFrame)
        DicCellType = New ZenvoTo.RaltaLia.Infrastructure.DictInt32(Me, 29, FramePosition.NotFrame)
        DicIconSize = New ZenvoTo.RaltaLia.Infrastructure.DictInt32(Me, 32, FramePosition.NotFrame)
        DicImeMode = New ZenvoTo.RaltaLia.Infrastructure.DictInt32(Me, 34, FramePosition.NotFrame)
        DicMultiLine = New ZenvoTo.RaltaLia.Infrastructure.DictBoolean(Me, 37, FramePosition.NotFrame)
        DicFrameTopColor = New ZenvoTo.RaltaLia.Infrastructure.DictColor(Me, 16, FramePosition.NotFrame)
        DicFrameLeftColor = New ZenvoTo.RaltaLia.Infrastructure.DictColor(Me, 17, FramePosition.NotFrame)
        DicFrameBottomColor = New ZenvoTo.RaltaLia.Infrastructure.DictColor(Me, 18, FramePosition.NotFrame)
        DicFrameRightColor = New ZenvoTo.RaltaLia.Infrastructure.DictColor(Me, 19, FramePosition.NotFrame)
        DicFrameTopWidth = New ZenvoTo.RaltaLia.Infrastructure.DictInt32(Me, 20, FramePosition.NotFrame)
        DicFrameLeftWidth = New ZenvoTo.RaltaLia.Infrastructure.DictInt32(Me, 21, FramePosition.NotFrame)
        DicFrameBottomWidth = New ZenvoTo.RaltaLia.Infrastructure.DictInt32(Me, 22, FramePosition.NotFrame)
        DicFrameRightWidth = New ZenvoTo.RaltaLia.Infrastructure.DictInt32(Me, 23, FramePosition.NotFrame)
        DicFrameTopCompoundArray = New ZenvoTo.RaltaLia.Infrastructure.DictSingleArray(Me, 24, FramePosition.NotFrame)
        DicFrameLeftCompoundArray = New ZenvoTo.RaltaLia.Infrastructure.DictSingleArray(Me, 25, FramePosition.NotFrame)
        DicFrameBottomCompoundArray = New ZenvoTo.RaltaLia.Infrastructure.DictSingleArray(Me, 26, FramePosition.NotFrame)
        DicFrameRightCompoundArray = New ZenvoTo.RaltaLia.Infrastructure.DictSingleArray(Me, 27, FramePosition.NotFrame)
        ' Values, DefaultCell and the helpers after them come after the dictionaries in this
        ' order; keep that in mind if an added helper needs one of the others while it is being
        ' built.
        ValuesA = New ZenvoTo.RaltaLia.Infrastructure.Values(Me)
        DefaultCellStyleA = New ZenvoTo.RaltaLia.Infrastructure.DefaultCell(Me)
        DrawingA = New ZenvoTo.RaltaLia.Infrastructure.Drawing(Me)
        PrintingA = New ZenvoTo.RaltaLia.Infrastructure.Printing(Me)
        MouseA = New ZenvoTo.RaltaLia.Infrastructure.Mouse(Me)
        UserA = New ZenvoTo.RaltaLia.Infrastructure.User(Me)
        CommentPopUpA = New ZenvoTo.RaltaLia.Infrastructure.CommentPopUp(Me)
        FocusingA = New ZenvoTo.RaltaLia.Infrastructure.Focusing(Me)
        FunctionsA = New ZenvoTo.RaltaLia.Infrastructure.Functions(Me)

        ' The check-box editor is built in code and added to Controls here, so it exists before
        ' InitializeKfg sets its Enabled, Visible and FlatStyle.
        CheckBoxEditer = New ZenvoTo.RaltaLia.Infrastructure.MyCheckBox("CheckBoxEditer")
        Me.Controls.Add(CheckBoxEditer)

        SortingA = New ZenvoTo.RaltaLia.Infrastructure.Sorting(Me)
        CellToolTipA = New ZenvoTo.RaltaLia.Infrastructure.CellToolTip(Me)
        KsgOperationA = New ZenvoTo.RaltaLia.Infrastructure.KfgOperation(Me)
        ClipboardA = New ZenvoTo.RaltaLia.Infrastructure.KsClipboard(Me)

    End Sub
    ''' <summary>
    ''' Assigns starting values to the child controls and to the helpers built by SetNewClass. Any
    ''' of those helpers that is still Nothing when this runs would cause a NullReferenceException.
    ''' </summary>
    Private Sub InitializeKfg()
        Dim FrameCell As ZenvoTo.RaltaLia.Infrastructure.CellFrameStyle = Nothing
        ' Both scroll bars start hidden, out of the tab order, with Minimum and Maximum at 0, so
        ' they offer no range until something else widens it.
        HScrollBar1.Height = 16
        HScrollBar1.Visible = False
        HScrollBar1.TabStop = False
        HScrollBar1.Minimum = 0
        HScrollBar1.Maximum = 0
        VScrollBar1.Width = 16
        VScrollBar1.Visible = False
        VScrollBar1.TabStop = False
        VScrollBar1.Minimum = 0
        VScrollBar1.Maximum = 0
        LabelTip.AutoSize = True
        LabelTip.Hide()
        ' Both tip labels share the same pale RGB (247, 248, 250) background.
        LabelTip.BackColor = Color.FromArgb(247, 248, 250)
        LabelToolTip.AutoSize = True
        LabelToolTip.Visible = False
        LabelToolTip.BackColor = Color.FromArgb(247, 248, 250)
        ' The text, check-box and combo editors all start disabled and hidden; the text editor is
        ' multiline and borderless.
        TextBoxEditer.Enabled = False
        TextBoxEditer.Visible = False
        TextBoxEditer.Multiline = True
        TextBoxEditer.BorderStyle = BorderStyle.None
        CheckBoxEditer.Enabled = False
        CheckBoxEditer.Visible = False
        CheckBoxEditer.FlatStyle = FlatStyle.Standard
        ComboBoxEditer.Enabled = False
        ComboBoxEditer.Visible = False
        ComboBoxEditer.FlatStyle = FlatStyle.Standard
        LabelComboBack.Visible = False
        LabelComboBack.Text = ""
        LabelComboBack.BorderStyle = BorderStyle.None
        LabelComboBack.AutoSize = False
        LabelComboBack.Enabled = False
        ' Both timers start stopped. TimerBlinking_Tick below only forwards to FocusingA, so the
        ' blinking interval set later has no effect until the timer is enabled.
        TimerDrag.Enabled = False
        TimerBlinking.Enabled = False
        DrawWithScrollingA = True
        ' ProductName is joined with no separator, so a product name of "RaltaLia" gives
        ' "RaltaLiaDocument".
        PrintDocument.DocumentName = Me.ProductName & "Document"

        ' Defaults for cells with no value of their own: editable, focusable, 60 by 24, white
        ' background, the control's font and fore color, sunken frame, and text box type.
        With DefaultCellStyleA
            .Editable = True
            .CanFocus = True
            .Height = 24
            .Width = 60
            .BackColor = Color.White
            .ForeColor = Me.ForeColor
            .Appearance = CellFrameAppearance.Sunken
            .BackColorGradient = BackColorGradient.None
            .Visible = True
            .Resizing = ResizingMethods.Both
            .TextStyle.Font = Me.Font
            .TextStyle.StringFormat = New StringFormat
            .TextStyle.Alignment = StringAlignmentHV.NearCenter
            .WallPaperPosition = WallPaperPositions.CenterAdjust
            .CellType = CellTypes.TextBox
            .IconSize = IconSizes.ResizeOriginSize
            .ComboItem = Nothing
            .ImeMode = System.Windows.Forms.ImeMode.NoControl
            .MultiLine = False

            ' The loop picks the frame sides in the order top, left, right, bottom and gives each
            ' the same style: width 1, LightBlue, and no compound array.
            Dim I As Integer
            For I = 0 To 3
                Select Case I
                    Case 0
                        FrameCell = .TopFrameStyle
                    Case 1
                        FrameCell = .LeftFrameStyle
                    Case 2
                        FrameCell = .RightFrameStyle
                    Case 3
                        FrameCell = .BottomFrameStyle
                End Select
                With FrameCell
                    .Width = 1
                    .Color = Color.LightBlue
                    .CompoundArray = Nothing
                End With
            Next I
        End With

        ' The grid starts with no fixed rows or columns and both scroll bars allowed. Its
        ' all-frame style is a solid LightBlue line of width 1 with no dash pattern and a dash
        ' offset of 0.
        With DicGrid
            .Appearance = GridFrameAppearance.Sunken
            .WallPaperMethodA = WallPaperPositions.CenterAdjust
            .FixedCols = 0
            .FixedRows = 0
            .HScrollBarEnabled = True
            .VScrollBarEnabled = True
            .AllFrameStyle.Width = 1
            .AllFrameStyle.Color = Color.LightBlue
            .AllFrameStyle.CompoundArray = Nothing
            .AllFrameStyle.DashOffset = 0.0!
            .AllFrameStyle.DashPattern = Nothing
            .AllFrameStyle.DashStyle = System.Drawing.Drawing2D.DashStyle.Solid
        End With
        ' Mouse defaults: both resize directions are allowed, the drag timer interval is 200, and
        ' the scroll-bar, size-adjuster and cell tool tips are all turned on.
        With MouseA
            .SizeAdjuster.MaximumWidthRatio = 90
            .SizeAdjuster.DrawWithResizing = True
            .SizeAdjusterA.Space = 1
            .DragA.TimerIntervalA = 200
            .Resizing = ResizingMethods.Both
            .CanShowCellToolTip = True
            .ScrollBarTipVisible = True
            .SizeAdjusterTipVisible = True
        End With
        ' Scroll steps are 20 for a large change and 1 for a small one on both bars. The two
        ' gradient arrays are written at indexes 0 to 2, so each must already hold at least three
        ' elements.
        With DrawingA
            .VScrollBarLargeChange = 20
            .VScrollBarSmallChange = 1
            .HScrollBarLargeChange = 20
            .HScrollBarSmallChange = 1
            .PriorityLine = HV.Horizontal
            .ShadowColorRatio = -0.3!
            .BrightColorRatio = 0.5!
            .BrightBackColorGradient(0) = -0.3!
            .BrightBackColorGradient(1) = -0.1!
            .BrightBackColorGradient(2) = 0.3!
            .ShadowBackColorGradient(0) = -0.1!
            .ShadowBackColorGradient(1) = -0.2!
            .ShadowBackColorGradient(2) = -0.4!
            .BarColor = Color.Lime
            .Panning = True
        End With
        ' The comment pop-up uses a multiline LightYellow text box inside an AliceBlue border. It
        ' starts hidden, shows a close button, and draws a black arrow of width 1.
        With CommentPopUpA
            .FloatingTextBox.BorderColor = System.Drawing.Color.AliceBlue
            .FloatingTextBox.Visible = False
            .FloatingTextBox.BorderAreaColor = System.Drawing.Color.AliceBlue
            .FloatingTextBox.TextBox.Multiline = True
            .FloatingTextBox.TextBox.BackColor = System.Drawing.Color.LightYellow
            .ArrowColor = System.Drawing.Color.Black
            .ArrowWidth = 1
            .CloseButtonVisible = True
        End With
        ' Focusing defaults: the focus frame is black with a line width of 2, cut/copy frames are
        ' red, and selection follows ranges. Editing starts on a double click or by typing
        ' directly, focus moves to the right, and the headers of the selected row and column are
        ' shown in Orange.
        With FocusingA
            .BlinkingInterval = 800
            .RectBackColorA = Color.Lavender
            .RectFlameColorA = Color.Black
            .CutCopyFlameColorA = Color.Red
            .RectLineWidthA = 2
            .Fill = False
            .FocusingMethod = FocusingMethods.ByRange
            .SelectionMethod = SelectionMethods.NotUse
            .ReflectionBackColor = True
            .ReflectionForeColor = True
            .ReflectionFont = True
            .EnterEditableMethod = EnterEditableMethods.EnterEditableByDoubleClickAndDirect
            .MovingDirectionOfFocus = MovingDirectionFocus.Right
            .SelectedColHeader = True
            .SelectedRowHeader = True
            .SelectedColHeaderColor = Color.Orange
            .SelectedRowHeaderColor = Color.Orange
            .UpdateOnLeaveA = True
        End With
        ' Sorting by mouse is off by default; when it is turned on, it compares values as strings
        ' and reuses the last order.
        With SortingA
            .SortByMouse = SortByMouseMethods.none
            .SortTypeByMouse = SortType.ByString
            .UseLastOrder = True
        End With
    End Sub
    ''' <summary>
    ''' The three fields are set before InitializeComponent, so they already hold their values while
    ''' the designer components are built. SetNewClass then has to run before InitializeKfg, as
    ''' explained above.
    ''' </summary>
    Public Sub New()

        Me.DeleteRatio = 2
        ' Four-element Single array with values 0, 0, 0 and 1, kept on the control as
        ' CompoundArrayNothing.
        Me.CompoundArrayNothing = New Single() {0.0!, 0.0!, 0.0!, 1.0!}
        Me.SeqPriorityOrderA = 0

        ' この呼び出しは Windows フォーム デザイナで必要です。
        InitializeComponent()

        OSMajorVersion = System.Environment.OSVersion.Version.Major
        ' Turns off the framework's automatic double buffering for this control.
        DoubleBuffered = False
        SetNewClass()
        Me.InitializeKfg()
        ' Puts the key-preview text box at Top -30, above the control's client area, so it stays
        ' out of view while remaining a child control.
        TextBoxKeyPreview.Left = 0
        TextBoxKeyPreview.Top = -30
    End Sub
    ''' <summary>
    ''' Sends double clicks to FocusingA. OnDoubleClick below handles the same MyBase.DoubleClick
    ''' event, so one double click reaches both methods.
    ''' </summary>
    Private Sub RaltaLia_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.DoubleClick
        FocusingA.DoubleClick()
    End Sub
    ''' <summary>
    ''' Key down, key press and key up each go straight to FocusingA along with the original sender
    ''' and arguments.
    ''' </summary>
    Private Sub RaltaLia_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        FocusingA.KeyDown(sender, e)
    End Sub
    Private Sub RaltaLia_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        FocusingA.KeyPress(sender, e)
    End Sub
    Private Sub RaltaLia_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        FocusingA.KeyUp(sender, e)
    End Sub
    ''' <summary>
    ''' At design time only a design-mode placeholder is drawn and the method returns early. At run
    ''' time the grid is redrawn first and then the comment pop-up's line is drawn.
    ''' </summary>
    Private Sub RaltaLia_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        If Me.DesignMode Then
            DrawingA.DrawForDesignMode()
            Return
        End If
        DrawingA.ReDraw()
        CommentPopUpA.DrawLine()
    End Sub
    Private Sub RaltaLia_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.MouseLeave
    End Sub
    ''' <summary>
    ''' Each tick of the blinking timer is handed to FocusingA.
    ''' </summary>
    Private Sub TimerBlinking_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimerBlinking.Tick
        FocusingA.TimerBlinking()
    End Sub
    ''' <summary>
    ''' Forwards cursor changes from the control, both scroll bars and the text editor with the
    ''' original sender, so subscribers can tell which one changed.
    ''' </summary>
    Private Sub OnCursorChanged(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.CursorChanged, VScrollBar1.CursorChanged, HScrollBar1.CursorChanged, TextBoxEditer.CursorChanged
        RaiseEvent CursorChanged(sender, e)
    End Sub

    ''' <summary>
    ''' The cell in the event arguments is read from MouseA before MouseA handles this press.
    ''' DrawingA sees the press even before the control is created; if it is not yet created,
    ''' MouseA, sorting and subscribers are all skipped.
    ''' </summary>
    Private Sub OnMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown
        Dim CellMouseEvent As New ZenvoTo.RaltaLia.CellMouseEventArgs(e.Button, e.Clicks, e.X, e.Y, e.Delta, MouseA.Row, MouseA.Col)
        DrawingA.Ckg_MouseDown(sender, e)
        If Not Me.Created Then Exit Sub
        MouseA.Ckg_MouseDown(sender, e)
        SortingA.MouseDown(sender, e)
        RaiseEvent MouseDown(sender, CellMouseEvent)
    End Sub
    ''' <summary>
    ''' Click, double-click, mouse-up and wheel events use the same wrapper, which adds MouseA's
    ''' current Row and Col to the standard mouse data.
    ''' </summary>
    Private Sub OnMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseClick
        Dim CellMouseEvent As New ZenvoTo.RaltaLia.CellMouseEventArgs(e.Button, e.Clicks, e.X, e.Y, e.Delta, MouseA.Row, MouseA.Col)
        RaiseEvent MouseClick(sender, CellMouseEvent)
    End Sub
    Private Sub OnMouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDoubleClick
        Dim CellMouseEvent As New ZenvoTo.RaltaLia.CellMouseEventArgs(e.Button, e.Clicks, e.X, e.Y, e.Delta, MouseA.Row, MouseA.Col)
        RaiseEvent MouseDoubleClick(sender, CellMouseEvent)
    End Sub
    Private Sub OnMouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
        Dim CellMouseEvent As New ZenvoTo.RaltaLia.CellMouseEventArgs(e.Button, e.Clicks, e.X, e.Y, e.Delta, MouseA.Row, MouseA.Col)
        MouseA.Ckg_MouseMove(sender, e)
        ' Comes after MouseA.Ckg_MouseMove, so errors there still propagate, while exceptions
        ' thrown by MouseMove subscribers are ignored and execution moves on.
        On Error Resume Next
        RaiseEvent MouseMove(sender, CellMouseEvent)
    End Sub
    Private Sub OnMouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseUp
        Dim CellMouseEvent As New ZenvoTo.RaltaLia.CellMouseEventArgs(e.Button, e.Clicks, e.X, e.Y, e.Delta, MouseA.Row, MouseA.Col)
        MouseA.Ckg_MouseUp(sender, e)
        RaiseEvent MouseUp(sender, CellMouseEvent)
    End Sub
    Private Sub OnMouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseWheel
        Dim CellMouseEvent As New ZenvoTo.RaltaLia.CellMouseEventArgs(e.Button, e.Clicks, e.X, e.Y, e.Delta, MouseA.Row, MouseA.Col)
        MouseA.Ckg_MouseWheel(sender, e)
        RaiseEvent MouseWheel(sender, CellMouseEvent)
    End Sub
    ''' <summary>
    ''' Click subscribers receive the current focus range as two corners, (Row1, Col1) and (Row2,
    ''' Col2), taken from FocusingA, rather than the mouse position.
    ''' </summary>
    Private Sub OnClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Click
        Dim Cell As New ZenvoTo.RaltaLia.CellsEventArgs(FocusingA.Row1, FocusingA.Col1, FocusingA.Row2, FocusingA.Col2)
        RaiseEvent Click(sender, Cell)
    End Sub
    ''' <summary>
    ''' RaltaLia_DoubleClick also handles MyBase.DoubleClick, so one double click runs
    ''' FocusingA.DoubleClick as well as raising this event.
    ''' </summary>
    Private Sub OnDoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.DoubleClick
        Dim Cell As New ZenvoTo.RaltaLia.CellsEventArgs(FocusingA.Row1, FocusingA.Col1, FocusingA.Row2, FocusingA.Col2)
        RaiseEvent DoubleClick(sender, Cell)
    End Sub
    ''' <summary>
    ''' Friend, so that other code in the same assembly can raise Drawn through the control; the
    ''' sender and arguments are passed on unchanged.
    ''' </summary>
    Friend Sub OnDrawn(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent Drawn(sender, e)
    End Sub

End Class
