<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dRSelectOR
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
        Me.buttonOK = New System.Windows.Forms.Button()
        Me.buttonCancel = New System.Windows.Forms.Button()
        Me.VScrollBar1 = New System.Windows.Forms.VScrollBar()
        Me.labelHint = New System.Windows.Forms.Label()
        Me.labelField = New System.Windows.Forms.Label()
        Me.labelEnzan = New System.Windows.Forms.Label()
        Me.comboField = New System.Windows.Forms.ComboBox()
        Me.comboEnzan = New System.Windows.Forms.ComboBox()
        Me.ShapeContainer1 = New Microsoft.VisualBasic.PowerPacks.ShapeContainer()
        Me.LineShape1 = New Microsoft.VisualBasic.PowerPacks.LineShape()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'buttonOK
        '
        Me.buttonOK.Location = New System.Drawing.Point(231, 44)
        Me.buttonOK.Name = "buttonOK"
        Me.buttonOK.Size = New System.Drawing.Size(75, 23)
        Me.buttonOK.TabIndex = 2
        Me.buttonOK.Text = "OK"
        '
        'buttonCancel
        '
        Me.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.buttonCancel.Location = New System.Drawing.Point(321, 44)
        Me.buttonCancel.Name = "buttonCancel"
        Me.buttonCancel.Size = New System.Drawing.Size(75, 23)
        Me.buttonCancel.TabIndex = 3
        Me.buttonCancel.Text = "キャンセル"
        '
        'VScrollBar1
        '
        Me.VScrollBar1.Location = New System.Drawing.Point(397, 79)
        Me.VScrollBar1.Name = "VScrollBar1"
        Me.VScrollBar1.Size = New System.Drawing.Size(20, 226)
        Me.VScrollBar1.TabIndex = 4
        '
        'labelHint
        '
        Me.labelHint.AutoSize = True
        Me.labelHint.Location = New System.Drawing.Point(10, 7)
        Me.labelHint.Name = "labelHint"
        Me.labelHint.Size = New System.Drawing.Size(292, 13)
        Me.labelHint.TabIndex = 5
        Me.labelHint.Text = "検索項目と比較式を指定して、１行目から順次入力してください。"
        '
        'labelField
        '
        Me.labelField.AutoSize = True
        Me.labelField.Location = New System.Drawing.Point(10, 31)
        Me.labelField.Name = "labelField"
        Me.labelField.Size = New System.Drawing.Size(51, 13)
        Me.labelField.TabIndex = 6
        Me.labelField.Text = "検索項目"
        '
        'labelEnzan
        '
        Me.labelEnzan.AutoSize = True
        Me.labelEnzan.Location = New System.Drawing.Point(10, 55)
        Me.labelEnzan.Name = "labelEnzan"
        Me.labelEnzan.Size = New System.Drawing.Size(40, 13)
        Me.labelEnzan.TabIndex = 7
        Me.labelEnzan.Text = "比較式"
        '
        'comboField
        '
        Me.comboField.FormattingEnabled = True
        Me.comboField.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.comboField.Location = New System.Drawing.Point(60, 27)
        Me.comboField.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.comboField.Name = "comboField"
        Me.comboField.Size = New System.Drawing.Size(154, 21)
        Me.comboField.TabIndex = 8
        '
        'comboEnzan
        '
        Me.comboEnzan.FormattingEnabled = True
        Me.comboEnzan.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.comboEnzan.Location = New System.Drawing.Point(60, 50)
        Me.comboEnzan.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.comboEnzan.Name = "comboEnzan"
        Me.comboEnzan.Size = New System.Drawing.Size(154, 21)
        Me.comboEnzan.TabIndex = 9
        '
        'ShapeContainer1
        '
        Me.ShapeContainer1.Location = New System.Drawing.Point(0, 0)
        Me.ShapeContainer1.Margin = New System.Windows.Forms.Padding(0)
        Me.ShapeContainer1.Name = "ShapeContainer1"
        Me.ShapeContainer1.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me.LineShape1})
        Me.ShapeContainer1.Size = New System.Drawing.Size(414, 306)
        Me.ShapeContainer1.TabIndex = 10
        Me.ShapeContainer1.TabStop = False
        '
        'LineShape1
        '
        Me.LineShape1.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.LineShape1.Name = "LineShape1"
        Me.LineShape1.SelectionColor = System.Drawing.Color.Transparent
        Me.LineShape1.X1 = 3
        Me.LineShape1.X2 = 390
        Me.LineShape1.Y1 = 79
        Me.LineShape1.Y2 = 79
        '
        'dRSelectOR
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(414, 306)
        Me.Controls.Add(Me.comboEnzan)
        Me.Controls.Add(Me.comboField)
        Me.Controls.Add(Me.labelEnzan)
        Me.Controls.Add(Me.labelField)
        Me.Controls.Add(Me.labelHint)
        Me.Controls.Add(Me.VScrollBar1)
        Me.Controls.Add(Me.buttonOK)
        Me.Controls.Add(Me.buttonCancel)
        Me.Controls.Add(Me.ShapeContainer1)
        Me.Font = New System.Drawing.Font("Yu Gothic UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dRSelectOR"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "dRSelectOR"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents buttonOK As System.Windows.Forms.Button
    Friend WithEvents buttonCancel As System.Windows.Forms.Button
    Friend WithEvents VScrollBar1 As System.Windows.Forms.VScrollBar
    Friend WithEvents labelHint As System.Windows.Forms.Label
    Friend WithEvents labelField As System.Windows.Forms.Label
    Friend WithEvents labelEnzan As System.Windows.Forms.Label
    Friend WithEvents comboField As System.Windows.Forms.ComboBox
    Friend WithEvents comboEnzan As System.Windows.Forms.ComboBox
    Friend WithEvents ShapeContainer1 As Microsoft.VisualBasic.PowerPacks.ShapeContainer
    Friend WithEvents LineShape1 As Microsoft.VisualBasic.PowerPacks.LineShape
    Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
End Class
