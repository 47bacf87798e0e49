<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dRUpdateRun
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
        Me.buttonOK = New System.Windows.Forms.Button()
        Me.buttonCansel = New System.Windows.Forms.Button()
        Me.labelHint = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'buttonOK
        '
        Me.buttonOK.AutoSize = True
        Me.buttonOK.Location = New System.Drawing.Point(140, 193)
        Me.buttonOK.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.buttonOK.Name = "buttonOK"
        Me.buttonOK.Size = New System.Drawing.Size(70, 25)
        Me.buttonOK.TabIndex = 0
        Me.buttonOK.Text = "実行"
        Me.buttonOK.UseVisualStyleBackColor = True
        '
        'buttonCansel
        '
        Me.buttonCansel.AutoSize = True
        Me.buttonCansel.Location = New System.Drawing.Point(216, 193)
        Me.buttonCansel.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.buttonCansel.Name = "buttonCansel"
        Me.buttonCansel.Size = New System.Drawing.Size(70, 25)
        Me.buttonCansel.TabIndex = 1
        Me.buttonCansel.Text = "キャンセル"
        Me.buttonCansel.UseVisualStyleBackColor = True
        '
        'labelHint
        '
        Me.labelHint.AutoSize = True
        Me.labelHint.Location = New System.Drawing.Point(10, 7)
        Me.labelHint.Name = "labelHint"
        Me.labelHint.Size = New System.Drawing.Size(51, 13)
        Me.labelHint.TabIndex = 2
        Me.labelHint.Text = "更新予約"
        '
        'dRUpdateRun
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(291, 220)
        Me.ControlBox = False
        Me.Controls.Add(Me.labelHint)
        Me.Controls.Add(Me.buttonCansel)
        Me.Controls.Add(Me.buttonOK)
        Me.Font = New System.Drawing.Font("Yu Gothic UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "dRUpdateRun"
        Me.Text = "dRUpdateRun"
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents buttonOK As Button
    Friend WithEvents buttonCansel As Button
    Friend WithEvents labelHint As Label
End Class
