<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dRPrinter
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
        Me.buttonOK = New System.Windows.Forms.Button()
        Me.buttonCancel = New System.Windows.Forms.Button()
        Me.comboPrinter = New System.Windows.Forms.ComboBox()
        Me.buttonProperty = New System.Windows.Forms.Button()
        Me.groupRange = New System.Windows.Forms.GroupBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.upDownTo = New System.Windows.Forms.NumericUpDown()
        Me.upDownFrom = New System.Windows.Forms.NumericUpDown()
        Me.radioSome = New System.Windows.Forms.RadioButton()
        Me.radioCurrent = New System.Windows.Forms.RadioButton()
        Me.radioAll = New System.Windows.Forms.RadioButton()
        Me.groupCopies = New System.Windows.Forms.GroupBox()
        Me.checkCollate = New System.Windows.Forms.CheckBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.upDownCopy = New System.Windows.Forms.NumericUpDown()
        Me.groupRange.SuspendLayout()
        CType(Me.upDownTo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.upDownFrom, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.groupCopies.SuspendLayout()
        CType(Me.upDownCopy, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'buttonOK
        '
        Me.buttonOK.AutoSize = True
        Me.buttonOK.Location = New System.Drawing.Point(275, 167)
        Me.buttonOK.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.buttonOK.Name = "buttonOK"
        Me.buttonOK.Size = New System.Drawing.Size(70, 25)
        Me.buttonOK.TabIndex = 2
        Me.buttonOK.Text = "OK"
        '
        'buttonCancel
        '
        Me.buttonCancel.AutoSize = True
        Me.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.buttonCancel.Location = New System.Drawing.Point(358, 167)
        Me.buttonCancel.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.buttonCancel.Name = "buttonCancel"
        Me.buttonCancel.Size = New System.Drawing.Size(70, 25)
        Me.buttonCancel.TabIndex = 3
        Me.buttonCancel.Text = "キャンセル"
        '
        'comboPrinter
        '
        Me.comboPrinter.BackColor = System.Drawing.Color.White
        Me.comboPrinter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.comboPrinter.FormattingEnabled = True
        Me.comboPrinter.Location = New System.Drawing.Point(12, 13)
        Me.comboPrinter.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.comboPrinter.Name = "comboPrinter"
        Me.comboPrinter.Size = New System.Drawing.Size(275, 21)
        Me.comboPrinter.TabIndex = 4
        '
        'buttonProperty
        '
        Me.buttonProperty.AutoSize = True
        Me.buttonProperty.Location = New System.Drawing.Point(303, 12)
        Me.buttonProperty.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.buttonProperty.Name = "buttonProperty"
        Me.buttonProperty.Size = New System.Drawing.Size(105, 23)
        Me.buttonProperty.TabIndex = 5
        Me.buttonProperty.Text = "プロパティ"
        Me.buttonProperty.UseVisualStyleBackColor = True
        '
        'groupRange
        '
        Me.groupRange.Controls.Add(Me.Label2)
        Me.groupRange.Controls.Add(Me.Label1)
        Me.groupRange.Controls.Add(Me.upDownTo)
        Me.groupRange.Controls.Add(Me.upDownFrom)
        Me.groupRange.Controls.Add(Me.radioSome)
        Me.groupRange.Controls.Add(Me.radioCurrent)
        Me.groupRange.Controls.Add(Me.radioAll)
        Me.groupRange.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.groupRange.Location = New System.Drawing.Point(12, 40)
        Me.groupRange.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.groupRange.Name = "groupRange"
        Me.groupRange.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.groupRange.Size = New System.Drawing.Size(256, 124)
        Me.groupRange.TabIndex = 6
        Me.groupRange.TabStop = False
        Me.groupRange.Text = "印刷範囲"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.ForeColor = System.Drawing.Color.Black
        Me.Label2.Location = New System.Drawing.Point(171, 96)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(49, 13)
        Me.Label2.TabIndex = 12
        Me.Label2.Text = "ページまで"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.ForeColor = System.Drawing.Color.Black
        Me.Label1.Location = New System.Drawing.Point(171, 72)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(49, 13)
        Me.Label1.TabIndex = 11
        Me.Label1.Text = "ページから"
        '
        'upDownTo
        '
        Me.upDownTo.Location = New System.Drawing.Point(106, 91)
        Me.upDownTo.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.upDownTo.Name = "upDownTo"
        Me.upDownTo.Size = New System.Drawing.Size(59, 22)
        Me.upDownTo.TabIndex = 10
        Me.upDownTo.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'upDownFrom
        '
        Me.upDownFrom.Location = New System.Drawing.Point(107, 66)
        Me.upDownFrom.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.upDownFrom.Name = "upDownFrom"
        Me.upDownFrom.Size = New System.Drawing.Size(59, 22)
        Me.upDownFrom.TabIndex = 7
        Me.upDownFrom.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'radioSome
        '
        Me.radioSome.AutoSize = True
        Me.radioSome.ForeColor = System.Drawing.Color.Black
        Me.radioSome.Location = New System.Drawing.Point(15, 70)
        Me.radioSome.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.radioSome.Name = "radioSome"
        Me.radioSome.Size = New System.Drawing.Size(72, 17)
        Me.radioSome.TabIndex = 9
        Me.radioSome.TabStop = True
        Me.radioSome.Text = "ページ指定"
        Me.radioSome.UseVisualStyleBackColor = True
        '
        'radioCurrent
        '
        Me.radioCurrent.AutoSize = True
        Me.radioCurrent.ForeColor = System.Drawing.Color.Black
        Me.radioCurrent.Location = New System.Drawing.Point(15, 46)
        Me.radioCurrent.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.radioCurrent.Name = "radioCurrent"
        Me.radioCurrent.Size = New System.Drawing.Size(81, 17)
        Me.radioCurrent.TabIndex = 8
        Me.radioCurrent.TabStop = True
        Me.radioCurrent.Text = "現在のページ"
        Me.radioCurrent.UseVisualStyleBackColor = True
        '
        'radioAll
        '
        Me.radioAll.AutoSize = True
        Me.radioAll.ForeColor = System.Drawing.Color.Black
        Me.radioAll.Location = New System.Drawing.Point(15, 20)
        Me.radioAll.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.radioAll.Name = "radioAll"
        Me.radioAll.Size = New System.Drawing.Size(50, 17)
        Me.radioAll.TabIndex = 7
        Me.radioAll.TabStop = True
        Me.radioAll.Text = "すべて"
        Me.radioAll.UseVisualStyleBackColor = True
        '
        'groupCopies
        '
        Me.groupCopies.Controls.Add(Me.checkCollate)
        Me.groupCopies.Controls.Add(Me.Label3)
        Me.groupCopies.Controls.Add(Me.upDownCopy)
        Me.groupCopies.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.groupCopies.Location = New System.Drawing.Point(274, 40)
        Me.groupCopies.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.groupCopies.Name = "groupCopies"
        Me.groupCopies.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.groupCopies.Size = New System.Drawing.Size(154, 124)
        Me.groupCopies.TabIndex = 7
        Me.groupCopies.TabStop = False
        Me.groupCopies.Text = "印刷部数"
        '
        'checkCollate
        '
        Me.checkCollate.AutoSize = True
        Me.checkCollate.ForeColor = System.Drawing.Color.Black
        Me.checkCollate.Location = New System.Drawing.Point(25, 62)
        Me.checkCollate.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.checkCollate.Name = "checkCollate"
        Me.checkCollate.Size = New System.Drawing.Size(101, 17)
        Me.checkCollate.TabIndex = 8
        Me.checkCollate.Text = "部数単位で印刷"
        Me.checkCollate.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.ForeColor = System.Drawing.Color.Black
        Me.Label3.Location = New System.Drawing.Point(18, 33)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(29, 13)
        Me.Label3.TabIndex = 12
        Me.Label3.Text = "部数"
        '
        'upDownCopy
        '
        Me.upDownCopy.Location = New System.Drawing.Point(52, 31)
        Me.upDownCopy.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.upDownCopy.Name = "upDownCopy"
        Me.upDownCopy.Size = New System.Drawing.Size(59, 22)
        Me.upDownCopy.TabIndex = 10
        Me.upDownCopy.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'dRPrinter
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(442, 200)
        Me.Controls.Add(Me.groupCopies)
        Me.Controls.Add(Me.groupRange)
        Me.Controls.Add(Me.buttonProperty)
        Me.Controls.Add(Me.comboPrinter)
        Me.Controls.Add(Me.buttonOK)
        Me.Controls.Add(Me.buttonCancel)
        Me.Font = New System.Drawing.Font("Yu Gothic UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dRPrinter"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "印刷"
        Me.groupRange.ResumeLayout(False)
        Me.groupRange.PerformLayout()
        CType(Me.upDownTo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.upDownFrom, System.ComponentModel.ISupportInitialize).EndInit()
        Me.groupCopies.ResumeLayout(False)
        Me.groupCopies.PerformLayout()
        CType(Me.upDownCopy, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents buttonOK As Button
    Friend WithEvents buttonCancel As Button
    Friend WithEvents comboPrinter As ComboBox
    Friend WithEvents buttonProperty As Button
    Friend WithEvents groupRange As GroupBox
    Friend WithEvents Label1 As Label
    Friend WithEvents upDownTo As NumericUpDown
    Friend WithEvents upDownFrom As NumericUpDown
    Friend WithEvents radioSome As RadioButton
    Friend WithEvents radioCurrent As RadioButton
    Friend WithEvents radioAll As RadioButton
    Friend WithEvents Label2 As Label
    Friend WithEvents groupCopies As GroupBox
    Friend WithEvents checkCollate As CheckBox
    Friend WithEvents Label3 As Label
    Friend WithEvents upDownCopy As NumericUpDown
End Class
