<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class dSStringAddition
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()>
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
        Me.buttonOK = New System.Windows.Forms.Button()
        Me.buttonCancel = New System.Windows.Forms.Button()
        Me.checkEnd = New System.Windows.Forms.CheckBox()
        Me.textBegin = New System.Windows.Forms.TextBox()
        Me.labelBegin = New System.Windows.Forms.Label()
        Me.textEnd = New System.Windows.Forms.TextBox()
        Me.labelEnd = New System.Windows.Forms.Label()
        Me.checkBegin = New System.Windows.Forms.CheckBox()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'buttonOK
        '
        Me.buttonOK.AutoSize = True
        Me.buttonOK.Location = New System.Drawing.Point(213, 68)
        Me.buttonOK.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.buttonOK.Name = "buttonOK"
        Me.buttonOK.Size = New System.Drawing.Size(78, 28)
        Me.buttonOK.TabIndex = 4
        Me.buttonOK.Text = "OK"
        '
        'buttonCancel
        '
        Me.buttonCancel.AutoSize = True
        Me.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.buttonCancel.Location = New System.Drawing.Point(298, 68)
        Me.buttonCancel.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.buttonCancel.Name = "buttonCancel"
        Me.buttonCancel.Size = New System.Drawing.Size(78, 28)
        Me.buttonCancel.TabIndex = 5
        Me.buttonCancel.Text = "キャンセル"
        '
        'checkEnd
        '
        Me.checkEnd.AutoSize = True
        Me.checkEnd.BackColor = System.Drawing.SystemColors.Control
        Me.checkEnd.Cursor = System.Windows.Forms.Cursors.Default
        Me.checkEnd.ForeColor = System.Drawing.SystemColors.ControlText
        Me.checkEnd.Location = New System.Drawing.Point(302, 37)
        Me.checkEnd.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.checkEnd.Name = "checkEnd"
        Me.checkEnd.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.checkEnd.Size = New System.Drawing.Size(80, 17)
        Me.checkEnd.TabIndex = 3
        Me.checkEnd.Text = "スペース削除"
        Me.checkEnd.UseVisualStyleBackColor = False
        '
        'textBegin
        '
        Me.textBegin.AcceptsReturn = True
        Me.textBegin.BackColor = System.Drawing.SystemColors.Window
        Me.textBegin.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.textBegin.ForeColor = System.Drawing.SystemColors.WindowText
        Me.textBegin.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.textBegin.Location = New System.Drawing.Point(68, 9)
        Me.textBegin.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.textBegin.MaxLength = 0
        Me.textBegin.Name = "textBegin"
        Me.textBegin.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.textBegin.Size = New System.Drawing.Size(229, 22)
        Me.textBegin.TabIndex = 0
        Me.textBegin.Tag = "0"
        '
        'labelBegin
        '
        Me.labelBegin.AutoSize = True
        Me.labelBegin.BackColor = System.Drawing.SystemColors.Control
        Me.labelBegin.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelBegin.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelBegin.Location = New System.Drawing.Point(10, 12)
        Me.labelBegin.Name = "labelBegin"
        Me.labelBegin.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelBegin.Size = New System.Drawing.Size(51, 13)
        Me.labelBegin.TabIndex = 12
        Me.labelBegin.Tag = "1"
        Me.labelBegin.Text = "先頭付加"
        '
        'textEnd
        '
        Me.textEnd.AcceptsReturn = True
        Me.textEnd.BackColor = System.Drawing.SystemColors.Window
        Me.textEnd.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.textEnd.ForeColor = System.Drawing.SystemColors.WindowText
        Me.textEnd.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.textEnd.Location = New System.Drawing.Point(68, 35)
        Me.textEnd.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.textEnd.MaxLength = 0
        Me.textEnd.Name = "textEnd"
        Me.textEnd.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.textEnd.Size = New System.Drawing.Size(229, 22)
        Me.textEnd.TabIndex = 2
        Me.textEnd.Tag = "0"
        '
        'labelEnd
        '
        Me.labelEnd.AutoSize = True
        Me.labelEnd.BackColor = System.Drawing.SystemColors.Control
        Me.labelEnd.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelEnd.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelEnd.Location = New System.Drawing.Point(10, 39)
        Me.labelEnd.Name = "labelEnd"
        Me.labelEnd.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelEnd.Size = New System.Drawing.Size(51, 13)
        Me.labelEnd.TabIndex = 14
        Me.labelEnd.Tag = "1"
        Me.labelEnd.Text = "末尾付加"
        '
        'checkBegin
        '
        Me.checkBegin.AutoSize = True
        Me.checkBegin.BackColor = System.Drawing.SystemColors.Control
        Me.checkBegin.Cursor = System.Windows.Forms.Cursors.Default
        Me.checkBegin.ForeColor = System.Drawing.SystemColors.ControlText
        Me.checkBegin.Location = New System.Drawing.Point(302, 12)
        Me.checkBegin.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.checkBegin.Name = "checkBegin"
        Me.checkBegin.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.checkBegin.Size = New System.Drawing.Size(80, 17)
        Me.checkBegin.TabIndex = 1
        Me.checkBegin.Text = "スペース削除"
        Me.checkBegin.UseVisualStyleBackColor = False
        '
        'dSStringAddition
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.CancelButton = Me.buttonCancel
        Me.ClientSize = New System.Drawing.Size(396, 109)
        Me.Controls.Add(Me.checkBegin)
        Me.Controls.Add(Me.textEnd)
        Me.Controls.Add(Me.labelEnd)
        Me.Controls.Add(Me.checkEnd)
        Me.Controls.Add(Me.textBegin)
        Me.Controls.Add(Me.labelBegin)
        Me.Controls.Add(Me.buttonOK)
        Me.Controls.Add(Me.buttonCancel)
        Me.Font = New System.Drawing.Font("Yu Gothic UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dSStringAddition"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "文字列付加"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents buttonOK As System.Windows.Forms.Button
    Friend WithEvents buttonCancel As System.Windows.Forms.Button
    Public WithEvents checkEnd As System.Windows.Forms.CheckBox
    Public WithEvents textBegin As System.Windows.Forms.TextBox
    Public WithEvents labelBegin As System.Windows.Forms.Label
    Public WithEvents textEnd As System.Windows.Forms.TextBox
    Public WithEvents labelEnd As System.Windows.Forms.Label
    Public WithEvents checkBegin As System.Windows.Forms.CheckBox
    Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
End Class
