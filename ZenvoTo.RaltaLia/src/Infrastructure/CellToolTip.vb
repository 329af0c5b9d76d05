' Positions and shows CKG.LabelToolTip, a label held by CKG, beside one grid cell and remembers
' which cell it belongs to. ShowByPos takes array positions and ShowByIndex takes row and column
' numbers. Each one checks the cell, stores both forms of its address, and passes the cell's
' AreaRect to Show. Show tries three placements inside DrawingA.DAT_GridFlameStyle.AreaRect2
' before it falls back to a fourth. Text and Font write straight to the shared label, so the label
' shows whatever they hold when Show runs. Once the label is invisible, CellToolTip_VisibleChanged
' resets the stored address to -1 and moves focus back.
Imports ZenvoTo.RaltaLia.Enum
Namespace Infrastructure
  Public Class CellToolTip
    'CellToolTip
    '概 要 : KsGridクラスが公開するセルツールチップを表すクラス
    Dim CKG As RaltaLia
    ''' <summary>
    ''' Indices into DrawingA.DAT_ArrayRow and DAT_ArrayCol of the shown cell. They are 0 from
    ''' construction until a show call or IniData sets them, and -1 after the label hides.
    ''' </summary>
    Dim ShowRowPos As Integer
    Dim ShowColPos As Integer
    ''' <summary>
    ''' Row and column numbers of the same cell. ShowByPos reads them from the cell's RowIndex and
    ''' ColIndex, and ShowByIndex stores its own arguments.
    ''' </summary>
    Dim ShowRow As Integer
    Dim ShowCol As Integer

    Public ReadOnly Property RowPos() As Integer
    ' --- (機能)  ToolTipが表示されている行のDAT_ArrayRowの配列番号を取得します。
    ' --- (戻値)  ToolTipが表示されている行のDAT_ArrayRowの配列番号を取得します 
      Get
        Return Me.ShowRowPos
      End Get
    End Property

    Public ReadOnly Property ColPos() As Integer
    ' --- (機能)  ToolTipが表示されている列のDAT_ArrayColの配列番号を取得します。
    ' --- (戻値)  ToolTipが表示されている列のDAT_ArrayColの配列番号を取得します
      Get
        Return Me.ShowColPos
      End Get
    End Property

    Public ReadOnly Property Row() As Integer
    ' --- (機能)  ToolTipが表示されている行を取得します。
    ' --- (戻値)  ToolTipが表示されている行です。
      Get
        Return Me.ShowRow
      End Get
    End Property

    Public ReadOnly Property Col() As Integer
    ' --- (機能)  ToolTipが表示されている列を取得します。
    ' --- (戻値)  ToolTipが表示されている列です。
      Get
        Return Me.ShowCol
      End Get
    End Property

    Public ReadOnly Property LabelTip() As System.Windows.Forms.Label
    ' --- (機能)  ToolTipが設定されているラベルを取得します。
    ' --- (戻値)  ToolTipとして使用するラベルを返します。
      Get
        Return Me.CKG.LabelToolTip
      End Get
    End Property

    Public Property Font() As System.Drawing.Font
    '機能      : ToolTipとして使用するラベルのフォントを設定する
    '返り値    : ToolTipとして使用するラベルのフォント情報
    '機能説明  : フォント情報を取得または設定するのに使用します。
      Get
        Return Me.CKG.LabelToolTip.Font
      End Get
      Set(ByVal Value As System.Drawing.Font)
        Me.CKG.LabelToolTip.Font = Value
      End Set
    End Property

    Public Property Text() As String
      Get
        Return CKG.LabelToolTip.Text
      End Get
      Set(ByVal Value As String)
        CKG.LabelToolTip.Text = Value
      End Set
    End Property

    ''' <summary>
    ''' A placement is accepted only if the label lies strictly inside AreaRect2 with one pixel to
    ''' spare on the right and bottom, so touching an edge counts as not fitting. Example: a cell
    ''' with Left 100, Top 50, Right 180, a 120 by 30 label and AreaRect2 from (0,0) to 250.
    ''' Placement one puts Left at 190, so Right is 310 and fails. Placement two puts Top at 10 and
    ''' Left at 59, so Right is 179, which fits.
    ''' </summary>
    Private Sub Show(ByVal AreaRect As System.Drawing.Rectangle)
    ' --- (機能)  CellToolTip_AdvWEBv1.1 以降、以下の表示優先順位で対象セルのCellToolTipが表示されます。
    '                           順位1:右ーCellToolTipの上端とセルの上端が一致
    '                           順位2:右上ーCellToolTipの右端とセルの右端が一致、セルの上方に表示
    '                           順位3:右下ーCellToolTipの上端と   +20Pixel   が一致
    '                           順位4:左下ーCellToolTipの左端とセルの左端が一致、上端は+20Pixel
    ' --- (戻値)  なし
    ' --- (引数)  ByVal AreaRect As System.Drawing.Rectangle:表示可否を判断するエリアの四隅座標
    ' --- (機能説明)規定のエリア内に表示可能であればCellToolTip表示対象セル上に表示する
    '               if_:規定エリア内に表示可能な場合
    '               else_:いずれにも表示できない場合は順位4の位置に表示する

      CKG.LabelToolTip.Top = AreaRect.Top
      ' Placement one uses the cell's top and sits 10 pixels right of the cell. The label's Right
      ' and Bottom follow from these values and its current size.
      CKG.LabelToolTip.Left = AreaRect.Right + 10
      If CKG.LabelToolTip.Top > CKG.DrawingA.DAT_GridFlameStyle.AreaRect2.Top _
          AndAlso CKG.LabelToolTip.Left > CKG.DrawingA.DAT_GridFlameStyle.AreaRect2.Left _
          AndAlso CKG.LabelToolTip.Right < CKG.DrawingA.DAT_GridFlameStyle.AreaRect2.Right - 1 _
          AndAlso CKG.LabelToolTip.Bottom < CKG.DrawingA.DAT_GridFlameStyle.AreaRect2.Bottom - 1 Then
        CKG.LabelToolTip.Show()
        Exit Sub
      End If

      ' Placement two sits 10 pixels above the cell, with its right edge one pixel inside the
      ' cell's right edge.
      CKG.LabelToolTip.Top = AreaRect.Top - CKG.LabelToolTip.Height - 10
      CKG.LabelToolTip.Left = AreaRect.Right - CKG.LabelToolTip.Width - 1
      If CKG.LabelToolTip.Top > CKG.DrawingA.DAT_GridFlameStyle.AreaRect2.Top _
          AndAlso CKG.LabelToolTip.Left > CKG.DrawingA.DAT_GridFlameStyle.AreaRect2.Left _
          AndAlso CKG.LabelToolTip.Right < CKG.DrawingA.DAT_GridFlameStyle.AreaRect2.Right - 1 _
          AndAlso CKG.LabelToolTip.Bottom < CKG.DrawingA.DAT_GridFlameStyle.AreaRect2.Bottom - 1 Then

        CKG.LabelToolTip.Show()
        Exit Sub
      End If

      ' Placement three sits 20 pixels below the cell's top, with the same horizontal alignment as
      ' placement two.
      CKG.LabelToolTip.Top = AreaRect.Top + 20
      CKG.LabelToolTip.Left = AreaRect.Right - CKG.LabelToolTip.Width - 1
      If CKG.LabelToolTip.Top > CKG.DrawingA.DAT_GridFlameStyle.AreaRect2.Top _
          AndAlso CKG.LabelToolTip.Left > CKG.DrawingA.DAT_GridFlameStyle.AreaRect2.Left _
          AndAlso CKG.LabelToolTip.Right < CKG.DrawingA.DAT_GridFlameStyle.AreaRect2.Right - 1 _
          AndAlso CKG.LabelToolTip.Bottom < CKG.DrawingA.DAT_GridFlameStyle.AreaRect2.Bottom - 1 Then

        CKG.LabelToolTip.Show()
        Exit Sub
      End If

      ' The fallback is left-aligned with the cell and 20 pixels below its top. It is shown with
      ' no bounds check, so it can extend past AreaRect2.
      CKG.LabelToolTip.Top = AreaRect.Top + 20
      CKG.LabelToolTip.Left = AreaRect.Left
      CKG.LabelToolTip.Show()
      Exit Sub
    End Sub

    Public Sub Hide()
    ' --- (機能)  CellToolTipを非表示にします。
    ' --- (戻値)  なし
    ' --- (引数)  なし
    ' --- (機能説明)
    '               If_:IsVisible 表示されている場合
    '               Else_:非表示の場合何もしない
      If CKG.LabelToolTip.Visible = True Then
        CKG.LabelToolTip.Hide()
      End If
    End Sub

    ''' <summary>
    ''' Valid positions run from 0 to GetUpperBound(0) inclusive, so for a 10-row array rowPos 10
    ''' throws Err041. A merged cell throws Err042. Both checks run before any field changes, so a
    ''' failed call keeps the previous address.
    ''' </summary>
    Public Sub ShowByPos(ByVal rowPos As Integer, ByVal colPos As Integer)
    ' --- (機能)  ラベルのデータを設定後、規定エリア内に可能な場合セル上にCellToolTipを表示します。
    ' --- (戻値)  なし
    ' --- (引数)  ByVal rowPos As Integer    : CellToolTipの表示対象セルのDAT_ArrayRowの配列番号
    '             ByVal colPos As Integer    :CellToolTipの表示対象セルのDAT_ArrayColの配列番号
    ' --- (機能説明)
    '               If_:引数の範囲の行列インデックスが存在しない場合
    '               If_:結合セルの任意の位置でToolTipを表示しようとした場合
    '               Else_:規定エリア内に可能な場合セル上にCellToolTipを表示します。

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

      ' The address is stored before Show runs, so RowPos and Row already describe the new cell
      ' while the label is being placed.
      Me.ShowRowPos = rowPos
      Me.ShowColPos = colPos
      Me.ShowRow = Me.CKG.DrawingA.DAT_ArrayCell(rowPos, colPos).RowIndex
      Me.ShowCol = Me.CKG.DrawingA.DAT_ArrayCell(rowPos, colPos).ColIndex

      Call Me.Show(Me.CKG.DrawingA.DAT_ArrayCell(Me.ShowRowPos, Me.ShowColPos).AreaRect)

      Exit Sub
    End Sub

    ''' <summary>
    ''' If PosFromIndex returns -1 for either position, or the cell is merged, the call throws
    ''' Err043 with nothing stored. Unlike ShowByPos, the row and column kept are the arguments
    ''' exactly as given.
    ''' </summary>
    Public Sub ShowByIndex(ByVal row As Integer, ByVal col As Integer)
    ' --- (機能)  ラベルのデータを設定後、規定エリア内に可能な場合セル上にCellToolTipを表示します。
    ' --- (戻値)  なし
    ' --- (引数)  ByVal row As Integer     : CellToolTipの表示対象セルの行番号
    '             ByVal col As Integer     :CellToolTipの表示対象セルの列番号
    ' --- (機能説明)
    '                 If_:対象セルが結合されている場合
    '                 If_:対象セルが有効視点外である場合
    '                 else_:規定エリア内に可能な場合セル上にCellToolTipを表示します。

      Dim posInfo As PositionInfo
      posInfo = Me.CKG.ZenneRen.PosFromIndex(row, col)
      'If_:対象セルが結合されている場合
      'If_:対象セルが有効視点外である場合
      If posInfo.Merge.IsMerged = True OrElse posInfo.RowPos = -1 OrElse posInfo.ColPos = -1 Then
        ' 対象セルは結合されているか、有効視点内にありません(Err043)
        Throw New InvalidAccessException(CKG.ResMan.GetString("Err043"))
      Else
        '対象セル配列添字、行番号、列番号を変数に格納する
        Me.ShowRowPos = posInfo.RowPos
        Me.ShowColPos = posInfo.ColPos
        Me.ShowRow = row
        Me.ShowCol = col
        Call Me.Show(Me.CKG.DrawingA.DAT_ArrayCell(Me.ShowRowPos, Me.ShowColPos).AreaRect)
      End If
    End Sub

    ''' <summary>
    ''' -1 marks that no cell is shown, and the four read-only properties return it until the next
    ''' show call.
    ''' </summary>
    Friend Sub IniData()
      ShowRowPos = -1
      ShowColPos = -1
      ShowRow = -1
      ShowCol = -1
    End Sub

    ''' <summary>
    ''' The body acts only when the label is invisible. It clears the address, then focuses the
    ''' floating text box's TextBox if that box is visible, otherwise CKG. Any exception from Focus
    ''' is discarded, so this never throws.
    ''' </summary>
    Friend Sub CellToolTip_VisibleChanged()
      'If_:CellToolTipが非表示になっている場合
      If Me.CKG.LabelToolTip.Visible = False Then
        Call IniData()
        'If_:FloatingTextBoxが表示されている場合FloatingTextBox,else_:KsGridにフォーカスを設定する
        If Me.CKG.KsFloatingTextBox.Visible = True Then
          Try
            Me.CKG.KsFloatingTextBox.TextBox.Focus()
          Catch ex As Exception
          End Try
        Else
          Try
            Me.CKG.Focus()
          Catch ex As Exception
          End Try
        End If
      End If
    End Sub

    ''' <summary>
    ''' The label, cell arrays and resource strings are all reached through RaltaLiaA on every call.
    ''' </summary>
    Public Sub New(ByVal RaltaLiaA As RaltaLia)
      Me.CKG = RaltaLiaA
    End Sub
  End Class


End Namespace
