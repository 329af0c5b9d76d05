' Implements a floating, resizable text box: a WinForms user control that wraps TextBox1 in a
' rounded border band drawn with GDI+, optionally filled with a dot texture and topped by a close
' cross. Mouse handlers share the hit areas in RC2, which Draw rebuilds on every paint, and use
' them to choose a cursor, then to move or resize the control while a button is held. When the
' text box loses focus the control shrinks to exactly the text box, and on the next focus it grows
' back to the saved bounds. Every TextBox1 event is re-raised as a matching TextBox-prefixed
' event.
Imports System.ComponentModel

Imports System.Windows
Imports System.Drawing
Imports System.Drawing.Drawing2D
''' <summary>
''' The toolbox image is read from an embedded resource named KsFloatingTextBoxIcon, found next to
''' this type.
''' </summary>
<ToolboxBitmap(GetType(KsFloatingTextBox), "KsFloatingTextBoxIcon")> _
    Public Class KsFloatingTextBox

    '色
    Private BorderColorA As System.Drawing.Color = Color.Black
    '幅
    Private BorderWidthA As Integer = 1
    '色
    Private BorderAreaColorA As Color = Color.WhiteSmoke
    '半径
    Private RadiusA As Single = 10
    '境界線の内部幅
    Private BorderAreaWidthA As Integer = 10
    '境界線の内部幅が、幅を持っているか
    Private IsDotA As Boolean = True
    'マウスのクリック位置
    Private MouseDownPositionA As Point
    'マウスの現在位置
    Private MousePositionA As Point
    '各四隅、中央の矩形
    Private RC2(8) As Rectangle
    'マウスが、現在どの部位を指しているかを記録
    Private MouseRectPositionA As Integer
    'リサイズ中かを制御するフラグ
    Private IsResizeing As Boolean
    'リサイズ開始時に、サイズを記録
    Private OldRect As Rectangle
    'ドットの色
    Private DotColorA As Color = Color.Black
    'クローズボタンを表示するかを制御するフラグ
    Private CloseButtonVisibleA As Boolean
