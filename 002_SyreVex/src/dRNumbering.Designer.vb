<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dRNumbering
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
        Me.buttonRun = New System.Windows.Forms.Button()
        Me.buttonCancel = New System.Windows.Forms.Button()
        Me.labelField = New System.Windows.Forms.Label()
        Me.comboField = New System.Windows.Forms.ComboBox()
        Me.comboSelect = New System.Windows.Forms.ComboBox()
        Me.labelSelect = New System.Windows.Forms.Label()
        Me.labelStart = New System.Windows.Forms.Label()
        Me.textStart = New System.Windows.Forms.TextBox()
        Me.buttonNumber = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'buttonRun
        '
        Me.buttonRun.AutoSize = True
        Me.buttonRun.Location = New System.Drawing.Point(259, 16)
        Me.buttonRun.Name = "buttonRun"
        Me.buttonRun.Size = New System.Drawing.Size(69, 23)
        Me.buttonRun.TabIndex = 3
        Me.buttonRun.Text = "実行"
        '
        'buttonCancel
        '
        Me.buttonCancel.AutoSize = True
        Me.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.No
        Me.buttonCancel.Location = New System.Drawing.Point(259, 45)
        Me.buttonCancel.Name = "buttonCancel"
        Me.buttonCancel.Size = New System.Drawing.Size(69, 23)
        Me.buttonCancel.TabIndex = 4
        Me.buttonCancel.Text = "キャンセル"
        '
        'labelField
        '
        Me.labelField.AutoSize = True
        Me.labelField.Location = New System.Drawing.Point(10, 9)
        Me.labelField.Name = "labelField"
        Me.labelField.Size = New System.Drawing.Size(51, 13)
        Me.labelField.TabIndex = 4
        Me.labelField.Text = "対象項目"
        '
        'comboField
        '
        Me.comboField.FormattingEnabled = True
        Me.comboField.Location = New System.Drawing.Point(67, 5)
        Me.comboField.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.comboField.Name = "comboField"
        Me.comboField.Size = New System.Drawing.Size(182, 21)
        Me.comboField.TabIndex = 0
        '
        'comboSelect
        '
        Me.comboSelect.FormattingEnabled = True
        Me.comboSelect.Location = New System.Drawing.Point(67, 28)
        Me.comboSelect.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.comboSelect.Name = "comboSelect"
        Me.comboSelect.Size = New System.Drawing.Size(182, 21)
        Me.comboSelect.TabIndex = 1
        '
        'labelSelect
        '
        Me.labelSelect.AutoSize = True
        Me.labelSelect.Location = New System.Drawing.Point(10, 32)
        Me.labelSelect.Name = "labelSelect"
        Me.labelSelect.Size = New System.Drawing.Size(51, 13)
        Me.labelSelect.TabIndex = 6
        Me.labelSelect.Text = "連番選択"
        '
        'labelStart
        '
        Me.labelStart.AutoSize = True
        Me.labelStart.Location = New System.Drawing.Point(10, 55)
        Me.labelStart.Name = "labelStart"
        Me.labelStart.Size = New System.Drawing.Size(51, 13)
        Me.labelStart.TabIndex = 8
        Me.labelStart.Text = "連番選択"
        '
        'textStart
        '
        Me.textStart.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.textStart.Location = New System.Drawing.Point(67, 51)
        Me.textStart.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.textStart.Name = "textStart"
        Me.textStart.Size = New System.Drawing.Size(53, 22)
        Me.textStart.TabIndex = 2
        Me.textStart.Text = "1"
        Me.textStart.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'buttonNumber
        '
        Me.buttonNumber.AutoSize = True
        Me.buttonNumber.Location = New System.Drawing.Point(148, 51)
        Me.buttonNumber.Name = "buttonNumber"
        Me.buttonNumber.Size = New System.Drawing.Size(69, 23)
        Me.buttonNumber.TabIndex = 10
        Me.buttonNumber.TabStop = False
        Me.buttonNumber.Text = "連番確認"
        '
        'dRNumbering
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(339, 87)
        Me.Controls.Add(Me.buttonNumber)
        Me.Controls.Add(Me.textStart)
        Me.Controls.Add(Me.labelStart)
        Me.Controls.Add(Me.comboSelect)
        Me.Controls.Add(Me.labelSelect)
        Me.Controls.Add(Me.comboField)
        Me.Controls.Add(Me.labelField)
        Me.Controls.Add(Me.buttonRun)
        Me.Controls.Add(Me.buttonCancel)
        Me.Font = New System.Drawing.Font("Yu Gothic UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dRNumbering"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "連番付加"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents buttonRun As Button
    Friend WithEvents buttonCancel As Button
    Friend WithEvents labelField As Label
    Friend WithEvents comboField As ComboBox
    Friend WithEvents comboSelect As ComboBox
    Friend WithEvents labelSelect As Label
    Friend WithEvents labelStart As Label
    Friend WithEvents textStart As TextBox
    Friend WithEvents buttonNumber As Button
    Public WithEvents ToolTip1 As ToolTip
End Class
