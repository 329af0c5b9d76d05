' Re-exposes events of the floating comment text box and of the vertical and horizontal scroll
' bars as events of the user control, so a host subscribes to the control instead of its inner
' parts. Most text box handlers raise the matching event with the same sender and argument object.
' The mouse-wheel handler also hides the comment popup and the cell tooltip and then passes the
' wheel on to MouseA. Each scroll bar handler works out which bar fired from the sender's runtime
' type name and adds that as an HV argument. Key-down is first handed to FocusingA, and its key
' press is always suppressed afterwards.
Option Strict On

Imports ZenvoTo.RaltaLia.GridClass

Partial Public Class RaltaLia
    Inherits System.Windows.Forms.UserControl

#Region " CommentPopUp_TextboxEvents "

    ''' <summary>
    ''' The sender and the argument object are passed on unchanged, so subscribers see the inner
    ''' text box as sender rather than this control.
    ''' </summary>
    Private Sub OnCommentPopUp_TextBoxClick(ByVal sender As Object, ByVal e As EventArgs) Handles KsFloatingTextBox.TextBoxClick
        RaiseEvent CommentPopUp_TextBoxClick(sender, e)
    End Sub
    Private Sub OnCommentPopUp_TextBoxDoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles KsFloatingTextBox.TextBoxDoubleClick
        RaiseEvent CommentPopUp_TextBoxDoubleClick(sender, e)
    End Sub
    Private Sub OnCommentPopUp_TextBoxDragDrop(ByVal sender As Object, ByVal e As DragEventArgs) Handles KsFloatingTextBox.TextBoxDragDrop
        RaiseEvent CommentPopUp_TextBoxDragDrop(sender, e)
    End Sub
    Private Sub OnCommentPopUp_TextBoxDragEnter(ByVal sender As Object, ByVal e As DragEventArgs) Handles KsFloatingTextBox.TextBoxDragEnter
        RaiseEvent CommentPopUp_TextBoxDragEnter(sender, e)
    End Sub
    Private Sub OnCommentPopUp_TextBoxDragLeave(ByVal sender As Object, ByVal e As EventArgs) Handles KsFloatingTextBox.TextBoxDragLeave
        RaiseEvent CommentPopUp_TextBoxDragLeave(sender, e)
    End Sub
    Private Sub OnCommentPopUp_TextBoxDragOver(ByVal sender As Object, ByVal e As DragEventArgs) Handles KsFloatingTextBox.TextBoxDragOver
        RaiseEvent CommentPopUp_TextBoxDragOver(sender, e)
    End Sub
    Private Sub OnCommentPopUp_TextBoxEnter(ByVal sender As Object, ByVal e As EventArgs) Handles KsFloatingTextBox.TextBoxEnter
        RaiseEvent CommentPopUp_TextBoxEnter(sender, e)
    End Sub
    Private Sub OnCommentPopUp_TextBoxGiveFeedback(ByVal sender As Object, ByVal e As GiveFeedbackEventArgs) Handles KsFloatingTextBox.TextBoxGiveFeedback
        RaiseEvent CommentPopUp_TextBoxGiveFeedback(sender, e)
    End Sub
    Private Sub OnCommentPopUp_TextBoxGotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles KsFloatingTextBox.TextBoxGotFocus
        RaiseEvent CommentPopUp_TextBoxGotFocus(sender, e)
    End Sub
    Private Sub OnCommentPopUp_TextBoxInvalidated(ByVal sender As Object, ByVal e As InvalidateEventArgs) Handles KsFloatingTextBox.TextBoxInvalidated
        RaiseEvent CommentPopUp_TextBoxInvalidated(sender, e)
    End Sub
    ''' <summary>
    ''' The same KeyEventArgs instance reaches subscribers, so setting Handled or SuppressKeyPress
    ''' in a host handler acts on the text box's own key processing.
    ''' </summary>
    Private Sub OnCommentPopUp_TextBoxKeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles KsFloatingTextBox.TextBoxKeyDown
        RaiseEvent CommentPopUp_TextBoxKeyDown(sender, e)
    End Sub
    Private Sub OnCommentPopUp_TextBoxKeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles KsFloatingTextBox.TextBoxKeyPress
        RaiseEvent CommentPopUp_TextBoxKeyPress(sender, e)
    End Sub
    Private Sub OnCommentPopUp_TextBoxKeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles KsFloatingTextBox.TextBoxKeyUp
        RaiseEvent CommentPopUp_TextBoxKeyUp(sender, e)
    End Sub
    Private Sub OnCommentPopUp_TextBoxLeave(ByVal sender As Object, ByVal e As EventArgs) Handles KsFloatingTextBox.TextBoxLeave
        RaiseEvent CommentPopUp_TextBoxLeave(sender, e)
    End Sub
    Private Sub OnCommentPopUp_TextBoxLostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles KsFloatingTextBox.TextBoxLostFocus
        RaiseEvent CommentPopUp_TextBoxLostFocus(sender, e)
    End Sub
    Private Sub OnCommentPopUp_TextBoxModifiedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles KsFloatingTextBox.TextBoxModifiedChanged
        RaiseEvent CommentPopUp_TextBoxModifiedChanged(sender, e)
    End Sub
    Private Sub OnCommentPopUp_TextBoxMouseCaptureChanged(ByVal sender As Object, ByVal e As EventArgs) Handles KsFloatingTextBox.TextBoxMouseCaptureChanged
        RaiseEvent CommentPopUp_TextBoxMouseCaptureChanged(sender, e)
    End Sub
    Private Sub OnCommentPopUp_TextBoxMouseClick(ByVal sender As Object, ByVal e As MouseEventArgs) Handles KsFloatingTextBox.TextBoxMouseClick
        RaiseEvent CommentPopUp_TextBoxMouseClick(sender, e)
    End Sub
    Private Sub OnCommentPopUp_TextBoxMouseDoubleClick(ByVal sender As Object, ByVal e As MouseEventArgs) Handles KsFloatingTextBox.TextBoxMouseDoubleClick
        RaiseEvent CommentPopUp_TextBoxMouseDoubleClick(sender, e)
    End Sub
    Private Sub OnCommentPopUp_TextBoxMouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles KsFloatingTextBox.TextBoxMouseDown
        RaiseEvent CommentPopUp_TextBoxMouseDown(sender, e)
    End Sub
    Private Sub OnCommentPopUp_TextBoxMouseEnter(ByVal sender As Object, ByVal e As EventArgs) Handles KsFloatingTextBox.TextBoxMouseEnter
        RaiseEvent CommentPopUp_TextBoxMouseEnter(sender, e)
    End Sub
    Private Sub OnCommentPopUp_TextBoxMouseHover(ByVal sender As Object, ByVal e As EventArgs) Handles KsFloatingTextBox.TextBoxMouseHover
        RaiseEvent CommentPopUp_TextBoxMouseHover(sender, e)
    End Sub
    Private Sub OnCommentPopUp_TextBoxMouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles KsFloatingTextBox.TextBoxMouseLeave
        RaiseEvent CommentPopUp_TextBoxMouseLeave(sender, e)
    End Sub
    Private Sub OnCommentPopUp_TextBoxMouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles KsFloatingTextBox.TextBoxMouseMove
        RaiseEvent CommentPopUp_TextBoxMouseMove(sender, e)
    End Sub
    Private Sub OnCommentPopUp_TextBoxMouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles KsFloatingTextBox.TextBoxMouseUp
        RaiseEvent CommentPopUp_TextBoxMouseUp(sender, e)
    End Sub
    ''' <summary>
    ''' Unlike the other text box handlers, this one does work of its own around raising the event.
    ''' The order is fixed: hide, notify subscribers, then process the wheel.
    ''' </summary>
    Private Sub OnCommentPopUp_TextBoxMouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles KsFloatingTextBox.TextBoxMouseWheel

        ' The popup and the tooltip are both hidden before anything else runs, so neither is still
        ' showing when subscribers or MouseA react to the wheel.
        CommentPopUpA.Hide()
        CellToolTipA.Hide()

        ' Subscribers run before MouseA.Ckg_MouseWheel, so any state that call changes is still
        ' unchanged while they run.
        RaiseEvent CommentPopUp_TextBoxMouseWheel(sender, e)

        ' The wheel is passed on with the text box as sender and the original MouseEventArgs, so
        ' wheel turns over the comment box reach the same MouseA routine.
        MouseA.Ckg_MouseWheel(sender, e)

    End Sub
    Private Sub OnCommentPopUp_TextBoxPreviewKeyDown(ByVal sender As Object, ByVal e As PreviewKeyDownEventArgs) Handles KsFloatingTextBox.TextBoxPreviewKeyDown
        RaiseEvent CommentPopUp_TextBoxPreviewKeyDown(sender, e)
    End Sub
    Private Sub OnCommentPopUp_TextBoxQueryContinueDrag(ByVal sender As Object, ByVal e As QueryContinueDragEventArgs) Handles KsFloatingTextBox.TextBoxQueryContinueDrag
        RaiseEvent CommentPopUp_TextBoxQueryContinueDrag(sender, e)
    End Sub
    Private Sub OnCommentPopUp_TextBoxTextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles KsFloatingTextBox.TextBoxTextChanged
        RaiseEvent CommentPopUp_TextBoxTextChanged(sender, e)
    End Sub

