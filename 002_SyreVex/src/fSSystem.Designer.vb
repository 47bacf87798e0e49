<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fSSystem
#Region "Windows フォーム デザイナで生成されたコード "
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()
        'フォームに必要なコンポーネント呼び出し
        InitializeComponent()
    End Sub
    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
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
    Public WithEvents checkPrintStop As System.Windows.Forms.CheckBox
	Public WithEvents gruopFont As System.Windows.Forms.GroupBox
	Public WithEvents buttonDataFolder As System.Windows.Forms.Button
    Public WithEvents textDataFolder As System.Windows.Forms.TextBox
    Public WithEvents labelDataFolder As System.Windows.Forms.Label
    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。
    'コード エディタを使って変更しないでください。
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.checkPrintStop = New System.Windows.Forms.CheckBox
		Me.gruopFont = New System.Windows.Forms.GroupBox
		Me.labelFontReference = New System.Windows.Forms.Label
		Me.labelFontPrintMenu = New System.Windows.Forms.Label
		Me.labelFontList = New System.Windows.Forms.Label
		Me.labelFontCard = New System.Windows.Forms.Label
		Me.comboReferenceFontSize = New System.Windows.Forms.ComboBox
		Me.comboReferenceFontName = New System.Windows.Forms.ComboBox
		Me.comboPMenuFontSize = New System.Windows.Forms.ComboBox
		Me.comboPMenuFontName = New System.Windows.Forms.ComboBox
		Me.comboListFontSize = New System.Windows.Forms.ComboBox
		Me.comboListFontName = New System.Windows.Forms.ComboBox
		Me.comboCardFontSize = New System.Windows.Forms.ComboBox
		Me.comboCardFontName = New System.Windows.Forms.ComboBox
		Me.labelFontFunction = New System.Windows.Forms.Label
		Me.comboFunctionFontSize = New System.Windows.Forms.ComboBox
		Me.comboFunctionFontName = New System.Windows.Forms.ComboBox
		Me.labelFontMenu = New System.Windows.Forms.Label
		Me.comboMenuFontSize = New System.Windows.Forms.ComboBox
		Me.comboMenuFontName = New System.Windows.Forms.ComboBox
		Me.buttonDataFolder = New System.Windows.Forms.Button
		Me.textDataFolder = New System.Windows.Forms.TextBox
		Me.labelDataFolder = New System.Windows.Forms.Label
		Me.buttonBackupFolder = New System.Windows.Forms.Button
		Me.textBackupFolder = New System.Windows.Forms.TextBox
		Me.labelBackupFolder = New System.Windows.Forms.Label
		Me.buttonBackImage = New System.Windows.Forms.Button
		Me.textBackImage = New System.Windows.Forms.TextBox
		Me.labelBackImage = New System.Windows.Forms.Label
		Me.textBackupCount = New System.Windows.Forms.TextBox
		Me.labelBackupCount = New System.Windows.Forms.Label
		Me.groupMenuColor = New System.Windows.Forms.GroupBox
		Me.textColorNewData = New System.Windows.Forms.TextBox
		Me.labelColorNewData = New System.Windows.Forms.Label
		Me.textColorSetting = New System.Windows.Forms.TextBox
		Me.labelColorSetting = New System.Windows.Forms.Label
		Me.textColorSupport = New System.Windows.Forms.TextBox
		Me.labelColorSupport = New System.Windows.Forms.Label
		Me.textColorMain = New System.Windows.Forms.TextBox
		Me.labelColorMain = New System.Windows.Forms.Label
		Me.checkPreviewMenu = New System.Windows.Forms.CheckBox
		Me.buttonOK = New System.Windows.Forms.Button
		Me.buttonCancel = New System.Windows.Forms.Button
		Me.buttonDefault = New System.Windows.Forms.Button
		Me.checkBlankLine = New System.Windows.Forms.CheckBox
		Me.checkUpdate = New System.Windows.Forms.CheckBox
		Me.checkYbcode = New System.Windows.Forms.CheckBox
		Me.checkSaveComplet = New System.Windows.Forms.CheckBox
		Me.comboPreviewSize = New System.Windows.Forms.ComboBox
		Me.labelPreviewSize = New System.Windows.Forms.Label
		Me.checkAppEnd = New System.Windows.Forms.CheckBox
		Me.labelPrintMenu = New System.Windows.Forms.Label
		Me.comboPrintMenu = New System.Windows.Forms.ComboBox
		Me.labelCloseBackup = New System.Windows.Forms.Label
		Me.comboCloseBackup = New System.Windows.Forms.ComboBox
		Me.CheckWindowMax = New System.Windows.Forms.CheckBox
		Me.labelMainMenu = New System.Windows.Forms.Label
		Me.comboMainMenu = New System.Windows.Forms.ComboBox
		Me.checkPsetNocheck = New System.Windows.Forms.CheckBox
		Me.checkPsetNoCopy = New System.Windows.Forms.CheckBox
		Me.checkTextBoxClick = New System.Windows.Forms.CheckBox
		Me.checkReferenceFind = New System.Windows.Forms.CheckBox
		Me.checkCustomerBar = New System.Windows.Forms.CheckBox
		Me.LabelDMProcess = New System.Windows.Forms.Label
		Me.ComboDMProcess = New System.Windows.Forms.ComboBox
		Me.gruopFont.SuspendLayout()
		Me.groupMenuColor.SuspendLayout()
		Me.SuspendLayout()
		'
		'checkPrintStop
		'
		Me.checkPrintStop.AutoSize = True
		Me.checkPrintStop.BackColor = System.Drawing.SystemColors.Control
		Me.checkPrintStop.Cursor = System.Windows.Forms.Cursors.Default
		Me.checkPrintStop.ForeColor = System.Drawing.SystemColors.ControlText
		Me.checkPrintStop.Location = New System.Drawing.Point(189, 350)
		Me.checkPrintStop.Name = "checkPrintStop"
		Me.checkPrintStop.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.checkPrintStop.Size = New System.Drawing.Size(74, 17)
		Me.checkPrintStop.TabIndex = 39
		Me.checkPrintStop.Tag = "2"
		Me.checkPrintStop.Text = "印刷監視"
		Me.checkPrintStop.UseVisualStyleBackColor = False
		'
		'gruopFont
		'
		Me.gruopFont.AutoSize = True
		Me.gruopFont.BackColor = System.Drawing.SystemColors.Control
		Me.gruopFont.Controls.Add(Me.labelFontReference)
		Me.gruopFont.Controls.Add(Me.labelFontPrintMenu)
		Me.gruopFont.Controls.Add(Me.labelFontList)
		Me.gruopFont.Controls.Add(Me.labelFontCard)
		Me.gruopFont.Controls.Add(Me.comboReferenceFontSize)
		Me.gruopFont.Controls.Add(Me.comboReferenceFontName)
		Me.gruopFont.Controls.Add(Me.comboPMenuFontSize)
		Me.gruopFont.Controls.Add(Me.comboPMenuFontName)
		Me.gruopFont.Controls.Add(Me.comboListFontSize)
		Me.gruopFont.Controls.Add(Me.comboListFontName)
		Me.gruopFont.Controls.Add(Me.comboCardFontSize)
		Me.gruopFont.Controls.Add(Me.comboCardFontName)
		Me.gruopFont.Controls.Add(Me.labelFontFunction)
		Me.gruopFont.Controls.Add(Me.comboFunctionFontSize)
		Me.gruopFont.Controls.Add(Me.comboFunctionFontName)
		Me.gruopFont.Controls.Add(Me.labelFontMenu)
		Me.gruopFont.Controls.Add(Me.comboMenuFontSize)
		Me.gruopFont.Controls.Add(Me.comboMenuFontName)
		Me.gruopFont.ForeColor = System.Drawing.SystemColors.ControlText
		Me.gruopFont.Location = New System.Drawing.Point(27, 81)
		Me.gruopFont.Margin = New System.Windows.Forms.Padding(0)
		Me.gruopFont.Name = "gruopFont"
		Me.gruopFont.Padding = New System.Windows.Forms.Padding(0)
		Me.gruopFont.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.gruopFont.Size = New System.Drawing.Size(672, 160)
		Me.gruopFont.TabIndex = 5
		Me.gruopFont.TabStop = False
		Me.gruopFont.Tag = "0"
		Me.gruopFont.Text = "フォント設定"
		'
		'labelFontReference
		'
		Me.labelFontReference.AutoSize = True
		Me.labelFontReference.BackColor = System.Drawing.SystemColors.Control
		Me.labelFontReference.Cursor = System.Windows.Forms.Cursors.Default
		Me.labelFontReference.ForeColor = System.Drawing.SystemColors.ControlText
		Me.labelFontReference.Location = New System.Drawing.Point(366, 102)
		Me.labelFontReference.Name = "labelFontReference"
		Me.labelFontReference.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.labelFontReference.Size = New System.Drawing.Size(52, 13)
		Me.labelFontReference.TabIndex = 45
		Me.labelFontReference.Tag = "0"
		Me.labelFontReference.Text = "ダイアログ"
		Me.labelFontReference.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		'
		'labelFontPrintMenu
		'
		Me.labelFontPrintMenu.AutoSize = True
		Me.labelFontPrintMenu.BackColor = System.Drawing.SystemColors.Control
		Me.labelFontPrintMenu.Cursor = System.Windows.Forms.Cursors.Default
		Me.labelFontPrintMenu.ForeColor = System.Drawing.SystemColors.ControlText
		Me.labelFontPrintMenu.Location = New System.Drawing.Point(26, 102)
		Me.labelFontPrintMenu.Name = "labelFontPrintMenu"
		Me.labelFontPrintMenu.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.labelFontPrintMenu.Size = New System.Drawing.Size(66, 13)
		Me.labelFontPrintMenu.TabIndex = 44
		Me.labelFontPrintMenu.Tag = "0"
		Me.labelFontPrintMenu.Text = "印刷メニュー"
		Me.labelFontPrintMenu.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		'
		'labelFontList
		'
		Me.labelFontList.AutoSize = True
		Me.labelFontList.BackColor = System.Drawing.SystemColors.Control
		Me.labelFontList.Cursor = System.Windows.Forms.Cursors.Default
		Me.labelFontList.ForeColor = System.Drawing.SystemColors.ControlText
		Me.labelFontList.Location = New System.Drawing.Point(363, 59)
		Me.labelFontList.Name = "labelFontList"
		Me.labelFontList.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.labelFontList.Size = New System.Drawing.Size(55, 13)
		Me.labelFontList.TabIndex = 43
		Me.labelFontList.Tag = "0"
		Me.labelFontList.Text = "一覧表示"
		Me.labelFontList.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		'
		'labelFontCard
		'
		Me.labelFontCard.AutoSize = True
		Me.labelFontCard.BackColor = System.Drawing.SystemColors.Control
		Me.labelFontCard.Cursor = System.Windows.Forms.Cursors.Default
		Me.labelFontCard.ForeColor = System.Drawing.SystemColors.ControlText
		Me.labelFontCard.Location = New System.Drawing.Point(26, 59)
		Me.labelFontCard.Name = "labelFontCard"
		Me.labelFontCard.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.labelFontCard.Size = New System.Drawing.Size(59, 13)
		Me.labelFontCard.TabIndex = 42
		Me.labelFontCard.Tag = "0"
		Me.labelFontCard.Text = "カード画面"
		Me.labelFontCard.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		'
		'comboReferenceFontSize
		'
		Me.comboReferenceFontSize.FormattingEnabled = True
		Me.comboReferenceFontSize.Location = New System.Drawing.Point(594, 117)
		Me.comboReferenceFontSize.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
		Me.comboReferenceFontSize.Name = "comboReferenceFontSize"
		Me.comboReferenceFontSize.Size = New System.Drawing.Size(45, 21)
		Me.comboReferenceFontSize.TabIndex = 41
		'
		'comboReferenceFontName
		'
		Me.comboReferenceFontName.FormattingEnabled = True
		Me.comboReferenceFontName.Location = New System.Drawing.Point(366, 117)
		Me.comboReferenceFontName.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
		Me.comboReferenceFontName.Name = "comboReferenceFontName"
		Me.comboReferenceFontName.Size = New System.Drawing.Size(224, 21)
		Me.comboReferenceFontName.TabIndex = 40
		'
		'comboPMenuFontSize
		'
		Me.comboPMenuFontSize.FormattingEnabled = True
		Me.comboPMenuFontSize.Location = New System.Drawing.Point(257, 117)
		Me.comboPMenuFontSize.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
		Me.comboPMenuFontSize.Name = "comboPMenuFontSize"
		Me.comboPMenuFontSize.Size = New System.Drawing.Size(45, 21)
		Me.comboPMenuFontSize.TabIndex = 39
		'
		'comboPMenuFontName
		'
		Me.comboPMenuFontName.FormattingEnabled = True
		Me.comboPMenuFontName.Location = New System.Drawing.Point(29, 117)
		Me.comboPMenuFontName.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
		Me.comboPMenuFontName.Name = "comboPMenuFontName"
		Me.comboPMenuFontName.Size = New System.Drawing.Size(224, 21)
		Me.comboPMenuFontName.TabIndex = 38
		'
		'comboListFontSize
		'
		Me.comboListFontSize.FormattingEnabled = True
		Me.comboListFontSize.Location = New System.Drawing.Point(594, 74)
		Me.comboListFontSize.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
		Me.comboListFontSize.Name = "comboListFontSize"
		Me.comboListFontSize.Size = New System.Drawing.Size(45, 21)
		Me.comboListFontSize.TabIndex = 37
		'
		'comboListFontName
		'
		Me.comboListFontName.FormattingEnabled = True
		Me.comboListFontName.Location = New System.Drawing.Point(366, 74)
		Me.comboListFontName.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
		Me.comboListFontName.Name = "comboListFontName"
		Me.comboListFontName.Size = New System.Drawing.Size(224, 21)
		Me.comboListFontName.TabIndex = 36
		'
		'comboCardFontSize
		'
		Me.comboCardFontSize.FormattingEnabled = True
		Me.comboCardFontSize.Location = New System.Drawing.Point(257, 74)
		Me.comboCardFontSize.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
		Me.comboCardFontSize.Name = "comboCardFontSize"
		Me.comboCardFontSize.Size = New System.Drawing.Size(45, 21)
		Me.comboCardFontSize.TabIndex = 35
		'
		'comboCardFontName
		'
		Me.comboCardFontName.FormattingEnabled = True
		Me.comboCardFontName.Location = New System.Drawing.Point(29, 74)
		Me.comboCardFontName.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
		Me.comboCardFontName.Name = "comboCardFontName"
		Me.comboCardFontName.Size = New System.Drawing.Size(224, 21)
		Me.comboCardFontName.TabIndex = 34
		'
		'labelFontFunction
		'
		Me.labelFontFunction.AutoSize = True
		Me.labelFontFunction.BackColor = System.Drawing.SystemColors.Control
		Me.labelFontFunction.Cursor = System.Windows.Forms.Cursors.Default
		Me.labelFontFunction.ForeColor = System.Drawing.SystemColors.ControlText
		Me.labelFontFunction.Location = New System.Drawing.Point(363, 18)
		Me.labelFontFunction.Name = "labelFontFunction"
		Me.labelFontFunction.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.labelFontFunction.Size = New System.Drawing.Size(64, 13)
		Me.labelFontFunction.TabIndex = 33
		Me.labelFontFunction.Tag = "0"
		Me.labelFontFunction.Text = "ファンクション"
		Me.labelFontFunction.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		'
		'comboFunctionFontSize
		'
		Me.comboFunctionFontSize.FormattingEnabled = True
		Me.comboFunctionFontSize.Location = New System.Drawing.Point(594, 34)
		Me.comboFunctionFontSize.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
		Me.comboFunctionFontSize.Name = "comboFunctionFontSize"
		Me.comboFunctionFontSize.Size = New System.Drawing.Size(45, 21)
		Me.comboFunctionFontSize.TabIndex = 32
		'
		'comboFunctionFontName
		'
		Me.comboFunctionFontName.FormattingEnabled = True
		Me.comboFunctionFontName.Location = New System.Drawing.Point(366, 34)
		Me.comboFunctionFontName.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
		Me.comboFunctionFontName.Name = "comboFunctionFontName"
		Me.comboFunctionFontName.Size = New System.Drawing.Size(224, 21)
		Me.comboFunctionFontName.TabIndex = 31
		'
		'labelFontMenu
		'
		Me.labelFontMenu.AutoSize = True
		Me.labelFontMenu.BackColor = System.Drawing.SystemColors.Control
		Me.labelFontMenu.Cursor = System.Windows.Forms.Cursors.Default
		Me.labelFontMenu.ForeColor = System.Drawing.SystemColors.ControlText
		Me.labelFontMenu.Location = New System.Drawing.Point(26, 18)
		Me.labelFontMenu.Name = "labelFontMenu"
		Me.labelFontMenu.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.labelFontMenu.Size = New System.Drawing.Size(42, 13)
		Me.labelFontMenu.TabIndex = 30
		Me.labelFontMenu.Tag = "0"
		Me.labelFontMenu.Text = "メニュー"
		Me.labelFontMenu.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		'
		'comboMenuFontSize
		'
		Me.comboMenuFontSize.FormattingEnabled = True
		Me.comboMenuFontSize.Location = New System.Drawing.Point(257, 34)
		Me.comboMenuFontSize.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
		Me.comboMenuFontSize.Name = "comboMenuFontSize"
		Me.comboMenuFontSize.Size = New System.Drawing.Size(45, 21)
		Me.comboMenuFontSize.TabIndex = 1
		'
		'comboMenuFontName
		'
		Me.comboMenuFontName.FormattingEnabled = True
		Me.comboMenuFontName.Location = New System.Drawing.Point(29, 34)
		Me.comboMenuFontName.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
		Me.comboMenuFontName.Name = "comboMenuFontName"
		Me.comboMenuFontName.Size = New System.Drawing.Size(224, 21)
		Me.comboMenuFontName.TabIndex = 0
		'
		'buttonDataFolder
		'
		Me.buttonDataFolder.AutoSize = True
		Me.buttonDataFolder.BackColor = System.Drawing.SystemColors.Control
		Me.buttonDataFolder.Cursor = System.Windows.Forms.Cursors.Default
		Me.buttonDataFolder.ForeColor = System.Drawing.SystemColors.ControlText
		Me.buttonDataFolder.Location = New System.Drawing.Point(650, 10)
		Me.buttonDataFolder.Name = "buttonDataFolder"
		Me.buttonDataFolder.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.buttonDataFolder.Size = New System.Drawing.Size(49, 27)
		Me.buttonDataFolder.TabIndex = 2
		Me.buttonDataFolder.TabStop = False
		Me.buttonDataFolder.Text = "参照"
		Me.buttonDataFolder.UseVisualStyleBackColor = False
		'
		'textDataFolder
		'
		Me.textDataFolder.AcceptsReturn = True
		Me.textDataFolder.BackColor = System.Drawing.SystemColors.Window
		Me.textDataFolder.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.textDataFolder.ForeColor = System.Drawing.SystemColors.WindowText
		Me.textDataFolder.ImeMode = System.Windows.Forms.ImeMode.Off
		Me.textDataFolder.Location = New System.Drawing.Point(141, 9)
		Me.textDataFolder.MaxLength = 0
		Me.textDataFolder.Name = "textDataFolder"
		Me.textDataFolder.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.textDataFolder.Size = New System.Drawing.Size(504, 20)
		Me.textDataFolder.TabIndex = 0
		'
		'labelDataFolder
		'
		Me.labelDataFolder.AutoSize = True
		Me.labelDataFolder.BackColor = System.Drawing.SystemColors.Control
		Me.labelDataFolder.Cursor = System.Windows.Forms.Cursors.Default
		Me.labelDataFolder.ForeColor = System.Drawing.SystemColors.ControlText
		Me.labelDataFolder.Location = New System.Drawing.Point(10, 12)
		Me.labelDataFolder.Name = "labelDataFolder"
		Me.labelDataFolder.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.labelDataFolder.Size = New System.Drawing.Size(70, 13)
		Me.labelDataFolder.TabIndex = 0
		Me.labelDataFolder.Tag = "0"
		Me.labelDataFolder.Text = "データフォルダ"
		'
		'buttonBackupFolder
		'
		Me.buttonBackupFolder.AutoSize = True
		Me.buttonBackupFolder.BackColor = System.Drawing.SystemColors.Control
		Me.buttonBackupFolder.Cursor = System.Windows.Forms.Cursors.Default
		Me.buttonBackupFolder.ForeColor = System.Drawing.SystemColors.ControlText
		Me.buttonBackupFolder.Location = New System.Drawing.Point(467, 33)
		Me.buttonBackupFolder.Name = "buttonBackupFolder"
		Me.buttonBackupFolder.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.buttonBackupFolder.Size = New System.Drawing.Size(49, 27)
		Me.buttonBackupFolder.TabIndex = 17
		Me.buttonBackupFolder.TabStop = False
		Me.buttonBackupFolder.Text = "参照"
		Me.buttonBackupFolder.UseVisualStyleBackColor = False
		'
		'textBackupFolder
		'
		Me.textBackupFolder.AcceptsReturn = True
		Me.textBackupFolder.BackColor = System.Drawing.SystemColors.Window
		Me.textBackupFolder.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.textBackupFolder.ForeColor = System.Drawing.SystemColors.WindowText
		Me.textBackupFolder.ImeMode = System.Windows.Forms.ImeMode.Off
		Me.textBackupFolder.Location = New System.Drawing.Point(141, 34)
		Me.textBackupFolder.MaxLength = 0
		Me.textBackupFolder.Name = "textBackupFolder"
		Me.textBackupFolder.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.textBackupFolder.Size = New System.Drawing.Size(321, 20)
		Me.textBackupFolder.TabIndex = 1
		'
		'labelBackupFolder
		'
		Me.labelBackupFolder.AutoSize = True
		Me.labelBackupFolder.BackColor = System.Drawing.SystemColors.Control
		Me.labelBackupFolder.Cursor = System.Windows.Forms.Cursors.Default
		Me.labelBackupFolder.ForeColor = System.Drawing.SystemColors.ControlText
		Me.labelBackupFolder.Location = New System.Drawing.Point(10, 37)
		Me.labelBackupFolder.Name = "labelBackupFolder"
		Me.labelBackupFolder.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.labelBackupFolder.Size = New System.Drawing.Size(92, 13)
		Me.labelBackupFolder.TabIndex = 15
		Me.labelBackupFolder.Tag = "0"
		Me.labelBackupFolder.Text = "バックアップフォルダ"
		'
		'buttonBackImage
		'
		Me.buttonBackImage.AutoSize = True
		Me.buttonBackImage.BackColor = System.Drawing.SystemColors.Control
		Me.buttonBackImage.Cursor = System.Windows.Forms.Cursors.Default
		Me.buttonBackImage.ForeColor = System.Drawing.SystemColors.ControlText
		Me.buttonBackImage.Location = New System.Drawing.Point(650, 60)
		Me.buttonBackImage.Name = "buttonBackImage"
		Me.buttonBackImage.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.buttonBackImage.Size = New System.Drawing.Size(49, 27)
		Me.buttonBackImage.TabIndex = 23
		Me.buttonBackImage.TabStop = False
		Me.buttonBackImage.Text = "参照"
		Me.buttonBackImage.UseVisualStyleBackColor = False
		'
		'textBackImage
		'
		Me.textBackImage.AcceptsReturn = True
		Me.textBackImage.BackColor = System.Drawing.SystemColors.Window
		Me.textBackImage.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.textBackImage.ForeColor = System.Drawing.SystemColors.WindowText
		Me.textBackImage.ImeMode = System.Windows.Forms.ImeMode.Off
		Me.textBackImage.Location = New System.Drawing.Point(141, 59)
		Me.textBackImage.MaxLength = 0
		Me.textBackImage.Name = "textBackImage"
		Me.textBackImage.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.textBackImage.Size = New System.Drawing.Size(504, 20)
		Me.textBackImage.TabIndex = 3
		'
		'labelBackImage
		'
		Me.labelBackImage.AutoSize = True
		Me.labelBackImage.BackColor = System.Drawing.SystemColors.Control
		Me.labelBackImage.Cursor = System.Windows.Forms.Cursors.Default
		Me.labelBackImage.ForeColor = System.Drawing.SystemColors.ControlText
		Me.labelBackImage.Location = New System.Drawing.Point(10, 61)
		Me.labelBackImage.Name = "labelBackImage"
		Me.labelBackImage.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.labelBackImage.Size = New System.Drawing.Size(102, 13)
		Me.labelBackImage.TabIndex = 21
		Me.labelBackImage.Tag = "0"
		Me.labelBackImage.Text = "背景イメージファイル"
		'
		'textBackupCount
		'
		Me.textBackupCount.AcceptsReturn = True
		Me.textBackupCount.BackColor = System.Drawing.SystemColors.Window
		Me.textBackupCount.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.textBackupCount.ForeColor = System.Drawing.SystemColors.WindowText
		Me.textBackupCount.ImeMode = System.Windows.Forms.ImeMode.Off
		Me.textBackupCount.Location = New System.Drawing.Point(606, 33)
		Me.textBackupCount.MaxLength = 0
		Me.textBackupCount.Name = "textBackupCount"
		Me.textBackupCount.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.textBackupCount.Size = New System.Drawing.Size(39, 20)
		Me.textBackupCount.TabIndex = 2
		Me.textBackupCount.Text = "1"
		Me.textBackupCount.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
		'
		'labelBackupCount
		'
		Me.labelBackupCount.AutoSize = True
		Me.labelBackupCount.BackColor = System.Drawing.SystemColors.Control
		Me.labelBackupCount.Cursor = System.Windows.Forms.Cursors.Default
		Me.labelBackupCount.ForeColor = System.Drawing.SystemColors.ControlText
		Me.labelBackupCount.Location = New System.Drawing.Point(557, 36)
		Me.labelBackupCount.Name = "labelBackupCount"
		Me.labelBackupCount.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.labelBackupCount.Size = New System.Drawing.Size(43, 13)
		Me.labelBackupCount.TabIndex = 27
		Me.labelBackupCount.Tag = "0"
		Me.labelBackupCount.Text = "保存数"
		'
		'groupMenuColor
		'
		Me.groupMenuColor.AutoSize = True
		Me.groupMenuColor.BackColor = System.Drawing.SystemColors.Control
		Me.groupMenuColor.Controls.Add(Me.textColorNewData)
		Me.groupMenuColor.Controls.Add(Me.labelColorNewData)
		Me.groupMenuColor.Controls.Add(Me.textColorSetting)
		Me.groupMenuColor.Controls.Add(Me.labelColorSetting)
		Me.groupMenuColor.Controls.Add(Me.textColorSupport)
		Me.groupMenuColor.Controls.Add(Me.labelColorSupport)
		Me.groupMenuColor.Controls.Add(Me.textColorMain)
		Me.groupMenuColor.Controls.Add(Me.labelColorMain)
		Me.groupMenuColor.ForeColor = System.Drawing.SystemColors.ControlText
		Me.groupMenuColor.Location = New System.Drawing.Point(27, 238)
		Me.groupMenuColor.Margin = New System.Windows.Forms.Padding(0)
		Me.groupMenuColor.Name = "groupMenuColor"
		Me.groupMenuColor.Padding = New System.Windows.Forms.Padding(0)
		Me.groupMenuColor.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.groupMenuColor.Size = New System.Drawing.Size(315, 63)
		Me.groupMenuColor.TabIndex = 9
		Me.groupMenuColor.TabStop = False
		Me.groupMenuColor.Tag = "0"
		Me.groupMenuColor.Text = "背景色"
		'
		'textColorNewData
		'
		Me.textColorNewData.AcceptsReturn = True
		Me.textColorNewData.BackColor = System.Drawing.SystemColors.Control
		Me.textColorNewData.Cursor = System.Windows.Forms.Cursors.Default
		Me.textColorNewData.ForeColor = System.Drawing.SystemColors.WindowText
		Me.textColorNewData.ImeMode = System.Windows.Forms.ImeMode.Off
		Me.textColorNewData.Location = New System.Drawing.Point(247, 21)
		Me.textColorNewData.MaxLength = 0
		Me.textColorNewData.Name = "textColorNewData"
		Me.textColorNewData.ReadOnly = True
		Me.textColorNewData.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.textColorNewData.Size = New System.Drawing.Size(22, 20)
		Me.textColorNewData.TabIndex = 36
		Me.textColorNewData.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
		'
		'labelColorNewData
		'
		Me.labelColorNewData.AutoSize = True
		Me.labelColorNewData.BackColor = System.Drawing.SystemColors.Control
		Me.labelColorNewData.Cursor = System.Windows.Forms.Cursors.Default
		Me.labelColorNewData.ForeColor = System.Drawing.SystemColors.ControlText
		Me.labelColorNewData.Location = New System.Drawing.Point(191, 24)
		Me.labelColorNewData.Name = "labelColorNewData"
		Me.labelColorNewData.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.labelColorNewData.Size = New System.Drawing.Size(59, 13)
		Me.labelColorNewData.TabIndex = 35
		Me.labelColorNewData.Tag = "0"
		Me.labelColorNewData.Text = "新規データ"
		Me.labelColorNewData.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		'
		'textColorSetting
		'
		Me.textColorSetting.AcceptsReturn = True
		Me.textColorSetting.BackColor = System.Drawing.SystemColors.Control
		Me.textColorSetting.Cursor = System.Windows.Forms.Cursors.Default
		Me.textColorSetting.ForeColor = System.Drawing.SystemColors.WindowText
		Me.textColorSetting.ImeMode = System.Windows.Forms.ImeMode.Off
		Me.textColorSetting.Location = New System.Drawing.Point(164, 21)
		Me.textColorSetting.MaxLength = 0
		Me.textColorSetting.Name = "textColorSetting"
		Me.textColorSetting.ReadOnly = True
		Me.textColorSetting.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.textColorSetting.Size = New System.Drawing.Size(22, 20)
		Me.textColorSetting.TabIndex = 34
		Me.textColorSetting.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
		'
		'labelColorSetting
		'
		Me.labelColorSetting.AutoSize = True
		Me.labelColorSetting.BackColor = System.Drawing.SystemColors.Control
		Me.labelColorSetting.Cursor = System.Windows.Forms.Cursors.Default
		Me.labelColorSetting.ForeColor = System.Drawing.SystemColors.ControlText
		Me.labelColorSetting.Location = New System.Drawing.Point(133, 23)
		Me.labelColorSetting.Name = "labelColorSetting"
		Me.labelColorSetting.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.labelColorSetting.Size = New System.Drawing.Size(31, 13)
		Me.labelColorSetting.TabIndex = 33
		Me.labelColorSetting.Tag = "0"
		Me.labelColorSetting.Text = "設定"
		Me.labelColorSetting.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		'
		'textColorSupport
		'
		Me.textColorSupport.AcceptsReturn = True
		Me.textColorSupport.BackColor = System.Drawing.SystemColors.Control
		Me.textColorSupport.Cursor = System.Windows.Forms.Cursors.Default
		Me.textColorSupport.ForeColor = System.Drawing.SystemColors.WindowText
		Me.textColorSupport.ImeMode = System.Windows.Forms.ImeMode.Off
		Me.textColorSupport.Location = New System.Drawing.Point(102, 21)
		Me.textColorSupport.MaxLength = 0
		Me.textColorSupport.Name = "textColorSupport"
		Me.textColorSupport.ReadOnly = True
		Me.textColorSupport.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.textColorSupport.Size = New System.Drawing.Size(22, 20)
		Me.textColorSupport.TabIndex = 32
		Me.textColorSupport.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
		'
		'labelColorSupport
		'
		Me.labelColorSupport.AutoSize = True
		Me.labelColorSupport.BackColor = System.Drawing.SystemColors.Control
		Me.labelColorSupport.Cursor = System.Windows.Forms.Cursors.Default
		Me.labelColorSupport.ForeColor = System.Drawing.SystemColors.ControlText
		Me.labelColorSupport.Location = New System.Drawing.Point(72, 23)
		Me.labelColorSupport.Name = "labelColorSupport"
		Me.labelColorSupport.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.labelColorSupport.Size = New System.Drawing.Size(31, 13)
		Me.labelColorSupport.TabIndex = 31
		Me.labelColorSupport.Tag = "0"
		Me.labelColorSupport.Text = "補助"
		Me.labelColorSupport.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		'
		'textColorMain
		'
		Me.textColorMain.AcceptsReturn = True
		Me.textColorMain.BackColor = System.Drawing.SystemColors.Control
		Me.textColorMain.Cursor = System.Windows.Forms.Cursors.Default
		Me.textColorMain.ForeColor = System.Drawing.SystemColors.WindowText
		Me.textColorMain.ImeMode = System.Windows.Forms.ImeMode.Off
		Me.textColorMain.Location = New System.Drawing.Point(41, 21)
		Me.textColorMain.MaxLength = 0
		Me.textColorMain.Name = "textColorMain"
		Me.textColorMain.ReadOnly = True
		Me.textColorMain.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.textColorMain.Size = New System.Drawing.Size(22, 20)
		Me.textColorMain.TabIndex = 30
		Me.textColorMain.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
		'
		'labelColorMain
		'
		Me.labelColorMain.AutoSize = True
		Me.labelColorMain.BackColor = System.Drawing.SystemColors.Control
		Me.labelColorMain.Cursor = System.Windows.Forms.Cursors.Default
		Me.labelColorMain.ForeColor = System.Drawing.SystemColors.ControlText
		Me.labelColorMain.Location = New System.Drawing.Point(11, 23)
		Me.labelColorMain.Name = "labelColorMain"
		Me.labelColorMain.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.labelColorMain.Size = New System.Drawing.Size(31, 13)
		Me.labelColorMain.TabIndex = 29
		Me.labelColorMain.Tag = "0"
		Me.labelColorMain.Text = "基本"
		Me.labelColorMain.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		'
		'checkPreviewMenu
		'
		Me.checkPreviewMenu.AutoSize = True
		Me.checkPreviewMenu.BackColor = System.Drawing.SystemColors.Control
		Me.checkPreviewMenu.Checked = True
		Me.checkPreviewMenu.CheckState = System.Windows.Forms.CheckState.Checked
		Me.checkPreviewMenu.Cursor = System.Windows.Forms.Cursors.Default
		Me.checkPreviewMenu.ForeColor = System.Drawing.SystemColors.ControlText
		Me.checkPreviewMenu.Location = New System.Drawing.Point(189, 304)
		Me.checkPreviewMenu.Name = "checkPreviewMenu"
		Me.checkPreviewMenu.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.checkPreviewMenu.Size = New System.Drawing.Size(118, 17)
		Me.checkPreviewMenu.TabIndex = 32
		Me.checkPreviewMenu.Tag = "2"
		Me.checkPreviewMenu.Text = "印刷プレビュー表示"
		Me.checkPreviewMenu.UseVisualStyleBackColor = False
		'
		'buttonOK
		'
		Me.buttonOK.AutoSize = True
		Me.buttonOK.BackColor = System.Drawing.SystemColors.Control
		Me.buttonOK.Cursor = System.Windows.Forms.Cursors.Default
		Me.buttonOK.ForeColor = System.Drawing.SystemColors.ControlText
		Me.buttonOK.Location = New System.Drawing.Point(531, 392)
		Me.buttonOK.Name = "buttonOK"
		Me.buttonOK.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.buttonOK.Size = New System.Drawing.Size(80, 27)
		Me.buttonOK.TabIndex = 92
		Me.buttonOK.Text = "保存"
		Me.buttonOK.UseVisualStyleBackColor = False
		'
		'buttonCancel
		'
		Me.buttonCancel.AutoSize = True
		Me.buttonCancel.BackColor = System.Drawing.SystemColors.Control
		Me.buttonCancel.Cursor = System.Windows.Forms.Cursors.Default
		Me.buttonCancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.buttonCancel.Location = New System.Drawing.Point(623, 392)
		Me.buttonCancel.Name = "buttonCancel"
		Me.buttonCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.buttonCancel.Size = New System.Drawing.Size(80, 27)
		Me.buttonCancel.TabIndex = 93
		Me.buttonCancel.Text = "キャンセル"
		Me.buttonCancel.UseVisualStyleBackColor = False
		'
		'buttonDefault
		'
		Me.buttonDefault.AutoSize = True
		Me.buttonDefault.BackColor = System.Drawing.SystemColors.Control
		Me.buttonDefault.Cursor = System.Windows.Forms.Cursors.Default
		Me.buttonDefault.ForeColor = System.Drawing.SystemColors.ControlText
		Me.buttonDefault.Location = New System.Drawing.Point(437, 392)
		Me.buttonDefault.Name = "buttonDefault"
		Me.buttonDefault.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.buttonDefault.Size = New System.Drawing.Size(80, 27)
		Me.buttonDefault.TabIndex = 91
		Me.buttonDefault.Text = "既定状態"
		Me.buttonDefault.UseVisualStyleBackColor = False
		'
		'checkBlankLine
		'
		Me.checkBlankLine.AutoSize = True
		Me.checkBlankLine.BackColor = System.Drawing.SystemColors.Control
		Me.checkBlankLine.Cursor = System.Windows.Forms.Cursors.Default
		Me.checkBlankLine.ForeColor = System.Drawing.SystemColors.ControlText
		Me.checkBlankLine.Location = New System.Drawing.Point(27, 329)
		Me.checkBlankLine.Name = "checkBlankLine"
		Me.checkBlankLine.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.checkBlankLine.Size = New System.Drawing.Size(158, 17)
		Me.checkBlankLine.TabIndex = 35
		Me.checkBlankLine.Tag = "1"
		Me.checkBlankLine.Text = "データ読込時、空白行削除"
		Me.checkBlankLine.UseVisualStyleBackColor = False
		'
		'checkUpdate
		'
		Me.checkUpdate.AutoSize = True
		Me.checkUpdate.BackColor = System.Drawing.SystemColors.Control
		Me.checkUpdate.Checked = True
		Me.checkUpdate.CheckState = System.Windows.Forms.CheckState.Checked
		Me.checkUpdate.Cursor = System.Windows.Forms.Cursors.Default
		Me.checkUpdate.ForeColor = System.Drawing.SystemColors.ControlText
		Me.checkUpdate.Location = New System.Drawing.Point(189, 329)
		Me.checkUpdate.Name = "checkUpdate"
		Me.checkUpdate.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.checkUpdate.Size = New System.Drawing.Size(103, 17)
		Me.checkUpdate.TabIndex = 36
		Me.checkUpdate.Tag = "2"
		Me.checkUpdate.Text = "アップデート確認"
		Me.checkUpdate.UseVisualStyleBackColor = False
		'
		'checkYbcode
		'
		Me.checkYbcode.AutoSize = True
		Me.checkYbcode.BackColor = System.Drawing.SystemColors.Control
		Me.checkYbcode.Checked = True
		Me.checkYbcode.CheckState = System.Windows.Forms.CheckState.Checked
		Me.checkYbcode.Cursor = System.Windows.Forms.Cursors.Default
		Me.checkYbcode.ForeColor = System.Drawing.SystemColors.ControlText
		Me.checkYbcode.Location = New System.Drawing.Point(313, 329)
		Me.checkYbcode.Name = "checkYbcode"
		Me.checkYbcode.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.checkYbcode.Size = New System.Drawing.Size(98, 17)
		Me.checkYbcode.TabIndex = 37
		Me.checkYbcode.Tag = "2"
		Me.checkYbcode.Text = "郵便辞書確認"
		Me.checkYbcode.UseVisualStyleBackColor = False
		'
		'checkSaveComplet
		'
		Me.checkSaveComplet.AutoSize = True
		Me.checkSaveComplet.BackColor = System.Drawing.SystemColors.Control
		Me.checkSaveComplet.Checked = True
		Me.checkSaveComplet.CheckState = System.Windows.Forms.CheckState.Checked
		Me.checkSaveComplet.Cursor = System.Windows.Forms.Cursors.Default
		Me.checkSaveComplet.ForeColor = System.Drawing.SystemColors.ControlText
		Me.checkSaveComplet.Location = New System.Drawing.Point(27, 350)
		Me.checkSaveComplet.Name = "checkSaveComplet"
		Me.checkSaveComplet.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.checkSaveComplet.Size = New System.Drawing.Size(145, 17)
		Me.checkSaveComplet.TabIndex = 38
		Me.checkSaveComplet.Tag = "1"
		Me.checkSaveComplet.Text = "マスタ保存完了メッセージ"
		Me.checkSaveComplet.UseVisualStyleBackColor = False
		'
		'comboPreviewSize
		'
		Me.comboPreviewSize.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.comboPreviewSize.FormattingEnabled = True
		Me.comboPreviewSize.Location = New System.Drawing.Point(615, 294)
		Me.comboPreviewSize.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
		Me.comboPreviewSize.Name = "comboPreviewSize"
		Me.comboPreviewSize.Size = New System.Drawing.Size(88, 21)
		Me.comboPreviewSize.TabIndex = 33
		'
		'labelPreviewSize
		'
		Me.labelPreviewSize.AutoSize = True
		Me.labelPreviewSize.BackColor = System.Drawing.SystemColors.Control
		Me.labelPreviewSize.Cursor = System.Windows.Forms.Cursors.Default
		Me.labelPreviewSize.ForeColor = System.Drawing.SystemColors.ControlText
		Me.labelPreviewSize.Location = New System.Drawing.Point(531, 297)
		Me.labelPreviewSize.Name = "labelPreviewSize"
		Me.labelPreviewSize.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.labelPreviewSize.Size = New System.Drawing.Size(80, 13)
		Me.labelPreviewSize.TabIndex = 33
		Me.labelPreviewSize.Tag = "0"
		Me.labelPreviewSize.Text = "プレビューサイズ"
		'
		'checkAppEnd
		'
		Me.checkAppEnd.AutoSize = True
		Me.checkAppEnd.BackColor = System.Drawing.SystemColors.Control
		Me.checkAppEnd.Checked = True
		Me.checkAppEnd.CheckState = System.Windows.Forms.CheckState.Checked
		Me.checkAppEnd.Cursor = System.Windows.Forms.Cursors.Default
		Me.checkAppEnd.ForeColor = System.Drawing.SystemColors.ControlText
		Me.checkAppEnd.Location = New System.Drawing.Point(313, 350)
		Me.checkAppEnd.Name = "checkAppEnd"
		Me.checkAppEnd.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.checkAppEnd.Size = New System.Drawing.Size(112, 17)
		Me.checkAppEnd.TabIndex = 40
		Me.checkAppEnd.Tag = "2"
		Me.checkAppEnd.Text = "システム終了確認"
		Me.checkAppEnd.UseVisualStyleBackColor = False
		'
		'labelPrintMenu
		'
		Me.labelPrintMenu.AutoSize = True
		Me.labelPrintMenu.BackColor = System.Drawing.SystemColors.Control
		Me.labelPrintMenu.Cursor = System.Windows.Forms.Cursors.Default
		Me.labelPrintMenu.ForeColor = System.Drawing.SystemColors.ControlText
		Me.labelPrintMenu.Location = New System.Drawing.Point(531, 274)
		Me.labelPrintMenu.Name = "labelPrintMenu"
		Me.labelPrintMenu.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.labelPrintMenu.Size = New System.Drawing.Size(90, 13)
		Me.labelPrintMenu.TabIndex = 37
		Me.labelPrintMenu.Tag = "0"
		Me.labelPrintMenu.Text = "印刷メニュー位置"
		'
		'comboPrintMenu
		'
		Me.comboPrintMenu.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.comboPrintMenu.FormattingEnabled = True
		Me.comboPrintMenu.Location = New System.Drawing.Point(615, 271)
		Me.comboPrintMenu.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
		Me.comboPrintMenu.Name = "comboPrintMenu"
		Me.comboPrintMenu.Size = New System.Drawing.Size(88, 21)
		Me.comboPrintMenu.TabIndex = 34
		'
		'labelCloseBackup
		'
		Me.labelCloseBackup.AutoSize = True
		Me.labelCloseBackup.BackColor = System.Drawing.SystemColors.Control
		Me.labelCloseBackup.Cursor = System.Windows.Forms.Cursors.Default
		Me.labelCloseBackup.ForeColor = System.Drawing.SystemColors.ControlText
		Me.labelCloseBackup.Location = New System.Drawing.Point(24, 306)
		Me.labelCloseBackup.Name = "labelCloseBackup"
		Me.labelCloseBackup.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.labelCloseBackup.Size = New System.Drawing.Size(93, 13)
		Me.labelCloseBackup.TabIndex = 39
		Me.labelCloseBackup.Tag = "0"
		Me.labelCloseBackup.Text = "終了時バックアップ"
		'
		'comboCloseBackup
		'
		Me.comboCloseBackup.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.comboCloseBackup.FormattingEnabled = True
		Me.comboCloseBackup.Location = New System.Drawing.Point(114, 303)
		Me.comboCloseBackup.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
		Me.comboCloseBackup.Name = "comboCloseBackup"
		Me.comboCloseBackup.Size = New System.Drawing.Size(58, 21)
		Me.comboCloseBackup.TabIndex = 31
		'
		'CheckWindowMax
		'
		Me.CheckWindowMax.AutoSize = True
		Me.CheckWindowMax.BackColor = System.Drawing.SystemColors.Control
		Me.CheckWindowMax.Cursor = System.Windows.Forms.Cursors.Default
		Me.CheckWindowMax.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CheckWindowMax.Location = New System.Drawing.Point(27, 369)
		Me.CheckWindowMax.Name = "CheckWindowMax"
		Me.CheckWindowMax.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CheckWindowMax.Size = New System.Drawing.Size(122, 17)
		Me.CheckWindowMax.TabIndex = 41
		Me.CheckWindowMax.Tag = "1"
		Me.CheckWindowMax.Text = "起動時画面最大化"
		Me.CheckWindowMax.UseVisualStyleBackColor = False
		'
		'labelMainMenu
		'
		Me.labelMainMenu.AutoSize = True
		Me.labelMainMenu.BackColor = System.Drawing.SystemColors.Control
		Me.labelMainMenu.Cursor = System.Windows.Forms.Cursors.Default
		Me.labelMainMenu.ForeColor = System.Drawing.SystemColors.ControlText
		Me.labelMainMenu.Location = New System.Drawing.Point(531, 251)
		Me.labelMainMenu.Name = "labelMainMenu"
		Me.labelMainMenu.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.labelMainMenu.Size = New System.Drawing.Size(68, 13)
		Me.labelMainMenu.TabIndex = 42
		Me.labelMainMenu.Tag = "0"
		Me.labelMainMenu.Text = "メインメニュー"
		'
		'comboMainMenu
		'
		Me.comboMainMenu.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.comboMainMenu.FormattingEnabled = True
		Me.comboMainMenu.Location = New System.Drawing.Point(615, 248)
		Me.comboMainMenu.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
		Me.comboMainMenu.Name = "comboMainMenu"
		Me.comboMainMenu.Size = New System.Drawing.Size(88, 21)
		Me.comboMainMenu.TabIndex = 11
		'
		'checkPsetNocheck
		'
		Me.checkPsetNocheck.AutoSize = True
		Me.checkPsetNocheck.BackColor = System.Drawing.SystemColors.Control
		Me.checkPsetNocheck.Checked = True
		Me.checkPsetNocheck.CheckState = System.Windows.Forms.CheckState.Checked
		Me.checkPsetNocheck.Cursor = System.Windows.Forms.Cursors.Default
		Me.checkPsetNocheck.ForeColor = System.Drawing.SystemColors.ControlText
		Me.checkPsetNocheck.Location = New System.Drawing.Point(189, 369)
		Me.checkPsetNocheck.Name = "checkPsetNocheck"
		Me.checkPsetNocheck.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.checkPsetNocheck.Size = New System.Drawing.Size(181, 17)
		Me.checkPsetNocheck.TabIndex = 42
		Me.checkPsetNocheck.Tag = "2"
		Me.checkPsetNocheck.Text = "ファイルドロップ時、書式確認なし"
		Me.checkPsetNocheck.UseVisualStyleBackColor = False
		'
		'checkPsetNoCopy
		'
		Me.checkPsetNoCopy.AutoSize = True
		Me.checkPsetNoCopy.BackColor = System.Drawing.SystemColors.Control
		Me.checkPsetNoCopy.Cursor = System.Windows.Forms.Cursors.Default
		Me.checkPsetNoCopy.ForeColor = System.Drawing.SystemColors.ControlText
		Me.checkPsetNoCopy.Location = New System.Drawing.Point(189, 388)
		Me.checkPsetNoCopy.Name = "checkPsetNoCopy"
		Me.checkPsetNoCopy.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.checkPsetNoCopy.Size = New System.Drawing.Size(211, 17)
		Me.checkPsetNoCopy.TabIndex = 94
		Me.checkPsetNoCopy.Tag = "2"
		Me.checkPsetNoCopy.Text = "ファイルドロップ時、テンプレート作成なし"
		Me.checkPsetNoCopy.UseVisualStyleBackColor = False
		'
		'checkTextBoxClick
		'
		Me.checkTextBoxClick.AutoSize = True
		Me.checkTextBoxClick.BackColor = System.Drawing.SystemColors.Control
		Me.checkTextBoxClick.Cursor = System.Windows.Forms.Cursors.Default
		Me.checkTextBoxClick.ForeColor = System.Drawing.SystemColors.ControlText
		Me.checkTextBoxClick.Location = New System.Drawing.Point(361, 250)
		Me.checkTextBoxClick.Name = "checkTextBoxClick"
		Me.checkTextBoxClick.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.checkTextBoxClick.Size = New System.Drawing.Size(104, 17)
		Me.checkTextBoxClick.TabIndex = 95
		Me.checkTextBoxClick.Tag = "2"
		Me.checkTextBoxClick.Text = "項目クリック全体"
		Me.checkTextBoxClick.UseVisualStyleBackColor = False
		'
		'checkReferenceFind
		'
		Me.checkReferenceFind.AutoSize = True
		Me.checkReferenceFind.BackColor = System.Drawing.SystemColors.Control
		Me.checkReferenceFind.Cursor = System.Windows.Forms.Cursors.Default
		Me.checkReferenceFind.ForeColor = System.Drawing.SystemColors.ControlText
		Me.checkReferenceFind.Location = New System.Drawing.Point(361, 273)
		Me.checkReferenceFind.Name = "checkReferenceFind"
		Me.checkReferenceFind.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.checkReferenceFind.Size = New System.Drawing.Size(132, 17)
		Me.checkReferenceFind.TabIndex = 96
		Me.checkReferenceFind.Tag = "2"
		Me.checkReferenceFind.Text = "参照画面カーソルキー"
		Me.checkReferenceFind.UseVisualStyleBackColor = False
		'
		'checkCustomerBar
		'
		Me.checkCustomerBar.AutoSize = True
		Me.checkCustomerBar.BackColor = System.Drawing.SystemColors.Control
		Me.checkCustomerBar.Cursor = System.Windows.Forms.Cursors.Default
		Me.checkCustomerBar.ForeColor = System.Drawing.SystemColors.ControlText
		Me.checkCustomerBar.Location = New System.Drawing.Point(437, 369)
		Me.checkCustomerBar.Name = "checkCustomerBar"
		Me.checkCustomerBar.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.checkCustomerBar.Size = New System.Drawing.Size(223, 17)
		Me.checkCustomerBar.TabIndex = 97
		Me.checkCustomerBar.Tag = "2"
		Me.checkCustomerBar.Text = "郵便番号下2桁=00 ｶｽﾀﾏｰﾊﾞｰ付番なし"
		Me.checkCustomerBar.UseVisualStyleBackColor = False
		'
		'LabelDMProcess
		'
		Me.LabelDMProcess.AutoSize = True
		Me.LabelDMProcess.BackColor = System.Drawing.SystemColors.Control
		Me.LabelDMProcess.Cursor = System.Windows.Forms.Cursors.Default
		Me.LabelDMProcess.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LabelDMProcess.Location = New System.Drawing.Point(531, 320)
		Me.LabelDMProcess.Name = "LabelDMProcess"
		Me.LabelDMProcess.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LabelDMProcess.Size = New System.Drawing.Size(75, 13)
		Me.LabelDMProcess.TabIndex = 100
		Me.LabelDMProcess.Tag = "0"
		Me.LabelDMProcess.Text = "処理選択 DM"
		'
		'ComboDMProcess
		'
		Me.ComboDMProcess.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.ComboDMProcess.FormattingEnabled = True
		Me.ComboDMProcess.Location = New System.Drawing.Point(615, 317)
		Me.ComboDMProcess.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
		Me.ComboDMProcess.Name = "ComboDMProcess"
		Me.ComboDMProcess.Size = New System.Drawing.Size(88, 21)
		Me.ComboDMProcess.TabIndex = 101
		'
		'fSSystem
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(725, 431)
		Me.Controls.Add(Me.LabelDMProcess)
		Me.Controls.Add(Me.ComboDMProcess)
		Me.Controls.Add(Me.checkCustomerBar)
		Me.Controls.Add(Me.checkReferenceFind)
		Me.Controls.Add(Me.checkTextBoxClick)
		Me.Controls.Add(Me.checkPsetNoCopy)
		Me.Controls.Add(Me.checkPsetNocheck)
		Me.Controls.Add(Me.labelMainMenu)
		Me.Controls.Add(Me.comboMainMenu)
		Me.Controls.Add(Me.CheckWindowMax)
		Me.Controls.Add(Me.comboCloseBackup)
		Me.Controls.Add(Me.labelCloseBackup)
		Me.Controls.Add(Me.labelPrintMenu)
		Me.Controls.Add(Me.comboPrintMenu)
		Me.Controls.Add(Me.checkAppEnd)
		Me.Controls.Add(Me.labelPreviewSize)
		Me.Controls.Add(Me.comboPreviewSize)
		Me.Controls.Add(Me.checkSaveComplet)
		Me.Controls.Add(Me.checkYbcode)
		Me.Controls.Add(Me.checkUpdate)
		Me.Controls.Add(Me.checkBlankLine)
		Me.Controls.Add(Me.buttonDefault)
		Me.Controls.Add(Me.buttonCancel)
		Me.Controls.Add(Me.buttonOK)
		Me.Controls.Add(Me.checkPreviewMenu)
		Me.Controls.Add(Me.groupMenuColor)
		Me.Controls.Add(Me.textBackupCount)
		Me.Controls.Add(Me.labelBackupCount)
		Me.Controls.Add(Me.buttonBackImage)
		Me.Controls.Add(Me.textBackImage)
		Me.Controls.Add(Me.labelBackImage)
		Me.Controls.Add(Me.buttonBackupFolder)
		Me.Controls.Add(Me.textBackupFolder)
		Me.Controls.Add(Me.labelBackupFolder)
		Me.Controls.Add(Me.checkPrintStop)
		Me.Controls.Add(Me.gruopFont)
		Me.Controls.Add(Me.buttonDataFolder)
		Me.Controls.Add(Me.textDataFolder)
		Me.Controls.Add(Me.labelDataFolder)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.KeyPreview = True
		Me.Location = New System.Drawing.Point(3, 49)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "fSSystem"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "システム設定"
		Me.gruopFont.ResumeLayout(False)
		Me.gruopFont.PerformLayout()
		Me.groupMenuColor.ResumeLayout(False)
		Me.groupMenuColor.PerformLayout()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
