<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dSStringFormat
#Region "Windows フォーム デザイナーで生成されたコード "
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
		Try
			If Disposing Then
				If Not components Is Nothing Then
					components.Dispose()
				End If
			End If
		Finally
			MyBase.Dispose(Disposing)
		End Try
	End Sub
	'Windows フォーム デザイナーで必要です。
	Private components As System.ComponentModel.IContainer
	Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
	Friend WithEvents buttonOK As System.Windows.Forms.Button
	Friend WithEvents buttonCancel As System.Windows.Forms.Button
	Public WithEvents textFormat As System.Windows.Forms.TextBox
	Public WithEvents labelFormat As System.Windows.Forms.Label
	Public WithEvents checkFraming As System.Windows.Forms.CheckBox
	Public WithEvents labelHint As System.Windows.Forms.Label
	'メモ:  以下のプロシージャは Windows フォーム デザイナーで必要です。
	'Windows フォーム デザイナーを使用して変更できます。
	'コード エディタを使って変更しないでください。
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Me.buttonOK = New System.Windows.Forms.Button()
		Me.buttonCancel = New System.Windows.Forms.Button()
		Me.textFormat = New System.Windows.Forms.TextBox()
		Me.labelFormat = New System.Windows.Forms.Label()
		Me.checkFraming = New System.Windows.Forms.CheckBox()
		Me.labelHint = New System.Windows.Forms.Label()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.SuspendLayout()
		'
		'buttonOK
		'
		Me.buttonOK.AutoSize = True
		Me.buttonOK.Location = New System.Drawing.Point(304, 57)
		Me.buttonOK.Name = "buttonOK"
		Me.buttonOK.Size = New System.Drawing.Size(78, 28)
		Me.buttonOK.TabIndex = 2
		Me.buttonOK.Text = "OK"
		'
		'buttonCancel
		'
		Me.buttonCancel.AutoSize = True
		Me.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.buttonCancel.Location = New System.Drawing.Point(304, 84)
		Me.buttonCancel.Name = "buttonCancel"
		Me.buttonCancel.Size = New System.Drawing.Size(78, 28)
		Me.buttonCancel.TabIndex = 3
		Me.buttonCancel.Text = "キャンセル"
		'
		'textFormat
		'
		Me.textFormat.AcceptsReturn = True
		Me.textFormat.BackColor = System.Drawing.SystemColors.Window
		Me.textFormat.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.textFormat.ForeColor = System.Drawing.SystemColors.WindowText
		Me.textFormat.ImeMode = System.Windows.Forms.ImeMode.Off
		Me.textFormat.Location = New System.Drawing.Point(46, 14)
		Me.textFormat.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
		Me.textFormat.MaxLength = 0
		Me.textFormat.Name = "textFormat"
		Me.textFormat.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.textFormat.Size = New System.Drawing.Size(232, 22)
		Me.textFormat.TabIndex = 0
		Me.textFormat.Tag = "0"
		'
		'labelFormat
		'
		Me.labelFormat.AutoSize = True
		Me.labelFormat.BackColor = System.Drawing.SystemColors.Control
		Me.labelFormat.Cursor = System.Windows.Forms.Cursors.Default
		Me.labelFormat.ForeColor = System.Drawing.SystemColors.ControlText
		Me.labelFormat.Location = New System.Drawing.Point(10, 18)
		Me.labelFormat.Name = "labelFormat"
		Me.labelFormat.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.labelFormat.Size = New System.Drawing.Size(29, 13)
		Me.labelFormat.TabIndex = 14
		Me.labelFormat.Tag = "1"
		Me.labelFormat.Text = "書式"
		'
		'checkFraming
		'
		Me.checkFraming.AutoSize = True
		Me.checkFraming.BackColor = System.Drawing.SystemColors.Control
		Me.checkFraming.Cursor = System.Windows.Forms.Cursors.Default
		Me.checkFraming.ForeColor = System.Drawing.SystemColors.ControlText
		Me.checkFraming.Location = New System.Drawing.Point(290, 18)
		Me.checkFraming.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
		Me.checkFraming.Name = "checkFraming"
		Me.checkFraming.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.checkFraming.Size = New System.Drawing.Size(70, 17)
		Me.checkFraming.TabIndex = 1
		Me.checkFraming.Text = "数値枠入"
		Me.checkFraming.UseVisualStyleBackColor = False
		'
		'labelHint
		'
		Me.labelHint.BackColor = System.Drawing.SystemColors.Control
		Me.labelHint.Cursor = System.Windows.Forms.Cursors.Default
		Me.labelHint.ForeColor = System.Drawing.SystemColors.ControlText
		Me.labelHint.Location = New System.Drawing.Point(10, 44)
		Me.labelHint.Name = "labelHint"
		Me.labelHint.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.labelHint.Size = New System.Drawing.Size(278, 68)
		Me.labelHint.TabIndex = 15
		'
		'dSStringFormat
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.CancelButton = Me.buttonCancel
		Me.ClientSize = New System.Drawing.Size(393, 123)
		Me.Controls.Add(Me.labelHint)
		Me.Controls.Add(Me.checkFraming)
		Me.Controls.Add(Me.textFormat)
		Me.Controls.Add(Me.labelFormat)
		Me.Controls.Add(Me.buttonOK)
		Me.Controls.Add(Me.buttonCancel)
		Me.Font = New System.Drawing.Font("Yu Gothic UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "dSStringFormat"
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "書式設定"
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
#End Region 
End Class
