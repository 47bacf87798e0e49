<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dRDaburi
#Region "Windows フォーム デザイナで生成されたコード "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'この呼び出しは Windows フォーム デザイナで必要です。
		InitializeComponent()
	End Sub
	'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Windows フォーム デザイナで必要です。
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents buttonCancel As System.Windows.Forms.Button
	Public WithEvents buttonRun As System.Windows.Forms.Button
	Public WithEvents labelHint As System.Windows.Forms.Label
	'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
	'Windows フォーム デザイナを使用して変更できます。  
	'コード エディタを使って変更しないでください。
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.buttonCancel = New System.Windows.Forms.Button()
        Me.buttonRun = New System.Windows.Forms.Button()
        Me.labelHint = New System.Windows.Forms.Label()
        Me.gridField = New System.Windows.Forms.DataGridView()
        Me.F_No = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.F_Name = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.gridCheck = New System.Windows.Forms.DataGridView()
        Me.OrderNo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FNo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.labelCheck = New System.Windows.Forms.Label()
        Me.labelField = New System.Windows.Forms.Label()
        Me.buttonClear = New System.Windows.Forms.Button()
        CType(Me.gridField, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gridCheck, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'buttonCancel
        '
        Me.buttonCancel.AutoSize = True
        Me.buttonCancel.BackColor = System.Drawing.SystemColors.Control
        Me.buttonCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.buttonCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.buttonCancel.Location = New System.Drawing.Point(97, 307)
        Me.buttonCancel.Name = "buttonCancel"
        Me.buttonCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.buttonCancel.Size = New System.Drawing.Size(81, 23)
        Me.buttonCancel.TabIndex = 1
        Me.buttonCancel.TabStop = False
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
        Me.buttonRun.Location = New System.Drawing.Point(8, 307)
        Me.buttonRun.Name = "buttonRun"
        Me.buttonRun.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.buttonRun.Size = New System.Drawing.Size(81, 23)
        Me.buttonRun.TabIndex = 0
        Me.buttonRun.TabStop = False
        Me.buttonRun.Tag = "0"
        Me.buttonRun.Text = "実行"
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
        Me.labelHint.Size = New System.Drawing.Size(329, 26)
        Me.labelHint.TabIndex = 8
        Me.labelHint.Text = "重複チェックする項目をリストから指定して実行をクリックしてください。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "一度に指定できる" &
    "項目は１０個迄です。複数行の項目は指定できません。"
        '
        'gridField
        '
        Me.gridField.AllowUserToAddRows = False
        Me.gridField.AllowUserToDeleteRows = False
        Me.gridField.AllowUserToResizeColumns = False
        Me.gridField.AllowUserToResizeRows = False
        Me.gridField.ColumnHeadersHeight = 25
        Me.gridField.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.gridField.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.F_No, Me.F_Name})
        Me.gridField.Location = New System.Drawing.Point(7, 70)
        Me.gridField.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.gridField.Name = "gridField"
        Me.gridField.ReadOnly = True
        Me.gridField.RowHeadersVisible = False
        Me.gridField.RowTemplate.Height = 21
        Me.gridField.Size = New System.Drawing.Size(172, 224)
        Me.gridField.TabIndex = 49
        '
        'F_No
        '
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.F_No.DefaultCellStyle = DataGridViewCellStyle5
        Me.F_No.HeaderText = "番号"
        Me.F_No.Name = "F_No"
        Me.F_No.ReadOnly = True
        Me.F_No.Width = 45
        '
        'F_Name
        '
        Me.F_Name.HeaderText = "項目名"
        Me.F_Name.Name = "F_Name"
        Me.F_Name.ReadOnly = True
        Me.F_Name.Width = 150
        '
        'gridCheck
        '
        Me.gridCheck.AllowUserToAddRows = False
        Me.gridCheck.AllowUserToDeleteRows = False
        Me.gridCheck.AllowUserToResizeColumns = False
        Me.gridCheck.AllowUserToResizeRows = False
        Me.gridCheck.ColumnHeadersHeight = 25
        Me.gridCheck.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.gridCheck.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.OrderNo, Me.FName, Me.FNo})
        Me.gridCheck.Location = New System.Drawing.Point(189, 70)
        Me.gridCheck.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.gridCheck.Name = "gridCheck"
        Me.gridCheck.ReadOnly = True
        Me.gridCheck.RowHeadersVisible = False
        Me.gridCheck.RowTemplate.Height = 21
        Me.gridCheck.Size = New System.Drawing.Size(173, 224)
        Me.gridCheck.TabIndex = 48
        '
        'OrderNo
        '
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.OrderNo.DefaultCellStyle = DataGridViewCellStyle6
        Me.OrderNo.HeaderText = "順番"
        Me.OrderNo.Name = "OrderNo"
        Me.OrderNo.ReadOnly = True
        Me.OrderNo.Width = 45
        '
        'FName
        '
        Me.FName.HeaderText = "項目名"
        Me.FName.Name = "FName"
        Me.FName.ReadOnly = True
        Me.FName.Width = 150
        '
        'FNo
        '
        Me.FNo.HeaderText = "項目番号"
        Me.FNo.Name = "FNo"
        Me.FNo.ReadOnly = True
        Me.FNo.Visible = False
        '
        'labelCheck
        '
        Me.labelCheck.AutoSize = True
        Me.labelCheck.Location = New System.Drawing.Point(183, 54)
        Me.labelCheck.Name = "labelCheck"
        Me.labelCheck.Size = New System.Drawing.Size(59, 13)
        Me.labelCheck.TabIndex = 47
        Me.labelCheck.Text = "チェック項目"
        '
        'labelField
        '
        Me.labelField.AutoSize = True
        Me.labelField.Location = New System.Drawing.Point(3, 54)
        Me.labelField.Name = "labelField"
        Me.labelField.Size = New System.Drawing.Size(53, 13)
        Me.labelField.TabIndex = 46
        Me.labelField.Text = "データ項目"
        '
        'buttonClear
        '
        Me.buttonClear.AutoSize = True
        Me.buttonClear.BackColor = System.Drawing.SystemColors.Control
        Me.buttonClear.Cursor = System.Windows.Forms.Cursors.Default
        Me.buttonClear.ForeColor = System.Drawing.SystemColors.ControlText
        Me.buttonClear.Location = New System.Drawing.Point(279, 307)
        Me.buttonClear.Name = "buttonClear"
        Me.buttonClear.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.buttonClear.Size = New System.Drawing.Size(81, 23)
        Me.buttonClear.TabIndex = 50
        Me.buttonClear.TabStop = False
        Me.buttonClear.Tag = "1"
        Me.buttonClear.Text = "クリア"
        Me.buttonClear.UseVisualStyleBackColor = False
        '
        'dRDaburi
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(377, 340)
        Me.Controls.Add(Me.buttonClear)
        Me.Controls.Add(Me.gridField)
        Me.Controls.Add(Me.gridCheck)
        Me.Controls.Add(Me.labelCheck)
        Me.Controls.Add(Me.labelField)
        Me.Controls.Add(Me.buttonCancel)
        Me.Controls.Add(Me.buttonRun)
        Me.Controls.Add(Me.labelHint)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Yu Gothic UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Location = New System.Drawing.Point(184, 250)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dRDaburi"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "重複検索指定"
        CType(Me.gridField, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gridCheck, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents gridField As System.Windows.Forms.DataGridView
    Friend WithEvents gridCheck As System.Windows.Forms.DataGridView
    Friend WithEvents labelCheck As System.Windows.Forms.Label
    Friend WithEvents labelField As System.Windows.Forms.Label
    Public WithEvents buttonClear As System.Windows.Forms.Button
    Friend WithEvents F_No As DataGridViewTextBoxColumn
    Friend WithEvents F_Name As DataGridViewTextBoxColumn
    Friend WithEvents OrderNo As DataGridViewTextBoxColumn
    Friend WithEvents FName As DataGridViewTextBoxColumn
    Friend WithEvents FNo As DataGridViewTextBoxColumn
#End Region
End Class
