<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dRSectionWarifuPageSetting
#Region "Windows フォーム デザイナで必要です。"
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
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.groupMargin = New System.Windows.Forms.GroupBox()
        Me.textMarginTop = New System.Windows.Forms.TextBox()
        Me.textMarginLeft = New System.Windows.Forms.TextBox()
        Me.labelMarginTop = New System.Windows.Forms.Label()
        Me.labelMarginLeft = New System.Windows.Forms.Label()
        Me.groupOrientation = New System.Windows.Forms.GroupBox()
        Me.radioHorizontal = New System.Windows.Forms.RadioButton()
        Me.radioVartical = New System.Windows.Forms.RadioButton()
        Me.groupPaperSize = New System.Windows.Forms.GroupBox()
        Me.labelUnit = New System.Windows.Forms.Label()
        Me.textPaperHeight = New System.Windows.Forms.TextBox()
        Me.textPaperWidth = New System.Windows.Forms.TextBox()
        Me.labelPaperSizeHeight = New System.Windows.Forms.Label()
        Me.labelPaperSizeWidth = New System.Windows.Forms.Label()
        Me.labelPaperSource = New System.Windows.Forms.Label()
        Me.labelPaperSize = New System.Windows.Forms.Label()
        Me.comboPrinter = New System.Windows.Forms.ComboBox()
        Me.labelPrinter = New System.Windows.Forms.Label()
        Me.buttonOK = New System.Windows.Forms.Button()
        Me.buttonCancel = New System.Windows.Forms.Button()
        Me.buttonProperty = New System.Windows.Forms.Button()
        Me.textPaperSize = New System.Windows.Forms.TextBox()
        Me.textPaperSource = New System.Windows.Forms.TextBox()
        Me.groupMargin.SuspendLayout()
        Me.groupOrientation.SuspendLayout()
        Me.groupPaperSize.SuspendLayout()
        Me.SuspendLayout()
        '
        'groupMargin
        '
        Me.groupMargin.BackColor = System.Drawing.SystemColors.Control
        Me.groupMargin.Controls.Add(Me.textMarginTop)
        Me.groupMargin.Controls.Add(Me.textMarginLeft)
        Me.groupMargin.Controls.Add(Me.labelMarginTop)
        Me.groupMargin.Controls.Add(Me.labelMarginLeft)
        Me.groupMargin.ForeColor = System.Drawing.SystemColors.ControlText
        Me.groupMargin.Location = New System.Drawing.Point(20, 187)
        Me.groupMargin.Margin = New System.Windows.Forms.Padding(0)
        Me.groupMargin.Name = "groupMargin"
        Me.groupMargin.Padding = New System.Windows.Forms.Padding(0)
        Me.groupMargin.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.groupMargin.Size = New System.Drawing.Size(175, 50)
        Me.groupMargin.TabIndex = 107
        Me.groupMargin.TabStop = False
        Me.groupMargin.Text = "余白"
        '
        'textMarginTop
        '
        Me.textMarginTop.AcceptsReturn = True
        Me.textMarginTop.BackColor = System.Drawing.SystemColors.Window
        Me.textMarginTop.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.textMarginTop.ForeColor = System.Drawing.SystemColors.WindowText
        Me.textMarginTop.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.textMarginTop.Location = New System.Drawing.Point(34, 19)
        Me.textMarginTop.MaxLength = 0
        Me.textMarginTop.Name = "textMarginTop"
        Me.textMarginTop.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.textMarginTop.Size = New System.Drawing.Size(47, 22)
        Me.textMarginTop.TabIndex = 13
        Me.textMarginTop.Text = "0.00"
        Me.textMarginTop.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'textMarginLeft
        '
        Me.textMarginLeft.AcceptsReturn = True
        Me.textMarginLeft.BackColor = System.Drawing.SystemColors.Window
        Me.textMarginLeft.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.textMarginLeft.ForeColor = System.Drawing.SystemColors.WindowText
        Me.textMarginLeft.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.textMarginLeft.Location = New System.Drawing.Point(114, 19)
        Me.textMarginLeft.MaxLength = 0
        Me.textMarginLeft.Name = "textMarginLeft"
        Me.textMarginLeft.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.textMarginLeft.Size = New System.Drawing.Size(47, 22)
        Me.textMarginLeft.TabIndex = 14
        Me.textMarginLeft.Text = "0.00"
        Me.textMarginLeft.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'labelMarginTop
        '
        Me.labelMarginTop.AutoSize = True
        Me.labelMarginTop.BackColor = System.Drawing.SystemColors.Control
        Me.labelMarginTop.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelMarginTop.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelMarginTop.Location = New System.Drawing.Point(11, 23)
        Me.labelMarginTop.Name = "labelMarginTop"
        Me.labelMarginTop.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelMarginTop.Size = New System.Drawing.Size(18, 13)
        Me.labelMarginTop.TabIndex = 33
        Me.labelMarginTop.Text = "上"
        '
        'labelMarginLeft
        '
        Me.labelMarginLeft.AutoSize = True
        Me.labelMarginLeft.BackColor = System.Drawing.SystemColors.Control
        Me.labelMarginLeft.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelMarginLeft.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelMarginLeft.Location = New System.Drawing.Point(92, 24)
        Me.labelMarginLeft.Name = "labelMarginLeft"
        Me.labelMarginLeft.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelMarginLeft.Size = New System.Drawing.Size(18, 13)
        Me.labelMarginLeft.TabIndex = 32
        Me.labelMarginLeft.Text = "左"
        '
        'groupOrientation
        '
        Me.groupOrientation.BackColor = System.Drawing.SystemColors.Control
        Me.groupOrientation.Controls.Add(Me.radioHorizontal)
        Me.groupOrientation.Controls.Add(Me.radioVartical)
        Me.groupOrientation.ForeColor = System.Drawing.SystemColors.ControlText
        Me.groupOrientation.Location = New System.Drawing.Point(278, 113)
        Me.groupOrientation.Margin = New System.Windows.Forms.Padding(0)
        Me.groupOrientation.Name = "groupOrientation"
        Me.groupOrientation.Padding = New System.Windows.Forms.Padding(0)
        Me.groupOrientation.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.groupOrientation.Size = New System.Drawing.Size(109, 70)
        Me.groupOrientation.TabIndex = 106
        Me.groupOrientation.TabStop = False
        Me.groupOrientation.Text = "用紙方向"
        '
        'radioHorizontal
        '
        Me.radioHorizontal.AutoSize = True
        Me.radioHorizontal.BackColor = System.Drawing.SystemColors.Control
        Me.radioHorizontal.Cursor = System.Windows.Forms.Cursors.Default
        Me.radioHorizontal.Enabled = False
        Me.radioHorizontal.ForeColor = System.Drawing.SystemColors.ControlText
        Me.radioHorizontal.Location = New System.Drawing.Point(22, 47)
        Me.radioHorizontal.Margin = New System.Windows.Forms.Padding(0)
        Me.radioHorizontal.Name = "radioHorizontal"
        Me.radioHorizontal.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.radioHorizontal.Size = New System.Drawing.Size(55, 17)
        Me.radioHorizontal.TabIndex = 11
        Me.radioHorizontal.Tag = "1"
        Me.radioHorizontal.Text = "横向き"
        Me.radioHorizontal.UseVisualStyleBackColor = False
        '
        'radioVartical
        '
        Me.radioVartical.AutoSize = True
        Me.radioVartical.BackColor = System.Drawing.SystemColors.Control
        Me.radioVartical.Checked = True
        Me.radioVartical.Cursor = System.Windows.Forms.Cursors.Default
        Me.radioVartical.Enabled = False
        Me.radioVartical.ForeColor = System.Drawing.SystemColors.ControlText
        Me.radioVartical.Location = New System.Drawing.Point(22, 21)
        Me.radioVartical.Name = "radioVartical"
        Me.radioVartical.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.radioVartical.Size = New System.Drawing.Size(55, 17)
        Me.radioVartical.TabIndex = 10
        Me.radioVartical.TabStop = True
        Me.radioVartical.Tag = "0"
        Me.radioVartical.Text = "縦向き"
        Me.radioVartical.UseVisualStyleBackColor = False
        '
        'groupPaperSize
        '
        Me.groupPaperSize.BackColor = System.Drawing.SystemColors.Control
        Me.groupPaperSize.Controls.Add(Me.labelUnit)
        Me.groupPaperSize.Controls.Add(Me.textPaperHeight)
        Me.groupPaperSize.Controls.Add(Me.textPaperWidth)
        Me.groupPaperSize.Controls.Add(Me.labelPaperSizeHeight)
        Me.groupPaperSize.Controls.Add(Me.labelPaperSizeWidth)
        Me.groupPaperSize.ForeColor = System.Drawing.SystemColors.ControlText
        Me.groupPaperSize.Location = New System.Drawing.Point(19, 113)
        Me.groupPaperSize.Margin = New System.Windows.Forms.Padding(0)
        Me.groupPaperSize.Name = "groupPaperSize"
        Me.groupPaperSize.Padding = New System.Windows.Forms.Padding(0)
        Me.groupPaperSize.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.groupPaperSize.Size = New System.Drawing.Size(248, 70)
        Me.groupPaperSize.TabIndex = 105
        Me.groupPaperSize.TabStop = False
        Me.groupPaperSize.Text = "用紙サイズ"
        '
        'labelUnit
        '
        Me.labelUnit.AutoSize = True
        Me.labelUnit.Location = New System.Drawing.Point(186, 48)
        Me.labelUnit.Margin = New System.Windows.Forms.Padding(0)
        Me.labelUnit.Name = "labelUnit"
        Me.labelUnit.Size = New System.Drawing.Size(47, 13)
        Me.labelUnit.TabIndex = 34
        Me.labelUnit.Text = "mm単位"
        '
        'textPaperHeight
        '
        Me.textPaperHeight.AcceptsReturn = True
        Me.textPaperHeight.BackColor = System.Drawing.SystemColors.Window
        Me.textPaperHeight.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.textPaperHeight.Enabled = False
        Me.textPaperHeight.ForeColor = System.Drawing.SystemColors.WindowText
        Me.textPaperHeight.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.textPaperHeight.Location = New System.Drawing.Point(65, 20)
        Me.textPaperHeight.MaxLength = 0
        Me.textPaperHeight.Name = "textPaperHeight"
        Me.textPaperHeight.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.textPaperHeight.Size = New System.Drawing.Size(47, 22)
        Me.textPaperHeight.TabIndex = 5
        Me.textPaperHeight.Text = "0.00"
        Me.textPaperHeight.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'textPaperWidth
        '
        Me.textPaperWidth.AcceptsReturn = True
        Me.textPaperWidth.BackColor = System.Drawing.SystemColors.Window
        Me.textPaperWidth.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.textPaperWidth.Enabled = False
        Me.textPaperWidth.ForeColor = System.Drawing.SystemColors.WindowText
        Me.textPaperWidth.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.textPaperWidth.Location = New System.Drawing.Point(184, 21)
        Me.textPaperWidth.MaxLength = 0
        Me.textPaperWidth.Name = "textPaperWidth"
        Me.textPaperWidth.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.textPaperWidth.Size = New System.Drawing.Size(47, 22)
        Me.textPaperWidth.TabIndex = 6
        Me.textPaperWidth.Text = "0.00"
        Me.textPaperWidth.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'labelPaperSizeHeight
        '
        Me.labelPaperSizeHeight.AutoSize = True
        Me.labelPaperSizeHeight.BackColor = System.Drawing.SystemColors.Control
        Me.labelPaperSizeHeight.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelPaperSizeHeight.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelPaperSizeHeight.Location = New System.Drawing.Point(11, 25)
        Me.labelPaperSizeHeight.Name = "labelPaperSizeHeight"
        Me.labelPaperSizeHeight.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelPaperSizeHeight.Size = New System.Drawing.Size(44, 13)
        Me.labelPaperSizeHeight.TabIndex = 33
        Me.labelPaperSizeHeight.Text = "縦サイズ"
        '
        'labelPaperSizeWidth
        '
        Me.labelPaperSizeWidth.AutoSize = True
        Me.labelPaperSizeWidth.BackColor = System.Drawing.SystemColors.Control
        Me.labelPaperSizeWidth.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelPaperSizeWidth.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelPaperSizeWidth.Location = New System.Drawing.Point(134, 25)
        Me.labelPaperSizeWidth.Name = "labelPaperSizeWidth"
        Me.labelPaperSizeWidth.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelPaperSizeWidth.Size = New System.Drawing.Size(44, 13)
        Me.labelPaperSizeWidth.TabIndex = 32
        Me.labelPaperSizeWidth.Text = "横サイズ"
        '
        'labelPaperSource
        '
        Me.labelPaperSource.AutoSize = True
        Me.labelPaperSource.BackColor = System.Drawing.SystemColors.Control
        Me.labelPaperSource.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelPaperSource.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelPaperSource.Location = New System.Drawing.Point(12, 89)
        Me.labelPaperSource.Name = "labelPaperSource"
        Me.labelPaperSource.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelPaperSource.Size = New System.Drawing.Size(51, 13)
        Me.labelPaperSource.TabIndex = 114
        Me.labelPaperSource.Text = "給紙方法"
        '
        'labelPaperSize
        '
        Me.labelPaperSize.AutoSize = True
        Me.labelPaperSize.BackColor = System.Drawing.SystemColors.Control
        Me.labelPaperSize.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelPaperSize.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelPaperSize.Location = New System.Drawing.Point(12, 63)
        Me.labelPaperSize.Name = "labelPaperSize"
        Me.labelPaperSize.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelPaperSize.Size = New System.Drawing.Size(55, 13)
        Me.labelPaperSize.TabIndex = 113
        Me.labelPaperSize.Text = "用紙サイズ"
        '
        'comboPrinter
        '
        Me.comboPrinter.BackColor = System.Drawing.Color.White
        Me.comboPrinter.Cursor = System.Windows.Forms.Cursors.Default
        Me.comboPrinter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.comboPrinter.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.comboPrinter.ForeColor = System.Drawing.SystemColors.WindowText
        Me.comboPrinter.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.comboPrinter.Location = New System.Drawing.Point(83, 8)
        Me.comboPrinter.Name = "comboPrinter"
        Me.comboPrinter.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comboPrinter.Size = New System.Drawing.Size(304, 21)
        Me.comboPrinter.TabIndex = 102
        '
        'labelPrinter
        '
        Me.labelPrinter.AutoSize = True
        Me.labelPrinter.BackColor = System.Drawing.SystemColors.Control
        Me.labelPrinter.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelPrinter.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelPrinter.Location = New System.Drawing.Point(12, 11)
        Me.labelPrinter.Name = "labelPrinter"
        Me.labelPrinter.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelPrinter.Size = New System.Drawing.Size(50, 13)
        Me.labelPrinter.TabIndex = 112
        Me.labelPrinter.Text = "プリンタ名"
        '
        'buttonOK
        '
        Me.buttonOK.AutoSize = True
        Me.buttonOK.Location = New System.Drawing.Point(225, 197)
        Me.buttonOK.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.buttonOK.Name = "buttonOK"
        Me.buttonOK.Size = New System.Drawing.Size(78, 38)
        Me.buttonOK.TabIndex = 115
        Me.buttonOK.Text = "OK"
        '
        'buttonCancel
        '
        Me.buttonCancel.AutoSize = True
        Me.buttonCancel.Location = New System.Drawing.Point(310, 197)
        Me.buttonCancel.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.buttonCancel.Name = "buttonCancel"
        Me.buttonCancel.Size = New System.Drawing.Size(78, 38)
        Me.buttonCancel.TabIndex = 116
        Me.buttonCancel.Text = "キャンセル"
        '
        'buttonProperty
        '
        Me.buttonProperty.BackColor = System.Drawing.SystemColors.Control
        Me.buttonProperty.Location = New System.Drawing.Point(82, 32)
        Me.buttonProperty.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.buttonProperty.Name = "buttonProperty"
        Me.buttonProperty.Size = New System.Drawing.Size(306, 26)
        Me.buttonProperty.TabIndex = 3
        Me.buttonProperty.Text = "プリンタのプロパティ"
        Me.buttonProperty.UseVisualStyleBackColor = False
        '
        'textPaperSize
        '
        Me.textPaperSize.BackColor = System.Drawing.SystemColors.Control
        Me.textPaperSize.Enabled = False
        Me.textPaperSize.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.textPaperSize.Location = New System.Drawing.Point(82, 60)
        Me.textPaperSize.Name = "textPaperSize"
        Me.textPaperSize.ReadOnly = True
        Me.textPaperSize.Size = New System.Drawing.Size(305, 22)
        Me.textPaperSize.TabIndex = 118
        '
        'textPaperSource
        '
        Me.textPaperSource.BackColor = System.Drawing.SystemColors.Control
        Me.textPaperSource.Enabled = False
        Me.textPaperSource.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.textPaperSource.Location = New System.Drawing.Point(82, 84)
        Me.textPaperSource.Name = "textPaperSource"
        Me.textPaperSource.ReadOnly = True
        Me.textPaperSource.Size = New System.Drawing.Size(305, 22)
        Me.textPaperSource.TabIndex = 119
        '
        'dRSectionWarifuPageSetting
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.ClientSize = New System.Drawing.Size(402, 246)
        Me.Controls.Add(Me.textPaperSource)
        Me.Controls.Add(Me.textPaperSize)
        Me.Controls.Add(Me.buttonProperty)
        Me.Controls.Add(Me.groupMargin)
        Me.Controls.Add(Me.groupOrientation)
        Me.Controls.Add(Me.groupPaperSize)
        Me.Controls.Add(Me.labelPaperSource)
        Me.Controls.Add(Me.labelPaperSize)
        Me.Controls.Add(Me.comboPrinter)
        Me.Controls.Add(Me.labelPrinter)
        Me.Controls.Add(Me.buttonOK)
        Me.Controls.Add(Me.buttonCancel)
        Me.Font = New System.Drawing.Font("Yu Gothic UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dRSectionWarifuPageSetting"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "新規書式設定"
        Me.groupMargin.ResumeLayout(False)
        Me.groupMargin.PerformLayout()
        Me.groupOrientation.ResumeLayout(False)
        Me.groupOrientation.PerformLayout()
        Me.groupPaperSize.ResumeLayout(False)
        Me.groupPaperSize.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents groupMargin As System.Windows.Forms.GroupBox
    Public WithEvents textMarginTop As System.Windows.Forms.TextBox
    Public WithEvents textMarginLeft As System.Windows.Forms.TextBox
    Public WithEvents labelMarginTop As System.Windows.Forms.Label
    Public WithEvents labelMarginLeft As System.Windows.Forms.Label
    Public WithEvents groupOrientation As System.Windows.Forms.GroupBox
    Public WithEvents radioHorizontal As System.Windows.Forms.RadioButton
    Public WithEvents radioVartical As System.Windows.Forms.RadioButton
    Public WithEvents groupPaperSize As System.Windows.Forms.GroupBox
    Public WithEvents textPaperHeight As System.Windows.Forms.TextBox
    Public WithEvents textPaperWidth As System.Windows.Forms.TextBox
    Public WithEvents labelPaperSizeHeight As System.Windows.Forms.Label
    Public WithEvents labelPaperSizeWidth As System.Windows.Forms.Label
    Public WithEvents labelPaperSource As System.Windows.Forms.Label
    Public WithEvents labelPaperSize As System.Windows.Forms.Label
    Public WithEvents comboPrinter As System.Windows.Forms.ComboBox
    Public WithEvents labelPrinter As System.Windows.Forms.Label
    Friend WithEvents buttonOK As System.Windows.Forms.Button
    Friend WithEvents buttonCancel As System.Windows.Forms.Button
    Friend WithEvents buttonProperty As System.Windows.Forms.Button
    Friend WithEvents textPaperSize As System.Windows.Forms.TextBox
    Friend WithEvents textPaperSource As System.Windows.Forms.TextBox
    Friend WithEvents labelUnit As Label
#End Region

End Class
