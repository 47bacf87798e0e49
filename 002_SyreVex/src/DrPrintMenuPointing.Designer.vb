<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DrPrintMenuPointing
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
        Me.LabelHint = New System.Windows.Forms.Label()
        Me.TextPointing = New System.Windows.Forms.TextBox()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.ButtonOK = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'LabelHint
        '
        Me.LabelHint.AutoSize = True
        Me.LabelHint.ForeColor = System.Drawing.Color.Black
        Me.LabelHint.Location = New System.Drawing.Point(9, 8)
        Me.LabelHint.Name = "LabelHint"
        Me.LabelHint.Size = New System.Drawing.Size(242, 26)
        Me.LabelHint.TabIndex = 25
        Me.LabelHint.Text = "印刷するデータの行番号を入力してください。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "ＯＫをクリックすると指定" &
    "データの印刷が実行されます。"
        '
        'TextPointing
        '
        Me.TextPointing.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.TextPointing.Location = New System.Drawing.Point(11, 47)
        Me.TextPointing.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextPointing.Multiline = True
        Me.TextPointing.Name = "TextPointing"
        Me.TextPointing.Size = New System.Drawing.Size(239, 54)
        Me.TextPointing.TabIndex = 22
        '
        'ButtonCancel
        '
        Me.ButtonCancel.AutoSize = True
        Me.ButtonCancel.Location = New System.Drawing.Point(185, 105)
        Me.ButtonCancel.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(64, 23)
        Me.ButtonCancel.TabIndex = 24
        Me.ButtonCancel.Text = "キャンセル"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'ButtonOK
        '
        Me.ButtonOK.AutoSize = True
        Me.ButtonOK.Location = New System.Drawing.Point(116, 105)
        Me.ButtonOK.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Size = New System.Drawing.Size(64, 23)
        Me.ButtonOK.TabIndex = 23
        Me.ButtonOK.Text = "ＯＫ"
        Me.ButtonOK.UseVisualStyleBackColor = True
        '
        'DrPrintMenuPointing
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(258, 132)
        Me.Controls.Add(Me.LabelHint)
        Me.Controls.Add(Me.TextPointing)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonOK)
        Me.Font = New System.Drawing.Font("Yu Gothic UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DrPrintMenuPointing"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "DrPrintMenuPointing"
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LabelHint As Label
	Friend WithEvents TextPointing As System.Windows.Forms.TextBox
	Friend WithEvents ButtonCancel As System.Windows.Forms.Button
	Friend WithEvents ButtonOK As System.Windows.Forms.Button
	Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
End Class
