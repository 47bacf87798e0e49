Partial Class DrPrintMenuSimp
    Inherits System.Windows.Forms.Form

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Me.textFormNo = New System.Windows.Forms.TextBox()
		Me.buttonPrinter = New System.Windows.Forms.Button()
		Me.comboPrinter = New System.Windows.Forms.ComboBox()
		Me.checkSearch = New System.Windows.Forms.CheckBox()
		Me.checkPrintCheck = New System.Windows.Forms.CheckBox()
		Me.checkNext = New System.Windows.Forms.CheckBox()
		Me.buttonOK = New System.Windows.Forms.Button()
		Me.textStep = New System.Windows.Forms.TextBox()
		Me.textStart = New System.Windows.Forms.TextBox()
		Me.textNinusiNo = New System.Windows.Forms.TextBox()
		Me.checkHistory = New System.Windows.Forms.CheckBox()
		Me.checkPageSet = New System.Windows.Forms.CheckBox()
		Me.textPages = New System.Windows.Forms.TextBox()
		Me.labelPrinter = New System.Windows.Forms.Label()
		Me.labelStep = New System.Windows.Forms.Label()
		Me.labelStart = New System.Windows.Forms.Label()
		Me.labelNinusiNo = New System.Windows.Forms.Label()
		Me.labelPages = New System.Windows.Forms.Label()
		Me.labelFormNo = New System.Windows.Forms.Label()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.fncMenu = New System.Windows.Forms.MenuStrip()
		Me.prtPreview = New CS_PRINTPREVIEW()
		Me.panelPicture = New System.Windows.Forms.Panel()
		Me.picturePrint = New System.Windows.Forms.PictureBox()
		Me.textPrinter = New System.Windows.Forms.TextBox()
		Me.textFormName = New System.Windows.Forms.TextBox()
		Me.labelFormName = New System.Windows.Forms.Label()
		Me.gridFormList = New System.Windows.Forms.DataGridView()
		Me.labelLayout = New System.Windows.Forms.Label()
		Me.panelPicture.SuspendLayout()
		CType(Me.picturePrint, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.gridFormList, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'textFormNo
		'
		Me.textFormNo.AcceptsReturn = True
		Me.textFormNo.BackColor = System.Drawing.SystemColors.Window
		Me.textFormNo.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.textFormNo.Enabled = False
		Me.textFormNo.ForeColor = System.Drawing.SystemColors.WindowText
		Me.textFormNo.ImeMode = System.Windows.Forms.ImeMode.Disable
		Me.textFormNo.Location = New System.Drawing.Point(74, 34)
		Me.textFormNo.Margin = New System.Windows.Forms.Padding(3, 5, 3, 5)
		Me.textFormNo.MaxLength = 0
		Me.textFormNo.Name = "textFormNo"
		Me.textFormNo.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.textFormNo.Size = New System.Drawing.Size(54, 22)
		Me.textFormNo.TabIndex = 0
		Me.textFormNo.Tag = "1"
		Me.textFormNo.Text = "1"
		Me.textFormNo.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'buttonPrinter
		'
		Me.buttonPrinter.AutoSize = True
		Me.buttonPrinter.BackColor = System.Drawing.SystemColors.Control
		Me.buttonPrinter.Cursor = System.Windows.Forms.Cursors.Default
		Me.buttonPrinter.ForeColor = System.Drawing.SystemColors.ControlText
		Me.buttonPrinter.Location = New System.Drawing.Point(169, 191)
		Me.buttonPrinter.Margin = New System.Windows.Forms.Padding(3, 5, 3, 5)
		Me.buttonPrinter.Name = "buttonPrinter"
		Me.buttonPrinter.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.buttonPrinter.Size = New System.Drawing.Size(101, 23)
		Me.buttonPrinter.TabIndex = 13
		Me.buttonPrinter.TabStop = False
		Me.buttonPrinter.Text = "プリンタ設定"
		Me.buttonPrinter.UseVisualStyleBackColor = False
		'
		'comboPrinter
		'
		Me.comboPrinter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.comboPrinter.FormattingEnabled = True
		Me.comboPrinter.ImeMode = System.Windows.Forms.ImeMode.Off
		Me.comboPrinter.Location = New System.Drawing.Point(81, 193)
		Me.comboPrinter.Margin = New System.Windows.Forms.Padding(2)
		Me.comboPrinter.Name = "comboPrinter"
		Me.comboPrinter.Size = New System.Drawing.Size(38, 21)
		Me.comboPrinter.TabIndex = 6
		'
		'checkSearch
		'
		Me.checkSearch.AutoSize = True
		Me.checkSearch.BackColor = System.Drawing.SystemColors.Control
		Me.checkSearch.Cursor = System.Windows.Forms.Cursors.Default
		Me.checkSearch.ForeColor = System.Drawing.SystemColors.ControlText
		Me.checkSearch.Location = New System.Drawing.Point(148, 167)
		Me.checkSearch.Margin = New System.Windows.Forms.Padding(3, 5, 3, 5)
		Me.checkSearch.Name = "checkSearch"
		Me.checkSearch.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.checkSearch.Size = New System.Drawing.Size(81, 17)
		Me.checkSearch.TabIndex = 11
		Me.checkSearch.TabStop = False
		Me.checkSearch.Tag = "4"
		Me.checkSearch.Text = "印刷後検索"
		Me.checkSearch.UseVisualStyleBackColor = False
		'
		'checkPrintCheck
		'
		Me.checkPrintCheck.AutoSize = True
		Me.checkPrintCheck.BackColor = System.Drawing.SystemColors.Control
		Me.checkPrintCheck.Cursor = System.Windows.Forms.Cursors.Default
		Me.checkPrintCheck.ForeColor = System.Drawing.SystemColors.ControlText
		Me.checkPrintCheck.Location = New System.Drawing.Point(148, 149)
		Me.checkPrintCheck.Margin = New System.Windows.Forms.Padding(3, 5, 3, 5)
		Me.checkPrintCheck.Name = "checkPrintCheck"
		Me.checkPrintCheck.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.checkPrintCheck.Size = New System.Drawing.Size(81, 17)
		Me.checkPrintCheck.TabIndex = 10
		Me.checkPrintCheck.TabStop = False
		Me.checkPrintCheck.Tag = "3"
		Me.checkPrintCheck.Text = "印刷済更新"
		Me.checkPrintCheck.UseVisualStyleBackColor = False
		'
		'checkNext
		'
		Me.checkNext.AutoSize = True
		Me.checkNext.BackColor = System.Drawing.SystemColors.Control
		Me.checkNext.Cursor = System.Windows.Forms.Cursors.Default
		Me.checkNext.ForeColor = System.Drawing.SystemColors.ControlText
		Me.checkNext.Location = New System.Drawing.Point(148, 131)
		Me.checkNext.Margin = New System.Windows.Forms.Padding(3, 5, 3, 5)
		Me.checkNext.Name = "checkNext"
		Me.checkNext.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.checkNext.Size = New System.Drawing.Size(71, 17)
		Me.checkNext.TabIndex = 9
		Me.checkNext.TabStop = False
		Me.checkNext.Tag = "2"
		Me.checkNext.Text = "Next印刷"
		Me.checkNext.UseVisualStyleBackColor = False
		'
		'buttonOK
		'
		Me.buttonOK.AutoSize = True
		Me.buttonOK.BackColor = System.Drawing.SystemColors.Control
		Me.buttonOK.Cursor = System.Windows.Forms.Cursors.Default
		Me.buttonOK.ForeColor = System.Drawing.SystemColors.ControlText
		Me.buttonOK.Location = New System.Drawing.Point(199, 30)
		Me.buttonOK.Margin = New System.Windows.Forms.Padding(3, 5, 3, 5)
		Me.buttonOK.Name = "buttonOK"
		Me.buttonOK.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.buttonOK.Size = New System.Drawing.Size(72, 27)
		Me.buttonOK.TabIndex = 12
		Me.buttonOK.Text = "F5:実行"
		Me.buttonOK.UseVisualStyleBackColor = False
		'
		'textStep
		'
		Me.textStep.AcceptsReturn = True
		Me.textStep.BackColor = System.Drawing.SystemColors.Window
		Me.textStep.Cursor = System.Windows.Forms.Cursors.Default
		Me.textStep.ForeColor = System.Drawing.SystemColors.WindowText
		Me.textStep.ImeMode = System.Windows.Forms.ImeMode.Off
		Me.textStep.Location = New System.Drawing.Point(74, 163)
		Me.textStep.Margin = New System.Windows.Forms.Padding(3, 5, 3, 5)
		Me.textStep.MaxLength = 0
		Me.textStep.Name = "textStep"
		Me.textStep.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.textStep.Size = New System.Drawing.Size(56, 22)
		Me.textStep.TabIndex = 5
		Me.textStep.Tag = "4"
		Me.textStep.Text = "1"
		Me.textStep.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'textStart
		'
		Me.textStart.AcceptsReturn = True
		Me.textStart.BackColor = System.Drawing.SystemColors.Window
		Me.textStart.Cursor = System.Windows.Forms.Cursors.Default
		Me.textStart.ForeColor = System.Drawing.SystemColors.WindowText
		Me.textStart.ImeMode = System.Windows.Forms.ImeMode.Off
		Me.textStart.Location = New System.Drawing.Point(74, 139)
		Me.textStart.Margin = New System.Windows.Forms.Padding(3, 5, 3, 5)
		Me.textStart.MaxLength = 0
		Me.textStart.Name = "textStart"
		Me.textStart.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.textStart.Size = New System.Drawing.Size(56, 22)
		Me.textStart.TabIndex = 4
		Me.textStart.Tag = "3"
		Me.textStart.Text = "1"
		Me.textStart.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'textNinusiNo
		'
		Me.textNinusiNo.AcceptsReturn = True
		Me.textNinusiNo.BackColor = System.Drawing.SystemColors.Window
		Me.textNinusiNo.Cursor = System.Windows.Forms.Cursors.Default
		Me.textNinusiNo.ForeColor = System.Drawing.SystemColors.WindowText
		Me.textNinusiNo.ImeMode = System.Windows.Forms.ImeMode.Off
		Me.textNinusiNo.Location = New System.Drawing.Point(74, 115)
		Me.textNinusiNo.Margin = New System.Windows.Forms.Padding(3, 5, 3, 5)
		Me.textNinusiNo.MaxLength = 0
		Me.textNinusiNo.Name = "textNinusiNo"
		Me.textNinusiNo.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.textNinusiNo.Size = New System.Drawing.Size(56, 22)
		Me.textNinusiNo.TabIndex = 3
		Me.textNinusiNo.Tag = "2"
		Me.textNinusiNo.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'checkHistory
		'
		Me.checkHistory.AutoSize = True
		Me.checkHistory.BackColor = System.Drawing.SystemColors.Control
		Me.checkHistory.Cursor = System.Windows.Forms.Cursors.Default
		Me.checkHistory.ForeColor = System.Drawing.SystemColors.ControlText
		Me.checkHistory.Location = New System.Drawing.Point(148, 113)
		Me.checkHistory.Margin = New System.Windows.Forms.Padding(3, 5, 3, 5)
		Me.checkHistory.Name = "checkHistory"
		Me.checkHistory.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.checkHistory.Size = New System.Drawing.Size(70, 17)
		Me.checkHistory.TabIndex = 8
		Me.checkHistory.TabStop = False
		Me.checkHistory.Text = "履歴登録"
		Me.checkHistory.UseVisualStyleBackColor = False
		'
		'checkPageSet
		'
		Me.checkPageSet.AutoSize = True
		Me.checkPageSet.BackColor = System.Drawing.SystemColors.Control
		Me.checkPageSet.Cursor = System.Windows.Forms.Cursors.Default
		Me.checkPageSet.ForeColor = System.Drawing.SystemColors.ControlText
		Me.checkPageSet.Location = New System.Drawing.Point(148, 95)
		Me.checkPageSet.Margin = New System.Windows.Forms.Padding(3, 5, 3, 5)
		Me.checkPageSet.Name = "checkPageSet"
		Me.checkPageSet.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.checkPageSet.Size = New System.Drawing.Size(91, 17)
		Me.checkPageSet.TabIndex = 7
		Me.checkPageSet.TabStop = False
		Me.checkPageSet.Tag = "0"
		Me.checkPageSet.Text = "枚数指定済み"
		Me.checkPageSet.UseVisualStyleBackColor = False
		'
		'textPages
		'
		Me.textPages.AcceptsReturn = True
		Me.textPages.BackColor = System.Drawing.SystemColors.Window
		Me.textPages.Cursor = System.Windows.Forms.Cursors.Default
		Me.textPages.ForeColor = System.Drawing.SystemColors.WindowText
		Me.textPages.ImeMode = System.Windows.Forms.ImeMode.Off
		Me.textPages.Location = New System.Drawing.Point(74, 91)
		Me.textPages.Margin = New System.Windows.Forms.Padding(3, 5, 3, 5)
		Me.textPages.MaxLength = 0
		Me.textPages.Name = "textPages"
		Me.textPages.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.textPages.Size = New System.Drawing.Size(56, 22)
		Me.textPages.TabIndex = 2
		Me.textPages.Tag = "1"
		Me.textPages.Text = "1"
		Me.textPages.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'labelPrinter
		'
		Me.labelPrinter.AutoSize = True
		Me.labelPrinter.BackColor = System.Drawing.SystemColors.Control
		Me.labelPrinter.Cursor = System.Windows.Forms.Cursors.Default
		Me.labelPrinter.ForeColor = System.Drawing.SystemColors.ControlText
		Me.labelPrinter.Location = New System.Drawing.Point(15, 198)
		Me.labelPrinter.Name = "labelPrinter"
		Me.labelPrinter.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.labelPrinter.Size = New System.Drawing.Size(61, 13)
		Me.labelPrinter.TabIndex = 41
		Me.labelPrinter.Tag = "5"
		Me.labelPrinter.Text = "プリンタ選択"
		'
		'labelStep
		'
		Me.labelStep.AutoSize = True
		Me.labelStep.BackColor = System.Drawing.SystemColors.Control
		Me.labelStep.Cursor = System.Windows.Forms.Cursors.Default
		Me.labelStep.ForeColor = System.Drawing.SystemColors.ControlText
		Me.labelStep.Location = New System.Drawing.Point(12, 166)
		Me.labelStep.Name = "labelStep"
		Me.labelStep.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.labelStep.Size = New System.Drawing.Size(51, 13)
		Me.labelStep.TabIndex = 37
		Me.labelStep.Tag = "4"
		Me.labelStep.Text = "連番ＵＰ"
		'
		'labelStart
		'
		Me.labelStart.AutoSize = True
		Me.labelStart.BackColor = System.Drawing.SystemColors.Control
		Me.labelStart.Cursor = System.Windows.Forms.Cursors.Default
		Me.labelStart.ForeColor = System.Drawing.SystemColors.ControlText
		Me.labelStart.Location = New System.Drawing.Point(11, 142)
		Me.labelStart.Name = "labelStart"
		Me.labelStart.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.labelStart.Size = New System.Drawing.Size(51, 13)
		Me.labelStart.TabIndex = 36
		Me.labelStart.Tag = "3"
		Me.labelStart.Text = "連番開始"
		'
		'labelNinusiNo
		'
		Me.labelNinusiNo.AutoSize = True
		Me.labelNinusiNo.BackColor = System.Drawing.SystemColors.Control
		Me.labelNinusiNo.Cursor = System.Windows.Forms.Cursors.Default
		Me.labelNinusiNo.ForeColor = System.Drawing.SystemColors.ControlText
		Me.labelNinusiNo.Location = New System.Drawing.Point(11, 118)
		Me.labelNinusiNo.Name = "labelNinusiNo"
		Me.labelNinusiNo.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.labelNinusiNo.Size = New System.Drawing.Size(51, 13)
		Me.labelNinusiNo.TabIndex = 35
		Me.labelNinusiNo.Tag = "2"
		Me.labelNinusiNo.Text = "荷主番号"
		'
		'labelPages
		'
		Me.labelPages.AutoSize = True
		Me.labelPages.BackColor = System.Drawing.SystemColors.Control
		Me.labelPages.Cursor = System.Windows.Forms.Cursors.Default
		Me.labelPages.ForeColor = System.Drawing.SystemColors.ControlText
		Me.labelPages.Location = New System.Drawing.Point(12, 94)
		Me.labelPages.Name = "labelPages"
		Me.labelPages.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.labelPages.Size = New System.Drawing.Size(51, 13)
		Me.labelPages.TabIndex = 34
		Me.labelPages.Tag = "1"
		Me.labelPages.Text = "印刷枚数"
		'
		'labelFormNo
		'
		Me.labelFormNo.AutoSize = True
		Me.labelFormNo.BackColor = System.Drawing.SystemColors.Control
		Me.labelFormNo.Cursor = System.Windows.Forms.Cursors.Default
		Me.labelFormNo.ForeColor = System.Drawing.SystemColors.ControlText
		Me.labelFormNo.Location = New System.Drawing.Point(9, 36)
		Me.labelFormNo.Name = "labelFormNo"
		Me.labelFormNo.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.labelFormNo.Size = New System.Drawing.Size(43, 13)
		Me.labelFormNo.TabIndex = 33
		Me.labelFormNo.Tag = "0"
		Me.labelFormNo.Text = "書式No"
		'
		'fncMenu
		'
		Me.fncMenu.Location = New System.Drawing.Point(0, 0)
		Me.fncMenu.Name = "fncMenu"
		Me.fncMenu.ShowItemToolTips = True
		Me.fncMenu.Size = New System.Drawing.Size(694, 24)
		Me.fncMenu.TabIndex = 49
		Me.fncMenu.Text = "　　"
		'
		'prtPreview
		'
		Me.prtPreview.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
		Me.prtPreview.Location = New System.Drawing.Point(283, 36)
		Me.prtPreview.Margin = New System.Windows.Forms.Padding(2)
		Me.prtPreview.Name = "prtPreview"
		Me.prtPreview.Size = New System.Drawing.Size(409, 421)
		Me.prtPreview.TabIndex = 48
		'
		'panelPicture
		'
		Me.panelPicture.AutoScroll = True
		Me.panelPicture.BackColor = System.Drawing.SystemColors.ControlDark
		Me.panelPicture.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.panelPicture.Controls.Add(Me.picturePrint)
		Me.panelPicture.Location = New System.Drawing.Point(283, 36)
		Me.panelPicture.Name = "panelPicture"
		Me.panelPicture.Size = New System.Drawing.Size(411, 421)
		Me.panelPicture.TabIndex = 14
		'
		'picturePrint
		'
		Me.picturePrint.BackColor = System.Drawing.Color.White
		Me.picturePrint.Location = New System.Drawing.Point(0, 0)
		Me.picturePrint.Name = "picturePrint"
		Me.picturePrint.Size = New System.Drawing.Size(414, 450)
		Me.picturePrint.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
		Me.picturePrint.TabIndex = 0
		Me.picturePrint.TabStop = False
		'
		'textPrinter
		'
		Me.textPrinter.AcceptsReturn = True
		Me.textPrinter.BackColor = System.Drawing.SystemColors.Window
		Me.textPrinter.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.textPrinter.Cursor = System.Windows.Forms.Cursors.Default
		Me.textPrinter.ForeColor = System.Drawing.SystemColors.WindowText
		Me.textPrinter.ImeMode = System.Windows.Forms.ImeMode.Off
		Me.textPrinter.Location = New System.Drawing.Point(18, 216)
		Me.textPrinter.Margin = New System.Windows.Forms.Padding(3, 5, 3, 5)
		Me.textPrinter.MaxLength = 0
		Me.textPrinter.Name = "textPrinter"
		Me.textPrinter.ReadOnly = True
		Me.textPrinter.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.textPrinter.Size = New System.Drawing.Size(252, 22)
		Me.textPrinter.TabIndex = 50
		Me.textPrinter.TabStop = False
		Me.textPrinter.Tag = "1"
		Me.textPrinter.WordWrap = False
		'
		'textFormName
		'
		Me.textFormName.AcceptsReturn = True
		Me.textFormName.BackColor = System.Drawing.SystemColors.Window
		Me.textFormName.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.textFormName.Enabled = False
		Me.textFormName.ForeColor = System.Drawing.SystemColors.WindowText
		Me.textFormName.ImeMode = System.Windows.Forms.ImeMode.Disable
		Me.textFormName.Location = New System.Drawing.Point(74, 61)
		Me.textFormName.Margin = New System.Windows.Forms.Padding(3, 5, 3, 5)
		Me.textFormName.MaxLength = 0
		Me.textFormName.Name = "textFormName"
		Me.textFormName.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.textFormName.Size = New System.Drawing.Size(196, 22)
		Me.textFormName.TabIndex = 51
		Me.textFormName.Tag = "1"
		Me.textFormName.Text = "名称"
		'
		'labelFormName
		'
		Me.labelFormName.AutoSize = True
		Me.labelFormName.BackColor = System.Drawing.SystemColors.Control
		Me.labelFormName.Cursor = System.Windows.Forms.Cursors.Default
		Me.labelFormName.ForeColor = System.Drawing.SystemColors.ControlText
		Me.labelFormName.Location = New System.Drawing.Point(9, 63)
		Me.labelFormName.Name = "labelFormName"
		Me.labelFormName.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.labelFormName.Size = New System.Drawing.Size(40, 13)
		Me.labelFormName.TabIndex = 52
		Me.labelFormName.Tag = "0"
		Me.labelFormName.Text = "書式名"
		'
		'gridFormList
		'
		Me.gridFormList.ColumnHeadersHeight = 25
		Me.gridFormList.Location = New System.Drawing.Point(18, 283)
		Me.gridFormList.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
		Me.gridFormList.Name = "gridFormList"
		Me.gridFormList.RowHeadersWidth = 25
		Me.gridFormList.RowTemplate.Height = 21
		Me.gridFormList.Size = New System.Drawing.Size(252, 169)
		Me.gridFormList.TabIndex = 55
		'
		'labelLayout
		'
		Me.labelLayout.BackColor = System.Drawing.SystemColors.Control
		Me.labelLayout.Cursor = System.Windows.Forms.Cursors.Default
		Me.labelLayout.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.labelLayout.ForeColor = System.Drawing.SystemColors.ControlText
		Me.labelLayout.Location = New System.Drawing.Point(15, 259)
		Me.labelLayout.Name = "labelLayout"
		Me.labelLayout.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.labelLayout.Size = New System.Drawing.Size(188, 20)
		Me.labelLayout.TabIndex = 56
		Me.labelLayout.Text = "書式別件数"
		'
		'DrPrintMenuSimp
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.AutoSize = True
		Me.ClientSize = New System.Drawing.Size(694, 465)
		Me.Controls.Add(Me.labelLayout)
		Me.Controls.Add(Me.gridFormList)
		Me.Controls.Add(Me.textFormName)
		Me.Controls.Add(Me.labelFormName)
		Me.Controls.Add(Me.textPrinter)
		Me.Controls.Add(Me.panelPicture)
		Me.Controls.Add(Me.prtPreview)
		Me.Controls.Add(Me.textFormNo)
		Me.Controls.Add(Me.buttonPrinter)
		Me.Controls.Add(Me.comboPrinter)
		Me.Controls.Add(Me.checkSearch)
		Me.Controls.Add(Me.checkPrintCheck)
		Me.Controls.Add(Me.checkNext)
		Me.Controls.Add(Me.buttonOK)
		Me.Controls.Add(Me.textStep)
		Me.Controls.Add(Me.textStart)
		Me.Controls.Add(Me.textNinusiNo)
		Me.Controls.Add(Me.checkHistory)
		Me.Controls.Add(Me.checkPageSet)
		Me.Controls.Add(Me.textPages)
		Me.Controls.Add(Me.labelPrinter)
		Me.Controls.Add(Me.labelStep)
		Me.Controls.Add(Me.labelStart)
		Me.Controls.Add(Me.labelNinusiNo)
		Me.Controls.Add(Me.labelPages)
		Me.Controls.Add(Me.labelFormNo)
		Me.Controls.Add(Me.fncMenu)
		Me.DoubleBuffered = True
		Me.Font = New System.Drawing.Font("Yu Gothic UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.KeyPreview = True
		Me.Margin = New System.Windows.Forms.Padding(3, 5, 3, 5)
		Me.Name = "DrPrintMenuSimp"
		Me.ShowIcon = False
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "DrPrintMenu"
		Me.panelPicture.ResumeLayout(False)
		Me.panelPicture.PerformLayout()
		CType(Me.picturePrint, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.gridFormList, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
	Public WithEvents textFormNo As TextBox
	Public WithEvents buttonPrinter As Button
	Friend WithEvents comboPrinter As ComboBox
	Public WithEvents checkSearch As CheckBox
	Public WithEvents checkPrintCheck As CheckBox
	Public WithEvents checkNext As CheckBox
	Public WithEvents buttonOK As Button
	Public WithEvents textStep As TextBox
	Public WithEvents textStart As TextBox
	Public WithEvents textNinusiNo As TextBox
	Public WithEvents checkHistory As CheckBox
	Public WithEvents checkPageSet As CheckBox
End Class
