<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class DrSection
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。

    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.labelMailNo = New System.Windows.Forms.Label()
        Me.comboMailNo = New System.Windows.Forms.ComboBox()
        Me.groupWarifu = New System.Windows.Forms.GroupBox()
        Me.radioA4 = New System.Windows.Forms.RadioButton()
        Me.radioSingle = New System.Windows.Forms.RadioButton()
        Me.labelNumberOfUnity = New System.Windows.Forms.Label()
        Me.textNumberOfUnity = New System.Windows.Forms.TextBox()
        Me.groupOrderby = New System.Windows.Forms.GroupBox()
        Me.radioKeso = New System.Windows.Forms.RadioButton()
        Me.radioLevel = New System.Windows.Forms.RadioButton()
        Me.radioPages = New System.Windows.Forms.RadioButton()
        Me.radioSection = New System.Windows.Forms.RadioButton()
        Me.buttonNumberSet = New System.Windows.Forms.Button()
        Me.buttonSectionRun = New System.Windows.Forms.Button()
        Me.buttonSectionList = New System.Windows.Forms.Button()
        Me.buttonSectionTally = New System.Windows.Forms.Button()
        Me.buttonPriceCheck = New System.Windows.Forms.Button()
        Me.buttonClose = New System.Windows.Forms.Button()
        Me.radioMailYamato = New System.Windows.Forms.RadioButton()
        Me.groupSection = New System.Windows.Forms.GroupBox()
        Me.radiokubango = New System.Windows.Forms.RadioButton()
        Me.radioMailZipSiwake = New System.Windows.Forms.RadioButton()
        Me.radioMailPost = New System.Windows.Forms.RadioButton()
        Me.groupNumber = New System.Windows.Forms.GroupBox()
        Me.check7 = New System.Windows.Forms.CheckBox()
        Me.check1 = New System.Windows.Forms.CheckBox()
        Me.check2 = New System.Windows.Forms.CheckBox()
        Me.check3 = New System.Windows.Forms.CheckBox()
        Me.check5 = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.labelNumberSet = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.checkMove = New System.Windows.Forms.CheckBox()
        Me.checkBarCode = New System.Windows.Forms.CheckBox()
        Me.checkXXDsp = New System.Windows.Forms.CheckBox()
        Me.comboDiscount = New System.Windows.Forms.ComboBox()
        Me.labelDiscount = New System.Windows.Forms.Label()
        Me.buttonRule = New System.Windows.Forms.Button()
        Me.checkFileName = New System.Windows.Forms.CheckBox()
        Me.checkDatePrint = New System.Windows.Forms.CheckBox()
        Me.fncMenu = New System.Windows.Forms.MenuStrip()
        Me.textNumOfKuwake = New System.Windows.Forms.TextBox()
        Me.labelNumOfKuwake = New System.Windows.Forms.Label()
        Me.LabelKugiriMoji = New System.Windows.Forms.Label()
        Me.ComboKugiriPos = New System.Windows.Forms.ComboBox()
        Me.TextKugiriMoji = New SyreVex.CS_MaxByteTextBox()
        Me.groupWarifu.SuspendLayout()
        Me.groupOrderby.SuspendLayout()
        Me.groupSection.SuspendLayout()
        Me.groupNumber.SuspendLayout()
        Me.SuspendLayout()
        '
        'labelMailNo
        '
        Me.labelMailNo.AutoSize = True
        Me.labelMailNo.Location = New System.Drawing.Point(15, 34)
        Me.labelMailNo.Name = "labelMailNo"
        Me.labelMailNo.Size = New System.Drawing.Size(73, 13)
        Me.labelMailNo.TabIndex = 0
        Me.labelMailNo.Text = "郵便番号項目"
        '
        'comboMailNo
        '
        Me.comboMailNo.FormattingEnabled = True
        Me.comboMailNo.Location = New System.Drawing.Point(18, 51)
        Me.comboMailNo.Name = "comboMailNo"
        Me.comboMailNo.Size = New System.Drawing.Size(131, 21)
        Me.comboMailNo.TabIndex = 1
        '
        'groupWarifu
        '
        Me.groupWarifu.AutoSize = True
        Me.groupWarifu.Controls.Add(Me.radioA4)
        Me.groupWarifu.Controls.Add(Me.radioSingle)
        Me.groupWarifu.Location = New System.Drawing.Point(56, 322)
        Me.groupWarifu.Margin = New System.Windows.Forms.Padding(0)
        Me.groupWarifu.Name = "groupWarifu"
        Me.groupWarifu.Padding = New System.Windows.Forms.Padding(0)
        Me.groupWarifu.Size = New System.Drawing.Size(181, 60)
        Me.groupWarifu.TabIndex = 2
        Me.groupWarifu.TabStop = False
        Me.groupWarifu.Text = "割符書式"
        '
        'radioA4
        '
        Me.radioA4.AutoSize = True
        Me.radioA4.Location = New System.Drawing.Point(99, 25)
        Me.radioA4.Name = "radioA4"
        Me.radioA4.Size = New System.Drawing.Size(71, 17)
        Me.radioA4.TabIndex = 4
        Me.radioA4.TabStop = True
        Me.radioA4.Text = "Ａ４シート"
        Me.radioA4.UseVisualStyleBackColor = True
        '
        'radioSingle
        '
        Me.radioSingle.AutoSize = True
        Me.radioSingle.Location = New System.Drawing.Point(13, 25)
        Me.radioSingle.Name = "radioSingle"
        Me.radioSingle.Size = New System.Drawing.Size(69, 17)
        Me.radioSingle.TabIndex = 3
        Me.radioSingle.TabStop = True
        Me.radioSingle.Text = "単票割符"
        Me.radioSingle.UseVisualStyleBackColor = True
        '
        'labelNumberOfUnity
        '
        Me.labelNumberOfUnity.AutoSize = True
        Me.labelNumberOfUnity.Location = New System.Drawing.Point(148, 300)
        Me.labelNumberOfUnity.Name = "labelNumberOfUnity"
        Me.labelNumberOfUnity.Size = New System.Drawing.Size(40, 13)
        Me.labelNumberOfUnity.TabIndex = 4
        Me.labelNumberOfUnity.Text = "結束数"
        '
        'textNumberOfUnity
        '
        Me.textNumberOfUnity.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.textNumberOfUnity.Location = New System.Drawing.Point(194, 297)
        Me.textNumberOfUnity.Name = "textNumberOfUnity"
        Me.textNumberOfUnity.Size = New System.Drawing.Size(40, 22)
        Me.textNumberOfUnity.TabIndex = 5
        Me.textNumberOfUnity.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'groupOrderby
        '
        Me.groupOrderby.AutoSize = True
        Me.groupOrderby.Controls.Add(Me.radioKeso)
        Me.groupOrderby.Controls.Add(Me.radioLevel)
        Me.groupOrderby.Controls.Add(Me.radioPages)
        Me.groupOrderby.Controls.Add(Me.radioSection)
        Me.groupOrderby.Location = New System.Drawing.Point(18, 73)
        Me.groupOrderby.Margin = New System.Windows.Forms.Padding(0)
        Me.groupOrderby.Name = "groupOrderby"
        Me.groupOrderby.Padding = New System.Windows.Forms.Padding(0)
        Me.groupOrderby.Size = New System.Drawing.Size(130, 107)
        Me.groupOrderby.TabIndex = 6
        Me.groupOrderby.TabStop = False
        Me.groupOrderby.Text = "印刷順"
        '
        'radioKeso
        '
        Me.radioKeso.AutoSize = True
        Me.radioKeso.Location = New System.Drawing.Point(31, 72)
        Me.radioKeso.Name = "radioKeso"
        Me.radioKeso.Size = New System.Drawing.Size(69, 17)
        Me.radioKeso.TabIndex = 6
        Me.radioKeso.TabStop = True
        Me.radioKeso.Text = "継走局順"
        Me.radioKeso.UseVisualStyleBackColor = True
        '
        'radioLevel
        '
        Me.radioLevel.AutoSize = True
        Me.radioLevel.Location = New System.Drawing.Point(31, 54)
        Me.radioLevel.Name = "radioLevel"
        Me.radioLevel.Size = New System.Drawing.Size(73, 17)
        Me.radioLevel.TabIndex = 5
        Me.radioLevel.TabStop = True
        Me.radioLevel.Text = "レベル正順"
        Me.radioLevel.UseVisualStyleBackColor = True
        '
        'radioPages
        '
        Me.radioPages.AutoSize = True
        Me.radioPages.Location = New System.Drawing.Point(31, 36)
        Me.radioPages.Name = "radioPages"
        Me.radioPages.Size = New System.Drawing.Size(69, 17)
        Me.radioPages.TabIndex = 4
        Me.radioPages.TabStop = True
        Me.radioPages.Text = "部数逆順"
        Me.radioPages.UseVisualStyleBackColor = True
        '
        'radioSection
        '
        Me.radioSection.AutoSize = True
        Me.radioSection.Location = New System.Drawing.Point(31, 18)
        Me.radioSection.Name = "radioSection"
        Me.radioSection.Size = New System.Drawing.Size(69, 17)
        Me.radioSection.TabIndex = 3
        Me.radioSection.TabStop = True
        Me.radioSection.Text = "区分正順"
        Me.radioSection.UseVisualStyleBackColor = True
        '
        'buttonNumberSet
        '
        Me.buttonNumberSet.Location = New System.Drawing.Point(272, 233)
        Me.buttonNumberSet.Name = "buttonNumberSet"
        Me.buttonNumberSet.Size = New System.Drawing.Size(130, 23)
        Me.buttonNumberSet.TabIndex = 7
        Me.buttonNumberSet.Text = "メール便番号セット"
        Me.buttonNumberSet.UseVisualStyleBackColor = True
        '
        'buttonSectionRun
        '
        Me.buttonSectionRun.AutoSize = True
        Me.buttonSectionRun.Location = New System.Drawing.Point(327, 56)
        Me.buttonSectionRun.Name = "buttonSectionRun"
        Me.buttonSectionRun.Size = New System.Drawing.Size(75, 25)
        Me.buttonSectionRun.TabIndex = 8
        Me.buttonSectionRun.Text = "区分実行"
        Me.buttonSectionRun.UseVisualStyleBackColor = True
        '
        'buttonSectionList
        '
        Me.buttonSectionList.AutoSize = True
        Me.buttonSectionList.Location = New System.Drawing.Point(18, 295)
        Me.buttonSectionList.Name = "buttonSectionList"
        Me.buttonSectionList.Size = New System.Drawing.Size(75, 25)
        Me.buttonSectionList.TabIndex = 9
        Me.buttonSectionList.Text = "区分表 印刷"
        Me.buttonSectionList.UseVisualStyleBackColor = True
        '
        'buttonSectionTally
        '
        Me.buttonSectionTally.AutoSize = True
        Me.buttonSectionTally.Location = New System.Drawing.Point(164, 388)
        Me.buttonSectionTally.Name = "buttonSectionTally"
        Me.buttonSectionTally.Size = New System.Drawing.Size(75, 25)
        Me.buttonSectionTally.TabIndex = 10
        Me.buttonSectionTally.Text = "割符 印刷"
        Me.buttonSectionTally.UseVisualStyleBackColor = True
        '
        'buttonPriceCheck
        '
        Me.buttonPriceCheck.AutoSize = True
        Me.buttonPriceCheck.Location = New System.Drawing.Point(304, 294)
        Me.buttonPriceCheck.Name = "buttonPriceCheck"
        Me.buttonPriceCheck.Size = New System.Drawing.Size(97, 25)
        Me.buttonPriceCheck.TabIndex = 11
        Me.buttonPriceCheck.Text = "料金比較表 印刷"
        Me.buttonPriceCheck.UseVisualStyleBackColor = True
        '
        'buttonClose
        '
        Me.buttonClose.AutoSize = True
        Me.buttonClose.Location = New System.Drawing.Point(327, 139)
        Me.buttonClose.Name = "buttonClose"
        Me.buttonClose.Size = New System.Drawing.Size(75, 25)
        Me.buttonClose.TabIndex = 12
        Me.buttonClose.Text = "閉じる"
        Me.buttonClose.UseVisualStyleBackColor = True
        '
        'radioMailYamato
        '
        Me.radioMailYamato.AutoSize = True
        Me.radioMailYamato.Location = New System.Drawing.Point(27, 33)
        Me.radioMailYamato.Name = "radioMailYamato"
        Me.radioMailYamato.Size = New System.Drawing.Size(84, 17)
        Me.radioMailYamato.TabIndex = 6
        Me.radioMailYamato.TabStop = True
        Me.radioMailYamato.Text = "ヤマトメール便"
        Me.radioMailYamato.UseVisualStyleBackColor = True
        '
        'groupSection
        '
        Me.groupSection.Controls.Add(Me.radiokubango)
        Me.groupSection.Controls.Add(Me.radioMailZipSiwake)
        Me.groupSection.Controls.Add(Me.radioMailPost)
        Me.groupSection.Controls.Add(Me.radioMailYamato)
        Me.groupSection.Location = New System.Drawing.Point(166, 35)
        Me.groupSection.Margin = New System.Windows.Forms.Padding(0)
        Me.groupSection.Name = "groupSection"
        Me.groupSection.Padding = New System.Windows.Forms.Padding(0)
        Me.groupSection.Size = New System.Drawing.Size(140, 85)
        Me.groupSection.TabIndex = 3
        Me.groupSection.TabStop = False
        Me.groupSection.Text = "区分内容"
        '
        'radiokubango
        '
        Me.radiokubango.AutoSize = True
        Me.radiokubango.Location = New System.Drawing.Point(27, 65)
        Me.radiokubango.Name = "radiokubango"
        Me.radiokubango.Size = New System.Drawing.Size(80, 17)
        Me.radiokubango.TabIndex = 10
        Me.radiokubango.TabStop = True
        Me.radiokubango.Text = "郵便区番号"
        Me.radiokubango.UseVisualStyleBackColor = True
        '
        'radioMailZipSiwake
        '
        Me.radioMailZipSiwake.AutoSize = True
        Me.radioMailZipSiwake.Location = New System.Drawing.Point(27, 48)
        Me.radioMailZipSiwake.Name = "radioMailZipSiwake"
        Me.radioMailZipSiwake.Size = New System.Drawing.Size(73, 17)
        Me.radioMailZipSiwake.TabIndex = 9
        Me.radioMailZipSiwake.TabStop = True
        Me.radioMailZipSiwake.Text = "ゆうパケット"
        Me.radioMailZipSiwake.UseVisualStyleBackColor = True
        '
        'radioMailPost
        '
        Me.radioMailPost.AutoSize = True
        Me.radioMailPost.Location = New System.Drawing.Point(27, 18)
        Me.radioMailPost.Name = "radioMailPost"
        Me.radioMailPost.Size = New System.Drawing.Size(47, 17)
        Me.radioMailPost.TabIndex = 7
        Me.radioMailPost.TabStop = True
        Me.radioMailPost.Text = "郵便"
        Me.radioMailPost.UseVisualStyleBackColor = True
        '
        'groupNumber
        '
        Me.groupNumber.Controls.Add(Me.check7)
        Me.groupNumber.Controls.Add(Me.check1)
        Me.groupNumber.Controls.Add(Me.check2)
        Me.groupNumber.Controls.Add(Me.check3)
        Me.groupNumber.Controls.Add(Me.check5)
        Me.groupNumber.Location = New System.Drawing.Point(166, 127)
        Me.groupNumber.Margin = New System.Windows.Forms.Padding(0)
        Me.groupNumber.Name = "groupNumber"
        Me.groupNumber.Padding = New System.Windows.Forms.Padding(0)
        Me.groupNumber.Size = New System.Drawing.Size(140, 53)
        Me.groupNumber.TabIndex = 13
        Me.groupNumber.TabStop = False
        Me.groupNumber.Text = "区分指定"
        '
        'check7
        '
        Me.check7.AutoSize = True
        Me.check7.CheckAlign = System.Drawing.ContentAlignment.TopCenter
        Me.check7.Location = New System.Drawing.Point(11, 18)
        Me.check7.Margin = New System.Windows.Forms.Padding(0)
        Me.check7.Name = "check7"
        Me.check7.Size = New System.Drawing.Size(22, 31)
        Me.check7.TabIndex = 4
        Me.check7.Text = "７"
        Me.check7.UseVisualStyleBackColor = True
        '
        'check1
        '
        Me.check1.AutoSize = True
        Me.check1.CheckAlign = System.Drawing.ContentAlignment.TopCenter
        Me.check1.Location = New System.Drawing.Point(107, 18)
        Me.check1.Margin = New System.Windows.Forms.Padding(0)
        Me.check1.Name = "check1"
        Me.check1.Size = New System.Drawing.Size(22, 31)
        Me.check1.TabIndex = 3
        Me.check1.Text = "１"
        Me.check1.UseVisualStyleBackColor = True
        '
        'check2
        '
        Me.check2.AutoSize = True
        Me.check2.CheckAlign = System.Drawing.ContentAlignment.TopCenter
        Me.check2.Checked = True
        Me.check2.CheckState = System.Windows.Forms.CheckState.Checked
        Me.check2.Location = New System.Drawing.Point(83, 18)
        Me.check2.Margin = New System.Windows.Forms.Padding(0)
        Me.check2.Name = "check2"
        Me.check2.Size = New System.Drawing.Size(22, 31)
        Me.check2.TabIndex = 2
        Me.check2.Text = "２"
        Me.check2.UseVisualStyleBackColor = True
        '
        'check3
        '
        Me.check3.AutoSize = True
        Me.check3.CheckAlign = System.Drawing.ContentAlignment.TopCenter
        Me.check3.Checked = True
        Me.check3.CheckState = System.Windows.Forms.CheckState.Checked
        Me.check3.Location = New System.Drawing.Point(59, 18)
        Me.check3.Margin = New System.Windows.Forms.Padding(0)
        Me.check3.Name = "check3"
        Me.check3.Size = New System.Drawing.Size(22, 31)
        Me.check3.TabIndex = 1
        Me.check3.Text = "３"
        Me.check3.UseVisualStyleBackColor = True
        '
        'check5
        '
        Me.check5.AutoSize = True
        Me.check5.CheckAlign = System.Drawing.ContentAlignment.TopCenter
        Me.check5.Checked = True
        Me.check5.CheckState = System.Windows.Forms.CheckState.Checked
        Me.check5.Location = New System.Drawing.Point(35, 18)
        Me.check5.Margin = New System.Windows.Forms.Padding(0)
        Me.check5.Name = "check5"
        Me.check5.Size = New System.Drawing.Size(22, 31)
        Me.check5.TabIndex = 0
        Me.check5.Text = "５"
        Me.check5.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(198, 210)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(18, 13)
        Me.Label1.TabIndex = 15
        Me.Label1.Text = "▼"
        '
        'labelNumberSet
        '
        Me.labelNumberSet.AutoSize = True
        Me.labelNumberSet.Location = New System.Drawing.Point(21, 238)
        Me.labelNumberSet.Name = "labelNumberSet"
        Me.labelNumberSet.Size = New System.Drawing.Size(223, 13)
        Me.labelNumberSet.TabIndex = 16
        Me.labelNumberSet.Text = "メール便の番号をセットする場合は実行してください"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(198, 268)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(18, 13)
        Me.Label3.TabIndex = 17
        Me.Label3.Text = "▼"
        '
        'Label2
        '
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label2.Location = New System.Drawing.Point(8, 29)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(404, 178)
        Me.Label2.TabIndex = 18
        '
        'Label4
        '
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label4.Location = New System.Drawing.Point(8, 224)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(404, 40)
        Me.Label4.TabIndex = 19
        '
        'Label5
        '
        Me.Label5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label5.Location = New System.Drawing.Point(8, 281)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(404, 142)
        Me.Label5.TabIndex = 20
        '
        'checkMove
        '
        Me.checkMove.AutoSize = True
        Me.checkMove.Location = New System.Drawing.Point(177, 186)
        Me.checkMove.Margin = New System.Windows.Forms.Padding(0)
        Me.checkMove.Name = "checkMove"
        Me.checkMove.Size = New System.Drawing.Size(120, 17)
        Me.checkMove.TabIndex = 21
        Me.checkMove.Text = "５→３移動区分あり"
        Me.checkMove.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.checkMove.UseVisualStyleBackColor = True
        '
        'checkBarCode
        '
        Me.checkBarCode.AutoSize = True
        Me.checkBarCode.Location = New System.Drawing.Point(264, 323)
        Me.checkBarCode.Margin = New System.Windows.Forms.Padding(0)
        Me.checkBarCode.Name = "checkBarCode"
        Me.checkBarCode.Size = New System.Drawing.Size(109, 17)
        Me.checkBarCode.TabIndex = 22
        Me.checkBarCode.Text = "バーコード郵便表示"
        Me.checkBarCode.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.checkBarCode.UseVisualStyleBackColor = True
        '
        'checkXXDsp
        '
        Me.checkXXDsp.AutoSize = True
        Me.checkXXDsp.Location = New System.Drawing.Point(264, 340)
        Me.checkXXDsp.Margin = New System.Windows.Forms.Padding(0)
        Me.checkXXDsp.Name = "checkXXDsp"
        Me.checkXXDsp.Size = New System.Drawing.Size(80, 17)
        Me.checkXXDsp.TabIndex = 23
        Me.checkXXDsp.Text = "XX 表示あり"
        Me.checkXXDsp.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.checkXXDsp.UseVisualStyleBackColor = True
        '
        'comboDiscount
        '
        Me.comboDiscount.FormattingEnabled = True
        Me.comboDiscount.Location = New System.Drawing.Point(320, 392)
        Me.comboDiscount.Name = "comboDiscount"
        Me.comboDiscount.Size = New System.Drawing.Size(81, 21)
        Me.comboDiscount.TabIndex = 25
        '
        'labelDiscount
        '
        Me.labelDiscount.AutoSize = True
        Me.labelDiscount.Location = New System.Drawing.Point(264, 395)
        Me.labelDiscount.Name = "labelDiscount"
        Me.labelDiscount.Size = New System.Drawing.Size(51, 13)
        Me.labelDiscount.TabIndex = 24
        Me.labelDiscount.Text = "割引表示"
        '
        'buttonRule
        '
        Me.buttonRule.AutoSize = True
        Me.buttonRule.Location = New System.Drawing.Point(327, 177)
        Me.buttonRule.Name = "buttonRule"
        Me.buttonRule.Size = New System.Drawing.Size(75, 25)
        Me.buttonRule.TabIndex = 26
        Me.buttonRule.Text = "ルール確認"
        Me.buttonRule.UseVisualStyleBackColor = True
        '
        'checkFileName
        '
        Me.checkFileName.AutoSize = True
        Me.checkFileName.Location = New System.Drawing.Point(264, 357)
        Me.checkFileName.Margin = New System.Windows.Forms.Padding(0)
        Me.checkFileName.Name = "checkFileName"
        Me.checkFileName.Size = New System.Drawing.Size(108, 17)
        Me.checkFileName.TabIndex = 27
        Me.checkFileName.Text = "ファイル名印刷あり"
        Me.checkFileName.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.checkFileName.UseVisualStyleBackColor = True
        '
        'checkDatePrint
        '
        Me.checkDatePrint.AutoSize = True
        Me.checkDatePrint.Location = New System.Drawing.Point(264, 374)
        Me.checkDatePrint.Margin = New System.Windows.Forms.Padding(0)
        Me.checkDatePrint.Name = "checkDatePrint"
        Me.checkDatePrint.Size = New System.Drawing.Size(109, 17)
        Me.checkDatePrint.TabIndex = 28
        Me.checkDatePrint.Text = "処理日付印刷あり"
        Me.checkDatePrint.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.checkDatePrint.UseVisualStyleBackColor = True
        '
        'fncMenu
        '
        Me.fncMenu.Font = New System.Drawing.Font("メイリオ", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.fncMenu.Location = New System.Drawing.Point(0, 0)
        Me.fncMenu.Name = "fncMenu"
        Me.fncMenu.ShowItemToolTips = True
        Me.fncMenu.Size = New System.Drawing.Size(418, 24)
        Me.fncMenu.TabIndex = 29
        Me.fncMenu.Text = "　　"
        '
        'textNumOfKuwake
        '
        Me.textNumOfKuwake.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.textNumOfKuwake.Location = New System.Drawing.Point(361, 100)
        Me.textNumOfKuwake.Name = "textNumOfKuwake"
        Me.textNumOfKuwake.Size = New System.Drawing.Size(40, 22)
        Me.textNumOfKuwake.TabIndex = 33
        Me.textNumOfKuwake.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'labelNumOfKuwake
        '
        Me.labelNumOfKuwake.AutoSize = True
        Me.labelNumOfKuwake.Location = New System.Drawing.Point(312, 103)
        Me.labelNumOfKuwake.Name = "labelNumOfKuwake"
        Me.labelNumOfKuwake.Size = New System.Drawing.Size(51, 13)
        Me.labelNumOfKuwake.TabIndex = 32
        Me.labelNumOfKuwake.Text = "区分枚数"
        '
        'LabelKugiriMoji
        '
        Me.LabelKugiriMoji.AutoSize = True
        Me.LabelKugiriMoji.Location = New System.Drawing.Point(15, 186)
        Me.LabelKugiriMoji.Name = "LabelKugiriMoji"
        Me.LabelKugiriMoji.Size = New System.Drawing.Size(51, 13)
        Me.LabelKugiriMoji.TabIndex = 34
        Me.LabelKugiriMoji.Text = "区切文字"
        '
        'ComboKugiriPos
        '
        Me.ComboKugiriPos.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboKugiriPos.FormattingEnabled = True
        Me.ComboKugiriPos.Location = New System.Drawing.Point(69, 183)
        Me.ComboKugiriPos.Name = "ComboKugiriPos"
        Me.ComboKugiriPos.Size = New System.Drawing.Size(40, 21)
        Me.ComboKugiriPos.TabIndex = 35
        '
        'TextKugiriMoji
        '
        Me.TextKugiriMoji.DataType = Nothing
        Me.TextKugiriMoji.Format = Nothing
        Me.TextKugiriMoji.ImeMode = System.Windows.Forms.ImeMode.Alpha
        Me.TextKugiriMoji.Location = New System.Drawing.Point(115, 183)
        Me.TextKugiriMoji.MaxByteLength = 5
        Me.TextKugiriMoji.Name = "TextKugiriMoji"
        Me.TextKugiriMoji.Size = New System.Drawing.Size(40, 22)
        Me.TextKugiriMoji.TabIndex = 37
        '
        'DrSection
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.ClientSize = New System.Drawing.Size(418, 428)
        Me.Controls.Add(Me.TextKugiriMoji)
        Me.Controls.Add(Me.ComboKugiriPos)
        Me.Controls.Add(Me.LabelKugiriMoji)
        Me.Controls.Add(Me.textNumOfKuwake)
        Me.Controls.Add(Me.labelNumOfKuwake)
        Me.Controls.Add(Me.fncMenu)
        Me.Controls.Add(Me.checkDatePrint)
        Me.Controls.Add(Me.checkFileName)
        Me.Controls.Add(Me.buttonRule)
        Me.Controls.Add(Me.comboDiscount)
        Me.Controls.Add(Me.labelDiscount)
        Me.Controls.Add(Me.checkXXDsp)
        Me.Controls.Add(Me.checkBarCode)
        Me.Controls.Add(Me.checkMove)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.labelNumberSet)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.groupNumber)
        Me.Controls.Add(Me.buttonClose)
        Me.Controls.Add(Me.buttonPriceCheck)
        Me.Controls.Add(Me.buttonSectionTally)
        Me.Controls.Add(Me.buttonSectionList)
        Me.Controls.Add(Me.buttonSectionRun)
        Me.Controls.Add(Me.buttonNumberSet)
        Me.Controls.Add(Me.groupOrderby)
        Me.Controls.Add(Me.textNumberOfUnity)
        Me.Controls.Add(Me.labelNumberOfUnity)
        Me.Controls.Add(Me.groupSection)
        Me.Controls.Add(Me.groupWarifu)
        Me.Controls.Add(Me.comboMailNo)
        Me.Controls.Add(Me.labelMailNo)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label5)
        Me.Font = New System.Drawing.Font("Yu Gothic UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DrSection"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "DrSection"
        Me.groupWarifu.ResumeLayout(False)
        Me.groupWarifu.PerformLayout()
        Me.groupOrderby.ResumeLayout(False)
        Me.groupOrderby.PerformLayout()
        Me.groupSection.ResumeLayout(False)
        Me.groupSection.PerformLayout()
        Me.groupNumber.ResumeLayout(False)
        Me.groupNumber.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToolTip1 As ToolTip
    Friend WithEvents labelMailNo As Label
    Friend WithEvents comboMailNo As ComboBox
    Friend WithEvents groupWarifu As GroupBox
    Friend WithEvents radioSingle As RadioButton
    Friend WithEvents radioA4 As RadioButton
    Friend WithEvents labelNumberOfUnity As Label
    Friend WithEvents textNumberOfUnity As TextBox
    Friend WithEvents groupOrderby As GroupBox
    Friend WithEvents radioPages As RadioButton
    Friend WithEvents radioSection As RadioButton
    Friend WithEvents buttonNumberSet As Button
    Friend WithEvents buttonSectionRun As Button
    Friend WithEvents buttonSectionList As Button
    Friend WithEvents buttonSectionTally As Button
    Friend WithEvents buttonPriceCheck As Button
    Friend WithEvents buttonClose As Button
    Friend WithEvents radioMailYamato As RadioButton
    Friend WithEvents groupSection As GroupBox
    Friend WithEvents radioMailPost As RadioButton
    Friend WithEvents groupNumber As GroupBox
    Friend WithEvents check1 As CheckBox
    Friend WithEvents check2 As CheckBox
    Friend WithEvents check3 As CheckBox
    Friend WithEvents check5 As CheckBox
    Friend WithEvents Label1 As Label
    Friend WithEvents labelNumberSet As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents radioLevel As RadioButton
    Friend WithEvents check7 As CheckBox
    Friend WithEvents checkMove As CheckBox
    Friend WithEvents checkBarCode As CheckBox
    Friend WithEvents checkXXDsp As CheckBox
    Friend WithEvents comboDiscount As ComboBox
    Friend WithEvents labelDiscount As Label
    Friend WithEvents buttonRule As Button
    Friend WithEvents checkFileName As CheckBox
    Friend WithEvents checkDatePrint As CheckBox
    Friend WithEvents fncMenu As MenuStrip
    Friend WithEvents textNumOfKuwake As TextBox
    Friend WithEvents labelNumOfKuwake As Label
    Friend WithEvents LabelKugiriMoji As Label
    Friend WithEvents ComboKugiriPos As ComboBox
    Friend WithEvents TextKugiriMoji As CS_MaxByteTextBox
    Friend WithEvents radioMailZipSiwake As RadioButton
    Friend WithEvents radioKeso As RadioButton
    Friend WithEvents radiokubango As RadioButton
End Class
