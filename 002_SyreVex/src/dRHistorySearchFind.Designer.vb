<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class dRHistorySearchFind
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
        Me.comboField = New System.Windows.Forms.ComboBox()
        Me.labelField = New System.Windows.Forms.Label()
        Me.labelFind = New System.Windows.Forms.Label()
        Me.labelEnzan = New System.Windows.Forms.Label()
        Me.comboEnzan = New System.Windows.Forms.ComboBox()
        Me.textFind = New System.Windows.Forms.TextBox()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'buttonOK
        '
        Me.buttonOK.AutoSize = True
        Me.buttonOK.Location = New System.Drawing.Point(270, 68)
        Me.buttonOK.Name = "buttonOK"
        Me.buttonOK.Size = New System.Drawing.Size(69, 23)
        Me.buttonOK.TabIndex = 3
        Me.buttonOK.Text = "OK"
        '
        'buttonCancel
        '
        Me.buttonCancel.AutoSize = True
        Me.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.buttonCancel.Location = New System.Drawing.Point(344, 68)
        Me.buttonCancel.Name = "buttonCancel"
        Me.buttonCancel.Size = New System.Drawing.Size(69, 23)
        Me.buttonCancel.TabIndex = 4
        Me.buttonCancel.Text = "キャンセル"
        '
        'comboField
        '
        Me.comboField.FormattingEnabled = True
        Me.comboField.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.comboField.Location = New System.Drawing.Point(75, 9)
        Me.comboField.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.comboField.Name = "comboField"
        Me.comboField.Size = New System.Drawing.Size(145, 21)
        Me.comboField.TabIndex = 0
        '
        'labelField
        '
        Me.labelField.AutoSize = True
        Me.labelField.Location = New System.Drawing.Point(20, 13)
        Me.labelField.Name = "labelField"
        Me.labelField.Size = New System.Drawing.Size(51, 13)
        Me.labelField.TabIndex = 5
        Me.labelField.Text = "検索項目"
        '
        'labelFind
        '
        Me.labelFind.AutoSize = True
        Me.labelFind.Location = New System.Drawing.Point(20, 37)
        Me.labelFind.Name = "labelFind"
        Me.labelFind.Size = New System.Drawing.Size(51, 13)
        Me.labelFind.TabIndex = 6
        Me.labelFind.Text = "検索内容"
        '
        'labelEnzan
        '
        Me.labelEnzan.AutoSize = True
        Me.labelEnzan.Location = New System.Drawing.Point(20, 62)
        Me.labelEnzan.Name = "labelEnzan"
        Me.labelEnzan.Size = New System.Drawing.Size(40, 13)
        Me.labelEnzan.TabIndex = 7
        Me.labelEnzan.Text = "比較式"
        '
        'comboEnzan
        '
        Me.comboEnzan.FormattingEnabled = True
        Me.comboEnzan.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.comboEnzan.Location = New System.Drawing.Point(75, 58)
        Me.comboEnzan.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.comboEnzan.Name = "comboEnzan"
        Me.comboEnzan.Size = New System.Drawing.Size(145, 21)
        Me.comboEnzan.TabIndex = 2
        '
        'textFind
        '
        Me.textFind.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.textFind.Location = New System.Drawing.Point(75, 33)
        Me.textFind.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.textFind.Name = "textFind"
        Me.textFind.Size = New System.Drawing.Size(339, 22)
        Me.textFind.TabIndex = 1
        '
        'dRHistorySearchFind
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(425, 100)
        Me.Controls.Add(Me.textFind)
        Me.Controls.Add(Me.comboEnzan)
        Me.Controls.Add(Me.labelEnzan)
        Me.Controls.Add(Me.labelFind)
        Me.Controls.Add(Me.labelField)
        Me.Controls.Add(Me.comboField)
        Me.Controls.Add(Me.buttonOK)
        Me.Controls.Add(Me.buttonCancel)
        Me.Font = New System.Drawing.Font("Yu Gothic UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dRHistorySearchFind"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "dRHistorySearchFind"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents buttonOK As System.Windows.Forms.Button
    Friend WithEvents buttonCancel As System.Windows.Forms.Button
    Friend WithEvents comboField As System.Windows.Forms.ComboBox
    Friend WithEvents labelField As System.Windows.Forms.Label
    Friend WithEvents labelFind As System.Windows.Forms.Label
    Friend WithEvents labelEnzan As System.Windows.Forms.Label
    Friend WithEvents comboEnzan As System.Windows.Forms.ComboBox
    Friend WithEvents textFind As System.Windows.Forms.TextBox
    Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
End Class
