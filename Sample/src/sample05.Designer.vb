<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class sample05
	Inherits System.Windows.Forms.Form

	'Form は Dispose をオーバーライドしてコンポーネントの一覧をクリーンアップします。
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

	'Windows フォーム デザイナで必要です。
	Private components As System.ComponentModel.IContainer

	'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
	'Windows フォーム デザイナを使用して変更できます。  
	'コード エディタを使って変更しないでください。
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
		Me.Label1 = New System.Windows.Forms.Label
		Me.LinkLabel1 = New System.Windows.Forms.LinkLabel
		Me.RaltaLia1 = New ZenvoTo.RaltaLia.RaltaLia
		Me.ComboBox1 = New System.Windows.Forms.ComboBox
		Me.ComboBox2 = New System.Windows.Forms.ComboBox
		Me.Label2 = New System.Windows.Forms.Label
		Me.Label3 = New System.Windows.Forms.Label
		Me.Label4 = New System.Windows.Forms.Label
		Me.ButtonClose = New System.Windows.Forms.Button
		Me.SuspendLayout()
		'
		'Label1
		'
		Me.Label1.BackColor = System.Drawing.Color.White
		Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Label1.Location = New System.Drawing.Point(12, 9)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(247, 306)
		Me.Label1.TabIndex = 23
		Me.Label1.Text = "Label1"
		'
		'LinkLabel1
		'
		Me.LinkLabel1.AutoSize = True
		Me.LinkLabel1.Location = New System.Drawing.Point(12, 623)
		Me.LinkLabel1.Name = "LinkLabel1"
		Me.LinkLabel1.Size = New System.Drawing.Size(172, 12)
		Me.LinkLabel1.TabIndex = 22
		Me.LinkLabel1.TabStop = True
		Me.LinkLabel1.Text = "http://www.evrenex.co.jp/raltalia/"
		'
		'RaltaLia1
		'
		Me.RaltaLia1.Cols = 3
		Me.RaltaLia1.DrawWithScrolling = True
		Me.RaltaLia1.FixedCols = 0
		Me.RaltaLia1.FixedRows = 0
		Me.RaltaLia1.LeftCol = 0
		Me.RaltaLia1.Location = New System.Drawing.Point(265, 9)
		Me.RaltaLia1.Name = "RaltaLia1"
		Me.RaltaLia1.Rows = 3
		Me.RaltaLia1.Size = New System.Drawing.Size(629, 626)
		Me.RaltaLia1.TabIndex = 21
		Me.RaltaLia1.TopRow = 0
		'
		'ComboBox1
		'
		Me.ComboBox1.FormattingEnabled = True
		Me.ComboBox1.Location = New System.Drawing.Point(12, 340)
		Me.ComboBox1.Name = "ComboBox1"
		Me.ComboBox1.Size = New System.Drawing.Size(245, 20)
		Me.ComboBox1.TabIndex = 24
		'
		'ComboBox2
		'
		Me.ComboBox2.FormattingEnabled = True
		Me.ComboBox2.Location = New System.Drawing.Point(12, 378)
		Me.ComboBox2.Name = "ComboBox2"
		Me.ComboBox2.Size = New System.Drawing.Size(245, 20)
		Me.ComboBox2.TabIndex = 25
		'
		'Label2
		'
		Me.Label2.AutoSize = True
		Me.Label2.Location = New System.Drawing.Point(10, 325)
		Me.Label2.Name = "Label2"
		Me.Label2.Size = New System.Drawing.Size(38, 12)
		Me.Label2.TabIndex = 26
		Me.Label2.Text = "Label2"
		'
		'Label3
		'
		Me.Label3.AutoSize = True
		Me.Label3.Location = New System.Drawing.Point(10, 363)
		Me.Label3.Name = "Label3"
		Me.Label3.Size = New System.Drawing.Size(38, 12)
		Me.Label3.TabIndex = 27
		Me.Label3.Text = "Label3"
		'
		'Label4
		'
		Me.Label4.AutoSize = True
		Me.Label4.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.Label4.Location = New System.Drawing.Point(10, 410)
		Me.Label4.Name = "Label4"
		Me.Label4.Size = New System.Drawing.Size(52, 16)
		Me.Label4.TabIndex = 28
		Me.Label4.Text = "Label4"
		'
		'ButtonClose
		'
		Me.ButtonClose.Location = New System.Drawing.Point(12, 594)
		Me.ButtonClose.Name = "ButtonClose"
		Me.ButtonClose.Size = New System.Drawing.Size(245, 26)
		Me.ButtonClose.TabIndex = 29
		Me.ButtonClose.Text = "閉じる"
		Me.ButtonClose.UseVisualStyleBackColor = True
		'
		'sample05
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.ClientSize = New System.Drawing.Size(906, 646)
		Me.Controls.Add(Me.ButtonClose)
		Me.Controls.Add(Me.Label4)
		Me.Controls.Add(Me.Label3)
		Me.Controls.Add(Me.Label2)
		Me.Controls.Add(Me.ComboBox2)
		Me.Controls.Add(Me.ComboBox1)
		Me.Controls.Add(Me.Label1)
		Me.Controls.Add(Me.LinkLabel1)
		Me.Controls.Add(Me.RaltaLia1)
		Me.Name = "sample05"
		Me.Text = "フォーカスの操作"
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
	Friend WithEvents RaltaLia1 As ZenvoTo.RaltaLia.RaltaLia
	Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
	Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
	Friend WithEvents Label2 As System.Windows.Forms.Label
	Friend WithEvents Label3 As System.Windows.Forms.Label
	Friend WithEvents Label4 As System.Windows.Forms.Label
	Friend WithEvents ButtonClose As System.Windows.Forms.Button
End Class
