<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dSPrintFunction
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

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.buttonOK = New System.Windows.Forms.Button()
        Me.buttonCancel = New System.Windows.Forms.Button()
        Me.labelHistory = New System.Windows.Forms.Label()
        Me.labelPrints = New System.Windows.Forms.Label()
        Me.comboHistory = New System.Windows.Forms.ComboBox()
        Me.labelSerial = New System.Windows.Forms.Label()
        Me.comboSerial = New System.Windows.Forms.ComboBox()
        Me.labelHistoryName = New System.Windows.Forms.Label()
        Me.textHistoryName = New System.Windows.Forms.TextBox()
        Me.groupSerial = New System.Windows.Forms.GroupBox()
        Me.labelSerial0 = New System.Windows.Forms.Label()
        Me.comboSerial0 = New System.Windows.Forms.ComboBox()
        Me.textSerialDigit = New System.Windows.Forms.TextBox()
        Me.labelSerialDigit = New System.Windows.Forms.Label()
        Me.labelNextName = New System.Windows.Forms.Label()
        Me.comboNextName = New System.Windows.Forms.ComboBox()
        Me.labelNextCheck = New System.Windows.Forms.Label()
        Me.comboNextCheck = New System.Windows.Forms.ComboBox()
        Me.labelReservCheck = New System.Windows.Forms.Label()
        Me.comboReservCheck = New System.Windows.Forms.ComboBox()
        Me.labelBulkCheck = New System.Windows.Forms.Label()
        Me.comboBulkCheck = New System.Windows.Forms.ComboBox()
        Me.labelFindVeiw = New System.Windows.Forms.Label()
        Me.comboFindVeiw = New System.Windows.Forms.ComboBox()
        Me.comboPrints = New System.Windows.Forms.ComboBox()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.textRequired = New System.Windows.Forms.TextBox()
        Me.labelRequired = New System.Windows.Forms.Label()
        Me.labelLinkagePrint = New System.Windows.Forms.Label()
        Me.comboLinkagePrint = New System.Windows.Forms.ComboBox()
        Me.labelLinkageSetting = New System.Windows.Forms.Label()
        Me.comboLinkageSetting = New System.Windows.Forms.ComboBox()
        Me.groupSerial.SuspendLayout()
        Me.SuspendLayout()
        '
        'buttonOK
        '
        Me.buttonOK.AutoSize = True
        Me.buttonOK.Location = New System.Drawing.Point(255, 197)
        Me.buttonOK.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.buttonOK.Name = "buttonOK"
        Me.buttonOK.Size = New System.Drawing.Size(78, 28)
        Me.buttonOK.TabIndex = 12
        Me.buttonOK.Text = "OK"
        '
        'buttonCancel
        '
        Me.buttonCancel.AutoSize = True
        Me.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.buttonCancel.Location = New System.Drawing.Point(255, 229)
        Me.buttonCancel.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.buttonCancel.Name = "buttonCancel"
        Me.buttonCancel.Size = New System.Drawing.Size(78, 28)
        Me.buttonCancel.TabIndex = 13
        Me.buttonCancel.Text = "キャンセル"
        '
        'labelHistory
        '
        Me.labelHistory.AutoSize = True
        Me.labelHistory.BackColor = System.Drawing.SystemColors.Control
        Me.labelHistory.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelHistory.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelHistory.Location = New System.Drawing.Point(19, 36)
        Me.labelHistory.Name = "labelHistory"
        Me.labelHistory.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelHistory.Size = New System.Drawing.Size(73, 13)
        Me.labelHistory.TabIndex = 84
        Me.labelHistory.Text = "印刷履歴登録"
        '
        'labelPrints
        '
        Me.labelPrints.AutoSize = True
        Me.labelPrints.BackColor = System.Drawing.SystemColors.Control
        Me.labelPrints.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelPrints.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelPrints.Location = New System.Drawing.Point(18, 14)
        Me.labelPrints.Name = "labelPrints"
        Me.labelPrints.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelPrints.Size = New System.Drawing.Size(73, 13)
        Me.labelPrints.TabIndex = 83
        Me.labelPrints.Text = "印刷枚数指定"
        '
        'comboHistory
        '
        Me.comboHistory.BackColor = System.Drawing.Color.White
        Me.comboHistory.Cursor = System.Windows.Forms.Cursors.Default
        Me.comboHistory.ForeColor = System.Drawing.SystemColors.WindowText
        Me.comboHistory.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.comboHistory.Location = New System.Drawing.Point(125, 34)
        Me.comboHistory.Name = "comboHistory"
        Me.comboHistory.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comboHistory.Size = New System.Drawing.Size(67, 21)
        Me.comboHistory.TabIndex = 1
        Me.comboHistory.Text = "しない"
        '
        'labelSerial
        '
        Me.labelSerial.AutoSize = True
        Me.labelSerial.BackColor = System.Drawing.SystemColors.Control
        Me.labelSerial.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelSerial.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelSerial.Location = New System.Drawing.Point(18, 81)
        Me.labelSerial.Name = "labelSerial"
        Me.labelSerial.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelSerial.Size = New System.Drawing.Size(51, 13)
        Me.labelSerial.TabIndex = 86
        Me.labelSerial.Text = "連番印刷"
        '
        'comboSerial
        '
        Me.comboSerial.BackColor = System.Drawing.Color.White
        Me.comboSerial.Cursor = System.Windows.Forms.Cursors.Default
        Me.comboSerial.ForeColor = System.Drawing.SystemColors.WindowText
        Me.comboSerial.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.comboSerial.Location = New System.Drawing.Point(125, 81)
        Me.comboSerial.Name = "comboSerial"
        Me.comboSerial.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comboSerial.Size = New System.Drawing.Size(67, 21)
        Me.comboSerial.TabIndex = 3
        Me.comboSerial.Text = "しない"
        '
        'labelHistoryName
        '
        Me.labelHistoryName.AutoSize = True
        Me.labelHistoryName.BackColor = System.Drawing.SystemColors.Control
        Me.labelHistoryName.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelHistoryName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelHistoryName.Location = New System.Drawing.Point(18, 59)
        Me.labelHistoryName.Name = "labelHistoryName"
        Me.labelHistoryName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelHistoryName.Size = New System.Drawing.Size(95, 13)
        Me.labelHistoryName.TabIndex = 88
        Me.labelHistoryName.Text = "印刷履歴登録名称"
        '
        'textHistoryName
        '
        Me.textHistoryName.AcceptsReturn = True
        Me.textHistoryName.BackColor = System.Drawing.SystemColors.Window
        Me.textHistoryName.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.textHistoryName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.textHistoryName.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.textHistoryName.Location = New System.Drawing.Point(125, 57)
        Me.textHistoryName.MaxLength = 0
        Me.textHistoryName.Name = "textHistoryName"
        Me.textHistoryName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.textHistoryName.Size = New System.Drawing.Size(229, 22)
        Me.textHistoryName.TabIndex = 2
        '
        'groupSerial
        '
        Me.groupSerial.BackColor = System.Drawing.SystemColors.Control
        Me.groupSerial.Controls.Add(Me.labelSerial0)
        Me.groupSerial.Controls.Add(Me.comboSerial0)
        Me.groupSerial.Controls.Add(Me.textSerialDigit)
        Me.groupSerial.Controls.Add(Me.labelSerialDigit)
        Me.groupSerial.ForeColor = System.Drawing.SystemColors.ControlText
        Me.groupSerial.Location = New System.Drawing.Point(21, 106)
        Me.groupSerial.Name = "groupSerial"
        Me.groupSerial.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.groupSerial.Size = New System.Drawing.Size(242, 48)
        Me.groupSerial.TabIndex = 4
        Me.groupSerial.TabStop = False
        Me.groupSerial.Text = "連番印刷設定"
        '
        'labelSerial0
        '
        Me.labelSerial0.AutoSize = True
        Me.labelSerial0.BackColor = System.Drawing.SystemColors.Control
        Me.labelSerial0.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelSerial0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelSerial0.Location = New System.Drawing.Point(88, 21)
        Me.labelSerial0.Name = "labelSerial0"
        Me.labelSerial0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelSerial0.Size = New System.Drawing.Size(71, 13)
        Me.labelSerial0.TabIndex = 88
        Me.labelSerial0.Text = "有効桁０埋め"
        '
        'comboSerial0
        '
        Me.comboSerial0.BackColor = System.Drawing.Color.White
        Me.comboSerial0.Cursor = System.Windows.Forms.Cursors.Default
        Me.comboSerial0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.comboSerial0.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.comboSerial0.Location = New System.Drawing.Point(160, 17)
        Me.comboSerial0.Name = "comboSerial0"
        Me.comboSerial0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comboSerial0.Size = New System.Drawing.Size(67, 21)
        Me.comboSerial0.TabIndex = 6
        Me.comboSerial0.Text = "しない"
        '
        'textSerialDigit
        '
        Me.textSerialDigit.AcceptsReturn = True
        Me.textSerialDigit.BackColor = System.Drawing.SystemColors.Window
        Me.textSerialDigit.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.textSerialDigit.ForeColor = System.Drawing.SystemColors.WindowText
        Me.textSerialDigit.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.textSerialDigit.Location = New System.Drawing.Point(42, 16)
        Me.textSerialDigit.MaxLength = 0
        Me.textSerialDigit.Name = "textSerialDigit"
        Me.textSerialDigit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.textSerialDigit.Size = New System.Drawing.Size(36, 22)
        Me.textSerialDigit.TabIndex = 5
        Me.textSerialDigit.Text = "4"
        Me.textSerialDigit.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'labelSerialDigit
        '
        Me.labelSerialDigit.AutoSize = True
        Me.labelSerialDigit.BackColor = System.Drawing.SystemColors.Control
        Me.labelSerialDigit.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelSerialDigit.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelSerialDigit.Location = New System.Drawing.Point(9, 20)
        Me.labelSerialDigit.Name = "labelSerialDigit"
        Me.labelSerialDigit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelSerialDigit.Size = New System.Drawing.Size(29, 13)
        Me.labelSerialDigit.TabIndex = 33
        Me.labelSerialDigit.Text = "桁数"
        '
        'labelNextName
        '
        Me.labelNextName.AutoSize = True
        Me.labelNextName.BackColor = System.Drawing.SystemColors.Control
        Me.labelNextName.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelNextName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelNextName.Location = New System.Drawing.Point(18, 161)
        Me.labelNextName.Name = "labelNextName"
        Me.labelNextName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelNextName.Size = New System.Drawing.Size(74, 13)
        Me.labelNextName.TabIndex = 91
        Me.labelNextName.Text = "Next印刷書式"
        '
        'comboNextName
        '
        Me.comboNextName.BackColor = System.Drawing.Color.White
        Me.comboNextName.Cursor = System.Windows.Forms.Cursors.Default
        Me.comboNextName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.comboNextName.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.comboNextName.Location = New System.Drawing.Point(125, 158)
        Me.comboNextName.Name = "comboNextName"
        Me.comboNextName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comboNextName.Size = New System.Drawing.Size(229, 21)
        Me.comboNextName.TabIndex = 7
        '
        'labelNextCheck
        '
        Me.labelNextCheck.AutoSize = True
        Me.labelNextCheck.BackColor = System.Drawing.SystemColors.Control
        Me.labelNextCheck.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelNextCheck.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelNextCheck.Location = New System.Drawing.Point(18, 183)
        Me.labelNextCheck.Name = "labelNextCheck"
        Me.labelNextCheck.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelNextCheck.Size = New System.Drawing.Size(74, 13)
        Me.labelNextCheck.TabIndex = 93
        Me.labelNextCheck.Text = "Next印刷確認"
        '
        'comboNextCheck
        '
        Me.comboNextCheck.BackColor = System.Drawing.Color.White
        Me.comboNextCheck.Cursor = System.Windows.Forms.Cursors.Default
        Me.comboNextCheck.ForeColor = System.Drawing.SystemColors.WindowText
        Me.comboNextCheck.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.comboNextCheck.Location = New System.Drawing.Point(125, 181)
        Me.comboNextCheck.Name = "comboNextCheck"
        Me.comboNextCheck.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comboNextCheck.Size = New System.Drawing.Size(67, 21)
        Me.comboNextCheck.TabIndex = 8
        Me.comboNextCheck.Text = "しない"
        '
        'labelReservCheck
        '
        Me.labelReservCheck.AutoSize = True
        Me.labelReservCheck.BackColor = System.Drawing.SystemColors.Control
        Me.labelReservCheck.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelReservCheck.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelReservCheck.Location = New System.Drawing.Point(18, 206)
        Me.labelReservCheck.Name = "labelReservCheck"
        Me.labelReservCheck.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelReservCheck.Size = New System.Drawing.Size(87, 13)
        Me.labelReservCheck.TabIndex = 95
        Me.labelReservCheck.Text = "予約印刷済フラグ"
        '
        'comboReservCheck
        '
        Me.comboReservCheck.BackColor = System.Drawing.Color.White
        Me.comboReservCheck.Cursor = System.Windows.Forms.Cursors.Default
        Me.comboReservCheck.ForeColor = System.Drawing.SystemColors.WindowText
        Me.comboReservCheck.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.comboReservCheck.Location = New System.Drawing.Point(125, 204)
        Me.comboReservCheck.Name = "comboReservCheck"
        Me.comboReservCheck.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comboReservCheck.Size = New System.Drawing.Size(67, 21)
        Me.comboReservCheck.TabIndex = 9
        Me.comboReservCheck.Text = "つけない"
        '
        'labelBulkCheck
        '
        Me.labelBulkCheck.AutoSize = True
        Me.labelBulkCheck.BackColor = System.Drawing.SystemColors.Control
        Me.labelBulkCheck.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelBulkCheck.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelBulkCheck.Location = New System.Drawing.Point(18, 229)
        Me.labelBulkCheck.Name = "labelBulkCheck"
        Me.labelBulkCheck.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelBulkCheck.Size = New System.Drawing.Size(87, 13)
        Me.labelBulkCheck.TabIndex = 97
        Me.labelBulkCheck.Text = "一括印刷済フラグ"
        '
        'comboBulkCheck
        '
        Me.comboBulkCheck.BackColor = System.Drawing.Color.White
        Me.comboBulkCheck.Cursor = System.Windows.Forms.Cursors.Default
        Me.comboBulkCheck.ForeColor = System.Drawing.SystemColors.WindowText
        Me.comboBulkCheck.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.comboBulkCheck.Location = New System.Drawing.Point(125, 227)
        Me.comboBulkCheck.Name = "comboBulkCheck"
        Me.comboBulkCheck.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comboBulkCheck.Size = New System.Drawing.Size(67, 21)
        Me.comboBulkCheck.TabIndex = 10
        Me.comboBulkCheck.Text = "つけない"
        '
        'labelFindVeiw
        '
        Me.labelFindVeiw.AutoSize = True
        Me.labelFindVeiw.BackColor = System.Drawing.SystemColors.Control
        Me.labelFindVeiw.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelFindVeiw.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelFindVeiw.Location = New System.Drawing.Point(18, 253)
        Me.labelFindVeiw.Name = "labelFindVeiw"
        Me.labelFindVeiw.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelFindVeiw.Size = New System.Drawing.Size(84, 13)
        Me.labelFindVeiw.TabIndex = 99
        Me.labelFindVeiw.Text = "印刷後検索表示"
        '
        'comboFindVeiw
        '
        Me.comboFindVeiw.BackColor = System.Drawing.Color.White
        Me.comboFindVeiw.Cursor = System.Windows.Forms.Cursors.Default
        Me.comboFindVeiw.ForeColor = System.Drawing.SystemColors.WindowText
        Me.comboFindVeiw.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.comboFindVeiw.Location = New System.Drawing.Point(125, 250)
        Me.comboFindVeiw.Name = "comboFindVeiw"
        Me.comboFindVeiw.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comboFindVeiw.Size = New System.Drawing.Size(67, 21)
        Me.comboFindVeiw.TabIndex = 11
        Me.comboFindVeiw.Text = "しない"
        '
        'comboPrints
        '
        Me.comboPrints.BackColor = System.Drawing.Color.White
        Me.comboPrints.Cursor = System.Windows.Forms.Cursors.Default
        Me.comboPrints.ForeColor = System.Drawing.SystemColors.WindowText
        Me.comboPrints.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.comboPrints.Location = New System.Drawing.Point(125, 11)
        Me.comboPrints.Name = "comboPrints"
        Me.comboPrints.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comboPrints.Size = New System.Drawing.Size(123, 21)
        Me.comboPrints.TabIndex = 0
        Me.comboPrints.Text = "印刷枚数項目"
        '
        'textRequired
        '
        Me.textRequired.AcceptsReturn = True
        Me.textRequired.BackColor = System.Drawing.SystemColors.Window
        Me.textRequired.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.textRequired.ForeColor = System.Drawing.SystemColors.WindowText
        Me.textRequired.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.textRequired.Location = New System.Drawing.Point(125, 273)
        Me.textRequired.MaxLength = 0
        Me.textRequired.Name = "textRequired"
        Me.textRequired.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.textRequired.Size = New System.Drawing.Size(229, 22)
        Me.textRequired.TabIndex = 100
        '
        'labelRequired
        '
        Me.labelRequired.AutoSize = True
        Me.labelRequired.BackColor = System.Drawing.SystemColors.Control
        Me.labelRequired.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelRequired.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelRequired.Location = New System.Drawing.Point(17, 277)
        Me.labelRequired.Name = "labelRequired"
        Me.labelRequired.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelRequired.Size = New System.Drawing.Size(106, 13)
        Me.labelRequired.TabIndex = 101
        Me.labelRequired.Text = "印刷時入力必須項目"
        '
        'labelLinkagePrint
        '
        Me.labelLinkagePrint.AutoSize = True
        Me.labelLinkagePrint.BackColor = System.Drawing.SystemColors.Control
        Me.labelLinkagePrint.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelLinkagePrint.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelLinkagePrint.Location = New System.Drawing.Point(18, 322)
        Me.labelLinkagePrint.Name = "labelLinkagePrint"
        Me.labelLinkagePrint.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelLinkagePrint.Size = New System.Drawing.Size(75, 13)
        Me.labelLinkagePrint.TabIndex = 105
        Me.labelLinkagePrint.Text = "データ連携印刷"
        '
        'comboLinkagePrint
        '
        Me.comboLinkagePrint.BackColor = System.Drawing.Color.White
        Me.comboLinkagePrint.Cursor = System.Windows.Forms.Cursors.Default
        Me.comboLinkagePrint.ForeColor = System.Drawing.SystemColors.WindowText
        Me.comboLinkagePrint.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.comboLinkagePrint.Location = New System.Drawing.Point(125, 320)
        Me.comboLinkagePrint.Name = "comboLinkagePrint"
        Me.comboLinkagePrint.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comboLinkagePrint.Size = New System.Drawing.Size(67, 21)
        Me.comboLinkagePrint.TabIndex = 103
        Me.comboLinkagePrint.Text = "しない"
        '
        'labelLinkageSetting
        '
        Me.labelLinkageSetting.AutoSize = True
        Me.labelLinkageSetting.BackColor = System.Drawing.SystemColors.Control
        Me.labelLinkageSetting.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelLinkageSetting.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelLinkageSetting.Location = New System.Drawing.Point(18, 300)
        Me.labelLinkageSetting.Name = "labelLinkageSetting"
        Me.labelLinkageSetting.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelLinkageSetting.Size = New System.Drawing.Size(75, 13)
        Me.labelLinkageSetting.TabIndex = 104
        Me.labelLinkageSetting.Text = "データ連携設定"
        '
        'comboLinkageSetting
        '
        Me.comboLinkageSetting.BackColor = System.Drawing.Color.White
        Me.comboLinkageSetting.Cursor = System.Windows.Forms.Cursors.Default
        Me.comboLinkageSetting.ForeColor = System.Drawing.SystemColors.WindowText
        Me.comboLinkageSetting.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.comboLinkageSetting.Location = New System.Drawing.Point(125, 297)
        Me.comboLinkageSetting.Name = "comboLinkageSetting"
        Me.comboLinkageSetting.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comboLinkageSetting.Size = New System.Drawing.Size(229, 21)
        Me.comboLinkageSetting.TabIndex = 102
        '
        'dSPrintFunction
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.buttonCancel
        Me.ClientSize = New System.Drawing.Size(374, 352)
        Me.Controls.Add(Me.labelLinkagePrint)
        Me.Controls.Add(Me.comboLinkagePrint)
        Me.Controls.Add(Me.labelLinkageSetting)
        Me.Controls.Add(Me.comboLinkageSetting)
        Me.Controls.Add(Me.labelRequired)
        Me.Controls.Add(Me.textRequired)
        Me.Controls.Add(Me.comboPrints)
        Me.Controls.Add(Me.labelFindVeiw)
        Me.Controls.Add(Me.comboFindVeiw)
        Me.Controls.Add(Me.labelBulkCheck)
        Me.Controls.Add(Me.comboBulkCheck)
        Me.Controls.Add(Me.labelReservCheck)
        Me.Controls.Add(Me.comboReservCheck)
        Me.Controls.Add(Me.labelNextCheck)
        Me.Controls.Add(Me.comboNextCheck)
        Me.Controls.Add(Me.labelNextName)
        Me.Controls.Add(Me.comboNextName)
        Me.Controls.Add(Me.groupSerial)
        Me.Controls.Add(Me.labelHistoryName)
        Me.Controls.Add(Me.textHistoryName)
        Me.Controls.Add(Me.labelSerial)
        Me.Controls.Add(Me.comboSerial)
        Me.Controls.Add(Me.labelHistory)
        Me.Controls.Add(Me.labelPrints)
        Me.Controls.Add(Me.comboHistory)
        Me.Controls.Add(Me.buttonOK)
        Me.Controls.Add(Me.buttonCancel)
        Me.Font = New System.Drawing.Font("Yu Gothic UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dSPrintFunction"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "機能設定"
        Me.groupSerial.ResumeLayout(false)
        Me.groupSerial.PerformLayout
        Me.ResumeLayout(false)
        Me.PerformLayout

End Sub
    Friend WithEvents buttonOK As System.Windows.Forms.Button
    Friend WithEvents buttonCancel As System.Windows.Forms.Button
    Public WithEvents labelHistory As System.Windows.Forms.Label
    Public WithEvents labelPrints As System.Windows.Forms.Label
    Public WithEvents comboHistory As System.Windows.Forms.ComboBox
    Public WithEvents labelSerial As System.Windows.Forms.Label
    Public WithEvents comboSerial As System.Windows.Forms.ComboBox
    Public WithEvents labelHistoryName As System.Windows.Forms.Label
    Public WithEvents textHistoryName As System.Windows.Forms.TextBox
    Public WithEvents groupSerial As System.Windows.Forms.GroupBox
    Public WithEvents labelSerial0 As System.Windows.Forms.Label
    Public WithEvents comboSerial0 As System.Windows.Forms.ComboBox
    Public WithEvents textSerialDigit As System.Windows.Forms.TextBox
    Public WithEvents labelSerialDigit As System.Windows.Forms.Label
    Public WithEvents labelNextName As System.Windows.Forms.Label
    Public WithEvents comboNextName As System.Windows.Forms.ComboBox
    Public WithEvents labelNextCheck As System.Windows.Forms.Label
    Public WithEvents comboNextCheck As System.Windows.Forms.ComboBox
    Public WithEvents labelReservCheck As System.Windows.Forms.Label
    Public WithEvents comboReservCheck As System.Windows.Forms.ComboBox
    Public WithEvents labelBulkCheck As System.Windows.Forms.Label
    Public WithEvents comboBulkCheck As System.Windows.Forms.ComboBox
    Public WithEvents labelFindVeiw As System.Windows.Forms.Label
    Public WithEvents comboFindVeiw As System.Windows.Forms.ComboBox
    Public WithEvents comboPrints As System.Windows.Forms.ComboBox
    Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents textRequired As System.Windows.Forms.TextBox
    Public WithEvents labelRequired As System.Windows.Forms.Label
    Public WithEvents labelLinkagePrint As Label
    Public WithEvents comboLinkagePrint As ComboBox
    Public WithEvents labelLinkageSetting As Label
    Public WithEvents comboLinkageSetting As ComboBox
End Class
