<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class dSLayoutReadWrite
#Region "Windows フォーム デザイナーで必要です。"
    Inherits System.Windows.Forms.Form
#End Region

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
    'メモ:以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.textHint = New System.Windows.Forms.TextBox()
        Me.buttonClose = New System.Windows.Forms.Button()
        Me.buttonRead = New System.Windows.Forms.Button()
        Me.buttonWrite = New System.Windows.Forms.Button()
        Me.buttonFile = New System.Windows.Forms.Button()
        Me.textMdbName = New System.Windows.Forms.TextBox()
        Me.listTarget = New System.Windows.Forms.ListView()
        Me.targetNo = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.targetName = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.listInuse = New System.Windows.Forms.ListView()
        Me.inuseNo = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.inuseName = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.labelInuse = New System.Windows.Forms.Label()
        Me.labelTarget = New System.Windows.Forms.Label()
        Me.labelMdbName = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'textHint
        '
        Me.textHint.AcceptsReturn = True
        Me.textHint.BackColor = System.Drawing.SystemColors.Control
        Me.textHint.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.textHint.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.textHint.ForeColor = System.Drawing.SystemColors.WindowText
        Me.textHint.Location = New System.Drawing.Point(8, 6)
        Me.textHint.MaxLength = 0
        Me.textHint.Multiline = True
        Me.textHint.Name = "textHint"
        Me.textHint.ReadOnly = True
        Me.textHint.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.textHint.Size = New System.Drawing.Size(420, 31)
        Me.textHint.TabIndex = 10
        Me.textHint.Text = "項目データの違うレイアウトを読み込んだ場合はレイアウトの再設定を行ってください。" &
    Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'buttonClose
        '
        Me.buttonClose.AutoSize = True
        Me.buttonClose.BackColor = System.Drawing.SystemColors.Control
        Me.buttonClose.Cursor = System.Windows.Forms.Cursors.Default
        Me.buttonClose.ForeColor = System.Drawing.SystemColors.ControlText
        Me.buttonClose.Location = New System.Drawing.Point(440, 6)
        Me.buttonClose.Name = "buttonClose"
        Me.buttonClose.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.buttonClose.Size = New System.Drawing.Size(51, 27)
        Me.buttonClose.TabIndex = 9
        Me.buttonClose.Tag = "99"
        Me.buttonClose.Text = "閉じる"
        Me.buttonClose.UseVisualStyleBackColor = False
        '
        'buttonRead
        '
        Me.buttonRead.BackColor = System.Drawing.SystemColors.Control
        Me.buttonRead.Cursor = System.Windows.Forms.Cursors.Default
        Me.buttonRead.Enabled = False
        Me.buttonRead.ForeColor = System.Drawing.SystemColors.ControlText
        Me.buttonRead.Location = New System.Drawing.Point(224, 236)
        Me.buttonRead.Name = "buttonRead"
        Me.buttonRead.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.buttonRead.Size = New System.Drawing.Size(49, 42)
        Me.buttonRead.TabIndex = 8
        Me.buttonRead.Tag = "1"
        Me.buttonRead.Text = "→" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "読込"
        Me.buttonRead.UseVisualStyleBackColor = False
        '
        'buttonWrite
        '
        Me.buttonWrite.BackColor = System.Drawing.SystemColors.Control
        Me.buttonWrite.Cursor = System.Windows.Forms.Cursors.Default
        Me.buttonWrite.Enabled = False
        Me.buttonWrite.ForeColor = System.Drawing.SystemColors.ControlText
        Me.buttonWrite.Location = New System.Drawing.Point(224, 163)
        Me.buttonWrite.Name = "buttonWrite"
        Me.buttonWrite.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.buttonWrite.Size = New System.Drawing.Size(49, 42)
        Me.buttonWrite.TabIndex = 7
        Me.buttonWrite.Tag = "0"
        Me.buttonWrite.Text = "←" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "書出"
        Me.buttonWrite.UseVisualStyleBackColor = False
        '
        'buttonFile
        '
        Me.buttonFile.AutoSize = True
        Me.buttonFile.BackColor = System.Drawing.SystemColors.Control
        Me.buttonFile.Cursor = System.Windows.Forms.Cursors.Default
        Me.buttonFile.ForeColor = System.Drawing.SystemColors.ControlText
        Me.buttonFile.Location = New System.Drawing.Point(440, 47)
        Me.buttonFile.Name = "buttonFile"
        Me.buttonFile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.buttonFile.Size = New System.Drawing.Size(49, 27)
        Me.buttonFile.TabIndex = 2
        Me.buttonFile.Text = "参照"
        Me.buttonFile.UseVisualStyleBackColor = False
        '
        'textMdbName
        '
        Me.textMdbName.AcceptsReturn = True
        Me.textMdbName.BackColor = System.Drawing.SystemColors.Window
        Me.textMdbName.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.textMdbName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.textMdbName.Location = New System.Drawing.Point(8, 50)
        Me.textMdbName.MaxLength = 0
        Me.textMdbName.Name = "textMdbName"
        Me.textMdbName.ReadOnly = True
        Me.textMdbName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.textMdbName.Size = New System.Drawing.Size(427, 22)
        Me.textMdbName.TabIndex = 0
        Me.textMdbName.WordWrap = False
        '
        'listTarget
        '
        Me.listTarget.BackColor = System.Drawing.Color.White
        Me.listTarget.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.targetNo, Me.targetName})
        Me.listTarget.ForeColor = System.Drawing.SystemColors.WindowText
        Me.listTarget.FullRowSelect = True
        Me.listTarget.Location = New System.Drawing.Point(8, 99)
        Me.listTarget.Name = "listTarget"
        Me.listTarget.Size = New System.Drawing.Size(201, 269)
        Me.listTarget.TabIndex = 3
        Me.listTarget.Tag = "0"
        Me.listTarget.UseCompatibleStateImageBehavior = False
        Me.listTarget.View = System.Windows.Forms.View.Details
        '
        'targetNo
        '
        Me.targetNo.Text = "No"
        Me.targetNo.Width = 40
        '
        'targetName
        '
        Me.targetName.Text = "名称"
        Me.targetName.Width = 160
        '
        'listInuse
        '
        Me.listInuse.BackColor = System.Drawing.Color.White
        Me.listInuse.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.inuseNo, Me.inuseName})
        Me.listInuse.ForeColor = System.Drawing.SystemColors.WindowText
        Me.listInuse.FullRowSelect = True
        Me.listInuse.Location = New System.Drawing.Point(288, 99)
        Me.listInuse.Name = "listInuse"
        Me.listInuse.Size = New System.Drawing.Size(201, 269)
        Me.listInuse.TabIndex = 5
        Me.listInuse.Tag = "1"
        Me.listInuse.UseCompatibleStateImageBehavior = False
        Me.listInuse.View = System.Windows.Forms.View.Details
        '
        'inuseNo
        '
        Me.inuseNo.Text = "No"
        Me.inuseNo.Width = 40
        '
        'inuseName
        '
        Me.inuseName.Text = "名称"
        Me.inuseName.Width = 160
        '
        'labelInuse
        '
        Me.labelInuse.AutoSize = True
        Me.labelInuse.BackColor = System.Drawing.SystemColors.Control
        Me.labelInuse.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelInuse.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelInuse.Location = New System.Drawing.Point(288, 80)
        Me.labelInuse.Name = "labelInuse"
        Me.labelInuse.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelInuse.Size = New System.Drawing.Size(105, 13)
        Me.labelInuse.TabIndex = 6
        Me.labelInuse.Tag = "2"
        Me.labelInuse.Text = "現データ登録レイアウト"
        '
        'labelTarget
        '
        Me.labelTarget.AutoSize = True
        Me.labelTarget.BackColor = System.Drawing.SystemColors.Control
        Me.labelTarget.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelTarget.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelTarget.Location = New System.Drawing.Point(8, 80)
        Me.labelTarget.Name = "labelTarget"
        Me.labelTarget.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelTarget.Size = New System.Drawing.Size(116, 13)
        Me.labelTarget.TabIndex = 4
        Me.labelTarget.Tag = "1"
        Me.labelTarget.Text = "対象データ登録レイアウト"
        '
        'labelMdbName
        '
        Me.labelMdbName.AutoSize = True
        Me.labelMdbName.BackColor = System.Drawing.SystemColors.Control
        Me.labelMdbName.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelMdbName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelMdbName.Location = New System.Drawing.Point(8, 36)
        Me.labelMdbName.Name = "labelMdbName"
        Me.labelMdbName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelMdbName.Size = New System.Drawing.Size(64, 13)
        Me.labelMdbName.TabIndex = 1
        Me.labelMdbName.Tag = "0"
        Me.labelMdbName.Text = "対象データ名"
        '
        'dSLayoutReadWrite
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(503, 377)
        Me.Controls.Add(Me.textHint)
        Me.Controls.Add(Me.buttonClose)
        Me.Controls.Add(Me.buttonRead)
        Me.Controls.Add(Me.buttonWrite)
        Me.Controls.Add(Me.buttonFile)
        Me.Controls.Add(Me.textMdbName)
        Me.Controls.Add(Me.listTarget)
        Me.Controls.Add(Me.listInuse)
        Me.Controls.Add(Me.labelInuse)
        Me.Controls.Add(Me.labelTarget)
        Me.Controls.Add(Me.labelMdbName)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Yu Gothic UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Location = New System.Drawing.Point(3, 49)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dSLayoutReadWrite"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.WindowsDefaultBounds
        Me.Text = "レイアウト読込書出"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents textHint As TextBox
    Public WithEvents buttonClose As Button
    Public WithEvents buttonRead As Button
    Public WithEvents buttonWrite As Button
    Public WithEvents buttonFile As Button
    Public WithEvents textMdbName As TextBox
    Public WithEvents targetNo As ColumnHeader
    Public WithEvents targetName As ColumnHeader
    Public WithEvents listTarget As ListView
    Public WithEvents inuseNo As ColumnHeader
    Public WithEvents inuseName As ColumnHeader
    Public WithEvents listInuse As ListView
    Public WithEvents labelInuse As Label
    Public WithEvents labelTarget As Label
    Public WithEvents labelMdbName As Label
End Class
