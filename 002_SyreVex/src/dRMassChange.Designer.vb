<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dRMassChange
#Region "Windows フォーム デザイナーで生成されたコード "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'この呼び出しは、Windows フォーム デザイナで必要です。
		InitializeComponent()
	End Sub
	'Form は コンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Windows フォーム デザイナーで必要です。
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents buttonCancel As System.Windows.Forms.Button
	Public WithEvents buttonRun As System.Windows.Forms.Button
	Public WithEvents textAfter As System.Windows.Forms.TextBox
	Public WithEvents textBefore As System.Windows.Forms.TextBox
	Public WithEvents radioReplace As System.Windows.Forms.RadioButton
	Public WithEvents radioChange As System.Windows.Forms.RadioButton
	Public WithEvents groupSyori As System.Windows.Forms.GroupBox
	Public WithEvents comboField As System.Windows.Forms.ComboBox
	Public WithEvents labelAfter As System.Windows.Forms.Label
	Public WithEvents labelBefore As System.Windows.Forms.Label
	Public WithEvents labelField As System.Windows.Forms.Label
	'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
	'Windows フォーム デザイナを使用して変更できます。
	'コード エディタを使って変更しないでください。
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.buttonCancel = New System.Windows.Forms.Button()
        Me.buttonRun = New System.Windows.Forms.Button()
        Me.textAfter = New System.Windows.Forms.TextBox()
        Me.textBefore = New System.Windows.Forms.TextBox()
        Me.radioReplace = New System.Windows.Forms.RadioButton()
        Me.groupSyori = New System.Windows.Forms.GroupBox()
        Me.radioChange = New System.Windows.Forms.RadioButton()
        Me.comboField = New System.Windows.Forms.ComboBox()
        Me.labelAfter = New System.Windows.Forms.Label()
        Me.labelBefore = New System.Windows.Forms.Label()
        Me.labelField = New System.Windows.Forms.Label()
        Me.groupSyori.SuspendLayout()
        Me.SuspendLayout()
        '
        'buttonCancel
        '
        Me.buttonCancel.AutoSize = True
        Me.buttonCancel.BackColor = System.Drawing.SystemColors.Control
        Me.buttonCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.buttonCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.buttonCancel.Location = New System.Drawing.Point(317, 100)
        Me.buttonCancel.Name = "buttonCancel"
        Me.buttonCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.buttonCancel.Size = New System.Drawing.Size(69, 23)
        Me.buttonCancel.TabIndex = 10
        Me.buttonCancel.Tag = "1"
        Me.buttonCancel.Text = "中止"
        Me.buttonCancel.UseVisualStyleBackColor = False
        '
        'buttonRun
        '
        Me.buttonRun.AutoSize = True
        Me.buttonRun.BackColor = System.Drawing.SystemColors.Control
        Me.buttonRun.Cursor = System.Windows.Forms.Cursors.Default
        Me.buttonRun.ForeColor = System.Drawing.SystemColors.ControlText
        Me.buttonRun.Location = New System.Drawing.Point(234, 100)
        Me.buttonRun.Name = "buttonRun"
        Me.buttonRun.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.buttonRun.Size = New System.Drawing.Size(69, 23)
        Me.buttonRun.TabIndex = 9
        Me.buttonRun.Tag = "0"
        Me.buttonRun.Text = "実行"
        Me.buttonRun.UseVisualStyleBackColor = False
        '
        'textAfter
        '
        Me.textAfter.AcceptsReturn = True
        Me.textAfter.BackColor = System.Drawing.SystemColors.Window
        Me.textAfter.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.textAfter.ForeColor = System.Drawing.SystemColors.WindowText
        Me.textAfter.Location = New System.Drawing.Point(88, 74)
        Me.textAfter.MaxLength = 0
        Me.textAfter.Name = "textAfter"
        Me.textAfter.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.textAfter.Size = New System.Drawing.Size(299, 22)
        Me.textAfter.TabIndex = 6
        Me.textAfter.Tag = "1"
        '
        'textBefore
        '
        Me.textBefore.AcceptsReturn = True
        Me.textBefore.BackColor = System.Drawing.SystemColors.Window
        Me.textBefore.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.textBefore.ForeColor = System.Drawing.SystemColors.WindowText
        Me.textBefore.Location = New System.Drawing.Point(88, 48)
        Me.textBefore.MaxLength = 0
        Me.textBefore.Name = "textBefore"
        Me.textBefore.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.textBefore.Size = New System.Drawing.Size(299, 22)
        Me.textBefore.TabIndex = 5
        Me.textBefore.Tag = "0"
        '
        'radioReplace
        '
        Me.radioReplace.AutoSize = True
        Me.radioReplace.BackColor = System.Drawing.SystemColors.Control
        Me.radioReplace.Cursor = System.Windows.Forms.Cursors.Default
        Me.radioReplace.ForeColor = System.Drawing.SystemColors.ControlText
        Me.radioReplace.Location = New System.Drawing.Point(86, 15)
        Me.radioReplace.Name = "radioReplace"
        Me.radioReplace.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.radioReplace.Size = New System.Drawing.Size(69, 17)
        Me.radioReplace.TabIndex = 4
        Me.radioReplace.TabStop = True
        Me.radioReplace.Tag = "1"
        Me.radioReplace.Text = "一括置換"
        Me.radioReplace.UseVisualStyleBackColor = False
        '
        'groupSyori
        '
        Me.groupSyori.BackColor = System.Drawing.SystemColors.Control
        Me.groupSyori.Controls.Add(Me.radioChange)
        Me.groupSyori.Controls.Add(Me.radioReplace)
        Me.groupSyori.ForeColor = System.Drawing.SystemColors.ControlText
        Me.groupSyori.Location = New System.Drawing.Point(4, 4)
        Me.groupSyori.Name = "groupSyori"
        Me.groupSyori.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.groupSyori.Size = New System.Drawing.Size(166, 38)
        Me.groupSyori.TabIndex = 2
        Me.groupSyori.TabStop = False
        Me.groupSyori.Text = "処理選択"
        '
        'radioChange
        '
        Me.radioChange.AutoSize = True
        Me.radioChange.BackColor = System.Drawing.SystemColors.Control
        Me.radioChange.Cursor = System.Windows.Forms.Cursors.Default
        Me.radioChange.ForeColor = System.Drawing.SystemColors.ControlText
        Me.radioChange.Location = New System.Drawing.Point(9, 15)
        Me.radioChange.Name = "radioChange"
        Me.radioChange.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.radioChange.Size = New System.Drawing.Size(69, 17)
        Me.radioChange.TabIndex = 3
        Me.radioChange.TabStop = True
        Me.radioChange.Tag = "0"
        Me.radioChange.Text = "一括変更"
        Me.radioChange.UseVisualStyleBackColor = False
        '
        'comboField
        '
        Me.comboField.BackColor = System.Drawing.SystemColors.Window
        Me.comboField.Cursor = System.Windows.Forms.Cursors.Default
        Me.comboField.ForeColor = System.Drawing.SystemColors.WindowText
        Me.comboField.Location = New System.Drawing.Point(233, 18)
        Me.comboField.Name = "comboField"
        Me.comboField.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comboField.Size = New System.Drawing.Size(153, 21)
        Me.comboField.TabIndex = 0
        '
        'labelAfter
        '
        Me.labelAfter.AutoSize = True
        Me.labelAfter.BackColor = System.Drawing.SystemColors.Control
        Me.labelAfter.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelAfter.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelAfter.Location = New System.Drawing.Point(9, 79)
        Me.labelAfter.Name = "labelAfter"
        Me.labelAfter.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelAfter.Size = New System.Drawing.Size(73, 13)
        Me.labelAfter.TabIndex = 8
        Me.labelAfter.Tag = "1"
        Me.labelAfter.Text = "置換後文字列"
        Me.labelAfter.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'labelBefore
        '
        Me.labelBefore.AutoSize = True
        Me.labelBefore.BackColor = System.Drawing.SystemColors.Control
        Me.labelBefore.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelBefore.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelBefore.Location = New System.Drawing.Point(9, 53)
        Me.labelBefore.Name = "labelBefore"
        Me.labelBefore.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelBefore.Size = New System.Drawing.Size(29, 13)
        Me.labelBefore.TabIndex = 7
        Me.labelBefore.Tag = "0"
        Me.labelBefore.Text = "内容"
        Me.labelBefore.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'labelField
        '
        Me.labelField.AutoSize = True
        Me.labelField.BackColor = System.Drawing.SystemColors.Control
        Me.labelField.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelField.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelField.Location = New System.Drawing.Point(176, 21)
        Me.labelField.Name = "labelField"
        Me.labelField.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelField.Size = New System.Drawing.Size(51, 13)
        Me.labelField.TabIndex = 1
        Me.labelField.Tag = "3"
        Me.labelField.Text = "対象項目"
        '
        'dRMassChange
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(401, 129)
        Me.Controls.Add(Me.buttonCancel)
        Me.Controls.Add(Me.buttonRun)
        Me.Controls.Add(Me.textAfter)
        Me.Controls.Add(Me.textBefore)
        Me.Controls.Add(Me.groupSyori)
        Me.Controls.Add(Me.comboField)
        Me.Controls.Add(Me.labelAfter)
        Me.Controls.Add(Me.labelBefore)
        Me.Controls.Add(Me.labelField)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Yu Gothic UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(3, 21)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dRMassChange"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = " 一括変更／一括置換"
        Me.groupSyori.ResumeLayout(False)
        Me.groupSyori.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region
End Class
