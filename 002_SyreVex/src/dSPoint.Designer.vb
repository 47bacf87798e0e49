<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dSPoint
    Inherits System.Windows.Forms.Form
#Region "Windows フォーム デザイナによって生成されたコード "
    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
        MyBase.New()
        'この呼び出しは Windows フォーム デザイナで必要です。
        InitializeComponent()
    End Sub
    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        Try
            If Disposing Then
                If Not components Is Nothing Then
                    components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(Disposing)
        End Try
    End Sub
    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer
    Public WithEvents labelAfterLeft As System.Windows.Forms.Label
    Public WithEvents labelBeforeLeft As System.Windows.Forms.Label
    Public WithEvents labelAfterTop As System.Windows.Forms.Label
    Public WithEvents labelBeforeTop As System.Windows.Forms.Label
    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    Friend WithEvents buttonCancel As System.Windows.Forms.Button
    Friend WithEvents buttonOK As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.labelAfterLeft = New System.Windows.Forms.Label
        Me.labelBeforeLeft = New System.Windows.Forms.Label
        Me.labelAfterTop = New System.Windows.Forms.Label
        Me.labelBeforeTop = New System.Windows.Forms.Label
        Me.buttonCancel = New System.Windows.Forms.Button
        Me.buttonOK = New System.Windows.Forms.Button
        Me.textBeforeTop = New System.Windows.Forms.TextBox
        Me.textBeforeLeft = New System.Windows.Forms.TextBox
        Me.textAfterTop = New System.Windows.Forms.TextBox
        Me.textAfterLeft = New System.Windows.Forms.TextBox
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.labelUnit = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'labelAfterLeft
        '
        Me.labelAfterLeft.BackColor = System.Drawing.SystemColors.Control
        Me.labelAfterLeft.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelAfterLeft.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelAfterLeft.Location = New System.Drawing.Point(18, 92)
        Me.labelAfterLeft.Name = "labelAfterLeft"
        Me.labelAfterLeft.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelAfterLeft.Size = New System.Drawing.Size(57, 16)
        Me.labelAfterLeft.TabIndex = 17
        Me.labelAfterLeft.Tag = "3"
        Me.labelAfterLeft.Text = "変更値左"
        Me.labelAfterLeft.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'labelBeforeLeft
        '
        Me.labelBeforeLeft.BackColor = System.Drawing.SystemColors.Control
        Me.labelBeforeLeft.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelBeforeLeft.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelBeforeLeft.Location = New System.Drawing.Point(18, 36)
        Me.labelBeforeLeft.Name = "labelBeforeLeft"
        Me.labelBeforeLeft.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelBeforeLeft.Size = New System.Drawing.Size(57, 16)
        Me.labelBeforeLeft.TabIndex = 16
        Me.labelBeforeLeft.Tag = "1"
        Me.labelBeforeLeft.Text = "変更前左"
        Me.labelBeforeLeft.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'labelAfterTop
        '
        Me.labelAfterTop.BackColor = System.Drawing.SystemColors.Control
        Me.labelAfterTop.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelAfterTop.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelAfterTop.Location = New System.Drawing.Point(18, 66)
        Me.labelAfterTop.Name = "labelAfterTop"
        Me.labelAfterTop.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelAfterTop.Size = New System.Drawing.Size(57, 16)
        Me.labelAfterTop.TabIndex = 15
        Me.labelAfterTop.Tag = "2"
        Me.labelAfterTop.Text = "変更値上"
        Me.labelAfterTop.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'labelBeforeTop
        '
        Me.labelBeforeTop.BackColor = System.Drawing.SystemColors.Control
        Me.labelBeforeTop.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelBeforeTop.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelBeforeTop.Location = New System.Drawing.Point(18, 10)
        Me.labelBeforeTop.Name = "labelBeforeTop"
        Me.labelBeforeTop.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelBeforeTop.Size = New System.Drawing.Size(57, 16)
        Me.labelBeforeTop.TabIndex = 14
        Me.labelBeforeTop.Tag = "0"
        Me.labelBeforeTop.Text = "変更前上"
        Me.labelBeforeTop.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'buttonCancel
        '
        Me.buttonCancel.AutoSize = True
        Me.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.buttonCancel.Location = New System.Drawing.Point(178, 38)
        Me.buttonCancel.Name = "buttonCancel"
        Me.buttonCancel.Size = New System.Drawing.Size(67, 23)
        Me.buttonCancel.TabIndex = 3
        Me.buttonCancel.Text = "キャンセル"
        '
        'buttonOK
        '
        Me.buttonOK.AutoSize = True
        Me.buttonOK.Location = New System.Drawing.Point(178, 9)
        Me.buttonOK.Name = "buttonOK"
        Me.buttonOK.Size = New System.Drawing.Size(67, 23)
        Me.buttonOK.TabIndex = 2
        Me.buttonOK.Text = "OK"
        '
        'textBeforeTop
        '
        Me.textBeforeTop.BackColor = System.Drawing.SystemColors.Window
        Me.textBeforeTop.Enabled = False
        Me.textBeforeTop.Location = New System.Drawing.Point(80, 9)
        Me.textBeforeTop.Name = "textBeforeTop"
        Me.textBeforeTop.Size = New System.Drawing.Size(62, 22)
        Me.textBeforeTop.TabIndex = 18
        Me.textBeforeTop.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'textBeforeLeft
        '
        Me.textBeforeLeft.BackColor = System.Drawing.SystemColors.Window
        Me.textBeforeLeft.Enabled = False
        Me.textBeforeLeft.Location = New System.Drawing.Point(80, 35)
        Me.textBeforeLeft.Name = "textBeforeLeft"
        Me.textBeforeLeft.Size = New System.Drawing.Size(62, 22)
        Me.textBeforeLeft.TabIndex = 19
        Me.textBeforeLeft.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'textAfterTop
        '
        Me.textAfterTop.Location = New System.Drawing.Point(80, 66)
        Me.textAfterTop.Name = "textAfterTop"
        Me.textAfterTop.Size = New System.Drawing.Size(62, 22)
        Me.textAfterTop.TabIndex = 0
        Me.textAfterTop.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ToolTip1.SetToolTip(Me.textAfterTop, "aaaaaa")
        '
        'textAfterLeft
        '
        Me.textAfterLeft.Location = New System.Drawing.Point(80, 92)
        Me.textAfterLeft.Name = "textAfterLeft"
        Me.textAfterLeft.Size = New System.Drawing.Size(62, 22)
        Me.textAfterLeft.TabIndex = 1
        Me.textAfterLeft.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'labelUnit
        '
        Me.labelUnit.BackColor = System.Drawing.SystemColors.Control
        Me.labelUnit.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelUnit.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelUnit.Location = New System.Drawing.Point(176, 92)
        Me.labelUnit.Name = "labelUnit"
        Me.labelUnit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelUnit.Size = New System.Drawing.Size(57, 16)
        Me.labelUnit.TabIndex = 20
        Me.labelUnit.Tag = "2"
        Me.labelUnit.Text = "cm単位"
        Me.labelUnit.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'dSPoint
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.CancelButton = Me.buttonCancel
        Me.ClientSize = New System.Drawing.Size(259, 125)
        Me.Controls.Add(Me.labelUnit)
        Me.Controls.Add(Me.textAfterLeft)
        Me.Controls.Add(Me.textAfterTop)
        Me.Controls.Add(Me.textBeforeLeft)
        Me.Controls.Add(Me.textBeforeTop)
        Me.Controls.Add(Me.buttonCancel)
        Me.Controls.Add(Me.buttonOK)
        Me.Controls.Add(Me.labelAfterLeft)
        Me.Controls.Add(Me.labelBeforeLeft)
        Me.Controls.Add(Me.labelAfterTop)
        Me.Controls.Add(Me.labelBeforeTop)
        Me.Font = New System.Drawing.Font("Yu Gothic UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dSPoint"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "位置調整"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents textBeforeTop As System.Windows.Forms.TextBox
    Friend WithEvents textBeforeLeft As System.Windows.Forms.TextBox
    Friend WithEvents textAfterTop As System.Windows.Forms.TextBox
    Friend WithEvents textAfterLeft As System.Windows.Forms.TextBox
    Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents labelUnit As System.Windows.Forms.Label
#End Region
End Class