#End Region 
	Friend WithEvents comboMenuFontSize As System.Windows.Forms.ComboBox
	Friend WithEvents comboMenuFontName As System.Windows.Forms.ComboBox
	Public WithEvents buttonBackupFolder As System.Windows.Forms.Button
	Public WithEvents textBackupFolder As System.Windows.Forms.TextBox
	Public WithEvents labelBackupFolder As System.Windows.Forms.Label
	Public WithEvents buttonBackImage As System.Windows.Forms.Button
	Public WithEvents textBackImage As System.Windows.Forms.TextBox
	Public WithEvents labelBackImage As System.Windows.Forms.Label
	Public WithEvents textBackupCount As System.Windows.Forms.TextBox
	Public WithEvents labelBackupCount As System.Windows.Forms.Label
	Public WithEvents groupMenuColor As System.Windows.Forms.GroupBox
	Public WithEvents textColorSetting As System.Windows.Forms.TextBox
	Public WithEvents labelColorSetting As System.Windows.Forms.Label
	Public WithEvents textColorSupport As System.Windows.Forms.TextBox
	Public WithEvents labelColorSupport As System.Windows.Forms.Label
	Public WithEvents textColorMain As System.Windows.Forms.TextBox
	Public WithEvents labelColorMain As System.Windows.Forms.Label
	Public WithEvents textColorNewData As System.Windows.Forms.TextBox
	Public WithEvents labelColorNewData As System.Windows.Forms.Label
	Public WithEvents checkPreviewMenu As System.Windows.Forms.CheckBox
	Public WithEvents buttonOK As System.Windows.Forms.Button
	Public WithEvents buttonCancel As System.Windows.Forms.Button
	Public WithEvents buttonDefault As System.Windows.Forms.Button
	Public WithEvents checkBlankLine As System.Windows.Forms.CheckBox
	Public WithEvents checkUpdate As System.Windows.Forms.CheckBox
	Public WithEvents checkYbcode As System.Windows.Forms.CheckBox
	Public WithEvents checkSaveComplet As System.Windows.Forms.CheckBox
    Friend WithEvents comboPreviewSize As System.Windows.Forms.ComboBox
    Public WithEvents labelPreviewSize As System.Windows.Forms.Label
	Public WithEvents checkAppEnd As System.Windows.Forms.CheckBox
	Public WithEvents labelPrintMenu As System.Windows.Forms.Label
	Friend WithEvents comboPrintMenu As System.Windows.Forms.ComboBox
	Public WithEvents labelCloseBackup As System.Windows.Forms.Label
	Friend WithEvents comboCloseBackup As System.Windows.Forms.ComboBox
	Friend WithEvents comboReferenceFontSize As System.Windows.Forms.ComboBox
	Friend WithEvents comboReferenceFontName As System.Windows.Forms.ComboBox
	Friend WithEvents comboPMenuFontSize As System.Windows.Forms.ComboBox
	Friend WithEvents comboPMenuFontName As System.Windows.Forms.ComboBox
	Friend WithEvents comboListFontSize As System.Windows.Forms.ComboBox
	Friend WithEvents comboListFontName As System.Windows.Forms.ComboBox
	Friend WithEvents comboCardFontSize As System.Windows.Forms.ComboBox
	Friend WithEvents comboCardFontName As System.Windows.Forms.ComboBox
    Public WithEvents labelFontFunction As System.Windows.Forms.Label
	Friend WithEvents comboFunctionFontSize As System.Windows.Forms.ComboBox
	Friend WithEvents comboFunctionFontName As System.Windows.Forms.ComboBox
    Public WithEvents labelFontMenu As System.Windows.Forms.Label
    Public WithEvents labelFontReference As System.Windows.Forms.Label
    Public WithEvents labelFontPrintMenu As System.Windows.Forms.Label
    Public WithEvents labelFontList As System.Windows.Forms.Label
    Public WithEvents labelFontCard As System.Windows.Forms.Label
    Public WithEvents CheckWindowMax As System.Windows.Forms.CheckBox
    Public WithEvents labelMainMenu As System.Windows.Forms.Label
    Friend WithEvents comboMainMenu As System.Windows.Forms.ComboBox
    Public WithEvents checkPsetNocheck As System.Windows.Forms.CheckBox
    Public WithEvents checkPsetNoCopy As System.Windows.Forms.CheckBox
    Public WithEvents checkTextBoxClick As System.Windows.Forms.CheckBox
    Public WithEvents checkReferenceFind As System.Windows.Forms.CheckBox
    Public WithEvents checkCustomerBar As System.Windows.Forms.CheckBox
    Public WithEvents LabelDMProcess As System.Windows.Forms.Label
    Friend WithEvents ComboDMProcess As System.Windows.Forms.ComboBox
End Class
