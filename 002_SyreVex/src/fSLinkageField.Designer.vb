<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fSLinkageField
	Inherits System.Windows.Forms.Form
#Region "Windows フォーム デザイナーで生成されたコード "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'この呼び出しは、Windows フォーム デザイナーで必要です。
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
	'Windows フォーム デザイナーで必要です。
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents LabelField As System.Windows.Forms.Label
	'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
	'Windows フォーム デザイナーを使用して変更できます。  
	'コード エディタを使って変更しないでください。
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.LabelField = New System.Windows.Forms.Label()
		Me.LabelSettingGrid = New System.Windows.Forms.Label()
		Me.fncMenu = New System.Windows.Forms.MenuStrip()
		Me.LabelLinkageNo = New System.Windows.Forms.Label()
		Me.TextLinkageNo = New System.Windows.Forms.TextBox()
		Me.TextLinkageName = New System.Windows.Forms.TextBox()
		Me.LabelLinkageName = New System.Windows.Forms.Label()
		Me.TextLinkagePath = New System.Windows.Forms.TextBox()
		Me.LabelLinkagePath = New System.Windows.Forms.Label()
		Me.ComboLinkageType = New System.Windows.Forms.ComboBox()
		Me.LabelLinkageType = New System.Windows.Forms.Label()
		Me.LabelLinkageFieldDelimiter = New System.Windows.Forms.Label()
		Me.ComboLinkageFieldDelimiter = New System.Windows.Forms.ComboBox()
		Me.ComboLinkageTextDelimiter = New System.Windows.Forms.ComboBox()
		Me.LabelLinkageTextDelimiter = New System.Windows.Forms.Label()
		Me.ButtonLinkagePath = New System.Windows.Forms.Button()
		Me.ComboLinkageCode = New System.Windows.Forms.ComboBox()
		Me.LabelLinkageCode = New System.Windows.Forms.Label()
		Me.ComboLinkageTimeStamp = New System.Windows.Forms.ComboBox()
		Me.LabelLinkageTimeStamp = New System.Windows.Forms.Label()
		Me.ComboLinkageWriting = New System.Windows.Forms.ComboBox()
		Me.LabelLinkageWriting = New System.Windows.Forms.Label()
		Me.ComboLinkageHeader = New System.Windows.Forms.ComboBox()
		Me.LabelLinkageHeader = New System.Windows.Forms.Label()
		Me.TextLinkageComment = New System.Windows.Forms.TextBox()
		Me.LabelLinkageComment = New System.Windows.Forms.Label()
		Me.ComboLinkageTimeStampField = New System.Windows.Forms.ComboBox()
		Me.LabelLinkageTimeStampField = New System.Windows.Forms.Label()
		Me.TextLinkageAlertTime = New System.Windows.Forms.TextBox()
		Me.LabelLinkageAlertTime = New System.Windows.Forms.Label()
		Me.DgvField = New SyreVex.CS_DATAGRIDVIEW()
		Me.DgvSetting = New SyreVex.CS_DATAGRIDVIEW()
		CType(Me.DgvField,System.ComponentModel.ISupportInitialize).BeginInit
		CType(Me.DgvSetting,System.ComponentModel.ISupportInitialize).BeginInit
		Me.SuspendLayout
		'
		'LabelField
		'
		Me.LabelField.AutoSize = true
		Me.LabelField.BackColor = System.Drawing.SystemColors.Control
		Me.LabelField.Cursor = System.Windows.Forms.Cursors.Default
		Me.LabelField.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LabelField.Location = New System.Drawing.Point(781, 165)
		Me.LabelField.Name = "LabelField"
		Me.LabelField.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LabelField.Size = New System.Drawing.Size(63, 17)
		Me.LabelField.TabIndex = 3
		Me.LabelField.Text = "データ項目"
		'
		'LabelSettingGrid
		'
		Me.LabelSettingGrid.AutoSize = true
		Me.LabelSettingGrid.BackColor = System.Drawing.SystemColors.Control
		Me.LabelSettingGrid.Cursor = System.Windows.Forms.Cursors.Default
		Me.LabelSettingGrid.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LabelSettingGrid.Location = New System.Drawing.Point(14, 165)
		Me.LabelSettingGrid.Name = "LabelSettingGrid"
		Me.LabelSettingGrid.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LabelSettingGrid.Size = New System.Drawing.Size(52, 17)
		Me.LabelSettingGrid.TabIndex = 13
		Me.LabelSettingGrid.Text = "出力設定"
		'
		'fncMenu
		'
		Me.fncMenu.Font = New System.Drawing.Font("メイリオ", 12!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
		Me.fncMenu.Location = New System.Drawing.Point(0, 0)
		Me.fncMenu.Name = "fncMenu"
		Me.fncMenu.Padding = New System.Windows.Forms.Padding(6, 3, 0, 3)
		Me.fncMenu.ShowItemToolTips = true
		Me.fncMenu.Size = New System.Drawing.Size(1033, 24)
		Me.fncMenu.TabIndex = 16
		Me.fncMenu.Text = "　　"
		'
		'LabelLinkageNo
		'
		Me.LabelLinkageNo.AutoSize = true
		Me.LabelLinkageNo.BackColor = System.Drawing.SystemColors.Control
		Me.LabelLinkageNo.Cursor = System.Windows.Forms.Cursors.Default
		Me.LabelLinkageNo.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LabelLinkageNo.Location = New System.Drawing.Point(14, 33)
		Me.LabelLinkageNo.Name = "LabelLinkageNo"
		Me.LabelLinkageNo.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LabelLinkageNo.Size = New System.Drawing.Size(45, 17)
		Me.LabelLinkageNo.TabIndex = 17
		Me.LabelLinkageNo.Text = "設定No"
		'
		'TextLinkageNo
		'
		Me.TextLinkageNo.Location = New System.Drawing.Point(80, 29)
		Me.TextLinkageNo.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
		Me.TextLinkageNo.Name = "TextLinkageNo"
		Me.TextLinkageNo.Size = New System.Drawing.Size(47, 24)
		Me.TextLinkageNo.TabIndex = 0
		Me.TextLinkageNo.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
		'
		'TextLinkageName
		'
		Me.TextLinkageName.Location = New System.Drawing.Point(190, 29)
		Me.TextLinkageName.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
		Me.TextLinkageName.Name = "TextLinkageName"
		Me.TextLinkageName.Size = New System.Drawing.Size(268, 24)
		Me.TextLinkageName.TabIndex = 1
		'
		'LabelLinkageName
		'
		Me.LabelLinkageName.AutoSize = true
		Me.LabelLinkageName.BackColor = System.Drawing.SystemColors.Control
		Me.LabelLinkageName.Cursor = System.Windows.Forms.Cursors.Default
		Me.LabelLinkageName.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LabelLinkageName.Location = New System.Drawing.Point(136, 33)
		Me.LabelLinkageName.Name = "LabelLinkageName"
		Me.LabelLinkageName.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LabelLinkageName.Size = New System.Drawing.Size(41, 17)
		Me.LabelLinkageName.TabIndex = 19
		Me.LabelLinkageName.Text = "処理名"
		'
		'TextLinkagePath
		'
		Me.TextLinkagePath.Location = New System.Drawing.Point(80, 55)
		Me.TextLinkagePath.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
		Me.TextLinkagePath.Name = "TextLinkagePath"
		Me.TextLinkagePath.Size = New System.Drawing.Size(761, 24)
		Me.TextLinkagePath.TabIndex = 2
		'
		'LabelLinkagePath
		'
		Me.LabelLinkagePath.AutoSize = true
		Me.LabelLinkagePath.BackColor = System.Drawing.SystemColors.Control
		Me.LabelLinkagePath.Cursor = System.Windows.Forms.Cursors.Default
		Me.LabelLinkagePath.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LabelLinkagePath.Location = New System.Drawing.Point(14, 59)
		Me.LabelLinkagePath.Name = "LabelLinkagePath"
		Me.LabelLinkagePath.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LabelLinkagePath.Size = New System.Drawing.Size(41, 17)
		Me.LabelLinkagePath.TabIndex = 21
		Me.LabelLinkagePath.Text = "出力先"
		'
		'ComboLinkageType
		'
		Me.ComboLinkageType.BackColor = System.Drawing.Color.White
		Me.ComboLinkageType.Cursor = System.Windows.Forms.Cursors.Default
		Me.ComboLinkageType.ForeColor = System.Drawing.SystemColors.WindowText
		Me.ComboLinkageType.ImeMode = System.Windows.Forms.ImeMode.Off
		Me.ComboLinkageType.Location = New System.Drawing.Point(80, 82)
		Me.ComboLinkageType.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
		Me.ComboLinkageType.Name = "ComboLinkageType"
		Me.ComboLinkageType.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ComboLinkageType.Size = New System.Drawing.Size(90, 25)
		Me.ComboLinkageType.TabIndex = 3
		'
		'LabelLinkageType
		'
		Me.LabelLinkageType.AutoSize = true
		Me.LabelLinkageType.BackColor = System.Drawing.SystemColors.Control
		Me.LabelLinkageType.Cursor = System.Windows.Forms.Cursors.Default
		Me.LabelLinkageType.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LabelLinkageType.Location = New System.Drawing.Point(14, 86)
		Me.LabelLinkageType.Name = "LabelLinkageType"
		Me.LabelLinkageType.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LabelLinkageType.Size = New System.Drawing.Size(52, 17)
		Me.LabelLinkageType.TabIndex = 24
		Me.LabelLinkageType.Text = "出力形式"
		'
		'LabelLinkageFieldDelimiter
		'
		Me.LabelLinkageFieldDelimiter.AutoSize = true
		Me.LabelLinkageFieldDelimiter.BackColor = System.Drawing.SystemColors.Control
		Me.LabelLinkageFieldDelimiter.Cursor = System.Windows.Forms.Cursors.Default
		Me.LabelLinkageFieldDelimiter.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LabelLinkageFieldDelimiter.Location = New System.Drawing.Point(184, 86)
		Me.LabelLinkageFieldDelimiter.Name = "LabelLinkageFieldDelimiter"
		Me.LabelLinkageFieldDelimiter.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LabelLinkageFieldDelimiter.Size = New System.Drawing.Size(63, 17)
		Me.LabelLinkageFieldDelimiter.TabIndex = 25
		Me.LabelLinkageFieldDelimiter.Text = "区切り文字"
		'
		'ComboLinkageFieldDelimiter
		'
		Me.ComboLinkageFieldDelimiter.BackColor = System.Drawing.Color.White
		Me.ComboLinkageFieldDelimiter.Cursor = System.Windows.Forms.Cursors.Default
		Me.ComboLinkageFieldDelimiter.ForeColor = System.Drawing.SystemColors.WindowText
		Me.ComboLinkageFieldDelimiter.ImeMode = System.Windows.Forms.ImeMode.Off
		Me.ComboLinkageFieldDelimiter.Location = New System.Drawing.Point(260, 82)
		Me.ComboLinkageFieldDelimiter.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
		Me.ComboLinkageFieldDelimiter.Name = "ComboLinkageFieldDelimiter"
		Me.ComboLinkageFieldDelimiter.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ComboLinkageFieldDelimiter.Size = New System.Drawing.Size(90, 25)
		Me.ComboLinkageFieldDelimiter.TabIndex = 4
		'
		'ComboLinkageTextDelimiter
		'
		Me.ComboLinkageTextDelimiter.BackColor = System.Drawing.Color.White
		Me.ComboLinkageTextDelimiter.Cursor = System.Windows.Forms.Cursors.Default
		Me.ComboLinkageTextDelimiter.ForeColor = System.Drawing.SystemColors.WindowText
		Me.ComboLinkageTextDelimiter.ImeMode = System.Windows.Forms.ImeMode.Off
		Me.ComboLinkageTextDelimiter.Location = New System.Drawing.Point(465, 82)
		Me.ComboLinkageTextDelimiter.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
		Me.ComboLinkageTextDelimiter.Name = "ComboLinkageTextDelimiter"
		Me.ComboLinkageTextDelimiter.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ComboLinkageTextDelimiter.Size = New System.Drawing.Size(90, 25)
		Me.ComboLinkageTextDelimiter.TabIndex = 5
		'
		'LabelLinkageTextDelimiter
		'
		Me.LabelLinkageTextDelimiter.AutoSize = true
		Me.LabelLinkageTextDelimiter.BackColor = System.Drawing.SystemColors.Control
		Me.LabelLinkageTextDelimiter.Cursor = System.Windows.Forms.Cursors.Default
		Me.LabelLinkageTextDelimiter.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LabelLinkageTextDelimiter.Location = New System.Drawing.Point(364, 87)
		Me.LabelLinkageTextDelimiter.Name = "LabelLinkageTextDelimiter"
		Me.LabelLinkageTextDelimiter.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LabelLinkageTextDelimiter.Size = New System.Drawing.Size(85, 17)
		Me.LabelLinkageTextDelimiter.TabIndex = 27
		Me.LabelLinkageTextDelimiter.Text = "文字列の引用符"
		'
		'ButtonLinkagePath
		'
		Me.ButtonLinkagePath.AutoSize = true
		Me.ButtonLinkagePath.Location = New System.Drawing.Point(851, 54)
		Me.ButtonLinkagePath.Name = "ButtonLinkagePath"
		Me.ButtonLinkagePath.Size = New System.Drawing.Size(57, 27)
		Me.ButtonLinkagePath.TabIndex = 3
		Me.ButtonLinkagePath.TabStop = false
		Me.ButtonLinkagePath.Text = "参照"
		Me.ButtonLinkagePath.UseVisualStyleBackColor = true
		'
		'ComboLinkageCode
		'
		Me.ComboLinkageCode.BackColor = System.Drawing.Color.White
		Me.ComboLinkageCode.Cursor = System.Windows.Forms.Cursors.Default
		Me.ComboLinkageCode.ForeColor = System.Drawing.SystemColors.WindowText
		Me.ComboLinkageCode.ImeMode = System.Windows.Forms.ImeMode.Off
		Me.ComboLinkageCode.Location = New System.Drawing.Point(649, 82)
		Me.ComboLinkageCode.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
		Me.ComboLinkageCode.Name = "ComboLinkageCode"
		Me.ComboLinkageCode.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ComboLinkageCode.Size = New System.Drawing.Size(90, 25)
		Me.ComboLinkageCode.TabIndex = 6
		'
		'LabelLinkageCode
		'
		Me.LabelLinkageCode.AutoSize = true
		Me.LabelLinkageCode.BackColor = System.Drawing.SystemColors.Control
		Me.LabelLinkageCode.Cursor = System.Windows.Forms.Cursors.Default
		Me.LabelLinkageCode.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LabelLinkageCode.Location = New System.Drawing.Point(582, 86)
		Me.LabelLinkageCode.Name = "LabelLinkageCode"
		Me.LabelLinkageCode.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LabelLinkageCode.Size = New System.Drawing.Size(63, 17)
		Me.LabelLinkageCode.TabIndex = 31
		Me.LabelLinkageCode.Text = "文字コード"
		'
		'ComboLinkageTimeStamp
		'
		Me.ComboLinkageTimeStamp.BackColor = System.Drawing.Color.White
		Me.ComboLinkageTimeStamp.Cursor = System.Windows.Forms.Cursors.Default
		Me.ComboLinkageTimeStamp.ForeColor = System.Drawing.SystemColors.WindowText
		Me.ComboLinkageTimeStamp.ImeMode = System.Windows.Forms.ImeMode.Off
		Me.ComboLinkageTimeStamp.Location = New System.Drawing.Point(372, 109)
		Me.ComboLinkageTimeStamp.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
		Me.ComboLinkageTimeStamp.Name = "ComboLinkageTimeStamp"
		Me.ComboLinkageTimeStamp.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ComboLinkageTimeStamp.Size = New System.Drawing.Size(200, 25)
		Me.ComboLinkageTimeStamp.TabIndex = 8
		'
		'LabelLinkageTimeStamp
		'
		Me.LabelLinkageTimeStamp.AutoSize = true
		Me.LabelLinkageTimeStamp.BackColor = System.Drawing.SystemColors.Control
		Me.LabelLinkageTimeStamp.Cursor = System.Windows.Forms.Cursors.Default
		Me.LabelLinkageTimeStamp.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LabelLinkageTimeStamp.Location = New System.Drawing.Point(184, 113)
		Me.LabelLinkageTimeStamp.Name = "LabelLinkageTimeStamp"
		Me.LabelLinkageTimeStamp.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LabelLinkageTimeStamp.Size = New System.Drawing.Size(184, 17)
		Me.LabelLinkageTimeStamp.TabIndex = 33
		Me.LabelLinkageTimeStamp.Text = "ファイル名にタイムスタンプを付加"
		'
		'ComboLinkageWriting
		'
		Me.ComboLinkageWriting.BackColor = System.Drawing.Color.White
		Me.ComboLinkageWriting.Cursor = System.Windows.Forms.Cursors.Default
		Me.ComboLinkageWriting.ForeColor = System.Drawing.SystemColors.WindowText
		Me.ComboLinkageWriting.ImeMode = System.Windows.Forms.ImeMode.Off
		Me.ComboLinkageWriting.Location = New System.Drawing.Point(80, 109)
		Me.ComboLinkageWriting.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
		Me.ComboLinkageWriting.Name = "ComboLinkageWriting"
		Me.ComboLinkageWriting.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ComboLinkageWriting.Size = New System.Drawing.Size(90, 25)
		Me.ComboLinkageWriting.TabIndex = 7
		'
		'LabelLinkageWriting
		'
		Me.LabelLinkageWriting.AutoSize = true
		Me.LabelLinkageWriting.BackColor = System.Drawing.SystemColors.Control
		Me.LabelLinkageWriting.Cursor = System.Windows.Forms.Cursors.Default
		Me.LabelLinkageWriting.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LabelLinkageWriting.Location = New System.Drawing.Point(14, 113)
		Me.LabelLinkageWriting.Name = "LabelLinkageWriting"
		Me.LabelLinkageWriting.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LabelLinkageWriting.Size = New System.Drawing.Size(52, 17)
		Me.LabelLinkageWriting.TabIndex = 35
		Me.LabelLinkageWriting.Text = "出力方法"
		'
		'ComboLinkageHeader
		'
		Me.ComboLinkageHeader.BackColor = System.Drawing.Color.White
		Me.ComboLinkageHeader.Cursor = System.Windows.Forms.Cursors.Default
		Me.ComboLinkageHeader.ForeColor = System.Drawing.SystemColors.WindowText
		Me.ComboLinkageHeader.ImeMode = System.Windows.Forms.ImeMode.Off
		Me.ComboLinkageHeader.Location = New System.Drawing.Point(926, 109)
		Me.ComboLinkageHeader.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
		Me.ComboLinkageHeader.Name = "ComboLinkageHeader"
		Me.ComboLinkageHeader.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ComboLinkageHeader.Size = New System.Drawing.Size(90, 25)
		Me.ComboLinkageHeader.TabIndex = 10
		'
		'LabelLinkageHeader
		'
		Me.LabelLinkageHeader.AutoSize = true
		Me.LabelLinkageHeader.BackColor = System.Drawing.SystemColors.Control
		Me.LabelLinkageHeader.Cursor = System.Windows.Forms.Cursors.Default
		Me.LabelLinkageHeader.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LabelLinkageHeader.Location = New System.Drawing.Point(848, 113)
		Me.LabelLinkageHeader.Name = "LabelLinkageHeader"
		Me.LabelLinkageHeader.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LabelLinkageHeader.Size = New System.Drawing.Size(74, 17)
		Me.LabelLinkageHeader.TabIndex = 37
		Me.LabelLinkageHeader.Text = "先頭に項目名"
		'
		'TextLinkageComment
		'
		Me.TextLinkageComment.Location = New System.Drawing.Point(227, 136)
		Me.TextLinkageComment.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
		Me.TextLinkageComment.Name = "TextLinkageComment"
		Me.TextLinkageComment.Size = New System.Drawing.Size(791, 24)
		Me.TextLinkageComment.TabIndex = 12
		'
		'LabelLinkageComment
		'
		Me.LabelLinkageComment.AutoSize = true
		Me.LabelLinkageComment.BackColor = System.Drawing.SystemColors.Control
		Me.LabelLinkageComment.Cursor = System.Windows.Forms.Cursors.Default
		Me.LabelLinkageComment.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LabelLinkageComment.Location = New System.Drawing.Point(191, 140)
		Me.LabelLinkageComment.Name = "LabelLinkageComment"
		Me.LabelLinkageComment.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LabelLinkageComment.Size = New System.Drawing.Size(30, 17)
		Me.LabelLinkageComment.TabIndex = 39
		Me.LabelLinkageComment.Text = "メモ"
		'
		'ComboLinkageTimeStampField
		'
		Me.ComboLinkageTimeStampField.BackColor = System.Drawing.Color.White
		Me.ComboLinkageTimeStampField.Cursor = System.Windows.Forms.Cursors.Default
		Me.ComboLinkageTimeStampField.ForeColor = System.Drawing.SystemColors.WindowText
		Me.ComboLinkageTimeStampField.ImeMode = System.Windows.Forms.ImeMode.Off
		Me.ComboLinkageTimeStampField.Location = New System.Drawing.Point(663, 109)
		Me.ComboLinkageTimeStampField.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
		Me.ComboLinkageTimeStampField.Name = "ComboLinkageTimeStampField"
		Me.ComboLinkageTimeStampField.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ComboLinkageTimeStampField.Size = New System.Drawing.Size(166, 25)
		Me.ComboLinkageTimeStampField.TabIndex = 9
		'
		'LabelLinkageTimeStampField
		'
		Me.LabelLinkageTimeStampField.AutoSize = true
		Me.LabelLinkageTimeStampField.BackColor = System.Drawing.SystemColors.Control
		Me.LabelLinkageTimeStampField.Cursor = System.Windows.Forms.Cursors.Default
		Me.LabelLinkageTimeStampField.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LabelLinkageTimeStampField.Location = New System.Drawing.Point(583, 114)
		Me.LabelLinkageTimeStampField.Name = "LabelLinkageTimeStampField"
		Me.LabelLinkageTimeStampField.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LabelLinkageTimeStampField.Size = New System.Drawing.Size(74, 17)
		Me.LabelLinkageTimeStampField.TabIndex = 41
		Me.LabelLinkageTimeStampField.Text = "スタンプ項目"
		'
		'TextLinkageAlertTime
		'
		Me.TextLinkageAlertTime.Location = New System.Drawing.Point(107, 136)
		Me.TextLinkageAlertTime.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
		Me.TextLinkageAlertTime.MaxLength = 3
		Me.TextLinkageAlertTime.Name = "TextLinkageAlertTime"
		Me.TextLinkageAlertTime.Size = New System.Drawing.Size(47, 24)
		Me.TextLinkageAlertTime.TabIndex = 11
		Me.TextLinkageAlertTime.Text = "0.0"
		Me.TextLinkageAlertTime.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
		'
		'LabelLinkageAlertTime
		'
		Me.LabelLinkageAlertTime.AutoSize = true
		Me.LabelLinkageAlertTime.BackColor = System.Drawing.SystemColors.Control
		Me.LabelLinkageAlertTime.Cursor = System.Windows.Forms.Cursors.Default
		Me.LabelLinkageAlertTime.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LabelLinkageAlertTime.Location = New System.Drawing.Point(14, 140)
		Me.LabelLinkageAlertTime.Name = "LabelLinkageAlertTime"
		Me.LabelLinkageAlertTime.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LabelLinkageAlertTime.Size = New System.Drawing.Size(85, 17)
		Me.LabelLinkageAlertTime.TabIndex = 43
		Me.LabelLinkageAlertTime.Text = "メッセージ時間"
		'
		'DgvField
		'
		Me.DgvField.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
		Me.DgvField.Location = New System.Drawing.Point(784, 185)
		Me.DgvField.Name = C_DGVF
		Me.DgvField.RowTemplate.Height = 21
		Me.DgvField.Size = New System.Drawing.Size(238, 459)
		Me.DgvField.TabIndex = 14
		'
		'DgvSetting
		'
		Me.DgvSetting.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
		Me.DgvSetting.Location = New System.Drawing.Point(13, 185)
		Me.DgvSetting.Name = C_DGVS
		Me.DgvSetting.RowTemplate.Height = 21
		Me.DgvSetting.Size = New System.Drawing.Size(762, 459)
		Me.DgvSetting.TabIndex = 13
		'
		'fSLinkageField
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(7!, 17!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(1033, 661)
		Me.Controls.Add(Me.TextLinkageAlertTime)
		Me.Controls.Add(Me.LabelLinkageAlertTime)
		Me.Controls.Add(Me.ComboLinkageTimeStampField)
		Me.Controls.Add(Me.LabelLinkageTimeStampField)
		Me.Controls.Add(Me.TextLinkageComment)
		Me.Controls.Add(Me.LabelLinkageComment)
		Me.Controls.Add(Me.ComboLinkageHeader)
		Me.Controls.Add(Me.LabelLinkageHeader)
		Me.Controls.Add(Me.ComboLinkageWriting)
		Me.Controls.Add(Me.LabelLinkageWriting)
		Me.Controls.Add(Me.ComboLinkageTimeStamp)
		Me.Controls.Add(Me.LabelLinkageTimeStamp)
		Me.Controls.Add(Me.ComboLinkageCode)
		Me.Controls.Add(Me.LabelLinkageCode)
		Me.Controls.Add(Me.ButtonLinkagePath)
		Me.Controls.Add(Me.ComboLinkageTextDelimiter)
		Me.Controls.Add(Me.LabelLinkageTextDelimiter)
		Me.Controls.Add(Me.ComboLinkageFieldDelimiter)
		Me.Controls.Add(Me.LabelLinkageFieldDelimiter)
		Me.Controls.Add(Me.LabelLinkageType)
		Me.Controls.Add(Me.ComboLinkageType)
		Me.Controls.Add(Me.TextLinkagePath)
		Me.Controls.Add(Me.LabelLinkagePath)
		Me.Controls.Add(Me.TextLinkageName)
		Me.Controls.Add(Me.LabelLinkageName)
		Me.Controls.Add(Me.TextLinkageNo)
		Me.Controls.Add(Me.LabelLinkageNo)
		Me.Controls.Add(Me.fncMenu)
		Me.Controls.Add(Me.DgvField)
		Me.Controls.Add(Me.DgvSetting)
		Me.Controls.Add(Me.LabelField)
		Me.Controls.Add(Me.LabelSettingGrid)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("メイリオ", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
		Me.KeyPreview = true
		Me.Location = New System.Drawing.Point(3, 49)
		Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
		Me.MaximizeBox = false
		Me.MinimizeBox = false
		Me.Name = "fSLinkageField"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowIcon = false
		Me.ShowInTaskbar = false
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "出力データ設定"
		CType(Me.DgvField,System.ComponentModel.ISupportInitialize).EndInit
		CType(Me.DgvSetting,System.ComponentModel.ISupportInitialize).EndInit
		Me.ResumeLayout(false)
		Me.PerformLayout
		
End Sub
	Public WithEvents LabelSettingGrid As System.Windows.Forms.Label
	Friend WithEvents DgvSetting As SyreVex.CS_DATAGRIDVIEW
	Friend WithEvents DgvField As SyreVex.CS_DATAGRIDVIEW
	Friend WithEvents fncMenu As System.Windows.Forms.MenuStrip
	Public WithEvents LabelLinkageNo As System.Windows.Forms.Label
	Friend WithEvents TextLinkageNo As System.Windows.Forms.TextBox
	Friend WithEvents TextLinkageName As System.Windows.Forms.TextBox
	Public WithEvents LabelLinkageName As System.Windows.Forms.Label
	Friend WithEvents TextLinkagePath As System.Windows.Forms.TextBox
	Public WithEvents LabelLinkagePath As System.Windows.Forms.Label
    Public WithEvents ComboLinkageType As ComboBox
    Public WithEvents LabelLinkageType As Label
    Public WithEvents LabelLinkageFieldDelimiter As Label
    Public WithEvents ComboLinkageFieldDelimiter As ComboBox
    Public WithEvents ComboLinkageTextDelimiter As ComboBox
    Public WithEvents LabelLinkageTextDelimiter As Label
    Friend WithEvents ButtonLinkagePath As Button
    Public WithEvents ComboLinkageCode As ComboBox
    Public WithEvents LabelLinkageCode As Label
    Public WithEvents ComboLinkageTimeStamp As ComboBox
    Public WithEvents LabelLinkageTimeStamp As Label
    Public WithEvents ComboLinkageWriting As ComboBox
    Public WithEvents LabelLinkageWriting As Label
    Public WithEvents ComboLinkageHeader As ComboBox
    Public WithEvents LabelLinkageHeader As Label
    Friend WithEvents TextLinkageComment As TextBox
    Public WithEvents LabelLinkageComment As Label
    Public WithEvents ComboLinkageTimeStampField As ComboBox
    Public WithEvents LabelLinkageTimeStampField As Label
    Friend WithEvents TextLinkageAlertTime As TextBox
    Public WithEvents LabelLinkageAlertTime As Label
#End Region
End Class
