<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dSFieldChangeLine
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

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.cboLin = New System.Windows.Forms.ComboBox
        Me.lblHint = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'btnOK
        '
        Me.btnOK.AutoSize = True
        Me.btnOK.Location = New System.Drawing.Point(21, 55)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(67, 23)
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.AutoSize = True
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(94, 55)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(67, 23)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "キャンセル"
        '
        'cboLin
        '
        Me.cboLin.BackColor = System.Drawing.SystemColors.Window
        Me.cboLin.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboLin.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboLin.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.cboLin.Location = New System.Drawing.Point(52, 7)
        Me.cboLin.Name = "cboLin"
        Me.cboLin.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboLin.Size = New System.Drawing.Size(45, 21)
        Me.cboLin.TabIndex = 0
        '
        'lblHint
        '
        Me.lblHint.BackColor = System.Drawing.SystemColors.Control
        Me.lblHint.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblHint.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblHint.Location = New System.Drawing.Point(10, 35)
        Me.lblHint.Name = "lblHint"
        Me.lblHint.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblHint.Size = New System.Drawing.Size(175, 20)
        Me.lblHint.TabIndex = 7
        Me.lblHint.Text = "行番号を選んでOKをクリックしてください"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(10, 10)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(45, 16)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "行番号"
        '
        'dSFieldChangeLine
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(191, 84)
        Me.Controls.Add(Me.cboLin)
        Me.Controls.Add(Me.lblHint)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.Font = New System.Drawing.Font("Yu Gothic UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dSFieldChangeLine"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "複数行　行番号指定"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Public WithEvents cboLin As System.Windows.Forms.ComboBox
    Public WithEvents lblHint As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label

End Class
