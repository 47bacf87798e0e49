<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dRInOutSettingNew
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.textNo = New System.Windows.Forms.TextBox()
        Me.labelNo = New System.Windows.Forms.Label()
        Me.textTitle = New System.Windows.Forms.TextBox()
        Me.labelTitle = New System.Windows.Forms.Label()
        Me.buttonOK = New System.Windows.Forms.Button()
        Me.buttonCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'textNo
        '
        Me.textNo.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.textNo.Location = New System.Drawing.Point(57, 9)
        Me.textNo.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.textNo.Name = "textNo"
        Me.textNo.Size = New System.Drawing.Size(43, 22)
        Me.textNo.TabIndex = 30
        Me.textNo.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'labelNo
        '
        Me.labelNo.AutoSize = True
        Me.labelNo.Location = New System.Drawing.Point(8, 14)
        Me.labelNo.Name = "labelNo"
        Me.labelNo.Size = New System.Drawing.Size(29, 13)
        Me.labelNo.TabIndex = 29
        Me.labelNo.Text = "番号"
        '
        'textTitle
        '
        Me.textTitle.ImeMode = System.Windows.Forms.ImeMode.HangulFull
        Me.textTitle.Location = New System.Drawing.Point(57, 34)
        Me.textTitle.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.textTitle.Name = "textTitle"
        Me.textTitle.Size = New System.Drawing.Size(261, 22)
        Me.textTitle.TabIndex = 32
        '
        'labelTitle
        '
        Me.labelTitle.AutoSize = True
        Me.labelTitle.Location = New System.Drawing.Point(8, 38)
        Me.labelTitle.Name = "labelTitle"
        Me.labelTitle.Size = New System.Drawing.Size(40, 13)
        Me.labelTitle.TabIndex = 31
        Me.labelTitle.Text = "タイトル"
        '
        'buttonOK
        '
        Me.buttonOK.AutoSize = True
        Me.buttonOK.Location = New System.Drawing.Point(147, 63)
        Me.buttonOK.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.buttonOK.Name = "buttonOK"
        Me.buttonOK.Size = New System.Drawing.Size(70, 23)
        Me.buttonOK.TabIndex = 33
        Me.buttonOK.Text = "ＯＫ"
        Me.buttonOK.UseVisualStyleBackColor = True
        '
        'buttonCancel
        '
        Me.buttonCancel.AutoSize = True
        Me.buttonCancel.Location = New System.Drawing.Point(248, 63)
        Me.buttonCancel.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.buttonCancel.Name = "buttonCancel"
        Me.buttonCancel.Size = New System.Drawing.Size(70, 23)
        Me.buttonCancel.TabIndex = 34
        Me.buttonCancel.Text = "キャンセル"
        Me.buttonCancel.UseVisualStyleBackColor = True
        '
        'dRInOutSettingNew
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(333, 96)
        Me.Controls.Add(Me.buttonCancel)
        Me.Controls.Add(Me.buttonOK)
        Me.Controls.Add(Me.textTitle)
        Me.Controls.Add(Me.labelTitle)
        Me.Controls.Add(Me.textNo)
        Me.Controls.Add(Me.labelNo)
        Me.Font = New System.Drawing.Font("Yu Gothic UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Name = "dRInOutSettingNew"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "dRInOutSettingNew"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents textNo As TextBox
    Friend WithEvents labelNo As Label
    Friend WithEvents textTitle As TextBox
    Friend WithEvents labelTitle As Label
    Friend WithEvents buttonOK As Button
    Friend WithEvents buttonCancel As Button
End Class
