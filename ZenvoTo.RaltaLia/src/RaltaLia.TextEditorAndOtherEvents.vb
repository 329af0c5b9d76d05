' Forwards events from the control's inner parts to the host as the control's own public events,
' and runs the built-in context menu commands. Events from the inner text box editor go out with
' CellTypes.TextBox added, while events from the print document and the tooltip label go out
' unchanged, after any internal handling those need. A context menu click first works out the
' focused cell area, then lets the host cancel before the built-in action for that menu item runs.
' Keystrokes on TextBoxKeyPreview go to FocusingA, and the IME mode is kept the same across the
' key preview box and both editors. The delegates at the end give the signatures of the control's
' public events.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.Windows.Forms
Imports ZenvoTo.RaltaLia.Infrastructure

Partial Public Class RaltaLia
    Inherits System.Windows.Forms.UserControl

#Region "イベント伝達：TextBoxEditer"

    ''' <summary>
    ''' Each TextBoxEditer handler passes the inner text box as sender, not Me, and adds
    ''' CellTypes.TextBox so a host that handles several editor kinds through one event can tell
    ''' which editor raised it.
    ''' </summary>
    Private Sub TextBoxEditer_MouseClick(ByVal sender As Object, ByVal e As MouseEventArgs) Handles TextBoxEditer.MouseClick
        RaiseEvent Editer_MouseClick(sender, e, CellTypes.TextBox)
    End Sub

    Private Sub TextBoxEditer_MouseDoubleClick(ByVal sender As Object, ByVal e As MouseEventArgs) Handles TextBoxEditer.MouseDoubleClick
        RaiseEvent Editer_MouseDoubleClick(sender, e, CellTypes.TextBox)
    End Sub

    Private Sub TextBoxEditer_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles TextBoxEditer.MouseDown
        RaiseEvent Editer_MouseDown(sender, e, CellTypes.TextBox)
    End Sub

    Private Sub TextBoxEditer_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxEditer.MouseEnter
        RaiseEvent Editer_MouseEnter(sender, e, CellTypes.TextBox)
    End Sub

    Private Sub TextBoxEditer_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxEditer.MouseHover
        RaiseEvent Editer_MouseHover(sender, e, CellTypes.TextBox)
    End Sub

    Private Sub TextBoxEditer_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxEditer.MouseLeave
        RaiseEvent Editer_MouseLeave(sender, e, CellTypes.TextBox)
    End Sub

    Private Sub TextBoxEditer_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles TextBoxEditer.MouseMove
        RaiseEvent Editer_MouseMove(sender, e, CellTypes.TextBox)
    End Sub

    Private Sub TextBoxEditer_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles TextBoxEditer.MouseUp
        RaiseEvent Editer_MouseUp(sender, e, CellTypes.TextBox)
    End Sub

    Private Sub TextBoxEditer_PreviewKeyDown(ByVal sender As Object, ByVal e As PreviewKeyDownEventArgs) Handles TextBoxEditer.PreviewKeyDown
        RaiseEvent Editer_PreviewKeyDown(sender, e, CellTypes.TextBox)
    End Sub

    Private Sub TextBoxEditer_QueryAccessibilityHelp(ByVal sender As Object, ByVal e As QueryAccessibilityHelpEventArgs) Handles TextBoxEditer.QueryAccessibilityHelp
        RaiseEvent Editer_QueryAccessibilityHelp(sender, e, CellTypes.TextBox)
    End Sub

    Private Sub TextBoxEditer_QueryContinueDrag(ByVal sender As Object, ByVal e As QueryContinueDragEventArgs) Handles TextBoxEditer.QueryContinueDrag
        RaiseEvent Editer_QueryContinueDrag(sender, e, CellTypes.TextBox)
    End Sub

    Private Sub TextBoxEditer_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxEditer.TextChanged
        RaiseEvent Editer_TextChanged(sender, e, CellTypes.TextBox)
    End Sub

    Private Sub TextBoxEditer_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxEditer.Validated
        RaiseEvent Editer_Validated(sender, e, CellTypes.TextBox)
    End Sub

    ''' <summary>
    ''' The same CancelEventArgs object goes to the host, so a host that sets Cancel to True stops
    ''' the text box from losing focus, as normal WinForms validation does.
    ''' </summary>
    Private Sub TextBoxEditer_Validating(ByVal sender As Object, ByVal e As CancelEventArgs) Handles TextBoxEditer.Validating
        RaiseEvent Editer_Validating(sender, e, CellTypes.TextBox)
    End Sub

    Private Sub TextBoxEditer_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxEditer.VisibleChanged
        RaiseEvent Editer_VisibleChanged(sender, e, CellTypes.TextBox)
    End Sub

#End Region

#Region "イベント伝達：PrintDocument"

    ''' <summary>
    ''' The PrintDocument handlers forward each print stage to the host, and two of them also do
    ''' work of their own.
    ''' </summary>
    Private Sub OnPrintDocument_BeginPrintA(ByVal sender As Object, ByVal e As PrintEventArgs) Handles PrintDocument.BeginPrint
        RaiseEvent PrintDocument_BeginPrint(sender, e)
    End Sub

    Private Sub OnPrintDocument_DisposedA(ByVal sender As Object, ByVal e As EventArgs) Handles PrintDocument.Disposed
        RaiseEvent PrintDocument_Disposed(sender, e)
    End Sub

    Private Sub OnPrintDocument_EndPrintA(ByVal sender As Object, ByVal e As PrintEventArgs) Handles PrintDocument.EndPrint
        ' Component.Dispose raises Disposed, which the handler above forwards, so the host gets
        ' PrintDocument_Disposed before PrintDocument_EndPrint and receives an already disposed
        ' sender in EndPrint.
        PrintDocument.Dispose()
        RaiseEvent PrintDocument_EndPrint(sender, e)
    End Sub

    Private Sub OnPrintDocument_PrintPageA(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument.PrintPage
        ' The host's PrintPage handler runs before PrintingA draws the grid page, so anything the
        ' host draws on e.Graphics lies under the grid content on the same page.
        RaiseEvent PrintDocument_PrintPage(sender, e)
        PrintingA.PrintPage(sender, e)
    End Sub

    Private Sub OnPrintDocument_QueryPageSettingsA(ByVal sender As Object, ByVal e As System.Drawing.Printing.QueryPageSettingsEventArgs) Handles PrintDocument.QueryPageSettings
        RaiseEvent PrintDocument_QueryPageSettings(sender, e)
    End Sub

#End Region

#Region "イベント伝達：CellToolTip()"

    ''' <summary>
    ''' The shared tooltip label's events, passed on to the host.
    ''' </summary>
    Private Sub OnCellToolTip_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LabelToolTip.Click
        ' The tooltip is hidden before the host is told about the click, so the host already sees
        ' it hidden.
        CellToolTipA.Hide()
        RaiseEvent CellToolTip_Click(sender, e)
    End Sub

    Private Sub OnCellToolTip_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles LabelToolTip.GotFocus
        RaiseEvent CellToolTip_GotFocus(sender, e)
    End Sub

    Private Sub OnCellToolTip_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles LabelToolTip.LostFocus
        RaiseEvent CellToolTip_LostFocus(sender, e)
    End Sub

    Private Sub OnCellToolTip_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LabelToolTip.VisibleChanged
        ' CellToolTipA updates its own state before the host's VisibleChanged handler runs.
        CellToolTipA.CellToolTip_VisibleChanged()
        RaiseEvent CellToolTip_VisibleChanged(sender, e)
    End Sub

