' Reads and writes the per-cell parts of a RaltaLia grid: value text, comment, expression, data,
' icon and tool tip. Each part lives in its own store object, taken from the owner in New. The
' property accessors and delete methods first call IsInvalidAccess, which writes a message into
' the shared IsInvalidAccessErrMessage field; the caller then throws InvalidAccessException with
' that message at once. ToCSV, FromCSV, ToArray and FromArray move only the value text between the
' grid and text or arrays. FromCSV and FromArray also resize CKG.DicGrid. Clipboard calls are
' passed straight on to CKG.ClipboardA.
#Region "Imports"
Option Strict On
Option Explicit On

Imports ZenvoTo.RaltaLia.Infrastructure
#End Region

Namespace Infrastructure
   ''' <summary>
   ''' Holds no cell data itself. Every read and write goes to a store captured from the owner,
   ''' while the grid size is read again from CKG.DicGrid on every check.
   ''' </summary>
   Public Class Values

#Region "Varibles"
      'KsGridへの参照
      Private CKG As RaltaLia
      '拡張操作名への参照
      Private CKfgDicValue As DictValue
      ''' <summary>
      ''' Comment, expression, data and tool tip all use the same DictValueString store type, so
      ''' their accessors and delete methods follow the same pattern.
      ''' </summary>
      Private CKfgDicComment As DictValueString
      Private CKfgDicExpression As DictValueString
      Private CKfgDicData As DictValueString
      Private CKfgDicIcon As DictValueIcon
      Private CKfgDicCellToolTip As DictValueString
      'Is...プロパティのエラーメッセージ
      Friend IsInvalidAccessErrMessage As String
      'Setメソッドのループ変数
      Private LoopR, LoopC As Integer
