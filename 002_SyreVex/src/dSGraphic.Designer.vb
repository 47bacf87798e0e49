<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dSGraphic
    Inherits System.Windows.Forms.Form
#Region "Windows フォーム デザイナで生成されたコード "
    Public Sub New()
        MyBase.New()
        'この呼び出しは Windows フォーム デザイナで必要です。
        InitializeComponent()
    End Sub
    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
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
    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer
    Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.buttonOK = New System.Windows.Forms.Button
        Me.buttonCancel = New System.Windows.Forms.Button
        Me.comboSlope = New System.Windows.Forms.ComboBox
        Me.textColor = New System.Windows.Forms.TextBox
        Me.comboFill = New System.Windows.Forms.ComboBox
        Me.textLine = New System.Windows.Forms.TextBox
        Me.textWidth = New System.Windows.Forms.TextBox
        Me.textHeight = New System.Windows.Forms.TextBox
        Me.txtLeft = New System.Windows.Forms.TextBox
        Me.textTop = New System.Windows.Forms.TextBox
        Me.labelSlope = New System.Windows.Forms.Label
        Me.labelColor = New System.Windows.Forms.Label
        Me.labelFill = New System.Windows.Forms.Label
        Me.labelLine = New System.Windows.Forms.Label
        Me.labelWidth = New System.Windows.Forms.Label
        Me.labelHeight = New System.Windows.Forms.Label
        Me.labelLeft = New System.Windows.Forms.Label
        Me.labelTop = New System.Windows.Forms.Label
        Me.labelUnit = New System.Windows.Forms.Label
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.textBackColor = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'buttonOK
        '
        Me.buttonOK.AutoSize = True
        Me.buttonOK.Location = New System.Drawing.Point(120, 133)
        Me.buttonOK.Name = "buttonOK"
        Me.buttonOK.Size = New System.Drawing.Size(70, 25)
        Me.buttonOK.TabIndex = 8
        Me.buttonOK.Text = "OK"
        '
        'buttonCancel
        '
        Me.buttonCancel.AutoSize = True
        Me.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.buttonCancel.Location = New System.Drawing.Point(193, 133)
        Me.buttonCancel.Name = "buttonCancel"
        Me.buttonCancel.Size = New System.Drawing.Size(70, 25)
        Me.buttonCancel.TabIndex = 9
        Me.buttonCancel.Text = "キャンセル"
        '
        'comboSlope
        '
        Me.comboSlope.BackColor = System.Drawing.SystemColors.Window
        Me.comboSlope.Cursor = System.Windows.Forms.Cursors.Default
        Me.comboSlope.ForeColor = System.Drawing.SystemColors.WindowText
        Me.comboSlope.Location = New System.Drawing.Point(164, 98)
        Me.comboSlope.Name = "comboSlope"
        Me.comboSlope.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comboSlope.Size = New System.Drawing.Size(100, 21)
        Me.comboSlope.TabIndex = 7
        Me.comboSlope.Tag = "1"
        '
        'textColor
        '
        Me.textColor.AcceptsReturn = True
        Me.textColor.BackColor = System.Drawing.Color.White
        Me.textColor.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.textColor.ForeColor = System.Drawing.SystemColors.WindowText
        Me.textColor.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.textColor.Location = New System.Drawing.Point(55, 94)
        Me.textColor.MaxLength = 2
        Me.textColor.Name = "textColor"
        Me.textColor.ReadOnly = True
        Me.textColor.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.textColor.Size = New System.Drawing.Size(35, 22)
        Me.textColor.TabIndex = 5
        Me.textColor.Tag = "5"
        '
        'comboFill
        '
        Me.comboFill.BackColor = System.Drawing.SystemColors.Window
        Me.comboFill.Cursor = System.Windows.Forms.Cursors.Default
        Me.comboFill.ForeColor = System.Drawing.SystemColors.WindowText
        Me.comboFill.Location = New System.Drawing.Point(164, 68)
        Me.comboFill.Name = "comboFill"
        Me.comboFill.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comboFill.Size = New System.Drawing.Size(58, 21)
        Me.comboFill.TabIndex = 6
        Me.comboFill.Tag = "0"
        '
        'textLine
        '
        Me.textLine.AcceptsReturn = True
        Me.textLine.BackColor = System.Drawing.SystemColors.Window
        Me.textLine.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.textLine.ForeColor = System.Drawing.SystemColors.WindowText
        Me.textLine.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.textLine.Location = New System.Drawing.Point(55, 65)
        Me.textLine.MaxLength = 4
        Me.textLine.Name = "textLine"
        Me.textLine.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.textLine.Size = New System.Drawing.Size(48, 22)
        Me.textLine.TabIndex = 4
        Me.textLine.Tag = "4"
        Me.textLine.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'textWidth
        '
        Me.textWidth.AcceptsReturn = True
        Me.textWidth.BackColor = System.Drawing.SystemColors.Window
        Me.textWidth.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.textWidth.ForeColor = System.Drawing.SystemColors.WindowText
        Me.textWidth.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.textWidth.Location = New System.Drawing.Point(164, 39)
        Me.textWidth.MaxLength = 0
        Me.textWidth.Name = "textWidth"
        Me.textWidth.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.textWidth.Size = New System.Drawing.Size(54, 22)
        Me.textWidth.TabIndex = 3
        Me.textWidth.Tag = "3"
        Me.textWidth.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'textHeight
        '
        Me.textHeight.AcceptsReturn = True
        Me.textHeight.BackColor = System.Drawing.SystemColors.Window
        Me.textHeight.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.textHeight.ForeColor = System.Drawing.SystemColors.WindowText
        Me.textHeight.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.textHeight.Location = New System.Drawing.Point(164, 10)
        Me.textHeight.MaxLength = 0
        Me.textHeight.Name = "textHeight"
        Me.textHeight.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.textHeight.Size = New System.Drawing.Size(54, 22)
        Me.textHeight.TabIndex = 2
        Me.textHeight.Tag = "2"
        Me.textHeight.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtLeft
        '
        Me.txtLeft.AcceptsReturn = True
        Me.txtLeft.BackColor = System.Drawing.SystemColors.Window
        Me.txtLeft.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtLeft.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtLeft.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txtLeft.Location = New System.Drawing.Point(55, 37)
        Me.txtLeft.MaxLength = 0
        Me.txtLeft.Name = "txtLeft"
        Me.txtLeft.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtLeft.Size = New System.Drawing.Size(54, 22)
        Me.txtLeft.TabIndex = 1
        Me.txtLeft.Tag = "1"
        Me.txtLeft.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'textTop
        '
        Me.textTop.AcceptsReturn = True
        Me.textTop.BackColor = System.Drawing.SystemColors.Window
        Me.textTop.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.textTop.ForeColor = System.Drawing.SystemColors.WindowText
        Me.textTop.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.textTop.Location = New System.Drawing.Point(55, 8)
        Me.textTop.MaxLength = 0
        Me.textTop.Name = "textTop"
        Me.textTop.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.textTop.Size = New System.Drawing.Size(54, 22)
        Me.textTop.TabIndex = 0
        Me.textTop.Tag = "0"
        Me.textTop.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'labelSlope
        '
        Me.labelSlope.AutoSize = True
        Me.labelSlope.BackColor = System.Drawing.SystemColors.Control
        Me.labelSlope.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelSlope.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelSlope.Location = New System.Drawing.Point(125, 101)
        Me.labelSlope.Name = "labelSlope"
        Me.labelSlope.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelSlope.Size = New System.Drawing.Size(37, 13)
        Me.labelSlope.TabIndex = 35
        Me.labelSlope.Tag = "7"
        Me.labelSlope.Text = "線傾き"
        Me.labelSlope.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'labelColor
        '
        Me.labelColor.AutoSize = True
        Me.labelColor.BackColor = System.Drawing.SystemColors.Control
        Me.labelColor.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelColor.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelColor.Location = New System.Drawing.Point(10, 99)
        Me.labelColor.Name = "labelColor"
        Me.labelColor.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelColor.Size = New System.Drawing.Size(29, 13)
        Me.labelColor.TabIndex = 34
        Me.labelColor.Tag = "6"
        Me.labelColor.Text = "線色"
        Me.labelColor.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'labelFill
        '
        Me.labelFill.AutoSize = True
        Me.labelFill.BackColor = System.Drawing.SystemColors.Control
        Me.labelFill.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelFill.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelFill.Location = New System.Drawing.Point(125, 70)
        Me.labelFill.Name = "labelFill"
        Me.labelFill.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelFill.Size = New System.Drawing.Size(29, 13)
        Me.labelFill.TabIndex = 33
        Me.labelFill.Tag = "5"
        Me.labelFill.Text = "背景"
        Me.labelFill.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'labelLine
        '
        Me.labelLine.AutoSize = True
        Me.labelLine.BackColor = System.Drawing.SystemColors.Control
        Me.labelLine.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelLine.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelLine.Location = New System.Drawing.Point(10, 71)
        Me.labelLine.Name = "labelLine"
        Me.labelLine.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelLine.Size = New System.Drawing.Size(29, 13)
        Me.labelLine.TabIndex = 32
        Me.labelLine.Tag = "4"
        Me.labelLine.Text = "線幅"
        Me.labelLine.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'labelWidth
        '
        Me.labelWidth.AutoSize = True
        Me.labelWidth.BackColor = System.Drawing.SystemColors.Control
        Me.labelWidth.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelWidth.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelWidth.Location = New System.Drawing.Point(125, 43)
        Me.labelWidth.Name = "labelWidth"
        Me.labelWidth.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelWidth.Size = New System.Drawing.Size(18, 13)
        Me.labelWidth.TabIndex = 31
        Me.labelWidth.Tag = "3"
        Me.labelWidth.Text = "幅"
        Me.labelWidth.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'labelHeight
        '
        Me.labelHeight.AutoSize = True
        Me.labelHeight.BackColor = System.Drawing.SystemColors.Control
        Me.labelHeight.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelHeight.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelHeight.Location = New System.Drawing.Point(125, 13)
        Me.labelHeight.Name = "labelHeight"
        Me.labelHeight.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelHeight.Size = New System.Drawing.Size(25, 13)
        Me.labelHeight.TabIndex = 30
        Me.labelHeight.Tag = "2"
        Me.labelHeight.Text = "高さ"
        Me.labelHeight.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'labelLeft
        '
        Me.labelLeft.AutoSize = True
        Me.labelLeft.BackColor = System.Drawing.SystemColors.Control
        Me.labelLeft.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelLeft.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelLeft.Location = New System.Drawing.Point(10, 41)
        Me.labelLeft.Name = "labelLeft"
        Me.labelLeft.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelLeft.Size = New System.Drawing.Size(40, 13)
        Me.labelLeft.TabIndex = 29
        Me.labelLeft.Tag = "1"
        Me.labelLeft.Text = "左位置"
        Me.labelLeft.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'labelTop
        '
        Me.labelTop.AutoSize = True
        Me.labelTop.BackColor = System.Drawing.SystemColors.Control
        Me.labelTop.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelTop.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelTop.Location = New System.Drawing.Point(10, 10)
        Me.labelTop.Name = "labelTop"
        Me.labelTop.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelTop.Size = New System.Drawing.Size(40, 13)
        Me.labelTop.TabIndex = 28
        Me.labelTop.Tag = "0"
        Me.labelTop.Text = "上位置"
        Me.labelTop.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'labelUnit
        '
        Me.labelUnit.AutoSize = True
        Me.labelUnit.BackColor = System.Drawing.SystemColors.Control
        Me.labelUnit.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelUnit.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelUnit.Location = New System.Drawing.Point(42, 136)
        Me.labelUnit.Name = "labelUnit"
        Me.labelUnit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelUnit.Size = New System.Drawing.Size(43, 13)
        Me.labelUnit.TabIndex = 27
        Me.labelUnit.Tag = "8"
        Me.labelUnit.Text = "cm単位"
        '
        'textBackColor
        '
        Me.textBackColor.AcceptsReturn = True
        Me.textBackColor.BackColor = System.Drawing.Color.White
        Me.textBackColor.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.textBackColor.ForeColor = System.Drawing.SystemColors.WindowText
        Me.textBackColor.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.textBackColor.Location = New System.Drawing.Point(229, 69)
        Me.textBackColor.MaxLength = 2
        Me.textBackColor.Multiline = True
        Me.textBackColor.Name = "textBackColor"
        Me.textBackColor.ReadOnly = True
        Me.textBackColor.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.textBackColor.Size = New System.Drawing.Size(35, 20)
        Me.textBackColor.TabIndex = 36
        Me.textBackColor.Tag = "5"
        '
        'dSGraphic
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.buttonCancel
        Me.ClientSize = New System.Drawing.Size(279, 170)
        Me.Controls.Add(Me.textBackColor)
        Me.Controls.Add(Me.comboSlope)
        Me.Controls.Add(Me.textColor)
        Me.Controls.Add(Me.comboFill)
        Me.Controls.Add(Me.textLine)
        Me.Controls.Add(Me.textWidth)
        Me.Controls.Add(Me.textHeight)
        Me.Controls.Add(Me.txtLeft)
        Me.Controls.Add(Me.textTop)
        Me.Controls.Add(Me.labelSlope)
        Me.Controls.Add(Me.labelColor)
        Me.Controls.Add(Me.labelFill)
        Me.Controls.Add(Me.labelLine)
        Me.Controls.Add(Me.labelWidth)
        Me.Controls.Add(Me.labelHeight)
        Me.Controls.Add(Me.labelLeft)
        Me.Controls.Add(Me.labelTop)
        Me.Controls.Add(Me.labelUnit)
        Me.Controls.Add(Me.buttonOK)
        Me.Controls.Add(Me.buttonCancel)
        Me.Font = New System.Drawing.Font("Yu Gothic UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dSGraphic"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "図形調整"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents buttonOK As System.Windows.Forms.Button
    Friend WithEvents buttonCancel As System.Windows.Forms.Button
    Public WithEvents comboSlope As System.Windows.Forms.ComboBox
    Public WithEvents textColor As System.Windows.Forms.TextBox
    Public WithEvents comboFill As System.Windows.Forms.ComboBox
    Public WithEvents textLine As System.Windows.Forms.TextBox
    Public WithEvents textWidth As System.Windows.Forms.TextBox
    Public WithEvents textHeight As System.Windows.Forms.TextBox
    Public WithEvents txtLeft As System.Windows.Forms.TextBox
    Public WithEvents textTop As System.Windows.Forms.TextBox
    Public WithEvents labelSlope As System.Windows.Forms.Label
    Public WithEvents labelColor As System.Windows.Forms.Label
    Public WithEvents labelFill As System.Windows.Forms.Label
    Public WithEvents labelLine As System.Windows.Forms.Label
    Public WithEvents labelWidth As System.Windows.Forms.Label
    Public WithEvents labelHeight As System.Windows.Forms.Label
    Public WithEvents labelLeft As System.Windows.Forms.Label
    Public WithEvents labelTop As System.Windows.Forms.Label
    Public WithEvents labelUnit As System.Windows.Forms.Label
    Public WithEvents textBackColor As System.Windows.Forms.TextBox
#End Region
End Class
