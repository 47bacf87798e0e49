<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dSCBorderWidth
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
        Me.buttonOK = New System.Windows.Forms.Button()
        Me.buttonCancel = New System.Windows.Forms.Button()
        Me.labelUnit = New System.Windows.Forms.Label()
        Me.textBorderWidth = New System.Windows.Forms.TextBox()
        Me.labelWidth = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'buttonOK
        '
        Me.buttonOK.AutoSize = True
        Me.buttonOK.Location = New System.Drawing.Point(20, 47)
        Me.buttonOK.Name = "buttonOK"
        Me.buttonOK.Size = New System.Drawing.Size(67, 23)
        Me.buttonOK.TabIndex = 2
        Me.buttonOK.Text = "ＯＫ"
        '
        'buttonCancel
        '
        Me.buttonCancel.AutoSize = True
        Me.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.buttonCancel.Location = New System.Drawing.Point(106, 47)
        Me.buttonCancel.Name = "buttonCancel"
        Me.buttonCancel.Size = New System.Drawing.Size(67, 23)
        Me.buttonCancel.TabIndex = 3
        Me.buttonCancel.Text = "キャンセル"
        '
        'labelUnit
        '
        Me.labelUnit.AutoSize = True
        Me.labelUnit.Location = New System.Drawing.Point(134, 20)
        Me.labelUnit.Name = "labelUnit"
        Me.labelUnit.Size = New System.Drawing.Size(47, 13)
        Me.labelUnit.TabIndex = 6
        Me.labelUnit.Text = "mm単位"
        '
        'textBorderWidth
        '
        Me.textBorderWidth.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.textBorderWidth.Location = New System.Drawing.Point(64, 11)
        Me.textBorderWidth.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.textBorderWidth.Name = "textBorderWidth"
        Me.textBorderWidth.Size = New System.Drawing.Size(59, 22)
        Me.textBorderWidth.TabIndex = 4
        Me.textBorderWidth.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'labelWidth
        '
        Me.labelWidth.AutoSize = True
        Me.labelWidth.Location = New System.Drawing.Point(7, 14)
        Me.labelWidth.Name = "labelWidth"
        Me.labelWidth.Size = New System.Drawing.Size(51, 13)
        Me.labelWidth.TabIndex = 5
        Me.labelWidth.Text = "境界線幅"
        '
        'dSCBorderWidth
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(193, 83)
        Me.ControlBox = False
        Me.Controls.Add(Me.labelUnit)
        Me.Controls.Add(Me.textBorderWidth)
        Me.Controls.Add(Me.labelWidth)
        Me.Controls.Add(Me.buttonOK)
        Me.Controls.Add(Me.buttonCancel)
        Me.Font = New System.Drawing.Font("Yu Gothic UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dSCBorderWidth"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "dSCBorderWidth"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents buttonOK As System.Windows.Forms.Button
    Friend WithEvents buttonCancel As System.Windows.Forms.Button
    Friend WithEvents labelUnit As System.Windows.Forms.Label
    Friend WithEvents textBorderWidth As System.Windows.Forms.TextBox
    Friend WithEvents labelWidth As System.Windows.Forms.Label
    Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
End Class
