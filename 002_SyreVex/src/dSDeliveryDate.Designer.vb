<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dSDeliveryDate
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
        Me.labelPassword = New System.Windows.Forms.Label()
        Me.textPassword = New System.Windows.Forms.TextBox()
        Me.buttonOK = New System.Windows.Forms.Button()
        Me.buttonCancel = New System.Windows.Forms.Button()
        Me.textDeliverydate = New System.Windows.Forms.TextBox()
        Me.labelDeliverydate = New System.Windows.Forms.Label()
        Me.textPeriod = New System.Windows.Forms.TextBox()
        Me.labelPeriod = New System.Windows.Forms.Label()
        Me.labelYear = New System.Windows.Forms.Label()
        Me.checkKushizashi = New System.Windows.Forms.CheckBox()
        Me.LabelFunctionControl = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'labelPassword
        '
        Me.labelPassword.AutoSize = True
        Me.labelPassword.Location = New System.Drawing.Point(27, 35)
        Me.labelPassword.Name = "labelPassword"
        Me.labelPassword.Size = New System.Drawing.Size(47, 13)
        Me.labelPassword.TabIndex = 0
        Me.labelPassword.Text = "パスワード"
        '
        'textPassword
        '
        Me.textPassword.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.textPassword.Location = New System.Drawing.Point(94, 32)
        Me.textPassword.Name = "textPassword"
        Me.textPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.textPassword.Size = New System.Drawing.Size(100, 22)
        Me.textPassword.TabIndex = 1
        '
        'buttonOK
        '
        Me.buttonOK.Location = New System.Drawing.Point(17, 125)
        Me.buttonOK.Name = "buttonOK"
        Me.buttonOK.Size = New System.Drawing.Size(75, 23)
        Me.buttonOK.TabIndex = 2
        Me.buttonOK.Text = "ＯＫ"
        Me.buttonOK.UseVisualStyleBackColor = True
        '
        'buttonCancel
        '
        Me.buttonCancel.Location = New System.Drawing.Point(128, 125)
        Me.buttonCancel.Name = "buttonCancel"
        Me.buttonCancel.Size = New System.Drawing.Size(75, 23)
        Me.buttonCancel.TabIndex = 3
        Me.buttonCancel.Text = "キャンセル"
        Me.buttonCancel.UseVisualStyleBackColor = True
        '
        'textDeliverydate
        '
        Me.textDeliverydate.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.textDeliverydate.Location = New System.Drawing.Point(94, 17)
        Me.textDeliverydate.MaxLength = 10
        Me.textDeliverydate.Name = "textDeliverydate"
        Me.textDeliverydate.Size = New System.Drawing.Size(83, 22)
        Me.textDeliverydate.TabIndex = 5
        Me.textDeliverydate.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'labelDeliverydate
        '
        Me.labelDeliverydate.AutoSize = True
        Me.labelDeliverydate.Location = New System.Drawing.Point(27, 20)
        Me.labelDeliverydate.Name = "labelDeliverydate"
        Me.labelDeliverydate.Size = New System.Drawing.Size(40, 13)
        Me.labelDeliverydate.TabIndex = 4
        Me.labelDeliverydate.Text = "納入日"
        '
        'textPeriod
        '
        Me.textPeriod.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.textPeriod.Location = New System.Drawing.Point(119, 48)
        Me.textPeriod.MaxLength = 2
        Me.textPeriod.Name = "textPeriod"
        Me.textPeriod.Size = New System.Drawing.Size(33, 22)
        Me.textPeriod.TabIndex = 7
        Me.textPeriod.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'labelPeriod
        '
        Me.labelPeriod.AutoSize = True
        Me.labelPeriod.Location = New System.Drawing.Point(28, 51)
        Me.labelPeriod.Name = "labelPeriod"
        Me.labelPeriod.Size = New System.Drawing.Size(70, 13)
        Me.labelPeriod.TabIndex = 6
        Me.labelPeriod.Text = "ライセンス期間"
        '
        'labelYear
        '
        Me.labelYear.AutoSize = True
        Me.labelYear.Location = New System.Drawing.Point(159, 53)
        Me.labelYear.Name = "labelYear"
        Me.labelYear.Size = New System.Drawing.Size(18, 13)
        Me.labelYear.TabIndex = 8
        Me.labelYear.Text = "年"
        '
        'checkKushizashi
        '
        Me.checkKushizashi.AutoSize = True
        Me.checkKushizashi.Location = New System.Drawing.Point(17, 100)
        Me.checkKushizashi.Name = "checkKushizashi"
        Me.checkKushizashi.Size = New System.Drawing.Size(100, 17)
        Me.checkKushizashi.TabIndex = 10
        Me.checkKushizashi.Text = "串刺し印刷機能"
        Me.checkKushizashi.UseVisualStyleBackColor = True
        '
        'LabelFunctionControl
        '
        Me.LabelFunctionControl.AutoSize = True
        Me.LabelFunctionControl.Location = New System.Drawing.Point(17, 80)
        Me.LabelFunctionControl.Name = "LabelFunctionControl"
        Me.LabelFunctionControl.Size = New System.Drawing.Size(51, 13)
        Me.LabelFunctionControl.TabIndex = 11
        Me.LabelFunctionControl.Text = "機能制御"
        '
        'dSDeliveryDate
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(226, 161)
        Me.ControlBox = False
        Me.Controls.Add(Me.LabelFunctionControl)
        Me.Controls.Add(Me.checkKushizashi)
        Me.Controls.Add(Me.labelYear)
        Me.Controls.Add(Me.textPeriod)
        Me.Controls.Add(Me.labelPeriod)
        Me.Controls.Add(Me.textDeliverydate)
        Me.Controls.Add(Me.labelDeliverydate)
        Me.Controls.Add(Me.buttonCancel)
        Me.Controls.Add(Me.buttonOK)
        Me.Controls.Add(Me.textPassword)
        Me.Controls.Add(Me.labelPassword)
        Me.Font = New System.Drawing.Font("Yu Gothic UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Name = "dSDeliveryDate"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "納品情報"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents labelPassword As System.Windows.Forms.Label
    Friend WithEvents textPassword As System.Windows.Forms.TextBox
    Friend WithEvents buttonOK As System.Windows.Forms.Button
    Friend WithEvents buttonCancel As System.Windows.Forms.Button
    Friend WithEvents textDeliverydate As System.Windows.Forms.TextBox
    Friend WithEvents labelDeliverydate As System.Windows.Forms.Label
    Friend WithEvents textPeriod As System.Windows.Forms.TextBox
    Friend WithEvents labelPeriod As System.Windows.Forms.Label
    Friend WithEvents labelYear As System.Windows.Forms.Label
    Friend WithEvents checkKushizashi As System.Windows.Forms.CheckBox
    Friend WithEvents LabelFunctionControl As System.Windows.Forms.Label

End Class
