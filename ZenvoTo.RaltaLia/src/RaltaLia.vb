' Builds a grid user control. InitializeComponent creates the scroll bars, the text, combo and
' floating-text editors, labels, two timers, a context menu and a print document, then adds the
' controls between SuspendLayout and ResumeLayout. Friend fields hold per-cell dictionaries
' (value, comment, font, colors, frame widths) and helper objects for values, drawing, mouse,
' focus, printing and sorting, so other classes in the assembly can reach one grid's state. Public
' events expose cell-level mouse actions and the events of the editors, comment popup, scroll
' bars, print document, tooltip, context menu and clipboard. The mouse and click events are
' Shadows, so only a reference typed as RaltaLia reaches them; a UserControl-typed reference gets
' the base events.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Text
Imports System.Windows.Forms
Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices
Imports System.Drawing.Printing
Imports System.Resources

Imports ZenvoTo.RaltaLia.Infrastructure

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
<System.Drawing.ToolboxBitmap(GetType(RaltaLia), "RaltaLiaIcon")> _
Partial Public Class RaltaLia
    Inherits System.Windows.Forms.UserControl

    'UserControl はコンポーネント登録クラスをオーバーライドして、コンポーネント一覧をクリーンアップします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' components is only assigned inside InitializeComponent, so the Nothing check covers a
        ' control whose construction stopped before that. When disposing is False (the finalizer
        ' path), managed members are left alone.
        If disposing AndAlso components IsNot Nothing Then
            ' Disposes TimerDrag, TimerBlinking and ContextMenuStrip1, the three components
            ' constructed with this container as their owner.
            components.Dispose()
        End If
        ' Runs after the container is released. The base call disposes each control in Controls,
        ' which covers the scroll bars, editors, labels and key-preview text box added in
        ' InitializeComponent.
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.VScrollBar1 = New System.Windows.Forms.VScrollBar()
        Me.HScrollBar1 = New System.Windows.Forms.HScrollBar()
        Me.TimerDrag = New System.Windows.Forms.Timer(Me.components)
        Me.TextBoxEditer = New System.Windows.Forms.TextBox()
        Me.ComboBoxEditer = New System.Windows.Forms.ComboBox()
        Me.LabelComboBack = New System.Windows.Forms.Label()
        Me.PrintDocument = New System.Drawing.Printing.PrintDocument()
        Me.KsFloatingTextBox = New KsFloatingTextBox()
        Me.TimerBlinking = New System.Windows.Forms.Timer(Me.components)
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.TextBoxKeyPreview = New System.Windows.Forms.TextBox()
        Me.LabelTip = New System.Windows.Forms.Label()
        Me.LabelToolTip = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'VScrollBar1
        '
        Me.VScrollBar1.Location = New System.Drawing.Point(422, 85)
        Me.VScrollBar1.Name = "VScrollBar1"
        Me.VScrollBar1.Size = New System.Drawing.Size(16, 117)
        Me.VScrollBar1.TabIndex = 0
        '
        'HScrollBar1
        '
        Me.HScrollBar1.Location = New System.Drawing.Point(179, 381)
        Me.HScrollBar1.Name = "HScrollBar1"
        Me.HScrollBar1.Size = New System.Drawing.Size(125, 16)
        Me.HScrollBar1.TabIndex = 1
        '
        'TimerDrag
        '
        '
        'TextBoxEditer
        '
        Me.TextBoxEditer.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBoxEditer.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TextBoxEditer.Location = New System.Drawing.Point(79, 101)
        Me.TextBoxEditer.Multiline = True
        Me.TextBoxEditer.Name = "TextBoxEditer"
        Me.TextBoxEditer.Size = New System.Drawing.Size(85, 19)
        Me.TextBoxEditer.TabIndex = 3
        Me.TextBoxEditer.Text = "TextBoxEditer"
        '
        'ComboBoxEditer
        '
        Me.ComboBoxEditer.FormattingEnabled = True
        Me.ComboBoxEditer.Location = New System.Drawing.Point(79, 20)
        Me.ComboBoxEditer.Name = "ComboBoxEditer"
        Me.ComboBoxEditer.Size = New System.Drawing.Size(111, 20)
        Me.ComboBoxEditer.TabIndex = 5
        Me.ComboBoxEditer.Text = "ComboBoxEditer"
        '
        'LabelComboBack
        '
        Me.LabelComboBack.AutoSize = True
        Me.LabelComboBack.Enabled = False
        Me.LabelComboBack.Location = New System.Drawing.Point(77, 158)
        Me.LabelComboBack.Name = "LabelComboBack"
        Me.LabelComboBack.Size = New System.Drawing.Size(93, 12)
        Me.LabelComboBack.TabIndex = 6
        Me.LabelComboBack.Text = "LabelComboBack"
        '
        'PrintDocument
        '
        '
        'KsFloatingTextBox
        '
        Me.KsFloatingTextBox.BorderAreaColor = System.Drawing.Color.WhiteSmoke
        Me.KsFloatingTextBox.BorderColor = System.Drawing.Color.Black
        Me.KsFloatingTextBox.CloseButtonVisible = False
        Me.KsFloatingTextBox.DotColor = System.Drawing.Color.Black
        Me.KsFloatingTextBox.Location = New System.Drawing.Point(79, 46)
        Me.KsFloatingTextBox.Name = "KsFloatingTextBox"
        Me.KsFloatingTextBox.Size = New System.Drawing.Size(125, 49)
        Me.KsFloatingTextBox.TabIndex = 0
        Me.KsFloatingTextBox.TextValue = "KsFloatingTextBox1"
        '
        'TimerBlinking
        '
        Me.TimerBlinking.Interval = 1000
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(61, 4)
        '
        'TextBoxKeyPreview
        '
        Me.TextBoxKeyPreview.Location = New System.Drawing.Point(0, 3)
        Me.TextBoxKeyPreview.Name = "TextBoxKeyPreview"
        Me.TextBoxKeyPreview.Size = New System.Drawing.Size(71, 19)
        Me.TextBoxKeyPreview.TabIndex = 8
        '
        'LabelTip
        '
        Me.LabelTip.AutoSize = True
        Me.LabelTip.Location = New System.Drawing.Point(85, 227)
        Me.LabelTip.Name = "LabelTip"
        Me.LabelTip.Size = New System.Drawing.Size(48, 12)
        Me.LabelTip.TabIndex = 9
        Me.LabelTip.Text = "LabelTip"
        '
        'LabelToolTip
        '
        Me.LabelToolTip.AutoSize = True
        Me.LabelToolTip.Location = New System.Drawing.Point(104, 269)
        Me.LabelToolTip.Name = "LabelToolTip"
        Me.LabelToolTip.Size = New System.Drawing.Size(70, 12)
        Me.LabelToolTip.TabIndex = 10
        Me.LabelToolTip.Text = "LabelToolTip"
        '
        'RaltaLia
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.LabelToolTip)
        Me.Controls.Add(Me.LabelTip)
        Me.Controls.Add(Me.TextBoxKeyPreview)
        Me.Controls.Add(Me.ComboBoxEditer)
        Me.Controls.Add(Me.KsFloatingTextBox)
        Me.Controls.Add(Me.TextBoxEditer)
        Me.Controls.Add(Me.HScrollBar1)
        Me.Controls.Add(Me.VScrollBar1)
        Me.Controls.Add(Me.LabelComboBack)
        Me.Name = "RaltaLia"
        Me.Size = New System.Drawing.Size(447, 397)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    ''' <summary>
    ''' WithEvents lets Handles clauses in this class bind to the combo. Assigning another instance
    ''' to the field detaches those handlers from the old object and attaches them to the new one.
    ''' </summary>
    Friend WithEvents ComboBoxEditer As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' Created with Enabled False and AutoSize True, so it takes no input and sizes itself to its
    ''' text. It is added to Controls last, which puts it at the back of the z-order.
    ''' </summary>
    Friend WithEvents LabelComboBack As System.Windows.Forms.Label
    ''' <summary>
    ''' A component rather than a control, so it has no location and is not in Controls. The
    ''' PrintDocument_ events below use the same handler types as its PrintPage, BeginPrint,
    ''' EndPrint, QueryPageSettings and Disposed events.
    ''' </summary>
    Friend WithEvents PrintDocument As System.Drawing.Printing.PrintDocument
    ''' <summary>
    ''' Interval is 1000 ms, so once enabled it ticks at most once a second. InitializeComponent
    ''' never sets Enabled, so the timer starts stopped.
    ''' </summary>
    Friend WithEvents TimerBlinking As System.Windows.Forms.Timer
    ''' <summary>
    ''' Owned by the components container and released in Dispose. InitializeComponent does not
    ''' assign it to the control's ContextMenuStrip property.
    ''' </summary>
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    ''' <summary>
    ''' Placed near the top-left corner at (0, 3) and added to Controls before the editors, so it
    ''' sits above them in the z-order where they overlap.
    ''' </summary>
    Friend WithEvents TextBoxKeyPreview As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Both tip labels are AutoSize and are the first two children added to Controls, so they lie
    ''' in front of every other child where they overlap.
    ''' </summary>
    Friend WithEvents LabelTip As System.Windows.Forms.Label
    Friend WithEvents LabelToolTip As System.Windows.Forms.Label


#Region "PrivateField"
    'インターフェース------------------------------------------------------------------------------
    '--キーボード
    Friend LastImeModeA As ImeMode

    '--第二タッチパネルおよびトラックパッド(KsgIFTrackPadクラスで参照)
    Friend OSMajorVersion As Integer

    'その他----------------------------------------------------------------------------------------
    '--リソース
    Friend ResMan As ResourceManager

    '--アドインの実行(KsgConfigurationクラスで参照)
    Friend ExecuteAddInA As Infrastructure.ExecuteAddIn

    '--関数(KsgAddInSysCom、KsgClipboard、KsgCalculate、KsgConfigurationクラスで宣言)

    '-----KsgClipboard → KsgAddInSysComクラスで宣言
    Friend ZenneRen As Infrastructure.ZenneRen

    ''' <summary>
    ''' Unlike the text and combo editors, InitializeComponent never creates this editor. It stays
    ''' Nothing until it is assigned, and its Handles bindings attach only at that assignment.
    ''' </summary>
    Friend WithEvents CheckBoxEditer As MyCheckBox
    'クリップボード
    Friend ClipboardA As Infrastructure.KsClipboard


    Friend KsgOperationA As KfgOperation

    '--削除比率
    Friend DeleteRatio As Integer

    '--空の「Single」配列を表す「float」配列
    Friend CompoundArrayNothing() As Single

    'ディクショナリ--------------------------------------------------------------------------------
    'keyにセルのポイント、valueにセルのインスタンスデータを持っている
    Friend DicGrid As Grid

    '結合の左上セルから、右下方向にポイント座標を+方向にデータを保持している
    'keyにセルのポイント、valueにセルの結合状態を持っている
    Friend DicMerge As DictMerge

    '以下のディクショナリのキーについて------------------------------------------------------------
    '--キーはすべてKsgCellsDataクラスと対応している。またKsgCellクラスのプロパティで定義されたものと基本的に対応している
    '--キーにはPointクラスが利用されている

    '以下、キー、バリュー型がKsgCellsDataのプロパティで定義されている順に定義する------------------------------------------------

    '--KsgCellsDataクラスのプロパティに対応
    '    結合の左上セルから、右下方向にポインタ座標で定義(記録されるデータは結合の左上セル座標ではない)

    'バリュー型がString
    Friend DicValue As Infrastructure.DictValue
    ''' <summary>
    ''' Like DicValue, these hold String values, but in the DictValueString type. The comment,
    ''' expression and data texts each get their own dictionary instead of sharing DicValue.
    ''' </summary>
    Friend DicValComment As Infrastructure.DictValueString
    Friend DicValExpression As Infrastructure.DictValueString
    Friend DicValData As Infrastructure.DictValueString

    'バリュー型がIcon
    Friend DicValIcon As Infrastructure.DictValueIcon


    'バリュー型がString
    Friend DicValCellToolTip As Infrastructure.DictValueString

    'バリュー型がBoolean、キーがPoint以外
    Friend DicCanFocus As Infrastructure.DictBoolean
    ''' <summary>
    ''' DicCanFocus and DicEditable are separate Boolean dictionaries, so whether a cell can take
    ''' focus and whether it can be edited are stored as two independent settings.
    ''' </summary>
    Friend DicEditable As Infrastructure.DictBoolean

    'バリュー型がString、キーがPoint以外
    Friend DicComboItem As DictStringArray
    ''' <summary>
    ''' The value type of each dictionary here follows its Dict class name: DictFont for fonts,
    ''' DictColor for back and fore colors, DictBoolean for visibility, and DictInt32 for height,
    ''' width, appearance and gradient.
    ''' </summary>
    Friend DicFont As Infrastructure.DictFont
    Friend DicBackColor As Infrastructure.DictColor
    Friend DicVisible As Infrastructure.DictBoolean
    Friend DicHeight As Infrastructure.DictInt32
    Friend DicWidth As Infrastructure.DictInt32
    Friend DicAppearance As Infrastructure.DictInt32
    Friend DicBackColorGradient As Infrastructure.DictInt32
    Friend DicForeColor As Infrastructure.DictColor
    ''' <summary>
    ''' DicStringFormat and DicFormat use different value types: DictStringFormat for the former and
    ''' a plain DictString for the latter. Keep them apart when storing or reading.
    ''' </summary>
    Friend DicStringFormat As Infrastructure.DictStringFormat
    Friend DicFormat As Infrastructure.DictString

    'バリュー型がInteger,、キーがPointkm
    Friend DicResizing As Infrastructure.DictInt32

    'バリュー型がImage、キーがPointkm
    Friend DicWallPaper As Infrastructure.DictImage

    'バリュー型がInteger、キーがPoint
    Friend DicWallPaperMethod As Infrastructure.DictInt32
    ''' <summary>
    ''' Cell type and icon size are stored as Int32 values rather than typed values.
    ''' </summary>
    Friend DicCellType As Infrastructure.DictInt32
    Friend DicIconSize As Infrastructure.DictInt32

    ''' <summary>
    ''' IME mode is stored per key as Int32, while LastImeModeA holds a typed ImeMode, so moving a
    ''' value between the two crosses types.
    ''' </summary>
    Friend DicImeMode As Infrastructure.DictInt32

    ''' <summary>
    ''' Multiline is a Boolean per key, like DicVisible, DicCanFocus and DicEditable.
    ''' </summary>
    Friend DicMultiLine As Infrastructure.DictBoolean

    ''' <summary>
    ''' Frame color is kept per side in four dictionaries, so one cell can have, for example, a
    ''' black top edge and a gray left edge.
    ''' </summary>
    Friend DicFrameTopColor As Infrastructure.DictColor
    Friend DicFrameLeftColor As Infrastructure.DictColor
    Friend DicFrameBottomColor As Infrastructure.DictColor
    Friend DicFrameRightColor As Infrastructure.DictColor
    ''' <summary>
    ''' Frame width is kept per side as Int32, parallel to the four color dictionaries above. A
    ''' side's full frame setting spans both its color and width entries.
    ''' </summary>
    Friend DicFrameTopWidth As Infrastructure.DictInt32
    Friend DicFrameLeftWidth As Infrastructure.DictInt32
    Friend DicFrameBottomWidth As Infrastructure.DictInt32
    Friend DicFrameRightWidth As Infrastructure.DictInt32

    ''' <summary>
    ''' Per-side Single arrays, the same type as CompoundArrayNothing, the empty Single array field
    ''' declared earlier. Like color and width, each of the four sides has its own dictionary.
    ''' </summary>
    Friend DicFrameTopCompoundArray As Infrastructure.DictSingleArray
    Friend DicFrameLeftCompoundArray As Infrastructure.DictSingleArray
    Friend DicFrameBottomCompoundArray As Infrastructure.DictSingleArray
    Friend DicFrameRightCompoundArray As Infrastructure.DictSingleArray


    '以下、KsgCellクラスのプロパティで定義されている順に定義する----------------------------------------------------------------

    'グリッド内の値(テキストやコメントなど)を操作するインスタンス
    Friend ValuesA As Infrastructure.Values

    'デフォルトセル
    Private DefaultCellStyleA As Infrastructure.DefaultCell

    'グリッド上に描画するインスタンス
    Friend DrawingA As Infrastructure.Drawing

    'マウス操作(アーキテクチャ)
    Friend MouseA As Infrastructure.Mouse

    'ユーザー操作(アーキテクチャ) 
    Friend UserA As Infrastructure.User

    'コメントポップアップ(アーキテクチャ)
    Friend CommentPopUpA As Infrastructure.CommentPopUp

    'セルヒント(アーキテクチャ)
    Friend CellToolTipA As Infrastructure.CellToolTip

    'フォーカス遷移(アーキテクチャ)
    Friend FocusingA As Infrastructure.Focusing

    '関数
    Private FunctionsA As Infrastructure.Functions

    '-----その他
    Friend DrawWithScrollingA As Boolean

    'シーケンシャルデータの優先順位
    Private SeqPriorityOrderA As Integer


    ''' <summary>
    ''' Private, unlike the Friend helpers above, so only code of this class, across all its partial
    ''' files, can reach the printing helper.
    ''' </summary>
    Private PrintingA As Infrastructure.Printing

    ''' <summary>
    ''' Private like PrintingA, so only this class reaches the sorting helper. AfterSort and
    ''' BeforeSort, declared above, carry SortEventHandler to the host.
    ''' </summary>
    Private SortingA As Infrastructure.Sorting
