<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dRYbBarcode
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If components IsNot Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As ToolTip
    Public WithEvents comboAddress3 As System.Windows.Forms.ComboBox
    Public WithEvents comboAddress2 As System.Windows.Forms.ComboBox
    Public WithEvents comboAddress1 As System.Windows.Forms.ComboBox
    Public WithEvents comboYBCode As System.Windows.Forms.ComboBox
    Public WithEvents comboYBBarcode As System.Windows.Forms.ComboBox
    Public WithEvents buttonCancel As System.Windows.Forms.Button
    Public WithEvents buttonRun As System.Windows.Forms.Button
    Public WithEvents labelHint As System.Windows.Forms.Label
    Public WithEvents labelAddress3 As System.Windows.Forms.Label
    Public WithEvents labelAddress2 As System.Windows.Forms.Label
    Public WithEvents labelAddress1 As System.Windows.Forms.Label
    Public WithEvents labelYBCode As System.Windows.Forms.Label
    Public WithEvents labelYBBarcode As System.Windows.Forms.Label
    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.comboAddress3 = New System.Windows.Forms.ComboBox()
        Me.comboAddress2 = New System.Windows.Forms.ComboBox()
        Me.comboAddress1 = New System.Windows.Forms.ComboBox()
        Me.comboYBCode = New System.Windows.Forms.ComboBox()
        Me.comboYBBarcode = New System.Windows.Forms.ComboBox()
        Me.buttonCancel = New System.Windows.Forms.Button()
        Me.buttonRun = New System.Windows.Forms.Button()
        Me.labelHint = New System.Windows.Forms.Label()
        Me.labelAddress3 = New System.Windows.Forms.Label()
        Me.labelAddress2 = New System.Windows.Forms.Label()
        Me.labelAddress1 = New System.Windows.Forms.Label()
        Me.labelYBCode = New System.Windows.Forms.Label()
        Me.labelYBBarcode = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'comboAddress3
        '
        Me.comboAddress3.BackColor = System.Drawing.SystemColors.Window
        Me.comboAddress3.Cursor = System.Windows.Forms.Cursors.Default
        Me.comboAddress3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.comboAddress3.Location = New System.Drawing.Point(139, 158)
        Me.comboAddress3.Name = "comboAddress3"
        Me.comboAddress3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comboAddress3.Size = New System.Drawing.Size(172, 21)
        Me.comboAddress3.TabIndex = 4
        Me.comboAddress3.Tag = "4"
        '
        'comboAddress2
        '
        Me.comboAddress2.BackColor = System.Drawing.SystemColors.Window
        Me.comboAddress2.Cursor = System.Windows.Forms.Cursors.Default
        Me.comboAddress2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.comboAddress2.Location = New System.Drawing.Point(139, 136)
        Me.comboAddress2.Name = "comboAddress2"
        Me.comboAddress2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comboAddress2.Size = New System.Drawing.Size(172, 21)
        Me.comboAddress2.TabIndex = 3
        Me.comboAddress2.Tag = "3"
        '
        'comboAddress1
        '
        Me.comboAddress1.BackColor = System.Drawing.SystemColors.Window
        Me.comboAddress1.Cursor = System.Windows.Forms.Cursors.Default
        Me.comboAddress1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.comboAddress1.Location = New System.Drawing.Point(139, 114)
        Me.comboAddress1.Name = "comboAddress1"
        Me.comboAddress1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comboAddress1.Size = New System.Drawing.Size(172, 21)
        Me.comboAddress1.TabIndex = 2
        Me.comboAddress1.Tag = "2"
        '
        'comboYBCode
        '
        Me.comboYBCode.BackColor = System.Drawing.SystemColors.Window
        Me.comboYBCode.Cursor = System.Windows.Forms.Cursors.Default
        Me.comboYBCode.ForeColor = System.Drawing.SystemColors.WindowText
        Me.comboYBCode.Location = New System.Drawing.Point(139, 92)
        Me.comboYBCode.Name = "comboYBCode"
        Me.comboYBCode.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comboYBCode.Size = New System.Drawing.Size(172, 21)
        Me.comboYBCode.TabIndex = 1
        Me.comboYBCode.Tag = "1"
        '
        'comboYBBarcode
        '
        Me.comboYBBarcode.BackColor = System.Drawing.SystemColors.Window
        Me.comboYBBarcode.Cursor = System.Windows.Forms.Cursors.Default
        Me.comboYBBarcode.ForeColor = System.Drawing.SystemColors.WindowText
        Me.comboYBBarcode.Location = New System.Drawing.Point(139, 69)
        Me.comboYBBarcode.Name = "comboYBBarcode"
        Me.comboYBBarcode.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comboYBBarcode.Size = New System.Drawing.Size(172, 21)
        Me.comboYBBarcode.TabIndex = 0
        Me.comboYBBarcode.Tag = "0"
        '
        'buttonCancel
        '
        Me.buttonCancel.AutoSize = True
        Me.buttonCancel.BackColor = System.Drawing.SystemColors.Control
        Me.buttonCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.buttonCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.buttonCancel.Location = New System.Drawing.Point(243, 184)
        Me.buttonCancel.Name = "buttonCancel"
        Me.buttonCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.buttonCancel.Size = New System.Drawing.Size(81, 23)
        Me.buttonCancel.TabIndex = 6
        Me.buttonCancel.Tag = "1"
        Me.buttonCancel.Text = "キャンセル"
        Me.buttonCancel.UseVisualStyleBackColor = False
        '
        'buttonRun
        '
        Me.buttonRun.AutoSize = True
        Me.buttonRun.BackColor = System.Drawing.SystemColors.Control
        Me.buttonRun.Cursor = System.Windows.Forms.Cursors.Default
        Me.buttonRun.ForeColor = System.Drawing.SystemColors.ControlText
        Me.buttonRun.Location = New System.Drawing.Point(147, 184)
        Me.buttonRun.Name = "buttonRun"
        Me.buttonRun.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.buttonRun.Size = New System.Drawing.Size(81, 23)
        Me.buttonRun.TabIndex = 5
        Me.buttonRun.Tag = "0"
        Me.buttonRun.Text = "OK"
        Me.buttonRun.UseVisualStyleBackColor = False
        '
        'labelHint
        '
        Me.labelHint.AutoSize = True
        Me.labelHint.BackColor = System.Drawing.SystemColors.Control
        Me.labelHint.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelHint.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelHint.Location = New System.Drawing.Point(4, 4)
        Me.labelHint.Name = "labelHint"
        Me.labelHint.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelHint.Size = New System.Drawing.Size(326, 52)
        Me.labelHint.TabIndex = 12
        Me.labelHint.Text = "各項目を指定してから実行をクリックしてください。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "注意　ｶｽﾀﾏﾊﾞｰｺｰﾄﾞと郵便番号と住所項目１は必ず指定してください。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "   　　住所項目２" &
    "、３はなければ指定しなくてもいいです。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "   　　郵便番号に入力のないデータは変換が行われません。"
        '
        'labelAddress3
        '
        Me.labelAddress3.BackColor = System.Drawing.SystemColors.Control
        Me.labelAddress3.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelAddress3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelAddress3.Location = New System.Drawing.Point(14, 162)
        Me.labelAddress3.Name = "labelAddress3"
        Me.labelAddress3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelAddress3.Size = New System.Drawing.Size(120, 12)
        Me.labelAddress3.TabIndex = 11
        Me.labelAddress3.Tag = "4"
        Me.labelAddress3.Text = "住所項目３"
        Me.labelAddress3.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'labelAddress2
        '
        Me.labelAddress2.BackColor = System.Drawing.SystemColors.Control
        Me.labelAddress2.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelAddress2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelAddress2.Location = New System.Drawing.Point(14, 140)
        Me.labelAddress2.Name = "labelAddress2"
        Me.labelAddress2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelAddress2.Size = New System.Drawing.Size(120, 12)
        Me.labelAddress2.TabIndex = 10
        Me.labelAddress2.Tag = "3"
        Me.labelAddress2.Text = "住所項目２"
        Me.labelAddress2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'labelAddress1
        '
        Me.labelAddress1.BackColor = System.Drawing.SystemColors.Control
        Me.labelAddress1.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelAddress1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelAddress1.Location = New System.Drawing.Point(14, 118)
        Me.labelAddress1.Name = "labelAddress1"
        Me.labelAddress1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelAddress1.Size = New System.Drawing.Size(120, 12)
        Me.labelAddress1.TabIndex = 9
        Me.labelAddress1.Tag = "2"
        Me.labelAddress1.Text = "住所項目１"
        Me.labelAddress1.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'labelYBCode
        '
        Me.labelYBCode.BackColor = System.Drawing.SystemColors.Control
        Me.labelYBCode.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelYBCode.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelYBCode.Location = New System.Drawing.Point(14, 95)
        Me.labelYBCode.Name = "labelYBCode"
        Me.labelYBCode.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelYBCode.Size = New System.Drawing.Size(120, 12)
        Me.labelYBCode.TabIndex = 8
        Me.labelYBCode.Tag = "1"
        Me.labelYBCode.Text = "郵便番号項目"
        Me.labelYBCode.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'labelYBBarcode
        '
        Me.labelYBBarcode.BackColor = System.Drawing.SystemColors.Control
        Me.labelYBBarcode.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelYBBarcode.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelYBBarcode.Location = New System.Drawing.Point(14, 72)
        Me.labelYBBarcode.Name = "labelYBBarcode"
        Me.labelYBBarcode.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelYBBarcode.Size = New System.Drawing.Size(120, 12)
        Me.labelYBBarcode.TabIndex = 7
        Me.labelYBBarcode.Tag = "0"
        Me.labelYBBarcode.Text = "カスタマバーコード項目"
        Me.labelYBBarcode.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'dRYbBarcode
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(335, 216)
        Me.Controls.Add(Me.comboAddress3)
        Me.Controls.Add(Me.comboAddress2)
        Me.Controls.Add(Me.comboAddress1)
        Me.Controls.Add(Me.comboYBCode)
        Me.Controls.Add(Me.comboYBBarcode)
        Me.Controls.Add(Me.buttonCancel)
        Me.Controls.Add(Me.buttonRun)
        Me.Controls.Add(Me.labelHint)
        Me.Controls.Add(Me.labelAddress3)
        Me.Controls.Add(Me.labelAddress2)
        Me.Controls.Add(Me.labelAddress1)
        Me.Controls.Add(Me.labelYBCode)
        Me.Controls.Add(Me.labelYBBarcode)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Yu Gothic UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(184, 250)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dRYbBarcode"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "カスタマバーコード変換"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
