<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fRConvert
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fRConvert))
        Me.buttonRun = New System.Windows.Forms.Button()
        Me.buttonSaveFolder = New System.Windows.Forms.Button()
        Me.textSaveFolder = New System.Windows.Forms.TextBox()
        Me.labelSaveFolder = New System.Windows.Forms.Label()
        Me.buttonSourceFolder = New System.Windows.Forms.Button()
        Me.textSourceFolder = New System.Windows.Forms.TextBox()
        Me.labelSourceFolder = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.labelHint = New System.Windows.Forms.Label()
        Me.buttonAP21 = New System.Windows.Forms.Button()
        Me.buttonTorbenor = New System.Windows.Forms.Button()
        Me.ButtonMigration = New System.Windows.Forms.Button()
        Me.ButtonVerClear = New System.Windows.Forms.Button()
        Me.ButtonPaperReset = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'buttonRun
        '
        Me.buttonRun.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.buttonRun.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.buttonRun.Location = New System.Drawing.Point(12, 173)
        Me.buttonRun.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.buttonRun.Name = "buttonRun"
        Me.buttonRun.Size = New System.Drawing.Size(110, 32)
        Me.buttonRun.TabIndex = 32
        Me.buttonRun.Text = "実行"
        '
        'buttonSaveFolder
        '
        Me.buttonSaveFolder.BackColor = System.Drawing.SystemColors.Control
        Me.buttonSaveFolder.Cursor = System.Windows.Forms.Cursors.Default
        Me.buttonSaveFolder.ForeColor = System.Drawing.SystemColors.ControlText
        Me.buttonSaveFolder.Location = New System.Drawing.Point(399, 77)
        Me.buttonSaveFolder.Name = "buttonSaveFolder"
        Me.buttonSaveFolder.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.buttonSaveFolder.Size = New System.Drawing.Size(70, 23)
        Me.buttonSaveFolder.TabIndex = 31
        Me.buttonSaveFolder.Text = "参照"
        Me.buttonSaveFolder.UseVisualStyleBackColor = False
        '
        'textSaveFolder
        '
        Me.textSaveFolder.AcceptsReturn = True
        Me.textSaveFolder.BackColor = System.Drawing.SystemColors.Window
        Me.textSaveFolder.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.textSaveFolder.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.textSaveFolder.ForeColor = System.Drawing.SystemColors.WindowText
        Me.textSaveFolder.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.textSaveFolder.Location = New System.Drawing.Point(94, 75)
        Me.textSaveFolder.MaxLength = 0
        Me.textSaveFolder.Multiline = True
        Me.textSaveFolder.Name = "textSaveFolder"
        Me.textSaveFolder.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.textSaveFolder.Size = New System.Drawing.Size(298, 55)
        Me.textSaveFolder.TabIndex = 30
        '
        'labelSaveFolder
        '
        Me.labelSaveFolder.AutoSize = True
        Me.labelSaveFolder.BackColor = System.Drawing.SystemColors.Control
        Me.labelSaveFolder.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelSaveFolder.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelSaveFolder.Location = New System.Drawing.Point(10, 77)
        Me.labelSaveFolder.Name = "labelSaveFolder"
        Me.labelSaveFolder.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelSaveFolder.Size = New System.Drawing.Size(74, 13)
        Me.labelSaveFolder.TabIndex = 29
        Me.labelSaveFolder.Tag = "0"
        Me.labelSaveFolder.Text = "保存先フォルダ"
        '
        'buttonSourceFolder
        '
        Me.buttonSourceFolder.BackColor = System.Drawing.SystemColors.Control
        Me.buttonSourceFolder.Cursor = System.Windows.Forms.Cursors.Default
        Me.buttonSourceFolder.ForeColor = System.Drawing.SystemColors.ControlText
        Me.buttonSourceFolder.Location = New System.Drawing.Point(399, 13)
        Me.buttonSourceFolder.Name = "buttonSourceFolder"
        Me.buttonSourceFolder.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.buttonSourceFolder.Size = New System.Drawing.Size(70, 23)
        Me.buttonSourceFolder.TabIndex = 28
        Me.buttonSourceFolder.Text = "参照"
        Me.buttonSourceFolder.UseVisualStyleBackColor = False
        '
        'textSourceFolder
        '
        Me.textSourceFolder.AcceptsReturn = True
        Me.textSourceFolder.BackColor = System.Drawing.SystemColors.Window
        Me.textSourceFolder.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.textSourceFolder.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.textSourceFolder.ForeColor = System.Drawing.SystemColors.WindowText
        Me.textSourceFolder.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.textSourceFolder.Location = New System.Drawing.Point(94, 10)
        Me.textSourceFolder.MaxLength = 0
        Me.textSourceFolder.Multiline = True
        Me.textSourceFolder.Name = "textSourceFolder"
        Me.textSourceFolder.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.textSourceFolder.Size = New System.Drawing.Size(298, 55)
        Me.textSourceFolder.TabIndex = 27
        '
        'labelSourceFolder
        '
        Me.labelSourceFolder.AutoSize = True
        Me.labelSourceFolder.BackColor = System.Drawing.SystemColors.Control
        Me.labelSourceFolder.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelSourceFolder.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelSourceFolder.Location = New System.Drawing.Point(10, 13)
        Me.labelSourceFolder.Name = "labelSourceFolder"
        Me.labelSourceFolder.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelSourceFolder.Size = New System.Drawing.Size(74, 13)
        Me.labelSourceFolder.TabIndex = 26
        Me.labelSourceFolder.Tag = "0"
        Me.labelSourceFolder.Text = "変換元フォルダ"
        '
        'labelHint
        '
        Me.labelHint.BackColor = System.Drawing.SystemColors.Control
        Me.labelHint.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelHint.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelHint.Location = New System.Drawing.Point(27, 135)
        Me.labelHint.Name = "labelHint"
        Me.labelHint.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelHint.Size = New System.Drawing.Size(436, 27)
        Me.labelHint.TabIndex = 33
        Me.labelHint.Tag = "0"
        Me.labelHint.Text = "保存先フォルダ"
        Me.labelHint.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'buttonAP21
        '
        Me.buttonAP21.BackColor = System.Drawing.SystemColors.Control
        Me.buttonAP21.Cursor = System.Windows.Forms.Cursors.Default
        Me.buttonAP21.ForeColor = System.Drawing.SystemColors.ControlText
        Me.buttonAP21.Location = New System.Drawing.Point(399, 41)
        Me.buttonAP21.Name = "buttonAP21"
        Me.buttonAP21.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.buttonAP21.Size = New System.Drawing.Size(70, 23)
        Me.buttonAP21.TabIndex = 34
        Me.buttonAP21.Text = "資料作成"
        Me.buttonAP21.UseVisualStyleBackColor = False
        '
        'buttonTorbenor
        '
        Me.buttonTorbenor.BackColor = System.Drawing.SystemColors.Control
        Me.buttonTorbenor.Cursor = System.Windows.Forms.Cursors.Default
        Me.buttonTorbenor.ForeColor = System.Drawing.SystemColors.ControlText
        Me.buttonTorbenor.Location = New System.Drawing.Point(399, 106)
        Me.buttonTorbenor.Name = "buttonTorbenor"
        Me.buttonTorbenor.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.buttonTorbenor.Size = New System.Drawing.Size(70, 23)
        Me.buttonTorbenor.TabIndex = 35
        Me.buttonTorbenor.Text = "資料作成"
        Me.buttonTorbenor.UseVisualStyleBackColor = False
        '
        'ButtonMigration
        '
        Me.ButtonMigration.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.ButtonMigration.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ButtonMigration.Location = New System.Drawing.Point(128, 173)
        Me.ButtonMigration.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ButtonMigration.Name = "ButtonMigration"
        Me.ButtonMigration.Size = New System.Drawing.Size(110, 32)
        Me.ButtonMigration.TabIndex = 36
        Me.ButtonMigration.Text = "実行"
        '
        'ButtonVerClear
        '
        Me.ButtonVerClear.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.ButtonVerClear.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ButtonVerClear.Location = New System.Drawing.Point(247, 173)
        Me.ButtonVerClear.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ButtonVerClear.Name = "ButtonVerClear"
        Me.ButtonVerClear.Size = New System.Drawing.Size(110, 32)
        Me.ButtonVerClear.TabIndex = 37
        Me.ButtonVerClear.Text = "実行"
        '
        'ButtonPaperReset
        '
        Me.ButtonPaperReset.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.ButtonPaperReset.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ButtonPaperReset.Location = New System.Drawing.Point(364, 173)
        Me.ButtonPaperReset.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ButtonPaperReset.Name = "ButtonPaperReset"
        Me.ButtonPaperReset.Size = New System.Drawing.Size(110, 32)
        Me.ButtonPaperReset.TabIndex = 38
        Me.ButtonPaperReset.Text = "実行"
        '
        'fRConvert
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(486, 216)
        Me.Controls.Add(Me.ButtonPaperReset)
        Me.Controls.Add(Me.ButtonVerClear)
        Me.Controls.Add(Me.ButtonMigration)
        Me.Controls.Add(Me.buttonTorbenor)
        Me.Controls.Add(Me.buttonAP21)
        Me.Controls.Add(Me.labelHint)
        Me.Controls.Add(Me.buttonRun)
        Me.Controls.Add(Me.buttonSaveFolder)
        Me.Controls.Add(Me.textSaveFolder)
        Me.Controls.Add(Me.labelSaveFolder)
        Me.Controls.Add(Me.buttonSourceFolder)
        Me.Controls.Add(Me.textSourceFolder)
        Me.Controls.Add(Me.labelSourceFolder)
        Me.Font = New System.Drawing.Font("Yu Gothic UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "fRConvert"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "楽送　データコンバート"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents buttonRun As System.Windows.Forms.Button
    Public WithEvents buttonSaveFolder As System.Windows.Forms.Button
    Public WithEvents textSaveFolder As System.Windows.Forms.TextBox
    Public WithEvents labelSaveFolder As System.Windows.Forms.Label
    Public WithEvents buttonSourceFolder As System.Windows.Forms.Button
    Public WithEvents textSourceFolder As System.Windows.Forms.TextBox
    Public WithEvents labelSourceFolder As System.Windows.Forms.Label
    Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents labelHint As System.Windows.Forms.Label
    Public WithEvents buttonAP21 As System.Windows.Forms.Button
    Public WithEvents buttonTorbenor As System.Windows.Forms.Button
    Friend WithEvents ButtonMigration As System.Windows.Forms.Button
    Friend WithEvents ButtonVerClear As System.Windows.Forms.Button
    Friend WithEvents ButtonPaperReset As System.Windows.Forms.Button

End Class
