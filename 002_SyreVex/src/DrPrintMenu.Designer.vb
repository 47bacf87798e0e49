Partial Class DrPrintMenu
    Inherits System.Windows.Forms.Form

    'この呼び出しはデザイナで必要です。
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
		Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
		Me.TextFormNo = New System.Windows.Forms.TextBox()
		Me.ButtonPrinter = New System.Windows.Forms.Button()
		Me.ComboPrinter = New System.Windows.Forms.ComboBox()
		Me.GridFormList = New System.Windows.Forms.DataGridView()
		Me.CheckSearch = New System.Windows.Forms.CheckBox()
		Me.CheckPrintCheck = New System.Windows.Forms.CheckBox()
		Me.CheckNext = New System.Windows.Forms.CheckBox()
		Me.ButtonOK = New System.Windows.Forms.Button()
		Me.TextStep = New System.Windows.Forms.TextBox()
		Me.TextStart = New System.Windows.Forms.TextBox()
		Me.TextNinusiNo = New System.Windows.Forms.TextBox()
		Me.CheckHistory = New System.Windows.Forms.CheckBox()
		Me.CheckPageSet = New System.Windows.Forms.CheckBox()
		Me.LabelPrinter = New System.Windows.Forms.Label()
		Me.LabelStep = New System.Windows.Forms.Label()
		Me.LabelStart = New System.Windows.Forms.Label()
		Me.LabelNinusiNo = New System.Windows.Forms.Label()
		Me.LabelPages = New System.Windows.Forms.Label()
		Me.LabelFormNo = New System.Windows.Forms.Label()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.FncMenu = New System.Windows.Forms.MenuStrip()
		Me.PrtPreview = New CS_PRINTPREVIEW()
		Me.PanelPicture = New System.Windows.Forms.Panel()
		Me.PicturePrint = New System.Windows.Forms.PictureBox()
		Me.TextPrinter = New System.Windows.Forms.TextBox()
		Me.TextPages = New System.Windows.Forms.TextBox()
		CType(Me.GridFormList, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.PanelPicture.SuspendLayout()
		CType(Me.PicturePrint, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'TextFormNo
		'
		Me.TextFormNo.AcceptsReturn = True
		Me.TextFormNo.BackColor = System.Drawing.SystemColors.Window
		Me.TextFormNo.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.TextFormNo.ForeColor = System.Drawing.SystemColors.WindowText
		Me.TextFormNo.ImeMode = System.Windows.Forms.ImeMode.Disable
		Me.TextFormNo.Location = New System.Drawing.Point(74, 34)
		Me.TextFormNo.Margin = New System.Windows.Forms.Padding(3, 5, 3, 5)
		Me.TextFormNo.MaxLength = 0
		Me.TextFormNo.Name = "TextFormNo"
		Me.TextFormNo.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.TextFormNo.Size = New System.Drawing.Size(54, 22)
		Me.TextFormNo.TabIndex = 0
		Me.TextFormNo.Tag = "1"
		Me.TextFormNo.Text = "1"
		Me.TextFormNo.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'ButtonPrinter
		'
		Me.ButtonPrinter.AutoSize = True
		Me.ButtonPrinter.BackColor = System.Drawing.SystemColors.Control
		Me.ButtonPrinter.Cursor = System.Windows.Forms.Cursors.Default
		Me.ButtonPrinter.ForeColor = System.Drawing.SystemColors.ControlText
		Me.ButtonPrinter.Location = New System.Drawing.Point(169, 411)
		Me.ButtonPrinter.Margin = New System.Windows.Forms.Padding(3, 5, 3, 5)
		Me.ButtonPrinter.Name = "ButtonPrinter"
		Me.ButtonPrinter.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ButtonPrinter.Size = New System.Drawing.Size(101, 23)
		Me.ButtonPrinter.TabIndex = 13
		Me.ButtonPrinter.TabStop = False
		Me.ButtonPrinter.Text = "プリンタ設定"
		Me.ButtonPrinter.UseVisualStyleBackColor = False
		'
		'ComboPrinter
		'
		Me.ComboPrinter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.ComboPrinter.FormattingEnabled = True
		Me.ComboPrinter.ImeMode = System.Windows.Forms.ImeMode.Off
		Me.ComboPrinter.Location = New System.Drawing.Point(81, 413)
		Me.ComboPrinter.Margin = New System.Windows.Forms.Padding(2)
		Me.ComboPrinter.Name = "ComboPrinter"
		Me.ComboPrinter.Size = New System.Drawing.Size(38, 21)
		Me.ComboPrinter.TabIndex = 6
		'
		'GridFormList
		'
		Me.GridFormList.AllowUserToAddRows = False
		Me.GridFormList.AllowUserToDeleteRows = False
		Me.GridFormList.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.DisplayedCells
		Me.GridFormList.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
		Me.GridFormList.Location = New System.Drawing.Point(8, 62)
		Me.GridFormList.Margin = New System.Windows.Forms.Padding(3, 5, 3, 5)
		Me.GridFormList.MultiSelect = False
		Me.GridFormList.Name = "GridFormList"
		Me.GridFormList.ReadOnly = True
		DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
		DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
		DataGridViewCellStyle1.Font = New System.Drawing.Font("Yu Gothic UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
		DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Control
		DataGridViewCellStyle1.SelectionForeColor = System.Drawing.Color.Black
		DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
		Me.GridFormList.RowHeadersDefaultCellStyle = DataGridViewCellStyle1
		Me.GridFormList.RowHeadersWidth = 10
		DataGridViewCellStyle2.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		DataGridViewCellStyle2.SelectionForeColor = System.Drawing.Color.Black
		Me.GridFormList.RowsDefaultCellStyle = DataGridViewCellStyle2
		Me.GridFormList.RowTemplate.Height = 21
		Me.GridFormList.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
		Me.GridFormList.Size = New System.Drawing.Size(269, 232)
		Me.GridFormList.TabIndex = 1
		'
		'CheckSearch
		'
		Me.CheckSearch.AutoSize = True
		Me.CheckSearch.BackColor = System.Drawing.SystemColors.Control
		Me.CheckSearch.Cursor = System.Windows.Forms.Cursors.Default
		Me.CheckSearch.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CheckSearch.Location = New System.Drawing.Point(146, 384)
		Me.CheckSearch.Margin = New System.Windows.Forms.Padding(3, 5, 3, 5)
		Me.CheckSearch.Name = "CheckSearch"
		Me.CheckSearch.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CheckSearch.Size = New System.Drawing.Size(81, 17)
		Me.CheckSearch.TabIndex = 11
		Me.CheckSearch.TabStop = False
		Me.CheckSearch.Tag = "4"
		Me.CheckSearch.Text = "印刷後検索"
		Me.CheckSearch.UseVisualStyleBackColor = False
		'
		'CheckPrintCheck
		'
		Me.CheckPrintCheck.AutoSize = True
		Me.CheckPrintCheck.BackColor = System.Drawing.SystemColors.Control
		Me.CheckPrintCheck.Cursor = System.Windows.Forms.Cursors.Default
		Me.CheckPrintCheck.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CheckPrintCheck.Location = New System.Drawing.Point(146, 366)
		Me.CheckPrintCheck.Margin = New System.Windows.Forms.Padding(3, 5, 3, 5)
		Me.CheckPrintCheck.Name = "CheckPrintCheck"
		Me.CheckPrintCheck.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CheckPrintCheck.Size = New System.Drawing.Size(81, 17)
		Me.CheckPrintCheck.TabIndex = 10
		Me.CheckPrintCheck.TabStop = False
		Me.CheckPrintCheck.Tag = "3"
		Me.CheckPrintCheck.Text = "印刷済更新"
		Me.CheckPrintCheck.UseVisualStyleBackColor = False
		'
		'CheckNext
		'
		Me.CheckNext.AutoSize = True
		Me.CheckNext.BackColor = System.Drawing.SystemColors.Control
		Me.CheckNext.Cursor = System.Windows.Forms.Cursors.Default
		Me.CheckNext.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CheckNext.Location = New System.Drawing.Point(146, 348)
		Me.CheckNext.Margin = New System.Windows.Forms.Padding(3, 5, 3, 5)
		Me.CheckNext.Name = "CheckNext"
		Me.CheckNext.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CheckNext.Size = New System.Drawing.Size(71, 17)
		Me.CheckNext.TabIndex = 9
		Me.CheckNext.TabStop = False
		Me.CheckNext.Tag = "2"
		Me.CheckNext.Text = "Next印刷"
		Me.CheckNext.UseVisualStyleBackColor = False
		'
		'ButtonOK
		'
		Me.ButtonOK.AutoSize = True
		Me.ButtonOK.BackColor = System.Drawing.SystemColors.Control
		Me.ButtonOK.Cursor = System.Windows.Forms.Cursors.Default
		Me.ButtonOK.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.ButtonOK.ForeColor = System.Drawing.SystemColors.ControlText
		Me.ButtonOK.Location = New System.Drawing.Point(206, 33)
		Me.ButtonOK.Margin = New System.Windows.Forms.Padding(3, 5, 3, 5)
		Me.ButtonOK.Name = "ButtonOK"
		Me.ButtonOK.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ButtonOK.Size = New System.Drawing.Size(72, 27)
		Me.ButtonOK.TabIndex = 12
		Me.ButtonOK.Text = "F5:実行"
		Me.ButtonOK.UseVisualStyleBackColor = False
		'
		'TextStep
		'
		Me.TextStep.AcceptsReturn = True
		Me.TextStep.BackColor = System.Drawing.SystemColors.Window
		Me.TextStep.Cursor = System.Windows.Forms.Cursors.Default
		Me.TextStep.ForeColor = System.Drawing.SystemColors.WindowText
		Me.TextStep.ImeMode = System.Windows.Forms.ImeMode.Off
		Me.TextStep.Location = New System.Drawing.Point(72, 380)
		Me.TextStep.Margin = New System.Windows.Forms.Padding(3, 5, 3, 5)
		Me.TextStep.MaxLength = 0
		Me.TextStep.Name = "TextStep"
		Me.TextStep.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.TextStep.Size = New System.Drawing.Size(56, 22)
		Me.TextStep.TabIndex = 5
		Me.TextStep.Tag = "4"
		Me.TextStep.Text = "1"
		Me.TextStep.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'TextStart
		'
		Me.TextStart.AcceptsReturn = True
		Me.TextStart.BackColor = System.Drawing.SystemColors.Window
		Me.TextStart.Cursor = System.Windows.Forms.Cursors.Default
		Me.TextStart.ForeColor = System.Drawing.SystemColors.WindowText
		Me.TextStart.ImeMode = System.Windows.Forms.ImeMode.Off
		Me.TextStart.Location = New System.Drawing.Point(72, 356)
		Me.TextStart.Margin = New System.Windows.Forms.Padding(3, 5, 3, 5)
		Me.TextStart.MaxLength = 0
		Me.TextStart.Name = "TextStart"
		Me.TextStart.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.TextStart.Size = New System.Drawing.Size(56, 22)
		Me.TextStart.TabIndex = 4
		Me.TextStart.Tag = "3"
		Me.TextStart.Text = "1"
		Me.TextStart.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'TextNinusiNo
		'
		Me.TextNinusiNo.AcceptsReturn = True
		Me.TextNinusiNo.BackColor = System.Drawing.SystemColors.Window
		Me.TextNinusiNo.Cursor = System.Windows.Forms.Cursors.Default
		Me.TextNinusiNo.ForeColor = System.Drawing.SystemColors.WindowText
		Me.TextNinusiNo.ImeMode = System.Windows.Forms.ImeMode.Off
		Me.TextNinusiNo.Location = New System.Drawing.Point(72, 332)
		Me.TextNinusiNo.Margin = New System.Windows.Forms.Padding(3, 5, 3, 5)
		Me.TextNinusiNo.MaxLength = 0
		Me.TextNinusiNo.Name = "TextNinusiNo"
		Me.TextNinusiNo.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.TextNinusiNo.Size = New System.Drawing.Size(56, 22)
		Me.TextNinusiNo.TabIndex = 3
		Me.TextNinusiNo.Tag = "2"
		Me.TextNinusiNo.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'CheckHistory
		'
		Me.CheckHistory.AutoSize = True
		Me.CheckHistory.BackColor = System.Drawing.SystemColors.Control
		Me.CheckHistory.Cursor = System.Windows.Forms.Cursors.Default
		Me.CheckHistory.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CheckHistory.Location = New System.Drawing.Point(146, 330)
		Me.CheckHistory.Margin = New System.Windows.Forms.Padding(3, 5, 3, 5)
		Me.CheckHistory.Name = "CheckHistory"
		Me.CheckHistory.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CheckHistory.Size = New System.Drawing.Size(70, 17)
		Me.CheckHistory.TabIndex = 8
		Me.CheckHistory.TabStop = False
		Me.CheckHistory.Text = "履歴登録"
		Me.CheckHistory.UseVisualStyleBackColor = False
		'
		'CheckPageSet
		'
		Me.CheckPageSet.AutoSize = True
		Me.CheckPageSet.BackColor = System.Drawing.SystemColors.Control
		Me.CheckPageSet.Cursor = System.Windows.Forms.Cursors.Default
		Me.CheckPageSet.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CheckPageSet.Location = New System.Drawing.Point(146, 312)
		Me.CheckPageSet.Margin = New System.Windows.Forms.Padding(3, 5, 3, 5)
		Me.CheckPageSet.Name = "CheckPageSet"
		Me.CheckPageSet.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CheckPageSet.Size = New System.Drawing.Size(91, 17)
		Me.CheckPageSet.TabIndex = 7
		Me.CheckPageSet.TabStop = False
		Me.CheckPageSet.Tag = "0"
		Me.CheckPageSet.Text = "枚数指定済み"
		Me.CheckPageSet.UseVisualStyleBackColor = False
		'
		'LabelPrinter
		'
		Me.LabelPrinter.AutoSize = True
		Me.LabelPrinter.BackColor = System.Drawing.SystemColors.Control
		Me.LabelPrinter.Cursor = System.Windows.Forms.Cursors.Default
		Me.LabelPrinter.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LabelPrinter.Location = New System.Drawing.Point(15, 418)
		Me.LabelPrinter.Name = "LabelPrinter"
		Me.LabelPrinter.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LabelPrinter.Size = New System.Drawing.Size(61, 13)
		Me.LabelPrinter.TabIndex = 41
		Me.LabelPrinter.Tag = "5"
		Me.LabelPrinter.Text = "プリンタ選択"
		'
		'LabelStep
		'
		Me.LabelStep.AutoSize = True
		Me.LabelStep.BackColor = System.Drawing.SystemColors.Control
		Me.LabelStep.Cursor = System.Windows.Forms.Cursors.Default
		Me.LabelStep.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LabelStep.Location = New System.Drawing.Point(10, 383)
		Me.LabelStep.Name = "LabelStep"
		Me.LabelStep.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LabelStep.Size = New System.Drawing.Size(51, 13)
		Me.LabelStep.TabIndex = 37
		Me.LabelStep.Tag = "4"
		Me.LabelStep.Text = "連番ＵＰ"
		'
		'LabelStart
		'
		Me.LabelStart.AutoSize = True
		Me.LabelStart.BackColor = System.Drawing.SystemColors.Control
		Me.LabelStart.Cursor = System.Windows.Forms.Cursors.Default
		Me.LabelStart.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LabelStart.Location = New System.Drawing.Point(9, 359)
		Me.LabelStart.Name = "LabelStart"
		Me.LabelStart.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LabelStart.Size = New System.Drawing.Size(51, 13)
		Me.LabelStart.TabIndex = 36
		Me.LabelStart.Tag = "3"
		Me.LabelStart.Text = "連番開始"
		'
		'LabelNinusiNo
		'
		Me.LabelNinusiNo.AutoSize = True
		Me.LabelNinusiNo.BackColor = System.Drawing.SystemColors.Control
		Me.LabelNinusiNo.Cursor = System.Windows.Forms.Cursors.Default
		Me.LabelNinusiNo.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LabelNinusiNo.Location = New System.Drawing.Point(9, 335)
		Me.LabelNinusiNo.Name = "LabelNinusiNo"
		Me.LabelNinusiNo.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LabelNinusiNo.Size = New System.Drawing.Size(51, 13)
		Me.LabelNinusiNo.TabIndex = 35
		Me.LabelNinusiNo.Tag = "2"
		Me.LabelNinusiNo.Text = "荷主番号"
		'
		'LabelPages
		'
		Me.LabelPages.AutoSize = True
		Me.LabelPages.BackColor = System.Drawing.SystemColors.Control
		Me.LabelPages.Cursor = System.Windows.Forms.Cursors.Default
		Me.LabelPages.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LabelPages.Location = New System.Drawing.Point(10, 311)
		Me.LabelPages.Name = "LabelPages"
		Me.LabelPages.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LabelPages.Size = New System.Drawing.Size(51, 13)
		Me.LabelPages.TabIndex = 34
		Me.LabelPages.Tag = "1"
		Me.LabelPages.Text = "印刷枚数"
		'
		'LabelFormNo
		'
		Me.LabelFormNo.AutoSize = True
		Me.LabelFormNo.BackColor = System.Drawing.SystemColors.Control
		Me.LabelFormNo.Cursor = System.Windows.Forms.Cursors.Default
		Me.LabelFormNo.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LabelFormNo.Location = New System.Drawing.Point(9, 36)
		Me.LabelFormNo.Name = "LabelFormNo"
		Me.LabelFormNo.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LabelFormNo.Size = New System.Drawing.Size(43, 13)
		Me.LabelFormNo.TabIndex = 33
		Me.LabelFormNo.Tag = "0"
		Me.LabelFormNo.Text = "書式No"
		'
		'FncMenu
		'
		Me.FncMenu.Location = New System.Drawing.Point(0, 0)
		Me.FncMenu.Name = "FncMenu"
		Me.FncMenu.ShowItemToolTips = True
		Me.FncMenu.Size = New System.Drawing.Size(694, 24)
		Me.FncMenu.TabIndex = 49
		Me.FncMenu.Text = "　　"
		'
		'PrtPreview
		'
		Me.PrtPreview.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
		Me.PrtPreview.Location = New System.Drawing.Point(283, 36)
		Me.PrtPreview.Margin = New System.Windows.Forms.Padding(2)
		Me.PrtPreview.Name = "PrtPreview"
		Me.PrtPreview.Size = New System.Drawing.Size(409, 421)
		Me.PrtPreview.TabIndex = 48
		'
		'PanelPicture
		'
		Me.PanelPicture.AutoScroll = True
		Me.PanelPicture.BackColor = System.Drawing.SystemColors.ControlDark
		Me.PanelPicture.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.PanelPicture.Controls.Add(Me.PicturePrint)
		Me.PanelPicture.Location = New System.Drawing.Point(283, 36)
		Me.PanelPicture.Name = "PanelPicture"
		Me.PanelPicture.Size = New System.Drawing.Size(411, 421)
		Me.PanelPicture.TabIndex = 14
		'
		'PicturePrint
		'
		Me.PicturePrint.BackColor = System.Drawing.Color.White
		Me.PicturePrint.Location = New System.Drawing.Point(0, 0)
		Me.PicturePrint.Name = "PicturePrint"
		Me.PicturePrint.Size = New System.Drawing.Size(414, 450)
		Me.PicturePrint.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
		Me.PicturePrint.TabIndex = 0
		Me.PicturePrint.TabStop = False
		'
		'TextPrinter
		'
		Me.TextPrinter.AcceptsReturn = True
		Me.TextPrinter.BackColor = System.Drawing.SystemColors.Window
		Me.TextPrinter.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.TextPrinter.Cursor = System.Windows.Forms.Cursors.Default
		Me.TextPrinter.ForeColor = System.Drawing.SystemColors.WindowText
		Me.TextPrinter.ImeMode = System.Windows.Forms.ImeMode.Off
		Me.TextPrinter.Location = New System.Drawing.Point(18, 436)
		Me.TextPrinter.Margin = New System.Windows.Forms.Padding(3, 5, 3, 5)
		Me.TextPrinter.MaxLength = 0
		Me.TextPrinter.Name = "TextPrinter"
		Me.TextPrinter.ReadOnly = True
		Me.TextPrinter.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.TextPrinter.Size = New System.Drawing.Size(252, 22)
		Me.TextPrinter.TabIndex = 50
		Me.TextPrinter.TabStop = False
		Me.TextPrinter.Tag = "1"
		Me.TextPrinter.WordWrap = False
		'
		'TextPages
		'
		Me.TextPages.ImeMode = System.Windows.Forms.ImeMode.NoControl
		Me.TextPages.Location = New System.Drawing.Point(72, 308)
		Me.TextPages.Name = "TextPages"
		Me.TextPages.Size = New System.Drawing.Size(56, 22)
		Me.TextPages.TabIndex = 2
		Me.TextPages.Text = "1"
		Me.TextPages.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'DrPrintMenu
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.AutoSize = True
		Me.ClientSize = New System.Drawing.Size(694, 465)
		Me.Controls.Add(Me.TextPages)
		Me.Controls.Add(Me.TextPrinter)
		Me.Controls.Add(Me.PanelPicture)
		Me.Controls.Add(Me.PrtPreview)
		Me.Controls.Add(Me.TextFormNo)
		Me.Controls.Add(Me.ButtonPrinter)
		Me.Controls.Add(Me.ComboPrinter)
		Me.Controls.Add(Me.GridFormList)
		Me.Controls.Add(Me.CheckSearch)
		Me.Controls.Add(Me.CheckPrintCheck)
		Me.Controls.Add(Me.CheckNext)
		Me.Controls.Add(Me.ButtonOK)
		Me.Controls.Add(Me.TextStep)
		Me.Controls.Add(Me.TextStart)
		Me.Controls.Add(Me.TextNinusiNo)
		Me.Controls.Add(Me.CheckHistory)
		Me.Controls.Add(Me.CheckPageSet)
		Me.Controls.Add(Me.LabelPrinter)
		Me.Controls.Add(Me.LabelStep)
		Me.Controls.Add(Me.LabelStart)
		Me.Controls.Add(Me.LabelNinusiNo)
		Me.Controls.Add(Me.LabelPages)
		Me.Controls.Add(Me.LabelFormNo)
		Me.Controls.Add(Me.FncMenu)
		Me.DoubleBuffered = True
		Me.Font = New System.Drawing.Font("Yu Gothic UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.KeyPreview = True
		Me.Margin = New System.Windows.Forms.Padding(3, 5, 3, 5)
		Me.MinimizeBox = False
		Me.Name = "DrPrintMenu"
		Me.ShowIcon = False
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
		Me.Text = "DrPrintMenu"
		Me.TopMost = True
		CType(Me.GridFormList, System.ComponentModel.ISupportInitialize).EndInit()
		Me.PanelPicture.ResumeLayout(False)
		Me.PanelPicture.PerformLayout()
		CType(Me.PicturePrint, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
	Public WithEvents TextFormNo As System.Windows.Forms.TextBox
	Public WithEvents ButtonPrinter As System.Windows.Forms.Button
	Friend WithEvents ComboPrinter As System.Windows.Forms.ComboBox
	Friend WithEvents GridFormList As System.Windows.Forms.DataGridView
	Public WithEvents CheckSearch As System.Windows.Forms.CheckBox
	Public WithEvents CheckPrintCheck As System.Windows.Forms.CheckBox
	Public WithEvents CheckNext As System.Windows.Forms.CheckBox
	Public WithEvents ButtonOK As System.Windows.Forms.Button
	Public WithEvents TextStep As System.Windows.Forms.TextBox
	Public WithEvents TextStart As System.Windows.Forms.TextBox
	Public WithEvents TextNinusiNo As System.Windows.Forms.TextBox
	Public WithEvents CheckHistory As System.Windows.Forms.CheckBox
	Public WithEvents CheckPageSet As System.Windows.Forms.CheckBox

End Class