#End Region

#Region " Scrool Bar Events "

    ''' <summary>
    ''' Which bar fired is found by comparing the runtime type name as text, not by comparing
    ''' against VScrollBar1 or HScrollBar1. A sender whose type has any other name, such as a
    ''' subclass, matches neither case, and v_or_h keeps HV's default (zero) value.
    ''' </summary>
    Private Sub OnScrollBar1_Disposed(ByVal sender As Object, ByVal e As EventArgs) Handles VScrollBar1.Disposed, HScrollBar1.Disposed

        ' The variable is declared without an initializer, so if no case matches it is the enum's
        ' zero value rather than an error.
        Dim v_or_h As HV
        Select Case sender.GetType.Name

            Case "VScrollBar"
                v_or_h = HV.Vertical
            Case "HScrollBar"
                v_or_h = HV.Horizontal

        End Select

        RaiseEvent ScrollBar_Disposed(sender, e, v_or_h)

    End Sub
    ''' <summary>
    ''' Same type-name mapping as the Disposed handler. The HV value is passed as a third argument
    ''' after sender and e.
    ''' </summary>
    Private Sub OnScrollBar1_EnabledChanged(ByVal sender As Object, ByVal e As EventArgs) Handles VScrollBar1.EnabledChanged, HScrollBar1.EnabledChanged

        Dim v_or_h As HV
        Select Case sender.GetType.Name

            Case "VScrollBar"
                v_or_h = HV.Vertical
            Case "HScrollBar"
                v_or_h = HV.Horizontal

        End Select

        RaiseEvent ScrollBar_EnabledChanged(sender, e, v_or_h)

    End Sub
    ''' <summary>
    ''' Same mapping. Focus reaching either bar is reported through a single event, and the HV
    ''' argument tells the two bars apart.
    ''' </summary>
    Private Sub OnScrollBar1_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles VScrollBar1.GotFocus, HScrollBar1.GotFocus

        Dim v_or_h As HV
        Select Case sender.GetType.Name

            Case "VScrollBar"
                v_or_h = HV.Vertical
            Case "HScrollBar"
                v_or_h = HV.Horizontal

        End Select

        RaiseEvent ScrollBar_GotFocus(sender, e, v_or_h)

    End Sub
    ''' <summary>
    ''' Same mapping. Every repaint request on either bar raises this event, so subscribers here run
    ''' often.
    ''' </summary>
    Private Sub OnScrollBar1_Invalidated(ByVal sender As Object, ByVal e As InvalidateEventArgs) Handles VScrollBar1.Invalidated, HScrollBar1.Invalidated

        Dim v_or_h As HV
        Select Case sender.GetType.Name

            Case "VScrollBar"
                v_or_h = HV.Vertical
            Case "HScrollBar"
                v_or_h = HV.Horizontal

        End Select

        RaiseEvent ScrollBar_Invalidated(sender, e, v_or_h)

    End Sub
    ''' <summary>
    ''' Key handling for both bars. FocusingA sees the key first, then subscribers, and then the key
    ''' press is suppressed.
    ''' </summary>
    Private Sub OnScrollBar1_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles VScrollBar1.KeyDown, HScrollBar1.KeyDown

        Dim v_or_h As HV
        Select Case sender.GetType.Name

            Case "VScrollBar"
                v_or_h = HV.Vertical
            Case "HScrollBar"
                v_or_h = HV.Horizontal

        End Select

        ' FocusingA.KeyDown gets the key before subscribers do, so anything it sets on e is
        ' already visible when ScrollBar_KeyDown is raised.
        FocusingA.KeyDown(sender, e)

        ' Subscribers receive the same KeyEventArgs that FocusingA just handled.
        RaiseEvent ScrollBar_KeyDown(sender, e, v_or_h)

        ' This is set unconditionally after subscribers return, so no KeyPress follows for this
        ' key whatever they did. In Windows Forms, setting SuppressKeyPress also sets Handled to
        ' True.
        e.SuppressKeyPress = True

    End Sub

#End Region

End Class
