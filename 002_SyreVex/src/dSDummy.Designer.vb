<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dSDummy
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
        Me.components = New System.ComponentModel.Container()
        Me.textField = New System.Windows.Forms.TextBox()
        Me.labelField = New System.Windows.Forms.Label()
        Me.buttonOK = New System.Windows.Forms.Button()
        Me.buttonCancel = New System.Windows.Forms.Button()
        Me.labelHint = New System.Windows.Forms.Label()
        Me.groupLoction = New System.Windows.Forms.GroupBox()
        Me.radioDown = New System.Windows.Forms.RadioButton()
        Me.radioUpDoun = New System.Windows.Forms.RadioButton()
        Me.radioRight = New System.Windows.Forms.RadioButton()
        Me.radioLeftRight = New System.Windows.Forms.RadioButton()
        Me.radioLeft = New System.Windows.Forms.RadioButton()
        Me.radioUp = New System.Windows.Forms.RadioButton()
        Me.textCycle = New System.Windows.Forms.TextBox()
        Me.labelCycle = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.groupLoction.SuspendLayout()
        Me.SuspendLayout()
        '
        'textField
        '
        Me.textField.AcceptsReturn = True
        Me.textField.BackColor = System.Drawing.SystemColors.Window
        Me.textField.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.textField.ForeColor = System.Drawing.SystemColors.WindowText
        Me.textField.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.textField.Location = New System.Drawing.Point(96, 9)
        Me.textField.MaxLength = 0
        Me.textField.Name = "textField"
        Me.textField.ReadOnly = True
        Me.textField.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.textField.Size = New System.Drawing.Size(179, 22)
        Me.textField.TabIndex = 6
        Me.textField.TabStop = False
        '
        'labelField
        '
        Me.labelField.AutoSize = True
        Me.labelField.BackColor = System.Drawing.SystemColors.Control
        Me.labelField.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelField.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelField.Location = New System.Drawing.Point(12, 12)
        Me.labelField.Name = "labelField"
        Me.labelField.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelField.Size = New System.Drawing.Size(72, 13)
        Me.labelField.TabIndex = 7
        Me.labelField.Tag = "0"
        Me.labelField.Text = "ダミー元の項目"
        Me.labelField.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'buttonOK
        '
        Me.buttonOK.Location = New System.Drawing.Point(133, 188)
        Me.buttonOK.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.buttonOK.Name = "buttonOK"
        Me.buttonOK.Size = New System.Drawing.Size(67, 22)
        Me.buttonOK.TabIndex = 8
        Me.buttonOK.Text = "OK"
        '
        'buttonCancel
        '
        Me.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.buttonCancel.Location = New System.Drawing.Point(205, 188)
        Me.buttonCancel.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.buttonCancel.Name = "buttonCancel"
        Me.buttonCancel.Size = New System.Drawing.Size(67, 22)
        Me.buttonCancel.TabIndex = 9
        Me.buttonCancel.Text = "キャンセル"
        '
        'labelHint
        '
        Me.labelHint.AutoSize = True
        Me.labelHint.BackColor = System.Drawing.SystemColors.Control
        Me.labelHint.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelHint.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelHint.Location = New System.Drawing.Point(13, 37)
        Me.labelHint.Name = "labelHint"
        Me.labelHint.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelHint.Size = New System.Drawing.Size(255, 39)
        Me.labelHint.TabIndex = 13
        Me.labelHint.Tag = "0"
        Me.labelHint.Text = "カスレ防止に上記項目のダミー印刷設定を行ってください。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "ダミー設定された場所に元の項目と同じ大きさで３ｍｍの" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "印刷を行います。"
        '
        'groupLoction
        '
        Me.groupLoction.AutoSize = True
        Me.groupLoction.BackColor = System.Drawing.SystemColors.Control
        Me.groupLoction.Controls.Add(Me.radioDown)
        Me.groupLoction.Controls.Add(Me.radioUpDoun)
        Me.groupLoction.Controls.Add(Me.radioRight)
        Me.groupLoction.Controls.Add(Me.radioLeftRight)
        Me.groupLoction.Controls.Add(Me.radioLeft)
        Me.groupLoction.Controls.Add(Me.radioUp)
        Me.groupLoction.ForeColor = System.Drawing.SystemColors.ControlText
        Me.groupLoction.Location = New System.Drawing.Point(19, 84)
        Me.groupLoction.Margin = New System.Windows.Forms.Padding(0)
        Me.groupLoction.Name = "groupLoction"
        Me.groupLoction.Padding = New System.Windows.Forms.Padding(0)
        Me.groupLoction.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.groupLoction.Size = New System.Drawing.Size(239, 71)
        Me.groupLoction.TabIndex = 14
        Me.groupLoction.TabStop = False
        Me.groupLoction.Text = "印字場所"
        '
        'radioDown
        '
        Me.radioDown.AutoSize = True
        Me.radioDown.BackColor = System.Drawing.SystemColors.Control
        Me.radioDown.Cursor = System.Windows.Forms.Cursors.Default
        Me.radioDown.ForeColor = System.Drawing.SystemColors.ControlText
        Me.radioDown.Location = New System.Drawing.Point(77, 39)
        Me.radioDown.Margin = New System.Windows.Forms.Padding(0)
        Me.radioDown.Name = "radioDown"
        Me.radioDown.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.radioDown.Size = New System.Drawing.Size(36, 17)
        Me.radioDown.TabIndex = 5
        Me.radioDown.Tag = "1"
        Me.radioDown.Text = "下"
        Me.radioDown.UseVisualStyleBackColor = False
        '
        'radioUpDoun
        '
        Me.radioUpDoun.AutoSize = True
        Me.radioUpDoun.BackColor = System.Drawing.SystemColors.Control
        Me.radioUpDoun.Cursor = System.Windows.Forms.Cursors.Default
        Me.radioUpDoun.ForeColor = System.Drawing.SystemColors.ControlText
        Me.radioUpDoun.Location = New System.Drawing.Point(145, 39)
        Me.radioUpDoun.Margin = New System.Windows.Forms.Padding(0)
        Me.radioUpDoun.Name = "radioUpDoun"
        Me.radioUpDoun.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.radioUpDoun.Size = New System.Drawing.Size(69, 17)
        Me.radioUpDoun.TabIndex = 6
        Me.radioUpDoun.Tag = "2"
        Me.radioUpDoun.Text = "上下両方"
        Me.radioUpDoun.UseVisualStyleBackColor = False
        '
        'radioRight
        '
        Me.radioRight.AutoSize = True
        Me.radioRight.BackColor = System.Drawing.SystemColors.Control
        Me.radioRight.Cursor = System.Windows.Forms.Cursors.Default
        Me.radioRight.ForeColor = System.Drawing.SystemColors.ControlText
        Me.radioRight.Location = New System.Drawing.Point(77, 18)
        Me.radioRight.Margin = New System.Windows.Forms.Padding(0)
        Me.radioRight.Name = "radioRight"
        Me.radioRight.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.radioRight.Size = New System.Drawing.Size(36, 17)
        Me.radioRight.TabIndex = 2
        Me.radioRight.Tag = "1"
        Me.radioRight.Text = "右"
        Me.radioRight.UseVisualStyleBackColor = False
        '
        'radioLeftRight
        '
        Me.radioLeftRight.AutoSize = True
        Me.radioLeftRight.BackColor = System.Drawing.SystemColors.Control
        Me.radioLeftRight.Cursor = System.Windows.Forms.Cursors.Default
        Me.radioLeftRight.ForeColor = System.Drawing.SystemColors.ControlText
        Me.radioLeftRight.Location = New System.Drawing.Point(145, 18)
        Me.radioLeftRight.Margin = New System.Windows.Forms.Padding(0)
        Me.radioLeftRight.Name = "radioLeftRight"
        Me.radioLeftRight.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.radioLeftRight.Size = New System.Drawing.Size(69, 17)
        Me.radioLeftRight.TabIndex = 3
        Me.radioLeftRight.Tag = "2"
        Me.radioLeftRight.Text = "左右両方"
        Me.radioLeftRight.UseVisualStyleBackColor = False
        '
        'radioLeft
        '
        Me.radioLeft.AutoSize = True
        Me.radioLeft.BackColor = System.Drawing.SystemColors.Control
        Me.radioLeft.Checked = True
        Me.radioLeft.Cursor = System.Windows.Forms.Cursors.Default
        Me.radioLeft.ForeColor = System.Drawing.SystemColors.ControlText
        Me.radioLeft.Location = New System.Drawing.Point(11, 18)
        Me.radioLeft.Margin = New System.Windows.Forms.Padding(0)
        Me.radioLeft.Name = "radioLeft"
        Me.radioLeft.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.radioLeft.Size = New System.Drawing.Size(36, 17)
        Me.radioLeft.TabIndex = 1
        Me.radioLeft.TabStop = True
        Me.radioLeft.Tag = "0"
        Me.radioLeft.Text = "左"
        Me.radioLeft.UseVisualStyleBackColor = False
        '
        'radioUp
        '
        Me.radioUp.AutoSize = True
        Me.radioUp.BackColor = System.Drawing.SystemColors.Control
        Me.radioUp.Cursor = System.Windows.Forms.Cursors.Default
        Me.radioUp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.radioUp.Location = New System.Drawing.Point(11, 39)
        Me.radioUp.Margin = New System.Windows.Forms.Padding(0)
        Me.radioUp.Name = "radioUp"
        Me.radioUp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.radioUp.Size = New System.Drawing.Size(36, 17)
        Me.radioUp.TabIndex = 4
        Me.radioUp.Tag = "3"
        Me.radioUp.Text = "上"
        Me.radioUp.UseVisualStyleBackColor = False
        '
        'textCycle
        '
        Me.textCycle.AcceptsReturn = True
        Me.textCycle.BackColor = System.Drawing.SystemColors.Window
        Me.textCycle.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.textCycle.Enabled = False
        Me.textCycle.ForeColor = System.Drawing.SystemColors.WindowText
        Me.textCycle.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.textCycle.Location = New System.Drawing.Point(93, 160)
        Me.textCycle.MaxLength = 5
        Me.textCycle.Name = "textCycle"
        Me.textCycle.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.textCycle.Size = New System.Drawing.Size(35, 22)
        Me.textCycle.TabIndex = 42
        '
        'labelCycle
        '
        Me.labelCycle.AutoSize = True
        Me.labelCycle.BackColor = System.Drawing.SystemColors.Control
        Me.labelCycle.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelCycle.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelCycle.Location = New System.Drawing.Point(23, 163)
        Me.labelCycle.Name = "labelCycle"
        Me.labelCycle.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelCycle.Size = New System.Drawing.Size(62, 13)
        Me.labelCycle.TabIndex = 43
        Me.labelCycle.Text = "印刷サイクル"
        '
        'dSDummy
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.ClientSize = New System.Drawing.Size(284, 219)
        Me.Controls.Add(Me.textCycle)
        Me.Controls.Add(Me.labelCycle)
        Me.Controls.Add(Me.groupLoction)
        Me.Controls.Add(Me.labelHint)
        Me.Controls.Add(Me.buttonOK)
        Me.Controls.Add(Me.buttonCancel)
        Me.Controls.Add(Me.textField)
        Me.Controls.Add(Me.labelField)
        Me.Font = New System.Drawing.Font("Yu Gothic UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dSDummy"
        Me.ShowIcon = False
        Me.Text = "dSDummy"
        Me.groupLoction.ResumeLayout(False)
        Me.groupLoction.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Public WithEvents textField As TextBox
    Public WithEvents labelField As Label
    Friend WithEvents buttonOK As Button
    Friend WithEvents buttonCancel As Button
    Public WithEvents labelHint As Label
    Public WithEvents groupLoction As GroupBox
    Public WithEvents radioDown As RadioButton
    Public WithEvents radioUpDoun As RadioButton
    Public WithEvents radioRight As RadioButton
    Public WithEvents radioLeftRight As RadioButton
    Public WithEvents radioLeft As RadioButton
    Public WithEvents radioUp As RadioButton
    Public WithEvents textCycle As TextBox
    Public WithEvents labelCycle As Label
    Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
End Class
