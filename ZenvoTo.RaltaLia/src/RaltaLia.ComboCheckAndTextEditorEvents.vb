' Relays the events of the cell editors, a combo box, a check box and a text box, out as this
' control's own Editer_* events, each tagged with a CellTypes value naming the kind of editor that
' raised it. sender and e are passed on unchanged, so subscribers see the editor itself as sender
' and share the same event-args object, which lets them cancel or mark it. Most handlers only
' relay. Key events also go through FocusingA or Focusing, and wheel events go to OnMouseWheel,
' each in a set order relative to the relayed event. The text box's KeyDown replaces Ctrl+C,
' Ctrl+X and Ctrl+V with its own clipboard handling and passes Enter on single-line cells to
' Focusing.KeyDown.
Option Strict On
Option Explicit On
Option Infer Off

Imports System.Collections.Generic
Imports System.ComponentModel
Partial Public Class RaltaLia
    Inherits System.Windows.Forms.UserControl

# Region "Editer Events"

#Region "ComboBoxEditer"

    ''' <summary>
    ''' Combo box handlers read DropDownStyle at the moment the event fires, so one editor reports
    ''' as DropDown or DropDownList depending on how it is set up for the current cell. With
    ''' ComboBoxStyle.Simple no Case matches and nothing is raised.
    ''' </summary>
    Private Sub ComboBoxEditer_QueryContinueDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.QueryContinueDragEventArgs) Handles ComboBoxEditer.QueryContinueDrag
        Select Case ComboBoxEditer.DropDownStyle
            Case ComboBoxStyle.DropDown
                RaiseEvent Editer_QueryContinueDrag(sender, e, CellTypes.DropDown)
            Case ComboBoxStyle.DropDownList
                RaiseEvent Editer_QueryContinueDrag(sender, e, CellTypes.DropDownList)
        End Select
    End Sub
    ''' <summary>
    ''' SelectedIndexChanged also fires when the index is set from code. SelectionChangeCommitted
    ''' below fires only for a user's choice, so subscribers pick one of the two depending on
    ''' whether programmatic changes should count.
    ''' </summary>
    Private Sub ComboBoxEditer_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxEditer.SelectedIndexChanged
        Select Case ComboBoxEditer.DropDownStyle
            Case ComboBoxStyle.DropDown
                RaiseEvent Editer_SelectedIndexChanged(sender, e, CellTypes.DropDown)
            Case ComboBoxStyle.DropDownList
                RaiseEvent Editer_SelectedIndexChanged(sender, e, CellTypes.DropDownList)
        End Select
    End Sub
    Private Sub ComboBoxEditer_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxEditer.SelectedValueChanged
        Select Case ComboBoxEditer.DropDownStyle
            Case ComboBoxStyle.DropDown
                RaiseEvent Editer_SelectedValueChanged(sender, e, CellTypes.DropDown)
            Case ComboBoxStyle.DropDownList
                RaiseEvent Editer_SelectedValueChanged(sender, e, CellTypes.DropDownList)
        End Select
    End Sub
    ''' <summary>
    ''' WinForms raises SelectionChangeCommitted only when the user commits a new item from the
    ''' list, and before SelectedIndexChanged.
    ''' </summary>
    Private Sub ComboBoxEditer_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxEditer.SelectionChangeCommitted
        Select Case ComboBoxEditer.DropDownStyle
            Case ComboBoxStyle.DropDown
                RaiseEvent Editer_SelectionChangeCommitted(sender, e, CellTypes.DropDown)
            Case ComboBoxStyle.DropDownList
                RaiseEvent Editer_SelectionChangeCommitted(sender, e, CellTypes.DropDownList)
        End Select
    End Sub
    Private Sub ComboBoxEditer_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxEditer.TextChanged
        Select Case ComboBoxEditer.DropDownStyle
            Case ComboBoxStyle.DropDown
                RaiseEvent Editer_TextChanged(sender, e, CellTypes.DropDown)
            Case ComboBoxStyle.DropDownList
                RaiseEvent Editer_TextChanged(sender, e, CellTypes.DropDownList)
        End Select
    End Sub
    ''' <summary>
    ''' TextUpdate comes from user edits in the text portion of the combo box before the text is
    ''' shown. TextChanged above fires for any change, including ones made from code.
    ''' </summary>
    Private Sub ComboBoxEditer_TextUpdate(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxEditer.TextUpdate
        Select Case ComboBoxEditer.DropDownStyle
            Case ComboBoxStyle.DropDown
                RaiseEvent Editer_TextUpdate(sender, e, CellTypes.DropDown)
            Case ComboBoxStyle.DropDownList
                RaiseEvent Editer_TextUpdate(sender, e, CellTypes.DropDownList)
        End Select
    End Sub
    Private Sub ComboBoxEditer_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxEditer.Validated
        Select Case ComboBoxEditer.DropDownStyle
            Case ComboBoxStyle.DropDown
                RaiseEvent Editer_Validated(sender, e, CellTypes.DropDown)
            Case ComboBoxStyle.DropDownList
                RaiseEvent Editer_Validated(sender, e, CellTypes.DropDownList)
        End Select
    End Sub
    ''' <summary>
    ''' e is the same CancelEventArgs the combo box passes, so a subscriber that sets e.Cancel =
    ''' True stops validation and keeps focus in the editor.
    ''' </summary>
    Private Sub ComboBoxEditer_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ComboBoxEditer.Validating
        Select Case ComboBoxEditer.DropDownStyle
            Case ComboBoxStyle.DropDown
                RaiseEvent Editer_Validating(sender, e, CellTypes.DropDown)
            Case ComboBoxStyle.DropDownList
                RaiseEvent Editer_Validating(sender, e, CellTypes.DropDownList)
        End Select
    End Sub
    ''' <summary>
    ''' The tag is worked out from DropDownStyle at the time of showing or hiding. A style change
    ''' made just before hiding is what subscribers will see.
    ''' </summary>
    Private Sub ComboBoxEditer_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxEditer.VisibleChanged
        Select Case ComboBoxEditer.DropDownStyle
            Case ComboBoxStyle.DropDown
                RaiseEvent Editer_VisibleChanged(sender, e, CellTypes.DropDown)
            Case ComboBoxStyle.DropDownList
                RaiseEvent Editer_VisibleChanged(sender, e, CellTypes.DropDownList)
        End Select
    End Sub

#End Region


#Region "CheckBoxEditer"

    ''' <summary>
    ''' Check box handlers always pass CellTypes.CheckBox, with no style test, because this editor
    ''' has only the one kind.
    ''' </summary>
    Private Sub CheckBoxEditer_BackColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxEditer.BackColorChanged
        RaiseEvent Editer_BackColorChanged(sender, e, CellTypes.CheckBox)
    End Sub
    ''' <summary>
    ''' A click that toggles between Unchecked and Checked raises both this and
    ''' Editer_CheckStateChanged. A change between Checked and Indeterminate leaves Checked true and
    ''' raises only the CheckState one.
    ''' </summary>
    Private Sub CheckBoxEditer_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxEditer.CheckedChanged
        RaiseEvent Editer_CheckedChanged(sender, e, CellTypes.CheckBox)
    End Sub
    Private Sub CheckBoxEditer_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxEditer.CheckStateChanged
        RaiseEvent Editer_CheckStateChanged(sender, e, CellTypes.CheckBox)
    End Sub
    Private Sub CheckBoxEditer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxEditer.Click
        RaiseEvent Editer_Click(sender, e, CellTypes.CheckBox)
    End Sub
    Private Sub CheckBoxEditer_ContextMenuChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxEditer.ContextMenuChanged
        RaiseEvent Editer_ContextMenuChanged(sender, e, CellTypes.CheckBox)
    End Sub
    Private Sub CheckBoxEditer_ContextMenuStripChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxEditer.ContextMenuStripChanged
        RaiseEvent Editer_ContextMenuStripChanged(sender, e, CellTypes.CheckBox)
    End Sub
    ''' <summary>
    ''' Raised while the editor is being disposed, so sender is a control that is no longer usable
    ''' for further work.
    ''' </summary>
    Private Sub CheckBoxEditer_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxEditer.Disposed
        RaiseEvent Editer_Disposed(sender, e, CellTypes.CheckBox)
    End Sub
    Private Sub CheckBoxEditer_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles CheckBoxEditer.DragDrop
        RaiseEvent Editer_DragDrop(sender, e, CellTypes.CheckBox)
    End Sub
    Private Sub CheckBoxEditer_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles CheckBoxEditer.DragEnter
        RaiseEvent Editer_DragEnter(sender, e, CellTypes.CheckBox)
    End Sub
    Private Sub CheckBoxEditer_DragLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxEditer.DragLeave
        RaiseEvent Editer_DragLeave(sender, e, CellTypes.CheckBox)
    End Sub
    Private Sub CheckBoxEditer_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles CheckBoxEditer.DragOver
        RaiseEvent Editer_DragOver(sender, e, CellTypes.CheckBox)
    End Sub
    Private Sub CheckBoxEditer_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxEditer.Enter
        RaiseEvent Editer_Enter(sender, e, CellTypes.CheckBox)
    End Sub
    Private Sub CheckBoxEditer_FontChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxEditer.FontChanged
        RaiseEvent Editer_FontChanged(sender, e, CellTypes.CheckBox)
    End Sub
    Private Sub CheckBoxEditer_ForeColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxEditer.ForeColorChanged
        RaiseEvent Editer_ForeColorChanged(sender, e, CellTypes.CheckBox)
    End Sub
    Private Sub CheckBoxEditer_GiveFeedback(ByVal sender As Object, ByVal e As System.Windows.Forms.GiveFeedbackEventArgs) Handles CheckBoxEditer.GiveFeedback
        RaiseEvent Editer_GiveFeedback(sender, e, CellTypes.CheckBox)
    End Sub
    Private Sub CheckBoxEditer_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxEditer.GotFocus
        RaiseEvent Editer_GotFocus(sender, e, CellTypes.CheckBox)
    End Sub
    Private Sub CheckBoxEditer_HelpRequested(ByVal sender As Object, ByVal e As System.Windows.Forms.HelpEventArgs) Handles CheckBoxEditer.HelpRequested
        RaiseEvent Editer_HelpRequested(sender, e, CellTypes.CheckBox)
    End Sub
    ''' <summary>
    ''' FocusingA.KeyDown gets the key before subscribers do, so any change it makes to e, such as
    ''' Handled, is already visible to Editer_KeyDown handlers.
    ''' </summary>
    Private Sub CheckBoxEditer_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CheckBoxEditer.KeyDown
        FocusingA.KeyDown(sender, e)
        RaiseEvent Editer_KeyDown(sender, e, CellTypes.CheckBox)
    End Sub
    ''' <summary>
    ''' The order here is the reverse of KeyDown: subscribers run first, then FocusingA.KeyPress
    ''' receives the same e, including any KeyChar or Handled change a subscriber made.
    ''' </summary>
    Private Sub CheckBoxEditer_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles CheckBoxEditer.KeyPress
        RaiseEvent Editer_KeyPress(sender, e, CellTypes.CheckBox)
        FocusingA.KeyPress(sender, e)
    End Sub
    ''' <summary>
    ''' As with KeyDown, FocusingA.KeyUp runs before the relayed event.
    ''' </summary>
    Private Sub CheckBoxEditer_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CheckBoxEditer.KeyUp
        FocusingA.KeyUp(sender, e)
        RaiseEvent Editer_KeyUp(sender, e, CellTypes.CheckBox)
    End Sub
    Private Sub CheckBoxEditer_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxEditer.Leave
        RaiseEvent Editer_Leave(sender, e, CellTypes.CheckBox)
    End Sub
    Private Sub CheckBoxEditer_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxEditer.LostFocus
        RaiseEvent Editer_LostFocus(sender, e, CellTypes.CheckBox)
    End Sub
    Private Sub CheckBoxEditer_MouseCaptureChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxEditer.MouseCaptureChanged
        RaiseEvent Editer_MouseCaptureChanged(sender, e, CellTypes.CheckBox)
    End Sub
    Private Sub CheckBoxEditer_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles CheckBoxEditer.MouseClick
        RaiseEvent Editer_MouseClick(sender, e, CellTypes.CheckBox)
    End Sub
    Private Sub CheckBoxEditer_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles CheckBoxEditer.MouseDown
        RaiseEvent Editer_MouseDown(sender, e, CellTypes.CheckBox)
    End Sub
    Private Sub CheckBoxEditer_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxEditer.MouseEnter
        RaiseEvent Editer_MouseEnter(sender, e, CellTypes.CheckBox)
    End Sub
    Private Sub CheckBoxEditer_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxEditer.MouseHover
        RaiseEvent Editer_MouseHover(sender, e, CellTypes.CheckBox)
    End Sub
    Private Sub CheckBoxEditer_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxEditer.MouseLeave
        RaiseEvent Editer_MouseLeave(sender, e, CellTypes.CheckBox)
    End Sub
    Private Sub CheckBoxEditer_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles CheckBoxEditer.MouseMove
        RaiseEvent Editer_MouseMove(sender, e, CellTypes.CheckBox)
    End Sub
    Private Sub CheckBoxEditer_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles CheckBoxEditer.MouseUp
        RaiseEvent Editer_MouseUp(sender, e, CellTypes.CheckBox)
    End Sub
    ''' <summary>
    ''' The two-argument OnMouseWheel is called before raising, so the control's own wheel handling
    ''' happens whether or not anyone subscribes to Editer_MouseWheel.
    ''' </summary>
    Private Sub CheckBoxEditer_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles CheckBoxEditer.MouseWheel
        OnMouseWheel(sender, e)
        RaiseEvent Editer_MouseWheel(sender, e, CellTypes.CheckBox)
    End Sub
    Private Sub CheckBoxEditer_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles CheckBoxEditer.PreviewKeyDown
        RaiseEvent Editer_PreviewKeyDown(sender, e, CellTypes.CheckBox)
    End Sub
    Private Sub CheckBoxEditer_QueryAccessibilityHelp(ByVal sender As Object, ByVal e As System.Windows.Forms.QueryAccessibilityHelpEventArgs) Handles CheckBoxEditer.QueryAccessibilityHelp
        RaiseEvent Editer_QueryAccessibilityHelp(sender, e, CellTypes.CheckBox)
    End Sub
    Private Sub CheckBoxEditer_QueryContinueDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.QueryContinueDragEventArgs) Handles CheckBoxEditer.QueryContinueDrag
        RaiseEvent Editer_QueryContinueDrag(sender, e, CellTypes.CheckBox)
    End Sub
    Private Sub CheckBoxEditer_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxEditer.TextChanged
        RaiseEvent Editer_TextChanged(sender, e, CellTypes.CheckBox)
    End Sub
    Private Sub CheckBoxEditer_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxEditer.Validated
        RaiseEvent Editer_Validated(sender, e, CellTypes.CheckBox)
    End Sub
    ''' <summary>
    ''' As with the combo box, a subscriber setting e.Cancel = True keeps focus in the check box
    ''' editor.
    ''' </summary>
    Private Sub CheckBoxEditer_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles CheckBoxEditer.Validating
        RaiseEvent Editer_Validating(sender, e, CellTypes.CheckBox)
    End Sub
    ''' <summary>
    ''' VisibleChanged fires both when the editor is shown for a cell and when it is hidden;
    ''' subscribers tell the two apart through the sender's Visible property.
    ''' </summary>
    Private Sub CheckBoxEditer_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxEditer.VisibleChanged
        RaiseEvent Editer_VisibleChanged(sender, e, CellTypes.CheckBox)
    End Sub