#End Region

      ''' <summary>
      ''' All four indexes are checked against DicGrid before anything is copied. An out-of-range
      ''' index throws ArgumentException with resource message Err025 to Err028 and leaves the
      ''' destination unchanged. Each flag is independent. For example,
      ''' CopyTo(0,0,2,1,True,False,False,False,False,False) copies only the value text from cell
      ''' (0,0) to cell (2,1).
      ''' </summary>
      Public Sub CopyTo( _
            ByVal sourceRow As Integer, ByVal sourceCol As Integer, _
            ByVal destRow As Integer, ByVal destCol As Integer, _
            ByVal CopyValue As Boolean, ByVal CopyComment As Boolean, _
            ByVal CopyExpression As Boolean, ByVal CopyData As Boolean, _
            ByVal CopyIcon As Boolean, ByVal CopyCellToolTip As Boolean)
         '機能：値をコピーする
         '作成日：2007/10/26

         '------------------引数チェック------------------------------------------------
         If sourceRow < 0 OrElse CKG.DicGrid.Rows <= sourceRow Then
            Throw New ArgumentException(CKG.ResMan.GetString("Err025"))
         End If
         If sourceCol < 0 OrElse CKG.DicGrid.Cols <= sourceCol Then
            Throw New ArgumentException(CKG.ResMan.GetString("Err026"))
         End If
         If destRow < 0 OrElse CKG.DicGrid.Rows <= destRow Then
            Throw New ArgumentException(CKG.ResMan.GetString("Err027"))
         End If
         If destCol < 0 OrElse CKG.DicGrid.Cols <= destCol Then
            Throw New ArgumentException(CKG.ResMan.GetString("Err028"))
         End If
         '------------------コピー(ここから)------------------------------------------------
         If CopyValue = True Then
            ' Parts are copied in a fixed order: value, comment, expression, data, icon, tool tip.
            ' An exception part-way leaves the earlier parts already written. Each copy runs
            ' through the public single-cell properties, so each repeats the range check, and
            ' ValueString's setter stores a Nothing value as "".
            ValueString(destRow, destCol) = ValueString(sourceRow, sourceCol)
         End If
         If CopyComment = True Then
            Comment(destRow, destCol) = Comment(sourceRow, sourceCol)
         End If
         If CopyExpression = True Then
            Expression(destRow, destCol) = Expression(sourceRow, sourceCol)
         End If
         If CopyData = True Then
            Data(destRow, destCol) = Data(sourceRow, sourceCol)
         End If
         If CopyIcon = True Then
            Icon(destRow, destCol) = Icon(sourceRow, sourceCol)
         End If
         If CopyCellToolTip = True Then
            CellToolTip(destRow, destCol) = CellToolTip(sourceRow, sourceCol)
         End If
      End Sub

      ''' <summary>
      ''' With forceEditable True, the whole rectangle goes to the store in one Delete call.
      ''' Otherwise cells are visited one at a time, and only cells that DicEditable reports as
      ''' editable for CellKind.Cell are deleted. Example: in range (0,0)-(1,1) with cell (1,0) not
      ''' editable, three cells are cleared.
      ''' </summary>
      Public Sub DeleteValue( _
            ByVal row1 As Integer, _
            ByVal col1 As Integer, _
            ByVal row2 As Integer, _
            ByVal col2 As Integer, _
            ByVal forceEditable As Boolean)
         '機能：文字列を削除(初期化)する
         '作成日：2007/10/25
         If IsInvalidAccess(row1, col1, row2, col2) Then
            ' The message comes from the shared field that IsInvalidAccess has just filled, so the
            ' check must run right before this throw, with no other check in between.
            Throw New InvalidAccessException(IsInvalidAccessErrMessage)
         End If
         If forceEditable Then
            CKfgDicValue.Delete(row1, col1, row2, col2)
         Else
            ' Rows are the outer loop and columns the inner one. Both bounds are inclusive, so
            ' row1 = row2 and col1 = col2 visit exactly one cell.
            Dim J, I As Int32
            For J = row1 To row2
               For I = col1 To col2
                  If CKG.DicEditable.GetValue(J, I, CellKind.Cell) Then
                     CKfgDicValue.Delete(J, I)
                  End If
               Next I
            Next J
         End If
      End Sub
      ''' <summary>
      ''' Single-cell form: the cell is used as both corners of the range.
      ''' </summary>
      Public Sub DeleteValue(ByVal row1 As Integer, ByVal col1 As Integer, ByVal forceEditable As Boolean)
         '機能：文字列を削除(初期化)する
         '作成日：2008/01/07
         DeleteValue(row1, col1, row1, col1, forceEditable)
      End Sub

      ''' <summary>
      ''' Applies the same editability filter as DeleteValue, but to the comment store.
      ''' </summary>
      Public Sub DeleteComment( _
            ByVal row1 As Integer, _
            ByVal col1 As Integer, _
            ByVal row2 As Integer, _
            ByVal col2 As Integer, _
            ByVal forceEditable As Boolean)
         '機能：文字列を削除(初期化)する
         '作成日：2007/10/25
         If IsInvalidAccess(row1, col1, row2, col2) Then
            Throw New InvalidAccessException(IsInvalidAccessErrMessage)
         End If
         If forceEditable Then
            CKfgDicComment.Delete(row1, col1, row2, col2)
         Else
            Dim J, I As Int32
            For J = row1 To row2
               For I = col1 To col2
                  If CKG.DicEditable.GetValue(J, I, CellKind.Cell) Then
                     CKfgDicComment.Delete(J, I)
                  End If
               Next I
            Next J
         End If
      End Sub
      Public Sub DeleteComment(ByVal row1 As Integer, ByVal col1 As Integer, ByVal forceEditable As Boolean)
         '機能：文字列を削除(初期化)する
         '作成日：2008/01/07
         DeleteComment(row1, col1, row1, col1, forceEditable)
      End Sub

      ''' <summary>
      ''' There is no forceEditable parameter. The expression store is cleared over the whole range
      ''' whatever DicEditable says.
      ''' </summary>
      Public Sub DeleteExpression( _
            ByVal row1 As Integer, _
            ByVal col1 As Integer, _
            ByVal row2 As Integer, _
            ByVal col2 As Integer)
         '機能：式を削除(初期化)する
         '作成日：2007/10/25
         If IsInvalidAccess(row1, col1, row2, col2) Then
            Throw New InvalidAccessException(IsInvalidAccessErrMessage)
         End If
         CKfgDicExpression.Delete(row1, col1, row2, col2)
      End Sub
      Public Sub DeleteExpression(ByVal row1 As Integer, ByVal col1 As Integer)
         '機能：式を削除(初期化)する
         '作成日：2008/01/07
         DeleteExpression(row1, col1, row1, col1)
      End Sub

      ''' <summary>
      ''' Like DeleteExpression, this clears the data store over the whole range with no editability
      ''' filter.
      ''' </summary>
      Public Sub DeleteData( _
            ByVal row1 As Integer, _
            ByVal col1 As Integer, _
            ByVal row2 As Integer, _
            ByVal col2 As Integer)
         '機能：内部データを削除(初期化)する
         '作成日：2007/10/25
         If IsInvalidAccess(row1, col1, row2, col2) Then
            Throw New InvalidAccessException(IsInvalidAccessErrMessage)
         End If
         CKfgDicData.Delete(row1, col1, row2, col2)
      End Sub
      Public Sub DeleteData(ByVal row1 As Integer, ByVal col1 As Integer)
         '機能：内部データを削除(初期化)する
         '作成日：2008/01/07
         DeleteData(row1, col1, row1, col1)
      End Sub

      ''' <summary>
      ''' Applies the same editability filter as DeleteValue, but to the icon store.
      ''' </summary>
      Public Sub DeleteIcon( _
            ByVal row1 As Integer, _
            ByVal col1 As Integer, _
            ByVal row2 As Integer, _
            ByVal col2 As Integer, _
            ByVal forceEditable As Boolean)
         '機能：アイコンを削除(初期化)する
         '作成日：2007/10/25
         If IsInvalidAccess(row1, col1, row2, col2) Then
            Throw New InvalidAccessException(IsInvalidAccessErrMessage)
         End If
         If forceEditable Then
            CKfgDicIcon.Delete(row1, col1, row2, col2)
         Else
            Dim J, I As Int32
            For J = row1 To row2
               For I = col1 To col2
                  If CKG.DicEditable.GetValue(J, I, CellKind.Cell) Then
                     CKfgDicIcon.Delete(J, I)
                  End If
               Next I
            Next J
         End If
      End Sub
      Public Sub DeleteIcon(ByVal row1 As Integer, ByVal col1 As Integer, ByVal forceEditable As Boolean)
         '機能：アイコンを削除(初期化)する
         '作成日：2008/01/07
         DeleteIcon(row1, col1, row1, col1, forceEditable)
      End Sub

      ''' <summary>
      ''' There is no editability filter. The tool tip store is cleared over the whole range.
      ''' </summary>
      Public Sub DeleteCellToolTip( _
          ByVal row1 As Integer, _
          ByVal col1 As Integer, _
          ByVal row2 As Integer, _
          ByVal col2 As Integer)
         '機能：ツールチップを削除(初期化)する
         '作成日：2007/10/25
         If IsInvalidAccess(row1, col1, row2, col2) Then
            Throw New InvalidAccessException(IsInvalidAccessErrMessage)
         End If
         CKfgDicCellToolTip.Delete(row1, col1, row2, col2)
      End Sub
      Public Sub DeleteCellToolTip(ByVal row1 As Integer, ByVal col1 As Integer)
         '機能：ツールチップを削除(初期化)する
         '作成日：2008/01/07
         DeleteCellToolTip(row1, col1, row1, col1)
      End Sub

      '機能：内部値を取得・設定する
      '作成日：2007/04/09
      '更新日：2008/04/30
      Default Public WriteOnly Property Value(ByVal row1 As Integer, ByVal col1 As Integer, ByVal row2 As Integer, ByVal col2 As Integer) As Object
         Set(ByVal value As Object)
            ' Range setter. Every cell in the inclusive rectangle gets the same value.ToString()
            ' text. The loop counters are the class fields LoopR and LoopC, which all range
            ' setters share, so after this loop they hold row2+1 and col2+1.
            If IsInvalidAccess(row1, col1, row2, col2) Then
               Throw New InvalidAccessException(IsInvalidAccessErrMessage)
            End If
            For LoopR = row1 To row2
               For LoopC = col1 To col2
                  CKfgDicValue.Edit(LoopR, LoopC, value.ToString)
               Next
            Next
         End Set
      End Property
      ''' <summary>
      ''' Default single-cell form. grid(r, c) with two arguments picks this property; four
      ''' arguments pick the write-only range form above. Reads return the value store's content,
      ''' and writes store the assigned object's ToString() text.
      ''' </summary>
      Default Public Property Value(ByVal row1 As Integer, ByVal col1 As Integer) As Object
         Get
            If IsInvalidAccess(row1, col1) Then
               Throw New InvalidAccessException(IsInvalidAccessErrMessage)
            End If
            Return CKfgDicValue.GetValue(row1, col1)
         End Get
         Set(ByVal value As Object)
            If IsInvalidAccess(row1, col1) Then
               Throw New InvalidAccessException(IsInvalidAccessErrMessage)
            End If
            CKfgDicValue.Edit(row1, col1, value.ToString)
         End Set
      End Property

      ''' <summary>
      ''' Passes the string unchanged to every cell in the range. The Nothing-to-empty mapping of
      ''' the single-cell setter below is not applied here.
      ''' </summary>
      Public WriteOnly Property ValueString(ByVal row1 As Integer, ByVal col1 As Integer, ByVal row2 As Integer, ByVal col2 As Integer) As String
         '機能：文字列を取得・設定する
         '作成日：2004/05/18
         '更新日：2004/08/22      値がnullの場合は""とする
         '更新日：2005/07/17      Syntheticsの機能とする
         '更新日：2005/11/01      Editメソッドを使用する
         Set(ByVal value As String)
            If IsInvalidAccess(row1, col1, row2, col2) Then
               Throw New InvalidAccessException(IsInvalidAccessErrMessage)
            End If
            For LoopR = row1 To row2
               For LoopC = col1 To col2
                  CKfgDicValue.Edit(LoopR, LoopC, value)
               Next
            Next
         End Set
      End Property
      Public Property ValueString(ByVal row1 As Integer, ByVal col1 As Integer) As String
         Get
            If IsInvalidAccess(row1, col1) Then
               Throw New InvalidAccessException(IsInvalidAccessErrMessage)
            End If
            Return CKfgDicValue.GetValue(row1, col1)
         End Get
         Set(ByVal value As String)
            If IsInvalidAccess(row1, col1) Then
               Throw New InvalidAccessException(IsInvalidAccessErrMessage)
            End If
            ' Nothing is stored as "", so this setter never hands Nothing to the value store.
            If value Is Nothing Then
               CKfgDicValue.Edit(row1, col1, "")
            Else
               CKfgDicValue.Edit(row1, col1, value)
            End If
         End Set
      End Property

      ''' <summary>
      ''' Writes the same data string to every cell in the rectangle. No setter in this class checks
      ''' DicEditable; only the delete methods that take forceEditable do.
      ''' </summary>
      Public WriteOnly Property Data(ByVal row1 As Integer, ByVal col1 As Integer, ByVal row2 As Integer, ByVal col2 As Integer) As String
         '機能：文字列を取得・設定する
         '作成日：2007/10/19
         Set(ByVal value As String)
            If IsInvalidAccess(row1, col1, row2, col2) Then
               Throw New InvalidAccessException(IsInvalidAccessErrMessage)
            End If
            For LoopR = row1 To row2
               For LoopC = col1 To col2
                  CKfgDicData.Edit(LoopR, LoopC, value)
               Next
            Next
         End Set
      End Property
      ''' <summary>
      ''' Single-cell data access with the same range check as the other parts; the string goes to
      ''' the store as given.
      ''' </summary>
      Public Property Data(ByVal row1 As Integer, ByVal col1 As Integer) As String
         Get
            If IsInvalidAccess(row1, col1) Then
               Throw New InvalidAccessException(IsInvalidAccessErrMessage)
            End If
            Return CKfgDicData.GetValue(row1, col1)
         End Get
         Set(ByVal value As String)
            If IsInvalidAccess(row1, col1) Then
               Throw New InvalidAccessException(IsInvalidAccessErrMessage)
            End If
            CKfgDicData.Edit(row1, col1, value)
         End Set
      End Property

      ''' <summary>
      ''' Writes the same comment text to every cell of the inclusive rectangle.
      ''' </summary>
      Public WriteOnly Property Comment(ByVal row1 As Integer, ByVal col1 As Integer, ByVal row2 As Integer, ByVal col2 As Integer) As String
         '機能：文字列を取得・設定する
         '作成日：2004/09/16
         '更新日：2005/07/17      CellTextをValueに変更する
         '更新日：2005/11/01      Editメソッドを使用する
         Set(ByVal value As String)
            If IsInvalidAccess(row1, col1, row2, col2) Then
               Throw New InvalidAccessException(IsInvalidAccessErrMessage)
            End If
            For LoopR = row1 To row2
               For LoopC = col1 To col2
                  CKfgDicComment.Edit(LoopR, LoopC, value)
               Next
            Next
         End Set
      End Property
      ''' <summary>
      ''' Single-cell comment read and write, each preceded by its own range check.
      ''' </summary>
      Public Property Comment(ByVal row1 As Integer, ByVal col1 As Integer) As String
         '機能：文字列を取得・設定する
         '作成日：2005/10/11
         '更新日：2005/11/01      Editメソッドを使用する
         Get
            If IsInvalidAccess(row1, col1) Then
               Throw New InvalidAccessException(IsInvalidAccessErrMessage)
            End If
            Return CKfgDicComment.GetValue(row1, col1)
         End Get
         Set(ByVal value As String)
            If IsInvalidAccess(row1, col1) Then
               Throw New InvalidAccessException(IsInvalidAccessErrMessage)
            End If
            CKfgDicComment.Edit(row1, col1, value)
         End Set
      End Property

      ''' <summary>
      ''' Writes the same tool tip text to every cell of the inclusive rectangle.
      ''' </summary>
      Public WriteOnly Property CellToolTip(ByVal row1 As Integer, ByVal col1 As Integer, ByVal row2 As Integer, ByVal col2 As Integer) As String
         '機能：文字列を取得・設定する
         '更新日：2009/12/14      作成日
         Set(ByVal value As String)
            If IsInvalidAccess(row1, col1, row2, col2) Then
               Throw New InvalidAccessException(IsInvalidAccessErrMessage)
            End If
            For LoopR = row1 To row2
               For LoopC = col1 To col2
                  CKfgDicCellToolTip.Edit(LoopR, LoopC, value)
               Next
            Next
         End Set
      End Property
      ''' <summary>
      ''' Single-cell tool tip read and write through the tool tip store.
      ''' </summary>
      Public Property CellToolTip(ByVal row1 As Integer, ByVal col1 As Integer) As String
         '機能：文字列を取得・設定する
         '更新日：2009/12/14      作成日
         Get
            If IsInvalidAccess(row1, col1) Then
               Throw New InvalidAccessException(IsInvalidAccessErrMessage)
            End If
            Return CKfgDicCellToolTip.GetValue(row1, col1)
         End Get
         Set(ByVal value As String)
            If IsInvalidAccess(row1, col1) Then
               Throw New InvalidAccessException(IsInvalidAccessErrMessage)
            End If
            CKfgDicCellToolTip.Edit(row1, col1, value)
         End Set
      End Property

      ''' <summary>
      ''' Writes the same expression text to every cell of the inclusive rectangle.
      ''' </summary>
      Public WriteOnly Property Expression(ByVal row1 As Integer, ByVal col1 As Integer, ByVal row2 As Integer, ByVal col2 As Integer) As String
         '機能：文字列を取得・設定する
         '作成日：2005/11/04      ExpressionStringをValueExpressionに変更する
         Set(ByVal value As String)
            If IsInvalidAccess(row1, col1, row2, col2) Then
               Throw New InvalidAccessException(IsInvalidAccessErrMessage)
            End If
            For LoopR = row1 To row2
               For LoopC = col1 To col2
                  CKfgDicExpression.Edit(LoopR, LoopC, value)
               Next
            Next
         End Set
      End Property
      ''' <summary>
      ''' Single-cell expression read and write through the expression store.
      ''' </summary>
      Public Property Expression(ByVal row1 As Integer, ByVal col1 As Integer) As String
         '機能：文字列を取得・設定する
         '作成日：2005/10/11
         '更新日：2005/11/04      ExpressionStringをValueExpressionに変更する
         '更新日：2005/11/01      Editメソッドを使用する
         Get
            If IsInvalidAccess(row1, col1) Then
               Throw New InvalidAccessException(IsInvalidAccessErrMessage)
            End If
            Return CKfgDicExpression.GetValue(row1, col1)
         End Get
         Set(ByVal value As String)
            If IsInvalidAccess(row1, col1) Then
               Throw New InvalidAccessException(IsInvalidAccessErrMessage)
            End If
            CKfgDicExpression.Edit(row1, col1, value)
         End Set
      End Property

      ''' <summary>
      ''' Passes the same Icon object to the store's Edit for each cell in the range.
      ''' </summary>
      Public WriteOnly Property Icon(ByVal row1 As Integer, ByVal col1 As Integer, ByVal row2 As Integer, ByVal col2 As Integer) As System.Drawing.Icon
         '機能：アイコンを取得・設定する
         '作成日：2007/06/16
         Set(ByVal value As System.Drawing.Icon)
            If IsInvalidAccess(row1, col1, row2, col2) Then
               Throw New InvalidAccessException(IsInvalidAccessErrMessage)
            End If
            For LoopR = row1 To row2
               For LoopC = col1 To col2
                  CKfgDicIcon.Edit(LoopR, LoopC, value)
               Next
            Next
         End Set
      End Property
      ''' <summary>
      ''' Single-cell icon read and write, typed as System.Drawing.Icon, through the icon store.
      ''' </summary>
      Public Property Icon(ByVal row1 As Integer, ByVal col1 As Integer) As System.Drawing.Icon
         '機能：アイコンを取得・設定する
         '作成日：2007/06/16
         Get
            If IsInvalidAccess(row1, col1) Then
               Throw New InvalidAccessException(IsInvalidAccessErrMessage)
            End If
            Return CKfgDicIcon.GetValue(row1, col1)
         End Get
         Set(ByVal value As System.Drawing.Icon)
            If IsInvalidAccess(row1, col1) Then
               Throw New InvalidAccessException(IsInvalidAccessErrMessage)
            End If
            CKfgDicIcon.Edit(row1, col1, value)
         End Set
      End Property

      ''' <summary>
      ''' Whole-grid form, using rows 0..Rows-1, columns 0..Cols-1 and a tab separator. A grid with
      ''' no rows or no columns makes row2 or col2 equal -1, which throws with resource message
      ''' Err047 before the range check.
      ''' </summary>
      Public Function ToCSV() As String
         '機能：文字列を取得する
         '作成日：2004/11/02
         '更新日：2007/08/09      個別メソッドを作成したため廃止とする
         Dim row2, col2 As Integer
         row2 = CKG.DicGrid.Rows - 1     'インデックス番号の取得
         col2 = CKG.DicGrid.Cols - 1     'インデックス番号の取得
         'セルが1つもない場合、エラーとする
         If row2 < 0 Or col2 < 0 Then
            Throw New InvalidAccessException(CKG.ResMan.GetString("Err047"))
         End If

         Return ToCSV(0, 0, row2, col2, vbTab)
      End Function
      ''' <summary>
      ''' Uses the same whole-grid bounds as above with the caller's separator. The range overload
      ''' rejects an empty separator.
      ''' </summary>
      Public Function ToCSV(ByVal separator As String) As String
         '機能：文字列を取得する
         '作成日：2004/11/02
         '更新日：2007/08/09      個別メソッドを作成したため廃止とする
         Dim row2, col2 As Integer
         row2 = CKG.DicGrid.Rows - 1     'インデックス番号の取得
         col2 = CKG.DicGrid.Cols - 1     'インデックス番号の取得
         'セルが1つもない場合、エラーとする
         If row2 < 0 Or col2 < 0 Then
            Throw New InvalidAccessException(CKG.ResMan.GetString("Err047"))
         End If

         Return ToCSV(0, 0, row2, col2, separator)
      End Function

      ''' <summary>
      ''' Range form with a tab separator.
      ''' </summary>
      Public Function ToCSV(ByVal row1 As Integer, ByVal col1 As Integer, ByVal row2 As Integer, ByVal col2 As Integer) As String
         '機能：文字列を取得する
         Return ToCSV(row1, col1, row2, col2, vbTab)
      End Function
      ''' <summary>
      ''' The range check runs before the separator check, so a bad range is reported even if the
      ''' separator is also empty. The value store is read cell by cell. No other part (comment,
      ''' expression and so on) is exported.
      ''' </summary>
      Public Function ToCSV(ByVal row1 As Integer, ByVal col1 As Integer, ByVal row2 As Integer, ByVal col2 As Integer, ByVal separator As String) As String
         '機能：文字列を取得する
         '作成日：2004/11/02
         '更新日：2007/08/09      範囲指定用操作をを作成したため、削除
         '更新日：2009/10/01      区切り文字を指定した場合はその文字を使用する(vbTabは使用しない)
         If IsInvalidAccess(row1, col1, row2, col2) Then
            Throw New InvalidAccessException(IsInvalidAccessErrMessage)
         End If

         If separator = "" Then
            Throw New ArgumentException("separatorが、空白です。")
         End If

         'CSV形式文字列設定
         Dim AllCSVString As String = ""
         Dim tmpStr As String = ""
         Dim LoopR, LoopC As Int32
         For LoopR = row1 To row2
            For LoopC = col1 To col2
               tmpStr = CKfgDicValue.GetValue(LoopR, LoopC)
               ' A cell is rejected with Err056 when the separator or vbCrLf appears anywhere in
               ' it. Such text would split into extra cells or rows on import.
               If tmpStr.IndexOf(separator) >= 0 OrElse _
                  tmpStr.IndexOf(vbCrLf) >= 0 Then
                  Throw New InvalidAccessException(CKG.ResMan.GetString("Err056"))
               End If
               ' The first column of each row is written with no leading separator, and each later
               ' column gets one in front. A row of n cells therefore has n-1 separators; for
               ' example, cells a, b, c with a tab give a, tab, b, tab, c.
               Select Case LoopC
                  Case col1   '2010/11/13
                     AllCSVString = String.Concat(AllCSVString, tmpStr)
                  Case Else
                     AllCSVString = String.Concat(AllCSVString, separator, tmpStr)
               End Select
            Next LoopC
            'CSVStringに改行記号を追加する 
            Select Case LoopR
               ' Rows are joined with vbCrLf between them and none after the last. For example, a
               ' 2x2 range a,b / c,d gives a, tab, b, CrLf, c, tab, d.
               Case row2
               Case Else
                  AllCSVString = String.Concat(AllCSVString, vbCrLf)
            End Select
         Next LoopR

         ' If any cell throws Err056, the partly built string is dropped and nothing is returned.
         Return AllCSVString
      End Function

      ''' <summary>
      ''' Tab-separated form of the import below.
      ''' </summary>
      Public Sub FromCSV(ByVal CSVString As String)
         '機能：CSV文字列を設定する
         '作成日：2004/11/02
         '更新日：2005/01/07      行定義と列定義を追加する
         '更新日：2007/08/09      値が設定されていない場合は例外をスローする
         FromCSV(CSVString, vbTab)
      End Sub
      ''' <summary>
      ''' Replaces the grid size and value text from delimited text. Lines are split on vbCrLf and
      ''' cells on the separator through CKG.ZenneRen.GetElement; the grid is then resized and
      ''' filled from row 0, column 0. Only the value store is written here.
      ''' </summary>
      Public Sub FromCSV(ByVal CSVString As String, ByVal separator As String)
         '機能：CSV文字列を設定する
         '作成日：2004/11/02
         '更新日：2005/01/07      行定義と列定義を追加する
         '更新日：2007/08/09      値が設定されていない場合は例外をスローする
         '更新日：2011/02/20      セルが1つずつずれるバグを修正する
         If CSVString = "" Then
            Throw New InvalidAccessException(CKG.ResMan.GetString("Err047"))
         End If

         Dim LoopR, LoopC As Int32
         ' Holds the largest column upper bound seen across rows, which is the widest row's cell
         ' count minus one.
         Dim colIdx As Integer = 0
         Dim tmpRow() As String = CKG.ZenneRen.GetElement(CSVString, vbCrLf)
         ' A jagged array with one inner array per line, so rows can have different lengths.
         Dim tmpCell(tmpRow.GetUpperBound(0))() As String
         '列数と行数を求める
         For LoopR = 0 To tmpRow.GetUpperBound(0)
            tmpCell(LoopR) = CKG.ZenneRen.GetElement(tmpRow(LoopR), separator)
            ' Example: lines a,tab,b,tab,c and d give upper bounds 2 and 0. colIdx ends at 2, so
            ' the grid gets 3 columns.
            If colIdx < tmpCell(LoopR).GetUpperBound(0) Then
               colIdx = tmpCell(LoopR).GetUpperBound(0)
            End If
         Next
         'アイテム数の設定
         CKG.DicGrid.Rows = 0
         CKG.DicGrid.Cols = 0
         CKG.DicGrid.Rows = (tmpCell.GetUpperBound(0) + 1)
         CKG.DicGrid.Cols = colIdx + 1
         For LoopR = 0 To tmpCell.GetUpperBound(0)
            For LoopC = 0 To colIdx
               ' A row shorter than the widest one raises IndexOutOfRangeException at its first
               ' missing column. The Catch turns that into Exit For, which leaves only the column
               ' loop, so filling goes on with the next row. In the example above, the second row
               ' writes column 0 only. Any other exception from Edit also ends that row without
               ' being reported.
               Try
                  ' Elements that are Nothing are written as "".
                  CKfgDicValue.Edit(LoopR, LoopC, ValueToCellValue(tmpCell(LoopR)(LoopC)))
               Catch ex As Exception
                  Exit For
               End Try
            Next LoopC
         Next LoopR
      End Sub

      ''' <summary>
      ''' Whole-grid form. An empty grid throws Err047, the same as the whole-grid ToCSV.
      ''' </summary>
      Public Function ToArray() As String(,)
         '機能：二次元配列を取得する
         '作成日：2007/05/29
         Dim row2, col2 As Integer
         row2 = CKG.DicGrid.Rows - 1     'インデックス番号の取得
         col2 = CKG.DicGrid.Cols - 1     'インデックス番号の取得
         'セルが1つもない場合、エラーとする
         If row2 < 0 Or col2 < 0 Then
            Throw New InvalidAccessException(CKG.ResMan.GetString("Err047"))
         End If
         Return ToArray(0, 0, row2, col2)
      End Function
      ''' <summary>
      ''' Returns a new zero-based array whose element (0,0) is cell (row1,col1). For example, range
      ''' (2,3)-(4,3) gives a 3 by 1 array, and its element (2,0) comes from cell (4,3).
      ''' </summary>
      Public Function ToArray(ByVal row1 As Integer, ByVal col1 As Integer, ByVal row2 As Integer, ByVal col2 As Integer) As String(,)
         '機能：二次元配列を取得する
         '作成日：2007/05/18
         If IsInvalidAccess(row1, col1, row2, col2) Then
            Throw New InvalidAccessException(IsInvalidAccessErrMessage)
         End If

         ' Visual Basic array bounds are upper indexes, so row2-row1 gives row2-row1+1 elements.
         ' The range check has already made both differences zero or more.
         Dim tmpArray(row2 - row1, col2 - col1) As String
         Dim LoopR, LoopC As Int32
         For LoopR = row1 To row2
            For LoopC = col1 To col2
               tmpArray(LoopR - row1, LoopC - col1) = CKfgDicValue.GetValue(LoopR, LoopC)
            Next LoopC
         Next LoopR
         Return tmpArray
      End Function

      ''' <summary>
      ''' Resizes the grid to the array's shape and writes each element's text into the value store
      ''' at the same indexes, with no editability check. A Nothing array fails at GetUpperBound. A
      ''' zero-length dimension has an upper bound of -1, so that grid dimension becomes 0 and no
      ''' cell is written.
      ''' </summary>
      Public Sub FromArray(ByVal valArray As String(,))
         '機能：２次元配列形式文字列を設定する
         '作成日：2007/08/09
         Dim rowIdx As Integer = valArray.GetUpperBound(0)
         Dim colIdx As Integer = valArray.GetUpperBound(1)
         'アイテム数の設定
         CKG.DicGrid.Rows = 0
         CKG.DicGrid.Cols = 0
         CKG.DicGrid.Rows = rowIdx + 1
         CKG.DicGrid.Cols = colIdx + 1

         Dim LoopR, LoopC As Int32
         For LoopR = 0 To rowIdx
            For LoopC = 0 To colIdx
               ' Nothing elements become "" through ValueToCellValue.
               CKfgDicValue.Edit(LoopR, LoopC, ValueToCellValue(valArray(LoopR, LoopC)))
            Next LoopC
         Next LoopR
      End Sub

      ''' <summary>
      ''' Passes the range straight to CKG.ClipboardA without calling IsInvalidAccess.
      ''' </summary>
      Public Sub ToClipboard(ByVal row1 As Integer, ByVal col1 As Integer, ByVal row2 As Integer, ByVal col2 As Integer)
         '機能：セルの値をクリップボードに取得する
         '作成日：2007/06/02
         CKG.ClipboardA.ToClipboard(row1, col1, row2, col2)
      End Sub
      ''' <summary>
      ''' Single-cell copy, with the cell used as both corners.
      ''' </summary>
      Public Sub ToClipboard(ByVal row1 As Integer, ByVal col1 As Integer)
         '機能：セルの値をクリップボードに取得する
         '作成日：2007/06/02
         CKG.ClipboardA.ToClipboard(row1, col1, row1, col1)
      End Sub

      ''' <summary>
      ''' All flags are passed unchanged to CKG.ClipboardA.FromClipBoard. This class adds no range
      ''' check or editability filter of its own.
      ''' </summary>
      Public Sub FromClipBoard( _
            ByVal row1 As Integer, ByVal col1 As Integer, _
            ByVal row2 As Integer, ByVal col2 As Integer, _
            ByVal withFocus As Boolean, _
            ByVal forceRect As Boolean, _
            ByVal forceEditable As Boolean)
         '機能：シートの範囲にクリップボードのデータを貼り付ける
         '作成日：2007/06/02
         CKG.ClipboardA.FromClipBoard(row1, col1, row2, col2, withFocus, forceRect, forceEditable)
      End Sub
      ''' <summary>
      ''' Single-cell paste target, with the cell used as both corners. forceRect and forceEditable
      ''' are passed on as given.
      ''' </summary>
      Public Sub FromClipBoard( _
            ByVal row1 As Integer, ByVal col1 As Integer, _
            ByVal withFocus As Boolean, _
            ByVal forceRect As Boolean, _
            ByVal forceEditable As Boolean)
         '機能：シートの範囲にクリップボードのデータを貼り付ける
         '作成日：2007/06/02
         CKG.ClipboardA.FromClipBoard(row1, col1, row1, col1, withFocus, forceRect, forceEditable)
      End Sub


      '機能：string型に変換する
      '作成日：2007/08/09
      '更新日：2007/08/09      KsGridの値設定可能な型を判断する
      Private Function ValueToCellValue(ByVal value As Object) As String
         ' Used by FromCSV and FromArray. Nothing becomes "", and any other object becomes its
         ' ToString() result.
         If value Is Nothing Then
            Return ""
         Else
            Return value.ToString
         End If
      End Function


