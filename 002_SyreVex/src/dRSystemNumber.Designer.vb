Imports System.Windows.Forms

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dRSystemNumber
    Inherits System.Windows.Forms.Form
#Region "Windows フォーム デザイナによって生成されたコード "
    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
        MyBase.New()
        'この呼び出しは Windows フォーム デザイナで必要です。
        InitializeComponent()
    End Sub

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub
    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer
    Public WithEvents buttonCancel As System.Windows.Forms.Button
    Public WithEvents buttonRun As System.Windows.Forms.Button
    Public WithEvents textWNo As System.Windows.Forms.TextBox
    Public WithEvents textDNo As System.Windows.Forms.TextBox
    Public WithEvents labelWNo As System.Windows.Forms.Label
    Public WithEvents labelDNo As System.Windows.Forms.Label

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.buttonCancel = New System.Windows.Forms.Button()
        Me.buttonRun = New System.Windows.Forms.Button()
        Me.textWNo = New System.Windows.Forms.TextBox()
        Me.textDNo = New System.Windows.Forms.TextBox()
        Me.labelWNo = New System.Windows.Forms.Label()
        Me.labelDNo = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'buttonCancel
        '
        Me.buttonCancel.AutoSize = True
        Me.buttonCancel.BackColor = System.Drawing.SystemColors.Control
        Me.buttonCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.buttonCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.buttonCancel.Location = New System.Drawing.Point(96, 62)
        Me.buttonCancel.Name = "buttonCancel"
        Me.buttonCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.buttonCancel.Size = New System.Drawing.Size(70, 25)
        Me.buttonCancel.TabIndex = 3
        Me.buttonCancel.Tag = "1"
        Me.buttonCancel.Text = "中止"
        Me.buttonCancel.UseVisualStyleBackColor = False
        '
        'buttonRun
        '
        Me.buttonRun.AutoSize = True
        Me.buttonRun.BackColor = System.Drawing.SystemColors.Control
        Me.buttonRun.Cursor = System.Windows.Forms.Cursors.Default
        Me.buttonRun.ForeColor = System.Drawing.SystemColors.ControlText
        Me.buttonRun.Location = New System.Drawing.Point(14, 62)
        Me.buttonRun.Name = "buttonRun"
        Me.buttonRun.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.buttonRun.Size = New System.Drawing.Size(70, 25)
        Me.buttonRun.TabIndex = 2
        Me.buttonRun.Tag = "0"
        Me.buttonRun.Text = "更新終了"
        Me.buttonRun.UseVisualStyleBackColor = False
        '
        'textWNo
        '
        Me.textWNo.AcceptsReturn = True
        Me.textWNo.BackColor = System.Drawing.SystemColors.Window
        Me.textWNo.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.textWNo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.textWNo.Location = New System.Drawing.Point(87, 33)
        Me.textWNo.MaxLength = 0
        Me.textWNo.Name = "textWNo"
        Me.textWNo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.textWNo.Size = New System.Drawing.Size(75, 22)
        Me.textWNo.TabIndex = 1
        Me.textWNo.Tag = "1"
        Me.textWNo.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'textDNo
        '
        Me.textDNo.AcceptsReturn = True
        Me.textDNo.BackColor = System.Drawing.SystemColors.Window
        Me.textDNo.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.textDNo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.textDNo.Location = New System.Drawing.Point(87, 8)
        Me.textDNo.MaxLength = 0
        Me.textDNo.Name = "textDNo"
        Me.textDNo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.textDNo.Size = New System.Drawing.Size(75, 22)
        Me.textDNo.TabIndex = 0
        Me.textDNo.Tag = "0"
        Me.textDNo.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'labelWNo
        '
        Me.labelWNo.AutoSize = True
        Me.labelWNo.BackColor = System.Drawing.SystemColors.Control
        Me.labelWNo.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelWNo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelWNo.Location = New System.Drawing.Point(17, 37)
        Me.labelWNo.Name = "labelWNo"
        Me.labelWNo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelWNo.Size = New System.Drawing.Size(51, 13)
        Me.labelWNo.TabIndex = 5
        Me.labelWNo.Text = "作業連番"
        '
        'labelDNo
        '
        Me.labelDNo.AutoSize = True
        Me.labelDNo.BackColor = System.Drawing.SystemColors.Control
        Me.labelDNo.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelDNo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelDNo.Location = New System.Drawing.Point(17, 11)
        Me.labelDNo.Name = "labelDNo"
        Me.labelDNo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelDNo.Size = New System.Drawing.Size(51, 13)
        Me.labelDNo.TabIndex = 4
        Me.labelDNo.Tag = "0"
        Me.labelDNo.Text = "登録番号"
        '
        'dRSystemNumber
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(182, 91)
        Me.Controls.Add(Me.buttonCancel)
        Me.Controls.Add(Me.buttonRun)
        Me.Controls.Add(Me.textWNo)
        Me.Controls.Add(Me.textDNo)
        Me.Controls.Add(Me.labelWNo)
        Me.Controls.Add(Me.labelDNo)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Yu Gothic UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Location = New System.Drawing.Point(3, 49)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dRSystemNumber"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "自動採番編集"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
#End Region
End Class
