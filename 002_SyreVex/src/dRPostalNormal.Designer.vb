<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dRPostalNormal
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
        Me.comboOrigin = New System.Windows.Forms.ComboBox()
        Me.labelOrigin = New System.Windows.Forms.Label()
        Me.comboPostal = New System.Windows.Forms.ComboBox()
        Me.labelPostal = New System.Windows.Forms.Label()
        Me.buttonRun = New System.Windows.Forms.Button()
        Me.buttonCancel = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'comboOrigin
        '
        Me.comboOrigin.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.comboOrigin.FormattingEnabled = True
        Me.comboOrigin.Location = New System.Drawing.Point(88, 33)
        Me.comboOrigin.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.comboOrigin.Name = "comboOrigin"
        Me.comboOrigin.Size = New System.Drawing.Size(169, 19)
        Me.comboOrigin.TabIndex = 21
        '
        'labelOrigin
        '
        Me.labelOrigin.AutoSize = True
        Me.labelOrigin.Location = New System.Drawing.Point(11, 35)
        Me.labelOrigin.Name = "labelOrigin"
        Me.labelOrigin.Size = New System.Drawing.Size(71, 11)
        Me.labelOrigin.TabIndex = 25
        Me.labelOrigin.Text = "仕分番号項目"
        '
        'comboPostal
        '
        Me.comboPostal.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.comboPostal.FormattingEnabled = True
        Me.comboPostal.Location = New System.Drawing.Point(88, 12)
        Me.comboPostal.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.comboPostal.Name = "comboPostal"
        Me.comboPostal.Size = New System.Drawing.Size(169, 19)
        Me.comboPostal.TabIndex = 20
        '
        'labelPostal
        '
        Me.labelPostal.AutoSize = True
        Me.labelPostal.Location = New System.Drawing.Point(11, 14)
        Me.labelPostal.Name = "labelPostal"
        Me.labelPostal.Size = New System.Drawing.Size(71, 11)
        Me.labelPostal.TabIndex = 23
        Me.labelPostal.Text = "郵便番号項目"
        '
        'buttonRun
        '
        Me.buttonRun.AutoSize = True
        Me.buttonRun.Location = New System.Drawing.Point(110, 86)
        Me.buttonRun.Name = "buttonRun"
        Me.buttonRun.Size = New System.Drawing.Size(69, 21)
        Me.buttonRun.TabIndex = 22
        Me.buttonRun.Text = "実行"
        '
        'buttonCancel
        '
        Me.buttonCancel.AutoSize = True
        Me.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.No
        Me.buttonCancel.Location = New System.Drawing.Point(188, 86)
        Me.buttonCancel.Name = "buttonCancel"
        Me.buttonCancel.Size = New System.Drawing.Size(69, 21)
        Me.buttonCancel.TabIndex = 24
        Me.buttonCancel.Text = "キャンセル"
        '
        'dRPostalNormal
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 11.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(277, 120)
        Me.Controls.Add(Me.comboOrigin)
        Me.Controls.Add(Me.labelOrigin)
        Me.Controls.Add(Me.comboPostal)
        Me.Controls.Add(Me.labelPostal)
        Me.Controls.Add(Me.buttonRun)
        Me.Controls.Add(Me.buttonCancel)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dRPostalNormal"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "dRPostalNormal"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents comboOrigin As ComboBox
    Friend WithEvents labelOrigin As Label
    Friend WithEvents comboPostal As ComboBox
    Friend WithEvents labelPostal As Label
    Friend WithEvents buttonRun As Button
    Friend WithEvents buttonCancel As Button
    Public WithEvents ToolTip1 As ToolTip
End Class
