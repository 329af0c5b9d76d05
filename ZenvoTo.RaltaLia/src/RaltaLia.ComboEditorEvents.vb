' Forwards the events of the embedded ComboBoxEditer to this control's own Editer_* events, adding
' a CellTypes tag taken from the combo box's DropDownStyle at the moment the event fires: DropDown
' maps to CellTypes.DropDown and DropDownList maps to CellTypes.DropDownList. Any other style,
' such as ComboBoxStyle.Simple, matches no Case, so nothing is raised for it. Most handlers only
' relay the event. A few also do their own work: resetting the cursor, copying the IME mode to
' TextBoxKeyPreview, routing keys through FocusingA, and either stepping the selection or passing
' the wheel on to OnMouseWheel. That work runs before the event is raised, except in KeyPress, so
' subscribers usually see arguments that have already been adjusted.
#Region "Imports"
Imports System.ComponentModel.Design
Imports System.Security.Permissions
#End Region

Partial Public Class RaltaLia
    Inherits System.Windows.Forms.UserControl

#Region "コンボボックスコンパネ"

#Region "ComboBoxEditer"
    ''' <summary>
    ''' Each forwarding handler reads DropDownStyle when it runs rather than caching it. Changing
    ''' the style at runtime therefore changes the CellTypes tag that later events carry. The sender
    ''' and event args are passed to subscribers unchanged.
    ''' </summary>
    Private Sub ComboBoxEditer_BackColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxEditer.BackColorChanged
        Select Case ComboBoxEditer.DropDownStyle
            Case ComboBoxStyle.DropDown
                RaiseEvent Editer_BackColorChanged(sender, e, CellTypes.DropDown)
            Case ComboBoxStyle.DropDownList
                RaiseEvent Editer_BackColorChanged(sender, e, CellTypes.DropDownList)
        End Select
    End Sub
    ''' <summary>
    ''' Click and MouseClick are relayed separately, so a subscriber to both receives two events for
    ''' one mouse click.
    ''' </summary>
    Private Sub ComboBoxEditer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxEditer.Click
        Select Case ComboBoxEditer.DropDownStyle
            Case ComboBoxStyle.DropDown
                RaiseEvent Editer_Click(sender, e, CellTypes.DropDown)
            Case ComboBoxStyle.DropDownList
                RaiseEvent Editer_Click(sender, e, CellTypes.DropDownList)
        End Select
    End Sub
    ''' <summary>
    ''' ContextMenuChanged and ContextMenuStripChanged are separate events, and each is relayed
    ''' under its own Editer_ event.
    ''' </summary>
    Private Sub ComboBoxEditer_ContextMenuChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxEditer.ContextMenuChanged
        Select Case ComboBoxEditer.DropDownStyle
            Case ComboBoxStyle.DropDown
                RaiseEvent Editer_ContextMenuChanged(sender, e, CellTypes.DropDown)
            Case ComboBoxStyle.DropDownList
                RaiseEvent Editer_ContextMenuChanged(sender, e, CellTypes.DropDownList)
        End Select
    End Sub
    Private Sub ComboBoxEditer_ContextMenuStripChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxEditer.ContextMenuStripChanged
        Select Case ComboBoxEditer.DropDownStyle
            Case ComboBoxStyle.DropDown
                RaiseEvent Editer_ContextMenuStripChanged(sender, e, CellTypes.DropDown)
            Case ComboBoxStyle.DropDownList
                RaiseEvent Editer_ContextMenuStripChanged(sender, e, CellTypes.DropDownList)
        End Select
    End Sub
    ''' <summary>
    ''' Raised when the combo box is disposed; the tag still comes from the DropDownStyle property
    ''' read at that point.
    ''' </summary>
    Private Sub ComboBoxEditer_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxEditer.Disposed
        Select Case ComboBoxEditer.DropDownStyle
            Case ComboBoxStyle.DropDown
                RaiseEvent Editer_Disposed(sender, e, CellTypes.DropDown)
            Case ComboBoxStyle.DropDownList
                RaiseEvent Editer_Disposed(sender, e, CellTypes.DropDownList)
        End Select
    End Sub
    ''' <summary>
    ''' The same DragEventArgs object reaches subscribers, so an Effect they set on it is the value
    ''' the drag operation sees after this handler returns.
    ''' </summary>
    Private Sub ComboBoxEditer_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles ComboBoxEditer.DragDrop
        Select Case ComboBoxEditer.DropDownStyle
            Case ComboBoxStyle.DropDown
                RaiseEvent Editer_DragDrop(sender, e, CellTypes.DropDown)
            Case ComboBoxStyle.DropDownList
                RaiseEvent Editer_DragDrop(sender, e, CellTypes.DropDownList)
        End Select
    End Sub
    ''' <summary>
    ''' A drop is only accepted if something sets e.Effect here or in DragOver, and this handler
    ''' sets nothing itself, so drop handling rests with Editer_DragEnter subscribers.
    ''' </summary>
    Private Sub ComboBoxEditer_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles ComboBoxEditer.DragEnter
        Select Case ComboBoxEditer.DropDownStyle
            Case ComboBoxStyle.DropDown
                RaiseEvent Editer_DragEnter(sender, e, CellTypes.DropDown)
            Case ComboBoxStyle.DropDownList
                RaiseEvent Editer_DragEnter(sender, e, CellTypes.DropDownList)
        End Select
    End Sub
    ''' <summary>
    ''' DragLeave carries plain EventArgs, so subscribers get no drag data or position here.
    ''' </summary>
    Private Sub ComboBoxEditer_DragLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxEditer.DragLeave
        Select Case ComboBoxEditer.DropDownStyle
            Case ComboBoxStyle.DropDown
                RaiseEvent Editer_DragLeave(sender, e, CellTypes.DropDown)
            Case ComboBoxStyle.DropDownList
                RaiseEvent Editer_DragLeave(sender, e, CellTypes.DropDownList)
        End Select
    End Sub
    ''' <summary>
    ''' DragOver fires repeatedly while the pointer moves, and each call re-reads DropDownStyle and
    ''' raises Editer_DragOver again.
    ''' </summary>
    Private Sub ComboBoxEditer_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles ComboBoxEditer.DragOver
        Select Case ComboBoxEditer.DropDownStyle
            Case ComboBoxStyle.DropDown
                RaiseEvent Editer_DragOver(sender, e, CellTypes.DropDown)
            Case ComboBoxStyle.DropDownList
                RaiseEvent Editer_DragOver(sender, e, CellTypes.DropDownList)
        End Select
    End Sub
    ''' <summary>
    ''' WinForms raises DrawItem only when the combo box's DrawMode is an owner-draw mode. In that
    ''' mode subscribers to Editer_DrawItem must paint the item from the DrawItemEventArgs
    ''' themselves.
    ''' </summary>
    Private Sub ComboBoxEditer_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles ComboBoxEditer.DrawItem
        Select Case ComboBoxEditer.DropDownStyle
            Case ComboBoxStyle.DropDown
                RaiseEvent Editer_DrawItem(sender, e, CellTypes.DropDown)
            Case ComboBoxStyle.DropDownList
                RaiseEvent Editer_DrawItem(sender, e, CellTypes.DropDownList)
        End Select
    End Sub
    ''' <summary>
    ''' Opening the list resets this control's cursor to Default before subscribers are told.
    ''' Whatever cursor the control showed before does not stay while the list is open.
    ''' </summary>
    Private Sub ComboBoxEditer_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxEditer.DropDown
        Me.Cursor = Cursors.Default
        Select Case ComboBoxEditer.DropDownStyle
            Case ComboBoxStyle.DropDown
                RaiseEvent Editer_DropDown(sender, e, CellTypes.DropDown)
            Case ComboBoxStyle.DropDownList
                RaiseEvent Editer_DropDown(sender, e, CellTypes.DropDownList)
        End Select
    End Sub
    ''' <summary>
    ''' DropDownClosed does not restore the previous cursor, so the cursor stays Default after the
    ''' list closes unless something else sets it.
    ''' </summary>
    Private Sub ComboBoxEditer_DropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxEditer.DropDownClosed
        Select Case ComboBoxEditer.DropDownStyle
            Case ComboBoxStyle.DropDown
                RaiseEvent Editer_DropDownClosed(sender, e, CellTypes.DropDown)
            Case ComboBoxStyle.DropDownList
                RaiseEvent Editer_DropDownClosed(sender, e, CellTypes.DropDownList)
        End Select
    End Sub
    ''' <summary>
    ''' Enter/Leave and GotFocus/LostFocus are relayed as separate pairs, so a subscriber to both
    ''' sees two notifications for one focus change.
    ''' </summary>
    Private Sub ComboBoxEditer_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxEditer.Enter
        Select Case ComboBoxEditer.DropDownStyle
            Case ComboBoxStyle.DropDown
                RaiseEvent Editer_Enter(sender, e, CellTypes.DropDown)
            Case ComboBoxStyle.DropDownList
                RaiseEvent Editer_Enter(sender, e, CellTypes.DropDownList)
        End Select
    End Sub
    ''' <summary>
    ''' Font and colour changes are only reported here; none of these handlers applies the change
    ''' anywhere else.
    ''' </summary>
    Private Sub ComboBoxEditer_FontChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxEditer.FontChanged
        Select Case ComboBoxEditer.DropDownStyle
            Case ComboBoxStyle.DropDown
                RaiseEvent Editer_FontChanged(sender, e, CellTypes.DropDown)
            Case ComboBoxStyle.DropDownList
                RaiseEvent Editer_FontChanged(sender, e, CellTypes.DropDownList)
        End Select
    End Sub
    Private Sub ComboBoxEditer_ForeColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxEditer.ForeColorChanged
        Select Case ComboBoxEditer.DropDownStyle
            Case ComboBoxStyle.DropDown
                RaiseEvent Editer_ForeColorChanged(sender, e, CellTypes.DropDown)
            Case ComboBoxStyle.DropDownList
                RaiseEvent Editer_ForeColorChanged(sender, e, CellTypes.DropDownList)
        End Select
    End Sub
    ''' <summary>
    ''' Subscribers can change e.UseDefaultCursors or Cursor.Current, because the
    ''' GiveFeedbackEventArgs object is the one the drag source uses.
    ''' </summary>
    Private Sub ComboBoxEditer_GiveFeedback(ByVal sender As Object, ByVal e As System.Windows.Forms.GiveFeedbackEventArgs) Handles ComboBoxEditer.GiveFeedback
        Select Case ComboBoxEditer.DropDownStyle
            Case ComboBoxStyle.DropDown
                RaiseEvent Editer_GiveFeedback(sender, e, CellTypes.DropDown)
            Case ComboBoxStyle.DropDownList
                RaiseEvent Editer_GiveFeedback(sender, e, CellTypes.DropDownList)
        End Select
    End Sub
    ''' <summary>
    ''' GotFocus fires after Enter for the same focus change, so Editer_GotFocus follows
    ''' Editer_Enter.
    ''' </summary>
    Private Sub ComboBoxEditer_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxEditer.GotFocus
        Select Case ComboBoxEditer.DropDownStyle
            Case ComboBoxStyle.DropDown
                RaiseEvent Editer_GotFocus(sender, e, CellTypes.DropDown)
            Case ComboBoxStyle.DropDownList
                RaiseEvent Editer_GotFocus(sender, e, CellTypes.DropDownList)
        End Select
    End Sub
    ''' <summary>
    ''' If a subscriber sets e.Handled to True, the help request is not passed further up the parent
    ''' chain.
    ''' </summary>
    Private Sub ComboBoxEditer_HelpRequested(ByVal sender As Object, ByVal e As System.Windows.Forms.HelpEventArgs) Handles ComboBoxEditer.HelpRequested
        Select Case ComboBoxEditer.DropDownStyle
            Case ComboBoxStyle.DropDown
                RaiseEvent Editer_HelpRequested(sender, e, CellTypes.DropDown)
            Case ComboBoxStyle.DropDownList
                RaiseEvent Editer_HelpRequested(sender, e, CellTypes.DropDownList)
        End Select
    End Sub
    ''' <summary>
    ''' The IME mode change is announced first and copied afterwards, so during
    ''' Editer_ImeModeChanged TextBoxKeyPreview still has its old ImeMode.
    ''' </summary>
    Private Sub ComboBoxEditer_ImeModeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxEditer.ImeModeChanged
        Select Case ComboBoxEditer.DropDownStyle
            Case ComboBoxStyle.DropDown
                RaiseEvent Editer_ImeModeChanged(sender, e, CellTypes.DropDown)
            Case ComboBoxStyle.DropDownList
                RaiseEvent Editer_ImeModeChanged(sender, e, CellTypes.DropDownList)
        End Select
        ' Keeps TextBoxKeyPreview on the same IME mode as the combo box, so switching between the
        ' two editors does not change the input method state.
        TextBoxKeyPreview.ImeMode = ComboBoxEditer.ImeMode
    End Sub
    ''' <summary>
    ''' How a key is handled depends on whether the list is open. With the list open the combo box
    ''' keeps the key; with it closed FocusingA gets the key and the combo box's own handling is
    ''' suppressed.
    ''' </summary>
    Private Sub ComboBoxEditer_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ComboBoxEditer.KeyDown
        If ComboBoxEditer.DroppedDown = True Then
            'ドロップダウンが開いているときはコンボボックス本体で処理
            e.Handled = False
        Else
            ' FocusingA.KeyDown sees the key first. Handled is then forced to True, overwriting
            ' whatever FocusingA set, so the combo box never acts on a key while the list is
            ' closed.
            FocusingA.KeyDown(sender, e)
            e.Handled = True
            ' F4 has just been marked handled, so the list is opened here in code. For example,
            ' pressing F4 with the list closed calls FocusingA.KeyDown, sets Handled to True, sets
            ' DroppedDown to True, and then raises Editer_KeyDown.
            If e.KeyCode = Keys.F4 Then
                ComboBoxEditer.DroppedDown = True
            End If
        End If

        ' Subscribers get e with Handled already decided: False if the list was open when the key
        ' arrived, True otherwise, including after F4 has just opened it.
        Select Case ComboBoxEditer.DropDownStyle
            Case ComboBoxStyle.DropDown
                RaiseEvent Editer_KeyDown(sender, e, CellTypes.DropDown)
            Case ComboBoxStyle.DropDownList
                RaiseEvent Editer_KeyDown(sender, e, CellTypes.DropDownList)
        End Select
    End Sub
    ''' <summary>
    ''' Unlike KeyDown and KeyUp, subscribers run before FocusingA here. A subscriber that changes
    ''' e.KeyChar or sets e.Handled therefore changes what FocusingA.KeyPress receives.
    ''' </summary>
    Private Sub ComboBoxEditer_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBoxEditer.KeyPress
        Select Case ComboBoxEditer.DropDownStyle
            Case ComboBoxStyle.DropDown
                RaiseEvent Editer_KeyPress(sender, e, CellTypes.DropDown)
            Case ComboBoxStyle.DropDownList
                RaiseEvent Editer_KeyPress(sender, e, CellTypes.DropDownList)
        End Select
        ' FocusingA gets every character, whether or not the list is open, because this handler
        ' has no DroppedDown check.
        FocusingA.KeyPress(sender, e)
    End Sub
    ''' <summary>
    ''' FocusingA.KeyUp runs before subscribers, but unlike KeyDown, Handled is not forced. The
    ''' key-up is not suppressed whatever the list state.
    ''' </summary>
    Private Sub ComboBoxEditer_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ComboBoxEditer.KeyUp
        FocusingA.KeyUp(sender, e)
        Select Case ComboBoxEditer.DropDownStyle
            Case ComboBoxStyle.DropDown
                RaiseEvent Editer_KeyUp(sender, e, CellTypes.DropDown)
            Case ComboBoxStyle.DropDownList
                RaiseEvent Editer_KeyUp(sender, e, CellTypes.DropDownList)
        End Select
    End Sub
    ''' <summary>
    ''' Leave fires before LostFocus when focus moves away, so Editer_Leave comes first.
    ''' </summary>
    Private Sub ComboBoxEditer_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxEditer.Leave
        Select Case ComboBoxEditer.DropDownStyle
            Case ComboBoxStyle.DropDown
                RaiseEvent Editer_Leave(sender, e, CellTypes.DropDown)
            Case ComboBoxStyle.DropDownList
                RaiseEvent Editer_Leave(sender, e, CellTypes.DropDownList)
        End Select
    End Sub
    ''' <summary>
    ''' Only announces the loss of focus; no editing state is committed or cleared here.
    ''' </summary>
    Private Sub ComboBoxEditer_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxEditer.LostFocus
        Select Case ComboBoxEditer.DropDownStyle
            Case ComboBoxStyle.DropDown
                RaiseEvent Editer_LostFocus(sender, e, CellTypes.DropDown)
            Case ComboBoxStyle.DropDownList
                RaiseEvent Editer_LostFocus(sender, e, CellTypes.DropDownList)
        End Select
    End Sub
    ''' <summary>
    ''' Fires when the combo box gains or loses mouse capture, for example while its list is being
    ''' opened or closed by mouse.
    ''' </summary>
    Private Sub ComboBoxEditer_MouseCaptureChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxEditer.MouseCaptureChanged
        Select Case ComboBoxEditer.DropDownStyle
            Case ComboBoxStyle.DropDown
                RaiseEvent Editer_MouseCaptureChanged(sender, e, CellTypes.DropDown)
            Case ComboBoxStyle.DropDownList
                RaiseEvent Editer_MouseCaptureChanged(sender, e, CellTypes.DropDownList)
        End Select
    End Sub
    ''' <summary>
    ''' MouseClick carries the button and position, which plain Click does not, so subscribers
    ''' needing coordinates should use this one.
    ''' </summary>
    Private Sub ComboBoxEditer_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ComboBoxEditer.MouseClick
        Select Case ComboBoxEditer.DropDownStyle
            Case ComboBoxStyle.DropDown
                RaiseEvent Editer_MouseClick(sender, e, CellTypes.DropDown)
            Case ComboBoxStyle.DropDownList
                RaiseEvent Editer_MouseClick(sender, e, CellTypes.DropDownList)
        End Select
    End Sub
    ''' <summary>
    ''' A double click also produces MouseClick events, so subscribers to both see more than one
    ''' event.
    ''' </summary>
    Private Sub ComboBoxEditer_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ComboBoxEditer.MouseDoubleClick
        Select Case ComboBoxEditer.DropDownStyle
            Case ComboBoxStyle.DropDown
                RaiseEvent Editer_MouseDoubleClick(sender, e, CellTypes.DropDown)
            Case ComboBoxStyle.DropDownList
                RaiseEvent Editer_MouseDoubleClick(sender, e, CellTypes.DropDownList)
        End Select
    End Sub
    ''' <summary>
    ''' MouseDown is relayed as is, and this handler does nothing to open or close the list itself.
    ''' </summary>
    Private Sub ComboBoxEditer_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ComboBoxEditer.MouseDown
        Select Case ComboBoxEditer.DropDownStyle
            Case ComboBoxStyle.DropDown
                RaiseEvent Editer_MouseDown(sender, e, CellTypes.DropDown)
            Case ComboBoxStyle.DropDownList
                RaiseEvent Editer_MouseDown(sender, e, CellTypes.DropDownList)
        End Select
    End Sub
    ''' <summary>
    ''' MouseEnter, MouseHover and MouseLeave carry plain EventArgs, so subscribers must read the
    ''' position from the control if they need it.
    ''' </summary>
    Private Sub ComboBoxEditer_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxEditer.MouseEnter
        Select Case ComboBoxEditer.DropDownStyle
            Case ComboBoxStyle.DropDown
                RaiseEvent Editer_MouseEnter(sender, e, CellTypes.DropDown)
            Case ComboBoxStyle.DropDownList
                RaiseEvent Editer_MouseEnter(sender, e, CellTypes.DropDownList)
        End Select
    End Sub
    ''' <summary>
    ''' MouseHover is raised once per hover, after the pointer has rested over the combo box.
    ''' </summary>
    Private Sub ComboBoxEditer_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxEditer.MouseHover
        Select Case ComboBoxEditer.DropDownStyle
            Case ComboBoxStyle.DropDown
                RaiseEvent Editer_MouseHover(sender, e, CellTypes.DropDown)
            Case ComboBoxStyle.DropDownList
                RaiseEvent Editer_MouseHover(sender, e, CellTypes.DropDownList)
        End Select
    End Sub
    ''' <summary>
    ''' MouseLeave fires when the pointer leaves the combo box's bounds.
    ''' </summary>
    Private Sub ComboBoxEditer_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxEditer.MouseLeave
        Select Case ComboBoxEditer.DropDownStyle
            Case ComboBoxStyle.DropDown
                RaiseEvent Editer_MouseLeave(sender, e, CellTypes.DropDown)
            Case ComboBoxStyle.DropDownList
                RaiseEvent Editer_MouseLeave(sender, e, CellTypes.DropDownList)
        End Select
    End Sub
    ''' <summary>
    ''' MouseMove fires for every pointer movement, each time re-reading DropDownStyle before
    ''' raising Editer_MouseMove.
    ''' </summary>
    Private Sub ComboBoxEditer_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ComboBoxEditer.MouseMove
        Select Case ComboBoxEditer.DropDownStyle
            Case ComboBoxStyle.DropDown
                RaiseEvent Editer_MouseMove(sender, e, CellTypes.DropDown)
            Case ComboBoxStyle.DropDownList
                RaiseEvent Editer_MouseMove(sender, e, CellTypes.DropDownList)
        End Select
    End Sub
    ''' <summary>
    ''' MouseUp pairs with the MouseDown above, and both carry the same button information.
    ''' </summary>
    Private Sub ComboBoxEditer_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ComboBoxEditer.MouseUp
        Select Case ComboBoxEditer.DropDownStyle
            Case ComboBoxStyle.DropDown
                RaiseEvent Editer_MouseUp(sender, e, CellTypes.DropDown)
            Case ComboBoxStyle.DropDownList
                RaiseEvent Editer_MouseUp(sender, e, CellTypes.DropDownList)
        End Select
    End Sub
    ''' <summary>
    ''' While the list is open, the wheel moves the selection by one item. While it is closed, the
    ''' combo box's own wheel handling is suppressed and the wheel goes to this control instead.
    ''' </summary>
    Private Sub ComboBoxEditer_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ComboBoxEditer.MouseWheel
        If ComboBoxEditer.DroppedDown = True Then
            'ドロップダウンが開いているときはコンボボックス本体で処理
            If e.Delta < 0 Then
                If ComboBoxEditer.SelectedIndex < ComboBoxEditer.Items.Count - 1 Then
                    ComboBoxEditer.SelectedIndex += 1
                End If
            Else
                If ComboBoxEditer.SelectedIndex > 0 Then
                    ComboBoxEditer.SelectedIndex -= 1
                End If
            End If
        Else
            ' WinForms raises MouseWheel with a HandledMouseEventArgs. Setting Handled stops the
            ' closed combo box from changing its selection on the wheel. The class's two-argument
            ' OnMouseWheel then handles the wheel for the surrounding control.
            CType(e, HandledMouseEventArgs).Handled = True
            OnMouseWheel(sender, e)
        End If
        ' Subscribers are told after the selection has already moved or the wheel has been passed
        ' on, so they see the new SelectedIndex.
        Select Case ComboBoxEditer.DropDownStyle
            Case ComboBoxStyle.DropDown
                RaiseEvent Editer_MouseWheel(sender, e, CellTypes.DropDown)
            Case ComboBoxStyle.DropDownList
                RaiseEvent Editer_MouseWheel(sender, e, CellTypes.DropDownList)
        End Select
    End Sub
    ''' <summary>
    ''' PreviewKeyDown fires before KeyDown. A subscriber that sets e.IsInputKey therefore affects
    ''' whether the key reaches the KeyDown handler above.
    ''' </summary>
    Private Sub ComboBoxEditer_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles ComboBoxEditer.PreviewKeyDown
        Select Case ComboBoxEditer.DropDownStyle
            Case ComboBoxStyle.DropDown
                RaiseEvent Editer_PreviewKeyDown(sender, e, CellTypes.DropDown)
            Case ComboBoxStyle.DropDownList
                RaiseEvent Editer_PreviewKeyDown(sender, e, CellTypes.DropDownList)
        End Select
    End Sub
    ''' <summary>
    ''' Subscribers fill in the help fields of QueryAccessibilityHelpEventArgs for accessibility
    ''' clients.
    ''' </summary>
    Private Sub ComboBoxEditer_QueryAccessibilityHelp(ByVal sender As Object, ByVal e As System.Windows.Forms.QueryAccessibilityHelpEventArgs) Handles ComboBoxEditer.QueryAccessibilityHelp
        Select Case ComboBoxEditer.DropDownStyle
            Case ComboBoxStyle.DropDown
                RaiseEvent Editer_QueryAccessibilityHelp(sender, e, CellTypes.DropDown)
            Case ComboBoxStyle.DropDownList
                RaiseEvent Editer_QueryAccessibilityHelp(sender, e, CellTypes.DropDownList)
        End Select
    End Sub
#End Region
#End Region

End Class
