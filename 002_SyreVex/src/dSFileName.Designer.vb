<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dSFileName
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
        Me.labelFileName = New System.Windows.Forms.Label()
        Me.textFileName = New System.Windows.Forms.TextBox()
        Me.checkClear = New System.Windows.Forms.CheckBox()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'buttonOK
        '
        Me.buttonOK.AutoSize = True
        Me.buttonOK.Location = New System.Drawing.Point(169, 32)
        Me.buttonOK.Name = "buttonOK"
        Me.buttonOK.Size = New System.Drawing.Size(73, 27)
        Me.buttonOK.TabIndex = 2
        Me.buttonOK.Text = "OK"
        '
        'buttonCancel
        '
        Me.buttonCancel.AutoSize = True
        Me.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.buttonCancel.Location = New System.Drawing.Point(249, 32)
        Me.buttonCancel.Name = "buttonCancel"
        Me.buttonCancel.Size = New System.Drawing.Size(73, 27)
        Me.buttonCancel.TabIndex = 3
        Me.buttonCancel.Text = "キャンセル"
        '
        'labelFileName
        '
        Me.labelFileName.AutoSize = True
        Me.labelFileName.Location = New System.Drawing.Point(12, 9)
        Me.labelFileName.Name = "labelFileName"
        Me.labelFileName.Size = New System.Drawing.Size(42, 13)
        Me.labelFileName.TabIndex = 2
        Me.labelFileName.Text = "データ名"
        '
        'textFileName
        '
        Me.textFileName.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.textFileName.Location = New System.Drawing.Point(74, 4)
        Me.textFileName.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.textFileName.Name = "textFileName"
        Me.textFileName.Size = New System.Drawing.Size(246, 22)
        Me.textFileName.TabIndex = 0
        '
        'checkClear
        '
        Me.checkClear.AutoSize = True
        Me.checkClear.Location = New System.Drawing.Point(13, 37)
        Me.checkClear.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.checkClear.Name = "checkClear"
        Me.checkClear.Size = New System.Drawing.Size(108, 17)
        Me.checkClear.TabIndex = 1
        Me.checkClear.Text = "複写時データクリア"
        Me.checkClear.UseVisualStyleBackColor = True
        '
        'dSFileName
        '
        Me.AcceptButton = Me.buttonOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.buttonCancel
        Me.ClientSize = New System.Drawing.Size(336, 67)
        Me.Controls.Add(Me.checkClear)
        Me.Controls.Add(Me.textFileName)
        Me.Controls.Add(Me.labelFileName)
        Me.Controls.Add(Me.buttonOK)
        Me.Controls.Add(Me.buttonCancel)
        Me.Font = New System.Drawing.Font("Yu Gothic UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dSFileName"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "dSFileName"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents buttonOK As System.Windows.Forms.Button
    Friend WithEvents buttonCancel As System.Windows.Forms.Button
    Friend WithEvents labelFileName As System.Windows.Forms.Label
    Friend WithEvents textFileName As System.Windows.Forms.TextBox
    Friend WithEvents checkClear As System.Windows.Forms.CheckBox
    Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip

End Class
