<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class sample09
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel()
        Me.RaltaLia1 = New ZenvoTo.RaltaLia.RaltaLia()
        Me.ButtonClose = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.White
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(247, 306)
        Me.Label1.TabIndex = 45
        Me.Label1.Text = "Label1"
        '
        'LinkLabel1
        '
        Me.LinkLabel1.AutoSize = True
        Me.LinkLabel1.Location = New System.Drawing.Point(12, 623)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(172, 12)
        Me.LinkLabel1.TabIndex = 44
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = "http://www.vendor.example/raltalia/"
        '
        'RaltaLia1
        '
        Me.RaltaLia1.Cols = 3
        Me.RaltaLia1.DrawWithScrolling = True
        Me.RaltaLia1.FixedCols = 0
        Me.RaltaLia1.FixedRows = 0
        Me.RaltaLia1.LeftCol = 0
        Me.RaltaLia1.Location = New System.Drawing.Point(269, 9)
        Me.RaltaLia1.Name = "RaltaLia1"
        Me.RaltaLia1.Rows = 3
        Me.RaltaLia1.Size = New System.Drawing.Size(629, 626)
        Me.RaltaLia1.TabIndex = 43
        Me.RaltaLia1.TopRow = 0
        '
        'ButtonClose
        '
        Me.ButtonClose.Location = New System.Drawing.Point(12, 594)
        Me.ButtonClose.Name = "ButtonClose"
        Me.ButtonClose.Size = New System.Drawing.Size(245, 26)
        Me.ButtonClose.TabIndex = 46
        Me.ButtonClose.Text = "閉じる"
        Me.ButtonClose.UseVisualStyleBackColor = True
        '
        'sample09
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(910, 648)
        Me.Controls.Add(Me.ButtonClose)
        Me.Controls.Add(Me.RaltaLia1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.LinkLabel1)
        Me.Name = "sample09"
        Me.Text = "グラフと壁紙"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
    Friend WithEvents RaltaLia1 As ZenvoTo.RaltaLia.RaltaLia
    Friend WithEvents ButtonClose As System.Windows.Forms.Button
End Class
