<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dSCMultiLine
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
        Me.labelDigit = New System.Windows.Forms.Label()
        Me.labelLines = New System.Windows.Forms.Label()
        Me.textDigit = New System.Windows.Forms.TextBox()
        Me.textLines = New System.Windows.Forms.TextBox()
        Me.buttonOK = New System.Windows.Forms.Button()
        Me.buttonCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'labelDigit
        '
        Me.labelDigit.AutoSize = True
        Me.labelDigit.Location = New System.Drawing.Point(15, 15)
        Me.labelDigit.Name = "labelDigit"
        Me.labelDigit.Size = New System.Drawing.Size(67, 13)
        Me.labelDigit.TabIndex = 0
        Me.labelDigit.Text = "折り返し桁数"
        '
        'labelLines
        '
        Me.labelLines.AutoSize = True
        Me.labelLines.Location = New System.Drawing.Point(16, 47)
        Me.labelLines.Name = "labelLines"
        Me.labelLines.Size = New System.Drawing.Size(51, 13)
        Me.labelLines.TabIndex = 1
        Me.labelLines.Text = "表示行数"
        '
        'textDigit
        '
        Me.textDigit.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.textDigit.Location = New System.Drawing.Point(88, 11)
        Me.textDigit.MaxLength = 4
        Me.textDigit.Name = "textDigit"
        Me.textDigit.Size = New System.Drawing.Size(39, 22)
        Me.textDigit.TabIndex = 2
        Me.textDigit.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'textLines
        '
        Me.textLines.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.textLines.Location = New System.Drawing.Point(88, 41)
        Me.textLines.MaxLength = 2
        Me.textLines.Name = "textLines"
        Me.textLines.Size = New System.Drawing.Size(39, 22)
        Me.textLines.TabIndex = 3
        Me.textLines.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'buttonOK
        '
        Me.buttonOK.Location = New System.Drawing.Point(23, 78)
        Me.buttonOK.Name = "buttonOK"
        Me.buttonOK.Size = New System.Drawing.Size(75, 23)
        Me.buttonOK.TabIndex = 4
        Me.buttonOK.Text = "ＯＫ"
        Me.buttonOK.UseVisualStyleBackColor = True
        '
        'buttonCancel
        '
        Me.buttonCancel.Location = New System.Drawing.Point(120, 78)
        Me.buttonCancel.Name = "buttonCancel"
        Me.buttonCancel.Size = New System.Drawing.Size(75, 23)
        Me.buttonCancel.TabIndex = 5
        Me.buttonCancel.Text = "キャンセル"
        Me.buttonCancel.UseVisualStyleBackColor = True
        '
        'dSCMultiLine
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.ClientSize = New System.Drawing.Size(216, 114)
        Me.Controls.Add(Me.buttonCancel)
        Me.Controls.Add(Me.buttonOK)
        Me.Controls.Add(Me.textLines)
        Me.Controls.Add(Me.textDigit)
        Me.Controls.Add(Me.labelLines)
        Me.Controls.Add(Me.labelDigit)
        Me.Font = New System.Drawing.Font("Yu Gothic UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dSCMultiLine"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "折り返し"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents labelDigit As System.Windows.Forms.Label
    Friend WithEvents labelLines As System.Windows.Forms.Label
    Friend WithEvents textDigit As System.Windows.Forms.TextBox
    Friend WithEvents textLines As System.Windows.Forms.TextBox
    Friend WithEvents buttonOK As System.Windows.Forms.Button
    Friend WithEvents buttonCancel As System.Windows.Forms.Button

End Class
