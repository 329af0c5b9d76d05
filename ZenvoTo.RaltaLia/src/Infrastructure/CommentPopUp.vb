' Shows a cell's comment in CKG.KsFloatingTextBox beside the cell, links the two with an arrow,
' and writes the text back as the comment when the box is hidden. ShowByIndex turns row and column
' numbers into array positions and hands them to ShowByPos. ShowByPos checks the cell, loads its
' comment and raises OnEnterCommentEditable; unless a handler cancels, Show sizes and places the
' box inside DrawingA.DAT_GridFlameStyle.AreaRect2, then calls DrawLine. MouseMove opens the popup
' through ShowByMouse when the pointer reaches the top-right corner of a commented cell. A show
' sets the cell address and ParentAreaRect, which Hide and DrawLine later read.
Imports ZenvoTo.RaltaLia.Enum
Namespace Infrastructure
  Public Class CommentPopUp
    'CommentPopUp
    '概 要 : KsGridクラスが公開するセルコメントを表すクラス

    ' 詳 細 : 
    '  (1) KsFloatingTextBoxのオプションを処理
    '  (2) Show処理
    '

    Dim CKG As RaltaLia
    ''' <summary>
    ''' Array positions of the cell whose comment is shown. Hide reads the old comment through them,
    ''' so they must still point at that cell when Hide runs.
    ''' </summary>
    Dim ShowRowPos As Integer
    Dim ShowColPos As Integer
    ''' <summary>
    ''' Row and column numbers of that cell. They go into the event arguments, and Hide uses them as
    ''' the key for ValuesA.Comment.
    ''' </summary>
    Dim ShowRow As Integer
    Dim ShowCol As Integer
    ''' <summary>
    ''' Pen color and width for the arrow. DrawLine reads them on each call, so a change takes
    ''' effect at the next draw.
    ''' </summary>
    Dim LineColorA As System.Drawing.Color
    Dim LineWidthA As Integer
    ''' <summary>
    ''' The cell rectangle from the last Show. DrawLine anchors the arrow at its top-right corner.
    ''' </summary>
    Dim ParentAreaRect As System.Drawing.Rectangle

    Public Property Font() As System.Drawing.Font
    ' --- (機能)  KsFoatingTextBoxのフォント情報を取得または設定するのに使用します。
    ' --- (戻値) Font:フォント情報
      Get
        Return Me.CKG.KsFloatingTextBox.Font
      End Get
      Set(ByVal Value As System.Drawing.Font)
        Me.CKG.KsFloatingTextBox.Font = Value
      End Set
    End Property

    Friend Property CloseButtonVisible() As Boolean
    ' --- (機能)  閉じるボタンの表示、非表示を設定、取得する
      Get
        Return CKG.KsFloatingTextBox.CloseButtonVisible
      End Get
      Set(ByVal Value As Boolean)
        CKG.KsFloatingTextBox.CloseButtonVisible = Value
      End Set
    End Property

    Public Property ArrowColor() As System.Drawing.Color
    ' --- (機能)  矢印色を取得または設定する。
    ' --- (戻値) System.Drawing.Color: 規定色の指定をSystem.Drawing.Color.カラー名 で行う。
      Get
        Return LineColorA
      End Get
      Set(ByVal Value As System.Drawing.Color)
        LineColorA = Value
      End Set
    End Property

    Public Property ArrowWidth() As Integer
    ' --- (機能)  矢印の太さを取得または設定する
    ' --- (戻値) Integer: 矢印の太さ
      Get
        Return LineWidthA
      End Get
      Set(ByVal Value As Integer)
        LineWidthA = Value
      End Set
    End Property


    Public ReadOnly Property RowPos() As Integer
    '機能      : ToolTipが表示されている行をDAT_ArrayRowの配列番号で返す
    '返り値    : Integer
    '機能説明  : ToolTipが表示されている行をDAT_ArrayRowの配列番号で返す
      Get
        Return ShowRowPos
      End Get
    End Property

    Public ReadOnly Property ColPos() As Integer
    '機能      : ToolTipが表示されている列をDAT_ArrayColの配列番号で返す
    '返り値    : Integer
    '機能説明  : ToolTipが表示されている列をDAT_ArrayColの配列番号で返す
      Get
        Return ShowColPos
      End Get
    End Property

    Public ReadOnly Property Row() As Integer
    '機能      : ToolTipが表示されている行を返す
    '返り値    : Integer
    '機能説明  : ToolTipが表示されている行を返す
      Get
        Return ShowRow
      End Get
    End Property

    Public ReadOnly Property Col() As Integer
    '機能      : ToolTipが表示されている列を返す
    '返り値    : Integer
    '機能説明  : ToolTipが表示されている列を返す
      Get
        Return ShowCol
      End Get
    End Property

    ''' <summary>
    ''' Left, Top, Width, Height, Size and Location write straight to the text box. Show recomputes
    ''' all four bounds from the measured text, so values set before a show call are overwritten.
    ''' </summary>
    Public Property Left() As Integer
    '機能      : KsFloatingTextBoxのLeftプロパティを設定し、TextBoxを左上から数えた横軸の幅を返す
    '返り値    : Integer
    '機能説明  : KsFloatingTextBoxのLeftプロパティを設定し、TextBoxを左上から数えた横軸の幅を返す
      Get
        Return CKG.KsFloatingTextBox.Left
      End Get
      Set(ByVal Value As Integer)
        CKG.KsFloatingTextBox.Left = Value
      End Set
    End Property

    Public Property Top() As Integer
    '機能      : KsFloatingTextBoxのTopプロパティを設定し、TextBoxを左上から数えた縦軸の幅を返す
    '返り値    : Integer
    '機能説明  : KsFloatingTextBoxのTopプロパティを設定し、TextBoxを左上から数えた縦軸の幅を返す
      Get
        Return CKG.KsFloatingTextBox.Top
      End Get
      Set(ByVal Value As Integer)
        CKG.KsFloatingTextBox.Top = Value
      End Set
    End Property

    Public Property Width() As Integer
    '機能      : KsFloatingTextBox自体の幅を設定する
    '返り値    : Integer
    '機能説明  : KsFloatingTextBox自体の幅を設定する
      Get
        Return CKG.KsFloatingTextBox.Width
      End Get
      Set(ByVal Value As Integer)
        CKG.KsFloatingTextBox.Width = Value
      End Set
    End Property

    Public Property Height() As Integer
    '機能      : KsFloatingTextbox自体の高さを設定する
    '返り値    : Integer
    '機能説明  : KsFloatingTextbox自体の高さを設定する
      Get
        Return CKG.KsFloatingTextBox.Height
      End Get
      Set(ByVal Value As Integer)
        CKG.KsFloatingTextBox.Height = Value
      End Set
    End Property

    Public Property Size() As System.Drawing.Size
    '機能      : KsFloatingTextBox自体の大きさを設定する
    '返り値    : System.Drawing.Size
    '機能説明  : FloatingTextBox自体の大きさを設定する

      Get
        Return CKG.KsFloatingTextBox.Size
      End Get
      Set(ByVal Value As System.Drawing.Size)
        CKG.KsFloatingTextBox.Size = Value
      End Set
    End Property

    Public Property Location() As System.Drawing.Point
    ' --- (機能)  FloatingTextBoxの位置を設定、取得する。
    ' --- (戻値) System.Drawing.Point : 開始X座標,開始Y座標:Point構造体 の形で返る。
      Get
        Return CKG.KsFloatingTextBox.Location
      End Get
      Set(ByVal Value As System.Drawing.Point)
        CKG.KsFloatingTextBox.Location = Value
      End Set
    End Property

    Public ReadOnly Property Right() As Integer
    '機能      : FloatingTextBox自体の右端座標を返す
    '返り値    : Integer
    '機能説明  : FloatingTextBox自体の左上点＋幅を返す
      Get
        Return CKG.KsFloatingTextBox.Right
      End Get
    End Property

    Public ReadOnly Property Bottom() As Integer
    '機能      : FloatningTextbox自体の下端座標を返す
    '返り値    : Integer
    '機能説明  : FloatningTextbox自体の左上点＋高さを返す

      Get
        Return CKG.KsFloatingTextBox.Bottom
      End Get
    End Property

    Public ReadOnly Property Visible() As Boolean
    '機能      : FloatingTextBoxの表示状態を返す
    '返り値    : Boolean
    '機能説明  : FloatingTextBoxの表示状態を返す
      Get
        Return CKG.KsFloatingTextBox.Visible
      End Get
    End Property

    Public Property Editable() As Boolean
    '機能      : FloatingTextBoxにフォーカスを与えた場合Textの編集が可能である状態を設定します
    '返り値    : Boolean
    '機能説明  : FloatingTextBoxにフォーカスを与えた場合Textの編集が可能である状態を設定します
      Get
        Return Not CKG.KsFloatingTextBox.TextBox1.ReadOnly
      End Get
      Set(ByVal Value As Boolean)
        CKG.KsFloatingTextBox.TextBox1.ReadOnly = Not Value
      End Set
    End Property

    Public Property Text() As String
    '機能      : FloatingTextBoxの表示文字列を返す
    '返り値    : String
    '機能説明  : FloatingTextBoxの表示文字列を設定する取得する
      Get
        Return CKG.KsFloatingTextBox.TextBox1.Text
      End Get
      Set(ByVal Value As String)
        CKG.KsFloatingTextBox.TextBox1.Text = Value
      End Set
    End Property

    ''' <summary>
    ''' Returns the shared box itself, the same box CellToolTip checks when it decides where focus
    ''' goes.
    ''' </summary>
    Public ReadOnly Property FloatingTextBox() As KsFloatingTextBox
    '機能      : コメント表示に使用するKsFloatingTextBoxを返す
    '返り値    : KsFloatingTextBox
    '機能説明  : コメント表示に使用するKsFloatingTextBoxを返す
      Get
        Return CKG.KsFloatingTextBox
      End Get
    End Property

    ''' <summary>
    ''' Width and height are the measured text plus 40 pixels, so text measuring 150 by 15 gives a
    ''' 190 by 55 box. The box starts 10 pixels right of the cell, at the cell's top. If its right
    ''' edge passes AreaRect2.Right - 1, it moves in steps: first above the cell, right-aligned to
    ''' the area. If the top is then too high, it goes below the cell. If the bottom is then too
    ''' low, it goes left of the cell. If it still crosses the left edge, it goes just right of the
    ''' cell or to the area's top-left corner.
    ''' </summary>
    Private Sub Show(ByVal AreaRect As System.Drawing.Rectangle)
    ' --- (機能)  CommentPopUp_AdvWEBv2.3 指定されたセルの四隅のアドレスよりデフォルトのセル
    '             にCommentPopUpコントロールを表示する
    '             CommentPopUp_AdvWEBv1.1 以降、以下の表示優先順位で対象セルの
    '             CommentPopUpが表示されます。
    '               順位1:右 -FloatingTextBoxの左上端とセルの右端が一致
    '               順位2:右上 -FloatingTextBoxの左下端とセルの上端が一致
    '               順位3:右下 -FloatingTextBoxの左上端とセルの下端が一致
    '               順位4:小左上 -FloatingTextBoxの右上端とセルの左端が一致
    '               順位5:小左下 -FloatingTextBoxの右下端とセルの左端が一致

      CKG.Cursor = System.Windows.Forms.Cursors.Default
      Dim strSize As System.Drawing.Size
      ParentAreaRect = AreaRect

      '文字列の長さに合わせて幅を調節する
      strSize = System.Windows.Forms.TextRenderer.MeasureText(CKG.KsFloatingTextBox.TextValue, CKG.KsFloatingTextBox.TextBox.Font)
      CKG.KsFloatingTextBox.Width = strSize.Width + 20 + 20 '余白+余白
      CKG.KsFloatingTextBox.Height = strSize.Height + 20 + 20 '余白+余白

      '順位1
      CKG.KsFloatingTextBox.Left = AreaRect.Right + 10
      CKG.KsFloatingTextBox.Top = AreaRect.Top

      '順位4小ー左上
      If CKG.KsFloatingTextBox.Left + CKG.KsFloatingTextBox.Width > CKG.DrawingA.DAT_GridFlameStyle.AreaRect2.Right - 1 Then
        ' The box is right-aligned with one pixel to spare and lifted 10 pixels above the cell. A
        ' box wider than the area gets a Left below AreaRect2.Left here, so it ends up in the last
        ' branch.
        CKG.KsFloatingTextBox.Left = CKG.DrawingA.DAT_GridFlameStyle.AreaRect2.Right - 1 - CKG.KsFloatingTextBox.Width
        CKG.KsFloatingTextBox.Top = AreaRect.Top - CKG.KsFloatingTextBox.Height - 10

        '順位2:右上の、1pix間隔
        If CKG.KsFloatingTextBox.Top < CKG.DrawingA.DAT_GridFlameStyle.AreaRect2.Top Then
          ' If the box is too high, it drops to 10 pixels below the cell's bottom.
          CKG.KsFloatingTextBox.Top = AreaRect.Bottom + 10
        End If

        '順位3:右下の、1pix間隔 
        If CKG.KsFloatingTextBox.Bottom > CKG.DrawingA.DAT_GridFlameStyle.AreaRect2.Bottom - 1 Then
          'セルの左側へ移動
          CKG.KsFloatingTextBox.Left = AreaRect.Left - 10 - CKG.KsFloatingTextBox.Width
          CKG.KsFloatingTextBox.Top = AreaRect.Top
        End If

        '順位5:小左下
        If CKG.KsFloatingTextBox.Left < CKG.DrawingA.DAT_GridFlameStyle.AreaRect2.Left Then
          '小左上、小左下のいずれにも移動できない場合
          If CKG.DrawingA.DAT_GridFlameStyle.AreaRect2.Right - AreaRect.Right > 10 Then
            ' If more than 10 pixels lie between the cell's right edge and the area's right edge,
            ' the box sits flush against the cell's right side. Otherwise it goes to the area's
            ' top-left corner.
            CKG.KsFloatingTextBox.Left = AreaRect.Right
            CKG.KsFloatingTextBox.Top = AreaRect.Top
          Else
            CKG.KsFloatingTextBox.Left = CKG.DrawingA.DAT_GridFlameStyle.AreaRect2.Left
            CKG.KsFloatingTextBox.Top = CKG.DrawingA.DAT_GridFlameStyle.AreaRect2.Top
          End If
        End If
      Else    '順位1に表示可能な場合
        '順位2:右上の、1pix間隔
        If CKG.KsFloatingTextBox.Bottom > CKG.DrawingA.DAT_GridFlameStyle.AreaRect2.Bottom - 1 Then
          ' The box fits on the right, so only its vertical position is clamped. Example: cell top
          ' 200, height 55 and AreaRect2.Bottom 240 give a bottom of 255, so Top becomes 184. The
          ' top check runs afterwards, so a box taller than the area ends up aligned to the area's
          ' top.
          CKG.KsFloatingTextBox.Top = CKG.DrawingA.DAT_GridFlameStyle.AreaRect2.Bottom - 1 - CKG.KsFloatingTextBox.Height
        End If
        '順位3:右下の、1pix間隔
        If CKG.KsFloatingTextBox.Top < CKG.DrawingA.DAT_GridFlameStyle.AreaRect2.Top Then
          CKG.KsFloatingTextBox.Top = CKG.DrawingA.DAT_GridFlameStyle.AreaRect2.Top
        End If
      End If

      ' Show has to come before DrawLine, because DrawLine draws nothing while the box is
      ' invisible.
      CKG.KsFloatingTextBox.Show()
      CKG.KsFloatingTextBox.Focus()

      DrawLine()

    End Sub

    ''' <summary>
    ''' The bounds and merge checks match CellToolTip.ShowByPos. An out-of-range position raises
    ''' Err041 and a merged cell raises Err042, both before any field changes.
    ''' </summary>
    Public Sub ShowByPos(ByVal rowPos As Integer, ByVal colPos As Integer)
    '機能      : 座標をもとにCommentPopUpの表示処理を行う
    '返り値    : なし
    '機能説明  : 座標をもとにCommentPopUpの表示処理を行う
      'If_:引数の範囲の行列インデックスが存在しない場合
      If Me.CKG.DrawingA.DAT_ArrayRow.GetUpperBound(0) < rowPos OrElse rowPos < 0 _
      OrElse Me.CKG.DrawingA.DAT_ArrayCol.GetUpperBound(0) < colPos OrElse colPos < 0 Then
        '指定された座標にセルが見つかりません。(Err041)
        Throw New InvalidAccessException(CKG.ResMan.GetString("Err041"))
      End If

      'If_:結合セルの任意の位置でToolTipを表示しようとした場合
      If Me.CKG.DrawingA.DAT_ArrayCell(rowPos, colPos).MergeData.IsMerged = True Then
        '結合セルの中を直接指定することはできません。(Err042)
        Throw New InvalidAccessException(CKG.ResMan.GetString("Err042"))
      End If

      Me.ShowRowPos = rowPos
      Me.ShowColPos = colPos
      Me.ShowRow = Me.CKG.DrawingA.DAT_ArrayCell(rowPos, colPos).RowIndex
      Me.ShowCol = Me.CKG.DrawingA.DAT_ArrayCell(rowPos, colPos).ColIndex

      ' An empty comment is replaced by the FloatingTextBox.DefaultValue resource. Hide later
      ' reads TextValue as the new value, so this text is what gets stored unless TextValue or
      ' NewValueA changes first.
      Me.CKG.KsFloatingTextBox.TextValue = Me.CKG.DrawingA.DAT_ArrayCell(Me.ShowRowPos, Me.ShowColPos).Comment
      If Me.CKG.KsFloatingTextBox.TextValue = "" Then
        Me.CKG.KsFloatingTextBox.TextValue = Me.CKG.ResMan.GetString("FloatingTextBox.DefaultValue")        'ToolTip
      End If
      ' Handlers see the row and column numbers and can set CancelA to True to stop the popup. The
      ' address fields are already updated at this point.
      Dim e As New EnterCommentEditableEventArgs(Me.CKG)
      e.RowA = Me.ShowRow
      e.ColA = Me.ShowCol
      e.CancelA = False
      Me.CKG.OnEnterCommentEditable(Me, e)

      'イベントでキャンセルされた場合はコメントの表示を中止する
      If e.CancelA = True Then
        ' Hide does nothing unless the box is already visible, so a cancel on a hidden box just
        ' skips Show.
        Me.Hide()
        Exit Sub
      End If
      Call Me.Show(Me.CKG.DrawingA.DAT_ArrayCell(rowPos, colPos).AreaRect)
    End Sub

    ''' <summary>
    ''' A merged cell or a -1 position from PosFromIndex raises Err043 before anything is stored.
    ''' ShowByPos then checks the positions again and sets ShowRow and ShowCol from the cell, not
    ''' from the arguments.
    ''' </summary>
    Public Sub ShowByIndex(ByVal row As Integer, ByVal col As Integer)
    '機能      : 行番号をもとにCommentPopUpの表示処理を行う
    '返り値    : なし
    '機能説明  : 
      'セルの座標を取得する
      Dim posInfo As PositionInfo
      posInfo = Me.CKG.ZenneRen.PosFromIndex(row, col)

      'If_:対象セルが結合されている場合
      'If_:対象セルが有効視点外である場合
      If posInfo.Merge.IsMerged = True OrElse posInfo.RowPos = -1 OrElse posInfo.ColPos = -1 Then
        ' 対象セルは結合されているか、有効視点内にありません(Err043)
        Throw New InvalidAccessException(CKG.ResMan.GetString("Err043"))
      End If

      ShowRowPos = posInfo.RowPos
      ShowColPos = posInfo.ColPos
      ShowByPos(posInfo.RowPos, posInfo.ColPos)

    End Sub

    ''' <summary>
    ''' The popup opens only when the box is hidden, the pointer is not on a size adjuster, and the
    ''' cell at MouseA.RowPos and ColPos has a non-empty comment. Those positions are used as
    ''' indices here without a range check.
    ''' </summary>
    Private Function ShowByMouse() As Boolean
    '機能      : マウスが指すセルにコメントを表示できる場合表示し、表示したことを返す
    '返り値    : Boolean
    '機能説明  : マウスが指すセルにコメントを表示できる場合表示し、表示したことを返す

      Dim bln_LeftTop As Boolean
      Dim int_FrameSpace As Integer
      Dim int_W As Integer
      Dim int_H As Integer

      '非表示状態確認
      If CKG.KsFloatingTextBox.Visible = False Then
        '非サイズ変更範囲確認
        If CKG.MouseA.SizeAdjuster.IsSizeAdjuster = False Then
          'コメントが設定されていることを確認
          If CKG.DrawingA.DAT_ArrayCell(CKG.MouseA.RowPos, CKG.MouseA.ColPos).Comment <> "" Then

            ' The zone size depends on the cell's smaller side. Under 3 gives 1, 3 to 6 give 2, 7
            ' to 9 give int_H - 5 (2, 3 or 4), and 10 or more gives 5.
            If CKG.MouseA.AreaRectA.Height < CKG.MouseA.AreaRectA.Width Then
              int_H = CKG.MouseA.AreaRectA.Height
            Else
              int_H = CKG.MouseA.AreaRectA.Width
            End If
            'int_FrameSpaceを設定する
            Select Case int_H
              '3px未満でint_FrameSpaceは1px
              Case Is < 3
                int_FrameSpace = 1
              Case Is < 7
                int_FrameSpace = 2
              Case Is < 10
                int_FrameSpace = int_H - 5
              Case Else
                int_FrameSpace = 5
            End Select

            ' The top distance is measured from AreaRectA and the right distance from CellRect.
            ' Example: a 60 by 20 cell gives int_FrameSpace 5. A pointer at Top + 4 counts as 5
            ' and passes, while Top + 5 counts as 6 and fails. Horizontally, the pointer must be
            ' within 5 pixels left of CellRect.Right.
            bln_LeftTop = False

            'int_FrameSpaceに設定されたpix数を対象セルの右上から判断
            If int_FrameSpace >= CKG.MouseA.Point.Y - CKG.MouseA.AreaRectA.Top + 1 Then
              If int_FrameSpace >= CKG.MouseA.CellRect.Right - CKG.MouseA.Point.X Then
                bln_LeftTop = True
              End If
            End If


            '右上:bln_LeftTop=True
            If bln_LeftTop = True Then
              ' True is returned once ShowByPos returns, even if an enter handler cancelled the
              ' popup.
              Call Me.ShowByPos(CKG.MouseA.RowPos, CKG.MouseA.ColPos)
              Return True
            End If

          End If
        End If
      End If
      Return False
    End Function

    ''' <summary>
    ''' -1 marks that no comment is shown, and the read-only position properties return it until the
    ''' next show.
    ''' </summary>
    Friend Sub IniData()
    '機能      : プロパティの初期化処理を行う
    '返り値    : なし
    '機能説明  : プロパティの初期化処理を行う
      ShowRowPos = -1
      ShowColPos = -1
      ShowRow = -1
      ShowCol = -1
    End Sub

    ''' <summary>
    ''' The arrow runs from the cell's top-right corner to the box. It ends at the box's left edge
    ''' when the box lies right of the cell's left edge, otherwise at its right edge. The end is 4
    ''' pixels inside the box's top when the cell's top is above the box's bottom, otherwise 4
    ''' pixels inside its bottom. Drawing goes through CreateGraphics, outside any paint event.
    ''' </summary>
    Friend Sub DrawLine()
    ' --- (機能)  FloatingTextBox.Visible=Trueの時 対象セルとCommentPopUpをつなぐ線を描画する
    ' --- (戻値)  なし
    ' --- (引数)  なし
    ' --- (機能説明)

      If Me.CKG.KsFloatingTextBox.Visible = True Then

        '描画色とフレーム幅を変更
        Dim g As System.Drawing.Graphics = CKG.CreateGraphics()
        Dim cp As System.Drawing.Drawing2D.GraphicsPath = New System.Drawing.Drawing2D.GraphicsPath
        'オリジナルのラインキャップ
        Dim myLineCap As System.Drawing.Drawing2D.CustomLineCap
        Dim myPen As System.Drawing.Pen
        '(0,0)~(-2,-6)(+2,-6)を結ぶ三角形
        Dim pts(2) As System.Drawing.Point
        'ラインキャップの終点を0に設定
        pts(0).X = 0
        pts(0).Y = 0
        'ラインキャップの2番目の点を-2,-6に設定
        pts(1).X = -2
        pts(1).Y = -6
        ' ラインキャップの3番目の点を+2,-6に設定
        pts(2).X = 2
        pts(2).Y = -6
        ' ラインキャップを作成
        cp.AddPolygon(pts)
        ' オリジナルのラインキャップを作成
        myLineCap = New System.Drawing.Drawing2D.CustomLineCap(cp, Nothing)
        ' ペンを作成して設定
        myPen = New System.Drawing.Pen(Me.LineColorA, Me.LineWidthA)
        ' The triangle has its tip at (0,0) and a 4-unit base 6 units back. As the start cap, it
        ' puts the arrowhead at the cell corner, which is the first point given to DrawLine.
        myPen.CustomStartCap = myLineCap
        'FloatingTextBoxがセルより右にある場合
        If CKG.KsFloatingTextBox.Left > Me.ParentAreaRect.Left Then
          'FloatingTextBoxの左上に線を描画
          If Me.ParentAreaRect.Top < CKG.KsFloatingTextBox.Bottom Then
            g.DrawLine(myPen, Me.ParentAreaRect.Right, _
              Me.ParentAreaRect.Top, _
              CKG.KsFloatingTextBox.Left, _
          CKG.KsFloatingTextBox.Top + 4)
          Else
            'FloatingTextBoxの左下に線を描画
            g.DrawLine(myPen, Me.ParentAreaRect.Right, _
            Me.ParentAreaRect.Top, _
            CKG.KsFloatingTextBox.Left, _
            CKG.KsFloatingTextBox.Bottom - 4)
          End If
          'FloatingTextBoxがセルより左にある場合
        Else
          'FloatingTextBoxの右上に線を描画
          If Me.ParentAreaRect.Top < CKG.KsFloatingTextBox.Bottom Then
            g.DrawLine(myPen, Me.ParentAreaRect.Right, _
              Me.ParentAreaRect.Top, _
              CKG.KsFloatingTextBox.Right, _
          CKG.KsFloatingTextBox.Top + 4)
          'FloatingTextBoxの右下に線を描画
          Else
            g.DrawLine(myPen, Me.ParentAreaRect.Right, _
            Me.ParentAreaRect.Top, _
            CKG.KsFloatingTextBox.Right, _
            CKG.KsFloatingTextBox.Bottom - 4)
          End If
        End If
        myPen.Dispose()
        myLineCap.Dispose()
        cp.Dispose()
        g.Dispose()
      End If
    End Sub

    ''' <summary>
    ''' Exceptions from Focus are discarded, so callers need no guard.
    ''' </summary>
    Public Sub Focus()
    '機能      : KsFloatingTextBoxにフォーカスを設定する
    '返り値    : なし
    '機能説明  : KsFloatingTextBoxにフォーカスを設定する
      Try
        CKG.KsFloatingTextBox.Focus()
      Catch ex As Exception
      End Try
    End Sub


    ''' <summary>
    ''' The cursor logic runs only on the call where ShowByMouse has just opened the popup. While
    ''' the box stays visible, ShowByMouse returns False, so later moves return False and leave the
    ''' cursor as it is. The left zone is SpaceA pixels ending just left of the box: SpaceA 4 and
    ''' Left 300 give X from 296 to 299. The box's top row and last row are excluded, which leaves
    ''' the corners out.
    ''' </summary>
    Friend Function MouseMove() As Boolean
    '機能      : マウスムーブイベント時コメントポップアップの表示処理を行う
    '返り値    : Boolean
    '機能説明  : マウスムーブイベント時コメントポップアップの表示処理を行う
      Dim bln_Ret As Boolean
      bln_Ret = ShowByMouse()
      If bln_Ret = True Then
        Dim enmFramePosition As FramePosition

        '左サイズ変更範囲設定
        If CKG.MouseA.Point.X >= CKG.KsFloatingTextBox.Left - CKG.MouseA.SizeAdjusterA.SpaceA Then
          If CKG.MouseA.Point.X < CKG.KsFloatingTextBox.Left Then
            '右上隅、左下隅除去
            If CKG.MouseA.Point.Y > CKG.KsFloatingTextBox.Top Then
              If CKG.MouseA.Point.Y < CKG.KsFloatingTextBox.Bottom - 1 Then
                CKG.Cursor = System.Windows.Forms.Cursors.VSplit
                enmFramePosition = FramePosition.Left
                GoTo ADD01

              End If
            End If
          End If
        End If

        '右サイズ変更範囲設定
        If CKG.MouseA.Point.X <= CKG.KsFloatingTextBox.Right + CKG.MouseA.SizeAdjusterA.SpaceA - 2 Then
          ' The right zone runs from Right to Right + SpaceA - 2, with the same vertical limits as
          ' the left zone.
          If CKG.MouseA.Point.X > CKG.KsFloatingTextBox.Right - 1 Then
            '右上隅、左下隅除去
            If CKG.MouseA.Point.Y > CKG.KsFloatingTextBox.Top Then
              If CKG.MouseA.Point.Y < CKG.KsFloatingTextBox.Bottom - 1 Then
                CKG.Cursor = System.Windows.Forms.Cursors.VSplit
                enmFramePosition = FramePosition.Right
                GoTo ADD01
              End If
            End If
          End If
        End If

        '　コメント範囲内
        CKG.Cursor = System.Windows.Forms.Cursors.Default
        enmFramePosition = FramePosition.NotFrame

ADD01:
        bln_Ret = True

      End If
      Return bln_Ret
    End Function

    ''' <summary>
    ''' Handlers of OnExitCommentEditable may replace NewValueA, because it is read only after they
    ''' return. That value is written through ValuesA.Comment by row and column number. Then the box
    ''' is hidden, OnExitedCommentEditable gets the same arguments, and DrawingA.Draw runs last.
    ''' </summary>
    Public Sub Hide()
    '機能      : CommentPopUpを非表示にする
    '返り値    : なし
    '機能説明  : CommentPopUpを非表示にする
      'If_:KsFloatingTextBox非表示時は何もしない
      If CKG.KsFloatingTextBox.Visible = False Then
        Exit Sub
      End If

      Dim e As New ExitCommentEditableEventArgs(CKG)
      e.RowA = Me.ShowRow
      e.ColA = Me.ShowCol

      ' OldValueA is read from the cell before anything is written, so it holds the comment from
      ' before this edit.
      e.OldValueA = CKG.DrawingA.DAT_ArrayCell(ShowRowPos, ShowColPos).Comment
      e.NewValueA = CKG.KsFloatingTextBox.TextValue

      Me.CKG.OnExitCommentEditable(Me, e)

      Me.CKG.ValuesA.Comment(Me.ShowRow, Me.ShowCol) = e.NewValueA
      CKG.KsFloatingTextBox.Hide()
      Me.CKG.OnExitedCommentEditable(Me, e)

      CKG.DrawingA.Draw()
    End Sub

    ''' <summary>
    ''' The body acts only once the box is invisible. It clears the stored address and returns focus
    ''' to CKG, discarding any exception from Focus.
    ''' </summary>
    Friend Sub CommentPopUp_VisibleChanged()
      'If_:非表示の場合KsGridにフォーカスをあてる
      If CKG.KsFloatingTextBox.Visible = False Then
        Call IniData()
        Try
          CKG.Focus()
        Catch ex As Exception
        End Try
      End If

    End Sub

    ''' <summary>
    ''' ArrowColor and ArrowWidth are not set here, so the arrow pen uses the field defaults until a
    ''' caller assigns them.
    ''' </summary>
    Public Sub New(ByVal RaltaLiaA As RaltaLia)
      CKG = RaltaLiaA
    End Sub

  End Class


End Namespace
