<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dSCalculation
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

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.buttonOK = New System.Windows.Forms.Button()
        Me.buttonCancel = New System.Windows.Forms.Button()
        Me.checkWide = New System.Windows.Forms.CheckBox()
        Me.textTakeout = New System.Windows.Forms.TextBox()
        Me.textStart = New System.Windows.Forms.TextBox()
        Me.comboSelect = New System.Windows.Forms.ComboBox()
        Me.labelTakeout = New System.Windows.Forms.Label()
        Me.labelStart = New System.Windows.Forms.Label()
        Me.labelSelect = New System.Windows.Forms.Label()
        Me.textSpecial = New System.Windows.Forms.TextBox()
        Me.labelSpecial = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'buttonOK
        '
        Me.buttonOK.AutoSize = True
        Me.buttonOK.Location = New System.Drawing.Point(213, 131)
        Me.buttonOK.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.buttonOK.Name = "buttonOK"
        Me.buttonOK.Size = New System.Drawing.Size(78, 28)
        Me.buttonOK.TabIndex = 0
        Me.buttonOK.Text = "OK"
        '
        'buttonCancel
        '
        Me.buttonCancel.AutoSize = True
        Me.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.buttonCancel.Location = New System.Drawing.Point(303, 131)
        Me.buttonCancel.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.buttonCancel.Name = "buttonCancel"
        Me.buttonCancel.Size = New System.Drawing.Size(78, 28)
        Me.buttonCancel.TabIndex = 1
        Me.buttonCancel.Text = "キャンセル"
        '
        'checkWide
        '
        Me.checkWide.AutoSize = True
        Me.checkWide.BackColor = System.Drawing.SystemColors.Control
        Me.checkWide.Cursor = System.Windows.Forms.Cursors.Default
        Me.checkWide.Enabled = False
        Me.checkWide.ForeColor = System.Drawing.SystemColors.ControlText
        Me.checkWide.Location = New System.Drawing.Point(210, 43)
        Me.checkWide.Name = "checkWide"
        Me.checkWide.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.checkWide.Size = New System.Drawing.Size(70, 17)
        Me.checkWide.TabIndex = 13
        Me.checkWide.Text = "全角変換"
        Me.checkWide.UseVisualStyleBackColor = False
        '
        'textTakeout
        '
        Me.textTakeout.AcceptsReturn = True
        Me.textTakeout.BackColor = System.Drawing.SystemColors.Window
        Me.textTakeout.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.textTakeout.Enabled = False
        Me.textTakeout.ForeColor = System.Drawing.SystemColors.WindowText
        Me.textTakeout.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.textTakeout.Location = New System.Drawing.Point(311, 8)
        Me.textTakeout.MaxLength = 0
        Me.textTakeout.Name = "textTakeout"
        Me.textTakeout.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.textTakeout.Size = New System.Drawing.Size(42, 22)
        Me.textTakeout.TabIndex = 12
        Me.textTakeout.Tag = "1"
        Me.textTakeout.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'textStart
        '
        Me.textStart.AcceptsReturn = True
        Me.textStart.BackColor = System.Drawing.SystemColors.Window
        Me.textStart.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.textStart.Enabled = False
        Me.textStart.ForeColor = System.Drawing.SystemColors.WindowText
        Me.textStart.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.textStart.Location = New System.Drawing.Point(217, 8)
        Me.textStart.MaxLength = 0
        Me.textStart.Name = "textStart"
        Me.textStart.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.textStart.Size = New System.Drawing.Size(44, 22)
        Me.textStart.TabIndex = 11
        Me.textStart.Tag = "0"
        Me.textStart.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'comboSelect
        '
        Me.comboSelect.BackColor = System.Drawing.SystemColors.Window
        Me.comboSelect.Cursor = System.Windows.Forms.Cursors.Default
        Me.comboSelect.ForeColor = System.Drawing.SystemColors.WindowText
        Me.comboSelect.Location = New System.Drawing.Point(56, 9)
        Me.comboSelect.Name = "comboSelect"
        Me.comboSelect.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comboSelect.Size = New System.Drawing.Size(112, 21)
        Me.comboSelect.TabIndex = 10
        '
        'labelTakeout
        '
        Me.labelTakeout.AutoSize = True
        Me.labelTakeout.BackColor = System.Drawing.SystemColors.Control
        Me.labelTakeout.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelTakeout.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelTakeout.Location = New System.Drawing.Point(267, 11)
        Me.labelTakeout.Name = "labelTakeout"
        Me.labelTakeout.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelTakeout.Size = New System.Drawing.Size(40, 13)
        Me.labelTakeout.TabIndex = 16
        Me.labelTakeout.Tag = "2"
        Me.labelTakeout.Text = "取出桁"
        '
        'labelStart
        '
        Me.labelStart.AutoSize = True
        Me.labelStart.BackColor = System.Drawing.SystemColors.Control
        Me.labelStart.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelStart.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelStart.Location = New System.Drawing.Point(172, 11)
        Me.labelStart.Name = "labelStart"
        Me.labelStart.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelStart.Size = New System.Drawing.Size(40, 13)
        Me.labelStart.TabIndex = 15
        Me.labelStart.Tag = "0"
        Me.labelStart.Text = "開始桁"
        '
        'labelSelect
        '
        Me.labelSelect.AutoSize = True
        Me.labelSelect.BackColor = System.Drawing.SystemColors.Control
        Me.labelSelect.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelSelect.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelSelect.Location = New System.Drawing.Point(10, 14)
        Me.labelSelect.Name = "labelSelect"
        Me.labelSelect.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelSelect.Size = New System.Drawing.Size(40, 13)
        Me.labelSelect.TabIndex = 14
        Me.labelSelect.Tag = "1"
        Me.labelSelect.Text = "式選択"
        '
        'textSpecial
        '
        Me.textSpecial.Enabled = False
        Me.textSpecial.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.textSpecial.Location = New System.Drawing.Point(13, 66)
        Me.textSpecial.Multiline = True
        Me.textSpecial.Name = "textSpecial"
        Me.textSpecial.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.textSpecial.Size = New System.Drawing.Size(368, 57)
        Me.textSpecial.TabIndex = 17
        '
        'labelSpecial
        '
        Me.labelSpecial.AutoSize = True
        Me.labelSpecial.BackColor = System.Drawing.SystemColors.Control
        Me.labelSpecial.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelSpecial.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelSpecial.Location = New System.Drawing.Point(10, 48)
        Me.labelSpecial.Name = "labelSpecial"
        Me.labelSpecial.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelSpecial.Size = New System.Drawing.Size(62, 13)
        Me.labelSpecial.TabIndex = 18
        Me.labelSpecial.Tag = "1"
        Me.labelSpecial.Text = "特殊式設定"
        '
        'dSCalculation
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.CancelButton = Me.buttonCancel
        Me.ClientSize = New System.Drawing.Size(398, 174)
        Me.Controls.Add(Me.textSpecial)
        Me.Controls.Add(Me.checkWide)
        Me.Controls.Add(Me.textTakeout)
        Me.Controls.Add(Me.textStart)
        Me.Controls.Add(Me.comboSelect)
        Me.Controls.Add(Me.labelTakeout)
        Me.Controls.Add(Me.labelStart)
        Me.Controls.Add(Me.labelSelect)
        Me.Controls.Add(Me.buttonOK)
        Me.Controls.Add(Me.buttonCancel)
        Me.Controls.Add(Me.labelSpecial)
        Me.Font = New System.Drawing.Font("Yu Gothic UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dSCalculation"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "計算式設定"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents buttonOK As System.Windows.Forms.Button
    Friend WithEvents buttonCancel As System.Windows.Forms.Button
    Public WithEvents checkWide As System.Windows.Forms.CheckBox
    Public WithEvents textTakeout As System.Windows.Forms.TextBox
    Public WithEvents textStart As System.Windows.Forms.TextBox
    Public WithEvents comboSelect As System.Windows.Forms.ComboBox
    Public WithEvents labelTakeout As System.Windows.Forms.Label
    Public WithEvents labelStart As System.Windows.Forms.Label
    Public WithEvents labelSelect As System.Windows.Forms.Label
    Friend WithEvents textSpecial As System.Windows.Forms.TextBox
    Public WithEvents labelSpecial As System.Windows.Forms.Label
    Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
End Class
