<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class dSListSection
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
        Me.buttonOK = New System.Windows.Forms.Button()
        Me.buttonCancel = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.groupSection = New System.Windows.Forms.GroupBox()
        Me.textFoot = New System.Windows.Forms.TextBox()
        Me.labelFoot = New System.Windows.Forms.Label()
        Me.textPageFoot = New System.Windows.Forms.TextBox()
        Me.labelPageFoot = New System.Windows.Forms.Label()
        Me.textGroup1Foot = New System.Windows.Forms.TextBox()
        Me.labelGroup1Foot = New System.Windows.Forms.Label()
        Me.textGroup2Foot = New System.Windows.Forms.TextBox()
        Me.labelGroup2Foot = New System.Windows.Forms.Label()
        Me.textGroup3Foot = New System.Windows.Forms.TextBox()
        Me.labelGroup3Foot = New System.Windows.Forms.Label()
        Me.textGroup4Foot = New System.Windows.Forms.TextBox()
        Me.labelGroup4Foot = New System.Windows.Forms.Label()
        Me.textGroup5Foot = New System.Windows.Forms.TextBox()
        Me.labelGroup5Foot = New System.Windows.Forms.Label()
        Me.textDetails = New System.Windows.Forms.TextBox()
        Me.labelDetails = New System.Windows.Forms.Label()
        Me.textGroup5Head = New System.Windows.Forms.TextBox()
        Me.labelGroup5Head = New System.Windows.Forms.Label()
        Me.textGroup4Head = New System.Windows.Forms.TextBox()
        Me.labelGroup4Head = New System.Windows.Forms.Label()
        Me.textGroup3Head = New System.Windows.Forms.TextBox()
        Me.labelGroup3Head = New System.Windows.Forms.Label()
        Me.textGroup2Head = New System.Windows.Forms.TextBox()
        Me.labelGroup2Head = New System.Windows.Forms.Label()
        Me.textGroup1Head = New System.Windows.Forms.TextBox()
        Me.labelGroup1Head = New System.Windows.Forms.Label()
        Me.textPageHead = New System.Windows.Forms.TextBox()
        Me.labelPageHead = New System.Windows.Forms.Label()
        Me.textHead = New System.Windows.Forms.TextBox()
        Me.labelHead = New System.Windows.Forms.Label()
        Me.groupItem = New System.Windows.Forms.GroupBox()
        Me.checkPage5 = New System.Windows.Forms.CheckBox()
        Me.comboItem5 = New System.Windows.Forms.ComboBox()
        Me.labelItem5 = New System.Windows.Forms.Label()
        Me.checkPage4 = New System.Windows.Forms.CheckBox()
        Me.comboItem4 = New System.Windows.Forms.ComboBox()
        Me.labelItem4 = New System.Windows.Forms.Label()
        Me.checkPage3 = New System.Windows.Forms.CheckBox()
        Me.comboItem3 = New System.Windows.Forms.ComboBox()
        Me.labelItem3 = New System.Windows.Forms.Label()
        Me.checkPage2 = New System.Windows.Forms.CheckBox()
        Me.comboItem2 = New System.Windows.Forms.ComboBox()
        Me.labelItem2 = New System.Windows.Forms.Label()
        Me.checkPage1 = New System.Windows.Forms.CheckBox()
        Me.comboItem1 = New System.Windows.Forms.ComboBox()
        Me.labelItem1 = New System.Windows.Forms.Label()
        Me.groupTotal = New System.Windows.Forms.GroupBox()
        Me.comboTotal5 = New System.Windows.Forms.ComboBox()
        Me.labelTotal5 = New System.Windows.Forms.Label()
        Me.comboTotal4 = New System.Windows.Forms.ComboBox()
        Me.labelTotal4 = New System.Windows.Forms.Label()
        Me.comboTotal3 = New System.Windows.Forms.ComboBox()
        Me.labelTotal3 = New System.Windows.Forms.Label()
        Me.comboTotal2 = New System.Windows.Forms.ComboBox()
        Me.labelTotal2 = New System.Windows.Forms.Label()
        Me.comboTotal1 = New System.Windows.Forms.ComboBox()
        Me.labelTotal1 = New System.Windows.Forms.Label()
        Me.groupSection.SuspendLayout()
        Me.groupItem.SuspendLayout()
        Me.groupTotal.SuspendLayout()
        Me.SuspendLayout()
        '
        'buttonOK
        '
        Me.buttonOK.AutoSize = True
        Me.buttonOK.Location = New System.Drawing.Point(113, 350)
        Me.buttonOK.Name = "buttonOK"
        Me.buttonOK.Size = New System.Drawing.Size(70, 25)
        Me.buttonOK.TabIndex = 33
        Me.buttonOK.Text = "OK"
        '
        'buttonCancel
        '
        Me.buttonCancel.AutoSize = True
        Me.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.buttonCancel.Location = New System.Drawing.Point(190, 350)
        Me.buttonCancel.Name = "buttonCancel"
        Me.buttonCancel.Size = New System.Drawing.Size(70, 25)
        Me.buttonCancel.TabIndex = 34
        Me.buttonCancel.Text = "キャンセル"
        '
        'groupSection
        '
        Me.groupSection.AutoSize = True
        Me.groupSection.Controls.Add(Me.textFoot)
        Me.groupSection.Controls.Add(Me.labelFoot)
        Me.groupSection.Controls.Add(Me.textPageFoot)
        Me.groupSection.Controls.Add(Me.labelPageFoot)
        Me.groupSection.Controls.Add(Me.textGroup1Foot)
        Me.groupSection.Controls.Add(Me.labelGroup1Foot)
        Me.groupSection.Controls.Add(Me.textGroup2Foot)
        Me.groupSection.Controls.Add(Me.labelGroup2Foot)
        Me.groupSection.Controls.Add(Me.textGroup3Foot)
        Me.groupSection.Controls.Add(Me.labelGroup3Foot)
        Me.groupSection.Controls.Add(Me.textGroup4Foot)
        Me.groupSection.Controls.Add(Me.labelGroup4Foot)
        Me.groupSection.Controls.Add(Me.textGroup5Foot)
        Me.groupSection.Controls.Add(Me.labelGroup5Foot)
        Me.groupSection.Controls.Add(Me.textDetails)
        Me.groupSection.Controls.Add(Me.labelDetails)
        Me.groupSection.Controls.Add(Me.textGroup5Head)
        Me.groupSection.Controls.Add(Me.labelGroup5Head)
        Me.groupSection.Controls.Add(Me.textGroup4Head)
        Me.groupSection.Controls.Add(Me.labelGroup4Head)
        Me.groupSection.Controls.Add(Me.textGroup3Head)
        Me.groupSection.Controls.Add(Me.labelGroup3Head)
        Me.groupSection.Controls.Add(Me.textGroup2Head)
        Me.groupSection.Controls.Add(Me.labelGroup2Head)
        Me.groupSection.Controls.Add(Me.textGroup1Head)
        Me.groupSection.Controls.Add(Me.labelGroup1Head)
        Me.groupSection.Controls.Add(Me.textPageHead)
        Me.groupSection.Controls.Add(Me.labelPageHead)
        Me.groupSection.Controls.Add(Me.textHead)
        Me.groupSection.Controls.Add(Me.labelHead)
        Me.groupSection.Location = New System.Drawing.Point(292, 13)
        Me.groupSection.Margin = New System.Windows.Forms.Padding(0)
        Me.groupSection.Name = "groupSection"
        Me.groupSection.Padding = New System.Windows.Forms.Padding(0)
        Me.groupSection.Size = New System.Drawing.Size(196, 382)
        Me.groupSection.TabIndex = 17
        Me.groupSection.TabStop = False
        Me.groupSection.Text = "各セクションの高さ(cm単位)"
        '
        'textFoot
        '
        Me.textFoot.Location = New System.Drawing.Point(119, 345)
        Me.textFoot.Margin = New System.Windows.Forms.Padding(0)
        Me.textFoot.Name = "textFoot"
        Me.textFoot.Size = New System.Drawing.Size(56, 22)
        Me.textFoot.TabIndex = 32
        Me.textFoot.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'labelFoot
        '
        Me.labelFoot.AutoSize = True
        Me.labelFoot.Location = New System.Drawing.Point(10, 345)
        Me.labelFoot.Name = "labelFoot"
        Me.labelFoot.Size = New System.Drawing.Size(37, 13)
        Me.labelFoot.TabIndex = 58
        Me.labelFoot.Text = "フッター"
        '
        'textPageFoot
        '
        Me.textPageFoot.Location = New System.Drawing.Point(119, 322)
        Me.textPageFoot.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.textPageFoot.Name = "textPageFoot"
        Me.textPageFoot.Size = New System.Drawing.Size(56, 22)
        Me.textPageFoot.TabIndex = 31
        Me.textPageFoot.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'labelPageFoot
        '
        Me.labelPageFoot.AutoSize = True
        Me.labelPageFoot.Location = New System.Drawing.Point(10, 322)
        Me.labelPageFoot.Name = "labelPageFoot"
        Me.labelPageFoot.Size = New System.Drawing.Size(62, 13)
        Me.labelPageFoot.TabIndex = 56
        Me.labelPageFoot.Text = "ページフッター"
        '
        'textGroup1Foot
        '
        Me.textGroup1Foot.Location = New System.Drawing.Point(119, 299)
        Me.textGroup1Foot.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.textGroup1Foot.Name = "textGroup1Foot"
        Me.textGroup1Foot.Size = New System.Drawing.Size(56, 22)
        Me.textGroup1Foot.TabIndex = 30
        Me.textGroup1Foot.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'labelGroup1Foot
        '
        Me.labelGroup1Foot.AutoSize = True
        Me.labelGroup1Foot.Location = New System.Drawing.Point(10, 299)
        Me.labelGroup1Foot.Name = "labelGroup1Foot"
        Me.labelGroup1Foot.Size = New System.Drawing.Size(80, 13)
        Me.labelGroup1Foot.TabIndex = 54
        Me.labelGroup1Foot.Text = "グループ１フッター"
        '
        'textGroup2Foot
        '
        Me.textGroup2Foot.Location = New System.Drawing.Point(119, 276)
        Me.textGroup2Foot.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.textGroup2Foot.Name = "textGroup2Foot"
        Me.textGroup2Foot.Size = New System.Drawing.Size(56, 22)
        Me.textGroup2Foot.TabIndex = 29
        Me.textGroup2Foot.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'labelGroup2Foot
        '
        Me.labelGroup2Foot.AutoSize = True
        Me.labelGroup2Foot.Location = New System.Drawing.Point(10, 276)
        Me.labelGroup2Foot.Name = "labelGroup2Foot"
        Me.labelGroup2Foot.Size = New System.Drawing.Size(80, 13)
        Me.labelGroup2Foot.TabIndex = 52
        Me.labelGroup2Foot.Text = "グループ２フッター"
        '
        'textGroup3Foot
        '
        Me.textGroup3Foot.Location = New System.Drawing.Point(119, 253)
        Me.textGroup3Foot.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.textGroup3Foot.Name = "textGroup3Foot"
        Me.textGroup3Foot.Size = New System.Drawing.Size(56, 22)
        Me.textGroup3Foot.TabIndex = 28
        Me.textGroup3Foot.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'labelGroup3Foot
        '
        Me.labelGroup3Foot.AutoSize = True
        Me.labelGroup3Foot.Location = New System.Drawing.Point(10, 253)
        Me.labelGroup3Foot.Name = "labelGroup3Foot"
        Me.labelGroup3Foot.Size = New System.Drawing.Size(80, 13)
        Me.labelGroup3Foot.TabIndex = 50
        Me.labelGroup3Foot.Text = "グループ３フッター"
        '
        'textGroup4Foot
        '
        Me.textGroup4Foot.Location = New System.Drawing.Point(119, 230)
        Me.textGroup4Foot.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.textGroup4Foot.Name = "textGroup4Foot"
        Me.textGroup4Foot.Size = New System.Drawing.Size(56, 22)
        Me.textGroup4Foot.TabIndex = 27
        Me.textGroup4Foot.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'labelGroup4Foot
        '
        Me.labelGroup4Foot.AutoSize = True
        Me.labelGroup4Foot.Location = New System.Drawing.Point(10, 230)
        Me.labelGroup4Foot.Name = "labelGroup4Foot"
        Me.labelGroup4Foot.Size = New System.Drawing.Size(80, 13)
        Me.labelGroup4Foot.TabIndex = 48
        Me.labelGroup4Foot.Text = "グループ４フッター"
        '
        'textGroup5Foot
        '
        Me.textGroup5Foot.Location = New System.Drawing.Point(119, 207)
        Me.textGroup5Foot.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.textGroup5Foot.Name = "textGroup5Foot"
        Me.textGroup5Foot.Size = New System.Drawing.Size(56, 22)
        Me.textGroup5Foot.TabIndex = 26
        Me.textGroup5Foot.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'labelGroup5Foot
        '
        Me.labelGroup5Foot.AutoSize = True
        Me.labelGroup5Foot.Location = New System.Drawing.Point(10, 207)
        Me.labelGroup5Foot.Name = "labelGroup5Foot"
        Me.labelGroup5Foot.Size = New System.Drawing.Size(80, 13)
        Me.labelGroup5Foot.TabIndex = 46
        Me.labelGroup5Foot.Text = "グループ５フッター"
        '
        'textDetails
        '
        Me.textDetails.Location = New System.Drawing.Point(119, 184)
        Me.textDetails.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.textDetails.Name = "textDetails"
        Me.textDetails.Size = New System.Drawing.Size(56, 22)
        Me.textDetails.TabIndex = 25
        Me.textDetails.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'labelDetails
        '
        Me.labelDetails.AutoSize = True
        Me.labelDetails.Location = New System.Drawing.Point(10, 184)
        Me.labelDetails.Name = "labelDetails"
        Me.labelDetails.Size = New System.Drawing.Size(29, 13)
        Me.labelDetails.TabIndex = 44
        Me.labelDetails.Text = "詳細"
        '
        'textGroup5Head
        '
        Me.textGroup5Head.Location = New System.Drawing.Point(119, 161)
        Me.textGroup5Head.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.textGroup5Head.Name = "textGroup5Head"
        Me.textGroup5Head.Size = New System.Drawing.Size(56, 22)
        Me.textGroup5Head.TabIndex = 24
        Me.textGroup5Head.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'labelGroup5Head
        '
        Me.labelGroup5Head.AutoSize = True
        Me.labelGroup5Head.Location = New System.Drawing.Point(10, 161)
        Me.labelGroup5Head.Name = "labelGroup5Head"
        Me.labelGroup5Head.Size = New System.Drawing.Size(81, 13)
        Me.labelGroup5Head.TabIndex = 42
        Me.labelGroup5Head.Text = "グループ５ヘッダー"
        '
        'textGroup4Head
        '
        Me.textGroup4Head.Location = New System.Drawing.Point(119, 138)
        Me.textGroup4Head.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.textGroup4Head.Name = "textGroup4Head"
        Me.textGroup4Head.Size = New System.Drawing.Size(56, 22)
        Me.textGroup4Head.TabIndex = 23
        Me.textGroup4Head.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'labelGroup4Head
        '
        Me.labelGroup4Head.AutoSize = True
        Me.labelGroup4Head.Location = New System.Drawing.Point(10, 138)
        Me.labelGroup4Head.Name = "labelGroup4Head"
        Me.labelGroup4Head.Size = New System.Drawing.Size(81, 13)
        Me.labelGroup4Head.TabIndex = 40
        Me.labelGroup4Head.Text = "グループ４ヘッダー"
        '
        'textGroup3Head
        '
        Me.textGroup3Head.Location = New System.Drawing.Point(119, 115)
        Me.textGroup3Head.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.textGroup3Head.Name = "textGroup3Head"
        Me.textGroup3Head.Size = New System.Drawing.Size(56, 22)
        Me.textGroup3Head.TabIndex = 22
        Me.textGroup3Head.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'labelGroup3Head
        '
        Me.labelGroup3Head.AutoSize = True
        Me.labelGroup3Head.Location = New System.Drawing.Point(10, 115)
        Me.labelGroup3Head.Name = "labelGroup3Head"
        Me.labelGroup3Head.Size = New System.Drawing.Size(81, 13)
        Me.labelGroup3Head.TabIndex = 38
        Me.labelGroup3Head.Text = "グループ３ヘッダー"
        '
        'textGroup2Head
        '
        Me.textGroup2Head.Location = New System.Drawing.Point(119, 92)
        Me.textGroup2Head.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.textGroup2Head.Name = "textGroup2Head"
        Me.textGroup2Head.Size = New System.Drawing.Size(56, 22)
        Me.textGroup2Head.TabIndex = 21
        Me.textGroup2Head.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'labelGroup2Head
        '
        Me.labelGroup2Head.AutoSize = True
        Me.labelGroup2Head.Location = New System.Drawing.Point(10, 92)
        Me.labelGroup2Head.Name = "labelGroup2Head"
        Me.labelGroup2Head.Size = New System.Drawing.Size(81, 13)
        Me.labelGroup2Head.TabIndex = 36
        Me.labelGroup2Head.Text = "グループ２ヘッダー"
        '
        'textGroup1Head
        '
        Me.textGroup1Head.Location = New System.Drawing.Point(119, 69)
        Me.textGroup1Head.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.textGroup1Head.Name = "textGroup1Head"
        Me.textGroup1Head.Size = New System.Drawing.Size(56, 22)
        Me.textGroup1Head.TabIndex = 20
        Me.textGroup1Head.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'labelGroup1Head
        '
        Me.labelGroup1Head.AutoSize = True
        Me.labelGroup1Head.Location = New System.Drawing.Point(10, 69)
        Me.labelGroup1Head.Name = "labelGroup1Head"
        Me.labelGroup1Head.Size = New System.Drawing.Size(81, 13)
        Me.labelGroup1Head.TabIndex = 34
        Me.labelGroup1Head.Text = "グループ１ヘッダー"
        '
        'textPageHead
        '
        Me.textPageHead.Location = New System.Drawing.Point(119, 46)
        Me.textPageHead.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.textPageHead.Name = "textPageHead"
        Me.textPageHead.Size = New System.Drawing.Size(56, 22)
        Me.textPageHead.TabIndex = 19
        Me.textPageHead.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'labelPageHead
        '
        Me.labelPageHead.AutoSize = True
        Me.labelPageHead.Location = New System.Drawing.Point(10, 46)
        Me.labelPageHead.Name = "labelPageHead"
        Me.labelPageHead.Size = New System.Drawing.Size(63, 13)
        Me.labelPageHead.TabIndex = 32
        Me.labelPageHead.Text = "ページヘッダー"
        '
        'textHead
        '
        Me.textHead.Location = New System.Drawing.Point(119, 23)
        Me.textHead.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.textHead.Name = "textHead"
        Me.textHead.Size = New System.Drawing.Size(56, 22)
        Me.textHead.TabIndex = 18
        Me.textHead.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'labelHead
        '
        Me.labelHead.AutoSize = True
        Me.labelHead.Location = New System.Drawing.Point(10, 23)
        Me.labelHead.Name = "labelHead"
        Me.labelHead.Size = New System.Drawing.Size(38, 13)
        Me.labelHead.TabIndex = 30
        Me.labelHead.Text = "ヘッダー"
        '
        'groupItem
        '
        Me.groupItem.AutoSize = True
        Me.groupItem.Controls.Add(Me.checkPage5)
        Me.groupItem.Controls.Add(Me.comboItem5)
        Me.groupItem.Controls.Add(Me.labelItem5)
        Me.groupItem.Controls.Add(Me.checkPage4)
        Me.groupItem.Controls.Add(Me.comboItem4)
        Me.groupItem.Controls.Add(Me.labelItem4)
        Me.groupItem.Controls.Add(Me.checkPage3)
        Me.groupItem.Controls.Add(Me.comboItem3)
        Me.groupItem.Controls.Add(Me.labelItem3)
        Me.groupItem.Controls.Add(Me.checkPage2)
        Me.groupItem.Controls.Add(Me.comboItem2)
        Me.groupItem.Controls.Add(Me.labelItem2)
        Me.groupItem.Controls.Add(Me.checkPage1)
        Me.groupItem.Controls.Add(Me.comboItem1)
        Me.groupItem.Controls.Add(Me.labelItem1)
        Me.groupItem.Location = New System.Drawing.Point(10, 11)
        Me.groupItem.Margin = New System.Windows.Forms.Padding(0)
        Me.groupItem.Name = "groupItem"
        Me.groupItem.Padding = New System.Windows.Forms.Padding(0)
        Me.groupItem.Size = New System.Drawing.Size(264, 147)
        Me.groupItem.TabIndex = 0
        Me.groupItem.TabStop = False
        Me.groupItem.Text = "グループ化する項目"
        '
        'checkPage5
        '
        Me.checkPage5.AutoSize = True
        Me.checkPage5.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.checkPage5.Location = New System.Drawing.Point(208, 111)
        Me.checkPage5.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.checkPage5.Name = "checkPage5"
        Me.checkPage5.Size = New System.Drawing.Size(48, 17)
        Me.checkPage5.TabIndex = 10
        Me.checkPage5.Text = "改頁"
        Me.checkPage5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.checkPage5.UseVisualStyleBackColor = True
        '
        'comboItem5
        '
        Me.comboItem5.BackColor = System.Drawing.Color.White
        Me.comboItem5.Cursor = System.Windows.Forms.Cursors.Default
        Me.comboItem5.ForeColor = System.Drawing.SystemColors.WindowText
        Me.comboItem5.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.comboItem5.Location = New System.Drawing.Point(79, 108)
        Me.comboItem5.Name = "comboItem5"
        Me.comboItem5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comboItem5.Size = New System.Drawing.Size(127, 21)
        Me.comboItem5.TabIndex = 9
        '
        'labelItem5
        '
        Me.labelItem5.AutoSize = True
        Me.labelItem5.Location = New System.Drawing.Point(12, 111)
        Me.labelItem5.Name = "labelItem5"
        Me.labelItem5.Size = New System.Drawing.Size(50, 13)
        Me.labelItem5.TabIndex = 41
        Me.labelItem5.Text = "グループ５"
        '
        'checkPage4
        '
        Me.checkPage4.AutoSize = True
        Me.checkPage4.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.checkPage4.Location = New System.Drawing.Point(208, 90)
        Me.checkPage4.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.checkPage4.Name = "checkPage4"
        Me.checkPage4.Size = New System.Drawing.Size(48, 17)
        Me.checkPage4.TabIndex = 8
        Me.checkPage4.Text = "改頁"
        Me.checkPage4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.checkPage4.UseVisualStyleBackColor = True
        '
        'comboItem4
        '
        Me.comboItem4.BackColor = System.Drawing.Color.White
        Me.comboItem4.Cursor = System.Windows.Forms.Cursors.Default
        Me.comboItem4.ForeColor = System.Drawing.SystemColors.WindowText
        Me.comboItem4.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.comboItem4.Location = New System.Drawing.Point(79, 86)
        Me.comboItem4.Name = "comboItem4"
        Me.comboItem4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comboItem4.Size = New System.Drawing.Size(127, 21)
        Me.comboItem4.TabIndex = 7
        '
        'labelItem4
        '
        Me.labelItem4.AutoSize = True
        Me.labelItem4.Location = New System.Drawing.Point(12, 89)
        Me.labelItem4.Name = "labelItem4"
        Me.labelItem4.Size = New System.Drawing.Size(50, 13)
        Me.labelItem4.TabIndex = 38
        Me.labelItem4.Text = "グループ４"
        '
        'checkPage3
        '
        Me.checkPage3.AutoSize = True
        Me.checkPage3.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.checkPage3.Location = New System.Drawing.Point(208, 67)
        Me.checkPage3.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.checkPage3.Name = "checkPage3"
        Me.checkPage3.Size = New System.Drawing.Size(48, 17)
        Me.checkPage3.TabIndex = 6
        Me.checkPage3.Text = "改頁"
        Me.checkPage3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.checkPage3.UseVisualStyleBackColor = True
        '
        'comboItem3
        '
        Me.comboItem3.BackColor = System.Drawing.Color.White
        Me.comboItem3.Cursor = System.Windows.Forms.Cursors.Default
        Me.comboItem3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.comboItem3.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.comboItem3.Location = New System.Drawing.Point(79, 64)
        Me.comboItem3.Name = "comboItem3"
        Me.comboItem3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comboItem3.Size = New System.Drawing.Size(127, 21)
        Me.comboItem3.TabIndex = 5
        '
        'labelItem3
        '
        Me.labelItem3.AutoSize = True
        Me.labelItem3.Location = New System.Drawing.Point(12, 67)
        Me.labelItem3.Name = "labelItem3"
        Me.labelItem3.Size = New System.Drawing.Size(50, 13)
        Me.labelItem3.TabIndex = 35
        Me.labelItem3.Text = "グループ３"
        '
        'checkPage2
        '
        Me.checkPage2.AutoSize = True
        Me.checkPage2.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.checkPage2.Location = New System.Drawing.Point(208, 45)
        Me.checkPage2.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.checkPage2.Name = "checkPage2"
        Me.checkPage2.Size = New System.Drawing.Size(48, 17)
        Me.checkPage2.TabIndex = 4
        Me.checkPage2.Text = "改頁"
        Me.checkPage2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.checkPage2.UseVisualStyleBackColor = True
        '
        'comboItem2
        '
        Me.comboItem2.BackColor = System.Drawing.Color.White
        Me.comboItem2.Cursor = System.Windows.Forms.Cursors.Default
        Me.comboItem2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.comboItem2.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.comboItem2.Location = New System.Drawing.Point(79, 42)
        Me.comboItem2.Name = "comboItem2"
        Me.comboItem2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comboItem2.Size = New System.Drawing.Size(127, 21)
        Me.comboItem2.TabIndex = 3
        '
        'labelItem2
        '
        Me.labelItem2.AutoSize = True
        Me.labelItem2.Location = New System.Drawing.Point(12, 45)
        Me.labelItem2.Name = "labelItem2"
        Me.labelItem2.Size = New System.Drawing.Size(50, 13)
        Me.labelItem2.TabIndex = 32
        Me.labelItem2.Text = "グループ２"
        '
        'checkPage1
        '
        Me.checkPage1.AutoSize = True
        Me.checkPage1.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.checkPage1.Location = New System.Drawing.Point(208, 20)
        Me.checkPage1.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.checkPage1.Name = "checkPage1"
        Me.checkPage1.Size = New System.Drawing.Size(48, 17)
        Me.checkPage1.TabIndex = 2
        Me.checkPage1.Text = "改頁"
        Me.checkPage1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.checkPage1.UseVisualStyleBackColor = True
        '
        'comboItem1
        '
        Me.comboItem1.BackColor = System.Drawing.Color.White
        Me.comboItem1.Cursor = System.Windows.Forms.Cursors.Default
        Me.comboItem1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.comboItem1.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.comboItem1.Location = New System.Drawing.Point(79, 20)
        Me.comboItem1.Name = "comboItem1"
        Me.comboItem1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comboItem1.Size = New System.Drawing.Size(127, 21)
        Me.comboItem1.TabIndex = 1
        '
        'labelItem1
        '
        Me.labelItem1.AutoSize = True
        Me.labelItem1.Location = New System.Drawing.Point(12, 20)
        Me.labelItem1.Name = "labelItem1"
        Me.labelItem1.Size = New System.Drawing.Size(50, 13)
        Me.labelItem1.TabIndex = 29
        Me.labelItem1.Text = "グループ１"
        '
        'groupTotal
        '
        Me.groupTotal.AutoSize = True
        Me.groupTotal.Controls.Add(Me.comboTotal5)
        Me.groupTotal.Controls.Add(Me.labelTotal5)
        Me.groupTotal.Controls.Add(Me.comboTotal4)
        Me.groupTotal.Controls.Add(Me.labelTotal4)
        Me.groupTotal.Controls.Add(Me.comboTotal3)
        Me.groupTotal.Controls.Add(Me.labelTotal3)
        Me.groupTotal.Controls.Add(Me.comboTotal2)
        Me.groupTotal.Controls.Add(Me.labelTotal2)
        Me.groupTotal.Controls.Add(Me.comboTotal1)
        Me.groupTotal.Controls.Add(Me.labelTotal1)
        Me.groupTotal.Location = New System.Drawing.Point(10, 168)
        Me.groupTotal.Margin = New System.Windows.Forms.Padding(0)
        Me.groupTotal.Name = "groupTotal"
        Me.groupTotal.Padding = New System.Windows.Forms.Padding(0)
        Me.groupTotal.Size = New System.Drawing.Size(264, 153)
        Me.groupTotal.TabIndex = 11
        Me.groupTotal.TabStop = False
        Me.groupTotal.Text = "集計する項目"
        '
        'comboTotal5
        '
        Me.comboTotal5.BackColor = System.Drawing.Color.White
        Me.comboTotal5.Cursor = System.Windows.Forms.Cursors.Default
        Me.comboTotal5.ForeColor = System.Drawing.SystemColors.WindowText
        Me.comboTotal5.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.comboTotal5.Location = New System.Drawing.Point(79, 114)
        Me.comboTotal5.Name = "comboTotal5"
        Me.comboTotal5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comboTotal5.Size = New System.Drawing.Size(127, 21)
        Me.comboTotal5.TabIndex = 16
        '
        'labelTotal5
        '
        Me.labelTotal5.AutoSize = True
        Me.labelTotal5.Location = New System.Drawing.Point(12, 117)
        Me.labelTotal5.Name = "labelTotal5"
        Me.labelTotal5.Size = New System.Drawing.Size(40, 13)
        Me.labelTotal5.TabIndex = 52
        Me.labelTotal5.Text = "集計５"
        '
        'comboTotal4
        '
        Me.comboTotal4.BackColor = System.Drawing.Color.White
        Me.comboTotal4.Cursor = System.Windows.Forms.Cursors.Default
        Me.comboTotal4.ForeColor = System.Drawing.SystemColors.WindowText
        Me.comboTotal4.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.comboTotal4.Location = New System.Drawing.Point(79, 91)
        Me.comboTotal4.Name = "comboTotal4"
        Me.comboTotal4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comboTotal4.Size = New System.Drawing.Size(127, 21)
        Me.comboTotal4.TabIndex = 15
        '
        'labelTotal4
        '
        Me.labelTotal4.AutoSize = True
        Me.labelTotal4.Location = New System.Drawing.Point(12, 94)
        Me.labelTotal4.Name = "labelTotal4"
        Me.labelTotal4.Size = New System.Drawing.Size(40, 13)
        Me.labelTotal4.TabIndex = 50
        Me.labelTotal4.Text = "集計４"
        '
        'comboTotal3
        '
        Me.comboTotal3.BackColor = System.Drawing.Color.White
        Me.comboTotal3.Cursor = System.Windows.Forms.Cursors.Default
        Me.comboTotal3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.comboTotal3.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.comboTotal3.Location = New System.Drawing.Point(79, 68)
        Me.comboTotal3.Name = "comboTotal3"
        Me.comboTotal3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comboTotal3.Size = New System.Drawing.Size(127, 21)
        Me.comboTotal3.TabIndex = 14
        '
        'labelTotal3
        '
        Me.labelTotal3.AutoSize = True
        Me.labelTotal3.Location = New System.Drawing.Point(12, 71)
        Me.labelTotal3.Name = "labelTotal3"
        Me.labelTotal3.Size = New System.Drawing.Size(40, 13)
        Me.labelTotal3.TabIndex = 48
        Me.labelTotal3.Text = "集計３"
        '
        'comboTotal2
        '
        Me.comboTotal2.BackColor = System.Drawing.Color.White
        Me.comboTotal2.Cursor = System.Windows.Forms.Cursors.Default
        Me.comboTotal2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.comboTotal2.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.comboTotal2.Location = New System.Drawing.Point(79, 45)
        Me.comboTotal2.Name = "comboTotal2"
        Me.comboTotal2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comboTotal2.Size = New System.Drawing.Size(127, 21)
        Me.comboTotal2.TabIndex = 13
        '
        'labelTotal2
        '
        Me.labelTotal2.AutoSize = True
        Me.labelTotal2.Location = New System.Drawing.Point(12, 48)
        Me.labelTotal2.Name = "labelTotal2"
        Me.labelTotal2.Size = New System.Drawing.Size(40, 13)
        Me.labelTotal2.TabIndex = 46
        Me.labelTotal2.Text = "集計２"
        '
        'comboTotal1
        '
        Me.comboTotal1.BackColor = System.Drawing.Color.White
        Me.comboTotal1.Cursor = System.Windows.Forms.Cursors.Default
        Me.comboTotal1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.comboTotal1.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.comboTotal1.Location = New System.Drawing.Point(79, 22)
        Me.comboTotal1.Name = "comboTotal1"
        Me.comboTotal1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comboTotal1.Size = New System.Drawing.Size(127, 21)
        Me.comboTotal1.TabIndex = 12
        '
        'labelTotal1
        '
        Me.labelTotal1.AutoSize = True
        Me.labelTotal1.Location = New System.Drawing.Point(12, 23)
        Me.labelTotal1.Name = "labelTotal1"
        Me.labelTotal1.Size = New System.Drawing.Size(40, 13)
        Me.labelTotal1.TabIndex = 44
        Me.labelTotal1.Text = "集計１"
        '
        'dSListSection
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(506, 408)
        Me.Controls.Add(Me.groupTotal)
        Me.Controls.Add(Me.groupItem)
        Me.Controls.Add(Me.groupSection)
        Me.Controls.Add(Me.buttonOK)
        Me.Controls.Add(Me.buttonCancel)
        Me.Font = New System.Drawing.Font("Yu Gothic UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dSListSection"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "dSListSection"
        Me.groupSection.ResumeLayout(False)
        Me.groupSection.PerformLayout()
        Me.groupItem.ResumeLayout(False)
        Me.groupItem.PerformLayout()
        Me.groupTotal.ResumeLayout(False)
        Me.groupTotal.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents buttonOK As Button
    Friend WithEvents buttonCancel As Button
    Public WithEvents ToolTip1 As ToolTip
    Friend WithEvents groupSection As GroupBox
    Friend WithEvents textGroup4Head As TextBox
    Friend WithEvents labelGroup4Head As Label
    Friend WithEvents textGroup3Head As TextBox
    Friend WithEvents labelGroup3Head As Label
    Friend WithEvents textGroup2Head As TextBox
    Friend WithEvents labelGroup2Head As Label
    Friend WithEvents textGroup1Head As TextBox
    Friend WithEvents labelGroup1Head As Label
    Friend WithEvents textPageHead As TextBox
    Friend WithEvents labelPageHead As Label
    Friend WithEvents textHead As TextBox
    Friend WithEvents labelHead As Label
    Friend WithEvents textFoot As TextBox
    Friend WithEvents labelFoot As Label
    Friend WithEvents textPageFoot As TextBox
    Friend WithEvents labelPageFoot As Label
    Friend WithEvents textGroup1Foot As TextBox
    Friend WithEvents labelGroup1Foot As Label
    Friend WithEvents textGroup2Foot As TextBox
    Friend WithEvents labelGroup2Foot As Label
    Friend WithEvents textGroup3Foot As TextBox
    Friend WithEvents labelGroup3Foot As Label
    Friend WithEvents textGroup4Foot As TextBox
    Friend WithEvents labelGroup4Foot As Label
    Friend WithEvents textGroup5Foot As TextBox
    Friend WithEvents labelGroup5Foot As Label
    Friend WithEvents textDetails As TextBox
    Friend WithEvents labelDetails As Label
    Friend WithEvents textGroup5Head As TextBox
    Friend WithEvents labelGroup5Head As Label
    Friend WithEvents groupItem As GroupBox
    Friend WithEvents checkPage5 As CheckBox
    Public WithEvents comboItem5 As ComboBox
    Friend WithEvents labelItem5 As Label
    Friend WithEvents checkPage4 As CheckBox
    Public WithEvents comboItem4 As ComboBox
    Friend WithEvents labelItem4 As Label
    Friend WithEvents checkPage3 As CheckBox
    Public WithEvents comboItem3 As ComboBox
    Friend WithEvents labelItem3 As Label
    Friend WithEvents checkPage2 As CheckBox
    Public WithEvents comboItem2 As ComboBox
    Friend WithEvents labelItem2 As Label
    Friend WithEvents checkPage1 As CheckBox
    Public WithEvents comboItem1 As ComboBox
    Friend WithEvents labelItem1 As Label
    Friend WithEvents groupTotal As GroupBox
    Public WithEvents comboTotal5 As ComboBox
    Friend WithEvents labelTotal5 As Label
    Public WithEvents comboTotal4 As ComboBox
    Friend WithEvents labelTotal4 As Label
    Public WithEvents comboTotal3 As ComboBox
    Friend WithEvents labelTotal3 As Label
    Public WithEvents comboTotal2 As ComboBox
    Friend WithEvents labelTotal2 As Label
    Public WithEvents comboTotal1 As ComboBox
    Friend WithEvents labelTotal1 As Label
End Class
