<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dRSaveReserve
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
        Me.labelDate = New System.Windows.Forms.Label()
        Me.textDate = New System.Windows.Forms.TextBox()
        Me.textMemo = New System.Windows.Forms.TextBox()
        Me.labelMemo = New System.Windows.Forms.Label()
        Me.buttonOK = New System.Windows.Forms.Button()
        Me.buttonCancel = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'labelDate
        '
        Me.labelDate.AutoSize = True
        Me.labelDate.Location = New System.Drawing.Point(6, 9)
        Me.labelDate.Name = "labelDate"
        Me.labelDate.Size = New System.Drawing.Size(62, 13)
        Me.labelDate.TabIndex = 0
        Me.labelDate.Text = "指定更新日"
        '
        'textDate
        '
        Me.textDate.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.textDate.Location = New System.Drawing.Point(69, 5)
        Me.textDate.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.textDate.Name = "textDate"
        Me.textDate.Size = New System.Drawing.Size(84, 22)
        Me.textDate.TabIndex = 1
        Me.textDate.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'textMemo
        '
        Me.textMemo.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.textMemo.Location = New System.Drawing.Point(69, 28)
        Me.textMemo.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.textMemo.Multiline = True
        Me.textMemo.Name = "textMemo"
        Me.textMemo.Size = New System.Drawing.Size(205, 70)
        Me.textMemo.TabIndex = 3
        '
        'labelMemo
        '
        Me.labelMemo.AutoSize = True
        Me.labelMemo.Location = New System.Drawing.Point(9, 30)
        Me.labelMemo.Name = "labelMemo"
        Me.labelMemo.Size = New System.Drawing.Size(45, 13)
        Me.labelMemo.TabIndex = 2
        Me.labelMemo.Text = "更新メモ"
        '
        'buttonOK
        '
        Me.buttonOK.AutoSize = True
        Me.buttonOK.Location = New System.Drawing.Point(10, 107)
        Me.buttonOK.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.buttonOK.Name = "buttonOK"
        Me.buttonOK.Size = New System.Drawing.Size(76, 24)
        Me.buttonOK.TabIndex = 4
        Me.buttonOK.Text = "実行"
        Me.buttonOK.UseVisualStyleBackColor = True
        '
        'buttonCancel
        '
        Me.buttonCancel.AutoSize = True
        Me.buttonCancel.Location = New System.Drawing.Point(195, 107)
        Me.buttonCancel.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.buttonCancel.Name = "buttonCancel"
        Me.buttonCancel.Size = New System.Drawing.Size(78, 24)
        Me.buttonCancel.TabIndex = 5
        Me.buttonCancel.Text = "キャンセル"
        Me.buttonCancel.UseVisualStyleBackColor = True
        '
        'dRSaveReserve
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(284, 141)
        Me.Controls.Add(Me.buttonCancel)
        Me.Controls.Add(Me.buttonOK)
        Me.Controls.Add(Me.textMemo)
        Me.Controls.Add(Me.labelMemo)
        Me.Controls.Add(Me.textDate)
        Me.Controls.Add(Me.labelDate)
        Me.Font = New System.Drawing.Font("Yu Gothic UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dRSaveReserve"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "dRSaveReserve"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents labelDate As Label
    Friend WithEvents textDate As TextBox
    Friend WithEvents textMemo As TextBox
    Friend WithEvents labelMemo As Label
    Friend WithEvents buttonOK As Button
    Friend WithEvents buttonCancel As Button
    Public WithEvents ToolTip1 As ToolTip
End Class
