' Keeps the focus range, in-cell editor and cut/copy state of one RaltaLia grid, and turns keys,
' mouse clicks, double clicks and blink-timer ticks into changes of them. Every focus change goes
' through SetFocus. SetFocus raises BeforeFocusChange, checks which cells may take focus, widens
' the range over merged cells into IndexForPosA, scrolls if asked, redraws and raises
' AfterFocusChange. CalcFocusForDraw and Draw turn that index range into clipped screen positions,
' paint the frame, the header highlight and the blinking cut/copy frame, and then let DrawEditer
' place the editor that SetValueEditer prepared. HideEditer closes that editor and writes its
' value back to the main cell, so it has to run before the main cell changes. Cut and copy store a
' rectangle in CutCopyData and start the blink timer, and ExitCutCopy or a foreign clipboard ends
' it.
Imports System.Windows.Forms
Imports System.Drawing

Namespace Infrastructure
    ''' <summary>
    ''' Focus frame, selection range, in-cell editors, cut/copy frame and keyboard handling for one
    ''' RaltaLia. It works in two coordinate systems. Indexes (IndexForPosA, MainRowIndexA) are grid
    ''' rows and columns. Positions (CellPos, MainRowPosA) index the drawing array DAT_ArrayCell and
    ''' exist only for cells on screen. -1 in every corner means no focus, or nothing on screen.
    ''' </summary>
    Public Class Focusing
        ''' <summary>
        ''' KeyDown sets this on entry and clears it on its normal exits. A KeyDown that arrives
        ''' while another is still running, for example through the Application.DoEvents calls in
        ''' SetFocus or SelectToEnd, returns at once and does nothing.
        ''' </summary>
        Private IsNowKeyDown As Boolean        '<キーを押した>の処理が実行している時はTrue
        ''' <summary>
        ''' Set by Enter when it moves the focus. The KeyPress of the same Enter then reaches
        ''' ShowEditer, which only clears it and does nothing, so the cell moved to opens no editor.
        ''' KeyUp of the same Enter clears it in any case.
        ''' </summary>
        Private IsKillKeyPress As Boolean   '<キーを押した>の後KeyPress()で何もしないようにするフラグ
        ''' <summary>
        ''' False skips the DicCanFocus check of the next SetFocus call only. Each SetFocus call
        ''' sets it back to True, also when the call is blocked by IsNowSetingFocus, cancelled by a
        ''' handler or rejected by the range checks. Callers therefore set it to False just before
        ''' the SetFocus call that they have already checked themselves.
        ''' </summary>
        Private CheckCanFocusA As Boolean = True

        ''' <summary>
        ''' Holds the grid's cursor while SetFocus or SelectToEnd show the wait cursor during a long
        ''' scan, so the same cursor can be put back afterwards.
        ''' </summary>
        Private TempCursor As Cursor
        ''' <summary>
        ''' The owning grid. Every data dictionary (DicGrid, DicMerge, DicVisible, DicCanFocus and
        ''' the rest), the three editors, the key preview box, the clipboard helper and the blink
        ''' timer are reached through it.
        ''' </summary>
        Private CKG As RaltaLia
        ''' <summary>
        ''' The grid's drawing object, taken from CKG.DrawingA in the constructor. It holds
        ''' DAT_ArrayCell, the visible-area rectangle and the Draw call that this class makes after
        ''' each state change.
        ''' </summary>
        Private CKG_Drawing As Drawing


        '++++++++++++++++<フォーカスに関するStructure及びEnum>+++++++++++++++++++++++++++++++++++++++++++++
        Friend Structure CutCopyRect
            '+++<StructureでEnum>++++++++++++++++++++++++++++++++++++++++++++++++++
            Friend Enum CutCopy
                none
                Cut
                Copy
            End Enum
            '+++<StructureでEnumここまで>++++++++++++++++++++++++++++++++++++++++++

            Friend IsCutCopyA As CutCopy 'Cut OR Copy
            ''' <summary>
            ''' Setting the mode to none also resets all four corners to -1, so a cleared record
            ''' never keeps an old rectangle. Setting Cut or Copy leaves the corners untouched, so
            ''' CutCopy writes them separately.
            ''' </summary>
            Friend Property IsCutCopy() As CutCopy
                Get
                    Return IsCutCopyA
                End Get
                Set(ByVal Value As CutCopy)
                    IsCutCopyA = Value
                    If IsCutCopyA = CutCopy.none Then
                        Row1 = -1
                        Row2 = -1
                        Col1 = -1
                        Col2 = -1
                    End If
                End Set
            End Property
            ''' <summary>
            ''' The corners are grid indexes. CutCopy stores the given top-left corner and the
            ''' bottom-right corner moved to the end of any merge that covers it.
            ''' </summary>
            Friend Row1 As Integer
            Friend Col1 As Integer
            Friend Row2 As Integer
            Friend Col2 As Integer

            ''' <summary>
            ''' Copies the four corners into a CellArea, the form that CalcFocusArea takes when Draw
            ''' computes the blinking frame. The function result variable receives the values, so no
            ''' Return is needed.
            ''' </summary>
            Friend Function CutCopyArea() As CellArea
                CutCopyArea.Row1 = Row1
                CutCopyArea.Row2 = Row2
                CutCopyArea.Col1 = Col1
                CutCopyArea.Col2 = Col2
            End Function
        End Structure

        ''' <summary>
        ''' Records the side toward which AdjustSelect last grew the range: N or S in
        ''' AdjustSelectDirNS, E or W in AdjustSelectDirEW. Releasing Shift in KeyUp sets both back
        ''' to none.
        ''' </summary>
        Private Enum Direction
            none
            N
            E
            S
            W
        End Enum

        ''' <summary>
        ''' Working rectangle of SetFocus while it widens a range over merged cells. Row1/Col1 and
        ''' Row2/Col2 are the top-left and bottom-right grid indexes of the block being built.
        ''' </summary>
        Private Structure MergeRect
            Friend Row1 As Integer
            Friend Col1 As Integer
            Friend Row2 As Integer
            Friend Col2 As Integer
            Friend IsMerge As Boolean
            Friend RowPos1 As Integer
            Friend ColPos1 As Integer
        End Structure
        '++++++++++++++++<フォーカスに関するStructure及びEnumここまで>+++++++++++++++++++++++++++++++++++++++++++

        '++++++++++++++++<プロパティメンバー>++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        '=============================================================================================
        '***UpdateOnLeave 入力中のセルでセル以外の場所をクリックしようとした時、入力を確定するかどうか?
        '=============================================================================================
        Friend RectFlameColorA As Color
        ''' <summary>
        ''' CalcFocusForDraw paints this color over the cells inside the focus range, except the
        ''' main cell.
        ''' </summary>
        Friend RectBackColorA As Color
        ''' <summary>
        ''' Line width given to DrawFocusRect for both the focus frame and the cut/copy frame.
        ''' </summary>
        Friend RectLineWidthA As Integer
        Friend UpdateOnLeaveA As Boolean
        '****************************<UpdateOnLeaveここまで>******************************************
        '=============================================================================================
        '=============================================================================================
        '***CheckCanFocus パフォーマンス向上のためfalseとすれば入力制限をチェックしない**
        '=============================================================================================
        Public Property UpdateOnLeave() As Boolean
            Get
                Return UpdateOnLeaveA
            End Get
            Set(ByVal Value As Boolean)
                UpdateOnLeaveA = Value
            End Set
        End Property

        ''' <summary>
        ''' Writes the same flag that SetFocus resets. Setting it to False from outside affects only
        ''' the next SetFocus call.
        ''' </summary>
        Public Property CheckCanFocus() As Boolean
            Get
                Return CheckCanFocusA
            End Get
            Set(ByVal Value As Boolean)
                CheckCanFocusA = Value
            End Set
        End Property
        '****************************<CheckCanFocusここまで>******************************************
        '=============================================================================================
        '=============================================================================================
        '***SelectedRowHeaderColor 選択時にセル選択した場合そのセルのヘッダの色も変わるがその色***
        '=============================================================================================
        Private FillA As Boolean
        ''' <summary>
        ''' The selection unit. SetFocusByMouse, SetFocus, AdjustSelect, SelectToEnd, MoveEnd,
        ''' MoveCell, KeyPress and the header painting in CalcFocusForDraw each branch on it. None
        ''' makes SetFocus return after BeforeFocusChange without changing anything.
        ''' </summary>
        Private FocusingA As FocusingMethods
        ''' <summary>
        ''' Decides what a click on the fixed header cells selects. WithSelectAll adds the top-left
        ''' corner header, which selects the whole grid. ByRowByColumn and WithSelectAll let the row
        ''' and column headers select whole rows or columns.
        ''' </summary>
        Private LineSelectionA As SelectionMethods
        ''' <summary>
        ''' When True, SetValueEditer copies the cell's back color onto the text box or combo
        ''' editor.
        ''' </summary>
        Private ReflectionBackColorA As Boolean
        ''' <summary>
        ''' When True, SetValueEditer copies the cell's fore color onto the text box or combo
        ''' editor.
        ''' </summary>
        Private ReflectionForeColorA As Boolean
        ''' <summary>
        ''' When True, SetValueEditer copies the cell's font onto the text box or combo editor.
        ''' </summary>
        Private ReflectionFontA As Boolean
        ''' <summary>
        ''' Type of the cell whose editor SetValueEditer last prepared. DrawEditer decides which
        ''' editor to show from it, and HideEditer decides which editor value to read and write
        ''' back. It must therefore keep its value until HideEditer has run.
        ''' </summary>
        Private CellTypeNow As CellTypes
        ''' <summary>
        ''' CalcFocusForDraw paints this color on the fixed columns of the rows in the focus range,
        ''' when SelectedRowHeaderA is set.
        ''' </summary>
        Private SelectedRowHeaderColorA As Color
        Public Property SelectedRowHeaderColor() As Color
            Get
                Return SelectedRowHeaderColorA
            End Get
            Set(ByVal Value As Color)
                SelectedRowHeaderColorA = Value
            End Set
        End Property

        ''' <summary>
        ''' CalcFocusForDraw paints this color on the fixed rows of the columns in the focus range,
        ''' when SelectedColHeaderA is set.
        ''' </summary>
        Private SelectedColHeaderColorA As Color
        Public Property SelectedColHeaderColor() As Color
            Get
                Return SelectedColHeaderColorA
            End Get
            Set(ByVal Value As Color)
                SelectedColHeaderColorA = Value
            End Set
        End Property

        '****************************<SelectedRowHeaderColorここまで>********************************
        '=============================================================================================

        '=============================================================================================
        '***SelectedColHeader 列のヘッダーを選択する ***
        Private SelectedColHeaderA As Boolean
        Public Property SelectedColHeader() As Boolean
            Get
                Return SelectedColHeaderA
            End Get
            Set(ByVal Value As Boolean)
                SelectedColHeaderA = Value
            End Set
        End Property

        ''' <summary>
        ''' Turns on the row-header highlight in CalcFocusForDraw. It has no effect in ByCol and
        ''' ByColAlone modes, or when the grid has no fixed columns.
        ''' </summary>
        Private SelectedRowHeaderA As Boolean
        Public Property SelectedRowHeader() As Boolean
            Get
                Return SelectedRowHeaderA
            End Get
            Set(ByVal Value As Boolean)
                SelectedRowHeaderA = Value
            End Set
        End Property
        '****************************<SelectedColHeaderここまで>*****************************************
        '=============================================================================================

        '=============================================================================================
        '***ShowEditerTypes Editerの表示の状態を返す***
        Private IsShowEditerFlgA As Boolean
        ''' <summary>
        ''' Editor type that DrawEditer last recorded. HideEditer sets it to None. KeyPress reads it
        ''' right after ShowEditer to decide whether to put the typed character into the text box or
        ''' the combo.
        ''' </summary>
        Private ShowEditerTypesA As CellTypes
        Public ReadOnly Property ShowEditerTypes() As CellTypes
            Get
                Return ShowEditerTypesA
            End Get
        End Property
        '****************************<ShowEditerTypesここまで>****************************************
        '=============================================================================================

        Private MovingDirectionOfFocusA As MovingDirectionFocus
        ''' <summary>
        ''' MainRowIndexA/MainColIndexA is the main cell: the top-left of the merge block holding
        ''' the first corner given to SetFocus, which is not always Row1/Col1 of the range. The Last
        ''' pair keeps the previous main cell, and MoveCell uses it to return to a column or row
        ''' after passing through a merge. MainRowPosA/MainColPosA is the main cell's position in
        ''' DAT_ArrayCell, -1 when it is off screen.
        ''' </summary>
        Private MainRowIndexA As Integer = -1, MainColIndexA As Integer = -1, LastMainRowIndexA As Integer = -1, LastMainColIndexA As Integer = -1, MainRowPosA As Integer = -1, MainColPosA As Integer = -1
        ''' <summary>
        ''' The focused range in grid indexes, after SetFocus has widened it over merges and trimmed
        ''' hidden edge rows and columns. Row1 = -1 means there is no focus.
        ''' </summary>
        Private IndexForPosA As CellArea

        ''' <summary>
        ''' IndexForPosA clipped to positions in DAT_ArrayCell by CalcFocusForDraw. All four corners
        ''' are -1 when the range is wholly off screen.
        ''' </summary>
        Private CellPos As CellArea
        ''' <summary>
        ''' The CellPos that was in effect before the latest focus change.
        ''' </summary>
        Private LastCellPos As CellArea
        ''' <summary>
        ''' The corners last applied by SetFocus, after the BeforeFocusChange handler has had its
        ''' chance to change them. A call that repeats the same corners without showInRect returns
        ''' early and raises no events.
        ''' </summary>
        Private LastCellInput As CellArea
        ''' <summary>
        ''' Which sides of the focus frame are drawn. CalcFocusArea turns off the side of any edge
        ''' that lies beyond the visible area.
        ''' </summary>
        Private FrameShowA As FrameShow
        ''' <summary>
        ''' Passed with the focus frame to DrawFocusRect. Rect returns it moved from grid
        ''' coordinates to parent coordinates.
        ''' </summary>
        Private DFRRectangleA As Rectangle
        ''' <summary>
        ''' Reentry guard for SetFocus. Handlers of BeforeFocusChange, AfterFocusChange and
        ''' EnterEditable, and the DoEvents calls, can all lead back into SetFocus. While the guard
        ''' is set, such a nested call returns at once.
        ''' </summary>
        Private IsNowSetingFocus As Boolean
        ''' <summary>
        ''' EnterEditableByFocus opens the editor on each single-cell SetFocus.
        ''' EnterEditableByDoubleClickAndDirect lets typing, Space and IME input open it from
        ''' KeyPress and KeyDown.
        ''' </summary>
        Private EnterEditableMethodA As EnterEditableMethods
        ''' <summary>
        ''' The cell reported in EnterEditable, which HideEditer passes on to ExitEditable. It is -1
        ''' after a cancelled EnterEditable and after HideEditer.
        ''' </summary>
        Private EditersRow As Integer
        Private EditersCol As Integer
        ''' <summary>
        ''' See Direction. AdjustSelect uses these to tell growing from shrinking. For example,
        ''' after Shift+Down has grown the range, Shift+Up shrinks it from the bottom instead of
        ''' growing it upward.
        ''' </summary>
        Private AdjustSelectDirNS As Direction
        Private AdjustSelectDirEW As Direction

        '*****************<CellSelectableChangeEven用>**********************
        Private SFBM_row1 As Integer ' Set focus by MouseのSet時用
        Private SFBM_row2 As Integer
        Private SFBM_col1 As Integer
        Private SFBM_col2 As Integer
        ''' <summary>
        ''' Copy of the requested corners sorted so that 1 is never greater than 2. Only the
        ''' DicCanFocus loops in SetFocus use it, so they can run forward however the corners were
        ''' given.
        ''' </summary>
        Private SFMnewRow1 As Integer
        Private SFMnewRow2 As Integer
        Private SFMnewCol1 As Integer
        Private SFMnewCol2 As Integer
        '**********************************************************************************

        '++++++++++++++++<プロパティメンバーここまで>+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

        '++++++++++++++++<プロパティ>++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        Friend CutCopyFlameColorA As Color
        ''' <summary>
        ''' Each UseKey flag gates one key or key combination in KeyDown. False makes that key do
        ''' nothing here, and the key reaches no other branch of this class.
        ''' </summary>
        Friend UseKey_Ctrl_AA As Boolean = True
        Friend UseKey_Ctrl_XA As Boolean = True
        Friend UseKey_Ctrl_CA As Boolean = True
        Friend UseKey_Ctrl_VA As Boolean = True
        Friend UseKey_Ctrl_UpA As Boolean = True
        Friend UseKey_Ctrl_DownA As Boolean = True
        Friend UseKey_Ctrl_LeftA As Boolean = True
        Friend UseKey_Ctrl_RightA As Boolean = True
        Friend UseKey_Ctrl_Shift_UpA As Boolean = True
        Friend UseKey_Ctrl_Shift_DownA As Boolean = True
        Friend UseKey_Ctrl_Shift_LeftA As Boolean = True
        Friend UseKey_Ctrl_Shift_RightA As Boolean = True
        Friend UseKey_Shift_UpA As Boolean = True
        Friend UseKey_Shift_DownA As Boolean = True
        Friend UseKey_Shift_LeftA As Boolean = True
        Friend UseKey_Shift_RightA As Boolean = True
        Friend UseKey_UpA As Boolean = True
        Friend UseKey_DownA As Boolean = True
        Friend UseKey_LeftA As Boolean = True
        Friend UseKey_RightA As Boolean = True
        Friend UseKey_DeleteA As Boolean = True
        Friend UseKey_HomeA As Boolean = True
        Friend UseKey_EndA As Boolean = True
        Friend UseKey_PageUpA As Boolean = True
        Friend UseKey_PageDownA As Boolean = True
        Friend UseKey_F4A As Boolean = True

        ''' <summary>
        ''' The pending cut/copy rectangle and its mode, none when nothing is pending. While it is
        ''' not none, SetValueEditer and the direct-typing paths of KeyPress and KeyDown do not open
        ''' an editor.
        ''' </summary>
        Friend CutCopyData As CutCopyRect
        Friend Use_AutoAdjustA As Boolean = True


        Public Property CutCopyFlameColor() As Color
            Get
                Return CutCopyFlameColorA
            End Get
            Set(ByVal Value As Color)
                CutCopyFlameColorA = Value
            End Set
        End Property

        '/*------------------------------------------------------------------------------------------
        '***BlinkingInterval カット/コピーの時の枠の点滅間隔***
        '--------------------------------------------------------------------------------------------*/
        Public Property BlinkingInterval() As Integer
            Get
                ' Reads and writes the Interval of CKG.TimerBlinking, the timer that StartCutCopy
                ' enables and ExitCutCopy disables.
                Return CKG.TimerBlinking.Interval
            End Get
            Set(ByVal Value As Integer)
                CKG.TimerBlinking.Interval = Value
            End Set
        End Property

        '/*------------------------------------------------------------------------------------------
        '***MovingDirectionOfFocus ENTERキーでフォーカス移動する方向を決めるプロパティ***
        '--------------------------------------------------------------------------------------------*/
        Public Property MovingDirectionOfFocus() As MovingDirectionFocus
            Get
                ' KeyDown reads the field on Enter. The Right and Down values pick the MoveCell
                ' direction. The Cr and CrLf variants also tell MoveCell what to do at the last
                ' row or column.
                Return MovingDirectionOfFocusA
            End Get
            Set(ByVal Value As MovingDirectionFocus)
                MovingDirectionOfFocusA = Value
            End Set
        End Property
        '/*------------------------------------------------------------------------------------------
        '***EnterEditableMethod 編集可能な状態の表示方法***
        '--------------------------------------------------------------------------------------------*/
        Public Property EnterEditableMethod() As EnterEditableMethods
            Get
                Return EnterEditableMethodA
            End Get
            Set(ByVal Value As EnterEditableMethods)
                EnterEditableMethodA = Value
            End Set
        End Property

        '/*------------------------------------------------------------------------------------------
        '***ReflectionFont Font情報を各セルのEditerに反映するかを設定***
        '--------------------------------------------------------------------------------------------*/
        Public Property ReflectionFont() As Boolean
            Get
                Return ReflectionFontA
            End Get
            Set(ByVal Value As Boolean)
                ReflectionFontA = Value
            End Set
        End Property
        '/*-----------<ReflectionFontここまで>-------------------------------------------------------*/

        '/*------------------------------------------------------------------------------------------
        '***ReflectionBackColor BackColor情報を各セルのEditerに反映するかを設定***
        '--------------------------------------------------------------------------------------------*/
        Public Property ReflectionBackColor() As Boolean
            Get
                Return ReflectionBackColorA
            End Get
            Set(ByVal Value As Boolean)
                ReflectionBackColorA = Value
            End Set
        End Property
        '/*-----------<ReflectionBackColorここまで>--------------------------------------------------*/

        '/*------------------------------------------------------------------------------------------
        '***ReflectionForeColor ForeColor情報を各セルのEditerに反映するかを設定***
        '--------------------------------------------------------------------------------------------*/
        Public Property ReflectionForeColor() As Boolean
            Get
                Return ReflectionForeColorA
            End Get
            Set(ByVal Value As Boolean)
                ReflectionForeColorA = Value
            End Set
        End Property
        '/*-----------<ReflectionForeColorここまで>--------------------------------------------------*/



        '/*------------------------------------------------------------------------------------------
        '***Editable	現在シートが編集可能かどうかを返す***
        '--------------------------------------------------------------------------------------------*/
        Public Property Editable() As Boolean
            Get
                ' Edit mode is judged by the visibility of the three editor controls, not by
                ' IsShowEditerFlgA. Paste refuses to run, KeyPress sends Escape and Enter to the
                ' editor, and HideEditer raises its events only when this is True.
                If (CKG.ComboBoxEditer.Visible OrElse CKG.TextBoxEditer.Visible OrElse CKG.CheckBoxEditer.Visible) = False Then
                    Return False
                End If
                Return True
            End Get
            Set(ByVal Value As Boolean)
                ' True goes through ShowEditer, so a pending IsKillKeyPress swallows it once.
                ' False closes the editor with update True, which writes the editor's value back
                ' into the main cell.
                If Value Then
                    ShowEditer()
                Else
                    HideEditer(True)
                End If
            End Set
        End Property
        '/*-----------<Editableここまで>-------------------------------------------------------------*/

        Friend ReadOnly Property IndexForPos() As CellArea
            Get
                ' The raw stored range. Row1, Col1, Row2 and Col2 differ from it by mapping merged
                ' corners to their merge origins.
                Return IndexForPosA
            End Get
        End Property


        '//Editorへの参照プロパティ追加//
        '/*------------------------------------------------------------------------------------------
        '***EditerTextBox	テキストボックスエディタへの参照を返す***
        '--------------------------------------------------------------------------------------------*/
        Public ReadOnly Property EditerTextBox() As TextBox
            Get
                Return CKG.TextBoxEditer
            End Get
        End Property
        '/*-----------<EditerTextBoxここまで>--------------------------------------------------------*/

        '/*------------------------------------------------------------------------------------------
        '***EditerCheckBox	チェックボックスエディタへの参照を返す***
        '--------------------------------------------------------------------------------------------*/
        Public ReadOnly Property EditerCheckBox() As CheckBox
            Get
                Return CKG.CheckBoxEditer
            End Get
        End Property
        '/*-----------<EditerCheckBoxここまで>-------------------------------------------------------*/

        '/*------------------------------------------------------------------------------------------
        '***EditerComboBox	コンボボックスエディタへの参照を返す***
        '--------------------------------------------------------------------------------------------*/
        Public ReadOnly Property EditerComboBox() As ComboBox
            Get
                Return CKG.ComboBoxEditer
            End Get
        End Property
        '/*-----------<EditerComboBoxここまで>-------------------------------------------------------*/
        '//Editorへの参照プロパティ追加ここまで//

        '/*------------------------------------------------------------------------------------------
        '***SelectionMethod	フォーカスの範囲の指定するのに必要なマウスの軌跡を決める方法を設定する***
        '--------------------------------------------------------------------------------------------*/
        Public Property SelectionMethod() As SelectionMethods
            Get
                Return LineSelectionA
            End Get
            Set(ByVal Value As SelectionMethods)
                LineSelectionA = Value
            End Set
        End Property
        '/*-----------<SelectionMethodここまで>------------------------------------------------------*/
        '/*------------------------------------------------------------------------------------------
        '***FocusingMethod	フォーカスの範囲(選択単位)の最小領域を指定します***
        '--------------------------------------------------------------------------------------------*/
        Public Property FocusingMethod() As FocusingMethods
            Get
                Return FocusingA
            End Get
            Set(ByVal Value As FocusingMethods)
                FocusingA = Value
            End Set
        End Property
        '/*-----------<FocusingMethodここまで>-------------------------------------------------------*/

        '/*------------------------------------------------------------------------------------------
        '***Fill	フォーカス枠を塗りつぶすかを指定します***
        '--------------------------------------------------------------------------------------------*/
        Public Property Fill() As Boolean
            Get
                Return FillA
            End Get
            Set(ByVal Value As Boolean)
                FillA = Value
            End Set
        End Property
        '/*-----------<Fillここまで>-----------------------------------------------------------------*/

        '/*------------------------------------------------------------------------------------------
        '***背景色***
        '--------------------------------------------------------------------------------------------*/
        Public Property BackColor() As Color
            Get
                Return RectBackColorA
            End Get
            Set(ByVal Value As Color)
                RectBackColorA = Value
            End Set
        End Property
        '/*-----------<背景色の設定ここまで>--------------------------------------------------------*/

        '/*------------------------------------------------------------------------------------------
        '***枠の色	セルをフォーカスする枠の色です***
        '--------------------------------------------------------------------------------------------*/
        Public Property FlameColor() As Color
            Get
                Return RectFlameColorA
            End Get
            Set(ByVal Value As Color)
                RectFlameColorA = Value
            End Set
        End Property
        '/*-----------<枠の色ここまで>--------------------------------------------------------------*/

        '/*------------------------------------------------------------------------------------------
        '***枠線の太さ	セルをフォーカスする枠の線の太さです***
        '--------------------------------------------------------------------------------------------*/
        Public Property FlameWidth() As Integer
            Get
                Return RectLineWidthA
            End Get
            Set(ByVal Value As Integer)
                RectLineWidthA = Value
            End Set
        End Property
        '/*-----------<枠線の太さここまで>-----------------------------------------------------------*/


        '/*------------------------------------------------------------------------------------------
        '***IsFocusVisible	フォーカス枠が描画可能(Visibleな)かどうか***
        '--------------------------------------------------------------------------------------------*/
        Public ReadOnly Property IsFocusVisible() As Boolean
            Get
                ' CalcFocusArea sets CellPos.Row1 to -1 both when there is no focus and when the
                ' range lies wholly outside the visible area, so this is also False for a focus
                ' that has scrolled away.
                If CellPos.Row1 = -1 Then Return False
                Return True
            End Get
        End Property
        '/*-----------<IsFocusVisibleここまで>-------------------------------------------------------*/

        '/*------------------------------------------------------------------------------------------
        '***IsFocused	フォーカス枠がセットされているかどうかを返す***
        '--------------------------------------------------------------------------------------------*/
        Public ReadOnly Property IsFocused() As Boolean
            Get
                ' True whenever a range is set, even one that is scrolled out of view; compare
                ' IsFocusVisible.
                If IndexForPosA.Row1 = -1 Then Return False
                Return True
            End Get
        End Property
        '/*-----------<IsFocusedここまで>------------------------------------------------------------*/
        '++++++++++++++++<プロパティここまで>++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++


        '+++++++++++++++++<シートに関するフォーカス>+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

        '/*------------------------------------------------------------------------------------------
        '***Rect	フォーカス枠の座標を返す***
        '--------------------------------------------------------------------------------------------*/
        Public ReadOnly Property Rect() As Rectangle
            Get
                ' Throws when the frame is not on screen. Rectangle is a value type, so the offset
                ' by CKG.Left and CKG.Top changes only the returned copy, not DFRRectangleA.
                If IsFocusVisible = False Then Throw New InvalidAccessException(CKG.ResMan.GetString("Err032"))
                Rect = DFRRectangleA
                Rect.X += CKG.Left
                Rect.Y += CKG.Top
            End Get
        End Property
        '/*-----------<Rectここまで>-----------------------------------------------------------------*/


        '/*------------------------------------------------------------------------------------------
        '***Row	選択行の取得(結合範囲の左上の選択行)***
        '--------------------------------------------------------------------------------------------*/
        Public ReadOnly Property Row() As Integer
            Get
                Dim mrgInfo As MergeInfo
                ' DicMerge reports IsMerged for a cell that is covered by a merge whose origin is
                ' MergeRow, MergeCol. Such a cell returns the origin row, so a merged main cell is
                ' always reported by its top-left.
                mrgInfo = CKG.DicMerge.GetValue(MainRowIndexA, MainColIndexA)
                If mrgInfo.IsMerged Then Return mrgInfo.MergeRow
                Return MainRowIndexA
            End Get
        End Property
        '/*-----------<Rowここまで>------------------------------------------------------------------*/
        '/*------------------------------------------------------------------------------------------
        '***Col	選択列の取得(結合範囲の左上の選択列)***
        '--------------------------------------------------------------------------------------------*/
        Public ReadOnly Property Col() As Integer
            Get
                Dim mrgInfo As MergeInfo
                ' Same lookup as Row, on the column side: a covered main cell reports the column
                ' of its merge origin.
                mrgInfo = CKG.DicMerge.GetValue(MainRowIndexA, MainColIndexA)
                If mrgInfo.IsMerged Then Return mrgInfo.MergeCol
                Return MainColIndexA
            End Get
        End Property
        '/*-----------<Colここまで>------------------------------------------------------------------*/
        '/*------------------------------------------------------------------------------------------
        '***Row1	結合範囲の左上の行インデックスを返す***
        '--------------------------------------------------------------------------------------------*/
        Public ReadOnly Property Row1() As Integer
            Get
                ' The top-left corner, mapped to its merge origin when a merge covers it.
                Dim mrgInfo As MergeInfo = CKG.DicMerge.GetValue(IndexForPosA.Row1, IndexForPosA.Col1)
                If mrgInfo.IsMerged Then Return mrgInfo.MergeRow
                Return IndexForPosA.Row1
            End Get
        End Property
        '/*-----------<Row1ここまで>-----------------------------------------------------------------*/
        '/*------------------------------------------------------------------------------------------
        '***Col1	結合範囲の左上の列インデックスを返す***
        '--------------------------------------------------------------------------------------------*/
        Public ReadOnly Property Col1() As Integer
            Get
                Dim mrgInfo As MergeInfo = CKG.DicMerge.GetValue(IndexForPosA.Row1, IndexForPosA.Col1)
                If mrgInfo.IsMerged Then Return mrgInfo.MergeCol
                Return IndexForPosA.Col1
            End Get
        End Property
        '/*-----------<Col1ここまで>-----------------------------------------------------------------*/
        '/*------------------------------------------------------------------------------------------
        '***Row2	結合範囲の右下の行インデックスを返す***
        '--------------------------------------------------------------------------------------------*/
        Public ReadOnly Property Row2() As Integer
            Get
                ' Maps the bottom-right corner to the origin of the merge covering it, which is
                ' that merge's top-left cell. For example, with a merge at origin (5,2) spanning
                ' rows 5..7, IndexForPosA.Row2 = 7 gives Row2 = 5. CutCopy and Delete therefore
                ' pass these values through Functions.GetMergeEndCell to reach the real last cell.
                Dim mrgInfo As MergeInfo = CKG.DicMerge.GetValue(IndexForPosA.Row2, IndexForPosA.Col2)
                If mrgInfo.IsMerged Then Return mrgInfo.MergeRow
                Return IndexForPosA.Row2
            End Get
        End Property
        '/*-----------<Row2ここまで>-----------------------------------------------------------------*/
        '/*------------------------------------------------------------------------------------------
        '***Col2	結合範囲の右下の列インデックスを返す***
        '--------------------------------------------------------------------------------------------*/
        Public ReadOnly Property Col2() As Integer
            Get
                ' Column counterpart of Row2: it gives the origin column of a merge covering the
                ' bottom-right corner, not that merge's last column.
                Dim mrgInfo As MergeInfo = CKG.DicMerge.GetValue(IndexForPosA.Row2, IndexForPosA.Col2)
                If mrgInfo.IsMerged Then Return mrgInfo.MergeCol
                Return IndexForPosA.Col2
            End Get
        End Property
        '/*-----------<Col2ここまで>-----------------------------------------------------------------*/

        '/*------------------------------------------------------------------------------------------
        '***RowPos	選択行の表示位置を返す***
        '--------------------------------------------------------------------------------------------*/
        Public ReadOnly Property RowPos() As Integer
            Get
                ' Position of the main cell in DAT_ArrayCell as last computed by CalcFocusForDraw,
                ' -1 when it is off screen.
                Return MainRowPosA
            End Get
        End Property
        '/*-----------<RowPosここまで>---------------------------------------------------------------*/
        '/*------------------------------------------------------------------------------------------
        '***ColPos	選択列の表示位置を返す***
        '--------------------------------------------------------------------------------------------*/
        Public ReadOnly Property ColPos() As Integer
            Get
                Return MainColPosA
            End Get
        End Property

        '/*-----------<ColPosここまで>---------------------------------------------------------------*/
        '/*------------------------------------------------------------------------------------------
        '***RowPos1	フォーカス枠の左上の行インデックスの表示位置を返す***
        '--------------------------------------------------------------------------------------------*/
        Public ReadOnly Property RowPos1() As Integer
            Get
                ' Clipped positions from CalcFocusArea. An edge beyond the view is clamped to the
                ' first scrollable position or the last array position, so these can differ from
                ' where the range really starts or ends.
                Return CellPos.Row1
            End Get
        End Property
        '/*-----------<RowPos1ここまで>--------------------------------------------------------------*/
        '/*------------------------------------------------------------------------------------------
        '***ColPos1	フォーカス枠の左上の列インデックスの表示位置を返す***
        '--------------------------------------------------------------------------------------------*/
        Public ReadOnly Property ColPos1() As Integer
            Get
                Return CellPos.Col1
            End Get
        End Property
        '/*-----------<ColPos1ここまで>--------------------------------------------------------------*/
        '/*------------------------------------------------------------------------------------------
        '***RowPos2	フォーカス枠の右下の行インデックスの表示位置を返す***
        '--------------------------------------------------------------------------------------------*/
        Public ReadOnly Property RowPos2() As Integer
            Get
                Return CellPos.Row2
            End Get
        End Property
        '/*-----------<RowPos2ここまで>--------------------------------------------------------------*/
        '/*------------------------------------------------------------------------------------------
        '***ColPos2	フォーカス枠の右下の列インデックスの表示位置を返す***
        '--------------------------------------------------------------------------------------------*/
        Public ReadOnly Property ColPos2() As Integer
            Get
                Return CellPos.Col2
            End Get
        End Property
        '/*-----------<ColPos2ここまで>--------------------------------------------------------------*/

        '/*------------------------------------------------------------------------------------------
        '***SetFocusByMouse(Integer row, Integer col)	シートにフォーカス(セル1つ)を設定する***
        '--------------------------------------------------------------------------------------------*/
        Friend Sub SetFocusByMouse(ByVal row As Integer, ByVal col As Integer)
            ' Passes the same cell as both corners, so the 4-argument overload sees a zero-size
            ' drag.
            SetFocusByMouse(row, col, row, col)
        End Sub
        '/*-----------<SetFocusByMouse(Integer row, Integer col)ここまで>----------------------------*/
        '/*------------------------------------------------------------------------------------------
        '***SetFocusByMouse(Integer row1, Integer col1, Integer row2, Integer col2)	範囲でシートにフォーカス(複数指定も可能)を設定する***
        '--------------------------------------------------------------------------------------------*/
        Friend Sub SetFocusByMouse(ByVal row1 As Integer, ByVal col1 As Integer, ByVal row2 As Integer, ByVal col2 As Integer)

            ' Turns a click or drag, given as two corner cells, into a SetFocus call shaped by
            ' LineSelectionA and FocusingA. It returns without change when a corner is -1 or past
            ' the grid, or while a size adjuster is active. Each SetFocus call is wrapped in an
            ' empty Catch, so a refused range leaves the old focus in place.
            If -1 = row1 Then Exit Sub
            If -1 = col1 Then Exit Sub
            If -1 = row2 Then Exit Sub
            If -1 = col2 Then Exit Sub
            If CKG.MouseA.SizeAdjusterA.IsSizeAdjuster = True Then Exit Sub
            If CKG.DicGrid.Rows <= row1 Then
                Exit Sub
            End If
            If CKG.DicGrid.Cols <= col1 Then
                Exit Sub
            End If
            If CKG.DicGrid.Rows <= row2 Then
                Exit Sub
            End If
            If CKG.DicGrid.Cols <= col2 Then
                Exit Sub
            End If
            ' At least one corner lies in the fixed header rows or columns. This block handles
            ' header clicks, and every path through it ends in Exit Sub, so header cells never
            ' become the focus themselves.
            If CKG.DicGrid.FixedRows > row1 OrElse _
                CKG.DicGrid.FixedCols > col1 OrElse _
                CKG.DicGrid.FixedRows > row2 OrElse _
                CKG.DicGrid.FixedCols > col2 Then

                ' Both first-corner indexes are fixed: the top-left corner header. With
                ' WithSelectAll and ByRange, ByRow or ByCol, it selects every visible scrollable
                ' row and column. CheckCanFocusA is cleared so that non-focusable cells do not
                ' block the select-all. Other modes do nothing.
                If row1 < CKG.DicGrid.FixedRows AndAlso _
                    col1 < CKG.DicGrid.FixedCols Then
                    Select Case LineSelectionA
                        Case SelectionMethods.WithSelectAll
                            Select Case FocusingA
                                Case FocusingMethods.ByRange, _
                                            FocusingMethods.ByRow, _
                                            FocusingMethods.ByCol
                                    row1 = TopEndVisibleRow()
                                    row2 = BottomEndVisibleRow()
                                    col1 = LeftEndVisibleCol()
                                    col2 = RightEndVisibleCol()
                                    If -1 = row1 Then Exit Sub
                                    If -1 = col1 Then Exit Sub
                                    If -1 = row2 Then Exit Sub
                                    If -1 = col2 Then Exit Sub
                                    Try
                                        CheckCanFocusA = False
                                        SetFocus(row1, col1, row2, col2)
                                    Catch err As Exception
                                    End Try
                                Case Else
                            End Select
                            Exit Sub
                    End Select
                ElseIf row1 < CKG.DicGrid.FixedRows AndAlso _
                        col1 >= CKG.DicGrid.FixedCols AndAlso _
                        col2 >= CKG.DicGrid.FixedCols Then
                    ' A click in the column header over scrollable columns selects whole columns,
                    ' from the first to the last visible row. ByCol and ByRange span col1..col2.
                    ' ByColAlone takes only col2, the column of the second corner.
                    Select Case LineSelectionA
                        Case SelectionMethods.ByRowByColumn, _
                                SelectionMethods.WithSelectAll
                            Select Case FocusingA
                                Case FocusingMethods.ByCol, _
                                            FocusingMethods.ByRange
                                    row1 = TopEndVisibleRow()
                                    row2 = BottomEndVisibleRow()
                                    If -1 = row1 Then Exit Sub
                                    If -1 = col1 Then Exit Sub
                                    If -1 = row2 Then Exit Sub
                                    If -1 = col2 Then Exit Sub
                                    Try
                                        SetFocus(row1, col1, row2, col2)
                                    Catch err As Exception
                                    End Try
                                Case FocusingMethods.ByColAlone
                                    row1 = TopEndVisibleRow()
                                    row2 = BottomEndVisibleRow()
                                    If -1 = row1 Then Exit Sub
                                    If -1 = row2 Then Exit Sub
                                    If -1 = col2 Then Exit Sub
                                    Try
                                        SetFocus(row1, col2, row2, col2)
                                    Catch err As Exception
                                    End Try
                                Case Else
                            End Select
                            Exit Sub
                    End Select
                ElseIf col1 < CKG.DicGrid.FixedCols AndAlso _
                        row1 >= CKG.DicGrid.FixedRows AndAlso _
                        row2 >= CKG.DicGrid.FixedRows Then
                    ' Row header counterpart: whole rows from the first to the last visible
                    ' column. ByRow and ByRange span row1..row2, and ByRowAlone uses row2 only.
                    Select Case LineSelectionA
                        Case SelectionMethods.ByRowByColumn, _
                                    SelectionMethods.WithSelectAll
                            Select Case FocusingA
                                Case FocusingMethods.ByRange, _
                                            FocusingMethods.ByRow
                                    col1 = LeftEndVisibleCol()
                                    col2 = RightEndVisibleCol()
                                    If -1 = row1 Then Exit Sub
                                    If -1 = col1 Then Exit Sub
                                    If -1 = row2 Then Exit Sub
                                    If -1 = col2 Then Exit Sub
                                    Try
                                        SetFocus(row1, col1, row2, col2)
                                    Catch err As Exception
                                    End Try
                                Case FocusingMethods.ByRowAlone
                                    col1 = LeftEndVisibleCol()
                                    col2 = RightEndVisibleCol()
                                    If -1 = row1 Then Exit Sub
                                    If -1 = col1 Then Exit Sub
                                    If -1 = col2 Then Exit Sub
                                    Try
                                        SetFocus(row2, col1, row2, col2)
                                    Catch err As Exception
                                    End Try
                                Case Else
                            End Select
                            Exit Sub
                    End Select
                End If
                ' Covers header clicks that match no case above, for example a column-header drag
                ' whose second corner enters the row header. They end here without any change.
                Exit Sub
            End If

            ' Both corners are scrollable cells. FocusingA decides how far the range reaches.
            Select Case FocusingA
                Case FocusingMethods.None
                Case FocusingMethods.ByAlone
                    ' ByAlone follows only the second corner, so dragging moves a single-cell
                    ' focus along with the pointer instead of building a range.
                    If row2 >= CKG.DicGrid.FixedRows AndAlso _
                        col2 >= CKG.DicGrid.FixedCols Then
                        If -1 = row2 Then Exit Sub
                        If -1 = col2 Then Exit Sub
                        Try
                            SetFocus(row2, col2, row2, col2)
                        Catch err As Exception
                        End Try
                    End If

                ' The rectangle is passed through as given. SetFocus sorts nothing here, but it
                ' widens the rectangle over merges and keeps the first corner as the main cell.
                Case FocusingMethods.ByRange
                    If -1 = row1 Then Exit Sub
                    If -1 = col1 Then Exit Sub
                    If -1 = row2 Then Exit Sub
                    If -1 = col2 Then Exit Sub
                    Try
                        SetFocus(row1, col1, row2, col2)
                    Catch err As Exception
                    End Try

                ' The rows row1..row2 are stretched to the first and last visible column, so whole
                ' rows are selected.
                Case FocusingMethods.ByRow
                    If row1 >= CKG.DicGrid.FixedRows AndAlso row2 >= CKG.DicGrid.FixedRows Then
                        col1 = LeftEndVisibleCol()
                        col2 = RightEndVisibleCol()
                        If -1 = row1 Then Exit Sub
                        If -1 = col1 Then Exit Sub
                        If -1 = row2 Then Exit Sub
                        If -1 = col2 Then Exit Sub
                        Try
                            SetFocus(row1, col1, row2, col2)
                        Catch err As Exception
                        End Try
                    End If
                ' The columns col1..col2 are stretched to the first and last visible row, so whole
                ' columns are selected.
                Case FocusingMethods.ByCol
                    If col1 >= CKG.DicGrid.FixedCols AndAlso col2 >= CKG.DicGrid.FixedCols Then
                        row1 = TopEndVisibleRow()
                        row2 = BottomEndVisibleRow()
                        If -1 = row1 Then Exit Sub
                        If -1 = col1 Then Exit Sub
                        If -1 = row2 Then Exit Sub
                        If -1 = col2 Then Exit Sub
                        Try
                            SetFocus(row1, col1, row2, col2)
                        Catch err As Exception
                        End Try
                    End If

                ' Selects the single whole row of the second corner, whatever row the drag began
                ' in.
                Case FocusingMethods.ByRowAlone
                    If row2 >= CKG.DicGrid.FixedRows Then
                        col1 = LeftEndVisibleCol()
                        col2 = RightEndVisibleCol()
                        If -1 = row1 Then Exit Sub
                        If -1 = col1 Then Exit Sub
                        If -1 = row2 Then Exit Sub
                        If -1 = col2 Then Exit Sub
                        Try
                            SetFocus(row2, col1, row2, col2)
                        Catch err As Exception
                        End Try
                    End If

                ' Selects the single whole column of the second corner.
                Case FocusingMethods.ByColAlone
                    If col2 >= CKG.DicGrid.FixedCols Then
                        row1 = TopEndVisibleRow()
                        row2 = BottomEndVisibleRow()
                        If -1 = row1 Then Exit Sub
                        If -1 = col1 Then Exit Sub
                        If -1 = row2 Then Exit Sub
                        If -1 = col2 Then Exit Sub
                        Try
                            SetFocus(row1, col2, row2, col2)
                        Catch err As Exception
                        End Try
                    End If

                Case Else
            End Select
        End Sub
        '/*-----------<SetFocusByMouse(Integer row1, Integer col1, Integer row2, Integer col2)ここまで>--*/

        '/*------------------------------------------------------------------------------------------
        '***SetNoFocus	セットされているフォーカスを解除します***
        '--------------------------------------------------------------------------------------------*/
        Public Sub SetNoFocus()
            ' All four -1 is the clear request that SetFocus recognises. Its range checks skip the
            ' -1 case and its focus loops ignore negative indexes. In FocusingMethods.None mode
            ' SetFocus returns before clearing, so this has no effect there.
            SetFocus(-1, -1, -1, -1)
        End Sub
        '/*-----------<SetNoFocusここまで>-----------------------------------------------------------*/
        '/*------------------------------------------------------------------------------------------
        '***SetFocus	シートにフォーカス(セル1つ)を設定します***
        '--------------------------------------------------------------------------------------------*/
        Public Sub SetFocus(ByVal newRow As Integer, ByVal newCol As Integer, Optional ByVal showInRect As Boolean = False)
            ' Rejects fixed or out-of-range indexes with InvalidAccessException before any event
            ' is raised, so the range overload always receives a valid single cell from here.
            If newRow < CKG.DicGrid.FixedRows OrElse _
                CKG.DicGrid.Rows <= newRow Then Throw New InvalidAccessException(CKG.ResMan.GetString("Err035"))
            If newCol < CKG.DicGrid.FixedCols OrElse _
                CKG.DicGrid.Cols <= newCol Then Throw New InvalidAccessException(CKG.ResMan.GetString("Err038"))

            SetFocus(newRow, newCol, newRow, newCol, showInRect)
        End Sub
        '/*-----------<SetFocusここまで>-------------------------------------------------------------*/

        '/*------------------------------------------------------------------------------------------
        '***SetFocus(Integer, Integer, Integer, Integer)	範囲でシートにフォーカス(複数指定も可能)を設定します***
        '--------------------------------------------------------------------------------------------*/
        Public Sub SetFocus(ByVal newRow1 As Integer, _
                                ByVal newCol1 As Integer, _
                                ByVal newRow2 As Integer, _
                                ByVal newCol2 As Integer, _
                                Optional ByVal showInRect As Boolean = False)
            ' cng is filled before BeforeFocusChange, whose handler may cancel the change or
            ' rewrite the corners and showInRect. The same object is then reused for
            ' AfterFocusChange with the applied values.
            Dim cng As CellChangeEventArgs = Nothing
            ' Stays True unless the same corners come again with showInRect set. In that case no
            ' events are raised, and the call only scrolls the focus into view and redraws.
            Dim newCg As Boolean = True

            ' A nested call returns at once. It also resets CheckCanFocusA, so a False set by the
            ' nested caller cannot carry over to a later, unrelated call.
            If IsNowSetingFocus Then
                CheckCanFocusA = True
                Exit Sub
            End If

            IsNowSetingFocus = True

            ' Compared with the corners last applied, so a repeat click on the same cell costs
            ' nothing.
            If LastCellInput.Row1 = newRow1 AndAlso _
                    LastCellInput.Col1 = newCol1 AndAlso _
                    LastCellInput.Row2 = newRow2 AndAlso _
                    LastCellInput.Col2 = newCol2 Then

                If showInRect = False Then
                    IsNowSetingFocus = False
                    CheckCanFocusA = True
                    Exit Sub
                Else
                    newCg = False
                End If
            End If

            ' The Last values come from the merge-aware Row, Row1 and similar properties, so a
            ' merged cell is reported by its origin. NewRowA and NewColA are -1 here because the
            ' main cell is only known after widening.
            If newCg Then
                cng = New CellChangeEventArgs(CKG)
                cng.NewRowA = -1
                cng.NewRow1A = newRow1
                cng.NewRow2A = newRow2
                cng.NewColA = -1
                cng.NewCol1A = newCol1
                cng.NewCol2A = newCol2
                cng.ShowInRectA = showInRect
                cng.LastRowA = Row
                cng.LastRow1A = Row1
                cng.LastRow2A = Row2
                cng.LastColA = Col
                cng.LastCol1A = Col1
                cng.LastCol2A = Col2
                cng.IsVisibleA = False
                cng.CancelA = False
                cng.CanCancelA = True
                ' A handler can cancel the change. Cancelling keeps the old focus and clears both
                ' guard flags before leaving.
                CKG.OnBeforeFocusChange(Me, cng)
                If cng.CancelA = True Then
                    IsNowSetingFocus = False
                    CheckCanFocusA = True
                    Exit Sub
                End If

                ' Values rewritten by the handler are used from here on, and they face the same
                ' range checks as direct input.
                newRow1 = cng.NewRow1A
                newRow2 = cng.NewRow2A
                newCol1 = cng.NewCol1A
                newCol2 = cng.NewCol2A
                showInRect = cng.ShowInRectA

            End If


            ' The bounds checks run unless all four corners are -1, so a partial -1 fails them.
            ' For example, (-1, 3, -1, 3) throws with the Err036 message because -1 is below
            ' FixedRows.
            If -1 <> newRow1 OrElse -1 <> newCol1 OrElse _
                    -1 <> newRow2 OrElse -1 <> newCol2 Then

                ' Each throw below clears IsNowSetingFocus and CheckCanFocusA first, so a rejected
                ' call does not block or change the next one.
                If newRow1 < CKG.DicGrid.FixedRows OrElse _
                    CKG.DicGrid.Rows <= newRow1 Then
                    IsNowSetingFocus = False
                    CheckCanFocusA = True
                    Throw New InvalidAccessException(CKG.ResMan.GetString("Err036"))
                End If
                If newCol1 < CKG.DicGrid.FixedCols OrElse _
                    CKG.DicGrid.Cols <= newCol1 Then
                    IsNowSetingFocus = False
                    CheckCanFocusA = True
                    Throw New InvalidAccessException(CKG.ResMan.GetString("Err039"))
                End If
                If newRow2 < CKG.DicGrid.FixedRows OrElse _
                    CKG.DicGrid.Rows <= newRow2 Then
                    IsNowSetingFocus = False
                    CheckCanFocusA = True
                    Throw New InvalidAccessException(CKG.ResMan.GetString("Err037"))
                End If
                If newCol2 < CKG.DicGrid.FixedCols OrElse _
                    CKG.DicGrid.Cols <= newCol2 Then
                    IsNowSetingFocus = False
                    CheckCanFocusA = True
                    Throw New InvalidAccessException(CKG.ResMan.GetString("Err040"))
                End If

            End If

            ' Checks that every cell, row or column the range will cover may take focus. This
            ' check is skipped when the caller has already cleared CheckCanFocusA.
            If CheckCanFocusA Then
                ' Sorts the corners so the loops can run forward. For example, a drag from row 9
                ' up to row 4 is scanned as rows 4..9.
                If newRow1 <= newRow2 Then
                    SFMnewRow1 = newRow1
                    SFMnewRow2 = newRow2
                Else
                    SFMnewRow1 = newRow2
                    SFMnewRow2 = newRow1
                End If
                If newCol1 <= newCol2 Then
                    SFMnewCol1 = newCol1
                    SFMnewCol2 = newCol2
                Else
                    SFMnewCol1 = newCol2
                    SFMnewCol2 = newCol1
                End If

                Select Case FocusingA
                    Case FocusingMethods.ByAlone, FocusingMethods.ByRange
                        Dim isShowBusy As Boolean
                        ' ABSif0then1 counts a zero span as one line. For example, rows 5..5 by
                        ' columns 0..60000 gives 1 * 60000 = 60000, which is over 50000 and brings
                        ' up the wait cursor.
                        If ABSif0then1(SFMnewRow2 - SFMnewRow1) * ABSif0then1(SFMnewCol2 - SFMnewCol1) > 50000 Then
                            TempCursor = CKG.Cursor
                            CKG.Cursor = Cursors.WaitCursor
                            ' Lets the cursor change paint before the long loop blocks the message
                            ' loop.
                            Application.DoEvents()
                            isShowBusy = True
                        End If
                        Dim i, j As Integer
                        For i = SFMnewRow1 To SFMnewRow2
                            For j = SFMnewCol1 To SFMnewCol2
                                ' Negative indexes only reach this point in the all -1 clear
                                ' request, and that request checks nothing.
                                If 0 <= i AndAlso 0 <= j Then
                                    ' A single non-focusable cell rejects the whole range. The
                                    ' cursor is restored and the guard cleared before the
                                    ' exception leaves, and the focus stays as it was.
                                    If CKG.DicCanFocus.GetValue(i, j, CellKind.Cell) = False Then
                                        If isShowBusy Then CKG.Cursor = TempCursor
                                        IsNowSetingFocus = False
                                        Throw New InvalidAccessException(CKG.ResMan.GetString("Err033"))
                                    End If
                                End If
                            Next
                        Next
                        ' When no wait cursor was shown, there is no cursor to restore.
                        If isShowBusy = False Then Exit Select
                        CKG.Cursor = TempCursor
                        Application.DoEvents()

                    ' Column modes check only the column-level flag (row -1, CellKind.Column), and
                    ' the wait cursor depends on the column count alone.
                    Case FocusingMethods.ByCol, FocusingMethods.ByColAlone
                        Dim isShowBusy As Boolean
                        If ABSif0then1(SFMnewCol2 - SFMnewCol1) > 50000 Then
                            TempCursor = CKG.Cursor
                            CKG.Cursor = Cursors.WaitCursor
                            Application.DoEvents()
                            isShowBusy = True
                        End If
                        Dim j As Integer
                        For j = SFMnewCol1 To SFMnewCol2
                            If 0 <= j Then
                                If CKG.DicCanFocus.GetValue(-1, j, CellKind.Column) = False Then
                                    If isShowBusy Then CKG.Cursor = TempCursor
                                    IsNowSetingFocus = False
                                    Throw New InvalidAccessException(CKG.ResMan.GetString("Err033"))
                                End If
                            End If
                        Next
                        If isShowBusy = False Then Exit Select
                        CKG.Cursor = TempCursor
                        Application.DoEvents()

                    ' Row modes check only the row-level flag (column -1, CellKind.Row).
                    Case FocusingMethods.ByRow, FocusingMethods.ByRowAlone
                        Dim isShowBusy As Boolean
                        If ABSif0then1(SFMnewRow2 - SFMnewRow1) > 50000 Then
                            TempCursor = CKG.Cursor
                            CKG.Cursor = Cursors.WaitCursor
                            Application.DoEvents()
                            isShowBusy = True
                        End If
                        Dim i As Integer
                        For i = SFMnewRow1 To SFMnewRow2
                            If 0 <= i Then
                                If CKG.DicCanFocus.GetValue(i, -1, CellKind.Row) = False Then
                                    If isShowBusy Then CKG.Cursor = TempCursor
                                    IsNowSetingFocus = False
                                    Throw New InvalidAccessException(CKG.ResMan.GetString("Err033"))
                                End If
                            End If
                        Next
                        If isShowBusy = False Then Exit Select
                        CKG.Cursor = TempCursor
                        Application.DoEvents()

                    ' None accepts no focus. BeforeFocusChange has already been raised, but
                    ' nothing is applied, LastCellInput is not updated and no AfterFocusChange
                    ' follows.
                    Case FocusingMethods.None
                        IsNowSetingFocus = False
                        Exit Sub
                    Case Else
                End Select
            Else
                CheckCanFocusA = True
            End If

            ' The open editor must be closed before the main cell moves. HideEditer writes its
            ' value through Row and Col, which still point at the old cell here, so it has to come
            ' first.
            HideEditer(True)
            LastCellInput.Row1 = newRow1
            LastCellInput.Col1 = newCol1
            LastCellInput.Row2 = newRow2
            LastCellInput.Col2 = newCol2


            ' Clears the focus. The old main cell goes to the Last fields and the range goes to
            ' -1. After a redraw, AfterFocusChange reports -1 everywhere and cannot be cancelled.
            If -1 = newRow1 AndAlso -1 = newCol1 AndAlso _
                    -1 = newRow2 AndAlso -1 = newCol2 Then
                LastCellPos = CellPos
                LastMainRowIndexA = MainRowIndexA
                LastMainColIndexA = MainColIndexA
                MainRowIndexA = -1
                MainColIndexA = -1
                IndexForPosA.Row1 = -1
                IndexForPosA.Col1 = -1
                IndexForPosA.Row2 = -1
                IndexForPosA.Col2 = -1
                CKG_Drawing.Draw()
                IsNowSetingFocus = False
                If newCg Then
                    cng.NewRowA = -1
                    cng.NewRow1A = -1
                    cng.NewRow2A = -1
                    cng.NewColA = -1
                    cng.NewCol1A = -1
                    cng.NewCol2A = -1
                    cng.ShowInRectA = showInRect
                    cng.CancelA = False
                    cng.CanCancelA = False
                    If CellPos.Row1 = -1 Then
                        cng.IsVisibleA = False
                    Else
                        cng.IsVisibleA = True
                    End If
                    CKG.OnAfterFocusChange(Me, cng)
                End If
            Else
                ' Widens the request until no merge crosses its border. inputRng starts as the
                ' block holding the first corner and tgtRng as the block holding the second
                ' corner. The loop merges them into one range, then looks for merges that stick
                ' out of it, and repeats until nothing changes.
                Dim inputRng As MergeRect
                Dim tgtRng As MergeRect
                inputRng.Row1 = newRow1
                inputRng.Col1 = newCol1
                tgtRng.Row1 = newRow2
                tgtRng.Col1 = newCol2

                ' For a covered cell (IsMerged) the block is its merge, from the origin with
                ' MergeOrgDown/MergeOrgRight as the size. For a merge origin (IsMerge) it spans
                ' MergeDown/MergeRight from that cell. Any other cell is a block by itself.
                Dim mrgInfo As MergeInfo = CKG.DicMerge.GetValue(inputRng.Row1, inputRng.Col1)
                If mrgInfo.IsMerged Then
                    inputRng.Row1 = mrgInfo.MergeRow
                    inputRng.Col1 = mrgInfo.MergeCol
                    inputRng.Row2 = inputRng.Row1 + mrgInfo.MergeOrgDown
                    inputRng.Col2 = inputRng.Col1 + mrgInfo.MergeOrgRight
                ElseIf mrgInfo.IsMerge Then
                    inputRng.Row2 = inputRng.Row1 + mrgInfo.MergeDown
                    inputRng.Col2 = inputRng.Col1 + mrgInfo.MergeRight
                Else
                    inputRng.Row2 = inputRng.Row1
                    inputRng.Col2 = inputRng.Col1
                End If

                ' The main cell becomes the top-left of the first corner's block, before it is
                ' joined with the rest. The editor and the Row and Col properties use this cell.
                LastMainRowIndexA = MainRowIndexA
                LastMainColIndexA = MainColIndexA
                MainRowIndexA = inputRng.Row1
                MainColIndexA = inputRng.Col1

                Dim isContinue As Boolean
                Dim i, j As Integer
                Do
                    ' tgtRng.Row1/Col1 is the cell that must be added on this pass. It is expanded
                    ' to its whole merge block in the same way as the first corner.
                    mrgInfo = CKG.DicMerge.GetValue(tgtRng.Row1, tgtRng.Col1)
                    If mrgInfo.IsMerged Then
                        tgtRng.Row1 = mrgInfo.MergeRow
                        tgtRng.Col1 = mrgInfo.MergeCol
                        tgtRng.Row2 = tgtRng.Row1 + mrgInfo.MergeOrgDown
                        tgtRng.Col2 = tgtRng.Col1 + mrgInfo.MergeOrgRight
                    ElseIf mrgInfo.IsMerge Then
                        tgtRng.Row2 = tgtRng.Row1 + mrgInfo.MergeDown
                        tgtRng.Col2 = tgtRng.Col1 + mrgInfo.MergeRight
                    Else
                        tgtRng.Row2 = tgtRng.Row1
                        tgtRng.Col2 = tgtRng.Col1
                    End If

                    ' Merges the target block into the range by taking the outer edges of the two.
                    If inputRng.Row1 > tgtRng.Row1 Then inputRng.Row1 = tgtRng.Row1
                    If inputRng.Col1 > tgtRng.Col1 Then inputRng.Col1 = tgtRng.Col1
                    If inputRng.Row2 < tgtRng.Row2 Then inputRng.Row2 = tgtRng.Row2
                    If inputRng.Col2 < tgtRng.Col2 Then inputRng.Col2 = tgtRng.Col2

                    isContinue = False

                    ' Only cells on the border of the range are checked. A merge that crosses the
                    ' range must pass through one of its border cells, so inner cells can be
                    ' skipped.
                    For i = inputRng.Row1 To inputRng.Row2
                        For j = inputRng.Col1 To inputRng.Col2
                            If i = inputRng.Row1 OrElse _
                               i = inputRng.Row2 OrElse _
                               j = inputRng.Col1 OrElse _
                               j = inputRng.Col2 Then

                                mrgInfo = CKG.DicMerge.GetValue(i, j)
                                ' A merge origin whose block fits inside the range is fine.
                                ' Otherwise its far corner becomes the next target. For example,
                                ' range rows 2..4 with an origin at (4,2) and MergeDown 2 reaches
                                ' row 6, so tgtRng becomes (6,2) and the next pass grows Row2 to
                                ' 6.
                                If mrgInfo.IsMerge Then
                                    If inputRng.Row2 >= i + mrgInfo.MergeDown AndAlso _
                                        inputRng.Col2 >= j + mrgInfo.MergeRight Then
                                        Continue For
                                    Else
                                        tgtRng.Row1 = i + mrgInfo.MergeDown
                                        tgtRng.Col1 = j + mrgInfo.MergeRight
                                        isContinue = True
                                        Exit For
                                    End If
                                ElseIf mrgInfo.IsMerged Then
                                    ' A covered border cell whose merge origin lies outside the
                                    ' range, or whose merge reaches past it, makes the origin the
                                    ' next target, so that the whole block is added on the next
                                    ' pass.
                                    Dim rw As Integer = mrgInfo.MergeRow
                                    Dim cl As Integer = mrgInfo.MergeCol
                                    If inputRng.Row1 > rw OrElse _
                                        inputRng.Col1 > cl OrElse _
                                        inputRng.Row2 < rw + mrgInfo.MergeOrgDown OrElse _
                                        inputRng.Col2 < cl + mrgInfo.MergeOrgRight Then
                                        tgtRng.Row1 = rw
                                        tgtRng.Col1 = cl
                                        isContinue = True
                                        Exit For
                                    End If
                                End If
                            End If
                        Next
                        ' Stops the scan as soon as a target is found, because the range changes
                        ' and the border must be scanned again from the start.
                        If isContinue Then Exit For
                    Next
                Loop While isContinue

                IndexForPosA.Row1 = inputRng.Row1
                IndexForPosA.Col1 = inputRng.Col1
                IndexForPosA.Row2 = inputRng.Row2
                IndexForPosA.Col2 = inputRng.Col2

                ' A single-cell request keeps a one-cell range at the block's top-left, even when
                ' that block is a larger merge.
                If newRow1 = newRow2 AndAlso newCol1 = newCol2 Then
                    IndexForPosA.Row2 = IndexForPosA.Row1
                    IndexForPosA.Col2 = IndexForPosA.Col1
                    ' A request for a cell in a hidden row or column ends in ArgumentException.
                    ' This happens after IndexForPosA and the main cell have been stored and
                    ' redrawn, and with the guard cleared.
                    Dim tmpPos = CKG.ZenneRen.PosFromIndex(newRow1, newCol1)
                    If tmpPos.OutOfRow = OutOfRangePos.Hidden OrElse _
                        tmpPos.OutOfCol = OutOfRangePos.Hidden Then
                        CKG_Drawing.Draw()
                        IsNowSetingFocus = False
                        Throw New ArgumentException(CKG.ResMan.GetString("Err012"))
                    End If

                    ' With EnterEditableByFocus, each single-cell focus prepares an editor.
                    ' IndexOutOfRangeException is ignored, and other exceptions are rethrown with
                    ' the guard cleared.
                    Try
                        If EnterEditableMethodA = EnterEditableMethods.EnterEditableByFocus Then
                            SetValueEditer()
                        End If

                    Catch err As Exception
                        If err.GetType.Name <> "IndexOutOfRangeException" Then
                            IsNowSetingFocus = False
                            Throw err
                        End If
                    End Try

                Else

                    ' Trims hidden rows and columns from the range edges, so the frame starts and
                    ' ends on visible lines. For example, rows 3..7 with rows 3 and 7 hidden
                    ' become 4..6. If a side has no visible line at all, the call fails with
                    ' ArgumentException.
                    Dim b As Boolean = False

                    For i = IndexForPosA.Row1 To IndexForPosA.Row2
                        If CKG.DicVisible.GetValue(i, -1, CellKind.Row) Then
                            IndexForPosA.Row1 = i
                            b = True
                            Exit For
                        End If
                    Next
                    If b = False Then
                        CKG_Drawing.Draw()
                        IsNowSetingFocus = False
                        Throw New ArgumentException(CKG.ResMan.GetString("Err012"))
                    End If
                    b = False
                    ' Scans back from the bottom edge, stopping at the top edge that was just
                    ' trimmed.
                    For i = IndexForPosA.Row2 To IndexForPosA.Row1 Step -1
                        If CKG.DicVisible.GetValue(i, -1, CellKind.Row) Then
                            IndexForPosA.Row2 = i
                            b = True
                            Exit For
                        End If
                    Next
                    If b = False Then
                        CKG_Drawing.Draw()
                        IsNowSetingFocus = False
                        Throw New ArgumentException(CKG.ResMan.GetString("Err012"))
                    End If

                    b = False
                    For j = IndexForPosA.Col1 To IndexForPosA.Col2
                        If CKG.DicVisible.GetValue(-1, j, CellKind.Column) Then
                            IndexForPosA.Col1 = j
                            b = True
                            Exit For
                        End If
                    Next
                    If b = False Then
                        CKG_Drawing.Draw()
                        IsNowSetingFocus = False
                        Throw New ArgumentException(CKG.ResMan.GetString("Err012"))
                    End If
                    b = False
                    For j = IndexForPosA.Col2 To IndexForPosA.Col1 Step -1
                        If CKG.DicVisible.GetValue(-1, j, CellKind.Column) Then
                            IndexForPosA.Col2 = j
                            b = True
                            Exit For
                        End If
                    Next
                    If b = False Then
                        CKG_Drawing.Draw()
                        IsNowSetingFocus = False
                        Throw New ArgumentException(CKG.ResMan.GetString("Err012"))
                    End If
                End If

                LastCellPos = CellPos
                ' With showInRect, the view scrolls so the main cell can be seen. A main cell
                ' above the view becomes TopRow. A main cell below the view gets the TopRow that
                ' puts the bottom row of its merge at the bottom of the view, found by
                ' CellBottomEndTopRow. Columns work the same way through LeftCol and
                ' CellRigthEndLeftCol.
                If showInRect Then
                    Dim tmpPos = CKG.ZenneRen.PosFromIndex(MainRowIndexA, MainColIndexA)
                    Dim mrgDwn = CKG.DicMerge.GetValue(MainRowIndexA, MainColIndexA).MergeDown
                    Dim mrgRgt = CKG.DicMerge.GetValue(MainRowIndexA, MainColIndexA).MergeRight
                    Select Case tmpPos.OutOfRow
                        Case OutOfRangePos.TopOver
                            CKG.DicGrid.TopRow = MainRowIndexA
                        Case OutOfRangePos.BottomOver
                            CKG.DicGrid.TopRow = CellBottomEndTopRow(MainRowIndexA + mrgDwn)
                    End Select

                    Select Case tmpPos.OutOfCol
                        Case OutOfRangePos.LeftOver
                            CKG.DicGrid.LeftCol = MainColIndexA
                        Case OutOfRangePos.RightOver
                            CKG.DicGrid.LeftCol = CellRigthEndLeftCol(MainColIndexA + mrgRgt)
                        Case Else
                    End Select
                End If
                ' The IME step reads DAT_ArrayCell at MainRowPosA and MainColPosA. When the main
                ' cell is off screen those are -1, so the indexing throws and the empty Catch
                ' leaves the IME mode unchanged.
                CKG_Drawing.Draw()
                Try
                    ' Inherit takes the grid's ImeMode, or LastImeModeA when the grid's mode is
                    ' NoControl. NoControl takes LastImeModeA. Any other cell setting goes
                    ' straight to the key preview box.
                    Select Case CKG_Drawing.DAT_ArrayCell(MainRowPosA, MainColPosA).ImeMode
                        Case ImeMode.Inherit
                            If CKG.ImeMode = ImeMode.NoControl Then
                                CKG.TextBoxKeyPreview.ImeMode = CKG.LastImeModeA
                            Else
                                CKG.TextBoxKeyPreview.ImeMode = CKG.ImeMode
                            End If
                        Case ImeMode.NoControl
                            CKG.TextBoxKeyPreview.ImeMode = CKG.LastImeModeA
                        Case Else
                            CKG.TextBoxKeyPreview.ImeMode = CKG_Drawing.DAT_ArrayCell(MainRowPosA, MainColPosA).ImeMode
                    End Select

                Catch ex As Exception

                End Try
                ' The guard is cleared before AfterFocusChange, so handlers of that event may set
                ' the focus again.
                IsNowSetingFocus = False

                If newCg Then
                    ' The new values come from the merge-aware properties after widening, and may
                    ' therefore differ from what BeforeFocusChange saw. The event cannot be
                    ' cancelled at this stage.
                    cng.NewRowA = Row
                    cng.NewRow1A = Row1
                    cng.NewRow2A = Row2
                    cng.NewColA = Col
                    cng.NewCol1A = Col1
                    cng.NewCol2A = Col2
                    cng.CancelA = False
                    cng.CanCancelA = False

                    If CellPos.Row1 = -1 Then
                        cng.IsVisibleA = False
                    Else
                        cng.IsVisibleA = True
                    End If
                    CKG.OnAfterFocusChange(Me, cng)
                End If

            End If

        End Sub
        '/*-----------<SetFocus(Integer, Integer, Integer, Integer)ここまで>-------------------------*/

        '/*------------------------------------------------------------------------------------------
        '***ABSif0then1(Integer)	絶対値を取得、0の場合は1とする***
        '--------------------------------------------------------------------------------------------*/
        Private Function ABSif0then1(ByVal val As Integer) As Integer
            ' Returns the absolute value, but 0 gives 1, so a one-line span still counts in the
            ' 50000 products: 5 gives 5, -3 gives 3, 0 gives 1.
            Select Case val
                Case Is > 0
                    Return val
                Case 0
                    Return 1
                Case Is < 0
                    Return 0 - val
                Case Else
                    Throw New InvalidOperationException("An unexpected error has occured.")
            End Select
        End Function
        '/*-----------<ABSif0then1(Integer)ここまで>-------------------------------------------------*/

        '/*------------------------------------------------------------------------------------------
        '***CellRigthEndLeftCol(Integer)	抜けが出ないように右に渡した列から幅を見ていき一番左の列を返す***
        '--------------------------------------------------------------------------------------------*/
        Private Function CellRigthEndLeftCol(ByVal col As Integer) As Integer
            ' Finds the LeftCol at which column col ends at the right edge of the view. It starts
            ' with the scrollable width: AreaRect2's width minus the widths of the fixed columns.
            Dim w, c, i As Integer

            'フローティングの左を出すために幅の空きを計算(固定部分にはフローティングができない)
            w = CKG_Drawing.DAT_GridFlameStyle.AreaRect2.Width
            For i = 0 To CKG.DicGrid.FixedCols - 1
                w -= CKG.DicWidth.GetValue(-1, i, CellKind.Column)
            Next

            ' Walks left and subtracts each visible width. It stops when the space left is smaller
            ' than the width just counted. For example, with 400 pixels free and columns 150 wide:
            ' after col, 250 are left; after col-1, 100 < 150, so col-1 is returned, and two
            ' columns (300 pixels) fill the view.
            For i = col To 0 Step -1
                c = CKG.DicWidth.GetValue(-1, i, CellKind.Column)

                'Fixedの列は隠したりしないとしておく
                If CKG.Col(i).Visible Then
                    w -= c
                    If w < c Then Exit For
                End If

                ' Ends the loop on column 0 itself. A For loop that ran to completion would leave
                ' i at -1.
                If i = 0 Then Exit For
            Next
            Return i
        End Function
        '/*-----------<CellRigthEndLeftColここまで>--------------------------------------------------*/

        '/*------------------------------------------------------------------------------------------
        '***CellBottomEndTopRow(Integer)	抜けが出ないように下に渡した行から幅を見ていき一番上の行を返す***
        '--------------------------------------------------------------------------------------------*/
        Private Function CellBottomEndTopRow(ByVal row As Integer) As Integer
            ' Row counterpart of CellRigthEndLeftCol. It takes the view height minus the fixed row
            ' heights, then walks up from row while subtracting visible heights, and returns the
            ' row where the next one up would not fit.
            Dim h, c, i As Integer

            'フローティングの左を出すために幅の空きを計算(固定部分にはフローティングができない)
            h = CKG_Drawing.DAT_GridFlameStyle.AreaRect2.Height
            For i = 0 To CKG.DicGrid.FixedRows - 1
                h -= CKG.DicHeight.GetValue(i, -1, CellKind.Row)
            Next

            For i = row To 0 Step -1
                c = CKG.DicHeight.GetValue(i, -1, CellKind.Row)

                'Fixedの行は隠したりしないとしておく
                If CKG.DicVisible.GetValue(i, -1, CellKind.Row) Then
                    h -= c
                    If h < c Then Exit For
                End If

                ' Stops on row 0 so the result is never -1.
                If i = 0 Then Exit For
            Next
            Return i
        End Function
        '/*-----------<CellBottomEndTopRowここまで>--------------------------------------------------*/


        '/*------------------------------------------------------------------------------------------
        '***Draw	フォーカス枠の計算、描画を行う***
        '--------------------------------------------------------------------------------------------*/
        Friend Sub Draw()
            ' Draws the focus frame from the positions computed last by CalcFocusForDraw, then the
            ' cut/copy frame, then the editor. The editor comes last so it is placed with the same
            ' MainRowPosA and MainColPosA as the frame.
            CKG_Drawing.DrawFocusRect(CellPos, FrameShowA, RectFlameColorA, DFRRectangleA, RectLineWidthA, FillA)

            ' TimerBlinking flips this flag on each tick, so the cut/copy frame shows on every
            ' other tick.
            If IsDrawCutCopyRectA Then
                Dim CutCopyCellPos As CellArea
                Dim CutCopyFrameShow As FrameShow
                Dim CutCopyMainRowPos, CutCopyMainColPos As Integer
                Dim CutCopyDRR As Rectangle

                ' The cut/copy frame gets its own clipped positions on each draw. Local output
                ' variables are used, so the focus state is not touched.
                CalcFocusArea(CutCopyData.CutCopyArea, CutCopyCellPos, CutCopyMainRowPos, CutCopyMainColPos, CutCopyFrameShow)
                CKG_Drawing.DrawFocusRect(CutCopyCellPos, CutCopyFrameShow, CutCopyFlameColorA, CutCopyDRR, RectLineWidthA, FillA)
            End If

            DrawEditer()
        End Sub
        '/*-----------<Drawここまで>-----------------------------------------------------------------*/

        '/*------------------------------------------------------------------------------------------
        '***CalcFocusForDraw()	Drawから呼ばれる描画用計算部分***
        '--------------------------------------------------------------------------------------------*/
        Friend Sub CalcFocusForDraw()
            ' Recomputes CellPos, the main cell position and the frame sides from IndexForPosA for
            ' the current scroll position.
            CalcFocusArea(IndexForPosA, CellPos, MainRowPosA, MainColPosA, FrameShowA)

            If IndexForPosA.Row1 = -1 Then Exit Sub

            Dim i, j As Integer
            ' Inside the visible part of the range, cells whose back color is not Color.Empty are
            ' repainted with RectBackColorA. The main cell keeps its own color so it stands out.
            If CellPos.Row1 <> -1 AndAlso CellPos.Row2 <> -1 AndAlso CellPos.Col1 <> -1 AndAlso CellPos.Col2 <> -1 Then
                For i = CellPos.Row1 To CellPos.Row2
                    For j = CellPos.Col1 To CellPos.Col2
                        If CKG_Drawing.DAT_ArrayCell(i, j).BackColor <> Color.Empty Then
                            If i <> MainRowPosA OrElse j <> MainColPosA Then
                                CKG_Drawing.DAT_ArrayCell(i, j).BackColor = RectBackColorA
                            End If
                        End If
                    Next
                Next
            End If


            Dim tmpCellPos As PositionInfo
            Dim tmpRowPos1, tmpColPos1, tmpRowPos2, tmpColPos2 As Integer
            ' The header highlight uses the merge-aware corners, mapped to positions. A -1
            ' position means that corner is off screen.
            tmpCellPos = CKG.DrawingA.DAT_DicIndexToPosition.GetValue(Row1, Col1)
            tmpRowPos1 = tmpCellPos.RowPos
            tmpColPos1 = tmpCellPos.ColPos
            tmpCellPos = CKG.DrawingA.DAT_DicIndexToPosition.GetValue(Row2, Col2)
            tmpRowPos2 = tmpCellPos.RowPos
            tmpColPos2 = tmpCellPos.ColPos

            ' Column headers are highlighted over the selected columns when there are fixed rows,
            ' SelectedColHeader is on and the mode is not a row mode. A start that is off screen
            ' becomes the first scrollable position, and an end that is off screen becomes the
            ' last array column. For example, a selection that starts left of the view and ends at
            ' position 6 paints FixedCols..6.
            If CKG.FixedRows > 0 AndAlso SelectedColHeaderA AndAlso FocusingA <> FocusingMethods.ByRow AndAlso FocusingA <> FocusingMethods.ByRowAlone Then
                If tmpColPos1 = -1 Then
                    If tmpColPos2 > -1 Then
                        tmpColPos1 = CKG.DicGrid.FixedCols
                    End If
                ElseIf tmpColPos2 = -1 Then
                    If tmpColPos1 > -1 Then
                        tmpColPos2 = CKG_Drawing.DAT_ArrayCell.GetUpperBound(1)
                    End If
                End If
                If tmpColPos1 > -1 Then
                    For j = 0 To CKG.FixedRows - 1
                        For i = tmpColPos1 To tmpColPos2
                            CKG_Drawing.DAT_ArrayCell(j, i).BackColor = SelectedColHeaderColorA
                        Next
                    Next
                End If
            End If

            ' Row header counterpart, painting the fixed columns beside the selected rows. It is
            ' skipped in column modes or when the grid has no fixed columns.
            If CKG.FixedCols > 0 AndAlso SelectedRowHeaderA AndAlso FocusingA <> FocusingMethods.ByCol AndAlso FocusingA <> FocusingMethods.ByColAlone Then
                If tmpRowPos1 = -1 Then
                    If tmpRowPos2 > -1 Then
                        tmpRowPos1 = CKG.DicGrid.FixedRows
                    End If
                ElseIf tmpRowPos2 = -1 Then
                    If tmpRowPos1 > -1 Then
                        tmpRowPos2 = CKG_Drawing.DAT_ArrayCell.GetUpperBound(0)
                    End If
                End If
                If tmpRowPos1 > -1 Then
                    For i = tmpRowPos1 To tmpRowPos2
                        For j = 0 To CKG.FixedCols - 1
                            CKG_Drawing.DAT_ArrayCell(i, j).BackColor = SelectedRowHeaderColorA
                        Next
                    Next
                End If
            End If
        End Sub
        '/*-----------<CalcFocusForDrawここまで>------------------------------------------------------*/

        '/*------------------------------------------------------------------------------------------
        '***CalcFocusArea(CellArea, ByRef CellArea ByRef Integer, ByRef Integer, ByRef FrameShow)	範囲でフォーカスを計算する***
        '--------------------------------------------------------------------------------------------*/
        Private Sub CalcFocusArea(ByVal IndexForPosC As CellArea, _
                                                ByRef CellPosC As CellArea, _
                                                ByRef MainRowPosC As Integer, _
                                                ByRef MainColPosC As Integer, _
                                                ByRef FrameShowC As FrameShow)

            ' Maps an index range to positions in DAT_ArrayCell. Edges beyond the view are clamped
            ' and their frame side turned off. A range lying wholly past one side gives -1 for all
            ' four corners. The main position is always computed from MainRowIndexA/MainColIndexA,
            ' whatever range is passed.
            Dim tmpRngPos1, tmpRngPos2 As PositionInfo
            Dim tmpMainPos As PositionInfo

            ' An empty range means nothing to draw: all positions -1 and no sides.
            If IndexForPosC.Row1 = -1 Then
                CellPosC.Row1 = -1
                CellPosC.Col1 = -1
                CellPosC.Row2 = -1
                CellPosC.Col2 = -1
                MainRowPosC = -1
                MainColPosC = -1
                FrameShowC.FBottom = False
                FrameShowC.FLeft = False
                FrameShowC.FRight = False
                FrameShowC.FTop = False
                Exit Sub
            End If

            FrameShowC.FBottom = True
            FrameShowC.FLeft = True
            FrameShowC.FRight = True
            FrameShowC.FTop = True

            tmpMainPos = CKG.ZenneRen.PosFromIndex(MainRowIndexA, MainColIndexA)
            MainRowPosC = tmpMainPos.RowPos
            MainColPosC = tmpMainPos.ColPos

            tmpRngPos1 = CKG.ZenneRen.PosFromIndex(IndexForPosC.Row1, IndexForPosC.Col1)
            tmpRngPos2 = CKG.ZenneRen.PosFromIndex(IndexForPosC.Row2, IndexForPosC.Col2)

            CellPosC.Row1 = tmpRngPos1.RowPos
            CellPosC.Col1 = tmpRngPos1.ColPos
            ' The first corner lies above or below the view. It is clamped to the first scrollable
            ' row or the last array row, and the side past the edge is hidden. For example, with
            ' one fixed row, a range starting above the view begins at position 1 with no top
            ' line.
            Select Case tmpRngPos1.OutOfRow
                Case OutOfRangePos.TopOver
                    CellPosC.Row1 = CKG.DicGrid.FixedRows
                    FrameShowC.FTop = False
                Case OutOfRangePos.BottomOver
                    CellPosC.Row1 = CKG_Drawing.DAT_ArrayCell.GetUpperBound(0)
                    FrameShowC.FBottom = False
                Case Else
            End Select

            Select Case tmpRngPos1.OutOfCol
                Case OutOfRangePos.LeftOver
                    CellPosC.Col1 = CKG.DicGrid.FixedCols
                    FrameShowC.FLeft = False
                Case OutOfRangePos.RightOver
                    CellPosC.Col1 = CKG_Drawing.DAT_ArrayCell.GetUpperBound(1)
                    FrameShowC.FRight = False
                Case Else
            End Select

            CellPosC.Row2 = tmpRngPos2.RowPos
            CellPosC.Col2 = tmpRngPos2.ColPos
            ' When both corners lie beyond the same edge, no part of the range is visible and
            ' every position becomes -1. Otherwise the second corner is clamped like the first.
            Select Case tmpRngPos2.OutOfRow
                Case OutOfRangePos.TopOver
                    If tmpRngPos1.OutOfRow = OutOfRangePos.TopOver Then
                        CellPosC.Row1 = -1
                        CellPosC.Col1 = -1
                        CellPosC.Row2 = -1
                        CellPosC.Col2 = -1
                    Else
                        CellPosC.Row2 = CKG.DicGrid.FixedRows
                        FrameShowC.FTop = False
                    End If
                Case OutOfRangePos.BottomOver
                    If tmpRngPos1.OutOfRow = OutOfRangePos.BottomOver Then
                        CellPosC.Row1 = -1
                        CellPosC.Col1 = -1
                        CellPosC.Row2 = -1
                        CellPosC.Col2 = -1
                    Else
                        CellPosC.Row2 = CKG_Drawing.DAT_ArrayCell.GetUpperBound(0)
                        FrameShowC.FBottom = False
                    End If
                Case Else
            End Select

            ' Column sides follow the same rules as the row sides above.
            Select Case tmpRngPos2.OutOfCol
                Case OutOfRangePos.LeftOver
                    If tmpRngPos1.OutOfCol = OutOfRangePos.LeftOver Then
                        CellPosC.Row1 = -1
                        CellPosC.Col1 = -1
                        CellPosC.Row2 = -1
                        CellPosC.Col2 = -1
                    Else
                        CellPosC.Col2 = CKG.DicGrid.FixedCols
                        FrameShowC.FLeft = False
                    End If
                Case OutOfRangePos.RightOver
                    If tmpRngPos1.OutOfCol = OutOfRangePos.RightOver Then
                        CellPosC.Row1 = -1
                        CellPosC.Col1 = -1
                        CellPosC.Row2 = -1
                        CellPosC.Col2 = -1
                    Else
                        CellPosC.Col2 = CKG_Drawing.DAT_ArrayCell.GetUpperBound(1)
                        FrameShowC.FRight = False
                    End If
                Case Else
            End Select
        End Sub
        '/*-----------<CalcFocusAreaここまで>--------------------------------------------------------*/

        '/*------------------------------------------------------------------------------------------
        '***ShowEditer	セル入力用のコントロールを表示する***
        '--------------------------------------------------------------------------------------------*/
        Public Sub ShowEditer()
            ' Prepares the editor for the main cell, then redraws, so that DrawEditer can place
            ' and show it.
            If IsKillKeyPress Then
                IsKillKeyPress = False
                Exit Sub
            End If
            SetValueEditer()
            CKG_Drawing.Draw()
        End Sub
        '/*-----------<ShowEditerここまで>-----------------------------------------------------------*/
        '/*------------------------------------------------------------------------------------------
        '***SetValueEditer()	セットしたエディタに値をセットし、表示状態を変更する***
        '--------------------------------------------------------------------------------------------*/
        Private Sub SetValueEditer()
            Dim dt As String
            ' Without a main cell there is nothing to edit, so any open editor is closed with its
            ' value written back.
            If Row < 0 OrElse Col < 0 Then
                HideEditer(True)
                Exit Sub
            End If

            ' A non-editable cell closes any open editor, also with update, instead of opening a
            ' new one.
            If CKG.DicEditable.GetValue(Row, Col, CellKind.Cell) = False Then
                HideEditer(True)
                Exit Sub
            End If

            ' A pending cut or copy blocks editing. This returns without setting IsShowEditerFlgA,
            ' so no editor appears until ExitCutCopy has run.
            If CutCopyData.IsCutCopy <> CutCopyRect.CutCopy.none Then
                Exit Sub
            End If

            ' The chosen type stays in CellTypeNow until the next SetValueEditer. DrawEditer and
            ' HideEditer both rely on it.
            CellTypeNow = CKG.DicCellType.GetValue(Row, Col, CellKind.Cell)
            Select Case CellTypeNow
                Case CellTypes.TextBox
                    If ReflectionBackColorA Then
                        CKG.TextBoxEditer.BackColor = CKG.DicBackColor.GetValue(Row, Col, CellKind.Cell)
                    End If

                    If ReflectionForeColorA Then
                        CKG.TextBoxEditer.ForeColor = CKG.DicForeColor.GetValue(Row, Col, CellKind.Cell)
                    End If

                    If ReflectionFontA Then
                        CKG.TextBoxEditer.Font = CKG.DicFont.GetValue(Row, Col, CellKind.Cell)
                    End If

                    ' ShowEditerTextBox sets TextAlign again, from the drawn cell's
                    ' StringAlignment, before the box is shown.
                    CKG.TextBoxEditer.TextAlign = CType(CKG.DicStringFormat.GetValue(Row, Col, CellKind.Cell).Alignment, HorizontalAlignment)

                    ' Multi-line cells get a vertical scroll bar. KeyPress also leaves Enter to
                    ' the text box in such cells.
                    If CKG.DicMultiLine.GetValue(Row, Col, CellKind.Cell) Then
                        CKG.TextBoxEditer.ScrollBars = ScrollBars.Vertical
                    Else
                        CKG.TextBoxEditer.ScrollBars = ScrollBars.None
                    End If

                    CKG.TextBoxEditer.Text = CKG.DicValue.GetValue(Row, Col)

                Case CellTypes.CheckBox
                    dt = CKG.DicValue.GetValue(Row, Col)
                    ' A value of "0" is Unchecked, an empty value is Indeterminate and any other
                    ' value is Checked. HideEditer writes back "-1", "0" or an empty string, so
                    ' the three states survive a round trip.
                    If dt = "0" Then
                        CKG.CheckBoxEditer.CheckState = CheckState.Unchecked
                    ElseIf dt = "" Then
                        CKG.CheckBoxEditer.CheckState = CheckState.Indeterminate
                    Else
                        CKG.CheckBoxEditer.CheckState = CheckState.Checked
                    End If

                    ' The check box shows no caption. ShowEditerCheckBox sizes it to a 13-pixel
                    ' box inside the cell.
                    CKG.CheckBoxEditer.Text = Nothing
                    CKG.CheckBoxEditer.FlatStyle = Windows.Forms.FlatStyle.Standard

                Case CellTypes.DropDown, CellTypes.DropDownList
                    If CellTypeNow = CellTypes.DropDown Then
                        CKG.ComboBoxEditer.DropDownStyle = ComboBoxStyle.DropDown
                    Else
                        CKG.ComboBoxEditer.DropDownStyle = ComboBoxStyle.DropDownList
                    End If

                    If ReflectionBackColorA Then
                        CKG.ComboBoxEditer.BackColor = CKG.DicBackColor.GetValue(Row, Col, CellKind.Cell)
                    End If
                    ' The label behind the combo takes the combo's back color and fills the whole
                    ' value area, so the space around the narrower combo matches it.
                    CKG.LabelComboBack.BackColor = CKG.ComboBoxEditer.BackColor
                    CKG.LabelComboBack.SendToBack()
                    If ReflectionForeColorA Then
                        CKG.ComboBoxEditer.ForeColor = CKG.DicForeColor.GetValue(Row, Col, CellKind.Cell)
                    End If

                    If ReflectionFontA Then
                        CKG.ComboBoxEditer.Font = CKG.DicFont.GetValue(Row, Col, CellKind.Cell)
                    End If

                    ' The item list is rebuilt for each cell. An exception from reading or adding
                    ' the items is ignored, and the combo keeps whatever items were added.
                    CKG.ComboBoxEditer.Items.Clear()
                    Try
                        CKG.ComboBoxEditer.Items.AddRange(CKG.DicComboItem.GetValue(Row, Col, CellKind.Cell))
                    Catch err As Exception
                    End Try
                    ' Set after the items are loaded, so a DropDownList can select the item that
                    ' matches the cell value.
                    CKG.ComboBoxEditer.Text = CKG.DicValue.GetValue(Row, Col)
                    CKG.ComboBoxEditer.FlatStyle = Windows.Forms.FlatStyle.Standard

                Case Else

            End Select
            ' Tells DrawEditer that an editor is wanted. The flag stays set until HideEditer, and
            ' while it is set each Focusing.Draw places and shows the editor again.
            IsShowEditerFlgA = True

        End Sub
        '/*-----------<SetValueEditerここまで>-------------------------------------------------------*/

        '/*------------------------------------------------------------------------------------------
        '***DrawEditer	エディタの表示位置を計算し、表示状態を変更する***
        '--------------------------------------------------------------------------------------------*/
        Private Sub DrawEditer()
            ' Runs from Draw on each redraw while an editor is wanted, so the editor moves with
            ' scrolling. Each show method raises EnterEditable again on each such call.
            If IsShowEditerFlgA = False Then Exit Sub

            Select Case CellTypeNow
                Case CellTypes.TextBox
                    ShowEditerTextBox()
                Case CellTypes.CheckBox
                    ShowEditerCheckBox()
                Case CellTypes.DropDown, CellTypes.DropDownList
                    ShowEditerComboBox()
                Case Else

            End Select

            ShowEditerTypesA = CellTypeNow

        End Sub
        '/*-----------<DrawEditerここまで>-----------------------------------------------------------*/

        '/*------------------------------------------------------------------------------------------
        '***ShowEditerComboBox	コンボボックスエディタを表示/非表示する***
        '--------------------------------------------------------------------------------------------*/
        Private Sub ShowEditerComboBox()

            ' A main cell that is off screen cannot hold the combo, so the combo and its backing
            ' label are hidden.
            If MainRowPosA < 0 OrElse MainColPosA < 0 Then
                CKG.LabelComboBack.Hide()
                CKG.ComboBoxEditer.Hide()
                Exit Sub
            End If

            Dim tmpRect As Rectangle

            tmpRect = CKG_Drawing.DAT_ArrayCell(MainRowPosA, MainColPosA).ValueAreaRect

            'セル内にエディタを表示できない場合は、エディタを非表示にしてExit。
            If tmpRect.Height < CKG.ComboBoxEditer.Height OrElse tmpRect.Width < CKG.ComboBoxEditer.Height Then
                CKG.LabelComboBack.Hide()
                CKG.ComboBoxEditer.Hide()
                Exit Sub
            End If

            CKG.LabelComboBack.SetBounds(tmpRect.Left, tmpRect.Top, tmpRect.Width, tmpRect.Height)
            '右端の位置を計算してはみ出す様であれば幅を縮める(縮めて文字がはみ出ても知らん)
            If CKG_Drawing.DAT_GridFlameStyle.AreaRect2.Right < tmpRect.Right + 15 + 2 Then
                tmpRect.Width -= tmpRect.Right + 15 + 2 - CKG_Drawing.DAT_GridFlameStyle.AreaRect2.Right
            End If


            ' EnterEditable is raised before the combo is shown. Cancelling clears the reported
            ' cell and calls HideEditer(True).
            Dim erb As New EnterEditableEventArgs(CKG)
            erb.CellTypeA = CellTypeNow
            erb.RowA = Row
            erb.ColA = Col
            erb.CancelA = False
            EditersRow = erb.Row
            EditersCol = erb.Col
            CKG.OnEnterEditable(Me, erb)
            If erb.CancelA Then
                EditersRow = -1
                EditersCol = -1
                HideEditer(True)
                Exit Sub
            End If
            ' Centres the combo vertically. The division gives a Double that is converted to
            ' Integer with banker's rounding. For example, area height 30 and combo height 21 give
            ' 4.5, which rounds to 4.
            CKG.ComboBoxEditer.SetBounds(tmpRect.Left, tmpRect.Top + (tmpRect.Height - CKG.ComboBoxEditer.Height) / 2, tmpRect.Width + 15 + 2, CKG.ComboBoxEditer.Height)
            CKG.LabelComboBack.SendToBack()
            CKG.LabelComboBack.Show()
            ' Only the editor being shown is enabled, so the other two cannot take input while
            ' hidden.
            CKG.TextBoxEditer.Enabled = False
            CKG.CheckBoxEditer.Enabled = False
            CKG.ComboBoxEditer.Enabled = True
            CKG.ComboBoxEditer.Show()
            Try
                ' Focus errors are ignored, and the combo stays visible.
                CKG.ComboBoxEditer.Focus()
            Catch err As Exception
            End Try
        End Sub
        '/*-----------<ShowEditerComboBoxここまで>---------------------------------------------------*/

        '/*------------------------------------------------------------------------------------------
        '***ShowEditerTextBox	テキストボックスエディタを表示/非表示する***
        '--------------------------------------------------------------------------------------------*/
        Private Sub ShowEditerTextBox()
            ' A main cell that is off screen hides the text box.
            If MainRowPosA < 0 OrElse MainColPosA < 0 Then
                CKG.TextBoxEditer.Hide()
                Exit Sub
            End If

            Dim tmpRect As Rectangle

            tmpRect = CKG_Drawing.DAT_ArrayCell(MainRowPosA, MainColPosA).ValueAreaRect

            '右端の位置を計算してはみ出す様であれば幅を縮める(縮めて文字がはみ出ても知らん)
            If tmpRect.Right > CKG_Drawing.DAT_GridFlameStyle.AreaRect2.Right Then
                tmpRect.Width -= tmpRect.Right - CKG_Drawing.DAT_GridFlameStyle.AreaRect2.Right
            End If

            'EditerModeで表示を開始する前にイベントを発生させる。
            Dim erb As New EnterEditableEventArgs(CKG)
            erb.CellTypeA = CellTypeNow
            erb.RowA = Row
            erb.ColA = Col
            erb.CancelA = False
            EditersRow = erb.Row
            EditersCol = erb.Col
            CKG.OnEnterEditable(Me, erb)
            If erb.CancelA Then
                EditersRow = -1
                EditersCol = -1
                HideEditer(True)
                Exit Sub
            End If
            ' Unlike the combo, the text box covers the value area exactly.
            CKG.TextBoxEditer.SetBounds(tmpRect.Left, tmpRect.Top, tmpRect.Width, tmpRect.Height)

            ' Maps the drawn cell's alignment by name: Center to Center, Far to Right, Near to
            ' Left.
            Select Case CKG_Drawing.DAT_ArrayCell(MainRowPosA, MainColPosA).StringAlignment
                Case StringAlignment.Center
                    CKG.TextBoxEditer.TextAlign = HorizontalAlignment.Center
                Case StringAlignment.Far
                    CKG.TextBoxEditer.TextAlign = HorizontalAlignment.Right
                Case StringAlignment.Near
                    CKG.TextBoxEditer.TextAlign = HorizontalAlignment.Left
                Case Else

            End Select
            CKG.TextBoxEditer.Enabled = True
            CKG.CheckBoxEditer.Enabled = False
            CKG.ComboBoxEditer.Enabled = False
            CKG.TextBoxEditer.Show()
            Try
                CKG.TextBoxEditer.Focus()
            Catch err As Exception
            End Try
        End Sub
        '/*-----------<ShowEditerTextBoxここまで>----------------------------------------------------*/

        '/*------------------------------------------------------------------------------------------
        '***ShowEditerCheckBoxX	チェックボックスエディタを表示/非表示する***
        '--------------------------------------------------------------------------------------------*/
        Private Sub ShowEditerCheckBox()
            ' A main cell that is off screen hides the check box.
            If MainRowPosA < 0 OrElse MainColPosA < 0 Then
                CKG.CheckBoxEditer.Hide()
                Exit Sub
            End If

            Dim Znd As Integer
            Dim tmpRect As Rectangle

            '縦横の短いほうの長さを正方形の一辺の長さとする
            If CKG_Drawing.DAT_ArrayCell(MainRowPosA, MainColPosA).ValueAreaRect.Width > CKG_Drawing.DAT_ArrayCell(MainRowPosA, MainColPosA).ValueAreaRect.Height Then
                Znd = CKG_Drawing.DAT_ArrayCell(MainRowPosA, MainColPosA).ValueAreaRect.Height
            Else
                Znd = CKG_Drawing.DAT_ArrayCell(MainRowPosA, MainColPosA).ValueAreaRect.Width
            End If

            ' When more than 13 pixels are available, a 13-pixel box is centred in the value area.
            ' For example, a 40x20 area at (100,50) gives X = 100 + 13.5, which rounds to 114, and
            ' Y = 50 + 3.5, which rounds to 54.
            If Znd > 13 Then
                '枠の位置を計算
                tmpRect.X = CKG_Drawing.DAT_ArrayCell(MainRowPosA, MainColPosA).ValueAreaRect.Left + (CKG_Drawing.DAT_ArrayCell(MainRowPosA, MainColPosA).ValueAreaRect.Width - 13) / 2
                tmpRect.Y = CKG_Drawing.DAT_ArrayCell(MainRowPosA, MainColPosA).ValueAreaRect.Top + (CKG_Drawing.DAT_ArrayCell(MainRowPosA, MainColPosA).ValueAreaRect.Height - 13) / 2
                tmpRect.Width = 13
                tmpRect.Height = 13

                '枠が範囲外にある場合、表示しないでExit
                If tmpRect.Right > CKG_Drawing.DAT_GridFlameStyle.AreaRect2.Right Then Exit Sub

                'EditerModeで表示を開始する前にイベントを発生させる。
                Dim erb As New EnterEditableEventArgs(CKG)
                ' EnterEditable is raised before the box is shown. Cancelling clears the reported
                ' cell and calls HideEditer(True).
                erb.CellTypeA = CellTypeNow
                erb.RowA = Row
                erb.ColA = Col
                erb.CancelA = False
                EditersRow = erb.Row
                EditersCol = erb.Col
                CKG.OnEnterEditable(Me, erb)
                If erb.CancelA Then
                    EditersRow = -1
                    EditersCol = -1
                    HideEditer(True)
                    Exit Sub
                End If
                CKG.CheckBoxEditer.SetBounds(tmpRect.X, tmpRect.Y, tmpRect.Width, tmpRect.Height)
                CKG.TextBoxEditer.Enabled = False
                CKG.CheckBoxEditer.Enabled = True
                CKG.ComboBoxEditer.Enabled = False
                CKG.CheckBoxEditer.Show()
                Try
                    CKG.CheckBoxEditer.Focus()
                Catch err As Exception
                End Try
            Else
                ' With 13 pixels or less available, the method returns without showing or hiding
                ' the check box.
                Exit Sub
            End If
        End Sub
        '/*-----------<ShowEditerCheckBoxここまで>---------------------------------------------------*/

        '/*------------------------------------------------------------------------------------------
        '***HideEditer	エディタのすべてを非表示にする***
        '--------------------------------------------------------------------------------------------*/
        Public Sub HideEditer(ByVal update As Boolean)
            'エディタの値の状態を更新する訳ではない(セルの更新している場所がたくさんあるので)
            Dim erb As ExitEditableEventArgs

            ' The flag is cleared first, so a redraw caused by the handlers below does not show
            ' the editor again. When no editor is visible the method stops here and raises no
            ' events.
            IsShowEditerFlgA = False
            If Editable = False Then Exit Sub

            ' ExitEditable reports the cell shown in EnterEditable, the main cell's current value
            ' and the editor's value. After the handlers have run, UpdateA and NewValueA are read
            ' back from erb and decide what is written.
            erb = New ExitEditableEventArgs(CKG)
            erb.CellTypeA = CellTypeNow
            erb.RowA = EditersRow
            erb.ColA = EditersCol
            erb.Update = update
            erb.OldValueA = CKG.ValuesA.ValueString(Row, Col)

            Select Case CellTypeNow
                Case CellTypes.TextBox
                    erb.NewValueA = CKG.TextBoxEditer.Text

                Case CellTypes.DropDown, CellTypes.DropDownList
                    erb.NewValueA = CKG.ComboBoxEditer.Text

                Case CellTypes.CheckBox
                    Select Case CKG.CheckBoxEditer.CheckState
                        Case CheckState.Checked
                            ' Check box states are stored as "-1" for Checked, "0" for Unchecked
                            ' and an empty string for Indeterminate, which SetValueEditer reads
                            ' back in the same way.
                            erb.NewValueA = "-1"
                        Case CheckState.Unchecked
                            erb.NewValueA = "0"
                        Case CheckState.Indeterminate
                            erb.NewValueA = ""
                        Case Else
                    End Select

                Case Else

            End Select

            CKG.OnExitEditable(Me, erb)
            ShowEditerTypesA = CellTypes.None
            ' Writes the value returned by the handler when UpdateA is set, then hides the
            ' matching editor.
            Select Case CellTypeNow
                Case CellTypes.TextBox
                    HideEditerTextBox(erb.UpdateA, erb.NewValueA)
                Case CellTypes.CheckBox
                    HideEditerCheckBox(erb.UpdateA, erb.NewValueA)
                Case CellTypes.DropDown, CellTypes.DropDownList
                    HideEditerComboBox(erb.UpdateA, erb.NewValueA)
                Case Else

            End Select
            ' A hidden editor keeps the focus under Mono, so the key box takes it back while the
            ' grid is still the form's active control, that is, unless the focus is leaving it.
            If CKG.ContainsFocus AndAlso CKG.FindForm.ActiveControl Is CKG Then CKG.TextBoxKeyPreview.Focus()
            ' Lets pending window messages run before ExitedEditable is raised and the grid is
            ' redrawn.
            System.Windows.Forms.Application.DoEvents()

            ' Clears the reported cell so a later HideEditer reports -1 until an editor is shown
            ' again.
            EditersRow = -1
            EditersCol = -1

            CKG.OnExitedEditable(Me, erb)
            CKG_Drawing.Draw()
        End Sub
        '/*-----------<HideEditerここまで>-----------------------------------------------------------*/

        '/*------------------------------------------------------------------------------------------
        '***HideEditerComboBox	コンボボックスエディタを非表示にする***
        '--------------------------------------------------------------------------------------------*/
        Private Sub HideEditerComboBox(ByVal update As Boolean, ByVal newValue As String)
            ' Writes into Row and Col, the current main cell. This is why SetFocus hides the
            ' editor before it moves the main cell.
            If update Then CKG.ValuesA.ValueString(Row, Col) = newValue
            CKG.LabelComboBack.Hide()
            CKG.ComboBoxEditer.Hide()
        End Sub
        '/*-----------<HideEditerComboBoxここまで>---------------------------------------------------*/
        '/*------------------------------------------------------------------------------------------
        '***HideEditerTextBox	テキストボックスエディタを非表示にする***
        '--------------------------------------------------------------------------------------------*/
        Private Sub HideEditerTextBox(ByVal update As Boolean, ByVal newValue As String)
            If update Then CKG.ValuesA.ValueString(Row, Col) = newValue
            CKG.TextBoxEditer.Hide()
        End Sub
        '/*-----------<HideEditerTextBoxここまで>----------------------------------------------------*/
        '/*------------------------------------------------------------------------------------------
        '***HideEditerCheckBox	チェックボックスエディタを非表示にする***
        '--------------------------------------------------------------------------------------------*/
        Private Sub HideEditerCheckBox(ByVal update As Boolean, ByVal newValue As String)
            If update Then CKG.ValuesA.ValueString(Row, Col) = newValue
            CKG.CheckBoxEditer.Hide()
        End Sub
        '/*-----------<HideEditerCheckBoxここまで>---------------------------------------------------*/


        '/*------------------------------------------------------------------------------------------
        '***Cut	セルの切り取りを行う***
        '--------------------------------------------------------------------------------------------*/
        Public Sub Cut(ByVal row1 As Integer, ByVal col1 As Integer)
            ' A single cell is cut as a one-cell rectangle.
            CutCopy(row1, col1, row1, col1, CutCopyRect.CutCopy.Cut)
        End Sub


        Public Sub Cut(ByVal row1 As Integer, ByVal col1 As Integer, ByVal row2 As Integer, ByVal col2 As Integer)
            CutCopy(row1, col1, row2, col2, CutCopyRect.CutCopy.Cut)
        End Sub
        '/*-----------<Cutここまで>------------------------------------------------------------------*/

        '/*------------------------------------------------------------------------------------------
        '***Copy	コピーを行う***
        '--------------------------------------------------------------------------------------------*/
        Public Sub Copy(ByVal row1 As Integer, ByVal col1 As Integer)
            CutCopy(row1, col1, row1, col1, CutCopyRect.CutCopy.Copy)
        End Sub
        Public Sub Copy(ByVal row1 As Integer, ByVal col1 As Integer, ByVal row2 As Integer, ByVal col2 As Integer)
            CutCopy(row1, col1, row2, col2, CutCopyRect.CutCopy.Copy)
        End Sub
        '/*-----------<Copyここまで>-----------------------------------------------------------------*/

        '/*------------------------------------------------------------------------------------------
        '***CutCopy	Cut/Copyの実処理部分***
        '--------------------------------------------------------------------------------------------*/
        Private Sub CutCopy(ByVal row1 As Integer, ByVal col1 As Integer, ByVal row2 As Integer, ByVal col2 As Integer, ByVal CutCopyA As CutCopyRect.CutCopy)

            ' Invalid ranges throw before any event is raised or anything is stored.
            If CKG.ValuesA.IsInvalidAccess(row1, col1, row2, col2) = True Then Throw New InvalidAccessException(CKG.ValuesA.IsInvalidAccessErrMessage)
            Dim mrgC, mrgR As Integer
            Dim eve As New CellsEventArgs(row1, col1, row2, col2)

            ' The Cut or Copy event is raised before the rectangle is stored or the clipboard is
            ' written.
            Select Case CutCopyA
                Case CutCopyRect.CutCopy.Cut
                    CKG.OnClipboard_Cut(Me, eve)
                Case CutCopyRect.CutCopy.Copy
                    CKG.OnClipboard_Copy(Me, eve)
            End Select

            ' Extends the bottom-right corner to the end of any merge that covers it, so a merged
            ' block is copied whole.
            CKG.Functions.GetMergeEndCell(row2, col2, mrgR, mrgC)

            CutCopyData.IsCutCopy = CutCopyA
            CutCopyData.Row1 = row1
            CutCopyData.Row2 = mrgR
            CutCopyData.Col1 = col1
            CutCopyData.Col2 = mrgC

            ' Cut only marks the cells here. Their values are cleared later, when Paste calls
            ' DeleteForCut.
            CKG.ClipboardA.ToClipboard(row1, col1, mrgR, mrgC)
            StartCutCopy()
        End Sub


        Friend Sub CutCopy(ByVal CutCopyCellAreaA As CellArea, ByVal CutCopyA As CutCopyRect.CutCopy)
            CutCopy(CutCopyCellAreaA.Row1, CutCopyCellAreaA.Col1, CutCopyCellAreaA.Row2, CutCopyCellAreaA.Col2, CutCopyA)
        End Sub
        '/*-----------<CutCopyここまで>--------------------------------------------------------------*/

        '/*------------------------------------------------------------------------------------------
        '***Paste	貼り付けをを行う***
        '--------------------------------------------------------------------------------------------*/
        Public Sub Paste(ByVal row1 As Integer, ByVal col1 As Integer)
            Paste(row1, col1, row1, col1)
        End Sub
        Public Sub Paste(ByVal row1 As Integer, ByVal col1 As Integer, ByVal row2 As Integer, ByVal col2 As Integer)
            ' Nothing is pasted while an editor is open, so typed text is not overwritten.
            If Editable Then Exit Sub

            If CKG.ValuesA.IsInvalidAccess(row1, col1, row2, col2) = True Then Throw New InvalidAccessException(CKG.ValuesA.IsInvalidAccessErrMessage)
            ' When the clipboard no longer holds this grid's data, any pending frame is ended and
            ' redrawn before the foreign data is pasted.
            If CKG.ClipboardA.IsMyClipboard = False Then ExitCutCopy(True)
            If row1 = row2 AndAlso col1 = col2 Then
                CKG.ClipboardA.FromClipBoard(row1, col1, row2, col2, True, True, False)
            Else
                CKG.ClipboardA.FromClipBoard(row1, col1, row2, col2, True, False, False)
            End If
            ' A closed message box gives the focus to nothing, so the key box takes it back.
            If CKG.FindForm.ActiveControl Is CKG Then CKG.TextBoxKeyPreview.Focus()

            ' After a paste, a pending Cut clears its source cells. CutCopyData is not reset here.
            If CutCopyData.IsCutCopy = CutCopyRect.CutCopy.Cut Then
                CKG.ClipboardA.DeleteForCut(CutCopyData.Row1, CutCopyData.Col1, CutCopyData.Row2, CutCopyData.Col2, False)
            End If

            CKG_Drawing.Draw()

            'Paste後のイベントを発生
            Dim eve As New CellsEventArgs(row1, col1, row2, col2)
            ' The Paste event is raised after the values are in place and redrawn.
            CKG.OnClipboard_Paste(Me, eve)
        End Sub
        '/*-----------<Pasteここまで>----------------------------------------------------------------*/

        Friend Sub Paste(ByVal CutCopyCellAreaA As CellArea)
            Paste(CutCopyCellAreaA.Row1, CutCopyCellAreaA.Col1, CutCopyCellAreaA.Row2, CutCopyCellAreaA.Col2)
        End Sub

        '/*------------------------------------------------------------------------------------------
        '***StartCutCopy	CutCopy描画用タイマーを起動させる***
        '--------------------------------------------------------------------------------------------*/
        Private IsDrawCutCopyRectA As Boolean
        ''' <summary>
        ''' Shows the frame at once and starts the timer, whose ticks make TimerBlinking flip it.
        ''' </summary>
        Private Sub StartCutCopy()
            IsDrawCutCopyRectA = True
            CKG_Drawing.Draw()
            CKG.TimerBlinking.Enabled = True
        End Sub
        '/*-----------<StartCutCopyここまで>---------------------------------------------------------*/

        '/*------------------------------------------------------------------------------------------
        '***ExitCutCopy()	現在コピー中のクリップボードがあればコピーを始まる前の原型にもどす***
        '--------------------------------------------------------------------------------------------*/
        Public Sub ExitCutCopy(ByVal forceDraw As Boolean)
            ' Stops the blinking first. It redraws only when the frame was showing or forceDraw
            ' asks for it.
            Dim eve As CellsEventArgs
            CKG.TimerBlinking.Enabled = False
            If IsDrawCutCopyRectA OrElse forceDraw Then
                IsDrawCutCopyRectA = False
                CKG_Drawing.Draw()
            End If

            ' With this grid's data on the clipboard, the clipboard is cleared and Clipboard_Exit
            ' is raised while CutCopyData still holds the rectangle. Otherwise the mode is reset
            ' first, which sets the corners to -1, so the event arguments carry -1.
            If CKG.ClipboardA.IsMyClipboard = True Then
                CKG.ClipboardA.Clear()
                eve = New CellsEventArgs(CutCopyData.Row1, CutCopyData.Col1, CutCopyData.Row2, CutCopyData.Col2)
                CKG.OnClipboard_Exit(Me, eve)
                CutCopyData.IsCutCopy = CutCopyRect.CutCopy.none
            Else
                CutCopyData.IsCutCopy = CutCopyRect.CutCopy.none
                eve = New CellsEventArgs(CutCopyData.Row1, CutCopyData.Col1, CutCopyData.Row2, CutCopyData.Col2)
                CKG.OnClipboard_Exit(Me, eve)
            End If
        End Sub
        '/*-----------<ExitCutCopyここまで>----------------------------------------------------------*/

        '/*------------------------------------------------------------------------------------------
        '***AdjustSelect(Keys)	SHIFT+カーソルキー[↑]、[↓]、[←]、[→]でフォーカス範囲を変更する***
        '--------------------------------------------------------------------------------------------*/
        Private Sub AdjustSelect(ByVal KeyCode As Keys)
            ' Shift+arrow grows or shrinks the range one line at a time. It works in ByRange,
            ' ByRow and ByCol modes only. The first growth direction is remembered. Pressing the
            ' opposite arrow then shrinks from the far edge until one line remains, and after that
            ' the range grows the other way.
            Dim rowD As Integer
            Dim colD As Integer
            Dim Merge As MergeInfo

            Select Case FocusingA
                Case FocusingMethods.None, FocusingMethods.ByAlone, FocusingMethods.ByRowAlone, FocusingMethods.ByColAlone
                Case Else
                    Dim isCheck As Boolean
                    Dim row, col As Integer

                    Select Case KeyCode
                        Case Keys.Up
                            Select Case AdjustSelectDirNS
                                Case Direction.none, Direction.N
                                    ' UpCell with nextA False finds the nearest visible row above
                                    ' Row1 without checking focusability, and SetFocus does that
                                    ' check. The new row becomes the first corner, so the main
                                    ' cell moves to the new top and showInRect scrolls to it.
                                    row = UpCell(Row1, Col1, Merge, False)
                                    If -1 = row Then Exit Sub
                                    AdjustSelectDirNS = Direction.N
                                    Try
                                        SetFocus(row, Col1, Row2, Col2, True)
                                    Catch ex As Exception
                                    End Try
                                    Exit Sub
                                Case Direction.E, Direction.W
                                    Exit Sub

                                Case Direction.S
                                    ' A range already one row high cannot shrink, so Up switches
                                    ' to growing upward.
                                    If Row1 = Row2 Then
                                        row = UpCell(Row1, Col1, Merge, False)
                                        If -1 = row Then Exit Sub
                                        AdjustSelectDirNS = Direction.N
                                        Try
                                            SetFocus(row, Col1, Row2, Col2, True)
                                        Catch ex As Exception
                                        End Try
                                        Exit Sub
                                    End If
                            End Select

                            ' Shrinks from the bottom. Rows covered by a merge are moved up to the
                            ' merge origin, hidden rows are skipped, and the row above becomes the
                            ' new bottom. For example, rows 3..8 with no merges and row 7 visible
                            ' become rows 3..7, with the main cell still on row 3.
                            rowD = Row2
                            Do
                                If rowD < CKG.DicGrid.FixedRows Then Exit Sub

                                isCheck = False
                                For colD = Col1 To Col2
                                    Merge = CKG.DicMerge.GetValue(rowD, colD)
                                    If 0 < Merge.MergeRow AndAlso Merge.MergeRow <> rowD Then
                                        rowD = Merge.MergeRow
                                        isCheck = True
                                        Exit For
                                    End If
                                Next
                                If isCheck Then Continue Do
                                If CKG.DicVisible.GetValue(rowD - 1, -1, CellKind.Row) = True Then Exit Do
                                rowD = rowD - 1
                            Loop

                            rowD = rowD - 1
                            If rowD < CKG.DicGrid.FixedRows Then Exit Sub
                            Try
                                SetFocus(Row1, Col1, rowD, Col2, True)
                            Catch ex As Exception
                            End Try


                        ' DownCell steps past the height of the merge at the bottom-right corner,
                        ' then takes the next visible row. Row1 stays the first corner, so the
                        ' main cell does not move.
                        Case Keys.Down
                            Select Case AdjustSelectDirNS
                                Case Direction.none, Direction.S
                                    row = DownCell(Row2, Col2, Merge, False)
                                    If -1 = row Then Exit Sub
                                    AdjustSelectDirNS = Direction.S
                                    Try
                                        SetFocus(Row1, Col1, row, Col2, True)
                                    Catch ex As Exception
                                    End Try
                                    Exit Sub
                                Case Direction.N
                                    ' A one-row range cannot shrink, so Down switches to growing
                                    ' downward.
                                    If Row1 = Row2 Then
                                        row = DownCell(Row2, Col2, Merge, False)
                                        If -1 = row Then Exit Sub
                                        AdjustSelectDirNS = Direction.S
                                        Try
                                            SetFocus(Row1, Col1, row, Col2, True)
                                        Catch ex As Exception
                                        End Try
                                        Exit Sub
                                    End If
                                Case Direction.E, Direction.W
                                    Exit Sub
                            End Select

                            ' Shrinks from the top. While any cell of the top row starts or
                            ' continues a merge that reaches further down, rowD jumps past that
                            ' merge. It then moves to the next visible row, which becomes the new
                            ' top and the main row. For example, rows 3..8 with no merges become
                            ' rows 4..8.
                            rowD = Row1
                            Do
                                isCheck = False
                                For colD = Col1 To Col2
                                    Merge = CKG.DicMerge.GetValue(rowD, colD)
                                    If 0 < Merge.MergeDown OrElse (0 < Merge.MergeRow AndAlso Merge.MergeRow + Merge.MergeOrgDown > rowD) Then
                                        isCheck = True
                                        Exit For
                                    End If
                                Next

                                If isCheck = False Then Exit Do
                                If Merge.MergeDown > 0 Then
                                    rowD += Merge.MergeDown
                                ElseIf Merge.MergeRow > 0 Then
                                    rowD = Merge.MergeRow + Merge.MergeOrgDown
                                Else
                                    rowD += 1
                                End If
                                If rowD > CKG.DicGrid.Rows - 1 Then Exit Sub
                            Loop

                            Do
                                rowD += 1
                                If rowD > CKG.DicGrid.Rows - 1 Then Exit Sub
                                If CKG.DicVisible.GetValue(rowD, -1, CellKind.Row) = True Then Exit Do
                            Loop
                            Try
                                SetFocus(rowD, Col1, Row2, Col2, True)
                            Catch ex As Exception
                            End Try

                        ' Grows to the left. The new column becomes part of the first corner, so
                        ' the main cell moves to (Row1, new column).
                        Case Keys.Left
                            Select Case AdjustSelectDirEW
                                Case Direction.none, Direction.W
                                    col = LeftCell(Row1, Col1, Merge, False)

                                    If -1 = col Then Exit Sub
                                    AdjustSelectDirEW = Direction.W
                                    Try
                                        SetFocus(Row1, col, Row2, Col2, True)
                                    Catch ex As Exception
                                    End Try
                                    Exit Sub
                                Case Direction.E
                                    If Col1 = Col2 Then
                                        col = LeftCell(Row1, Col1, Merge, False)

                                        If -1 = col Then Exit Sub
                                        AdjustSelectDirEW = Direction.W
                                        Try
                                            SetFocus(Row1, col, Row2, Col2, True)
                                        Catch ex As Exception
                                        End Try
                                        Exit Sub
                                    End If
                                Case Direction.N, Direction.S
                                    Exit Sub
                            End Select

                            ' Shrinks from the right. Columns covered by a merge are moved to the
                            ' merge origin and hidden columns are skipped, and the column to the
                            ' left becomes the new right edge.
                            colD = Col2
                            Do
                                If colD < CKG.DicGrid.FixedCols Then Exit Sub

                                isCheck = False
                                For rowD = Row1 To Row2
                                    Merge = CKG.DicMerge.GetValue(rowD, colD)
                                    If 0 < Merge.MergeCol AndAlso Merge.MergeCol <> colD Then
                                        colD = Merge.MergeCol
                                        isCheck = True
                                        Exit For
                                    End If
                                Next
                                If isCheck Then Continue Do
                                If CKG.DicVisible.GetValue(-1, colD - 1, CellKind.Column) = True Then Exit Do
                                colD = colD - 1
                            Loop

                            colD = colD - 1
                            If colD < CKG.DicGrid.FixedCols Then Exit Sub
                            Try
                                SetFocus(Row1, Col1, Row2, colD, True)
                            Catch ex As Exception
                            End Try

                        ' Grows to the right from the bottom-right corner, stepping past the width
                        ' of its merge. The main cell stays at the top-left.
                        Case Keys.Right
                            Select Case AdjustSelectDirEW
                                Case Direction.none, Direction.E
                                    col = RightCell(Row2, Col2, Merge, False)

                                    If -1 = col Then Exit Sub

                                    AdjustSelectDirEW = Direction.E
                                    Try
                                        SetFocus(Row1, Col1, Row2, col, True)
                                    Catch ex As Exception
                                    End Try

                                    Exit Sub
                                Case Direction.W
                                    If Col1 = Col2 Then
                                        col = RightCell(Row2, Col2, Merge, False)

                                        If -1 = col Then Exit Sub

                                        AdjustSelectDirEW = Direction.E
                                        Try
                                            SetFocus(Row1, Col1, Row2, col, True)
                                        Catch ex As Exception
                                        End Try
                                        Exit Sub
                                    End If
                                Case Else
                                    Exit Sub
                            End Select

                            ' Shrinks from the left. Merges reaching further right are skipped,
                            ' then the next visible column becomes the new left edge and the main
                            ' column.
                            colD = Col1
                            Do
                                isCheck = False
                                For rowD = Row1 To Row2
                                    Merge = CKG.DicMerge.GetValue(rowD, colD)
                                    If 0 < Merge.MergeRight OrElse (0 < Merge.MergeCol AndAlso Merge.MergeCol + Merge.MergeOrgRight > colD) Then
                                        isCheck = True
                                        Exit For
                                    End If
                                Next

                                If isCheck = False Then Exit Do
                                If Merge.MergeRight > 0 Then
                                    colD += Merge.MergeRight
                                ElseIf Merge.MergeCol > 0 Then
                                    colD = Merge.MergeCol + Merge.MergeOrgRight
                                Else
                                    colD += 1
                                End If

                                If colD > CKG.DicGrid.Cols - 1 Then Exit Sub
                            Loop

                            Do
                                colD += 1

                                If colD > CKG.DicGrid.Cols - 1 Then Exit Sub

                                If CKG.DicVisible.GetValue(-1, colD, CellKind.Column) = True Then Exit Do
                            Loop
                            Try
                                SetFocus(Row1, colD, Row2, Col2, True)
                            Catch ex As Exception
                            End Try
                        Case Else
                            Exit Sub
                    End Select
            End Select
        End Sub
        '/*-----------<AdjustSelectここまで>---------------------------------------------------------*/

        '/*------------------------------------------------------------------------------------------
        '***SelectToEnd(Keys)	CTRL+カーソルキー[↑]、[↓]、[←]、[→]でフォーカス範囲を設定し直す***
        '--------------------------------------------------------------------------------------------*/
        Private Sub SelectToEnd(ByVal KeyCode As Keys)
            ' Ctrl+Shift+arrow rebuilds the range from the main row or column out to the last line
            ' in that direction. It stops before the first line in which a cell over the range's
            ' width is hidden or non-focusable. Lines on the other side of the main cell are
            ' dropped, and CheckCanFocusA is cleared because the scan already checked every cell.
            Dim newRow As Integer
            Dim newCol As Integer
            Dim i, j As Integer
            Dim isCheck As Boolean

            Select Case FocusingA
                Case FocusingMethods.ByRange
                    Select Case KeyCode
                        Case Keys.Up
                            newRow = -1
                            isCheck = False

                            ' Shows the wait cursor when the scan may cover more than 50000 cells:
                            ' the number of rows above the main row times the range width.
                            If (Me.Row - CKG.DicGrid.FixedRows) * (Col2 - Col1 + 1) > 50000 Then
                                TempCursor = CKG.Cursor
                                CKG.Cursor = Cursors.WaitCursor
                                Application.DoEvents()
                            End If
                            ' Scans upward from the row above the main row. newRow ends on the
                            ' last fully passable row. For example, with main row 10, columns 2..3
                            ' and a hidden cell in row 6, rows 9..7 pass, so the range becomes
                            ' rows 7..10 with the main cell still on row 10.
                            For i = Me.Row - 1 To CKG.DicGrid.FixedRows Step -1
                                For j = Col1 To Col2
                                    If CKG.DicVisible.GetValue(i, j, CellKind.Cell) = False OrElse _
                                        CKG.DicCanFocus.GetValue(i, j, CellKind.Cell) = False Then
                                        isCheck = True
                                        Exit For
                                    End If
                                Next
                                If isCheck Then Exit For
                                newRow = i
                            Next
                            CKG.Cursor = TempCursor
                            Application.DoEvents()

                            ' When not even the next row passes, the range is left as it is.
                            If -1 = newRow Then Exit Sub

                            Try
                                CheckCanFocusA = False
                                SetFocus(Me.Row, Col1, newRow, Col2)
                            Catch err As Exception
                            End Try

                        Case Keys.Down
                            newRow = -1
                            isCheck = False

                            If (CKG.DicGrid.Rows - Me.Row) * (Col2 - Col1 + 1) > 50000 Then
                                TempCursor = CKG.Cursor
                                CKG.Cursor = Cursors.WaitCursor
                                Application.DoEvents()
                            End If
                            ' Scans downward from the row below the main row, over the same column
                            ' span, with the same stop rule.
                            For i = Me.Row + 1 To CKG.DicGrid.Rows - 1
                                For j = Col1 To Col2
                                    If CKG.DicVisible.GetValue(i, j, CellKind.Cell) = False OrElse _
                                        CKG.DicCanFocus.GetValue(i, j, CellKind.Cell) = False Then
                                        isCheck = True
                                        Exit For
                                    End If
                                Next
                                If isCheck Then Exit For
                                newRow = i
                            Next
                            CKG.Cursor = TempCursor
                            Application.DoEvents()

                            If -1 = newRow Then Exit Sub

                            Try
                                CheckCanFocusA = False
                                SetFocus(Me.Row, Col1, newRow, Col2)
                            Catch err As Exception
                            End Try

                        ' Scans left from the column before the main column over Row1..Row2. The
                        ' range becomes the main column out to the last fully passable column.
                        Case Keys.Left
                            newCol = -1
                            isCheck = False

                            If (Me.Col - CKG.DicGrid.FixedCols) * (Row2 - Row1 + 1) > 50000 Then
                                TempCursor = CKG.Cursor
                                CKG.Cursor = Cursors.WaitCursor
                                Application.DoEvents()
                            End If
                            For j = Me.Col - 1 To CKG.DicGrid.FixedCols Step -1
                                For i = Row1 To Row2
                                    If CKG.DicVisible.GetValue(i, j, CellKind.Cell) = False OrElse _
                                        CKG.DicCanFocus.GetValue(i, j, CellKind.Cell) = False Then
                                        isCheck = True
                                        Exit For
                                    End If
                                Next
                                If isCheck Then Exit For
                                newCol = j
                            Next
                            CKG.Cursor = TempCursor
                            Application.DoEvents()

                            If -1 = newCol Then Exit Sub
                            Try
                                CheckCanFocusA = False
                                SetFocus(Row1, Me.Col, Row2, newCol)
                            Catch err As Exception
                            End Try
                        ' Scans right from the column after the main column, with the same stop
                        ' rule.
                        Case Keys.Right
                            newCol = -1
                            isCheck = False

                            If (CKG.DicGrid.Cols - Me.Col) * (Row2 - Row1 + 1) > 50000 Then
                                TempCursor = CKG.Cursor
                                CKG.Cursor = Cursors.WaitCursor
                                Application.DoEvents()
                            End If
                            For j = Me.Col + 1 To CKG.DicGrid.Cols - 1
                                For i = Row1 To Row2
                                    If CKG.DicVisible.GetValue(i, j, CellKind.Cell) = False OrElse _
                                        CKG.DicCanFocus.GetValue(i, j, CellKind.Cell) = False Then
                                        isCheck = True
                                        Exit For
                                    End If
                                Next
                                If isCheck Then Exit For
                                newCol = j
                            Next
                            CKG.Cursor = TempCursor
                            Application.DoEvents()

                            If -1 = newCol Then Exit Sub

                            Try
                                CheckCanFocusA = False
                                SetFocus(Row1, Me.Col, Row2, newCol)
                            Catch err As Exception
                            End Try
                    End Select
                ' In ByRow mode only Up and Down act, checking the row-level visible and focus
                ' flags instead of each cell.
                Case FocusingMethods.ByRow
                    Select Case KeyCode
                        Case Keys.Up
                            newRow = -1
                            If (Me.Row - CKG.DicGrid.FixedRows) > 50000 Then
                                TempCursor = CKG.Cursor
                                CKG.Cursor = Cursors.WaitCursor
                                Application.DoEvents()
                            End If
                            For i = Me.Row - 1 To CKG.DicGrid.FixedRows Step -1
                                If CKG.DicVisible.GetValue(i, -1, CellKind.Row) = False Then Exit For
                                If CKG.DicCanFocus.GetValue(i, -1, CellKind.Row) = False Then Exit For
                                newRow = i
                            Next

                            CKG.Cursor = TempCursor
                            Application.DoEvents()
                            If -1 = newRow Then Exit Sub

                            Try
                                CheckCanFocusA = False
                                SetFocus(Me.Row, Col1, newRow, Col2)
                            Catch err As Exception
                            End Try


                        Case Keys.Down
                            newRow = -1
                            If (CKG.DicGrid.Rows - Me.Row) > 50000 Then
                                TempCursor = CKG.Cursor
                                CKG.Cursor = Cursors.WaitCursor
                                Application.DoEvents()
                            End If
                            For i = Me.Row + 1 To CKG.DicGrid.Rows - 1
                                If CKG.DicVisible.GetValue(i, -1, CellKind.Row) = False Then Exit For
                                If CKG.DicCanFocus.GetValue(i, -1, CellKind.Row) = False Then Exit For
                                newRow = i
                            Next
                            CKG.Cursor = TempCursor
                            Application.DoEvents()

                            If -1 = newRow Then Exit Sub

                            Try
                                CheckCanFocusA = False
                                SetFocus(Me.Row, Col1, newRow, Col2)
                            Catch err As Exception
                            End Try

                        Case Keys.Right
                    End Select
                ' In ByCol mode only Left and Right act, checking the column-level flags.
                Case FocusingMethods.ByCol
                    Select Case KeyCode
                        Case Keys.Left
                            newCol = -1
                            If (Me.Col - CKG.DicGrid.FixedCols) > 50000 Then
                                TempCursor = CKG.Cursor
                                CKG.Cursor = Cursors.WaitCursor
                                Application.DoEvents()
                            End If
                            For j = Me.Col - 1 To CKG.DicGrid.FixedCols Step -1
                                If CKG.DicVisible.GetValue(-1, j, CellKind.Column) = False Then Exit For
                                If CKG.DicCanFocus.GetValue(-1, j, CellKind.Column) = False Then Exit For
                                newCol = j
                            Next

                            CKG.Cursor = TempCursor
                            Application.DoEvents()
                            If -1 = newCol Then Exit Sub

                            Try
                                CheckCanFocusA = False
                                SetFocus(Row1, Me.Col, Row2, newCol)
                            Catch err As Exception
                            End Try
                        Case Keys.Right
                            newCol = -1
                            If (CKG.DicGrid.Cols - Me.Col) > 50000 Then
                                TempCursor = CKG.Cursor
                                CKG.Cursor = Cursors.WaitCursor
                                Application.DoEvents()
                            End If
                            For j = Me.Col + 1 To CKG.DicGrid.Cols - 1
                                If CKG.DicVisible.GetValue(-1, j, CellKind.Column) = False Then Exit For
                                If CKG.DicCanFocus.GetValue(-1, j, CellKind.Column) = False Then Exit For
                                newCol = j
                            Next
                            CKG.Cursor = TempCursor
                            Application.DoEvents()
                            If -1 = newCol Then Exit Sub
                            Try
                                CheckCanFocusA = False
                                SetFocus(Row1, Me.Col, Row2, newCol)
                            Catch err As Exception
                            End Try
                    End Select
                ' Single-cell and single-line modes have no range to extend.
                Case FocusingMethods.None
                Case FocusingMethods.ByAlone
                Case FocusingMethods.ByRowAlone
                Case FocusingMethods.ByColAlone
            End Select
        End Sub
        '/*-----------<SelectToEndここまで>----------------------------------------------------------*/


        '/*------------------------------------------------------------------------------------------
        '***MoveEnd(Keys)	CTRL+カーソルキー[↑]、[↓]、[←]、[→]でフォーカス移動する***
        '--------------------------------------------------------------------------------------------*/
        Private Sub MoveEnd(ByVal KeyCode As Keys)
            ' Ctrl+arrow, Home, End and the wrap options of MoveCell jump to the first or last
            ' visible, focusable line in a direction. Cell modes stay in the main row or column,
            ' while line modes move the whole line. showInRect scrolls the target into view, and a
            ' refused target is ignored.
            Dim newRow As Integer
            Dim newCol As Integer

            Select Case FocusingA
                Case FocusingMethods.ByAlone, FocusingMethods.ByRange
                    Select Case KeyCode
                        Case Keys.Up
                            ' TopEndCell checks each cell in the main column from the first
                            ' scrollable row down, so rows that are visible but not focusable in
                            ' that column are skipped.
                            newRow = TopEndCell(Col)
                            If -1 = newRow Then Exit Sub
                            Try
                                SetFocus(newRow, Col, True)
                            Catch err1 As Exception
                            End Try
                        Case Keys.Down
                            newRow = BottomEndCell(Col)
                            If -1 = newRow Then Exit Sub
                            Try
                                SetFocus(newRow, Col, True)
                            Catch err2 As Exception
                            End Try
                        Case Keys.Left
                            ' Home and End come here through KeyDown as Left and Right, so they
                            ' move within the main row.
                            newCol = LeftEndCell(Row)
                            If -1 = newCol Then Exit Sub
                            Try
                                SetFocus(Row, newCol, True)
                            Catch err3 As Exception
                            End Try
                        Case Keys.Right
                            newCol = RightEndCell(Row)
                            If -1 = newCol Then Exit Sub
                            Try
                                SetFocus(Row, newCol, True)
                            Catch err4 As Exception
                            End Try
                    End Select
                Case FocusingMethods.ByRow, FocusingMethods.ByRowAlone
                    Select Case KeyCode
                        Case Keys.Up
                            ' Row modes take the first row whose row-level flags allow focus, and
                            ' stretch it to the visible column span.
                            newRow = TopEndRow()
                            If -1 = newRow Then Exit Sub
                            Try
                                SetFocus(newRow, LeftEndVisibleCol(), newRow, RightEndVisibleCol(), True)
                            Catch err1 As Exception
                            End Try
                        Case Keys.Down
                            newRow = BottomEndRow()
                            If -1 = newRow Then Exit Sub
                            Try
                                SetFocus(newRow, LeftEndVisibleCol(), newRow, RightEndVisibleCol(), True)
                            Catch err2 As Exception
                            End Try
                        Case Keys.Left
                        Case Keys.Right
                    End Select
                Case FocusingMethods.ByCol, FocusingMethods.ByColAlone
                    Select Case KeyCode
                        Case Keys.Up
                        Case Keys.Down
                        Case Keys.Left
                            ' Column modes take the first column whose column-level flags allow
                            ' focus, and stretch it to the visible row span.
                            newCol = LeftEndCol()
                            If -1 = newCol Then Exit Sub
                            Try
                                SetFocus(TopEndVisibleRow(), newCol, BottomEndVisibleRow(), newCol, True)
                            Catch err As Exception
                            End Try
                        Case Keys.Right
                            newCol = RightEndCol()
                            If -1 = newCol Then Exit Sub
                            Try
                                SetFocus(TopEndVisibleRow(), newCol, BottomEndVisibleRow(), newCol, True)
                            Catch err As Exception
                            End Try
                    End Select
            End Select
        End Sub
        '/*-----------<MoveEndここまで>--------------------------------------------------------------*/

        '/*------------------------------------------------------------------------------------------
        '***MoveCell(Keys)	カーソルキー[↑]、[↓]、[←]、[→]でフォーカス移動する***
        '--------------------------------------------------------------------------------------------*/
        Private Sub MoveCell(ByVal KeyCode As Keys)
            ' Arrow keys move a single-cell focus in cell modes, or a whole row or column in line
            ' modes. Merges are taken into account through the merge info of the cell being left.
            Dim newRow As Integer
            Dim newCol As Integer
            Dim Merge As MergeInfo

            ' When the focus is not on screen, the arrow only scrolls the view by one row or
            ' column, so the focus itself stays where it is.
            If Not IsFocusVisible Then
                Select Case KeyCode
                    Case Keys.Up
                        CKG.DicGrid.TopRow -= 1
                    Case Keys.Down
                        CKG.DicGrid.TopRow += 1
                    Case Keys.Right
                        CKG.DicGrid.LeftCol += 1
                    Case Keys.Left
                        CKG.DicGrid.LeftCol -= 1
                End Select
                CKG_Drawing.Draw()
                Exit Sub
            End If
            Select Case FocusingA
                Case FocusingMethods.ByAlone, FocusingMethods.ByRange
                    Select Case KeyCode
                        Case Keys.Up
                            ' UpCell returns the nearest visible row above whose cell in this
                            ' column may take focus. It also returns the merge info of the cell
                            ' being left, and the branch below uses that info.
                            newRow = UpCell(Row, Col, Merge, True)
                            newCol = Col
                            If -1 = newRow Then Exit Sub
                            Try
                                ' When the cell being left is a merge that spans several rows, and
                                ' the column focused before entering it lies within its width, the
                                ' move returns to that column. Otherwise a wide merge moves to its
                                ' first visible column.
                                If (0 < Merge.MergeDown) AndAlso _
                                    (LastMainColIndexA >= newCol) AndAlso _
                                    (LastMainColIndexA <= newCol + Merge.MergeRight) Then
                                    SetFocus(newRow, LastMainColIndexA, True)
                                Else
                                    If 0 < Merge.MergeRight Then
                                        For i As Integer = newCol To newCol + Merge.MergeRight
                                            If CKG.DicVisible.GetValue(-1, i, CellKind.Column) Then
                                                newCol = i
                                                Exit For
                                            End If
                                        Next
                                    End If
                                    SetFocus(newRow, newCol, True)
                                End If
                            Catch err1 As Exception
                            End Try


                        Case Keys.Down
                            ' DownCell starts below the merge height of the cell being left. For
                            ' example, coming from (5,3) into a merge at (6,2) that spans rows
                            ' 6..7 and columns 2..4, the main cell becomes (6,2) and
                            ' LastMainColIndexA becomes 3. The next Down goes to row 8 and back to
                            ' column 3.
                            newRow = DownCell(Row, Col, Merge, True)
                            newCol = Col
                            ' No row below: DownCr wraps to the top of the same column. DownCrLf
                            ' first moves one column right, then goes to the top. Any other
                            ' setting stops here.
                            If -1 = newRow Then
                                Select Case MovingDirectionOfFocus
                                    Case MovingDirectionFocus.DownCr
                                        MoveEnd(Keys.Up)
                                        Exit Sub
                                    Case MovingDirectionFocus.DownCrLf
                                        ' At the last focusable row and column there is nowhere to
                                        ' wrap to, so the focus stays.
                                        If Row = BottomEndRow() AndAlso Col = RightEndCol() Then Exit Sub
                                        CKG_Drawing.NeverDraw = True
                                        MoveCell(Keys.Right)
                                        CKG_Drawing.NeverDraw = False
                                        MoveEnd(Keys.Up)
                                        Exit Sub
                                    Case Else
                                        Exit Sub
                                End Select
                            End If

                            Try
                                If (0 < Merge.MergeDown) AndAlso _
                                    (LastMainColIndexA >= newCol) AndAlso _
                                    (LastMainColIndexA <= newCol + Merge.MergeRight) Then
                                    SetFocus(newRow, LastMainColIndexA, True)
                                Else
                                    If 0 < Merge.MergeRight Then
                                        For i As Integer = newCol To newCol + Merge.MergeRight
                                            If CKG.DicVisible.GetValue(-1, i, CellKind.Column) Then
                                                newCol = i
                                                Exit For
                                            End If
                                        Next
                                    End If
                                    SetFocus(newRow, newCol, True)
                                End If
                            Catch err As Exception
                            End Try
                        Case Keys.Left
                            newRow = Row
                            ' LeftCell looks for the nearest visible column on the left whose cell
                            ' in this row may take focus.
                            newCol = LeftCell(Row, Col, Merge, True)
                            If -1 = newCol Then Exit Sub

                            Try
                                ' Row counterpart of the merge rule for Up and Down: leaving a
                                ' wide merge returns to the row focused before it, when that row
                                ' lies within the merge's height.
                                If (0 < Merge.MergeRight) AndAlso _
                                    (LastMainRowIndexA >= newRow) AndAlso _
                                    (LastMainRowIndexA <= newRow + Merge.MergeDown) Then
                                    SetFocus(LastMainRowIndexA, newCol, True)
                                Else
                                    If 0 < Merge.MergeDown Then
                                        For i As Integer = newRow To newRow + Merge.MergeDown
                                            If CKG.DicVisible.GetValue(i, -1, CellKind.Row) Then
                                                newRow = i
                                                Exit For
                                            End If
                                        Next
                                    End If
                                    SetFocus(newRow, newCol, True)
                                End If
                            Catch err2 As Exception
                            End Try


                        Case Keys.Right
                            newRow = Row
                            ' RightCell starts past the width of the merge being left.
                            newCol = RightCell(Row, Col, Merge, True)
                            ' No column to the right: RightCr wraps to the row start and RightCrLf
                            ' goes one row down first. At the last row and column RightCrLf stops.
                            If -1 = newCol Then
                                Select Case MovingDirectionOfFocus
                                    Case MovingDirectionFocus.RightCr
                                        MoveEnd(Keys.Left)
                                        Exit Sub
                                    Case MovingDirectionFocus.RightCrLf
                                        If Row = BottomEndRow() AndAlso Col = RightEndCol() Then Exit Sub
                                        CKG_Drawing.NeverDraw = True
                                        MoveCell(Keys.Down)
                                        CKG_Drawing.NeverDraw = False
                                        MoveEnd(Keys.Left)
                                        Exit Sub
                                    Case Else
                                        Exit Sub
                                End Select
                            End If

                            Try
                                If (0 < Merge.MergeRight) AndAlso _
                                     (LastMainRowIndexA >= newRow) AndAlso _
                                     (LastMainRowIndexA <= newRow + Merge.MergeDown) Then
                                    SetFocus(LastMainRowIndexA, newCol, True)
                                Else
                                    If 0 < Merge.MergeDown Then
                                        For i As Integer = newRow To newRow + Merge.MergeDown
                                            If CKG.DicVisible.GetValue(i, -1, CellKind.Row) Then
                                                newRow = i
                                                Exit For
                                            End If
                                        Next
                                    End If
                                    SetFocus(newRow, newCol, True)
                                End If
                            Catch err3 As Exception
                            End Try
                    End Select


                Case FocusingMethods.ByRow, FocusingMethods.ByRowAlone
                    Select Case KeyCode
                        Case Keys.Up
                            ' Row modes move to the nearest visible, focusable row and select it
                            ' across the visible columns.
                            newRow = UpNextRow(Row)
                            If -1 = newRow Then Exit Sub
                            Try
                                SetFocus(newRow, LeftEndVisibleCol(), newRow, RightEndVisibleCol(), True)
                            Catch err1 As Exception
                            End Try
                        Case Keys.Down
                            newRow = DownNextRow(Row)
                            If -1 = newRow Then Exit Sub
                            Try
                                SetFocus(newRow, LeftEndVisibleCol(), newRow, RightEndVisibleCol(), True)
                            Catch err2 As Exception
                            End Try
                        Case Keys.Left
                        Case Keys.Right
                    End Select
                Case FocusingMethods.ByCol, FocusingMethods.ByColAlone
                    Select Case KeyCode
                        Case Keys.Up
                        Case Keys.Down
                        Case Keys.Left
                            ' Column modes move to the nearest visible, focusable column and
                            ' select it across the visible rows.
                            newCol = LeftNextCol(Col)
                            If -1 = newCol Then Exit Sub
                            Try
                                SetFocus(TopEndVisibleRow(), newCol, BottomEndVisibleRow(), newCol, True)
                            Catch err3 As Exception
                            End Try
                        Case Keys.Right
                            newCol = RightNextCol(Col)
                            If -1 = newCol Then Exit Sub
                            Try
                                SetFocus(TopEndVisibleRow(), newCol, BottomEndVisibleRow(), newCol, True)
                            Catch err4 As Exception
                            End Try
                    End Select
            End Select
        End Sub
        '/*-----------<MoveCellここまで>-------------------------------------------------------------*/

        '/*------------------------------------------------------------------------------------------
        '***TopEndVisibleRow	行を可視状態の最上部に行く処理***
        '--------------------------------------------------------------------------------------------*/
        Friend Function TopEndVisibleRow() As Integer
            ' The first visible row below the fixed rows, or -1 when none is visible.
            Dim Ret As Boolean = False
            Dim i, r As Integer

            r = CKG.DicGrid.FixedRows
            For i = CKG.DicGrid.FixedRows To CKG.DicGrid.Rows - 1
                If CKG.DicVisible.GetValue(i, -1, CellKind.Row) Then
                    r = i
                    Ret = True
                    Exit For
                End If
            Next
            If Ret Then Return r
            Return -1
        End Function
        '/*-----------<TopEndVisibleRowここまで>-----------------------------------------------------*/

        '/*------------------------------------------------------------------------------------------
        '***BottomEndVisibleRow	行を可視状態の最下部に行く処理***
        '--------------------------------------------------------------------------------------------*/
        Friend Function BottomEndVisibleRow() As Integer
            ' The last visible scrollable row, or -1 when none is visible.
            Dim Ret As Boolean = False
            Dim i, r As Integer

            Ret = False
            r = CKG.DicGrid.Rows - 1
            For i = CKG.DicGrid.Rows - 1 To CKG.DicGrid.FixedRows Step -1
                If CKG.DicVisible.GetValue(i, -1, CellKind.Row) Then
                    r = i
                    Ret = True
                    Exit For
                End If
            Next
            If Ret Then Return r
            Return -1
        End Function
        '/*-----------<BottomEndVisibleRowここまで>--------------------------------------------------*/

        '/*------------------------------------------------------------------------------------------
        '***RightEndVisibleCol	列を可視状態の最右部に行く処理***
        '--------------------------------------------------------------------------------------------*/
        Friend Function RightEndVisibleCol() As Integer
            ' The last visible scrollable column, or -1 when none is visible.
            Dim Ret As Boolean = False
            Dim i, c As Integer

            c = CKG.DicGrid.Cols - 1
            For i = CKG.DicGrid.Cols - 1 To CKG.DicGrid.FixedCols Step -1
                If CKG.DicVisible.GetValue(-1, i, CellKind.Column) Then
                    c = i
                    Ret = True
                    Exit For
                End If
            Next
            If Ret Then Return c
            Return -1
        End Function
        '/*-----------<RightEndVisibleColここまで>---------------------------------------------------*/

        '/*------------------------------------------------------------------------------------------
        '***LeftEndVisibleCol	列を可視状態の最左部に行く処理***
        '--------------------------------------------------------------------------------------------*/
        Friend Function LeftEndVisibleCol() As Integer
            ' The first visible scrollable column, or -1 when none is visible.
            Dim Ret As Boolean = False
            Dim i, c As Integer

            c = CKG.DicGrid.FixedCols
            For i = CKG.DicGrid.FixedCols To CKG.DicGrid.Cols - 1
                If CKG.DicVisible.GetValue(-1, i, CellKind.Column) Then
                    c = i
                    Ret = True
                    Exit For
                End If
            Next
            If Ret Then Return c
            Return -1
        End Function
        '/*-----------<LeftEndVisibleColここまで>----------------------------------------------------*/

        '/*------------------------------------------------------------------------------------------
        '***TopEndRow	行を可視状態の最上部に行く処理***
        '--------------------------------------------------------------------------------------------*/
        Friend Function TopEndRow() As Integer
            ' Like TopEndVisibleRow, but the row must also allow focus at row level. This is used
            ' for row-mode jumps and as the last-row test of the wrap.
            Dim Ret As Boolean = False
            Dim i, r As Integer

            r = CKG.DicGrid.FixedRows
            For i = CKG.DicGrid.FixedRows To CKG.DicGrid.Rows - 1
                If CKG.DicVisible.GetValue(i, -1, CellKind.Row) AndAlso _
                        CKG.DicCanFocus.GetValue(i, -1, CellKind.Row) Then
                    r = i
                    Ret = True
                    Exit For
                End If
            Next
            If Ret Then Return r
            Return -1
        End Function
        '/*-----------<TopEndRowここまで>------------------------------------------------------------*/

        '/*------------------------------------------------------------------------------------------
        '***BottomEndRow	行を可視状態の最下部に行く処理***
        '--------------------------------------------------------------------------------------------*/
        Friend Function BottomEndRow() As Integer
            ' The last row that is both visible and focusable at row level, or -1 when there is
            ' none.
            Dim Ret As Boolean = False
            Dim i, r As Integer

            Ret = False
            r = CKG.DicGrid.Rows - 1
            For i = CKG.DicGrid.Rows - 1 To CKG.DicGrid.FixedRows Step -1
                If CKG.DicVisible.GetValue(i, -1, CellKind.Row) AndAlso _
                        CKG.DicCanFocus.GetValue(i, -1, CellKind.Row) Then
                    r = i
                    Ret = True
                    Exit For
                End If
            Next
            If Ret Then Return r
            Return -1
        End Function
        '/*-----------<BottomEndRowここまで>---------------------------------------------------------*/

        '/*------------------------------------------------------------------------------------------
        '***RightEndCol	列を可視状態の最右部に行く処理***
        '--------------------------------------------------------------------------------------------*/
        Friend Function RightEndCol() As Integer
            ' The last column that is both visible and focusable at column level, or -1 when there
            ' is none. MoveCell's wrap compares the main column with it.
            Dim Ret As Boolean = False
            Dim i, c As Integer

            c = CKG.DicGrid.Cols - 1
            For i = CKG.DicGrid.Cols - 1 To CKG.DicGrid.FixedCols Step -1
                If CKG.DicVisible.GetValue(-1, i, CellKind.Column) AndAlso _
                        CKG.DicCanFocus.GetValue(-1, i, CellKind.Column) Then
                    c = i
                    Ret = True
                    Exit For
                End If
            Next
            If Ret Then Return c
            Return -1
        End Function
        '/*-----------<RightEndColここまで>----------------------------------------------------------*/

        '/*------------------------------------------------------------------------------------------
        '***LeftEndCol	列を可視状態の最左部に行く処理***
        '--------------------------------------------------------------------------------------------*/
        Friend Function LeftEndCol() As Integer
            ' The first column that is both visible and focusable at column level, or -1 when
            ' there is none.
            Dim Ret As Boolean = False
            Dim i, c As Integer

            c = CKG.DicGrid.FixedCols
            For i = CKG.DicGrid.FixedCols To CKG.DicGrid.Cols - 1
                If CKG.DicVisible.GetValue(-1, i, CellKind.Column) AndAlso _
                        CKG.DicCanFocus.GetValue(-1, i, CellKind.Column) Then
                    c = i
                    Ret = True
                    Exit For
                End If
            Next
            If Ret Then Return c
            Return -1
        End Function
        '/*-----------<LeftEndColここまで>-----------------------------------------------------------*/

        '/*------------------------------------------------------------------------------------------
        '***UpNextRow(Integer)	上の行の可視行を返す***
        '--------------------------------------------------------------------------------------------*/
        Friend Function UpNextRow(ByVal Row As Integer) As Integer
            ' Nearest row above the given one that is visible and focusable at row level, or -1 at
            ' the top of the scrollable rows.
            Dim Ret As Boolean = False
            Dim i, r As Integer

            r = Row - 1
            For i = Row - 1 To CKG.DicGrid.FixedRows Step -1
                If CKG.DicVisible.GetValue(i, -1, CellKind.Row) AndAlso _
                        CKG.DicCanFocus.GetValue(i, -1, CellKind.Row) Then
                    r = i
                    Ret = True
                    Exit For
                End If
            Next
            If Ret Then Return r
            Return -1
        End Function
        '/*-----------<UpNextRowここまで>------------------------------------------------------------*/

        '/*------------------------------------------------------------------------------------------
        '***DownNextRow(Integer)	下の行の可視行を返す***
        '--------------------------------------------------------------------------------------------*/
        Friend Function DownNextRow(ByVal Row As Integer) As Integer
            ' Nearest row below the given one that is visible and focusable at row level, or -1
            ' past the last row.
            Dim Ret As Boolean = False
            Dim i, r As Integer

            r = Row + 1
            For i = Row + 1 To CKG.DicGrid.Rows - 1
                If CKG.DicVisible.GetValue(i, -1, CellKind.Row) AndAlso _
                        CKG.DicCanFocus.GetValue(i, -1, CellKind.Row) Then

                    r = i
                    Ret = True
                    Exit For
                End If
            Next

            If Ret Then Return r
            Return -1
        End Function
        '/*-----------<DownNextRowここまで>----------------------------------------------------------*/

        '/*------------------------------------------------------------------------------------------
        '***RightNextCol(Integer)	右の列を返す***
        '--------------------------------------------------------------------------------------------*/
        Friend Function RightNextCol(ByVal Col As Integer) As Integer
            ' Nearest column to the right that is visible and focusable at column level, or -1
            ' past the last column.
            Dim Ret As Boolean = False
            Dim j, c As Integer

            c = Col + 1
            For j = Col + 1 To CKG.DicGrid.Cols - 1
                If CKG.DicVisible.GetValue(-1, j, CellKind.Column) AndAlso _
                        CKG.DicCanFocus.GetValue(-1, j, CellKind.Column) Then

                    c = j
                    Ret = True
                    Exit For
                End If
            Next
            If Ret Then Return c
            Return -1
        End Function
        '/*-----------<RightNextColここまで>---------------------------------------------------------*/

        '/*------------------------------------------------------------------------------------------
        '***LeftNextCol(Integer)	左の列を返す***
        '--------------------------------------------------------------------------------------------*/
        Friend Function LeftNextCol(ByVal Col As Integer) As Integer
            Dim Ret As Boolean = False
            Dim j, c As Integer

            ' Focus is checked on the whole column, as in RightNextCol.
            c = Col - 1
            For j = Col - 1 To CKG.DicGrid.FixedCols Step -1
                If CKG.DicVisible.GetValue(-1, j, CellKind.Column) AndAlso _
                        CKG.DicCanFocus.GetValue(-1, j, CellKind.Column) Then

                    c = j
                    Ret = True
                    Exit For
                End If
            Next
            If Ret Then Return c
            Return -1
        End Function
        '/*-----------<LeftNextColここまで>----------------------------------------------------------*/

        '/*------------------------------------------------------------------------------------------
        '***TopEndCell(Integer)	セル単位で指定列の一番上の行を返す***
        '--------------------------------------------------------------------------------------------*/
        Friend Function TopEndCell(ByVal col As Integer) As Integer
            ' The first row in which the cell of the given column is both visible and focusable,
            ' checked cell by cell, or -1 when there is none.
            Dim Ret As Boolean = False
            Dim i, r As Integer

            r = CKG.DicGrid.FixedRows
            For i = CKG.DicGrid.FixedRows To CKG.DicGrid.Rows - 1
                If CKG.DicVisible.GetValue(i, col, CellKind.Cell) AndAlso _
                        CKG.DicCanFocus.GetValue(i, col, CellKind.Cell) Then

                    r = i
                    Ret = True
                    Exit For
                End If
            Next
            If Ret Then Return r
            Return -1
        End Function
        '/*-----------<TopEndCellここまで>-----------------------------------------------------------*/

        '/*------------------------------------------------------------------------------------------
        '***BottomEndCell(Integer)	セル単位で指定列の一番下の行を返す***
        '--------------------------------------------------------------------------------------------*/
        Friend Function BottomEndCell(ByVal col As Integer) As Integer
            ' The last row in which the cell of the given column is visible and focusable, or -1
            ' when there is none.
            Dim Ret As Boolean = False
            Dim i, r As Integer

            Ret = False
            r = CKG.DicGrid.Rows - 1
            For i = CKG.DicGrid.Rows - 1 To CKG.DicGrid.FixedRows Step -1
                If CKG.DicVisible.GetValue(i, col, CellKind.Cell) AndAlso _
                        CKG.DicCanFocus.GetValue(i, col, CellKind.Cell) Then

                    r = i
                    Ret = True
                    Exit For
                End If
            Next
            If Ret Then Return r
            Return -1
        End Function
        '/*-----------<BottomEndCellここまで>--------------------------------------------------------*/

        '/*------------------------------------------------------------------------------------------
        '***RightEndCell(Integer)	セル単位で指定行の一番右の列を返す***
        '--------------------------------------------------------------------------------------------*/
        Friend Function RightEndCell(ByVal row As Integer) As Integer
            ' The last column in which the cell of the given row is visible and focusable, or -1
            ' when there is none.
            Dim Ret As Boolean = False
            Dim i, r As Integer

            r = CKG.DicGrid.Cols - 1
            For i = CKG.DicGrid.Cols - 1 To CKG.DicGrid.FixedCols Step -1
                If CKG.DicVisible.GetValue(row, i, CellKind.Cell) AndAlso _
                        CKG.DicCanFocus.GetValue(row, i, CellKind.Cell) Then

                    r = i
                    Ret = True
                    Exit For
                End If
            Next

            If Ret Then Return r
            Return -1
        End Function
        '/*-----------<RightEndCellここまで>---------------------------------------------------------*/

        '/*------------------------------------------------------------------------------------------
        '***LeftEndCell(Integer)	セル単位で指定行の一番左の列を返す***
        '--------------------------------------------------------------------------------------------*/
        Friend Function LeftEndCell(ByVal row As Integer) As Integer
            ' The first column in which the cell of the given row is visible and focusable, or -1
            ' when there is none.
            Dim Ret As Boolean = False
            Dim i, r As Integer

            r = CKG.DicGrid.FixedCols
            For i = CKG.DicGrid.FixedCols To CKG.DicGrid.Cols - 1
                If CKG.DicVisible.GetValue(row, i, CellKind.Cell) AndAlso _
                        CKG.DicCanFocus.GetValue(row, i, CellKind.Cell) Then
                    r = i
                    Ret = True
                    Exit For
                End If
            Next
            If Ret Then Return r
            Return -1
        End Function
        '/*-----------<LeftEndCellここまで>----------------------------------------------------------*/

        '/*------------------------------------------------------------------------------------------
        '***UpCell(Integer, Integer, ByRef MergeInfo)	指定行、指定列から縦方向に行の可視行と移動可能なセルを返す***
        '--------------------------------------------------------------------------------------------*/
        Friend Function UpCell(ByVal Row As Integer, ByVal Col As Integer, ByRef ReturnMerge As MergeInfo, ByVal nextA As Boolean) As Integer
            ' Searches upward from the row just above the given one. It does not skip merges,
            ' since the row above a merge origin lies outside that merge. With nextA False only
            ' row visibility counts, as AdjustSelect wants, because SetFocus checks focusability
            ' itself.
            Dim Ret As Boolean = False
            Dim i, r As Integer

            ReturnMerge = CKG.DicMerge.GetValue(Row, Col)

            r = Row - 1
            For i = Row - 1 To CKG.DicGrid.FixedRows Step -1
                If CKG.DicVisible.GetValue(i, -1, CellKind.Row) Then
                    If Not nextA OrElse CKG.DicCanFocus.GetValue(i, Col, CellKind.Cell) Then

                        r = i
                        Ret = True

                        Exit For
                    End If
                End If
            Next
            If Ret Then Return r
            Return -1
        End Function
        '/*-----------<UpCellここまで>---------------------------------------------------------------*/

        '/*------------------------------------------------------------------------------------------
        '***DownCell(Integer, Integer, ByRef MergeInfo, ByVal nextA As Boolean)	指定行、指定列から縦方向に行の可視行と移動可能なセルを返す***
        '--------------------------------------------------------------------------------------------*/
        Friend Function DownCell(ByVal Row As Integer, ByVal Col As Integer, ByRef ReturnMerge As MergeInfo, ByVal nextA As Boolean) As Integer
            ' Starts below the merge of the given cell. For example, a cell at row 4 with
            ' MergeDown 2 starts the search at row 7. With nextA True the target cell in the same
            ' column must also allow focus.
            Dim Ret As Boolean = False
            Dim i, r As Integer

            ReturnMerge = CKG.DicMerge.GetValue(Row, Col)

            If 0 < ReturnMerge.MergeDown Then
                r = Row + ReturnMerge.MergeDown + 1
            Else
                r = Row + 1
            End If
            For i = r To CKG.DicGrid.Rows - 1
                If CKG.DicVisible.GetValue(i, -1, CellKind.Row) Then
                    If Not nextA OrElse (CKG.DicCanFocus.GetValue(i, Col, CellKind.Cell)) Then
                        r = i
                        Ret = True

                        Exit For
                    End If
                End If
            Next
            If Ret Then Return r
            Return -1
        End Function
        '/*-----------<DownCellここまで>-------------------------------------------------------------*/

        '/*------------------------------------------------------------------------------------------
        '***RightCell(Integer, Integer, ByRef MergeInfo)	指定行、指定列から縦方向に行の可視行と移動可能なセルを返す***
        '--------------------------------------------------------------------------------------------*/
        Friend Function RightCell(ByVal Row As Integer, ByVal Col As Integer, ByRef ReturnMerge As MergeInfo, ByVal nextA As Boolean) As Integer
            ' Starts right of the merge of the given cell. Visibility is checked per column, and
            ' focus per cell of the given row when nextA is True.
            Dim Ret As Boolean = False
            Dim j, c As Integer

            ReturnMerge = CKG.DicMerge.GetValue(Row, Col)

            If 0 < ReturnMerge.MergeRight Then
                c = Col + ReturnMerge.MergeRight + 1
            Else
                c = Col + 1
            End If
            For j = c To CKG.DicGrid.Cols - 1
                If CKG.DicVisible.GetValue(-1, j, CellKind.Column) Then
                    If Not nextA OrElse CKG.DicCanFocus.GetValue(Row, j, CellKind.Cell) Then
                        c = j
                        Ret = True
                        Exit For
                    End If
                End If
            Next
            If Ret Then Return c
            Return -1
        End Function
        '/*-----------<RightCellここまで>------------------------------------------------------------*/


        '/*------------------------------------------------------------------------------------------
        '***LeftCell(Integer, Integer, ByRef MergeInfo)	指定行、指定列から縦方向に行の可視行と移動可能なセルを返す***
        '--------------------------------------------------------------------------------------------*/
        Friend Function LeftCell(ByVal Row As Integer, ByVal Col As Integer, ByRef ReturnMerge As MergeInfo, ByVal nextA As Boolean) As Integer
            ' Searches left from the column just before the given one. Visibility is checked per
            ' column, and focus per cell of the given row when nextA is True.
            Dim Ret As Boolean = False
            Dim j, c As Integer

            ReturnMerge = CKG.DicMerge.GetValue(Row, Col)

            c = Col - 1
            For j = c To CKG.DicGrid.FixedCols Step -1
                If CKG.DicVisible.GetValue(-1, j, CellKind.Column) Then
                    If Not nextA OrElse CKG.DicCanFocus.GetValue(Row, j, CellKind.Cell) Then
                        c = j
                        Ret = True
                        Exit For
                    End If
                End If
            Next
            If Ret Then Return c
            Return -1
        End Function
        '/*-----------<LeftCellここまで>-------------------------------------------------------------*/


        '/*------------------------------------------------------------------------------------------
        '***Focusing(RaltaLia)	コンストラクタ***
        '--------------------------------------------------------------------------------------------*/
        Friend Sub New(ByVal RaltaLiaA As RaltaLia)
            ' CKG.DrawingA must already exist when this runs, because CKG_Drawing is taken from it
            ' once here.
            CKG = RaltaLiaA
            CKG_Drawing = CKG.DrawingA

            ' All ranges start at -1, meaning no focus and nothing on screen.
            IndexForPosA.Row1 = -1
            IndexForPosA.Col1 = -1
            IndexForPosA.Row2 = -1
            IndexForPosA.Col2 = -1
            CellPos.Row1 = -1
            CellPos.Col1 = -1
            CellPos.Row2 = -1
            CellPos.Col2 = -1
            LastCellPos.Row1 = -1
            LastCellPos.Col1 = -1
            LastCellPos.Row2 = -1
            LastCellPos.Col2 = -1
            LastCellInput.Row1 = -1
            LastCellInput.Col1 = -1
            LastCellInput.Row2 = -1
            LastCellInput.Col2 = -1
            ' Setting none also sets the cut/copy corners to -1.
            CutCopyData.IsCutCopy = CutCopyRect.CutCopy.none
        End Sub
        '/*-----------<コンストラクタここまで>-------------------------------------------------------*/

        '/*------------------------------------------------------------------------------------------
        '***DoubleClick	このプロシージャは、アクティブコントロール上でマウスボタン	が「ダブルクリック」されると発生します***
        '--------------------------------------------------------------------------------------------*/
        Friend Sub DoubleClick()
            ' Ends any pending cut or copy first. SetValueEditer refuses to open an editor while
            ' one is pending, and the double click could not open it otherwise.
            If CKG.DrawingA.IsNoCell Then Exit Sub
            ExitCutCopy(False)
            Select Case FocusingA
                Case FocusingMethods.ByAlone, FocusingMethods.ByRange
                    ShowEditer()
            End Select
        End Sub
        '/*-----------<DoubleClickここまで>----------------------------------------------------------*/


        Friend Sub KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs)
            ' Does nothing while the grid has no cells.
            If CKG.DrawingA.IsNoCell Then Exit Sub
            ' Releasing Enter ends its IsKillKeyPress, also where its KeyPress opened nothing.
            If e.KeyCode = Keys.Return Then IsKillKeyPress = False
            ' Releasing Shift forgets the AdjustSelect directions, so the next Shift+arrow
            ' sequence starts by growing.
            If e.KeyCode = Keys.ShiftKey OrElse e.KeyCode = Keys.Shift Then
                AdjustSelectDirNS = Direction.none
                AdjustSelectDirEW = Direction.none
            End If

            Exit Sub
        End Sub
        Friend Sub KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
            Dim tmp As Integer
            Dim typ As CellTypes
            If CKG.DrawingA.IsNoCell Then Exit Sub

            ' Keys.Back, LineFeed, Enter, Escape and Space have the same values as their ASCII
            ' character codes, which lets the character code be compared with them directly.
            tmp = Asc(e.KeyChar)
            Select Case tmp
                ' Control characters other than Backspace, line feed, Enter and Escape are marked
                ' handled and dropped. Ctrl+letter combinations therefore type nothing into the
                ' grid.
                Case Is < Keys.Space
                    If tmp <> Keys.Back AndAlso _
                            tmp <> Keys.LineFeed AndAlso _
                            tmp >= 0 AndAlso _
                            tmp <> Keys.Enter AndAlso _
                            tmp <> Keys.Escape Then

                        e.Handled = True
                        Exit Sub
                    End If

                Case Else

            End Select

            'フォーカスが表示可能な状態のみ
            If IsFocusVisible = False Then Exit Sub

            ' While an editor is open, Escape closes it without writing, and Enter closes it and
            ' writes the value back. In a multi-line cell Enter is left to the text box for a new
            ' line.
            If Editable Then

                Select Case tmp
                    Case Keys.Escape
                        '入力状態を解除
                        e.Handled = True
                        HideEditer(False)

                    Case Keys.Return
                        If CKG.DicMultiLine.GetValue(Row, Col, CellKind.Cell) = False Then
                            e.Handled = True
                            HideEditer(True)
                        End If

                    Case Else
                End Select

            Else
                ' Typing opens an editor only when there is a main cell, no cut or copy is
                ' pending, the cell is editable, direct entry is on and the mode is ByAlone or
                ' ByRange.
                If Row < 0 Then Exit Sub
                If Col < 0 Then Exit Sub
                If CutCopyData.IsCutCopy <> CutCopyRect.CutCopy.none Then Exit Sub
                If CKG.DicEditable.GetValue(Row, Col, CellKind.Cell) = False Then Exit Sub

                If EnterEditableMethodA <> EnterEditableMethods.EnterEditableByDoubleClickAndDirect Then Exit Sub

                If FocusingMethods.ByAlone <> FocusingA AndAlso _
                        FocusingMethods.ByRange <> FocusingA Then Exit Sub

                typ = CKG.DicCellType.GetValue(Row, Col, CellKind.Cell)
                Select Case typ
                    ' In text and DropDown cells, Backspace and Escape open nothing. Any other
                    ' character opens the editor, replaces its text with that character and puts
                    ' the caret at the end. Enter opens the editor without inserting anything.
                    Case CellTypes.TextBox, CellTypes.DropDown
                        Select Case tmp
                            Case Keys.Back, Keys.Escape
                                Exit Sub
                            Case Else
                        End Select
                        ShowEditer()


                        Select Case ShowEditerTypesA
                            Case CellTypes.TextBox
                                If tmp <> Keys.Enter Then CKG.TextBoxEditer.Text = e.KeyChar
                                CKG.TextBoxEditer.SelectionStart = CKG.TextBoxEditer.Text.Length
                            Case CellTypes.DropDown
                                If tmp <> Keys.Enter Then CKG.ComboBoxEditer.Text = e.KeyChar
                                CKG.ComboBoxEditer.SelectionStart = CKG.ComboBoxEditer.Text.Length
                            Case Else
                        End Select

                    ' A DropDownList cell opens only on Space, since typed text could not go into
                    ' it.
                    Case CellTypes.DropDownList
                        If tmp <> Keys.Space Then Exit Select
                        ShowEditer()

                    ' Space opens a check box cell and toggles it: Checked becomes Unchecked,
                    ' while Unchecked and Indeterminate become Checked.
                    Case CellTypes.CheckBox
                        If tmp = Keys.Space Then
                            ShowEditer()

                            Select Case CKG.CheckBoxEditer.CheckState
                                Case CheckState.Checked
                                    CKG.CheckBoxEditer.CheckState = CheckState.Unchecked
                                Case CheckState.Indeterminate
                                    CKG.CheckBoxEditer.CheckState = CheckState.Checked
                                Case CheckState.Unchecked
                                    CKG.CheckBoxEditer.CheckState = CheckState.Checked
                                Case Else
                            End Select
                        End If
                    Case Else
                        Exit Select

                End Select

            End If

            Exit Sub
        End Sub

        '/*------------------------------------------------------------------------------------------
        '***KeyDown	キーが押された時に発生します***
        '--------------------------------------------------------------------------------------------*/
        Friend Sub KeyDown(ByVal sender As System.Object, ByRef e As System.Windows.Forms.KeyEventArgs)
            If CKG.DrawingA.IsNoCell Then Exit Sub
            If IsNowKeyDown Then Exit Sub
            IsNowKeyDown = True
            Dim ret As Boolean

            ' Ctrl+Shift+arrow goes to SelectToEnd unless its UseKey flag is off. Other keys with
            ' Ctrl+Shift also reach SelectToEnd, which ignores them.
            If e.Shift AndAlso e.Control Then
                Select Case e.KeyCode
                    Case Keys.Up
                        If Not UseKey_Ctrl_Shift_UpA Then IsNowKeyDown = False : Exit Sub
                    Case Keys.Down
                        If Not UseKey_Ctrl_Shift_DownA Then IsNowKeyDown = False : Exit Sub
                    Case Keys.Left
                        If Not UseKey_Ctrl_Shift_LeftA Then IsNowKeyDown = False : Exit Sub
                    Case Keys.Right
                        If Not UseKey_Ctrl_Shift_RightA Then IsNowKeyDown = False : Exit Sub
                End Select
                Try
                    SelectToEnd(e.KeyCode)
                Catch err As Exception
                End Try
            ElseIf e.Control Then
                Select Case e.KeyCode
                    ' Ctrl+A selects every visible scrollable row and column. CheckCanFocusA is
                    ' cleared, so non-focusable cells do not block it.
                    Case Keys.A
                        If Not UseKey_Ctrl_AA Then Exit Select
                        Try
                            CheckCanFocusA = False
                            SetFocus(TopEndVisibleRow(), LeftEndVisibleCol(), BottomEndVisibleRow(), RightEndVisibleCol())
                        Catch err As Exception
                        End Try
                    Case Keys.X
                        If Not UseKey_Ctrl_XA Then Exit Select
                        Try
                            ' Cut and copy take the merge-aware corners of the current range.
                            ' CutCopy then extends the bottom-right corner to the end of its
                            ' merge.
                            CutCopy(Row1, Col1, Row2, Col2, CutCopyRect.CutCopy.Cut)
                        Catch err As Exception
                        End Try
                    Case Keys.C
                        If Not UseKey_Ctrl_CA Then Exit Select
                        Try
                            CutCopy(Row1, Col1, Row2, Col2, CutCopyRect.CutCopy.Copy)
                        Catch err As Exception
                        End Try

                    Case Keys.V
                        If Not UseKey_Ctrl_VA Then Exit Select
                        Try
                            ' Pastes into the current range. Paste itself refuses while an editor
                            ' is open.
                            Paste(Row1, Col1, Row2, Col2)
                        Catch err As Exception
                        End Try
                    Case Keys.Up
                        If Not UseKey_Ctrl_UpA Then Exit Select
                        ' Ctrl+arrow jumps to the end of the row, column or line in that
                        ' direction, through MoveEnd.
                        MoveEnd(e.KeyCode)
                    Case Keys.Down
                        If Not UseKey_Ctrl_DownA Then Exit Select
                        MoveEnd(e.KeyCode)
                    Case Keys.Left
                        If Not UseKey_Ctrl_LeftA Then Exit Select
                        MoveEnd(e.KeyCode)

                    Case Keys.Right
                        If Not UseKey_Ctrl_RightA Then Exit Select
                        MoveEnd(e.KeyCode)

                    Case Else
                End Select

            ElseIf e.Shift Then
                Select Case e.KeyCode

                    Case Keys.Up
                        If Not UseKey_Shift_UpA Then Exit Select
                        ' Shift+arrow grows or shrinks the range through AdjustSelect, unless its
                        ' UseKey flag is off.
                        AdjustSelect(e.KeyCode)

                    Case Keys.Down
                        If Not UseKey_Shift_DownA Then Exit Select
                        AdjustSelect(e.KeyCode)

                    Case Keys.Left
                        If Not UseKey_Shift_LeftA Then Exit Select
                        AdjustSelect(e.KeyCode)

                    Case Keys.Right
                        If Not UseKey_Shift_RightA Then Exit Select
                        AdjustSelect(e.KeyCode)

                    ' ProcessKey comes in when an IME starts composing. The editor is opened with
                    ' the same conditions as direct typing, and only when the key preview box's
                    ' IME is not Off, Disable or Close, so the composition can go into the editor.
                    Case Keys.ProcessKey 'IME処理開始
                        If EnterEditableMethodA <> EnterEditableMethods.EnterEditableByDoubleClickAndDirect Then Exit Select
                        If Row < 0 Then ret = True
                        If Col < 0 Then ret = True
                        If CutCopyData.IsCutCopy <> CutCopyRect.CutCopy.none Then ret = True
                        If CKG.DicEditable.GetValue(Row, Col, CellKind.Cell) = False Then ret = True

                        If ret Then Exit Select
                        If FocusingMethods.ByAlone <> FocusingA AndAlso _
                            FocusingMethods.ByRange <> FocusingA Then Exit Select

                        Select Case CKG.TextBoxKeyPreview.ImeMode
                            Case ImeMode.Off, ImeMode.Disable, ImeMode.Close
                                Exit Select
                            Case Else
                                ShowEditer()
                        End Select

                    Case Else
                End Select
            Else
                Select Case e.KeyCode
                    ' Enter moves the focus in the MovingDirectionOfFocus direction.
                    ' IsKillKeyPress stops the KeyPress of this Enter from opening an editor
                    ' there. Any other direction value makes Enter do nothing here.
                    Case Keys.Return
                        '入力状態を解除
                        Select Case MovingDirectionOfFocusA
                            Case MovingDirectionFocus.Right, MovingDirectionFocus.RightCr, MovingDirectionFocus.RightCrLf
                                IsKillKeyPress = True
                                MoveCell(Keys.Right)
                            Case MovingDirectionFocus.Down, MovingDirectionFocus.DownCr, MovingDirectionFocus.DownCrLf
                                IsKillKeyPress = True
                                MoveCell(Keys.Down)
                        End Select


                    ' Escape ends any pending cut or copy and closes the editor without writing
                    ' its value.
                    Case Keys.Escape
                        ExitCutCopy(False)
                        HideEditer(False)


                    ' Delete clears the values of the current range, with its end moved to the end
                    ' of any merge. For example, a range ending on a merge origin at (5,2) that
                    ' spans rows 5..7 clears through row 7.
                    Case Keys.Delete
                        If UseKey_DeleteA Then
                            Dim mrgC, mrgR As Integer

                            CKG.Functions.GetMergeEndCell(Row2, Col2, mrgR, mrgC)

                            CKG.ValuesA.DeleteValue(Row1, Col1, mrgR, mrgC, False)
                            CKG_Drawing.Draw()
                        End If

                    ' F4 opens the editor in single-cell and range modes.
                    Case Keys.F4
                        If UseKey_F4A Then
                            Select Case FocusingA

                                Case FocusingMethods.ByAlone, _
                                     FocusingMethods.ByRange
                                    '入力モードに切り替え
                                    ShowEditer()
                                Case Else
                            End Select
                        End If

                    Case Keys.Up
                        If UseKey_UpA Then MoveCell(e.KeyCode)

                    Case Keys.Down
                        If UseKey_DownA Then MoveCell(e.KeyCode)

                    Case Keys.Left
                        If UseKey_LeftA Then MoveCell(e.KeyCode)

                    Case Keys.Right
                        If UseKey_RightA Then MoveCell(e.KeyCode)

                    Case Keys.Home
                        ' Home goes to the first focusable cell of the main row, through MoveEnd
                        ' Left.
                        If UseKey_HomeA Then MoveEnd(Keys.Left)

                    Case Keys.End
                        ' End goes to the last focusable cell of the main row, through MoveEnd
                        ' Right.
                        If UseKey_EndA Then MoveEnd(Keys.Right)

                    Case Keys.PageUp
                        ' PageUp starts from the heights of the fixed rows, then adds visible row
                        ' heights upward from TopRow until the total reaches the view height. The
                        ' row where the sum is reached becomes the new TopRow. For example, with a
                        ' 300-pixel view, 20 pixels of fixed rows and 30-pixel rows, TopRow 50
                        ' becomes 41. When the first row alone fills the view, the previous
                        ' visible row is used so the view still moves.
                        If UseKey_PageUpA Then
                            Dim i As Integer
                            Dim rowH As Integer
                            Dim rowHTmp As Integer

                            For i = 0 To CKG.DicGrid.FixedRows - 1
                                rowH += CKG.DicHeight.GetValue(i, -1, CellKind.Row)
                            Next
                            For i = CKG.DicGrid.TopRow To CKG.DicGrid.FixedRows Step -1
                                If CKG.DicVisible.GetValue(i, -1, CellKind.Row) Then
                                    rowHTmp = CKG.DicHeight.GetValue(i, -1, CellKind.Row)
                                    rowH += rowHTmp
                                End If
                                If rowH >= CKG_Drawing.DAT_GridFlameStyle.AreaRect2.Height Then Exit For
                            Next

                            '移動する量が全行分でない時
                            If i = CKG.DicGrid.TopRow Then i = CKG.ZenneRen.PreviousVisibleRow(i)

                            CKG.DicGrid.TopRow = i
                            CKG_Drawing.Draw()
                        End If


                    ' PageDown makes CKG_Drawing.BottomRow the new TopRow. When that equals the
                    ' current TopRow, it takes the next visible row instead, so the view always
                    ' moves.
                    Case Keys.PageDown
                        If UseKey_PageDownA Then
                            Dim tmp As Integer

                            tmp = CKG_Drawing.BottomRow
                            If tmp > CKG.DicGrid.Rows - 1 Then tmp = CKG.DicGrid.Rows - 4

                            If tmp = CKG.DicGrid.TopRow Then
                                tmp = CKG.ZenneRen.NextVisibleRow(tmp)
                            End If

                            CKG.DicGrid.TopRow = tmp
                            CKG_Drawing.Draw()
                        End If


                    ' Same IME rule as the Shift variant. In addition, when the key comes from a
                    ' visible DropDown combo, the method returns without reopening the editor, so
                    ' the IME composes in that combo. IsNowKeyDown is cleared before that early
                    ' exit.
                    Case Keys.ProcessKey 'IME処理開始
                        If EnterEditableMethodA <> EnterEditableMethods.EnterEditableByDoubleClickAndDirect Then Exit Select
                        If Row < 0 Then ret = True
                        If Col < 0 Then ret = True
                        If CutCopyData.IsCutCopy <> CutCopyRect.CutCopy.none Then ret = True
                        If CKG.DicEditable.GetValue(Row, Col, CellKind.Cell) = False Then ret = True

                        If ret Then Exit Select
                        If FocusingMethods.ByAlone <> FocusingA AndAlso _
                            FocusingMethods.ByRange <> FocusingA Then Exit Select

                        Select Case CKG.TextBoxKeyPreview.ImeMode
                            Case ImeMode.Off, ImeMode.Disable, ImeMode.Close
                                Exit Select
                            Case Else
                                If sender.GetType.Name = "ComboBox" Then
                                    If DirectCast(sender, ComboBox).DropDownStyle = ComboBoxStyle.DropDown And _
                                        DirectCast(sender, ComboBox).Visible = True Then
                                        IsNowKeyDown = False
                                        Exit Sub
                                    End If
                                End If

                                ShowEditer()
                        End Select

                    Case Else
                End Select
            End If


            ' Clears the reentry flag on the normal exit. The early exits above clear it
            ' themselves.
            IsNowKeyDown = False
        End Sub
        '/*-----------<KeyDownここまで>--------------------------------------------------------------*/

        Friend Sub TimerBlinking()
            ' While ClipboardA.IsMyClipboard is True, each tick flips the frame and redraws. Once
            ' it turns False, the next tick ends the cut or copy through ExitCutCopy, which also
            ' stops the timer.
            If CKG.ClipboardA.IsMyClipboard = True Then
                IsDrawCutCopyRectA = Not IsDrawCutCopyRectA
                CKG_Drawing.Draw()
            Else
                ExitCutCopy(False)
            End If

        End Sub
    End Class
End Namespace
