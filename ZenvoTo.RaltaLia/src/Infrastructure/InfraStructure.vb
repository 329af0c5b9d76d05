' Holds the grid's merge and border value types plus a helper class that converts between cell
' indexes and display positions. MergeInfo stores how far a cell's merge reaches to the right and
' down, and which cell owns it. HasLine turns four border flags into one HasLineResult value.
' Functions reads the RaltaLia instance given to its constructor, using DrawingA's cell array and
' index-to-position table and the DicMerge table. Every Functions method goes through that stored
' reference, so it must be set first.
Namespace Infrastructure

#Region "Merge関連"

    ''' <summary>
    ''' セルの結合状態を表す
    ''' </summary>
    ''' <remarks></remarks>
    Friend Structure MergeInfo

        ''' <summary>自身を起点として右方向に何個統合しているか</summary>
        Friend MergeRight As Integer

        ''' <summary>自身を起点として下方向に何個統合しているか</summary>
        Friend MergeDown As Integer

        ''' <summary>自身は誰のマージか（行）</summary>
        Friend MergeRow As Integer

        ''' <summary>自身は誰のマージか（列）</summary>
        Friend MergeCol As Integer

        ''' <summary>自身を起点として右方向に何個統合しているか（基本設定値）</summary>
        Friend MergeOrgRight As Integer

        ''' <summary>自身を起点として下方向に何個統合しているか（基本設定値）</summary>
        Friend MergeOrgDown As Integer

        ''' <summary>
        ''' セルはマージされるものかを判定する。
        ''' </summary>
        ''' <returns>[True]：マージ [False]：マージではない</returns>
        ''' <remarks>マージされている、されていない、の判定では無く、
        '''  マージするものである、ないの判定である。
        '''  マージされる、された場合のセルは [False]</remarks>
        Friend Function IsMerge() As Boolean
            ' Only the span fields are read, so this is True for the cell that starts a merge. For
            ' example, MergeRight=2 and MergeDown=0 gives True, while both at 0 gives False
            ' whatever the owner fields hold.
            If Me.MergeRight > 0 OrElse Me.MergeDown > 0 Then
                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' セルはマージされる、されたかを判定する。
        ''' </summary>
        ''' <returns>[True]：マージされる(された) [False]：マージされない</returns>
        Friend Function IsMerged() As Boolean
            ' Both owner fields must be negative for False, for example -1 and -1. A value of 0 in
            ' either one counts as an owner, so a structure left at its default values returns
            ' True here.
            If Me.MergeCol >= 0 OrElse Me.MergeRow >= 0 Then
                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' セルはマージ関連するか
        ''' </summary>
        ''' <returns>[True]関連する [False]関連しない</returns>
        Friend Function IsMergeOrMerged() As Boolean
            ' Returns False only when both checks fail, so a cell that starts a merge and a cell
            ' covered by one both give True.
            If Me.IsMerge = False AndAlso Me.IsMerged = False Then
                Return False
            Else
                Return True
            End If
        End Function

    End Structure

#End Region

#Region "罫線関連"

    ''' <summary>線があるかを表す</summary>
    Friend Structure HasLine
        ''' <summary>上</summary>
        Friend Top As Boolean

        ''' <summary>左</summary>
        Friend Left As Boolean

        ''' <summary>右</summary>
        Friend Right As Boolean

        ''' <summary>下</summary>
        Friend Bottom As Boolean

        ''' <summary>状態を返す</summary>
        Friend Function Result() As HasLineResult

            ' Each test below matches all four flags exactly, and together they cover all sixteen
            ' combinations, so their order does not change the result. For example, Top=True,
            ' Left=True, Right=False and Bottom=False gives TopLeft.
            If Me.Top = True AndAlso Me.Left = True AndAlso Me.Right = False AndAlso Me.Bottom = False Then
                Return HasLineResult.TopLeft
            End If

            If Me.Top = True AndAlso Me.Left = True AndAlso Me.Right = True AndAlso Me.Bottom = False Then
                Return HasLineResult.TopLeftRight
            End If

            If Me.Top = True AndAlso Me.Left = True AndAlso Me.Right = False AndAlso Me.Bottom = True Then
                Return HasLineResult.TopLeftBottom
            End If

            If Me.Top = True AndAlso Me.Left = True AndAlso Me.Right = True AndAlso Me.Bottom = True Then
                Return HasLineResult.All
            End If

            If Me.Top = True AndAlso Me.Left = False AndAlso Me.Right = False AndAlso Me.Bottom = False Then
                Return HasLineResult.Top
            End If

            If Me.Top = True AndAlso Me.Left = False AndAlso Me.Right = True AndAlso Me.Bottom = False Then
                Return HasLineResult.TopRight
            End If

            If Me.Top = True AndAlso Me.Left = False AndAlso Me.Right = False AndAlso Me.Bottom = True Then
                Return HasLineResult.TopBottom
            End If

            If Me.Top = True AndAlso Me.Left = False AndAlso Me.Right = True AndAlso Me.Bottom = True Then
                Return HasLineResult.TopRightBottom
            End If

            If Me.Top = False AndAlso Me.Left = True AndAlso Me.Right = False AndAlso Me.Bottom = False Then
                Return HasLineResult.Left
            End If

            If Me.Top = False AndAlso Me.Left = True AndAlso Me.Right = True AndAlso Me.Bottom = False Then
                Return HasLineResult.LeftRight
            End If

            If Me.Top = False AndAlso Me.Left = True AndAlso Me.Right = False AndAlso Me.Bottom = True Then
                Return HasLineResult.LeftBottom
            End If

            If Me.Top = False AndAlso Me.Left = True AndAlso Me.Right = True AndAlso Me.Bottom = True Then
                Return HasLineResult.LeftRightBottom
            End If

            If Me.Top = False AndAlso Me.Left = False AndAlso Me.Right = True AndAlso Me.Bottom = False Then
                Return HasLineResult.Right
            End If

            If Me.Top = False AndAlso Me.Left = False AndAlso Me.Right = True AndAlso Me.Bottom = True Then
                Return HasLineResult.RightBottom
            End If

            If Me.Top = False AndAlso Me.Left = False AndAlso Me.Right = False AndAlso Me.Bottom = True Then
                Return HasLineResult.Bottom
            End If

            If Me.Top = False AndAlso Me.Left = False AndAlso Me.Right = False AndAlso Me.Bottom = False Then
                Return HasLineResult.NoLine
            End If

            Throw New InvalidOperationException("An unexpected error has occured.")

        End Function

    End Structure

#End Region

    ''' <summary>KsGrid関数群クラス</summary>
    Public Class Functions

        ''' <summary>KsGrid本体への参照</summary>
        Private CKG As RaltaLia

        ''' <summary>位置Posに対応するインデックスを返す</summary>
        ''' <param name="rowPosition">行Position</param>
        ''' <param name="colPosition">列Posision</param>
        ''' <param name="row">行Index</param>
        ''' <param name="col">列Index</param>
        ''' <remarks>行インデックス（Us）、列インデックス（Us）</remarks>
        Public Sub IndexFromPosition(ByVal rowPosition As Integer, ByVal colPosition As Integer, ByRef row As Integer, ByRef col As Integer)

            ' 見つからない場合は、【-1】を返却する
            Try
                ' The cell array is indexed by position, and each element carries the row and
                ' column index of the cell shown there.
                row = CKG.DrawingA.DAT_ArrayCell(rowPosition, colPosition).RowIndex
                col = CKG.DrawingA.DAT_ArrayCell(rowPosition, colPosition).ColIndex
            Catch ex As Exception
                ' Exceptions are matched by type name. Only an index outside the array is turned
                ' into the -1, -1 result; any other exception is passed on to the caller.
                Select Case ex.GetType().Name
                    Case "IndexOutOfRangeException"
                        row = -1
                        col = -1
                    Case Else
                        Throw ex
                End Select
            End Try

        End Sub

        ''' <summary>インデックスに対応する位置を返す</summary>
        ''' <param name="row">行Index</param>
        ''' <param name="col">列Index</param>
        ''' <param name="rowPosition">行Position</param>
        ''' <param name="colPosition">列Posision</param>
        ''' <remarks>行インデックス（Us）、列インデックス（Us）</remarks>
        Public Sub PositionFromIndex(ByVal row As Integer, ByVal col As Integer, ByRef rowPosition As Integer, ByRef colPosition As Integer)

            ' Row must lie in 0 to Rows-1. With Rows=10, row 9 passes and row 10 raises
            ' InvalidAccessException with the Err035 resource text. The column check below works
            ' the same way against Cols.
            If Not (row >= 0 AndAlso row < CKG.DicGrid.Rows) Then
                Throw New Exceptions.InvalidAccessException(CKG.ResMan.GetString("Err035"))
            End If

            If Not (col >= 0 AndAlso col < CKG.DicGrid.Cols) Then
                Throw New Exceptions.InvalidAccessException(CKG.ResMan.GetString("Err035"))
            End If

            Dim Info As PositionInfo
            ' The table entry holds both the position and, for each axis, whether that position
            ' falls outside the range.
            Info = CKG.DrawingA.DAT_DicIndexToPosition.GetValue(row, col)

            ' Or does not short-circuit, but both sides are plain comparisons. A value other than
            ' InRect on either axis sets both outputs to -1, so callers never receive a half-valid
            ' position.
            If Not (Info.OutOfCol = OutOfRangePos.InRect) Or Not (Info.OutOfRow = OutOfRangePos.InRect) Then
                rowPosition = -1
                colPosition = -1
            Else
                rowPosition = Info.RowPos
                colPosition = Info.ColPos
            End If

        End Sub

        ''' <summary>結合している場合の、結合していない方のCellインデックスを返す</summary>
        ''' <param name="row">開始行</param>
        ''' <param name="col">開始列</param>
        ''' <param name="row2">結合先行</param>
        ''' <param name="col2">結合先列</param>
        ''' <remarks></remarks>
        Public Sub GetMergeEndCell(ByVal row As Integer, ByVal col As Integer, ByRef row2 As Integer, ByRef col2 As Integer)
            ' The end cell is the start plus the spans read from DicMerge, with no bounds check.
            ' Starting at row 3, col 2 with MergeDown=1 and MergeRight=2 gives row 4, col 4. A
            ' cell with both spans at zero returns itself.
            Dim Mg As MergeInfo
            Mg = CKG.DicMerge.GetValue(row, col)
            row2 = row + Mg.MergeDown
            col2 = col + Mg.MergeRight
        End Sub

        ''' <summary>コンストラクタ</summary>
        ''' <param name="RaltaLiaA">RaltaLia</param>
        Public Sub New(ByVal RaltaLiaA As RaltaLia)
            ' Kept for the object's lifetime. IndexFromPosition, PositionFromIndex and
            ' GetMergeEndCell all read the grid through this reference.
            CKG = RaltaLiaA
        End Sub

    End Class

End Namespace
