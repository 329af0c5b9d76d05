' Relays events from VScrollBar1 and HScrollBar1 to the control's own ScrollBar_* events, adding
' HV.Vertical or HV.Horizontal according to the sender's runtime type name. For some events,
' MouseA, DrawingA or FocusingA is called as well, and the order of that call against RaiseEvent
' decides whether subscribers act before or after it. MouseEnter and MouseLeave set
' Drawing.IsMouseOnScrollbar to True and False.
Option Compare Binary
Option Explicit On
Option Infer Off
Option Strict On
Imports System, System.Collections, System.ComponentModel, System.Drawing, System.Data, System.Runtime.InteropServices, Microsoft.Win32, System.Threading, System.Text, System.IO, System.Reflection
Imports System.Data.SqlClient, System.Windows.Forms
Imports ZenvoTo.RaltaLia.RaltaLiaBt


Partial Public Class RaltaLia
    Inherits UserControl

    Private Sub OnScrollBar1_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles VScrollBar1.KeyPress, HScrollBar1.KeyPress
        ' Every handler picks HV the same way. Name is the exact runtime type name, so a subclass
        ' of VScrollBar or HScrollBar matches neither case and HV keeps its default value.
        Dim HV As HV
        Select Case sender.GetType.Name
            Case "VScrollBar" : HV = HV.Vertical
            Case "HScrollBar" : HV = HV.Horizontal
        End Select

        ' Subscribers get the key press first, and FocusingA.KeyPress runs only after they return.
        RaiseEvent ScrollBar_KeyPress(sender, e, HV)

        'フォーカスを元に戻す
        FocusingA.KeyPress(sender, e)
    End Sub 'OnScrollBar1_KeyPress

    Private Sub OnScrollBar1_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles VScrollBar1.KeyUp, HScrollBar1.KeyUp
        Dim HV As HV
        Select Case sender.GetType.Name
            Case "VScrollBar" : HV = HV.Vertical
            Case "HScrollBar" : HV = HV.Horizontal
        End Select
        ' Subscribers see SuppressKeyPress as it arrived, unless they set it themselves.
        RaiseEvent ScrollBar_KeyUp(sender, e, HV)

        ' This is set after RaiseEvent, so it always ends True whatever subscribers did. Setting
        ' SuppressKeyPress also sets Handled to True.
        e.SuppressKeyPress = True
    End Sub 'OnScrollBar1_KeyUp

    Private Sub OnScrollBar1_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VScrollBar1.Leave, HScrollBar1.Leave
        Dim HV As HV
        Select Case sender.GetType.Name
            Case "VScrollBar" : HV = HV.Vertical
            Case "HScrollBar" : HV = HV.Horizontal
        End Select
        RaiseEvent ScrollBar_Leave(sender, e, HV)
    End Sub 'OnScrollBar1_Leave

    Private Sub OnScrollBar1_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VScrollBar1.LostFocus, HScrollBar1.LostFocus
        Dim HV As HV
        Select Case sender.GetType.Name
            Case "VScrollBar" : HV = HV.Vertical
            Case "HScrollBar" : HV = HV.Horizontal
        End Select
        RaiseEvent ScrollBar_LostFocus(sender, e, HV)
    End Sub 'OnScrollBar1_LostFocus

    Private Sub OnScrollBar1_MouseCaptureChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VScrollBar1.MouseCaptureChanged, HScrollBar1.MouseCaptureChanged
        Dim HV As HV
        Select Case sender.GetType.Name
            Case "VScrollBar" : HV = HV.Vertical
            Case "HScrollBar" : HV = HV.Horizontal
        End Select
        ' MouseA handles the capture change before subscribers are notified.
        MouseA.ScrollBar1_MouseCaptureChanged(sender, e, HV)
        RaiseEvent ScrollBar_MouseCaptureChanged(sender, e, HV)
    End Sub 'OnScrollBar1_MouseCaptureChanged

    Private Sub OnScrollBar1_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VScrollBar1.MouseEnter, HScrollBar1.MouseEnter

        ' The flag is set before the sender's type is checked, so it is set even when HV stays at
        ' its default value.
        Drawing.IsMouseOnScrollbar = True

        Dim HV As HV
        Select Case sender.GetType.Name
            Case "VScrollBar" : HV = HV.Vertical
            Case "HScrollBar" : HV = HV.Horizontal
        End Select
        MouseA.ScrollBar1_MouseEnter(sender, e, HV)
        RaiseEvent ScrollBar_MouseEnter(sender, e, HV)
    End Sub 'OnScrollBar1_MouseEnter

    Private Sub OnScrollBar1_MouseHover(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VScrollBar1.MouseHover, HScrollBar1.MouseHover
        Dim HV As HV
        Select Case sender.GetType.Name
            Case "VScrollBar" : HV = HV.Vertical
            Case "HScrollBar" : HV = HV.Horizontal
        End Select
        RaiseEvent ScrollBar_MouseHover(sender, e, HV)
    End Sub 'OnScrollBar1_MouseHover

    Private Sub OnScrollBar1_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VScrollBar1.MouseLeave, HScrollBar1.MouseLeave
        ' Entering either bar sets this flag to True and leaving either bar sets it to False.
        Drawing.IsMouseOnScrollbar = False

        Dim HV As HV
        Select Case sender.GetType.Name
            ' LabelTip is hidden only when the pointer leaves the vertical bar. Leaving the
            ' horizontal bar does not hide it.
            Case "VScrollBar" : HV = HV.Vertical : LabelTip.Hide()
            Case "HScrollBar" : HV = HV.Horizontal
        End Select
        RaiseEvent ScrollBar_MouseLeave(sender, e, HV)
        ' MouseLeave runs in the opposite order from MouseEnter: subscribers run first and
        ' MouseA.ScrollBar1_MouseLeave runs after them, without the HV value.
        MouseA.ScrollBar1_MouseLeave(sender, e)
    End Sub 'OnScrollBar1_MouseLeave

    Private Sub OnScrollBar1_MouseWheel(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles VScrollBar1.MouseWheel, HScrollBar1.MouseWheel

        Dim HV As HV
        Select Case sender.GetType.Name
            Case "VScrollBar" : HV = HV.Vertical
            Case "HScrollBar" : HV = HV.Horizontal

        End Select
        ' Wheel events are only relayed and are not passed to MouseA or DrawingA.
        RaiseEvent ScrollBar_MouseWheel(sender, e, HV)
    End Sub 'OnScrollBar1_MouseWheel

    Private Sub OnScrollBar1_PreviewKeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles VScrollBar1.PreviewKeyDown, HScrollBar1.PreviewKeyDown
        Dim HV As HV
        Select Case sender.GetType.Name
            Case "VScrollBar" : HV = HV.Vertical
            Case "HScrollBar" : HV = HV.Horizontal
        End Select
        RaiseEvent ScrollBar_PreviewKeyDown(sender, e, HV)
    End Sub 'OnScrollBar1_PreviewKeyDown

    Private Sub OnScrollBar1_Scroll(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles VScrollBar1.Scroll, HScrollBar1.Scroll
        Dim HV As HV

        Select Case sender.GetType.Name
            Case "VScrollBar" : HV = HV.Vertical
            Case "HScrollBar" : HV = HV.Horizontal
        End Select
        ' DrawingA processes the scroll before subscribers are notified.
        DrawingA.ScrollBar1_Scroll(sender, e, HV)
        RaiseEvent ScrollBar_Scroll(sender, e, HV)
    End Sub 'OnScrollBar1_Scroll

    Private Sub OnScrollBar1_VisibleChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VScrollBar1.VisibleChanged, HScrollBar1.VisibleChanged
        Dim HV As HV
        Select Case sender.GetType.Name
            Case "VScrollBar" : HV = HV.Vertical
            Case "HScrollBar" : HV = HV.Horizontal
        End Select
        RaiseEvent ScrollBar_VisibleChanged(sender, e, HV)
    End Sub 'OnScrollBar1_VisibleChanged

    Private Sub OnScrollBar1_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VScrollBar1.ValueChanged, HScrollBar1.ValueChanged
        Dim HV As HV
        Select Case sender.GetType.Name
            Case "VScrollBar" : HV = HV.Vertical
            Case "HScrollBar" : HV = HV.Horizontal
        End Select
        ' ValueChanged is raised whenever Value changes, including changes made from code, so this
        ' can fire without a Scroll event.
        RaiseEvent ScrollBar_ValueChanged(sender, e, HV)
    End Sub 'OnScrollBar1_ValueChanged


End Class