#End Region

#Region "イベント伝達：ContextMenuStrip_Click"

    ''' <summary>
    ''' Builds the event arguments from the focused range, raises ContextMenuStrip_Click, and runs
    ''' the built-in command named by the menu item unless the host cancelled it. The sender must be
    ''' a ToolStripMenuItem, or the CType casts throw.
    ''' </summary>
    Friend Sub OnContextMenuStrip_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim EventArgsR As New ContextMenuStripClickEventArgs(Me)
        'マージ情報
        With CType(sender, System.Windows.Forms.ToolStripMenuItem)

            With EventArgsR
                ' The start corner comes straight from the focus. The end corner comes from
                ' DicMerge for the focus end cell and is widened to the merge end when that cell
                ' is merged. For example, focus (2,3)-(4,5) where (4,5) is merged out to (5,6)
                ' gives CellArea (2,3)-(5,6).
                .CellArea.Row1 = FocusingA.IndexForPos.Row1
                .CellArea.Col1 = FocusingA.IndexForPos.Col1
                Dim MergeInfo As MergeInfo = DicMerge.GetValue(FocusingA.IndexForPos.Row2, FocusingA.IndexForPos.Col2)
                If MergeInfo.IsMerged Then
                    .CellArea.Row2 = MergeInfo.MergeRow
                    .CellArea.Col2 = MergeInfo.MergeCol
                Else
                    .CellArea.Row2 = FocusingA.IndexForPos.Row2
                    .CellArea.Col2 = FocusingA.IndexForPos.Col2
                End If
                .Name = CType(sender, System.Windows.Forms.ToolStripMenuItem).Name
                .Text = CType(sender, System.Windows.Forms.ToolStripMenuItem).Text
                ' CancelA is reset before the event and read after RaiseEvent returns. This works
                ' because handlers run one after another on this thread, so a host that sets
                ' CancelA to True stops the built-in command.
                .CanCancelA = True
                .CancelA = False
                'イベント伝達
                RaiseEvent ContextMenuStrip_Click(sender, EventArgsR)
                ' When the host cancels, nothing else happens, and any work for the click is left
                ' to the host.
                If .CancelA Then
                    'キャンセル時は処理しない
                Else
                    ' Commands are chosen by the item's Name, not its Text. There is no Case Else,
                    ' so any item with another name only raises the event.
                    Select Case CType(sender, System.Windows.Forms.ToolStripMenuItem).Name
                        Case "Adjust"
                            DrawingA.WidthAdjust()
                        Case "Cut"
                            FocusingA.CutCopy(FocusingA.IndexForPos, Infrastructure.Focusing.CutCopyRect.CutCopy.Cut)
                        Case "Copy"
                            FocusingA.CutCopy(FocusingA.IndexForPos, Infrastructure.Focusing.CutCopyRect.CutCopy.Copy)
                        Case "Paste"
                            FocusingA.Paste(FocusingA.IndexForPos)
                        Case "AddRow"
                            ' The editor is hidden before the grid changes. Row2 - Row1 + 1 rows
                            ' are added at Row1, so focus on rows 3 to 5 adds 3 rows at index 3,
                            ' and the whole grid is then redrawn.
                            FocusingA.HideEditer(True)
                            Row(FocusingA.IndexForPos.Row1).Add(FocusingA.IndexForPos.Row2 - FocusingA.IndexForPos.Row1 + 1)
                            DrawingA.Draw()
                        Case "AddCol"
                            FocusingA.HideEditer(True)
                            Col(FocusingA.IndexForPos.Col1).Add(FocusingA.IndexForPos.Col2 - FocusingA.IndexForPos.Col1 + 1)
                            DrawingA.Draw()
                        Case "DelRow"
                            ' The end check must run before Remove because DicGrid.Rows shrinks
                            ' afterwards. With 10 rows and focus on rows 7 to 9, Row2 = 9 = Rows -
                            ' 1 is true, and after removal only rows 0 to 6 remain, so focus is
                            ' cleared instead of pointing past the end.
                            Dim IsRowEnd As Boolean = FocusingA.IndexForPos.Row2 = DicGrid.Rows - 1
                            FocusingA.HideEditer(True)
                            Row(FocusingA.IndexForPos.Row1, FocusingA.IndexForPos.Row2).Remove()
                            If IsRowEnd Then FocusingA.SetNoFocus()
                            DrawingA.Draw()
                        Case "DelCol"
                            ' The same check as for rows is applied to columns. If the removed
                            ' block reached the last column, no column is left at the focus index,
                            ' so focus is cleared.
                            Dim IsColEnd As Boolean = FocusingA.IndexForPos.Col2 = DicGrid.Cols - 1
                            FocusingA.HideEditer(True)
                            Col(FocusingA.IndexForPos.Col1, FocusingA.IndexForPos.Col2).Remove()
                            If IsColEnd Then FocusingA.SetNoFocus()
                            DrawingA.Draw()
                        Case "Comment"
                            ' Comment commands use only the top-left focused cell, not the
                            ' merge-widened CellArea built for the event.
                            MouseA.CommentPopUp.ShowByIndex(FocusingA.IndexForPos.Row1, FocusingA.IndexForPos.Col1)
                        Case "DelComment"
                            DicValComment.Delete(FocusingA.IndexForPos.Row1, FocusingA.IndexForPos.Col1)
                            DrawingA.Draw()
                    End Select
                End If
            End With
        End With
    End Sub
#End Region

#Region "イベント伝達：KeyPreview_Editer"

    Private Sub TextBoxKeyPreview_ImeModeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxKeyPreview.ImeModeChanged
        ' A new IME mode on the key preview box is copied to both editors and kept in
        ' LastImeModeA, so the next editor opened starts in the mode the user last chose.
        TextBoxEditer.ImeMode = TextBoxKeyPreview.ImeMode
        ComboBoxEditer.ImeMode = TextBoxKeyPreview.ImeMode
        LastImeModeA = TextBoxKeyPreview.ImeMode
    End Sub

    Private Sub TextBoxKeyPreview_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBoxKeyPreview.KeyDown
        ' Key events on TextBoxKeyPreview are handled by FocusingA, which gets the original sender
        ' and arguments, and they are not raised to the host here.
        FocusingA.KeyDown(sender, e)
    End Sub

    Private Sub TextBoxKeyPreview_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBoxKeyPreview.KeyPress
        FocusingA.KeyPress(sender, e)
    End Sub

    Private Sub TextBoxKeyPreview_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBoxKeyPreview.KeyUp
        FocusingA.KeyUp(sender, e)
    End Sub

#End Region

#Region "イベント伝達：Clipboard"

    ''' <summary>
    ''' These Friend methods exist because RaiseEvent is allowed only inside the declaring class, so
    ''' other classes in the assembly call them to raise the public Clipboard events.
    ''' </summary>
    Friend Sub OnClipboard_Cut(ByVal sender As Object, ByVal e As CellsEventArgs)
        RaiseEvent Clipboard_Cut(sender, e)
    End Sub

    Friend Sub OnClipboard_Copy(ByVal sender As Object, ByVal e As CellsEventArgs)
        RaiseEvent Clipboard_Copy(sender, e)
    End Sub

    Friend Sub OnClipboard_Paste(ByVal sender As Object, ByVal e As CellsEventArgs)
        RaiseEvent Clipboard_Paste(sender, e)
    End Sub

    Friend Sub OnClipboard_Exit(ByVal sender As Object, ByVal e As CellsEventArgs)
        RaiseEvent Clipboard_Exit(sender, e)
    End Sub

#End Region

    ''' <summary>
    ''' The host is told first, and then the mode is copied to TextBoxKeyPreview. Its ImeModeChanged
    ''' handler above then copies the mode to both editors and LastImeModeA, so one change in the
    ''' text box editor brings all of them into line.
    ''' </summary>
    Private Sub TextBoxEditer_ImeModeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxEditer.ImeModeChanged
        RaiseEvent Editer_ImeModeChanged(sender, e, CellTypes.TextBox)
        TextBoxKeyPreview.ImeMode = TextBoxEditer.ImeMode
    End Sub

    Private Sub RaltaLia_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Leave
        ' The editor is hidden when focus leaves the whole control only when UpdateOnLeaveA is
        ' set. Otherwise it stays as it is.
        If FocusingA.UpdateOnLeaveA Then FocusingA.HideEditer(True)
    End Sub

    ''' <summary>
    ''' The delegates give the signatures of the public events. The Editer ones add the editor's
    ''' CellTypes and the ScrollBar ones add which bar (HV) raised the event.
    ''' </summary>
    Public Delegate Sub CellChangeEventHandler(ByVal sender As Object, ByVal e As CellChangeEventArgs)
    Public Delegate Sub CellEventHandler(ByVal sender As Object, ByVal e As CellEventArgs)
    Public Delegate Sub CellMouseEventHandler(ByVal sender As Object, ByVal e As CellMouseEventArgs)
    Public Delegate Sub CellsEventHandler(ByVal sender As Object, ByVal e As CellsEventArgs)
    Public Delegate Sub ContextMenuStripClickHandler(ByVal sender As Object, ByVal e As ContextMenuStripClickEventArgs)
    Public Delegate Sub EditerCancelEventHandler(ByVal sender As Object, ByVal e As CancelEventArgs, ByVal EditerType As CellTypes)
    Public Delegate Sub EditerDragEventHandler(ByVal sender As Object, ByVal e As DragEventArgs, ByVal EditerType As CellTypes)
    Public Delegate Sub EditerDrawItemEventHandler(ByVal sender As Object, ByVal e As DrawItemEventArgs, ByVal EditerType As CellTypes)
    Public Delegate Sub EditerEventHandler(ByVal sender As Object, ByVal e As System.EventArgs, ByVal CellType As CellTypes)
    Public Delegate Sub EditerGiveFeedbackEventHandler(ByVal sender As Object, ByVal e As GiveFeedbackEventArgs, ByVal EditerType As CellTypes)
    Public Delegate Sub EditerHelpEventHandler(ByVal sender As Object, ByVal e As HelpEventArgs, ByVal EditerType As CellTypes)
    Public Delegate Sub EditerKeyEventHandler(ByVal sender As Object, ByVal e As KeyEventArgs, ByVal EditerType As CellTypes)
    Public Delegate Sub EditerKeyPressEventHandler(ByVal sender As Object, ByVal e As KeyPressEventArgs, ByVal EditerType As CellTypes)
    Public Delegate Sub EditerMouseEventHandler(ByVal sender As Object, ByVal e As MouseEventArgs, ByVal EditerType As CellTypes)
    Public Delegate Sub EditerPreviewKeyDownEventHandler(ByVal sender As Object, ByVal e As PreviewKeyDownEventArgs, ByVal EditerType As CellTypes)
    Public Delegate Sub EditerQueryAccessibilityHelpEventHandler(ByVal sender As Object, ByVal e As QueryAccessibilityHelpEventArgs, ByVal EditerType As CellTypes)
    Public Delegate Sub EditerQueryContinueDragEventHandler(ByVal sender As Object, ByVal e As QueryContinueDragEventArgs, ByVal EditerType As CellTypes)
    Public Delegate Sub EnterCommentEditableHandler(ByVal sender As Object, ByVal e As EnterCommentEditableEventArgs)
    Public Delegate Sub EnterEditableEventHandler(ByVal sender As Object, ByVal e As EnterEditableEventArgs)
    Public Delegate Sub ExitCommentEditableHandler(ByVal sender As Object, ByVal e As ExitCommentEditableEventArgs)
    Public Delegate Sub ExitEditableEventHandler(ByVal sender As Object, ByVal e As ExitEditableEventArgs)
    Public Delegate Sub ResizeEventHandler(ByVal sender As Object, ByVal e As ResizeEventArgs)
    Public Delegate Sub ScrollBarEventHandler(ByVal sender As Object, ByVal e As System.EventArgs, ByVal HV As HV)
    Public Delegate Sub ScrollBarInvalidateEventHandlerHV(ByVal sender As Object, ByVal e As InvalidateEventArgs, ByVal HV As HV)
    Public Delegate Sub ScrollBarKeyEventHandlerHV(ByVal sender As Object, ByVal e As KeyEventArgs, ByVal HV As HV)
    Public Delegate Sub ScrollBarKeyPressEventHandlerHV(ByVal sender As Object, ByVal e As KeyPressEventArgs, ByVal HV As HV)
    Public Delegate Sub ScrollBarMouseEventHandlerHV(ByVal sender As Object, ByVal e As MouseEventArgs, ByVal HV As HV)
    Public Delegate Sub ScrollBarPreviewKeyDownEventHandlerHV(ByVal sender As Object, ByVal e As PreviewKeyDownEventArgs, ByVal HV As HV)
    Public Delegate Sub ScrollBarScrollEventHandlerHV(ByVal sender As Object, ByVal e As ScrollEventArgs, ByVal HV As HV)
    Public Delegate Sub SortEventHandler(ByVal sender As Object, ByVal e As SortEventArgs)
End Class