#End Region


#Region "TextBoxEditer"

    ''' <summary>
    ''' Text box handlers always pass CellTypes.TextBox.
    ''' </summary>
    Private Sub TextBoxEditer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxEditer.Click
        RaiseEvent Editer_Click(sender, e, CellTypes.TextBox)
    End Sub
    ''' <summary>
    ''' Handles Ctrl+C, Ctrl+X and Ctrl+V itself, using plain text only. It sends Enter on
    ''' single-line cells to Focusing.KeyDown. It then relays every key, including the overridden
    ''' ones, so Editer_KeyDown subscribers see e after those changes, for example with
    ''' SuppressKeyPress already set for ^V.
    ''' </summary>
    Private Sub TextBoxEditer_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBoxEditer.KeyDown
        ' The shortcuts are rewritten only while TextBoxEditer itself has focus. Ctrl with any
        ' other key falls through the Select without action, and because this is If/ElseIf,
        ' Ctrl+Enter never reaches Focusing.KeyDown.
        If e.Control AndAlso TextBoxEditer.Focused Then
            '-----------------TextBoxEditerの場合上書き-----------------'
            Select Case e.KeyCode
                Case Keys.C '^C
                    ' With nothing selected, ^C does nothing and the clipboard keeps its previous
                    ' contents.
                    If TextBoxEditer.SelectionLength > 0 Then
                        System.Windows.Forms.Clipboard.SetData(DataFormats.Text, TextBoxEditer.SelectedText)
                    End If
                Case Keys.X '^X
                    If TextBoxEditer.SelectionLength > 0 Then
                        ' The start is saved before Text is assigned, because assigning Text can
                        ' move the caret. For example, "abcdef" with start 1 and length 3 copies
                        ' "bcd", leaves "aef", and puts the caret back at 1, where the cut text
                        ' was.
                        Dim SelectionStart As Integer = TextBoxEditer.SelectionStart
                        System.Windows.Forms.Clipboard.SetData(DataFormats.Text, TextBoxEditer.SelectedText)
                        TextBoxEditer.Text = TextBoxEditer.Text.Remove(TextBoxEditer.SelectionStart, TextBoxEditer.SelectionLength)
                        TextBoxEditer.SelectionStart = SelectionStart
                    End If
                Case Keys.V '^V
                    ' Paste at the caret with no selection. For example, "abc" with the caret at 1
                    ' and clipboard "XY" becomes "aXYbc" with the caret at 1 + 2 = 3, just after
                    ' the pasted text.
                    If TextBoxEditer.SelectionLength = 0 Then
                        Dim SelectionStart As Integer = TextBoxEditer.SelectionStart
                        Dim AppendText As String = System.Windows.Forms.Clipboard.GetText
                        TextBoxEditer.Text = TextBoxEditer.Text.Insert(TextBoxEditer.SelectionStart, AppendText)
                        TextBoxEditer.SelectionStart = SelectionStart + AppendText.Length
                    Else
                        ' Paste over a selection: remove the selected text first, then insert at
                        ' the saved start. For example, "abcdef" with start 2, length 2 ("cd") and
                        ' clipboard "XY" gives "abef", then "abXYef", with the caret at 2 + 2 = 4.
                        Dim SelectionStart As Integer = TextBoxEditer.SelectionStart
                        Dim AppendText As String = System.Windows.Forms.Clipboard.GetText
                        TextBoxEditer.Text = TextBoxEditer.Text.Remove(TextBoxEditer.SelectionStart, TextBoxEditer.SelectionLength)
                        ' The saved SelectionStart is used here because the previous Text
                        ' assignment may already have moved the caret.
                        TextBoxEditer.Text = TextBoxEditer.Text.Insert(SelectionStart, AppendText)
                        TextBoxEditer.SelectionStart = SelectionStart + AppendText.Length
                    End If
                    ' Only ^V sets SuppressKeyPress, which also marks e as handled, so no KeyPress
                    ' for it reaches TextBoxEditer_KeyPress or FocusingA.KeyPress. ^C and ^X leave
                    ' e unchanged.
                    e.SuppressKeyPress = True
            End Select
        ElseIf e.KeyCode = Keys.Return AndAlso Not Cell(Focusing.Row, Focusing.Col).MultiLine Then
            Focusing.KeyDown(sender, e)
        End If
        ' Raised for every key, after the shortcut and Return handling above have run.
        RaiseEvent Editer_KeyDown(sender, e, CellTypes.TextBox)
    End Sub
    ''' <summary>
    ''' As with the check box, FocusingA.KeyUp runs before subscribers see the key.
    ''' </summary>
    Private Sub TextBoxEditer_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBoxEditer.KeyUp
        FocusingA.KeyUp(sender, e)
        RaiseEvent Editer_KeyUp(sender, e, CellTypes.TextBox)
    End Sub
    ''' <summary>
    ''' Same order as the check box: the control's wheel handling runs first, then the event is
    ''' relayed.
    ''' </summary>
    Private Sub TextBoxEditer_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBoxEditer.MouseWheel
        OnMouseWheel(sender, e)
        RaiseEvent Editer_MouseWheel(sender, e, CellTypes.TextBox)
    End Sub
    Private Sub TextBoxEditer_BackColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxEditer.BackColorChanged
        RaiseEvent Editer_BackColorChanged(sender, e, CellTypes.TextBox)
    End Sub
    Private Sub TextBoxEditer_ContextMenuChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxEditer.ContextMenuChanged
        RaiseEvent Editer_ContextMenuChanged(sender, e, CellTypes.TextBox)
    End Sub
    Private Sub TextBoxEditer_ContextMenuStripChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxEditer.ContextMenuStripChanged
        RaiseEvent Editer_ContextMenuStripChanged(sender, e, CellTypes.TextBox)
    End Sub
    Private Sub TextBoxEditer_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxEditer.Disposed
        RaiseEvent Editer_Disposed(sender, e, CellTypes.TextBox)
    End Sub
    ''' <summary>
    ''' Only the text box relays DoubleClick here, tagged TextBox, so a subscriber keyed on
    ''' CellTypes will never get a CheckBox double click from this file.
    ''' </summary>
    Private Sub TextBoxEditer_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxEditer.DoubleClick
        RaiseEvent Editer_DoubleClick(sender, e, CellTypes.TextBox)
    End Sub
    Private Sub TextBoxEditer_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles TextBoxEditer.DragDrop
        RaiseEvent Editer_DragDrop(sender, e, CellTypes.TextBox)
    End Sub
    Private Sub TextBoxEditer_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles TextBoxEditer.DragEnter
        RaiseEvent Editer_DragEnter(sender, e, CellTypes.TextBox)
    End Sub
    Private Sub TextBoxEditer_DragLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxEditer.DragLeave
        RaiseEvent Editer_DragLeave(sender, e, CellTypes.TextBox)
    End Sub
    Private Sub TextBoxEditer_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles TextBoxEditer.DragOver
        RaiseEvent Editer_DragOver(sender, e, CellTypes.TextBox)
    End Sub
    ''' <summary>
    ''' Enter and GotFocus are relayed as separate events, so a subscriber to both is called twice
    ''' when the editor gains focus.
    ''' </summary>
    Private Sub TextBoxEditer_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxEditer.Enter
        RaiseEvent Editer_Enter(sender, e, CellTypes.TextBox)
    End Sub
    Private Sub TextBoxEditer_FontChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxEditer.FontChanged
        RaiseEvent Editer_FontChanged(sender, e, CellTypes.TextBox)
    End Sub
    Private Sub TextBoxEditer_ForeColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxEditer.ForeColorChanged
        RaiseEvent Editer_ForeColorChanged(sender, e, CellTypes.TextBox)
    End Sub
    Private Sub TextBoxEditer_GiveFeedback(ByVal sender As Object, ByVal e As System.Windows.Forms.GiveFeedbackEventArgs) Handles TextBoxEditer.GiveFeedback
        RaiseEvent Editer_GiveFeedback(sender, e, CellTypes.TextBox)
    End Sub
    Private Sub TextBoxEditer_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxEditer.GotFocus
        RaiseEvent Editer_GotFocus(sender, e, CellTypes.TextBox)
    End Sub
    Private Sub TextBoxEditer_HelpRequested(ByVal sender As Object, ByVal e As System.Windows.Forms.HelpEventArgs) Handles TextBoxEditer.HelpRequested
        RaiseEvent Editer_HelpRequested(sender, e, CellTypes.TextBox)
    End Sub
    ''' <summary>
    ''' Subscribers run before FocusingA.KeyPress and can change e.KeyChar or e.Handled before it
    ''' sees the key. A ^V keystroke never arrives here because KeyDown suppresses its KeyPress.
    ''' </summary>
    Private Sub TextBoxEditer_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBoxEditer.KeyPress
        RaiseEvent Editer_KeyPress(sender, e, CellTypes.TextBox)
        FocusingA.KeyPress(sender, e)
    End Sub
    ''' <summary>
    ''' Leave and LostFocus are both relayed, so a subscriber to both is called twice when focus
    ''' moves out of the text box.
    ''' </summary>
    Private Sub TextBoxEditer_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxEditer.Leave
        RaiseEvent Editer_Leave(sender, e, CellTypes.TextBox)
    End Sub
    Private Sub TextBoxEditer_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxEditer.LostFocus
        RaiseEvent Editer_LostFocus(sender, e, CellTypes.TextBox)
    End Sub
    ''' <summary>
    ''' MouseCaptureChanged fires when the text box gains or loses mouse capture, for example at the
    ''' end of a drag-select. It is relayed unchanged with the TextBox tag.
    ''' </summary>
    Private Sub TextBoxEditer_MouseCaptureChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxEditer.MouseCaptureChanged
        RaiseEvent Editer_MouseCaptureChanged(sender, e, CellTypes.TextBox)
    End Sub

#End Region

# End Region
End Class
