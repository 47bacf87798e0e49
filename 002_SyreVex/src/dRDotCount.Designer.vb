<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dRDotCount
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
        Me.buttonRet = New System.Windows.Forms.Button
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.labelDot = New System.Windows.Forms.Label
        Me.labelInk = New System.Windows.Forms.Label
        Me.textInk = New System.Windows.Forms.TextBox
        Me.textTotal = New System.Windows.Forms.TextBox
        Me.labelTotal = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'buttonRet
        '
        Me.buttonRet.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.buttonRet.Location = New System.Drawing.Point(46, 77)
        Me.buttonRet.Name = "buttonRet"
        Me.buttonRet.Size = New System.Drawing.Size(115, 23)
        Me.buttonRet.TabIndex = 0
        Me.buttonRet.Text = "Button1"
        Me.buttonRet.UseVisualStyleBackColor = True
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProgressBar1.Location = New System.Drawing.Point(12, 43)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(186, 18)
        Me.ProgressBar1.Style = System.Windows.Forms.ProgressBarStyle.Marquee
        Me.ProgressBar1.TabIndex = 1
        '
        'labelDot
        '
        Me.labelDot.Location = New System.Drawing.Point(12, 6)
        Me.labelDot.Name = "labelDot"
        Me.labelDot.Size = New System.Drawing.Size(186, 26)
        Me.labelDot.TabIndex = 2
        Me.labelDot.Text = "ドット数カウント中"
        Me.labelDot.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'labelInk
        '
        Me.labelInk.AutoSize = True
        Me.labelInk.Location = New System.Drawing.Point(53, 37)
        Me.labelInk.Name = "labelInk"
        Me.labelInk.Size = New System.Drawing.Size(51, 11)
        Me.labelInk.TabIndex = 3
        Me.labelInk.Text = "インク価格"
        '
        'textInk
        '
        Me.textInk.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.textInk.Location = New System.Drawing.Point(120, 34)
        Me.textInk.Name = "textInk"
        Me.textInk.Size = New System.Drawing.Size(78, 18)
        Me.textInk.TabIndex = 4
        Me.textInk.Text = "0"
        Me.textInk.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'textTotal
        '
        Me.textTotal.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.textTotal.Location = New System.Drawing.Point(120, 56)
        Me.textTotal.Name = "textTotal"
        Me.textTotal.Size = New System.Drawing.Size(78, 18)
        Me.textTotal.TabIndex = 6
        Me.textTotal.Text = "0"
        Me.textTotal.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'labelTotal
        '
        Me.labelTotal.Location = New System.Drawing.Point(10, 59)
        Me.labelTotal.Name = "labelTotal"
        Me.labelTotal.Size = New System.Drawing.Size(121, 15)
        Me.labelTotal.TabIndex = 5
        Me.labelTotal.Text = "C8842A 総ショット数"
        '
        'dRDotCount
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 11.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(213, 109)
        Me.ControlBox = False
        Me.Controls.Add(Me.textTotal)
        Me.Controls.Add(Me.labelTotal)
        Me.Controls.Add(Me.textInk)
        Me.Controls.Add(Me.labelInk)
        Me.Controls.Add(Me.labelDot)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.buttonRet)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Name = "dRDotCount"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "ドット数計算"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents buttonRet As System.Windows.Forms.Button
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents labelDot As System.Windows.Forms.Label
    Friend WithEvents labelInk As System.Windows.Forms.Label
    Friend WithEvents textInk As System.Windows.Forms.TextBox
    Friend WithEvents textTotal As System.Windows.Forms.TextBox
    Friend WithEvents labelTotal As System.Windows.Forms.Label
End Class