#End Region

#Region "InputOutput"

#Region "InputOutput_Registration of events"
#Region "InputOutput_Registration of events_Mouse"

    '-----セルのマウス操作関連のイベント--------------------------------------------------

    'セルをMouseDown
    Public Shadows Event MouseDown As CellMouseEventHandler

    'セルをClick
    Public Shadows Event MouseClick As CellMouseEventHandler

    'セルをDobuleClick
    Public Shadows Event MouseDoubleClick As CellMouseEventHandler

    'MouseMove
    Public Shadows Event MouseMove As CellMouseEventHandler

    'MouseUp
    Public Shadows Event MouseUp As CellMouseEventHandler

    'MouseWheel
    Public Shadows Event MouseWheel As CellMouseEventHandler

    'チェックボックスセルをClick
    Public Shadows Event Click As CellsEventHandler

    'チェックボックスセルをDoubleClick
    Public Shadows Event DoubleClick As CellsEventHandler

    'カーソルポイント変更関連

    'カーソルの座標が変更された
    Public Event CursorChanged As EventHandler

    '描画された
    Public Shadows Event Drawn As EventHandler

    '選択セル変更関連

    'セルの値を変更後
    Public Event AfterCellChange As CellChangeEventHandler

    'セルの値を変更前
    Public Event BeforeCellChange As CellChangeEventHandler

    '入力可能
    Public Event EnterEditable As EnterEditableEventHandler

    '入力終了
    Public Event ExitEditable As ExitEditableEventHandler

    '入力終了後
    Public Event ExitedEditable As ExitEditableEventHandler

    '-----セル自体の変更のイベント--------------------------------------------------------

    'セル変更関連

    'セルのサイズ変更後
    Public Event AfterCellResize As ResizeEventHandler

    'セル変更関連

    'セルのサイズ変更前
    Public Event BeforeCellResize As ResizeEventHandler

    'マウスがセル上を移動した
    Public Event MouseMoveCell As CellEventHandler

    'TopRowLeftColチェンジ関連

    'TopRowLeftColが変更された
    Public Event TopRowLeftColChange As CellEventHandler

    'ソート後
    Public Event AfterSort As SortEventHandler

    'ソート前
    Public Event BeforeSort As SortEventHandler

    '-----コメントポップアップ〜Ks.KsgCommentPopUp関連
    '----------------------------------------------------------------------------------------------

