Imports System.Windows.Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dRSectionWarifuScal
	Inherits System.Windows.Forms.Form
#Region "Windows フォーム デザイナによって生成されたコード "
	Public Sub New()
		MyBase.New()
		'この呼び出しは Windows フォーム デザイナで必要です。
		InitializeComponent()
	End Sub
	'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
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
	Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
	'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
	'Windows フォーム デザイナを使用して変更できます。  
	'コード エディタを使って変更しないでください。
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Me.labelHint = New System.Windows.Forms.Label()
		Me.labelScal = New System.Windows.Forms.Label()
		Me.textScal = New System.Windows.Forms.TextBox()
		Me.labelUnit = New System.Windows.Forms.Label()
		Me.buttonOK = New System.Windows.Forms.Button()
		Me.buttonCancel = New System.Windows.Forms.Button()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.SuspendLayout()
		'
		'labelHint
		'
		Me.labelHint.AutoSize = True
		Me.labelHint.Location = New System.Drawing.Point(13, 10)
		Me.labelHint.Name = "labelHint"
		Me.labelHint.Size = New System.Drawing.Size(152, 26)
		Me.labelHint.TabIndex = 0
		Me.labelHint.Text = "文字幅の拡大率を設定しします。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "１００％が標準"
		'
		'labelScal
		'
		Me.labelScal.AutoSize = True
		Me.labelScal.Location = New System.Drawing.Point(28, 47)
		Me.labelScal.Name = "labelScal"
		Me.labelScal.Size = New System.Drawing.Size(40, 13)
		Me.labelScal.TabIndex = 1
		Me.labelScal.Text = "拡大率"
		'
		'textScal
		'
		Me.textScal.Location = New System.Drawing.Point(74, 44)
		Me.textScal.MaxLength = 3
		Me.textScal.Name = "textScal"
		Me.textScal.Size = New System.Drawing.Size(37, 22)
		Me.textScal.TabIndex = 2
		Me.textScal.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'labelUnit
		'
		Me.labelUnit.AutoSize = True
		Me.labelUnit.Location = New System.Drawing.Point(117, 47)
		Me.labelUnit.Name = "labelUnit"
		Me.labelUnit.Size = New System.Drawing.Size(18, 13)
		Me.labelUnit.TabIndex = 3
		Me.labelUnit.Text = "％"
		'
		'buttonOK
		'
		Me.buttonOK.Location = New System.Drawing.Point(12, 76)
		Me.buttonOK.Name = "buttonOK"
		Me.buttonOK.Size = New System.Drawing.Size(75, 23)
		Me.buttonOK.TabIndex = 4
		Me.buttonOK.Text = "ＯＫ"
		Me.buttonOK.UseVisualStyleBackColor = True
		'
		'buttonCancel
		'
		Me.buttonCancel.Location = New System.Drawing.Point(97, 76)
		Me.buttonCancel.Name = "buttonCancel"
		Me.buttonCancel.Size = New System.Drawing.Size(75, 23)
		Me.buttonCancel.TabIndex = 5
		Me.buttonCancel.Text = "キャンセル"
		Me.buttonCancel.UseVisualStyleBackColor = True
		'
		'dRSectionWarifuScal
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.ClientSize = New System.Drawing.Size(182, 111)
		Me.ControlBox = False
		Me.Controls.Add(Me.buttonCancel)
		Me.Controls.Add(Me.buttonOK)
		Me.Controls.Add(Me.labelUnit)
		Me.Controls.Add(Me.textScal)
		Me.Controls.Add(Me.labelScal)
		Me.Controls.Add(Me.labelHint)
		Me.Font = New System.Drawing.Font("Yu Gothic UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.Name = "dRSectionWarifuScal"
		Me.ShowIcon = False
		Me.ShowInTaskbar = False
		Me.Text = "dRSectionWarifuScal"
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
	Friend WithEvents labelHint As System.Windows.Forms.Label
	Friend WithEvents labelScal As System.Windows.Forms.Label
	Friend WithEvents textScal As TextBox
	Friend WithEvents labelUnit As Label
	Friend WithEvents buttonOK As Button
	Friend WithEvents buttonCancel As Button
#End Region
End Class