#Region "プロパティ"
    ''' <summary>
    ''' Neither this setter nor the other appearance setters repaint; a new value shows at the next
    ''' Paint or Draw call, and in MouseMove and MouseClick at once, since both read the field
    ''' directly.
    ''' </summary>
    Public Property CloseButtonVisible() As Boolean
        Get
            Return CloseButtonVisibleA
        End Get
        Set(ByVal value As Boolean)
            CloseButtonVisibleA = value
        End Set
    End Property
    <Description("境界線とテキストボックスまでのドットの色を、取得または設定します。")> _
    Public Property DotColor() As Color
        Get
            Return DotColorA
        End Get
        Set(ByVal value As Color)
            DotColorA = value
        End Set
    End Property
    <Description("境界線とテキストボックスまでの幅をドット表示するかを、取得または設定します。"), _
    DefaultValue(True)> _
    Public Property DrawDot() As Boolean
        Get
            Return IsDotA
        End Get

        Set(ByVal value As Boolean)
            IsDotA = value
        End Set
    End Property
    <Description("境界線の色を、取得または設定します。")> _
    Public Property BorderColor() As Color
        Get
            Return BorderColorA
        End Get

        Set(ByVal value As Color)
            BorderColorA = value
        End Set
    End Property
    <Description("境界線の幅を、取得または設定します。"), DefaultValue(1)> _
    Public Property BorderWidth() As Integer
        Get
            Return BorderWidthA
        End Get

        Set(ByVal value As Integer)
            BorderWidthA = value
        End Set
    End Property
    <Description("境界線とテキストボックスまでの幅を、取得または設定します。"), DefaultValue(10)> _
    Public Property BorderAreaWidth() As Integer
        Get
            Return BorderAreaWidthA
        End Get
        Set(ByVal value As Integer)
            BorderAreaWidthA = value
        End Set
    End Property
    <Description("境界線とテキストボックスまでの色を、取得または設定します。")> _
    Public Property BorderAreaColor() As Color
        Get
            Return BorderAreaColorA
        End Get
        Set(ByVal value As System.Drawing.Color)
            BorderAreaColorA = value
        End Set
    End Property
    ''' <summary>
    ''' Gives callers the inner TextBox itself, so they can change any of its settings, including
    ''' the ones the constructor sets.
    ''' </summary>
    <Description("テキストボックスを、取得します。")> _
    Public ReadOnly Property TextBox() As System.Windows.Forms.TextBox
        Get
            Return TextBox1
        End Get
    End Property
    <Description("テキストボックスのテキストを、取得または設定します。")> _
    Public Property TextValue() As String
        Get
            Return TextBox1.Text
        End Get
        Set(ByVal value As String)
            TextBox1.Text = value
        End Set
    End Property
#End Region
    ''' <summary>
    ''' Puts the text box BorderAreaWidth inside each edge. For example, a 200x100 control with
    ''' width 10 gets a 180x80 text box at (10,10). Only runs on Load, so a later BorderAreaWidth
    ''' change does not move the text box here.
    ''' </summary>
    Private Sub KsFloatingTextBox_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        TextBox1.Top = BorderAreaWidthA
        TextBox1.Left = BorderAreaWidthA
        TextBox1.Width = Me.Width - BorderAreaWidthA * 2
        TextBox1.Height = Me.Height - BorderAreaWidthA * 2
    End Sub
    ''' <summary>
    ''' Hides the control when the click lands in area 8, the close area that Draw lays out. This
    ''' test uses the area alone and does not check CloseButtonVisible. Clearing IsResizeing first
    ''' means no drag carries over once the control is shown again.
    ''' </summary>
    Private Sub KsFloatingTextBox_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseClick
        MouseDownPositionA = Me.PointToClient(MousePosition)
        If RC2(8).Top <= MouseDownPositionA.Y AndAlso RC2(8).Bottom > MouseDownPositionA.Y AndAlso _
            RC2(8).Left <= MouseDownPositionA.X AndAlso RC2(8).Right > MouseDownPositionA.X Then
            IsResizeing = False
            Me.Hide()
        End If

    End Sub
    ''' <summary>
    ''' Every press starts a drag, whether it moves or resizes. MouseMove applies the area found on
    ''' the last hover before the press, because it updates MouseRectPositionA only while
    ''' IsResizeing is False. OldRect keeps the size at press time for the right and bottom edge
    ''' formulas.
    ''' </summary>
    Private Sub KsFloatingTextBox_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        MouseDownPositionA = Me.PointToClient(MousePosition)
        OldRect = Me.DisplayRectangle
        IsResizeing = True
    End Sub
    Private Sub KsFloatingTextBox_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        ' Moving and resizing work only while the text box has focus. Without focus the control
        ' has already shrunk to the bare text box in LostFocus.
        If Not TextBox1.Focused Then Exit Sub

        MousePositionA = Me.PointToClient(MousePosition)
        ' Hover phase: find which area the pointer is over and pick a matching cursor, without
        ' changing bounds.
        If IsResizeing = False Then
            MouseRectPositionA = -1
            ' Every area is tested and a later match overwrites an earlier one. Area 8 lies inside
            ' the top band, area 1, so the order lets the close area win over the top edge. -1
            ' means no area holds the point.
            For iX As Integer = 0 To 8
                If RC2(iX).Top <= MousePositionA.Y AndAlso RC2(iX).Bottom > MousePositionA.Y AndAlso _
                    RC2(iX).Left <= MousePositionA.X AndAlso RC2(iX).Right > MousePositionA.X Then
                    MouseRectPositionA = iX
                End If
            Next

            Select Case MouseRectPositionA
                Case -1
                    Me.Cursor = Cursors.SizeAll
                Case 0, 4
                    Me.Cursor = Cursors.SizeNWSE
                Case 1, 5
                    Me.Cursor = Cursors.SizeNS
                Case 2, 6
                    Me.Cursor = Cursors.SizeNESW
                Case 3, 7
                    Me.Cursor = Cursors.SizeWE
                Case 8
                    ' Over the close area the cursor shows an arrow only if the cross is drawn;
                    ' otherwise it shows the move cursor.
                    If CloseButtonVisibleA Then
                        Me.Cursor = Cursors.Default
                    Else
                        Me.Cursor = Cursors.SizeAll
                    End If
            End Select
        Else
            ' Drag phase. Left and top edges use a delta from the press point, applied step by
            ' step. As the control moves with the pointer, the client position returns to near
            ' MouseDownPositionA, so each event adds only the new movement. For example, pressing
            ' at client x=5 and moving 10 px left gives client x=-5, so Left drops by 10 and Width
            ' grows by 10. Right and bottom edges do not shift the client origin, so they add the
            ' total movement to the size saved at press time.
            Select Case MouseRectPositionA

                ' A move shifts Top and Left by the same delta and keeps the size. It calls only
                ' Draw, without Refresh, since nothing is resized.
                Case -1 '移動
                    Me.Top = Me.Top + (MousePositionA.Y - MouseDownPositionA.Y)
                    Me.Left = Me.Left + (MousePositionA.X - MouseDownPositionA.X)
                    Draw()
                ' Top-left corner: the top and left edges follow the pointer while the
                ' bottom-right corner stays in place, so position and size change by opposite
                ' amounts.
                Case 0 '左上
                    Me.Top = Me.Top + (MousePositionA.Y - MouseDownPositionA.Y)
                    Me.Height = Me.Height + (MouseDownPositionA.Y - MousePositionA.Y)
                    Me.Left = Me.Left + (MousePositionA.X - MouseDownPositionA.X)
                    Me.Width = Me.Width + (MouseDownPositionA.X - MousePositionA.X)
                    ' Refresh repaints the control at its new size first. Draw then rebuilds RC2
                    ' right away, so the next hover test uses the new edges.
                    Me.Refresh()
                    Draw()
                Case 1 '上
                    Me.Top = Me.Top + (MousePositionA.Y - MouseDownPositionA.Y)
                    Me.Height = Me.Height + (MouseDownPositionA.Y - MousePositionA.Y)
                    Me.Refresh()
                    Draw()
                Case 2 '右上
                    ' Top-right corner: the top edge uses the step-by-step delta, and the width is
                    ' the press-time width plus the total horizontal movement.
                    Me.Top = Me.Top + (MousePositionA.Y - MouseDownPositionA.Y)
                    Me.Height = Me.Height + (MouseDownPositionA.Y - MousePositionA.Y)
                    Me.Width = OldRect.Width + (MousePositionA.X - MouseDownPositionA.X)
                    Me.Refresh()
                    Draw()
                Case 3 '右
                    Me.Width = OldRect.Width + (MousePositionA.X - MouseDownPositionA.X)
                    Me.Refresh()
                    Draw()
                Case 4 '右下
                    ' Bottom-right corner: both sizes come from OldRect. For example, pressing at
                    ' x=195 on a 200 px wide control and moving to x=220 gives 200+25=225.
                    Me.Width = OldRect.Width + (MousePositionA.X - MouseDownPositionA.X)
                    Me.Height = OldRect.Height + (MousePositionA.Y - MouseDownPositionA.Y)
                    Me.Refresh()
                    Draw()
                Case 5 '下
                    Me.Height = OldRect.Height + (MousePositionA.Y - MouseDownPositionA.Y)
                    Me.Refresh()
                    Draw()
                Case 6 '左下
                    ' Bottom-left corner: the height uses the press-time height, while the left
                    ' edge moves step by step like areas 0 and 7.
                    Me.Height = OldRect.Height + (MousePositionA.Y - MouseDownPositionA.Y)
                    Me.Left = Me.Left + (MousePositionA.X - MouseDownPositionA.X)
                    Me.Width = Me.Width + (MouseDownPositionA.X - MousePositionA.X)
                    Me.Refresh()
                    Draw()
                Case 7 '左
                    Me.Left = Me.Left + (MousePositionA.X - MouseDownPositionA.X)
                    Me.Width = Me.Width + (MouseDownPositionA.X - MousePositionA.X)
                    Me.Refresh()
                    Draw()
            End Select
        End If
    End Sub
    ''' <summary>
    ''' Ends any drag, so the next MouseMove goes back to hit testing.
    ''' </summary>
    Private Sub KsFloatingTextBox_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        IsResizeing = False
    End Sub
    ''' <summary>
    ''' Paint is the first point where RC2 gets real rectangles. Until then every area is empty and
    ''' MouseMove finds -1.
    ''' </summary>
    Private Sub KsFloatingTextBox_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        Draw()
    End Sub
    ''' <summary>
    ''' Lays out the areas that MouseMove tests, BorderAreaWidth deep inside the edges: 0 top left,
    ''' then clockwise to 7 left, and 8, the close area, just left of the top right corner. Then
    ''' paints the rounded border band, with a cross in area 8 when the close button is visible.
    ''' </summary>
    Private Sub Draw()
        ' Each rectangle depends on the current Width and Height, so Draw must run after any size
        ' change before the next hit test.
        Dim w As Integer = BorderAreaWidthA
        RC2(0) = New Rectangle(0, 0, w, w)
        RC2(1) = New Rectangle(w, 0, Me.Width - w * 2, w)
        RC2(2) = New Rectangle(Me.Width - w, 0, w, w)
        RC2(3) = New Rectangle(Me.Width - w, w, w, Me.Height - w * 2)
        RC2(4) = New Rectangle(Me.Width - w, Me.Height - w, w, w)
        RC2(5) = New Rectangle(w, Me.Height - w, Me.Width - w * 2, w)
        RC2(6) = New Rectangle(0, Me.Height - w, w, w)
        RC2(7) = New Rectangle(0, w, w, Me.Height - w * 2)
        RC2(8) = New Rectangle(Me.Width - w * 2, 0, w, w)
        ' Draws through CreateGraphics rather than the Paint event's Graphics, so MouseMove can
        ' call Draw directly. The pen, brush and Graphics are disposed at the end of this method.
        Dim g As Graphics = Me.CreateGraphics
        Dim pen As New Pen(BorderColorA, BorderWidthA)
        Dim brush As New SolidBrush(BorderAreaColorA)
        ' Width-1 and Height-1 keep the right and bottom strokes of the outline inside the client
        ' area.
        FillRoundedRectangle(g, pen, brush, New RectangleF(0, 0, Me.Width - 1, Me.Height - 1), RadiusA)
        If CloseButtonVisibleA Then
            ' Two diagonals, each inset 2 px from the corners of area 8, form the close cross.
            g.DrawLine(pen, RC2(8).Left + 2, RC2(8).Top + 2, RC2(8).Right - 2, RC2(8).Bottom - 2)
            g.DrawLine(pen, RC2(8).Left + 2, RC2(8).Bottom - 2, RC2(8).Right - 2, RC2(8).Top + 2)
        End If
        brush.Dispose()
        pen.Dispose()
        g.Dispose()
    End Sub
    ''' <summary>
    ''' Builds a rounded rectangle path, strokes it with the pen, fills it with the brush, and then,
    ''' when DrawDot is on, fills it again with the dot texture. The smoothing and pixel offset
    ''' modes are restored at the end, so the caller's Graphics is left as it was.
    ''' </summary>
    Private Sub FillRoundedRectangle(ByVal graphics As Graphics, ByVal pen As Pen, _
                                            ByVal backBrush As Brush, ByVal rect As RectangleF, _
                                            ByVal radius As Single)
        Dim OldSmoothingMode As SmoothingMode = graphics.SmoothingMode
        Dim oldPixelOffsetMode As PixelOffsetMode = graphics.PixelOffsetMode

        graphics.SmoothingMode = SmoothingMode.AntiAlias
        graphics.PixelOffsetMode = PixelOffsetMode.HighQuality

        '四隅を丸めた四角形を描く
        Dim path As New GraphicsPath()
        path.FillMode = FillMode.Winding
        ' Each arc's bounding box is radius by radius, so the corner curve has a diameter equal to
        ' radius. With the default 10, the curve is 5 px in radius. Arcs run clockwise from the
        ' top right, and the fifth call repeats the first so the outline ends where it began.
        path.AddArc(rect.Right - radius, rect.Top, radius, radius, 270, 90)
        path.AddArc(rect.Right - radius, rect.Bottom - radius, radius, radius, 0, 90)
        path.AddArc(rect.Left, rect.Bottom - radius, radius, radius, 90, 90)
        path.AddArc(rect.Left, rect.Top, radius, radius, 180, 90)
        path.AddArc(rect.Right - radius, rect.Top, radius, radius, 270, 90)
        graphics.DrawPath(pen, path)
        ' The fill runs after the stroke, so it paints over the inner half of the outline.
        graphics.FillPath(backBrush, path)

        ' The texture is drawn on top of the plain fill, so the background colour shows between
        ' the dots.
        If IsDotA Then
            CreateBitMap()
            ' The dot bitmap is rebuilt from DotColor on every call, so a colour change shows at
            ' the next draw.
            Dim _
                _textureBrush As New TextureBrush(Bitmap_A)

            ' Tiling repeats the 3x3 bitmap across the whole path, giving one dot every 3 px in
            ' each direction.
            _textureBrush.WrapMode = WrapMode.Tile
            graphics.FillPath(_textureBrush, path)
        End If

        graphics.SmoothingMode = OldSmoothingMode
        graphics.PixelOffsetMode = oldPixelOffsetMode
        path.Dispose()
    End Sub
    ''' <summary>
    ''' Holds the dot tile that CreateBitMap makes and FillRoundedRectangle tiles. It is replaced on
    ''' each draw with DrawDot on.
    ''' </summary>
    Private Bitmap_A As Image
    Private Sub CreateBitMap()

        Dim pen As Pen = New Pen(DotColorA, 1)

        ' The tile is 32-bit ARGB, so every pixel except the drawn dot is transparent and lets the
        ' fill show through.
        Bitmap_A = New Bitmap(3, 3, Imaging.PixelFormat.Format32bppArgb)

        Dim g As Graphics = Graphics.FromImage(Bitmap_A)
        ' This very short line marks only the pixel at the tile's top-left corner, which becomes
        ' the single dot.
        g.DrawLine(pen, 0, 0, 0.5F, 0.5F)

        g.Dispose()
    End Sub
    ''' <summary>
    ''' Bounds of the expanded control, saved in LostFocus and put back in GotFocus.
    ''' </summary>
    Private MyRect As Rectangle
    ''' <summary>
    ''' True between a LostFocus and the next GotFocus, while the control is shrunk to the text box.
    ''' VisibleChanged clears it, so after a hide or show the shrunken size stays and is not
    ''' restored.
    ''' </summary>
    Private IsLostFocus As Boolean
    Private Sub TextBox1_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.GotFocus
        ' Saved bounds are restored only after a LostFocus has recorded them, and the text box
        ' goes back inside the border. Otherwise the control keeps its current size and position.
        If IsLostFocus Then
            Me.Top = MyRect.Top
            Me.Left = MyRect.Left
            Me.Height = MyRect.Height
            Me.Width = MyRect.Width
            TextBox1.Top = BorderAreaWidthA
            TextBox1.Left = BorderAreaWidthA
            IsLostFocus = False
        End If

        Draw()
        ' Puts the caret after the last character each time the text box gains focus.
        TextBox1.SelectionStart = TextBox1.Text.Length

        RaiseEvent TextBoxGotFocus(sender, e)

    End Sub
    ''' <summary>
    ''' Saves the expanded bounds, then shrinks the control to the text box's own rectangle, so only
    ''' the text box stays on screen. For example, a control at (100,50) sized 200x100 with the text
    ''' box at (10,10) sized 180x80 becomes a 180x80 control at (110,60). The text box moves to
    ''' (0,0).
    ''' </summary>
    Private Sub TextBox1_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.LostFocus
        MyRect.Height = Me.Height
        MyRect.Width = Me.Width
        MyRect.X = Me.Left
        MyRect.Y = Me.Top

        IsLostFocus = True
        Me.Top = Me.Top + TextBox1.Top
        Me.Left = Me.Left + TextBox1.Left
        Me.Width = TextBox1.Width
        Me.Height = TextBox1.Height
        TextBox1.Top = 0
        TextBox1.Left = 0
        RaiseEvent TextBoxLostFocus(sender, e)

    End Sub
    ''' <summary>
    ''' InitializeComponent must run first, because it creates TextBox1. Multiline lets the Load
    ''' handler set the text box height freely instead of having it follow the font.
    ''' </summary>
    Public Sub New()

        ' 設計時に配置された内容を表示する
        InitializeComponent()

        ' 初期設定をInitializeComponent()呼出し後に行う
        With TextBox1
            .Visible = True
            .BackColor = Color.LightYellow
            .Multiline = True
        End With

    End Sub

    ''' <summary>
    ''' Each event below re-raises the TextBox1 event of the same name with the original sender,
    ''' which is the inner TextBox and not this control.
    ''' </summary>
    Public Event TextBoxClick As System.EventHandler
    Public Event TextBoxDoubleClick As System.EventHandler
    Public Event TextBoxDragDrop As System.Windows.Forms.DragEventHandler
    Public Event TextBoxDragEnter As System.Windows.Forms.DragEventHandler
    Public Event TextBoxDragLeave As System.EventHandler
    Public Event TextBoxDragOver As System.Windows.Forms.DragEventHandler
    Public Event TextBoxEnter As System.EventHandler
    Public Event TextBoxGiveFeedback As System.Windows.Forms.GiveFeedbackEventHandler
    Public Event TextBoxGotFocus As System.EventHandler
    Public Event TextBoxInvalidated As System.Windows.Forms.InvalidateEventHandler
    Public Event TextBoxKeyDown As System.Windows.Forms.KeyEventHandler
    Public Event TextBoxKeyPress As System.Windows.Forms.KeyPressEventHandler
    Public Event TextBoxKeyUp As System.Windows.Forms.KeyEventHandler
    Public Event TextBoxLeave As System.EventHandler
    Public Event TextBoxLostFocus As System.EventHandler
    Public Event TextBoxModifiedChanged As System.EventHandler
    Public Event TextBoxMouseCaptureChanged As System.EventHandler
    Public Event TextBoxMouseClick As System.Windows.Forms.MouseEventHandler
    Public Event TextBoxMouseDoubleClick As System.Windows.Forms.MouseEventHandler
    Public Event TextBoxMouseDown As System.Windows.Forms.MouseEventHandler
    Public Event TextBoxMouseEnter As System.EventHandler
    Public Event TextBoxMouseHover As System.EventHandler
    Public Event TextBoxMouseLeave As System.EventHandler
    Public Event TextBoxMouseMove As System.Windows.Forms.MouseEventHandler
    Public Event TextBoxMouseUp As System.Windows.Forms.MouseEventHandler
    Public Event TextBoxMouseWheel As System.Windows.Forms.MouseEventHandler
    Public Event TextBoxPreviewKeyDown As System.Windows.Forms.PreviewKeyDownEventHandler
    Public Event TextBoxQueryContinueDrag As System.Windows.Forms.QueryContinueDragEventHandler
    Public Event TextBoxTextChanged As System.EventHandler

    Private Sub TextBox1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.Click
        RaiseEvent TextBoxClick(sender, e)
    End Sub

    Private Sub TextBox1_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.DoubleClick
        RaiseEvent TextBoxDoubleClick(sender, e)
    End Sub

    Private Sub TextBox1_DragDrop(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles TextBox1.DragDrop
        RaiseEvent TextBoxDragDrop(sender, e)
    End Sub

    Private Sub TextBox1_DragEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles TextBox1.DragEnter
        RaiseEvent TextBoxDragEnter(sender, e)
    End Sub

    Private Sub TextBox1_DragLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.DragLeave
        RaiseEvent TextBoxDragLeave(sender, e)
    End Sub

    Private Sub TextBox1_DragOver(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles TextBox1.DragOver
        RaiseEvent TextBoxDragOver(sender, e)
    End Sub

    Private Sub TextBox1_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.Enter
        RaiseEvent TextBoxEnter(sender, e)
    End Sub

    Private Sub TextBox1_GiveFeedback(ByVal sender As System.Object, ByVal e As System.Windows.Forms.GiveFeedbackEventArgs) Handles TextBox1.GiveFeedback
        RaiseEvent TextBoxGiveFeedback(sender, e)
    End Sub

    Private Sub TextBox1_Invalidated(ByVal sender As System.Object, ByVal e As System.Windows.Forms.InvalidateEventArgs) Handles TextBox1.Invalidated
        RaiseEvent TextBoxInvalidated(sender, e)
    End Sub

    Private Sub TextBox1_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        RaiseEvent TextBoxKeyDown(sender, e)
    End Sub

    Private Sub TextBox1_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        RaiseEvent TextBoxKeyPress(sender, e)
    End Sub

    Private Sub TextBox1_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyUp
        RaiseEvent TextBoxKeyUp(sender, e)
    End Sub

    Private Sub TextBox1_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.Leave
        RaiseEvent TextBoxLeave(sender, e)
    End Sub

    Private Sub TextBox1_ModifiedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.ModifiedChanged
        RaiseEvent TextBoxModifiedChanged(sender, e)
    End Sub

    Private Sub TextBox1_MouseCaptureChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.MouseCaptureChanged
        RaiseEvent TextBoxMouseCaptureChanged(sender, e)
    End Sub

    Private Sub TextBox1_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox1.MouseClick
        RaiseEvent TextBoxMouseClick(sender, e)
    End Sub

    Private Sub TextBox1_MouseDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox1.MouseDoubleClick
        RaiseEvent TextBoxMouseDoubleClick(sender, e)
    End Sub

    Private Sub TextBox1_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox1.MouseDown
        RaiseEvent TextBoxMouseDown(sender, e)
    End Sub

    Private Sub TextBox1_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.MouseEnter
        RaiseEvent TextBoxMouseEnter(sender, e)
    End Sub

    Private Sub TextBox1_MouseHover(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.MouseHover
        RaiseEvent TextBoxMouseHover(sender, e)
    End Sub

    Private Sub TextBox1_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.MouseLeave
        RaiseEvent TextBoxMouseLeave(sender, e)
    End Sub

    Private Sub TextBox1_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox1.MouseMove
        RaiseEvent TextBoxMouseMove(sender, e)
    End Sub

    Private Sub TextBox1_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox1.MouseUp
        RaiseEvent TextBoxMouseUp(sender, e)
    End Sub

    Private Sub TextBox1_MouseWheel(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox1.MouseWheel
        RaiseEvent TextBoxMouseWheel(sender, e)
    End Sub

    Private Sub TextBox1_PreviewKeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles TextBox1.PreviewKeyDown
        RaiseEvent TextBoxPreviewKeyDown(sender, e)
    End Sub

    Private Sub TextBox1_QueryContinueDrag(ByVal sender As System.Object, ByVal e As System.Windows.Forms.QueryContinueDragEventArgs) Handles TextBox1.QueryContinueDrag
        RaiseEvent TextBoxQueryContinueDrag(sender, e)
    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged
        RaiseEvent TextBoxTextChanged(sender, e)
    End Sub

    ''' <summary>
    ''' Any show or hide drops the pending restore, so GotFocus leaves the current bounds alone
    ''' until the next LostFocus saves them again.
    ''' </summary>
    Private Sub KsFloatingTextBox2_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.VisibleChanged
        IsLostFocus = False
    End Sub
End Class
