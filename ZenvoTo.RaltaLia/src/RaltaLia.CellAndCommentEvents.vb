' Routes the grid control's internal notifications out to its public events, so code elsewhere in
' the assembly raises them through these Friend methods and users subscribe only to the control.
' Before a focus change, a cell resize, a top-row or left-column change or a sort, the comment
' popup and the cell tooltip are hidden first, so neither is left over a cell that has moved or
' changed. Edit start and end events are filtered on the current Editable state. Each event of the
' floating comment text box is re-raised as a CommentPopUp_ event, and the drag timer tick is
' handed to the mouse helper.
Option Explicit On
Option Strict On

Imports System.Security.Permissions
Imports System.Drawing.Drawing2D
Imports System.Drawing
Imports System.Windows.Forms
Imports system.componentModel

Partial Public Class RaltaLia
    Inherits System.Windows.Forms.UserControl

#Region "EventHandlers"

    ''' <summary>
    ''' The popup and tooltip are hidden before BeforeCellChange is raised, so subscribers run with
    ''' neither shown. The After counterpart below does no hiding of its own.
    ''' </summary>
    Friend Sub OnBeforeFocusChange(ByVal sender As Object, ByVal e As CellChangeEventArgs)
        Me.CommentPopUpA.Hide()
        Me.CellToolTipA.Hide()
        RaiseEvent BeforeCellChange(sender, e)
    End Sub
    Friend Sub OnAfterFocusChange(ByVal sender As Object, ByVal e As CellChangeEventArgs)
        RaiseEvent AfterCellChange(sender, e)
    End Sub
    ''' <summary>
    ''' EnterEditable is raised only while Focusing.Editable is False. A request to enter editing on
    ''' a cell that is already editable produces no event.
    ''' </summary>
    Friend Sub OnEnterEditable(ByVal sender As Object, ByVal e As EnterEditableEventArgs)
        If Me.Focusing.Editable = False Then
            RaiseEvent EnterEditable(sender, e)
        End If
    End Sub
    ''' <summary>
    ''' ExitEditable is the mirror case and is raised only while Focusing.Editable is True, so a
    ''' request to leave a cell that is not being edited is silent.
    ''' </summary>
    Friend Sub OnExitEditable(ByVal sender As Object, ByVal e As ExitEditableEventArgs)
        If Me.Focusing.Editable = True Then
            RaiseEvent ExitEditable(sender, e)
        End If
    End Sub
    ''' <summary>
    ''' ExitedEditable has no Editable check, so it is raised even for calls where OnExitEditable
    ''' filtered ExitEditable out.
    ''' </summary>
    Friend Sub OnExitedEditable(ByVal sender As Object, ByVal e As ExitEditableEventArgs)
        RaiseEvent ExitedEditable(sender, e)
    End Sub
    ''' <summary>
    ''' Hiding comes first here as in OnBeforeFocusChange, so a popup placed for the old cell size
    ''' is gone before any handler runs.
    ''' </summary>
    Friend Sub OnBeforeCellResize(ByVal sender As Object, ByVal e As ResizeEventArgs)
        Me.CommentPopUpA.Hide()
        Me.CellToolTipA.Hide()
        RaiseEvent BeforeCellResize(sender, e)
    End Sub
    Friend Sub OnAfterCellResize(ByVal sender As Object, ByVal e As ResizeEventArgs)
        RaiseEvent AfterCellResize(sender, e)
    End Sub
    ''' <summary>
    ''' Forwarded as is, with no hiding, so the popup and tooltip stay up while the pointer moves
    ''' over cells.
    ''' </summary>
    Friend Sub OnMouseMoveCell(ByVal sender As Object, ByVal e As CellEventArgs)
        RaiseEvent MouseMoveCell(sender, e)
    End Sub
    ''' <summary>
    ''' Scrolling changes where cells sit on screen, so the popup and tooltip are hidden before the
    ''' event is raised.
    ''' </summary>
    Friend Sub OnTopRowLeftColChange(ByVal sender As Object, ByVal e As CellEventArgs)
        Me.CommentPopUpA.Hide()
        Me.CellToolTipA.Hide()
        RaiseEvent TopRowLeftColChange(sender, e)
    End Sub
    ''' <summary>
    ''' e is received ByRef and handed straight to RaiseEvent, so subscribers get the caller's own
    ''' argument object.
    ''' </summary>
    Friend Sub OnAfterSort(ByVal sender As Object, ByRef e As SortEventArgs)
        RaiseEvent AfterSort(sender, e)
    End Sub
    ''' <summary>
    ''' The order matters: the editor is closed with HideEditer(True) first, then the popup and
    ''' tooltip are hidden, and only then is BeforeSort raised, so its handlers never see an open
    ''' editor while rows are about to be reordered.
    ''' </summary>
    Friend Sub OnBeforeSort(ByVal sender As Object, ByRef e As SortEventArgs)
        Me.FocusingA.HideEditer(True)
        Me.CommentPopUpA.Hide()
        Me.CellToolTipA.Hide()
        RaiseEvent BeforeSort(sender, e)
    End Sub

    ''' <summary>
    ''' Handles binds this to TimerDrag.Tick. All drag work is done by MouseA, which gets sender and
    ''' e unchanged.
    ''' </summary>
    Private Sub TimerDrag_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimerDrag.Tick
        Me.MouseA.Ckg_TimerDrag_Tick(sender, e)
    End Sub

#Region "   Comment PopUp EventHandlers"
    ' --------------------------------------------------------------------------------
    '   CommentPopUp EventHandlers
    ' --------------------------------------------------------------------------------

    Friend Sub OnEnterCommentEditable(ByVal sender As Object, ByVal e As EnterCommentEditableEventArgs)
        ' Unlike the cell edit events above, the three comment edit events are forwarded with no
        ' Editable check.
        RaiseEvent CommentPopUp_EnterEditable(sender, e)
    End Sub
    Friend Sub OnExitCommentEditable(ByVal sender As Object, ByVal e As ExitCommentEditableEventArgs)
        RaiseEvent CommentPopUp_ExitEditable(sender, e)
    End Sub
    Friend Sub OnExitedCommentEditable(ByVal sender As Object, ByVal e As ExitCommentEditableEventArgs)
        RaiseEvent CommentPopUp_ExitedEditable(sender, e)
    End Sub

    ''' <summary>
    ''' The Handles clauses require KsFloatingTextBox to be declared WithEvents. Each handler passes
    ''' the text box on as sender, so subscribers receive the text box, not this control.
    ''' </summary>
    Private Sub OnCommentPopUp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles KsFloatingTextBox.Click
        RaiseEvent CommentPopUp_Click(sender, e)
    End Sub
    Private Sub OnCommentPopUp_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles KsFloatingTextBox.DoubleClick
        RaiseEvent CommentPopUp_DoubleClick(sender, e)
    End Sub
    Private Sub OnCommentPopUp_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles KsFloatingTextBox.Enter
        RaiseEvent CommentPopUp_Enter(sender, e)
    End Sub
    Private Sub OnCommentPopUp_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles KsFloatingTextBox.GotFocus
        RaiseEvent CommentPopUp_GotFocus(sender, e)
    End Sub
    Private Sub OnCommentPopUp_Invalidated(ByVal sender As Object, ByVal e As System.Windows.Forms.InvalidateEventArgs) Handles KsFloatingTextBox.Invalidated
        RaiseEvent CommentPopUp_Invalidated(sender, e)
    End Sub
    Private Sub OnCommentPopUp_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles KsFloatingTextBox.Leave
        RaiseEvent CommentPopUp_Leave(sender, e)
    End Sub
    Private Sub OnCommentPopUp_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles KsFloatingTextBox.LostFocus
        RaiseEvent CommentPopUp_LostFocus(sender, e)
    End Sub
    Private Sub OnCommentPopUp_MouseCaptureChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles KsFloatingTextBox.MouseCaptureChanged
        RaiseEvent CommentPopUp_MouseCaptureChanged(sender, e)
    End Sub
    Private Sub OnCommentPopUp_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles KsFloatingTextBox.MouseClick
        RaiseEvent CommentPopUp_MouseClick(sender, e)
    End Sub
    Private Sub OnCommentPopUp_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles KsFloatingTextBox.MouseDoubleClick
        RaiseEvent CommentPopUp_MouseDoubleClick(sender, e)
    End Sub
    Private Sub OnCommentPopUp_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles KsFloatingTextBox.MouseDown
        RaiseEvent CommentPopUp_MouseDown(sender, e)
    End Sub
    Private Sub OnCommentPopUp_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles KsFloatingTextBox.MouseEnter
        RaiseEvent CommentPopUp_MouseEnter(sender, e)
    End Sub
    Private Sub OnCommentPopUp_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles KsFloatingTextBox.MouseHover
        RaiseEvent CommentPopUp_MouseHover(sender, e)
    End Sub
    Private Sub OnCommentPopUp_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles KsFloatingTextBox.MouseLeave
        RaiseEvent CommentPopUp_MouseLeave(sender, e)
    End Sub
    Private Sub OnCommentPopUp_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles KsFloatingTextBox.MouseMove
        RaiseEvent CommentPopUp_MouseMove(sender, e)
    End Sub
    Private Sub OnCommentPopUp_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles KsFloatingTextBox.MouseUp
        RaiseEvent CommentPopUp_MouseUp(sender, e)
    End Sub
    ''' <summary>
    ''' MouseWheel is the only text box event here that hides the popup and tooltip before
    ''' re-raising. CommentPopUpA is hidden from inside its own wheel event.
    ''' </summary>
    Private Sub OnCommentPopUp_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles KsFloatingTextBox.MouseWheel
        Me.CommentPopUpA.Hide()
        Me.CellToolTipA.Hide()
        RaiseEvent CommentPopUp_MouseWheel(sender, e)
    End Sub
    Private Sub OnCommentPopUp_Move(ByVal sender As Object, ByVal e As System.EventArgs) Handles KsFloatingTextBox.Move
        RaiseEvent CommentPopUp_Move(sender, e)
    End Sub
    Private Sub OnCommentPopUp_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles KsFloatingTextBox.Resize
        RaiseEvent CommentPopUp_Resize(sender, e)
    End Sub
    Private Sub OnCommentPopUp_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles KsFloatingTextBox.VisibleChanged
        ' CommentPopUpA reacts to the visibility change before the public event is raised, so
        ' subscribers see its state after that update.
        Me.CommentPopUpA.CommentPopUp_VisibleChanged()
        RaiseEvent CommentPopUp_VisibleChanged(sender, e)
    End Sub

#End Region

#Region " Obsolete EventHandlers "
    ' --------------------------------------------------------------------------------
    '   Obsolete EventHandlers
    ' --------------------------------------------------------------------------------

#End Region

#End Region


End Class
