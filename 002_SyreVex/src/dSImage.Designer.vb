<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dSImage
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
        Me.components = New System.ComponentModel.Container
        Me.buttonCancel = New System.Windows.Forms.Button
        Me.buttonOK = New System.Windows.Forms.Button
        Me.textWidth = New System.Windows.Forms.TextBox
        Me.textHeight = New System.Windows.Forms.TextBox
        Me.gruopLayout = New System.Windows.Forms.GroupBox
        Me.radioLayout1 = New System.Windows.Forms.RadioButton
        Me.radioLayout0 = New System.Windows.Forms.RadioButton
        Me.radioLayout2 = New System.Windows.Forms.RadioButton
        Me.labelHeight = New System.Windows.Forms.Label
        Me.labelWidth = New System.Windows.Forms.Label
        Me.labelUnit = New System.Windows.Forms.Label
        Me.gruopAngle = New System.Windows.Forms.GroupBox
        Me.radioAngle270 = New System.Windows.Forms.RadioButton
        Me.radioAngle180 = New System.Windows.Forms.RadioButton
        Me.radioAngle90 = New System.Windows.Forms.RadioButton
        Me.radioAngle0 = New System.Windows.Forms.RadioButton
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.checkPrintOff = New System.Windows.Forms.CheckBox
        Me.CheckTransparent = New System.Windows.Forms.CheckBox
        Me.gruopLayout.SuspendLayout()
        Me.gruopAngle.SuspendLayout()
        Me.SuspendLayout()
        '
        'buttonCancel
        '
        Me.buttonCancel.AutoSize = True
        Me.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.buttonCancel.Location = New System.Drawing.Point(185, 56)
        Me.buttonCancel.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.buttonCancel.Name = "buttonCancel"
        Me.buttonCancel.Size = New System.Drawing.Size(70, 25)
        Me.buttonCancel.TabIndex = 12
        Me.buttonCancel.Text = "キャンセル"
        '
        'buttonOK
        '
        Me.buttonOK.AutoSize = True
        Me.buttonOK.Location = New System.Drawing.Point(185, 22)
        Me.buttonOK.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.buttonOK.Name = "buttonOK"
        Me.buttonOK.Size = New System.Drawing.Size(70, 25)
        Me.buttonOK.TabIndex = 11
        Me.buttonOK.Text = "OK"
        '
        'textWidth
        '
        Me.textWidth.AcceptsReturn = True
        Me.textWidth.BackColor = System.Drawing.SystemColors.Window
        Me.textWidth.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.textWidth.ForeColor = System.Drawing.SystemColors.WindowText
        Me.textWidth.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.textWidth.Location = New System.Drawing.Point(184, 113)
        Me.textWidth.MaxLength = 6
        Me.textWidth.Name = "textWidth"
        Me.textWidth.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.textWidth.Size = New System.Drawing.Size(47, 22)
        Me.textWidth.TabIndex = 5
        Me.textWidth.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'textHeight
        '
        Me.textHeight.AcceptsReturn = True
        Me.textHeight.BackColor = System.Drawing.SystemColors.Window
        Me.textHeight.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.textHeight.ForeColor = System.Drawing.SystemColors.WindowText
        Me.textHeight.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.textHeight.Location = New System.Drawing.Point(71, 113)
        Me.textHeight.MaxLength = 6
        Me.textHeight.Name = "textHeight"
        Me.textHeight.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.textHeight.Size = New System.Drawing.Size(47, 22)
        Me.textHeight.TabIndex = 4
        Me.textHeight.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'gruopLayout
        '
        Me.gruopLayout.AutoSize = True
        Me.gruopLayout.BackColor = System.Drawing.SystemColors.Control
        Me.gruopLayout.Controls.Add(Me.radioLayout1)
        Me.gruopLayout.Controls.Add(Me.radioLayout0)
        Me.gruopLayout.Controls.Add(Me.radioLayout2)
        Me.gruopLayout.ForeColor = System.Drawing.SystemColors.ControlText
        Me.gruopLayout.Location = New System.Drawing.Point(13, 9)
        Me.gruopLayout.Margin = New System.Windows.Forms.Padding(0)
        Me.gruopLayout.Name = "gruopLayout"
        Me.gruopLayout.Padding = New System.Windows.Forms.Padding(0)
        Me.gruopLayout.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.gruopLayout.Size = New System.Drawing.Size(157, 95)
        Me.gruopLayout.TabIndex = 0
        Me.gruopLayout.TabStop = False
        Me.gruopLayout.Text = "表示方式"
        '
        'radioLayout1
        '
        Me.radioLayout1.AutoSize = True
        Me.radioLayout1.BackColor = System.Drawing.SystemColors.Control
        Me.radioLayout1.Cursor = System.Windows.Forms.Cursors.Default
        Me.radioLayout1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.radioLayout1.Location = New System.Drawing.Point(14, 40)
        Me.radioLayout1.Margin = New System.Windows.Forms.Padding(0)
        Me.radioLayout1.Name = "radioLayout1"
        Me.radioLayout1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.radioLayout1.Size = New System.Drawing.Size(110, 17)
        Me.radioLayout1.TabIndex = 2
        Me.radioLayout1.TabStop = True
        Me.radioLayout1.Tag = "1"
        Me.radioLayout1.Text = "ズーム(縦横比維持)"
        Me.radioLayout1.UseVisualStyleBackColor = False
        '
        'radioLayout0
        '
        Me.radioLayout0.AutoSize = True
        Me.radioLayout0.BackColor = System.Drawing.SystemColors.Control
        Me.radioLayout0.Cursor = System.Windows.Forms.Cursors.Default
        Me.radioLayout0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.radioLayout0.Location = New System.Drawing.Point(14, 18)
        Me.radioLayout0.Margin = New System.Windows.Forms.Padding(0)
        Me.radioLayout0.Name = "radioLayout0"
        Me.radioLayout0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.radioLayout0.Size = New System.Drawing.Size(47, 17)
        Me.radioLayout0.TabIndex = 1
        Me.radioLayout0.TabStop = True
        Me.radioLayout0.Tag = "0"
        Me.radioLayout0.Text = "原寸"
        Me.radioLayout0.UseVisualStyleBackColor = False
        '
        'radioLayout2
        '
        Me.radioLayout2.AutoSize = True
        Me.radioLayout2.BackColor = System.Drawing.SystemColors.Control
        Me.radioLayout2.Cursor = System.Windows.Forms.Cursors.Default
        Me.radioLayout2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.radioLayout2.Location = New System.Drawing.Point(14, 63)
        Me.radioLayout2.Margin = New System.Windows.Forms.Padding(0)
        Me.radioLayout2.Name = "radioLayout2"
        Me.radioLayout2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.radioLayout2.Size = New System.Drawing.Size(125, 17)
        Me.radioLayout2.TabIndex = 3
        Me.radioLayout2.TabStop = True
        Me.radioLayout2.Tag = "2"
        Me.radioLayout2.Text = "ストレッチ(縦横比可変)"
        Me.radioLayout2.UseVisualStyleBackColor = False
        '
        'labelHeight
        '
        Me.labelHeight.AutoSize = True
        Me.labelHeight.BackColor = System.Drawing.SystemColors.Control
        Me.labelHeight.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelHeight.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelHeight.Location = New System.Drawing.Point(17, 116)
        Me.labelHeight.Name = "labelHeight"
        Me.labelHeight.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelHeight.Size = New System.Drawing.Size(44, 13)
        Me.labelHeight.TabIndex = 16
        Me.labelHeight.Text = "縦サイズ"
        Me.labelHeight.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'labelWidth
        '
        Me.labelWidth.AutoSize = True
        Me.labelWidth.BackColor = System.Drawing.SystemColors.Control
        Me.labelWidth.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelWidth.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelWidth.Location = New System.Drawing.Point(131, 116)
        Me.labelWidth.Name = "labelWidth"
        Me.labelWidth.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelWidth.Size = New System.Drawing.Size(44, 13)
        Me.labelWidth.TabIndex = 15
        Me.labelWidth.Text = "横サイズ"
        Me.labelWidth.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'labelUnit
        '
        Me.labelUnit.AutoSize = True
        Me.labelUnit.BackColor = System.Drawing.SystemColors.Control
        Me.labelUnit.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelUnit.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelUnit.Location = New System.Drawing.Point(235, 123)
        Me.labelUnit.Name = "labelUnit"
        Me.labelUnit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelUnit.Size = New System.Drawing.Size(21, 13)
        Me.labelUnit.TabIndex = 14
        Me.labelUnit.Text = "cm"
        '
        'gruopAngle
        '
        Me.gruopAngle.AutoSize = True
        Me.gruopAngle.BackColor = System.Drawing.SystemColors.Control
        Me.gruopAngle.Controls.Add(Me.radioAngle270)
        Me.gruopAngle.Controls.Add(Me.radioAngle180)
        Me.gruopAngle.Controls.Add(Me.radioAngle90)
        Me.gruopAngle.Controls.Add(Me.radioAngle0)
        Me.gruopAngle.ForeColor = System.Drawing.SystemColors.ControlText
        Me.gruopAngle.Location = New System.Drawing.Point(13, 165)
        Me.gruopAngle.Margin = New System.Windows.Forms.Padding(0)
        Me.gruopAngle.Name = "gruopAngle"
        Me.gruopAngle.Padding = New System.Windows.Forms.Padding(0)
        Me.gruopAngle.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.gruopAngle.Size = New System.Drawing.Size(206, 79)
        Me.gruopAngle.TabIndex = 6
        Me.gruopAngle.TabStop = False
        Me.gruopAngle.Text = "回転"
        '
        'radioAngle270
        '
        Me.radioAngle270.AutoSize = True
        Me.radioAngle270.BackColor = System.Drawing.SystemColors.Control
        Me.radioAngle270.Cursor = System.Windows.Forms.Cursors.Default
        Me.radioAngle270.ForeColor = System.Drawing.SystemColors.ControlText
        Me.radioAngle270.Location = New System.Drawing.Point(129, 44)
        Me.radioAngle270.Name = "radioAngle270"
        Me.radioAngle270.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.radioAngle270.Size = New System.Drawing.Size(54, 17)
        Me.radioAngle270.TabIndex = 10
        Me.radioAngle270.Tag = "3"
        Me.radioAngle270.Text = "270度"
        Me.radioAngle270.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.radioAngle270.UseVisualStyleBackColor = False
        '
        'radioAngle180
        '
        Me.radioAngle180.AutoSize = True
        Me.radioAngle180.BackColor = System.Drawing.SystemColors.Control
        Me.radioAngle180.Cursor = System.Windows.Forms.Cursors.Default
        Me.radioAngle180.ForeColor = System.Drawing.SystemColors.ControlText
        Me.radioAngle180.Location = New System.Drawing.Point(129, 19)
        Me.radioAngle180.Name = "radioAngle180"
        Me.radioAngle180.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.radioAngle180.Size = New System.Drawing.Size(54, 17)
        Me.radioAngle180.TabIndex = 9
        Me.radioAngle180.Tag = "2"
        Me.radioAngle180.Text = "180度"
        Me.radioAngle180.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.radioAngle180.UseVisualStyleBackColor = False
        '
        'radioAngle90
        '
        Me.radioAngle90.AutoSize = True
        Me.radioAngle90.BackColor = System.Drawing.SystemColors.Control
        Me.radioAngle90.Cursor = System.Windows.Forms.Cursors.Default
        Me.radioAngle90.ForeColor = System.Drawing.SystemColors.ControlText
        Me.radioAngle90.Location = New System.Drawing.Point(23, 44)
        Me.radioAngle90.Name = "radioAngle90"
        Me.radioAngle90.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.radioAngle90.Size = New System.Drawing.Size(48, 17)
        Me.radioAngle90.TabIndex = 8
        Me.radioAngle90.Tag = "1"
        Me.radioAngle90.Text = "90度"
        Me.radioAngle90.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.radioAngle90.UseVisualStyleBackColor = False
        '
        'radioAngle0
        '
        Me.radioAngle0.AutoSize = True
        Me.radioAngle0.BackColor = System.Drawing.SystemColors.Control
        Me.radioAngle0.Checked = True
        Me.radioAngle0.Cursor = System.Windows.Forms.Cursors.Default
        Me.radioAngle0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.radioAngle0.Location = New System.Drawing.Point(23, 19)
        Me.radioAngle0.Name = "radioAngle0"
        Me.radioAngle0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.radioAngle0.Size = New System.Drawing.Size(75, 17)
        Me.radioAngle0.TabIndex = 7
        Me.radioAngle0.TabStop = True
        Me.radioAngle0.Tag = "0"
        Me.radioAngle0.Text = "0度　標準"
        Me.radioAngle0.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.radioAngle0.UseVisualStyleBackColor = False
        '
        'checkPrintOff
        '
        Me.checkPrintOff.AutoSize = True
        Me.checkPrintOff.Location = New System.Drawing.Point(20, 145)
        Me.checkPrintOff.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.checkPrintOff.Name = "checkPrintOff"
        Me.checkPrintOff.Size = New System.Drawing.Size(92, 17)
        Me.checkPrintOff.TabIndex = 17
        Me.checkPrintOff.Text = "印刷時非表示"
        Me.checkPrintOff.UseVisualStyleBackColor = True
        '
        'CheckTransparent
        '
        Me.CheckTransparent.AutoSize = True
        Me.CheckTransparent.Location = New System.Drawing.Point(134, 146)
        Me.CheckTransparent.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.CheckTransparent.Name = "CheckTransparent"
        Me.CheckTransparent.Size = New System.Drawing.Size(87, 17)
        Me.CheckTransparent.TabIndex = 18
        Me.CheckTransparent.Text = "背景(白)透過"
        Me.CheckTransparent.UseVisualStyleBackColor = True
        '
        'dSImage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.buttonCancel
        Me.ClientSize = New System.Drawing.Size(268, 259)
        Me.Controls.Add(Me.CheckTransparent)
        Me.Controls.Add(Me.checkPrintOff)
        Me.Controls.Add(Me.gruopAngle)
        Me.Controls.Add(Me.textWidth)
        Me.Controls.Add(Me.textHeight)
        Me.Controls.Add(Me.gruopLayout)
        Me.Controls.Add(Me.labelHeight)
        Me.Controls.Add(Me.labelWidth)
        Me.Controls.Add(Me.labelUnit)
        Me.Controls.Add(Me.buttonCancel)
        Me.Controls.Add(Me.buttonOK)
        Me.Font = New System.Drawing.Font("Yu Gothic UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dSImage"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "画像設定"
        Me.gruopLayout.ResumeLayout(False)
        Me.gruopLayout.PerformLayout()
        Me.gruopAngle.ResumeLayout(False)
        Me.gruopAngle.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents buttonCancel As System.Windows.Forms.Button
    Friend WithEvents buttonOK As System.Windows.Forms.Button
    Public WithEvents textWidth As System.Windows.Forms.TextBox
    Public WithEvents textHeight As System.Windows.Forms.TextBox
    Public WithEvents gruopLayout As System.Windows.Forms.GroupBox
    Public WithEvents radioLayout1 As System.Windows.Forms.RadioButton
    Public WithEvents radioLayout0 As System.Windows.Forms.RadioButton
    Public WithEvents radioLayout2 As System.Windows.Forms.RadioButton
    Public WithEvents labelHeight As System.Windows.Forms.Label
    Public WithEvents labelWidth As System.Windows.Forms.Label
    Public WithEvents labelUnit As System.Windows.Forms.Label
    Public WithEvents gruopAngle As System.Windows.Forms.GroupBox
    Public WithEvents radioAngle270 As System.Windows.Forms.RadioButton
    Public WithEvents radioAngle180 As System.Windows.Forms.RadioButton
    Public WithEvents radioAngle90 As System.Windows.Forms.RadioButton
    Public WithEvents radioAngle0 As System.Windows.Forms.RadioButton
    Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents checkPrintOff As System.Windows.Forms.CheckBox
    Friend WithEvents CheckTransparent As System.Windows.Forms.CheckBox
End Class