#Region "ＩＳ判断用内部基本操作(コード使用はSystemOperation以外は不可)"
      '機能：実行するプロパティ操作が範囲エラーになると
      '      True、問題なければFalseを返す.(複数セルを対象とする場合)
      '作成日：2007/06/14
      '更新日：2007/10/24      パンチャーで操作対象としているcol1の範囲エラー判定を追加する
      Friend Function IsInvalidAccess(ByVal row1 As Integer, ByVal col1 As Integer, ByVal row2 As Integer, ByVal col2 As Integer) As Boolean
         'ROW1,2の範囲判定
         If (row1 < 0) OrElse (row1 >= CKG.DicGrid.Rows) Then
            ' Checks run in the order row1, row2, col1, col2 against the current DicGrid size and
            ' stop at the first failure, leaving a message for that bound. The range must be given
            ' with the smaller index first: row2 < row1 or col2 < col1 fails even when both cells
            ' exist. Example: with 5 rows, (0,0,5,0) passes row1 and fails at row2 because 5 >= 5.
            IsInvalidAccessErrMessage = "row1が範囲を超えています。"
            Return True
         End If
         If (row2 < row1) OrElse (row2 >= CKG.DicGrid.Rows) Then
            IsInvalidAccessErrMessage = "row2が範囲を超えているかrow1より小さい数が設定されています。.Cellクラスは、row1,row2(col1,col2)の順序を問いません。"
            Return True
         End If

         'COL1,2の範囲判定
         If (col1 < 0) OrElse (col1 >= CKG.DicGrid.Cols) Then
            IsInvalidAccessErrMessage = "col1が範囲を超えています。"
            Return True
         End If
         If (col2 < col1) OrElse (col2 >= CKG.DicGrid.Cols) Then
            IsInvalidAccessErrMessage = "col2が範囲を超えているかcol1より小さい数が設定されています。.Cellクラスは、row1,row2(col1,col2)の順序を問いません。"
            Return True
         End If

         ' Success clears the message, so the field holds text only after a True result and until
         ' the next check overwrites it.
         IsInvalidAccessErrMessage = ""
         Return False
      End Function
      '機能：実行するプロパティ操作が範囲エラーになると
      '      True、問題なければFalseを返す.(１セルを対象とする場合)
      '作成日：2004/08/15
      '更新日：2007/06/14      関数名変更，範囲エラー判定をIsInvalidAccessプロシージャーに委譲
      Friend Function IsInvalidAccess(ByVal row1 As Integer, ByVal col1 As Integer) As Boolean
         ' Both corners are the same cell. The row2 and col2 tests can then fail only if row1 or
         ' col1 has already failed, so a single-cell error always names row1 or col1.
         Return IsInvalidAccess(row1, col1, row1, col1)
      End Function
#End Region


      ''' <summary>
      ''' Friend constructor: only code in the same assembly can create an instance, by passing the
      ''' owning grid.
      ''' </summary>
      Friend Sub New(ByVal RaltaLiaA As RaltaLia)
         '機能：コンストラクタ
         '更新日：2007/05/31      Cellクラスから統合により変更する

         '変数定義
         CKG = RaltaLiaA
         ' The stores are captured once here, but the grid size is not; it is read from
         ' CKG.DicGrid on every check. Resizing the grid therefore needs no change here, but if
         ' the owner replaces a store object later, this instance keeps using the earlier one.
         CKfgDicValue = CKG.DicValue
         CKfgDicComment = CKG.DicValComment
         CKfgDicExpression = CKG.DicValExpression
         CKfgDicData = CKG.DicValData
         CKfgDicIcon = CKG.DicValIcon
         CKfgDicCellToolTip = CKG.DicValCellToolTip
      End Sub


   End Class
End Namespace
