<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dSRequired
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
        Me.listField = New System.Windows.Forms.ListView()
        Me.Column1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Column2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.buttonOK = New System.Windows.Forms.Button()
        Me.buttonCancel = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.labelHint = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'listField
        '
        Me.listField.BackColor = System.Drawing.SystemColors.Window
        Me.listField.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.Column1, Me.Column2})
        Me.listField.ForeColor = System.Drawing.SystemColors.WindowText
        Me.listField.FullRowSelect = True
        Me.listField.Location = New System.Drawing.Point(2, 35)
        Me.listField.Name = "listField"
        Me.listField.Size = New System.Drawing.Size(197, 173)
        Me.listField.TabIndex = 8
        Me.listField.UseCompatibleStateImageBehavior = False
        Me.listField.View = System.Windows.Forms.View.Details
        '
        'Column1
        '
        Me.Column1.Text = "番号"
        Me.Column1.Width = 0
        '
        'Column2
        '
        Me.Column2.Text = "項目"
        Me.Column2.Width = 170
        '
        'buttonOK
        '
        Me.buttonOK.Location = New System.Drawing.Point(8, 219)
        Me.buttonOK.Name = "buttonOK"
        Me.buttonOK.Size = New System.Drawing.Size(75, 21)
        Me.buttonOK.TabIndex = 9
        Me.buttonOK.Text = "ＯＫ"
        Me.buttonOK.UseVisualStyleBackColor = True
        '
        'buttonCancel
        '
        Me.buttonCancel.Location = New System.Drawing.Point(112, 220)
        Me.buttonCancel.Name = "buttonCancel"
        Me.buttonCancel.Size = New System.Drawing.Size(75, 21)
        Me.buttonCancel.TabIndex = 10
        Me.buttonCancel.Text = "キャンセル"
        Me.buttonCancel.UseVisualStyleBackColor = True
        '
        'labelHint
        '
        Me.labelHint.AutoSize = True
        Me.labelHint.BackColor = System.Drawing.SystemColors.Control
        Me.labelHint.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelHint.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelHint.Location = New System.Drawing.Point(6, 6)
        Me.labelHint.Name = "labelHint"
        Me.labelHint.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelHint.Size = New System.Drawing.Size(187, 22)
        Me.labelHint.TabIndex = 11
        Me.labelHint.Text = "複数指定をする場合は「Ctrl」を押しながら" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "選んでください。"
        '
        'dSRequired
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 11.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(202, 249)
        Me.Controls.Add(Me.labelHint)
        Me.Controls.Add(Me.buttonCancel)
        Me.Controls.Add(Me.buttonOK)
        Me.Controls.Add(Me.listField)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dSRequired"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "dSRequired"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Public WithEvents listField As ListView
    Public WithEvents Column1 As ColumnHeader
    Public WithEvents Column2 As ColumnHeader
    Friend WithEvents buttonOK As Button
    Friend WithEvents buttonCancel As Button
    Public WithEvents ToolTip1 As ToolTip
    Public WithEvents labelHint As Label
End Class
