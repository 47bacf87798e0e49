<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dSPrintFormCopy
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
        Me.textFormName = New System.Windows.Forms.TextBox()
        Me.labelFormName = New System.Windows.Forms.Label()
        Me.textFormNo = New System.Windows.Forms.TextBox()
        Me.labelFormNo = New System.Windows.Forms.Label()
        Me.buttonChange = New System.Windows.Forms.Button()
        Me.buttonCopy = New System.Windows.Forms.Button()
        Me.buttonCancel = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'textFormName
        '
        Me.textFormName.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.textFormName.Location = New System.Drawing.Point(77, 39)
        Me.textFormName.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.textFormName.Name = "textFormName"
        Me.textFormName.Size = New System.Drawing.Size(262, 22)
        Me.textFormName.TabIndex = 31
        '
        'labelFormName
        '
        Me.labelFormName.AutoSize = True
        Me.labelFormName.Location = New System.Drawing.Point(17, 41)
        Me.labelFormName.Name = "labelFormName"
        Me.labelFormName.Size = New System.Drawing.Size(40, 13)
        Me.labelFormName.TabIndex = 33
        Me.labelFormName.Text = "書式名"
        '
        'textFormNo
        '
        Me.textFormNo.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.textFormNo.Location = New System.Drawing.Point(77, 9)
        Me.textFormNo.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.textFormNo.Name = "textFormNo"
        Me.textFormNo.Size = New System.Drawing.Size(44, 22)
        Me.textFormNo.TabIndex = 30
        Me.textFormNo.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'labelFormNo
        '
        Me.labelFormNo.AutoSize = True
        Me.labelFormNo.Location = New System.Drawing.Point(17, 11)
        Me.labelFormNo.Name = "labelFormNo"
        Me.labelFormNo.Size = New System.Drawing.Size(43, 13)
        Me.labelFormNo.TabIndex = 32
        Me.labelFormNo.Text = "書式No"
        '
        'buttonChange
        '
        Me.buttonChange.AutoSize = True
        Me.buttonChange.Location = New System.Drawing.Point(92, 70)
        Me.buttonChange.Name = "buttonChange"
        Me.buttonChange.Size = New System.Drawing.Size(78, 28)
        Me.buttonChange.TabIndex = 117
        Me.buttonChange.Text = "変更実行"
        '
        'buttonCopy
        '
        Me.buttonCopy.AutoSize = True
        Me.buttonCopy.Location = New System.Drawing.Point(177, 70)
        Me.buttonCopy.Name = "buttonCopy"
        Me.buttonCopy.Size = New System.Drawing.Size(78, 28)
        Me.buttonCopy.TabIndex = 118
        Me.buttonCopy.Text = "複写実行"
        '
        'buttonCancel
        '
        Me.buttonCancel.AutoSize = True
        Me.buttonCancel.Location = New System.Drawing.Point(261, 70)
        Me.buttonCancel.Name = "buttonCancel"
        Me.buttonCancel.Size = New System.Drawing.Size(78, 28)
        Me.buttonCancel.TabIndex = 119
        Me.buttonCancel.Text = "キャンセル"
        '
        'dSPrintFormCopy
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(354, 106)
        Me.Controls.Add(Me.buttonCancel)
        Me.Controls.Add(Me.buttonChange)
        Me.Controls.Add(Me.buttonCopy)
        Me.Controls.Add(Me.textFormName)
        Me.Controls.Add(Me.labelFormName)
        Me.Controls.Add(Me.textFormNo)
        Me.Controls.Add(Me.labelFormNo)
        Me.Font = New System.Drawing.Font("Yu Gothic UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dSPrintFormCopy"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "dSPrintFormCopy"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents textFormName As System.Windows.Forms.TextBox
    Friend WithEvents labelFormName As System.Windows.Forms.Label
    Friend WithEvents textFormNo As System.Windows.Forms.TextBox
    Friend WithEvents labelFormNo As System.Windows.Forms.Label
    Friend WithEvents buttonChange As System.Windows.Forms.Button
    Friend WithEvents buttonCopy As System.Windows.Forms.Button
    Friend WithEvents buttonCancel As System.Windows.Forms.Button
    Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
End Class
