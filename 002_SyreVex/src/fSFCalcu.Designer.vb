<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class fSFCalcu
    Inherits System.Windows.Forms.Form
#Region "Windows フォーム デザイナーで生成されたコード "

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        MyBase.New()
        'この呼び出しは Windows フォーム デザイナで必要です。
        InitializeComponent()
    End Sub
    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub
    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents buttonString As System.Windows.Forms.Button
    Public WithEvents groupString As System.Windows.Forms.GroupBox
    Public WithEvents textHint As System.Windows.Forms.TextBox
    Public WithEvents buttonRound As System.Windows.Forms.Button
    Public WithEvents buttonKiriage As System.Windows.Forms.Button
    Public WithEvents buttonKirisute As System.Windows.Forms.Button
    Public WithEvents groupMarume As System.Windows.Forms.GroupBox
    Public WithEvents buttonSum As System.Windows.Forms.Button
    Public WithEvents buttonKasan As System.Windows.Forms.Button
    Public WithEvents buttonGensan As System.Windows.Forms.Button
    Public WithEvents buttonJyouzan As System.Windows.Forms.Button
    Public WithEvents buttonJyosan As System.Windows.Forms.Button
    Public WithEvents buttonMod As System.Windows.Forms.Button
    Public WithEvents buttonLeft As System.Windows.Forms.Button
    Public WithEvents buttonRight As System.Windows.Forms.Button
    Public WithEvents groupEnzan As System.Windows.Forms.GroupBox
    Public WithEvents labelField As System.Windows.Forms.Label
    Public WithEvents labelCalcu As System.Windows.Forms.Label
    '注意: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
        Me.buttonString = New System.Windows.Forms.Button
        Me.buttonSum = New System.Windows.Forms.Button
        Me.buttonKasan = New System.Windows.Forms.Button
        Me.buttonGensan = New System.Windows.Forms.Button
        Me.buttonJyouzan = New System.Windows.Forms.Button
        Me.buttonJyosan = New System.Windows.Forms.Button
        Me.buttonMod = New System.Windows.Forms.Button
        Me.groupString = New System.Windows.Forms.GroupBox
        Me.textHint = New System.Windows.Forms.TextBox
        Me.groupMarume = New System.Windows.Forms.GroupBox
        Me.buttonRound = New System.Windows.Forms.Button
        Me.buttonKiriage = New System.Windows.Forms.Button
        Me.buttonKirisute = New System.Windows.Forms.Button
        Me.groupEnzan = New System.Windows.Forms.GroupBox
        Me.buttonLeft = New System.Windows.Forms.Button
        Me.buttonRight = New System.Windows.Forms.Button
        Me.labelField = New System.Windows.Forms.Label
        Me.labelCalcu = New System.Windows.Forms.Label
        Me.fncMenu = New System.Windows.Forms.MenuStrip
        Me.gridField = New CS_DATAGRIDVIEW
        Me.gridCalcu = New CS_DATAGRIDVIEW
        Me.groupString.SuspendLayout()
        Me.groupMarume.SuspendLayout()
        Me.groupEnzan.SuspendLayout()
        CType(Me.gridField, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gridCalcu, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'buttonString
        '
        Me.buttonString.AutoSize = True
        Me.buttonString.BackColor = System.Drawing.SystemColors.Control
        Me.buttonString.Cursor = System.Windows.Forms.Cursors.Default
        Me.buttonString.ForeColor = System.Drawing.SystemColors.ControlText
        Me.buttonString.Location = New System.Drawing.Point(32, 22)
        Me.buttonString.Margin = New System.Windows.Forms.Padding(0)
        Me.buttonString.Name = "buttonString"
        Me.buttonString.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.buttonString.Size = New System.Drawing.Size(49, 23)
        Me.buttonString.TabIndex = 0
        Me.buttonString.Tag = "0"
        Me.buttonString.Text = "ON"
        Me.ToolTip1.SetToolTip(Me.buttonString, "文字列計算用に文を挿入")
        Me.buttonString.UseVisualStyleBackColor = False
        '
        'buttonSum
        '
        Me.buttonSum.AutoSize = True
        Me.buttonSum.BackColor = System.Drawing.SystemColors.Control
        Me.buttonSum.Cursor = System.Windows.Forms.Cursors.Default
        Me.buttonSum.ForeColor = System.Drawing.SystemColors.ControlText
        Me.buttonSum.Location = New System.Drawing.Point(365, 18)
        Me.buttonSum.Margin = New System.Windows.Forms.Padding(0)
        Me.buttonSum.Name = "buttonSum"
        Me.buttonSum.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.buttonSum.Size = New System.Drawing.Size(39, 23)
        Me.buttonSum.TabIndex = 7
        Me.buttonSum.Tag = "7"
        Me.buttonSum.Text = "Sum"
        Me.ToolTip1.SetToolTip(Me.buttonSum, "複数行項目の合計計算")
        Me.buttonSum.UseVisualStyleBackColor = False
        '
        'buttonKasan
        '
        Me.buttonKasan.AutoSize = True
        Me.buttonKasan.BackColor = System.Drawing.SystemColors.Control
        Me.buttonKasan.Cursor = System.Windows.Forms.Cursors.Default
        Me.buttonKasan.ForeColor = System.Drawing.SystemColors.ControlText
        Me.buttonKasan.Location = New System.Drawing.Point(13, 18)
        Me.buttonKasan.Margin = New System.Windows.Forms.Padding(0)
        Me.buttonKasan.Name = "buttonKasan"
        Me.buttonKasan.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.buttonKasan.Size = New System.Drawing.Size(39, 23)
        Me.buttonKasan.TabIndex = 0
        Me.buttonKasan.Tag = "0"
        Me.buttonKasan.Text = "+"
        Me.ToolTip1.SetToolTip(Me.buttonKasan, "たし算")
        Me.buttonKasan.UseVisualStyleBackColor = False
        '
        'buttonGensan
        '
        Me.buttonGensan.AutoSize = True
        Me.buttonGensan.BackColor = System.Drawing.SystemColors.Control
        Me.buttonGensan.Cursor = System.Windows.Forms.Cursors.Default
        Me.buttonGensan.ForeColor = System.Drawing.SystemColors.ControlText
        Me.buttonGensan.Location = New System.Drawing.Point(64, 18)
        Me.buttonGensan.Margin = New System.Windows.Forms.Padding(0)
        Me.buttonGensan.Name = "buttonGensan"
        Me.buttonGensan.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.buttonGensan.Size = New System.Drawing.Size(39, 23)
        Me.buttonGensan.TabIndex = 1
        Me.buttonGensan.Tag = "1"
        Me.buttonGensan.Text = "-"
        Me.ToolTip1.SetToolTip(Me.buttonGensan, "ひき算")
        Me.buttonGensan.UseVisualStyleBackColor = False
        '
        'buttonJyouzan
        '
        Me.buttonJyouzan.AutoSize = True
        Me.buttonJyouzan.BackColor = System.Drawing.SystemColors.Control
        Me.buttonJyouzan.Cursor = System.Windows.Forms.Cursors.Default
        Me.buttonJyouzan.ForeColor = System.Drawing.SystemColors.ControlText
        Me.buttonJyouzan.Location = New System.Drawing.Point(114, 18)
        Me.buttonJyouzan.Margin = New System.Windows.Forms.Padding(0)
        Me.buttonJyouzan.Name = "buttonJyouzan"
        Me.buttonJyouzan.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.buttonJyouzan.Size = New System.Drawing.Size(39, 23)
        Me.buttonJyouzan.TabIndex = 2
        Me.buttonJyouzan.Tag = "2"
        Me.buttonJyouzan.Text = "*"
        Me.ToolTip1.SetToolTip(Me.buttonJyouzan, "かけ算")
        Me.buttonJyouzan.UseVisualStyleBackColor = False
        '
        'buttonJyosan
        '
        Me.buttonJyosan.AutoSize = True
        Me.buttonJyosan.BackColor = System.Drawing.SystemColors.Control
        Me.buttonJyosan.Cursor = System.Windows.Forms.Cursors.Default
        Me.buttonJyosan.ForeColor = System.Drawing.SystemColors.ControlText
        Me.buttonJyosan.Location = New System.Drawing.Point(164, 18)
        Me.buttonJyosan.Margin = New System.Windows.Forms.Padding(0)
        Me.buttonJyosan.Name = "buttonJyosan"
        Me.buttonJyosan.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.buttonJyosan.Size = New System.Drawing.Size(39, 23)
        Me.buttonJyosan.TabIndex = 3
        Me.buttonJyosan.Tag = "3"
        Me.buttonJyosan.Text = "/"
        Me.ToolTip1.SetToolTip(Me.buttonJyosan, "わり算")
        Me.buttonJyosan.UseVisualStyleBackColor = False
        '
        'buttonMod
        '
        Me.buttonMod.AutoSize = True
        Me.buttonMod.BackColor = System.Drawing.SystemColors.Control
        Me.buttonMod.Cursor = System.Windows.Forms.Cursors.Default
        Me.buttonMod.ForeColor = System.Drawing.SystemColors.ControlText
        Me.buttonMod.Location = New System.Drawing.Point(215, 18)
        Me.buttonMod.Margin = New System.Windows.Forms.Padding(0)
        Me.buttonMod.Name = "buttonMod"
        Me.buttonMod.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.buttonMod.Size = New System.Drawing.Size(39, 23)
        Me.buttonMod.TabIndex = 4
        Me.buttonMod.Tag = "4"
        Me.buttonMod.Text = "Mod"
        Me.ToolTip1.SetToolTip(Me.buttonMod, "あまり")
        Me.buttonMod.UseVisualStyleBackColor = False
        '
        'groupString
        '
        Me.groupString.AutoSize = True
        Me.groupString.BackColor = System.Drawing.SystemColors.Control
        Me.groupString.Controls.Add(Me.buttonString)
        Me.groupString.ForeColor = System.Drawing.SystemColors.ControlText
        Me.groupString.Location = New System.Drawing.Point(14, 314)
        Me.groupString.Margin = New System.Windows.Forms.Padding(0)
        Me.groupString.Name = "groupString"
        Me.groupString.Padding = New System.Windows.Forms.Padding(0)
        Me.groupString.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.groupString.Size = New System.Drawing.Size(113, 60)
        Me.groupString.TabIndex = 9
        Me.groupString.TabStop = False
        Me.groupString.Text = "文字列計算"
        '
        'textHint
        '
        Me.textHint.AcceptsReturn = True
        Me.textHint.BackColor = System.Drawing.SystemColors.Control
        Me.textHint.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.textHint.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.textHint.ForeColor = System.Drawing.SystemColors.WindowText
        Me.textHint.Location = New System.Drawing.Point(10, 379)
        Me.textHint.MaxLength = 0
        Me.textHint.Multiline = True
        Me.textHint.Name = "textHint"
        Me.textHint.ReadOnly = True
        Me.textHint.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.textHint.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.textHint.Size = New System.Drawing.Size(433, 71)
        Me.textHint.TabIndex = 0
        Me.textHint.TabStop = False
        Me.textHint.Text = "編集する場合は、F5:編集をクリックしてください。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'groupMarume
        '
        Me.groupMarume.AutoSize = True
        Me.groupMarume.BackColor = System.Drawing.SystemColors.Control
        Me.groupMarume.Controls.Add(Me.buttonRound)
        Me.groupMarume.Controls.Add(Me.buttonKiriage)
        Me.groupMarume.Controls.Add(Me.buttonKirisute)
        Me.groupMarume.ForeColor = System.Drawing.SystemColors.ControlText
        Me.groupMarume.Location = New System.Drawing.Point(141, 315)
        Me.groupMarume.Margin = New System.Windows.Forms.Padding(0)
        Me.groupMarume.Name = "groupMarume"
        Me.groupMarume.Padding = New System.Windows.Forms.Padding(0)
        Me.groupMarume.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.groupMarume.Size = New System.Drawing.Size(303, 60)
        Me.groupMarume.TabIndex = 5
        Me.groupMarume.TabStop = False
        Me.groupMarume.Text = "丸め"
        '
        'buttonRound
        '
        Me.buttonRound.AutoSize = True
        Me.buttonRound.BackColor = System.Drawing.SystemColors.Control
        Me.buttonRound.Cursor = System.Windows.Forms.Cursors.Default
        Me.buttonRound.ForeColor = System.Drawing.SystemColors.ControlText
        Me.buttonRound.Location = New System.Drawing.Point(210, 22)
        Me.buttonRound.Margin = New System.Windows.Forms.Padding(0)
        Me.buttonRound.Name = "buttonRound"
        Me.buttonRound.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.buttonRound.Size = New System.Drawing.Size(67, 23)
        Me.buttonRound.TabIndex = 2
        Me.buttonRound.Tag = "2"
        Me.buttonRound.Text = "四捨五入"
        Me.buttonRound.UseVisualStyleBackColor = False
        '
        'buttonKiriage
        '
        Me.buttonKiriage.AutoSize = True
        Me.buttonKiriage.BackColor = System.Drawing.SystemColors.Control
        Me.buttonKiriage.Cursor = System.Windows.Forms.Cursors.Default
        Me.buttonKiriage.ForeColor = System.Drawing.SystemColors.ControlText
        Me.buttonKiriage.Location = New System.Drawing.Point(113, 22)
        Me.buttonKiriage.Margin = New System.Windows.Forms.Padding(0)
        Me.buttonKiriage.Name = "buttonKiriage"
        Me.buttonKiriage.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.buttonKiriage.Size = New System.Drawing.Size(67, 23)
        Me.buttonKiriage.TabIndex = 1
        Me.buttonKiriage.Tag = "1"
        Me.buttonKiriage.Text = "切上"
        Me.buttonKiriage.UseVisualStyleBackColor = False
        '
        'buttonKirisute
        '
        Me.buttonKirisute.AutoSize = True
        Me.buttonKirisute.BackColor = System.Drawing.SystemColors.Control
        Me.buttonKirisute.Cursor = System.Windows.Forms.Cursors.Default
        Me.buttonKirisute.ForeColor = System.Drawing.SystemColors.ControlText
        Me.buttonKirisute.Location = New System.Drawing.Point(16, 22)
        Me.buttonKirisute.Margin = New System.Windows.Forms.Padding(0)
        Me.buttonKirisute.Name = "buttonKirisute"
        Me.buttonKirisute.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.buttonKirisute.Size = New System.Drawing.Size(67, 23)
        Me.buttonKirisute.TabIndex = 0
        Me.buttonKirisute.Tag = "0"
        Me.buttonKirisute.Text = "切捨"
        Me.buttonKirisute.UseVisualStyleBackColor = False
        '
        'groupEnzan
        '
        Me.groupEnzan.AutoSize = True
        Me.groupEnzan.BackColor = System.Drawing.SystemColors.Control
        Me.groupEnzan.Controls.Add(Me.buttonSum)
        Me.groupEnzan.Controls.Add(Me.buttonKasan)
        Me.groupEnzan.Controls.Add(Me.buttonGensan)
        Me.groupEnzan.Controls.Add(Me.buttonJyouzan)
        Me.groupEnzan.Controls.Add(Me.buttonJyosan)
        Me.groupEnzan.Controls.Add(Me.buttonMod)
        Me.groupEnzan.Controls.Add(Me.buttonLeft)
        Me.groupEnzan.Controls.Add(Me.buttonRight)
        Me.groupEnzan.ForeColor = System.Drawing.SystemColors.ControlText
        Me.groupEnzan.Location = New System.Drawing.Point(10, 257)
        Me.groupEnzan.Margin = New System.Windows.Forms.Padding(0)
        Me.groupEnzan.Name = "groupEnzan"
        Me.groupEnzan.Padding = New System.Windows.Forms.Padding(0)
        Me.groupEnzan.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.groupEnzan.Size = New System.Drawing.Size(433, 56)
        Me.groupEnzan.TabIndex = 4
        Me.groupEnzan.TabStop = False
        Me.groupEnzan.Text = "演算子"
        '
        'buttonLeft
        '
        Me.buttonLeft.AutoSize = True
        Me.buttonLeft.BackColor = System.Drawing.SystemColors.Control
        Me.buttonLeft.Cursor = System.Windows.Forms.Cursors.Default
        Me.buttonLeft.ForeColor = System.Drawing.SystemColors.ControlText
        Me.buttonLeft.Location = New System.Drawing.Point(265, 18)
        Me.buttonLeft.Margin = New System.Windows.Forms.Padding(0)
        Me.buttonLeft.Name = "buttonLeft"
        Me.buttonLeft.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.buttonLeft.Size = New System.Drawing.Size(39, 23)
        Me.buttonLeft.TabIndex = 5
        Me.buttonLeft.Tag = "5"
        Me.buttonLeft.Text = "("
        Me.buttonLeft.UseVisualStyleBackColor = False
        '
        'buttonRight
        '
        Me.buttonRight.AutoSize = True
        Me.buttonRight.BackColor = System.Drawing.SystemColors.Control
        Me.buttonRight.Cursor = System.Windows.Forms.Cursors.Default
        Me.buttonRight.ForeColor = System.Drawing.SystemColors.ControlText
        Me.buttonRight.Location = New System.Drawing.Point(315, 18)
        Me.buttonRight.Margin = New System.Windows.Forms.Padding(0)
        Me.buttonRight.Name = "buttonRight"
        Me.buttonRight.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.buttonRight.Size = New System.Drawing.Size(39, 23)
        Me.buttonRight.TabIndex = 6
        Me.buttonRight.Tag = "6"
        Me.buttonRight.Text = ")"
        Me.buttonRight.UseVisualStyleBackColor = False
        '
        'labelField
        '
        Me.labelField.AutoSize = True
        Me.labelField.BackColor = System.Drawing.SystemColors.Control
        Me.labelField.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelField.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelField.Location = New System.Drawing.Point(458, 30)
        Me.labelField.Name = "labelField"
        Me.labelField.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelField.Size = New System.Drawing.Size(53, 13)
        Me.labelField.TabIndex = 3
        Me.labelField.Text = "データ項目"
        '
        'labelCalcu
        '
        Me.labelCalcu.AutoSize = True
        Me.labelCalcu.BackColor = System.Drawing.SystemColors.Control
        Me.labelCalcu.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelCalcu.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelCalcu.Location = New System.Drawing.Point(11, 30)
        Me.labelCalcu.Name = "labelCalcu"
        Me.labelCalcu.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelCalcu.Size = New System.Drawing.Size(40, 13)
        Me.labelCalcu.TabIndex = 13
        Me.labelCalcu.Text = "式内容"
        '
        'fncMenu
        '
        Me.fncMenu.Font = New System.Drawing.Font("メイリオ", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.fncMenu.Location = New System.Drawing.Point(0, 0)
        Me.fncMenu.Name = "fncMenu"
        Me.fncMenu.Padding = New System.Windows.Forms.Padding(5, 2, 0, 2)
        Me.fncMenu.ShowItemToolTips = True
        Me.fncMenu.Size = New System.Drawing.Size(687, 24)
        Me.fncMenu.TabIndex = 16
        Me.fncMenu.Text = "　　"
        '
        'gridField
        '
        Me.gridField.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.gridField.Location = New System.Drawing.Point(460, 45)
        Me.gridField.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.gridField.Name = "gridField"
        Me.gridField.RowTemplate.Height = 21
        Me.gridField.Size = New System.Drawing.Size(217, 405)
        Me.gridField.TabIndex = 1
        '
        'gridCalcu
        '
        Me.gridCalcu.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.gridCalcu.Location = New System.Drawing.Point(10, 45)
        Me.gridCalcu.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.gridCalcu.Name = "gridCalcu"
        Me.gridCalcu.RowTemplate.Height = 21
        Me.gridCalcu.Size = New System.Drawing.Size(433, 210)
        Me.gridCalcu.TabIndex = 0
        '
        'fSFCalcu
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(687, 461)
        Me.Controls.Add(Me.fncMenu)
        Me.Controls.Add(Me.gridField)
        Me.Controls.Add(Me.gridCalcu)
        Me.Controls.Add(Me.groupString)
        Me.Controls.Add(Me.textHint)
        Me.Controls.Add(Me.groupMarume)
        Me.Controls.Add(Me.groupEnzan)
        Me.Controls.Add(Me.labelField)
        Me.Controls.Add(Me.labelCalcu)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Yu Gothic UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(3, 49)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "fSFCalcu"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "データ計算式"
        Me.groupString.ResumeLayout(False)
        Me.groupString.PerformLayout()
        Me.groupMarume.ResumeLayout(False)
        Me.groupMarume.PerformLayout()
        Me.groupEnzan.ResumeLayout(False)
        Me.groupEnzan.PerformLayout()
        CType(Me.gridField, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gridCalcu, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents gridCalcu As CS_DATAGRIDVIEW
    Friend WithEvents gridField As CS_DATAGRIDVIEW
    Friend WithEvents fncMenu As System.Windows.Forms.MenuStrip
#End Region 
End Class
