<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRBackup
	Inherits System.Windows.Forms.Form
#Region "Windows フォーム デザイナーで生成されたコード "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'この呼び出しは、Windows フォーム デザイナーで必要です。
		InitializeComponent()
	End Sub
	'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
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
	Public WithEvents buttonClose As System.Windows.Forms.Button
	Public WithEvents buttonRun As System.Windows.Forms.Button
	Public WithEvents textBackupFolder As System.Windows.Forms.TextBox
	Public WithEvents buttonFolder As System.Windows.Forms.Button
	Public WithEvents lblFileName As System.Windows.Forms.Label
	Public WithEvents labelBackupFolder As System.Windows.Forms.Label
	'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
	'Windows フォーム デザイナーを使用して変更できます。  
	'コード エディタを使って変更しないでください。
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.buttonClose = New System.Windows.Forms.Button()
        Me.buttonRun = New System.Windows.Forms.Button()
        Me.textBackupFolder = New System.Windows.Forms.TextBox()
        Me.buttonFolder = New System.Windows.Forms.Button()
        Me.lblFileName = New System.Windows.Forms.Label()
        Me.labelBackupFolder = New System.Windows.Forms.Label()
        Me.textSaveCount = New System.Windows.Forms.TextBox()
        Me.labelSaveCount = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'buttonClose
        '
        Me.buttonClose.AutoSize = True
        Me.buttonClose.BackColor = System.Drawing.SystemColors.Control
        Me.buttonClose.Cursor = System.Windows.Forms.Cursors.Default
        Me.buttonClose.ForeColor = System.Drawing.SystemColors.ControlText
        Me.buttonClose.Location = New System.Drawing.Point(274, 59)
        Me.buttonClose.Name = "buttonClose"
        Me.buttonClose.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.buttonClose.Size = New System.Drawing.Size(65, 27)
        Me.buttonClose.TabIndex = 5
        Me.buttonClose.Tag = "12"
        Me.buttonClose.Text = "F12:終了"
        Me.buttonClose.UseVisualStyleBackColor = False
        '
        'buttonRun
        '
        Me.buttonRun.AutoSize = True
        Me.buttonRun.BackColor = System.Drawing.SystemColors.Control
        Me.buttonRun.Cursor = System.Windows.Forms.Cursors.Default
        Me.buttonRun.ForeColor = System.Drawing.SystemColors.ControlText
        Me.buttonRun.Location = New System.Drawing.Point(169, 59)
        Me.buttonRun.Name = "buttonRun"
        Me.buttonRun.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.buttonRun.Size = New System.Drawing.Size(65, 27)
        Me.buttonRun.TabIndex = 4
        Me.buttonRun.Tag = "5"
        Me.buttonRun.Text = "F5:実行"
        Me.buttonRun.UseVisualStyleBackColor = False
        '
        'textBackupFolder
        '
        Me.textBackupFolder.AcceptsReturn = True
        Me.textBackupFolder.BackColor = System.Drawing.SystemColors.Window
        Me.textBackupFolder.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.textBackupFolder.ForeColor = System.Drawing.SystemColors.WindowText
        Me.textBackupFolder.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.textBackupFolder.Location = New System.Drawing.Point(10, 26)
        Me.textBackupFolder.MaxLength = 0
        Me.textBackupFolder.Name = "textBackupFolder"
        Me.textBackupFolder.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.textBackupFolder.Size = New System.Drawing.Size(288, 22)
        Me.textBackupFolder.TabIndex = 1
        Me.textBackupFolder.WordWrap = False
        '
        'buttonFolder
        '
        Me.buttonFolder.AutoSize = True
        Me.buttonFolder.BackColor = System.Drawing.SystemColors.Control
        Me.buttonFolder.Cursor = System.Windows.Forms.Cursors.Default
        Me.buttonFolder.ForeColor = System.Drawing.SystemColors.ControlText
        Me.buttonFolder.Location = New System.Drawing.Point(303, 24)
        Me.buttonFolder.Name = "buttonFolder"
        Me.buttonFolder.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.buttonFolder.Size = New System.Drawing.Size(43, 27)
        Me.buttonFolder.TabIndex = 0
        Me.buttonFolder.Text = "参照"
        Me.buttonFolder.UseVisualStyleBackColor = False
        '
        'lblFileName
        '
        Me.lblFileName.BackColor = System.Drawing.SystemColors.Control
        Me.lblFileName.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblFileName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFileName.Location = New System.Drawing.Point(16, 96)
        Me.lblFileName.Name = "lblFileName"
        Me.lblFileName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblFileName.Size = New System.Drawing.Size(281, 27)
        Me.lblFileName.TabIndex = 6
        Me.lblFileName.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'labelBackupFolder
        '
        Me.labelBackupFolder.AutoSize = True
        Me.labelBackupFolder.BackColor = System.Drawing.SystemColors.Control
        Me.labelBackupFolder.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelBackupFolder.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelBackupFolder.Location = New System.Drawing.Point(10, 10)
        Me.labelBackupFolder.Name = "labelBackupFolder"
        Me.labelBackupFolder.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelBackupFolder.Size = New System.Drawing.Size(89, 13)
        Me.labelBackupFolder.TabIndex = 2
        Me.labelBackupFolder.Tag = "0"
        Me.labelBackupFolder.Text = "バックアップフォルダ"
        '
        'textSaveCount
        '
        Me.textSaveCount.AcceptsReturn = True
        Me.textSaveCount.BackColor = System.Drawing.SystemColors.Window
        Me.textSaveCount.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.textSaveCount.ForeColor = System.Drawing.SystemColors.WindowText
        Me.textSaveCount.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.textSaveCount.Location = New System.Drawing.Point(68, 57)
        Me.textSaveCount.MaxLength = 0
        Me.textSaveCount.Name = "textSaveCount"
        Me.textSaveCount.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.textSaveCount.Size = New System.Drawing.Size(34, 22)
        Me.textSaveCount.TabIndex = 7
        Me.textSaveCount.Text = "1"
        Me.textSaveCount.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.textSaveCount.WordWrap = False
        '
        'labelSaveCount
        '
        Me.labelSaveCount.AutoSize = True
        Me.labelSaveCount.BackColor = System.Drawing.SystemColors.Control
        Me.labelSaveCount.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelSaveCount.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelSaveCount.Location = New System.Drawing.Point(10, 62)
        Me.labelSaveCount.Name = "labelSaveCount"
        Me.labelSaveCount.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelSaveCount.Size = New System.Drawing.Size(51, 13)
        Me.labelSaveCount.TabIndex = 8
        Me.labelSaveCount.Tag = "0"
        Me.labelSaveCount.Text = "保存回数"
        '
        'FRBackup
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(359, 95)
        Me.Controls.Add(Me.textSaveCount)
        Me.Controls.Add(Me.labelSaveCount)
        Me.Controls.Add(Me.buttonClose)
        Me.Controls.Add(Me.buttonRun)
        Me.Controls.Add(Me.textBackupFolder)
        Me.Controls.Add(Me.buttonFolder)
        Me.Controls.Add(Me.lblFileName)
        Me.Controls.Add(Me.labelBackupFolder)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Yu Gothic UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(3, 49)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FRBackup"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "データバックアップ"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents textSaveCount As TextBox
    Public WithEvents labelSaveCount As Label
#End Region
End Class
