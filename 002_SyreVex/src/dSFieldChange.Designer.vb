<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dSFieldChange
#Region "Windows フォーム デザイナで生成されたコード "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'この呼び出しは Windows フォーム デザイナで必要です。
		InitializeComponent()
	End Sub
	'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(Byval Disposing As Boolean)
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
	Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
	'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
	'Windows フォーム デザイナを使用して変更できます。  
	'コード エディタを使って変更しないでください。
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Me.buttonOK = New System.Windows.Forms.Button
		Me.buttonCancel = New System.Windows.Forms.Button
		Me.textCurrent = New System.Windows.Forms.TextBox
		Me.labelCurrent = New System.Windows.Forms.Label
		Me.labelHint = New System.Windows.Forms.Label
		Me.lstDFld1ColHead0 = New System.Windows.Forms.ColumnHeader
		Me.lstDFld1ColHead1 = New System.Windows.Forms.ColumnHeader
		Me.lstDFld1ColHead2 = New System.Windows.Forms.ColumnHeader
		Me.lstDFld1ColHead3 = New System.Windows.Forms.ColumnHeader
		Me.tabPage3 = New System.Windows.Forms.TabPage
		Me.listDA = New System.Windows.Forms.ListView
		Me.lstDFld2ColHead0 = New System.Windows.Forms.ColumnHeader
		Me.lstDFld2ColHead1 = New System.Windows.Forms.ColumnHeader
		Me.lstDFld2ColHead2 = New System.Windows.Forms.ColumnHeader
		Me.lstDFld2ColHead3 = New System.Windows.Forms.ColumnHeader
		Me.tabPage2 = New System.Windows.Forms.TabPage
		Me.listLine = New System.Windows.Forms.ListView
		Me.lstDFld5ColHead0 = New System.Windows.Forms.ColumnHeader
		Me.lstDFld5ColHead1 = New System.Windows.Forms.ColumnHeader
		Me.lstDFld5ColHead2 = New System.Windows.Forms.ColumnHeader
		Me.lstDFld5ColHead3 = New System.Windows.Forms.ColumnHeader
		Me.tabPage1 = New System.Windows.Forms.TabPage
		Me.listKihon = New System.Windows.Forms.ListView
		Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
		Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader
		Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader
		Me.ColumnHeader4 = New System.Windows.Forms.ColumnHeader
		Me.tabList = New System.Windows.Forms.TabControl
		Me.TabPage4 = New System.Windows.Forms.TabPage
		Me.listNumber = New System.Windows.Forms.ListView
		Me.ColumnHeader5 = New System.Windows.Forms.ColumnHeader
		Me.ColumnHeader6 = New System.Windows.Forms.ColumnHeader
		Me.ColumnHeader7 = New System.Windows.Forms.ColumnHeader
		Me.ColumnHeader8 = New System.Windows.Forms.ColumnHeader
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.tabPage3.SuspendLayout()
		Me.tabPage2.SuspendLayout()
		Me.tabPage1.SuspendLayout()
		Me.tabList.SuspendLayout()
		Me.TabPage4.SuspendLayout()
		Me.SuspendLayout()
		'
		'buttonOK
		'
		Me.buttonOK.Location = New System.Drawing.Point(135, 291)
		Me.buttonOK.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
		Me.buttonOK.Name = "buttonOK"
		Me.buttonOK.Size = New System.Drawing.Size(67, 22)
		Me.buttonOK.TabIndex = 0
		Me.buttonOK.Text = "OK"
		'
		'buttonCancel
		'
		Me.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.buttonCancel.Location = New System.Drawing.Point(207, 291)
		Me.buttonCancel.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
		Me.buttonCancel.Name = "buttonCancel"
		Me.buttonCancel.Size = New System.Drawing.Size(67, 22)
		Me.buttonCancel.TabIndex = 1
		Me.buttonCancel.Text = "キャンセル"
		'
		'textCurrent
		'
		Me.textCurrent.AcceptsReturn = True
		Me.textCurrent.BackColor = System.Drawing.SystemColors.Window
		Me.textCurrent.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.textCurrent.ForeColor = System.Drawing.SystemColors.WindowText
		Me.textCurrent.ImeMode = System.Windows.Forms.ImeMode.Off
		Me.textCurrent.Location = New System.Drawing.Point(75, 6)
		Me.textCurrent.MaxLength = 0
		Me.textCurrent.Name = "textCurrent"
		Me.textCurrent.ReadOnly = True
		Me.textCurrent.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.textCurrent.Size = New System.Drawing.Size(179, 22)
		Me.textCurrent.TabIndex = 0
		Me.textCurrent.TabStop = False
		'
		'labelCurrent
		'
		Me.labelCurrent.AutoSize = True
		Me.labelCurrent.BackColor = System.Drawing.SystemColors.Control
		Me.labelCurrent.Cursor = System.Windows.Forms.Cursors.Default
		Me.labelCurrent.ForeColor = System.Drawing.SystemColors.ControlText
		Me.labelCurrent.Location = New System.Drawing.Point(9, 9)
		Me.labelCurrent.Name = "labelCurrent"
		Me.labelCurrent.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.labelCurrent.Size = New System.Drawing.Size(60, 13)
		Me.labelCurrent.TabIndex = 5
		Me.labelCurrent.Tag = "0"
		Me.labelCurrent.Text = "現在の項目"
		Me.labelCurrent.TextAlign = System.Drawing.ContentAlignment.TopCenter
		'
		'labelHint
		'
		Me.labelHint.AutoSize = True
		Me.labelHint.BackColor = System.Drawing.SystemColors.Control
		Me.labelHint.Cursor = System.Windows.Forms.Cursors.Default
		Me.labelHint.ForeColor = System.Drawing.SystemColors.ControlText
		Me.labelHint.Location = New System.Drawing.Point(7, 33)
		Me.labelHint.Name = "labelHint"
		Me.labelHint.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.labelHint.Size = New System.Drawing.Size(250, 13)
		Me.labelHint.TabIndex = 12
		Me.labelHint.Tag = "0"
		Me.labelHint.Text = "新しい項目をリストから選択してOKをクリックしてください。"
		'
		'lstDFld1ColHead0
		'
		Me.lstDFld1ColHead0.DisplayIndex = 0
		Me.lstDFld1ColHead0.Tag = "0"
		Me.lstDFld1ColHead0.Text = "番号"
		Me.lstDFld1ColHead0.Width = 71
		'
		'lstDFld1ColHead1
		'
		Me.lstDFld1ColHead1.DisplayIndex = 1
		Me.lstDFld1ColHead1.Tag = "1"
		Me.lstDFld1ColHead1.Text = "項目名"
		Me.lstDFld1ColHead1.Width = 271
		'
		'lstDFld1ColHead2
		'
		Me.lstDFld1ColHead2.DisplayIndex = 2
		Me.lstDFld1ColHead2.Tag = "2"
		Me.lstDFld1ColHead2.Text = "桁"
		Me.lstDFld1ColHead2.Width = 0
		'
		'lstDFld1ColHead3
		'
		Me.lstDFld1ColHead3.DisplayIndex = 3
		Me.lstDFld1ColHead3.Tag = "3"
		Me.lstDFld1ColHead3.Text = "形式"
		Me.lstDFld1ColHead3.Width = 0
		'
		'tabPage3
		'
		Me.tabPage3.Controls.Add(Me.listDA)
		Me.tabPage3.Location = New System.Drawing.Point(4, 40)
		Me.tabPage3.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
		Me.tabPage3.Name = "tabPage3"
		Me.tabPage3.Size = New System.Drawing.Size(259, 194)
		Me.tabPage3.TabIndex = 2
		Me.tabPage3.Tag = "3"
		Me.tabPage3.Text = "荷主"
		'
		'listDA
		'
		Me.listDA.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
		Me.listDA.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.listDA.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.lstDFld2ColHead0, Me.lstDFld2ColHead1, Me.lstDFld2ColHead2, Me.lstDFld2ColHead3})
		Me.listDA.Dock = System.Windows.Forms.DockStyle.Fill
		Me.listDA.ForeColor = System.Drawing.SystemColors.WindowText
		Me.listDA.FullRowSelect = True
		Me.listDA.Location = New System.Drawing.Point(0, 0)
		Me.listDA.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
		Me.listDA.Name = "listDA"
		Me.listDA.Size = New System.Drawing.Size(259, 194)
		Me.listDA.TabIndex = 0
		Me.listDA.Tag = "3"
		Me.listDA.UseCompatibleStateImageBehavior = False
		Me.listDA.View = System.Windows.Forms.View.Details
		'
		'lstDFld2ColHead0
		'
		Me.lstDFld2ColHead0.Tag = "0"
		Me.lstDFld2ColHead0.Text = "番号"
		Me.lstDFld2ColHead0.Width = 50
		'
		'lstDFld2ColHead1
		'
		Me.lstDFld2ColHead1.Tag = "1"
		Me.lstDFld2ColHead1.Text = "項目名"
		Me.lstDFld2ColHead1.Width = 250
		'
		'lstDFld2ColHead2
		'
		Me.lstDFld2ColHead2.Tag = "2"
		Me.lstDFld2ColHead2.Text = "桁"
		Me.lstDFld2ColHead2.Width = 0
		'
		'lstDFld2ColHead3
		'
		Me.lstDFld2ColHead3.Tag = "3"
		Me.lstDFld2ColHead3.Text = "形式"
		Me.lstDFld2ColHead3.Width = 0
		'
		'tabPage2
		'
		Me.tabPage2.Controls.Add(Me.listLine)
		Me.tabPage2.Location = New System.Drawing.Point(4, 40)
		Me.tabPage2.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
		Me.tabPage2.Name = "tabPage2"
		Me.tabPage2.Size = New System.Drawing.Size(259, 194)
		Me.tabPage2.TabIndex = 1
		Me.tabPage2.Tag = "2"
		Me.tabPage2.Text = "複行"
		'
		'listLine
		'
		Me.listLine.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(230, Byte), Integer))
		Me.listLine.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.listLine.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.lstDFld5ColHead0, Me.lstDFld5ColHead1, Me.lstDFld5ColHead2, Me.lstDFld5ColHead3})
		Me.listLine.Dock = System.Windows.Forms.DockStyle.Fill
		Me.listLine.ForeColor = System.Drawing.SystemColors.WindowText
		Me.listLine.FullRowSelect = True
		Me.listLine.Location = New System.Drawing.Point(0, 0)
		Me.listLine.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
		Me.listLine.Name = "listLine"
		Me.listLine.Size = New System.Drawing.Size(259, 194)
		Me.listLine.TabIndex = 28
		Me.listLine.Tag = "2"
		Me.listLine.UseCompatibleStateImageBehavior = False
		Me.listLine.View = System.Windows.Forms.View.Details
		'
		'lstDFld5ColHead0
		'
		Me.lstDFld5ColHead0.Tag = "0"
		Me.lstDFld5ColHead0.Text = "番号"
		Me.lstDFld5ColHead0.Width = 50
		'
		'lstDFld5ColHead1
		'
		Me.lstDFld5ColHead1.Tag = "1"
		Me.lstDFld5ColHead1.Text = "項目名"
		Me.lstDFld5ColHead1.Width = 250
		'
		'lstDFld5ColHead2
		'
		Me.lstDFld5ColHead2.Tag = "2"
		Me.lstDFld5ColHead2.Text = "桁"
		Me.lstDFld5ColHead2.Width = 0
		'
		'lstDFld5ColHead3
		'
		Me.lstDFld5ColHead3.Tag = "3"
		Me.lstDFld5ColHead3.Text = "形式"
		Me.lstDFld5ColHead3.Width = 0
		'
		'tabPage1
		'
		Me.tabPage1.Controls.Add(Me.listKihon)
		Me.tabPage1.Location = New System.Drawing.Point(4, 22)
		Me.tabPage1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
		Me.tabPage1.Name = "tabPage1"
		Me.tabPage1.Size = New System.Drawing.Size(259, 212)
		Me.tabPage1.TabIndex = 0
		Me.tabPage1.Tag = "1"
		Me.tabPage1.Text = "基本"
		'
		'listKihon
		'
		Me.listKihon.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
		Me.listKihon.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.listKihon.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3, Me.ColumnHeader4})
		Me.listKihon.Dock = System.Windows.Forms.DockStyle.Fill
		Me.listKihon.ForeColor = System.Drawing.SystemColors.WindowText
		Me.listKihon.FullRowSelect = True
		Me.listKihon.Location = New System.Drawing.Point(0, 0)
		Me.listKihon.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
		Me.listKihon.Name = "listKihon"
		Me.listKihon.Size = New System.Drawing.Size(259, 212)
		Me.listKihon.TabIndex = 30
		Me.listKihon.Tag = "1"
		Me.listKihon.UseCompatibleStateImageBehavior = False
		Me.listKihon.View = System.Windows.Forms.View.Details
		'
		'ColumnHeader1
		'
		Me.ColumnHeader1.Tag = "0"
		Me.ColumnHeader1.Text = "番号"
		Me.ColumnHeader1.Width = 50
		'
		'ColumnHeader2
		'
		Me.ColumnHeader2.Tag = "1"
		Me.ColumnHeader2.Text = "項目名"
		Me.ColumnHeader2.Width = 250
		'
		'ColumnHeader3
		'
		Me.ColumnHeader3.Tag = "2"
		Me.ColumnHeader3.Text = "桁"
		Me.ColumnHeader3.Width = 0
		'
		'ColumnHeader4
		'
		Me.ColumnHeader4.Tag = "3"
		Me.ColumnHeader4.Text = "形式"
		Me.ColumnHeader4.Width = 0
		'
		'tabList
		'
		Me.tabList.Controls.Add(Me.tabPage1)
		Me.tabList.Controls.Add(Me.tabPage2)
		Me.tabList.Controls.Add(Me.tabPage3)
		Me.tabList.Controls.Add(Me.TabPage4)
		Me.tabList.ItemSize = New System.Drawing.Size(42, 18)
		Me.tabList.Location = New System.Drawing.Point(7, 51)
		Me.tabList.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
		Me.tabList.Multiline = True
		Me.tabList.Name = "tabList"
		Me.tabList.SelectedIndex = 0
		Me.tabList.ShowToolTips = True
		Me.tabList.Size = New System.Drawing.Size(267, 238)
		Me.tabList.SizeMode = System.Windows.Forms.TabSizeMode.FillToRight
		Me.tabList.TabIndex = 11
		'
		'TabPage4
		'
		Me.TabPage4.Controls.Add(Me.listNumber)
		Me.TabPage4.Location = New System.Drawing.Point(4, 40)
		Me.TabPage4.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
		Me.TabPage4.Name = "TabPage4"
		Me.TabPage4.Padding = New System.Windows.Forms.Padding(3, 2, 3, 2)
		Me.TabPage4.Size = New System.Drawing.Size(259, 194)
		Me.TabPage4.TabIndex = 3
		Me.TabPage4.Text = "連番"
		Me.TabPage4.UseVisualStyleBackColor = True
		'
		'listNumber
		'
		Me.listNumber.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(255, Byte), Integer))
		Me.listNumber.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.listNumber.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader5, Me.ColumnHeader6, Me.ColumnHeader7, Me.ColumnHeader8})
		Me.listNumber.Dock = System.Windows.Forms.DockStyle.Fill
		Me.listNumber.ForeColor = System.Drawing.SystemColors.WindowText
		Me.listNumber.FullRowSelect = True
		Me.listNumber.Location = New System.Drawing.Point(3, 2)
		Me.listNumber.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
		Me.listNumber.Name = "listNumber"
		Me.listNumber.Size = New System.Drawing.Size(253, 190)
		Me.listNumber.TabIndex = 1
		Me.listNumber.Tag = "3"
		Me.listNumber.UseCompatibleStateImageBehavior = False
		Me.listNumber.View = System.Windows.Forms.View.Details
		'
		'ColumnHeader5
		'
		Me.ColumnHeader5.Tag = "0"
		Me.ColumnHeader5.Text = "番号"
		Me.ColumnHeader5.Width = 50
		'
		'ColumnHeader6
		'
		Me.ColumnHeader6.Tag = "1"
		Me.ColumnHeader6.Text = "項目名"
		Me.ColumnHeader6.Width = 240
		'
		'ColumnHeader7
		'
		Me.ColumnHeader7.Tag = "2"
		Me.ColumnHeader7.Text = "桁"
		Me.ColumnHeader7.Width = 0
		'
		'ColumnHeader8
		'
		Me.ColumnHeader8.Tag = "3"
		Me.ColumnHeader8.Text = "形式"
		Me.ColumnHeader8.Width = 0
		'
		'dSFieldChange
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.AutoSize = True
		Me.CancelButton = Me.buttonCancel
		Me.ClientSize = New System.Drawing.Size(279, 318)
		Me.Controls.Add(Me.labelHint)
		Me.Controls.Add(Me.tabList)
		Me.Controls.Add(Me.textCurrent)
		Me.Controls.Add(Me.labelCurrent)
		Me.Controls.Add(Me.buttonOK)
		Me.Controls.Add(Me.buttonCancel)
		Me.Font = New System.Drawing.Font("Yu Gothic UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "dSFieldChange"
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "項目変更"
		Me.tabPage3.ResumeLayout(False)
		Me.tabPage2.ResumeLayout(False)
		Me.tabPage1.ResumeLayout(False)
		Me.tabList.ResumeLayout(False)
		Me.TabPage4.ResumeLayout(False)
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
	Friend WithEvents buttonOK As System.Windows.Forms.Button
	Friend WithEvents buttonCancel As System.Windows.Forms.Button
	Public WithEvents textCurrent As System.Windows.Forms.TextBox
	Public WithEvents labelCurrent As System.Windows.Forms.Label
	Public WithEvents labelHint As System.Windows.Forms.Label
	Public WithEvents lstDFld1ColHead0 As System.Windows.Forms.ColumnHeader
	Public WithEvents lstDFld1ColHead1 As System.Windows.Forms.ColumnHeader
	Public WithEvents lstDFld1ColHead2 As System.Windows.Forms.ColumnHeader
	Public WithEvents lstDFld1ColHead3 As System.Windows.Forms.ColumnHeader
	Public WithEvents tabPage3 As System.Windows.Forms.TabPage
	Public WithEvents listDA As System.Windows.Forms.ListView
	Public WithEvents lstDFld2ColHead0 As System.Windows.Forms.ColumnHeader
	Public WithEvents lstDFld2ColHead1 As System.Windows.Forms.ColumnHeader
	Public WithEvents lstDFld2ColHead2 As System.Windows.Forms.ColumnHeader
	Public WithEvents lstDFld2ColHead3 As System.Windows.Forms.ColumnHeader
	Public WithEvents tabPage2 As System.Windows.Forms.TabPage
	Public WithEvents listLine As System.Windows.Forms.ListView
	Public WithEvents lstDFld5ColHead0 As System.Windows.Forms.ColumnHeader
	Public WithEvents lstDFld5ColHead1 As System.Windows.Forms.ColumnHeader
	Public WithEvents lstDFld5ColHead2 As System.Windows.Forms.ColumnHeader
	Public WithEvents lstDFld5ColHead3 As System.Windows.Forms.ColumnHeader
	Public WithEvents tabPage1 As System.Windows.Forms.TabPage
	Public WithEvents tabList As System.Windows.Forms.TabControl
	Public WithEvents listKihon As System.Windows.Forms.ListView
	Public WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
	Public WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
	Public WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
	Public WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
	Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
	Public WithEvents listNumber As System.Windows.Forms.ListView
	Public WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
	Public WithEvents ColumnHeader6 As System.Windows.Forms.ColumnHeader
	Public WithEvents ColumnHeader7 As System.Windows.Forms.ColumnHeader
	Public WithEvents ColumnHeader8 As System.Windows.Forms.ColumnHeader
#End Region 
End Class
