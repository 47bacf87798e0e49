<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dRSectionRule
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
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.buttonSave = New System.Windows.Forms.Button()
        Me.buttonClose = New System.Windows.Forms.Button()
        Me.buttonDelete = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'buttonSave
        '
        Me.buttonSave.Location = New System.Drawing.Point(131, 22)
        Me.buttonSave.Name = "buttonSave"
        Me.buttonSave.Size = New System.Drawing.Size(68, 24)
        Me.buttonSave.TabIndex = 0
        Me.buttonSave.TabStop = False
        Me.buttonSave.Text = "F7:保存"
        Me.buttonSave.UseVisualStyleBackColor = True
        '
        'buttonClose
        '
        Me.buttonClose.Location = New System.Drawing.Point(131, 90)
        Me.buttonClose.Name = "buttonClose"
        Me.buttonClose.Size = New System.Drawing.Size(68, 24)
        Me.buttonClose.TabIndex = 2
        Me.buttonClose.TabStop = False
        Me.buttonClose.Text = "F12:閉じる"
        Me.buttonClose.UseVisualStyleBackColor = True
        '
        'buttonDelete
        '
        Me.buttonDelete.Location = New System.Drawing.Point(130, 56)
        Me.buttonDelete.Name = "buttonDelete"
        Me.buttonDelete.Size = New System.Drawing.Size(68, 24)
        Me.buttonDelete.TabIndex = 1
        Me.buttonDelete.TabStop = False
        Me.buttonDelete.Text = "F8:削除"
        Me.buttonDelete.UseVisualStyleBackColor = True
        '
        'dRSectionRule
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 11.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(214, 182)
        Me.Controls.Add(Me.buttonDelete)
        Me.Controls.Add(Me.buttonClose)
        Me.Controls.Add(Me.buttonSave)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dRSectionRule"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "dRSectionRule"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents buttonSave As System.Windows.Forms.Button
    Friend WithEvents buttonClose As System.Windows.Forms.Button
    Friend WithEvents buttonDelete As System.Windows.Forms.Button
End Class
