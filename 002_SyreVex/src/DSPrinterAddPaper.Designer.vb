<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DSPrinterAddPaper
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
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.ButtonOK = New System.Windows.Forms.Button()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.LabelPaperName = New System.Windows.Forms.Label()
        Me.TextBoxPaperName = New System.Windows.Forms.TextBox()
        Me.GroupBoxUnit = New System.Windows.Forms.GroupBox()
        Me.RadioButtonYard = New System.Windows.Forms.RadioButton()
        Me.RadioButtonMetric = New System.Windows.Forms.RadioButton()
        Me.GroupBoxSize = New System.Windows.Forms.GroupBox()
        Me.TextBoxHeight = New System.Windows.Forms.TextBox()
        Me.LabelHeight = New System.Windows.Forms.Label()
        Me.TextBoxWidth = New System.Windows.Forms.TextBox()
        Me.LabelWidth = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.TableLayoutPanel1.SuspendLayout
        Me.GroupBoxUnit.SuspendLayout
        Me.GroupBoxSize.SuspendLayout
        Me.SuspendLayout
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50!))
        Me.TableLayoutPanel1.Controls.Add(Me.ButtonOK, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.ButtonCancel, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(137, 145)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 25)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'ButtonOK
        '
        Me.ButtonOK.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.ButtonOK.Location = New System.Drawing.Point(3, 3)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Size = New System.Drawing.Size(67, 19)
        Me.ButtonOK.TabIndex = 0
        Me.ButtonOK.TabStop = false
        Me.ButtonOK.Text = "OK"
        '
        'ButtonCancel
        '
        Me.ButtonCancel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(76, 3)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(67, 19)
        Me.ButtonCancel.TabIndex = 1
        Me.ButtonCancel.TabStop = false
        Me.ButtonCancel.Text = "キャンセル"
        '
        'LabelPaperName
        '
        Me.LabelPaperName.AutoSize = true
        Me.LabelPaperName.Location = New System.Drawing.Point(13, 13)
        Me.LabelPaperName.Name = "LabelPaperName"
        Me.LabelPaperName.Size = New System.Drawing.Size(38, 11)
        Me.LabelPaperName.TabIndex = 1
        Me.LabelPaperName.Text = "用紙名"
        '
        'TextBoxPaperName
        '
        Me.TextBoxPaperName.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.TextBoxPaperName.Location = New System.Drawing.Point(57, 10)
        Me.TextBoxPaperName.Name = "TextBoxPaperName"
        Me.TextBoxPaperName.Size = New System.Drawing.Size(220, 18)
        Me.TextBoxPaperName.TabIndex = 2
        '
        'GroupBoxUnit
        '
        Me.GroupBoxUnit.Controls.Add(Me.RadioButtonYard)
        Me.GroupBoxUnit.Controls.Add(Me.RadioButtonMetric)
        Me.GroupBoxUnit.Location = New System.Drawing.Point(15, 34)
        Me.GroupBoxUnit.Name = "GroupBoxUnit"
        Me.GroupBoxUnit.Size = New System.Drawing.Size(262, 45)
        Me.GroupBoxUnit.TabIndex = 3
        Me.GroupBoxUnit.TabStop = false
        Me.GroupBoxUnit.Text = "単位"
        '
        'RadioButtonYard
        '
        Me.RadioButtonYard.AutoSize = true
        Me.RadioButtonYard.Location = New System.Drawing.Point(135, 17)
        Me.RadioButtonYard.Name = "RadioButtonYard"
        Me.RadioButtonYard.Size = New System.Drawing.Size(99, 15)
        Me.RadioButtonYard.TabIndex = 1
        Me.RadioButtonYard.TabStop = true
        Me.RadioButtonYard.Text = "ヤードポンド法(in)"
        Me.RadioButtonYard.UseVisualStyleBackColor = true
        '
        'RadioButtonMetric
        '
        Me.RadioButtonMetric.AutoSize = true
        Me.RadioButtonMetric.Location = New System.Drawing.Point(25, 17)
        Me.RadioButtonMetric.Name = "RadioButtonMetric"
        Me.RadioButtonMetric.Size = New System.Drawing.Size(88, 15)
        Me.RadioButtonMetric.TabIndex = 0
        Me.RadioButtonMetric.TabStop = true
        Me.RadioButtonMetric.Text = "メートル法(cm)"
        Me.RadioButtonMetric.UseVisualStyleBackColor = true
        '
        'GroupBoxSize
        '
        Me.GroupBoxSize.Controls.Add(Me.TextBoxHeight)
        Me.GroupBoxSize.Controls.Add(Me.LabelHeight)
        Me.GroupBoxSize.Controls.Add(Me.TextBoxWidth)
        Me.GroupBoxSize.Controls.Add(Me.LabelWidth)
        Me.GroupBoxSize.Location = New System.Drawing.Point(15, 85)
        Me.GroupBoxSize.Name = "GroupBoxSize"
        Me.GroupBoxSize.Size = New System.Drawing.Size(262, 47)
        Me.GroupBoxSize.TabIndex = 4
        Me.GroupBoxSize.TabStop = false
        Me.GroupBoxSize.Text = "用紙サイズ"
        '
        'TextBoxHeight
        '
        Me.TextBoxHeight.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.TextBoxHeight.Location = New System.Drawing.Point(183, 17)
        Me.TextBoxHeight.Name = "TextBoxHeight"
        Me.TextBoxHeight.Size = New System.Drawing.Size(57, 18)
        Me.TextBoxHeight.TabIndex = 6
        Me.TextBoxHeight.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'LabelHeight
        '
        Me.LabelHeight.AutoSize = true
        Me.LabelHeight.Location = New System.Drawing.Point(141, 20)
        Me.LabelHeight.Name = "LabelHeight"
        Me.LabelHeight.Size = New System.Drawing.Size(37, 11)
        Me.LabelHeight.TabIndex = 5
        Me.LabelHeight.Text = "高さ(H)"
        '
        'TextBoxWidth
        '
        Me.TextBoxWidth.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.TextBoxWidth.Location = New System.Drawing.Point(67, 17)
        Me.TextBoxWidth.Name = "TextBoxWidth"
        Me.TextBoxWidth.Size = New System.Drawing.Size(57, 18)
        Me.TextBoxWidth.TabIndex = 4
        Me.TextBoxWidth.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'LabelWidth
        '
        Me.LabelWidth.AutoSize = true
        Me.LabelWidth.Location = New System.Drawing.Point(25, 20)
        Me.LabelWidth.Name = "LabelWidth"
        Me.LabelWidth.Size = New System.Drawing.Size(30, 11)
        Me.LabelWidth.TabIndex = 3
        Me.LabelWidth.Text = "幅(W)"
        '
        'dSPrinterAddPaper
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6!, 11!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(295, 180)
        Me.Controls.Add(Me.GroupBoxSize)
        Me.Controls.Add(Me.GroupBoxUnit)
        Me.Controls.Add(Me.TextBoxPaperName)
        Me.Controls.Add(Me.LabelPaperName)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = false
        Me.MinimizeBox = false
        Me.Name = "dSPrinterAddPaper"
        Me.ShowInTaskbar = false
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "特殊サイズ用紙追加"
        Me.TableLayoutPanel1.ResumeLayout(false)
        Me.GroupBoxUnit.ResumeLayout(false)
        Me.GroupBoxUnit.PerformLayout
        Me.GroupBoxSize.ResumeLayout(false)
        Me.GroupBoxSize.PerformLayout
        Me.ResumeLayout(false)
        Me.PerformLayout

End Sub

    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents ButtonOK As Button
    Friend WithEvents ButtonCancel As Button
    Friend WithEvents  LabelPaperName As Label
    Friend WithEvents  TextBoxPaperName As TextBox
    Friend WithEvents  GroupBoxUnit As GroupBox
    Friend WithEvents  RadioButtonYard As RadioButton
    Friend WithEvents  RadioButtonMetric As RadioButton
    Friend WithEvents  GroupBoxSize As GroupBox
    Friend WithEvents  TextBoxHeight As TextBox
    Friend WithEvents  LabelHeight As Label
    Friend WithEvents  TextBoxWidth As TextBox
    Friend WithEvents  LabelWidth As Label
    Public WithEvents ToolTip1 As ToolTip
End Class
