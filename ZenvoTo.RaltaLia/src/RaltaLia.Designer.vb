Partial Public Class RaltaLia
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents VScrollBar1 As System.Windows.Forms.VScrollBar
    Friend WithEvents HScrollBar1 As System.Windows.Forms.HScrollBar
    Friend WithEvents TimerDrag As System.Windows.Forms.Timer
    Friend WithEvents KsFloatingTextBox As KsFloatingTextBox
    Friend WithEvents TextBoxEditer As System.Windows.Forms.TextBox
End Class
