<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dSTestPrintSet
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
        Me.textPrintPage = New System.Windows.Forms.TextBox()
        Me.labelPrintPage = New System.Windows.Forms.Label()
        Me.labelHint = New System.Windows.Forms.Label()
        Me.buttonOK = New System.Windows.Forms.Button()
        Me.buttonCancel = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'textPrintPage
        '
        Me.textPrintPage.Location = New System.Drawing.Point(83, 29)
        Me.textPrintPage.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.textPrintPage.Name = "textPrintPage"
        Me.textPrintPage.Size = New System.Drawing.Size(63, 22)
        Me.textPrintPage.TabIndex = 4
        Me.textPrintPage.Text = "1"
        Me.textPrintPage.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'labelPrintPage
        '
        Me.labelPrintPage.AutoSize = True
        Me.labelPrintPage.Location = New System.Drawing.Point(25, 34)
        Me.labelPrintPage.Name = "labelPrintPage"
        Me.labelPrintPage.Size = New System.Drawing.Size(51, 13)
        Me.labelPrintPage.TabIndex = 5
        Me.labelPrintPage.Text = "印刷枚数"
        '
        'labelHint
        '
        Me.labelHint.AutoSize = True
        Me.labelHint.Location = New System.Drawing.Point(10, 6)
        Me.labelHint.Name = "labelHint"
        Me.labelHint.Size = New System.Drawing.Size(176, 13)
        Me.labelHint.TabIndex = 6
        Me.labelHint.Text = "テスト印刷する枚数を入力してください。"
        '
        'buttonOK
        '
        Me.buttonOK.AutoSize = True
        Me.buttonOK.Location = New System.Drawing.Point(65, 60)
        Me.buttonOK.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.buttonOK.Name = "buttonOK"
        Me.buttonOK.Size = New System.Drawing.Size(73, 23)
        Me.buttonOK.TabIndex = 7
        Me.buttonOK.Text = "ＯＫ"
        Me.buttonOK.UseVisualStyleBackColor = True
        '
        'buttonCancel
        '
        Me.buttonCancel.AutoSize = True
        Me.buttonCancel.Location = New System.Drawing.Point(143, 60)
        Me.buttonCancel.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.buttonCancel.Name = "buttonCancel"
        Me.buttonCancel.Size = New System.Drawing.Size(73, 23)
        Me.buttonCancel.TabIndex = 8
        Me.buttonCancel.Text = "キャンセル"
        Me.buttonCancel.UseVisualStyleBackColor = True
        '
        'dSTestPrintSet
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(220, 90)
        Me.Controls.Add(Me.buttonCancel)
        Me.Controls.Add(Me.buttonOK)
        Me.Controls.Add(Me.labelHint)
        Me.Controls.Add(Me.labelPrintPage)
        Me.Controls.Add(Me.textPrintPage)
        Me.Font = New System.Drawing.Font("Yu Gothic UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dSTestPrintSet"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "dSTestPrintSet"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents textPrintPage As System.Windows.Forms.TextBox
    Friend WithEvents labelPrintPage As System.Windows.Forms.Label
    Friend WithEvents labelHint As System.Windows.Forms.Label
    Friend WithEvents buttonOK As System.Windows.Forms.Button
    Friend WithEvents buttonCancel As System.Windows.Forms.Button
    Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
End Class
