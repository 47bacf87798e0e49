<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dRMailNumbering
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
        Me.buttonNumber = New System.Windows.Forms.Button()
        Me.comboSelect = New System.Windows.Forms.ComboBox()
        Me.labelSelect = New System.Windows.Forms.Label()
        Me.comboField = New System.Windows.Forms.ComboBox()
        Me.labelField = New System.Windows.Forms.Label()
        Me.buttonRun = New System.Windows.Forms.Button()
        Me.buttonCancel = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.comboSelect2 = New System.Windows.Forms.ComboBox()
        Me.labelSelect2 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'buttonNumber
        '
        Me.buttonNumber.AutoSize = True
        Me.buttonNumber.Location = New System.Drawing.Point(14, 85)
        Me.buttonNumber.Name = "buttonNumber"
        Me.buttonNumber.Size = New System.Drawing.Size(69, 23)
        Me.buttonNumber.TabIndex = 17
        Me.buttonNumber.TabStop = False
        Me.buttonNumber.Text = "連番確認"
        '
        'comboSelect
        '
        Me.comboSelect.FormattingEnabled = True
        Me.comboSelect.Location = New System.Drawing.Point(65, 30)
        Me.comboSelect.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.comboSelect.Name = "comboSelect"
        Me.comboSelect.Size = New System.Drawing.Size(189, 21)
        Me.comboSelect.TabIndex = 12
        '
        'labelSelect
        '
        Me.labelSelect.AutoSize = True
        Me.labelSelect.Location = New System.Drawing.Point(8, 32)
        Me.labelSelect.Name = "labelSelect"
        Me.labelSelect.Size = New System.Drawing.Size(51, 13)
        Me.labelSelect.TabIndex = 16
        Me.labelSelect.Text = "番号選択"
        '
        'comboField
        '
        Me.comboField.FormattingEnabled = True
        Me.comboField.Location = New System.Drawing.Point(65, 7)
        Me.comboField.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.comboField.Name = "comboField"
        Me.comboField.Size = New System.Drawing.Size(189, 21)
        Me.comboField.TabIndex = 11
        '
        'labelField
        '
        Me.labelField.AutoSize = True
        Me.labelField.Location = New System.Drawing.Point(8, 9)
        Me.labelField.Name = "labelField"
        Me.labelField.Size = New System.Drawing.Size(51, 13)
        Me.labelField.TabIndex = 14
        Me.labelField.Text = "対象項目"
        '
        'buttonRun
        '
        Me.buttonRun.AutoSize = True
        Me.buttonRun.Location = New System.Drawing.Point(270, 57)
        Me.buttonRun.Name = "buttonRun"
        Me.buttonRun.Size = New System.Drawing.Size(69, 23)
        Me.buttonRun.TabIndex = 13
        Me.buttonRun.Text = "実行"
        '
        'buttonCancel
        '
        Me.buttonCancel.AutoSize = True
        Me.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.No
        Me.buttonCancel.Location = New System.Drawing.Point(270, 85)
        Me.buttonCancel.Name = "buttonCancel"
        Me.buttonCancel.Size = New System.Drawing.Size(69, 23)
        Me.buttonCancel.TabIndex = 15
        Me.buttonCancel.Text = "キャンセル"
        '
        'comboSelect2
        '
        Me.comboSelect2.FormattingEnabled = True
        Me.comboSelect2.Location = New System.Drawing.Point(65, 53)
        Me.comboSelect2.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.comboSelect2.Name = "comboSelect2"
        Me.comboSelect2.Size = New System.Drawing.Size(189, 21)
        Me.comboSelect2.TabIndex = 18
        '
        'labelSelect2
        '
        Me.labelSelect2.AutoSize = True
        Me.labelSelect2.Location = New System.Drawing.Point(8, 55)
        Me.labelSelect2.Name = "labelSelect2"
        Me.labelSelect2.Size = New System.Drawing.Size(51, 13)
        Me.labelSelect2.TabIndex = 19
        Me.labelSelect2.Text = "予備番号"
        '
        'dRMailNumbering
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(347, 119)
        Me.Controls.Add(Me.comboSelect2)
        Me.Controls.Add(Me.labelSelect2)
        Me.Controls.Add(Me.buttonNumber)
        Me.Controls.Add(Me.comboSelect)
        Me.Controls.Add(Me.labelSelect)
        Me.Controls.Add(Me.comboField)
        Me.Controls.Add(Me.labelField)
        Me.Controls.Add(Me.buttonRun)
        Me.Controls.Add(Me.buttonCancel)
        Me.Font = New System.Drawing.Font("Yu Gothic UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dRMailNumbering"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "dRMailNumbering"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents buttonNumber As System.Windows.Forms.Button
    Friend WithEvents comboSelect As System.Windows.Forms.ComboBox
    Friend WithEvents labelSelect As System.Windows.Forms.Label
    Friend WithEvents comboField As System.Windows.Forms.ComboBox
    Friend WithEvents labelField As System.Windows.Forms.Label
    Friend WithEvents buttonRun As System.Windows.Forms.Button
    Friend WithEvents buttonCancel As System.Windows.Forms.Button
    Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents comboSelect2 As System.Windows.Forms.ComboBox
    Friend WithEvents labelSelect2 As System.Windows.Forms.Label
End Class