#Region "CommentPopUp"
    '****************************************************************************************************
    'CommentPopUp関連
    '****************************************************************************************************

    Public Event CommentPopUp_Click As EventHandler


    ''' <summary>
    ''' These popup events use the stock EventHandler, InvalidateEventHandler or MouseEventHandler,
    ''' so handlers receive the same argument types as on an ordinary control.
    ''' </summary>
    Public Event CommentPopUp_DoubleClick As EventHandler


    Public Event CommentPopUp_Enter As EventHandler


    Public Event CommentPopUp_GotFocus As EventHandler


    ''' <summary>
    ''' InvalidateEventHandler passes InvalidateEventArgs, whose InvalidRect gives the area that
    ''' needs repainting.
    ''' </summary>
    Public Event CommentPopUp_Invalidated As System.Windows.Forms.InvalidateEventHandler


    Public Event CommentPopUp_Leave As EventHandler


    Public Event CommentPopUp_LostFocus As EventHandler


    Public Event CommentPopUp_MouseCaptureChanged As EventHandler


    ''' <summary>
    ''' MouseEventArgs carries the button, click count, location and wheel delta.
    ''' </summary>
    Public Event CommentPopUp_MouseClick As System.Windows.Forms.MouseEventHandler


    Public Event CommentPopUp_MouseDoubleClick As System.Windows.Forms.MouseEventHandler


    Public Event CommentPopUp_MouseDown As System.Windows.Forms.MouseEventHandler

    'MouseEvents関連
    Public Event CommentPopUp_MouseEnter As EventHandler

    'MouseEvents関連
    Public Event CommentPopUp_MouseHover As EventHandler

    'MouseEvents関連
    Public Event CommentPopUp_MouseLeave As EventHandler


    Public Event CommentPopUp_MouseMove As System.Windows.Forms.MouseEventHandler


    Public Event CommentPopUp_MouseUp As System.Windows.Forms.MouseEventHandler


    ''' <summary>
    ''' MouseEventArgs.Delta is the wheel amount, a multiple of 120 per notch on a standard wheel,
    ''' positive when rolled away from the user.
    ''' </summary>
    Public Event CommentPopUp_MouseWheel As System.Windows.Forms.MouseEventHandler


    Public Event CommentPopUp_Move As EventHandler


    Public Event CommentPopUp_Resize As EventHandler


    Public Event CommentPopUp_VisibleChanged As EventHandler


    ''' <summary>
    ''' The enter, exit and exited editing events use their own handler types and mirror the grid's
    ''' EnterEditable, ExitEditable and ExitedEditable trio. ExitEditable and ExitedEditable share
    ''' ExitCommentEditableHandler.
    ''' </summary>
    Public Event CommentPopUp_EnterEditable As EnterCommentEditableHandler


    Public Event CommentPopUp_ExitEditable As ExitCommentEditableHandler


    Public Event CommentPopUp_ExitedEditable As ExitCommentEditableHandler


    ''' <summary>
    ''' The TextBox-prefixed events are named apart from the popup's own events above, so a handler
    ''' can tell a text-box click from a popup click.
    ''' </summary>
    Public Event CommentPopUp_TextBoxClick As EventHandler


    Public Event CommentPopUp_TextBoxDoubleClick As EventHandler


    Public Event CommentPopUp_TextBoxDragDrop As System.Windows.Forms.DragEventHandler


    Public Event CommentPopUp_TextBoxDragEnter As System.Windows.Forms.DragEventHandler


    Public Event CommentPopUp_TextBoxDragLeave As EventHandler


    Public Event CommentPopUp_TextBoxDragOver As System.Windows.Forms.DragEventHandler


    Public Event CommentPopUp_TextBoxEnter As EventHandler


    ''' <summary>
    ''' GiveFeedback is raised during a drag, where the handler can choose the cursor shown for the
    ''' current drop effect.
    ''' </summary>
    Public Event CommentPopUp_TextBoxGiveFeedback As System.Windows.Forms.GiveFeedbackEventHandler


    Public Event CommentPopUp_TextBoxGotFocus As EventHandler


    Public Event CommentPopUp_TextBoxInvalidated As System.Windows.Forms.InvalidateEventHandler


    ''' <summary>
    ''' KeyDown and KeyUp carry a KeyEventArgs with key code and modifiers. KeyPress, declared next,
    ''' carries the typed character instead.
    ''' </summary>
    Public Event CommentPopUp_TextBoxKeyDown As System.Windows.Forms.KeyEventHandler


    Public Event CommentPopUp_TextBoxKeyPress As System.Windows.Forms.KeyPressEventHandler


    Public Event CommentPopUp_TextBoxKeyUp As System.Windows.Forms.KeyEventHandler


    Public Event CommentPopUp_TextBoxLeave As EventHandler


    Public Event CommentPopUp_TextBoxLostFocus As EventHandler


    Public Event CommentPopUp_TextBoxModifiedChanged As EventHandler


    Public Event CommentPopUp_TextBoxMouseCaptureChanged As EventHandler


    Public Event CommentPopUp_TextBoxMouseClick As System.Windows.Forms.MouseEventHandler


    Public Event CommentPopUp_TextBoxMouseDoubleClick As System.Windows.Forms.MouseEventHandler


    Public Event CommentPopUp_TextBoxMouseDown As System.Windows.Forms.MouseEventHandler

    'MouseEvents関連
    Public Event CommentPopUp_TextBoxMouseEnter As EventHandler

    'MouseEvents関連
    Public Event CommentPopUp_TextBoxMouseHover As EventHandler

    'MouseEvents関連
    Public Event CommentPopUp_TextBoxMouseLeave As EventHandler


    Public Event CommentPopUp_TextBoxMouseMove As System.Windows.Forms.MouseEventHandler


    Public Event CommentPopUp_TextBoxMouseUp As System.Windows.Forms.MouseEventHandler


    Public Event CommentPopUp_TextBoxMouseWheel As System.Windows.Forms.MouseEventHandler


    ''' <summary>
    ''' In Windows Forms, PreviewKeyDown runs before KeyDown, and setting IsInputKey there lets keys
    ''' such as Tab or the arrows reach KeyDown.
    ''' </summary>
    Public Event CommentPopUp_TextBoxPreviewKeyDown As System.Windows.Forms.PreviewKeyDownEventHandler


    ''' <summary>
    ''' QueryContinueDrag lets a handler continue, drop or cancel a drag based on the key and mouse
    ''' state.
    ''' </summary>
    Public Event CommentPopUp_TextBoxQueryContinueDrag As System.Windows.Forms.QueryContinueDragEventHandler


    ''' <summary>
    ''' Last of the popup text-box events, forwarded with the plain EventHandler.
    ''' </summary>
    Public Event CommentPopUp_TextBoxTextChanged As EventHandler
#End Region

    '-----ScrollBar関連------------------------------------------------------------------

    'Dispose

    Public Event ScrollBar_Disposed As ScrollBarEventHandler

    ''' <summary>
    ''' Scroll bar events with no event data use ScrollBarEventHandler. Those with data (invalidate,
    ''' keys, wheel, preview key, scroll) use the types ending in HV.
    ''' </summary>
    Public Event ScrollBar_EnabledChanged As ScrollBarEventHandler

    '-----GotFocusイベント
    Public Event ScrollBar_GotFocus As ScrollBarEventHandler

    '-----Invalidateイベント
    Public Event ScrollBar_Invalidated As ScrollBarInvalidateEventHandlerHV

    '-----KeyDownイベント

    Public Event ScrollBar_KeyDown As ScrollBarKeyEventHandlerHV

    '-----KeyPressイベント

    Public Event ScrollBar_KeyPress As ScrollBarKeyPressEventHandlerHV

    '-----KeyUpイベント

    Public Event ScrollBar_KeyUp As ScrollBarKeyEventHandlerHV

    '-----Leaveイベント

    Public Event ScrollBar_Leave As ScrollBarEventHandler

    '-----LostFocusイベント

    Public Event ScrollBar_LostFocus As ScrollBarEventHandler

    '-----MouseCaptureChangedイベント

    Public Event ScrollBar_MouseCaptureChanged As ScrollBarEventHandler

    '-----MouseEnterイベント

    Public Event ScrollBar_MouseEnter As ScrollBarEventHandler

    '-----MouseHoverイベント

    Public Event ScrollBar_MouseHover As ScrollBarEventHandler

    '-----MouseLeaveイベント

    Public Event ScrollBar_MouseLeave As ScrollBarEventHandler

    '-----MouseWheelイベント

    Public Event ScrollBar_MouseWheel As ScrollBarMouseEventHandlerHV

    '-----PreviewKeyDownイベント

    Public Event ScrollBar_PreviewKeyDown As ScrollBarPreviewKeyDownEventHandlerHV

    '-----Scrollイベント

    Public Event ScrollBar_Scroll As ScrollBarScrollEventHandlerHV

    '-----VisibleChangedイベント

    Public Event ScrollBar_VisibleChanged As ScrollBarEventHandler

    '-----ValueChangedイベント

    Public Event ScrollBar_ValueChanged As ScrollBarEventHandler


    '-----各種エディター--------------------------------------------------------------

    Public Event Editer_KeyDown As EditerKeyEventHandler

    '-----KeyUpイベント


    Public Event Editer_KeyUp As EditerKeyEventHandler

    '-----MouseWheelイベント


    Public Event Editer_MouseWheel As EditerMouseEventHandler

    '-----DropDownイベント


    Public Event Editer_DropDown As EditerEventHandler

    '-----BackColorChangedイベント


    Public Event Editer_BackColorChanged As EditerEventHandler

    '-----Clickイベント


    Public Event Editer_Click As EditerEventHandler

    '-----CheckedChangedイベント


    Public Event Editer_CheckedChanged As EditerEventHandler

    '-----CheckStateChangedイベント


    Public Event Editer_CheckStateChanged As EditerEventHandler

    '-----ContextMenuChangedイベント


    Public Event Editer_ContextMenuChanged As EditerEventHandler

    '-----ContextMenuStripChangedイベント


    Public Event Editer_ContextMenuStripChanged As EditerEventHandler

    '-----Disposedイベント


    Public Event Editer_Disposed As EditerEventHandler

    '-----DoubleClickイベント


    Public Event Editer_DoubleClick As EditerEventHandler

    '-----DragDropイベント


    Public Event Editer_DragDrop As EditerDragEventHandler

    '-----DragEnterイベント


    Public Event Editer_DragEnter As EditerDragEventHandler

    '-----DragLeaveイベント


    Public Event Editer_DragLeave As EditerEventHandler

    '-----DragOverイベント


    Public Event Editer_DragOver As EditerDragEventHandler

    '-----Enterイベント


    Public Event Editer_Enter As EditerEventHandler

    '-----FontChangedイベント


    Public Event Editer_FontChanged As EditerEventHandler

    '-----ForeColorChangedイベント


    Public Event Editer_ForeColorChanged As EditerEventHandler

    '-----GiveFeedbackイベント


    Public Event Editer_GiveFeedback As EditerGiveFeedbackEventHandler

    '-----GotFocusイベント


    Public Event Editer_GotFocus As EditerEventHandler

    '-----HelpRequestedイベント


    Public Event Editer_HelpRequested As EditerHelpEventHandler

    '-----KeyPressイベント


    Public Event Editer_KeyPress As EditerKeyPressEventHandler

    '-----Leaveイベント


    Public Event Editer_Leave As EditerEventHandler

    '-----LostFocusイベント


    Public Event Editer_LostFocus As EditerEventHandler

    '-----MouseCaptureChangedイベント


    Public Event Editer_MouseCaptureChanged As EditerEventHandler

    '-----MouseClickイベント


    Public Event Editer_MouseClick As EditerMouseEventHandler

    '-----MouseDoubleClickイベント


    Public Event Editer_MouseDoubleClick As EditerMouseEventHandler

    '-----MouseDownイベント


    Public Event Editer_MouseDown As EditerMouseEventHandler

    '-----MouseEnterイベント


    Public Event Editer_MouseEnter As EditerEventHandler

    '-----MouseHoverイベント


    Public Event Editer_MouseHover As EditerEventHandler

    '-----MouseLeaveイベント


    Public Event Editer_MouseLeave As EditerEventHandler

    '-----MouseMoveイベント


    Public Event Editer_MouseMove As EditerMouseEventHandler

    '-----MouseUpイベント


    Public Event Editer_MouseUp As EditerMouseEventHandler

    '-----PreviewKeyDownイベント


    Public Event Editer_PreviewKeyDown As EditerPreviewKeyDownEventHandler

    '-----QueryAccessibilityHelpイベント


    Public Event Editer_QueryAccessibilityHelp As EditerQueryAccessibilityHelpEventHandler

    '-----QueryContinueDragイベント


    Public Event Editer_QueryContinueDrag As EditerQueryContinueDragEventHandler

    '-----TextChangedイベント


    Public Event Editer_TextChanged As EditerEventHandler

    '-----Validatedイベント


    Public Event Editer_Validated As EditerEventHandler

    '-----Validatingイベント


    Public Event Editer_Validating As EditerCancelEventHandler

    '-----ComboBoxEditer関連--------------------------------------------------------------------------------

    '-----DrawItemイベント(我々の使用方法だとオーナードローを利用しているのでDrawItemイベント発生)


    Public Event Editer_DrawItem As EditerDrawItemEventHandler

    '-----DropDownClosedイベント


    Public Event Editer_DropDownClosed As EditerEventHandler

    '-----SelectedIndexChangedイベント


    Public Event Editer_SelectedIndexChanged As EditerEventHandler

    '-----SelectedValueChangedイベント


    Public Event Editer_SelectedValueChanged As EditerEventHandler

    '-----SelectionChangeCommittedイベント


    Public Event Editer_SelectionChangeCommitted As EditerEventHandler

    '-----TextUpdateイベント


    Public Event Editer_TextUpdate As EditerEventHandler

    'VisibleChanged
    Public Event Editer_VisibleChanged As EditerEventHandler

    'ImeModeChanged
    Public Event Editer_ImeModeChanged As EditerEventHandler

    '-----PrintDocument--------------------------------------------------------------

    Public Event PrintDocument_PrintPage As System.Drawing.Printing.PrintPageEventHandler

    ''' <summary>
    ''' BeginPrint and EndPrint share PrintEventHandler. QueryPageSettings, declared below, has its
    ''' own handler type that carries page settings.
    ''' </summary>
    Public Event PrintDocument_BeginPrint As System.Drawing.Printing.PrintEventHandler

    'PrintDocumentコンポーネントは、ドキュメントを印刷するために、別のコンポーネントを必要とします。 

    Public Event PrintDocument_Disposed As EventHandler

    '       印刷を終了する
    Public Event PrintDocument_EndPrint As System.Drawing.Printing.PrintEventHandler


    ''' <summary>
    ''' In System.Drawing.Printing, QueryPageSettings is raised just before each page, so a handler
    ''' can change that page's settings.
    ''' </summary>
    Public Event PrintDocument_QueryPageSettings As System.Drawing.Printing.QueryPageSettingsEventHandler


    '-----CellTolTipのイベント--------------------------------------------------------------------------------

    Public Event CellToolTip_Click As EventHandler

    ''' <summary>
    ''' The cell tooltip exposes only click, focus and visibility events, all with the plain
    ''' EventHandler.
    ''' </summary>
    Public Event CellToolTip_GotFocus As EventHandler

    Public Event CellToolTip_LostFocus As EventHandler

    Public Event CellToolTip_VisibleChanged As EventHandler

    '-----ContextMenuStrip1のイベント--------------------------------------------------------------------------------

    'コンテキストメニューのクリック
    Public Event ContextMenuStrip_Click As ContextMenuStripClickHandler

    '-----クリップボード操作のイベント

    'Cutイベント
    Public Event Clipboard_Cut As CellsEventHandler

    'Copyイベント
    Public Event Clipboard_Copy As CellsEventHandler

    'Pasteイベント
    Public Event Clipboard_Paste As CellsEventHandler

#End Region
#Region "クリップボード関連"
    ''' <summary>
    ''' Clipboard_Exit shares CellsEventHandler with Cut, Copy and Paste above, so handlers for all
    ''' four receive the same argument type.
    ''' </summary>
    Public Event Clipboard_Exit As CellsEventHandler

#End Region
#End Region
#End Region

End Class
