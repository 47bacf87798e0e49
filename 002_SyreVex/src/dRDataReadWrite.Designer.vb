<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Drdatareadwrite
    Inherits System.Windows.Forms.Form
#Region "Windows フォーム デザイナ"

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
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
    'メモ:  以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim dataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim dataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.labelFileSet = New System.Windows.Forms.Label()
        Me.textFileSet = New System.Windows.Forms.TextBox()
        Me.buttonFileSet = New System.Windows.Forms.Button()
        Me.labelField = New System.Windows.Forms.Label()
        Me.labelOutput = New System.Windows.Forms.Label()
        Me.buttonAllSet = New System.Windows.Forms.Button()
        Me.buttonReset = New System.Windows.Forms.Button()
        Me.buttonRun = New System.Windows.Forms.Button()
        Me.buttonSave = New System.Windows.Forms.Button()
        Me.buttonClose = New System.Windows.Forms.Button()
        Me.textHint = New System.Windows.Forms.TextBox()
        Me.checkHeader = New System.Windows.Forms.CheckBox()
        Me.checkDNoAdd = New System.Windows.Forms.CheckBox()
        Me.checkFileDelete = New System.Windows.Forms.CheckBox()
        Me.gridOutput = New System.Windows.Forms.DataGridView()
        Me.OrderNo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FDsp = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FType = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FLine = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FLeng = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.gridField = New System.Windows.Forms.DataGridView()
        Me.F_No = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.F_Name = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.F_Type = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.F_Dnp = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.F_Leng = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.labelSheetName = New System.Windows.Forms.Label()
        Me.comboSheetName = New System.Windows.Forms.ComboBox()
        Me.buttonCheck = New System.Windows.Forms.Button()
        Me.checkBlankLine = New System.Windows.Forms.CheckBox()
        Me.fncMenu = New System.Windows.Forms.MenuStrip()
        Me.checkMatch = New System.Windows.Forms.CheckBox()
        Me.comboMatchField = New System.Windows.Forms.ComboBox()
        Me.buttonSkip = New System.Windows.Forms.Button()
        Me.CheckBoxSpaceCut = New System.Windows.Forms.CheckBox()
        Me.CheckBoxDigitCut = New System.Windows.Forms.CheckBox()
        Me.CheckBoxFieldCut = New System.Windows.Forms.CheckBox()
        Me.ComboZeroPad = New System.Windows.Forms.ComboBox()
        Me.LabelZeroPad = New System.Windows.Forms.Label()
        Me.ComboEncode = New System.Windows.Forms.ComboBox()
        Me.LabelEncode = New System.Windows.Forms.Label()
        Me.ComboQuotation = New System.Windows.Forms.ComboBox()
        Me.LabelQuotation = New System.Windows.Forms.Label()
        Me.ComboKugiriMoji = New System.Windows.Forms.ComboBox()
        Me.LabelKugiriMoji = New System.Windows.Forms.Label()
        Me.LabelFileType = New System.Windows.Forms.Label()
        Me.ComboFileType = New System.Windows.Forms.ComboBox()
        CType(Me.gridOutput, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gridField, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'labelFileSet
        '
        Me.labelFileSet.AutoSize = True
        Me.labelFileSet.Location = New System.Drawing.Point(7, 33)
        Me.labelFileSet.Name = "labelFileSet"
        Me.labelFileSet.Size = New System.Drawing.Size(61, 13)
        Me.labelFileSet.TabIndex = 27
        Me.labelFileSet.Text = "対象ファイル"
        '
        'textFileSet
        '
        Me.textFileSet.BackColor = System.Drawing.SystemColors.Window
        Me.textFileSet.Location = New System.Drawing.Point(93, 31)
        Me.textFileSet.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.textFileSet.Name = "textFileSet"
        Me.textFileSet.Size = New System.Drawing.Size(344, 22)
        Me.textFileSet.TabIndex = 0
        '
        'buttonFileSet
        '
        Me.buttonFileSet.AutoSize = True
        Me.buttonFileSet.Location = New System.Drawing.Point(442, 29)
        Me.buttonFileSet.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.buttonFileSet.Name = "buttonFileSet"
        Me.buttonFileSet.Size = New System.Drawing.Size(49, 23)
        Me.buttonFileSet.TabIndex = 29
        Me.buttonFileSet.Text = "参照"
        Me.buttonFileSet.UseVisualStyleBackColor = True
        '
        'labelField
        '
        Me.labelField.AutoSize = True
        Me.labelField.Location = New System.Drawing.Point(10, 76)
        Me.labelField.Name = "labelField"
        Me.labelField.Size = New System.Drawing.Size(53, 13)
        Me.labelField.TabIndex = 30
        Me.labelField.Text = "データ項目"
        '
        'labelOutput
        '
        Me.labelOutput.AutoSize = True
        Me.labelOutput.Location = New System.Drawing.Point(281, 76)
        Me.labelOutput.Name = "labelOutput"
        Me.labelOutput.Size = New System.Drawing.Size(62, 13)
        Me.labelOutput.TabIndex = 31
        Me.labelOutput.Text = "入出力項目"
        '
        'buttonAllSet
        '
        Me.buttonAllSet.AutoSize = True
        Me.buttonAllSet.Location = New System.Drawing.Point(233, 129)
        Me.buttonAllSet.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.buttonAllSet.Name = "buttonAllSet"
        Me.buttonAllSet.Size = New System.Drawing.Size(50, 23)
        Me.buttonAllSet.TabIndex = 34
        Me.buttonAllSet.TabStop = False
        Me.buttonAllSet.Text = "全指定"
        Me.buttonAllSet.UseVisualStyleBackColor = True
        '
        'buttonReset
        '
        Me.buttonReset.AutoSize = True
        Me.buttonReset.Location = New System.Drawing.Point(233, 229)
        Me.buttonReset.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.buttonReset.Name = "buttonReset"
        Me.buttonReset.Size = New System.Drawing.Size(50, 23)
        Me.buttonReset.TabIndex = 35
        Me.buttonReset.TabStop = False
        Me.buttonReset.Text = "全解除"
        Me.buttonReset.UseVisualStyleBackColor = True
        '
        'buttonRun
        '
        Me.buttonRun.AutoSize = True
        Me.buttonRun.Location = New System.Drawing.Point(531, 361)
        Me.buttonRun.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.buttonRun.Name = "buttonRun"
        Me.buttonRun.Size = New System.Drawing.Size(75, 25)
        Me.buttonRun.TabIndex = 36
        Me.buttonRun.TabStop = False
        Me.buttonRun.Text = "F5:実行"
        Me.buttonRun.UseVisualStyleBackColor = True
        '
        'buttonSave
        '
        Me.buttonSave.AutoSize = True
        Me.buttonSave.Location = New System.Drawing.Point(531, 387)
        Me.buttonSave.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.buttonSave.Name = "buttonSave"
        Me.buttonSave.Size = New System.Drawing.Size(75, 25)
        Me.buttonSave.TabIndex = 37
        Me.buttonSave.TabStop = False
        Me.buttonSave.Text = "F7:保存"
        Me.buttonSave.UseVisualStyleBackColor = True
        '
        'buttonClose
        '
        Me.buttonClose.AutoSize = True
        Me.buttonClose.Location = New System.Drawing.Point(531, 413)
        Me.buttonClose.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.buttonClose.Name = "buttonClose"
        Me.buttonClose.Size = New System.Drawing.Size(75, 25)
        Me.buttonClose.TabIndex = 38
        Me.buttonClose.TabStop = False
        Me.buttonClose.Text = "F12:戻る"
        Me.buttonClose.UseVisualStyleBackColor = True
        '
        'textHint
        '
        Me.textHint.Location = New System.Drawing.Point(9, 382)
        Me.textHint.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.textHint.Multiline = True
        Me.textHint.Name = "textHint"
        Me.textHint.ReadOnly = True
        Me.textHint.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.textHint.Size = New System.Drawing.Size(491, 57)
        Me.textHint.TabIndex = 39
        Me.textHint.TabStop = False
        '
        'checkHeader
        '
        Me.checkHeader.AutoSize = True
        Me.checkHeader.Checked = True
        Me.checkHeader.CheckState = System.Windows.Forms.CheckState.Checked
        Me.checkHeader.Location = New System.Drawing.Point(510, 140)
        Me.checkHeader.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.checkHeader.Name = "checkHeader"
        Me.checkHeader.Size = New System.Drawing.Size(143, 17)
        Me.checkHeader.TabIndex = 5
        Me.checkHeader.Text = "先頭行に項目名レコード有"
        Me.checkHeader.UseVisualStyleBackColor = True
        '
        'checkDNoAdd
        '
        Me.checkDNoAdd.AutoSize = True
        Me.checkDNoAdd.Location = New System.Drawing.Point(510, 160)
        Me.checkDNoAdd.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.checkDNoAdd.Name = "checkDNoAdd"
        Me.checkDNoAdd.Size = New System.Drawing.Size(125, 17)
        Me.checkDNoAdd.TabIndex = 7
        Me.checkDNoAdd.Text = "読込時登録番号追加"
        Me.checkDNoAdd.UseVisualStyleBackColor = True
        '
        'checkFileDelete
        '
        Me.checkFileDelete.AutoSize = True
        Me.checkFileDelete.Location = New System.Drawing.Point(510, 180)
        Me.checkFileDelete.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.checkFileDelete.Name = "checkFileDelete"
        Me.checkFileDelete.Size = New System.Drawing.Size(113, 17)
        Me.checkFileDelete.TabIndex = 8
        Me.checkFileDelete.Text = "読込後ファイル削除"
        Me.checkFileDelete.UseVisualStyleBackColor = True
        '
        'gridOutput
        '
        Me.gridOutput.AllowUserToAddRows = False
        Me.gridOutput.AllowUserToDeleteRows = False
        Me.gridOutput.AllowUserToResizeColumns = False
        Me.gridOutput.AllowUserToResizeRows = False
        Me.gridOutput.ColumnHeadersHeight = 25
        Me.gridOutput.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.gridOutput.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.OrderNo, Me.FDsp, Me.FName, Me.FType, Me.FLine, Me.FLeng})
        Me.gridOutput.Location = New System.Drawing.Point(286, 93)
        Me.gridOutput.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.gridOutput.MultiSelect = False
        Me.gridOutput.Name = "gridOutput"
        Me.gridOutput.ReadOnly = True
        Me.gridOutput.RowHeadersVisible = False
        Me.gridOutput.RowTemplate.Height = 21
        Me.gridOutput.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.gridOutput.Size = New System.Drawing.Size(213, 286)
        Me.gridOutput.TabIndex = 15
        '
        'OrderNo
        '
        dataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.OrderNo.DefaultCellStyle = dataGridViewCellStyle8
        Me.OrderNo.HeaderText = "順番"
        Me.OrderNo.Name = "OrderNo"
        Me.OrderNo.ReadOnly = True
        Me.OrderNo.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.OrderNo.Width = 45
        '
        'FDsp
        '
        Me.FDsp.HeaderText = "項目名"
        Me.FDsp.Name = "FDsp"
        Me.FDsp.ReadOnly = True
        Me.FDsp.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.FDsp.Width = 180
        '
        'FName
        '
        Me.FName.HeaderText = "項目番号"
        Me.FName.Name = "FName"
        Me.FName.ReadOnly = True
        Me.FName.Visible = False
        '
        'FType
        '
        Me.FType.HeaderText = "Type"
        Me.FType.Name = "FType"
        Me.FType.ReadOnly = True
        Me.FType.Visible = False
        '
        'FLine
        '
        Me.FLine.HeaderText = "複行"
        Me.FLine.Name = "FLine"
        Me.FLine.ReadOnly = True
        Me.FLine.Visible = False
        '
        'FLeng
        '
        Me.FLeng.HeaderText = "桁数"
        Me.FLeng.Name = "FLeng"
        Me.FLeng.ReadOnly = True
        Me.FLeng.Visible = False
        '
        'gridField
        '
        Me.gridField.AllowUserToAddRows = False
        Me.gridField.AllowUserToDeleteRows = False
        Me.gridField.AllowUserToResizeColumns = False
        Me.gridField.AllowUserToResizeRows = False
        Me.gridField.ColumnHeadersHeight = 25
        Me.gridField.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.gridField.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.F_No, Me.F_Name, Me.F_Type, Me.F_Dnp, Me.ID, Me.F_Leng})
        Me.gridField.Location = New System.Drawing.Point(15, 92)
        Me.gridField.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.gridField.MultiSelect = False
        Me.gridField.Name = "gridField"
        Me.gridField.ReadOnly = True
        Me.gridField.RowHeadersVisible = False
        Me.gridField.RowTemplate.Height = 21
        Me.gridField.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.gridField.Size = New System.Drawing.Size(213, 286)
        Me.gridField.TabIndex = 16
        '
        'F_No
        '
        dataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.F_No.DefaultCellStyle = dataGridViewCellStyle9
        Me.F_No.HeaderText = "番号"
        Me.F_No.Name = "F_No"
        Me.F_No.ReadOnly = True
        Me.F_No.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.F_No.Width = 45
        '
        'F_Name
        '
        Me.F_Name.HeaderText = "項目名"
        Me.F_Name.Name = "F_Name"
        Me.F_Name.ReadOnly = True
        Me.F_Name.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.F_Name.Width = 180
        '
        'F_Type
        '
        Me.F_Type.HeaderText = "形式"
        Me.F_Type.Name = "F_Type"
        Me.F_Type.ReadOnly = True
        Me.F_Type.Visible = False
        '
        'F_Dnp
        '
        Me.F_Dnp.HeaderText = "複行"
        Me.F_Dnp.Name = "F_Dnp"
        Me.F_Dnp.ReadOnly = True
        Me.F_Dnp.Visible = False
        '
        'ID
        '
        Me.ID.HeaderText = "項目番号"
        Me.ID.Name = "ID"
        Me.ID.ReadOnly = True
        Me.ID.Visible = False
        '
        'F_Leng
        '
        Me.F_Leng.HeaderText = "桁数"
        Me.F_Leng.Name = "F_Leng"
        Me.F_Leng.ReadOnly = True
        Me.F_Leng.Visible = False
        '
        'labelSheetName
        '
        Me.labelSheetName.AutoSize = True
        Me.labelSheetName.Location = New System.Drawing.Point(7, 57)
        Me.labelSheetName.Name = "labelSheetName"
        Me.labelSheetName.Size = New System.Drawing.Size(53, 13)
        Me.labelSheetName.TabIndex = 46
        Me.labelSheetName.Text = "対象シート"
        '
        'comboSheetName
        '
        Me.comboSheetName.FormattingEnabled = True
        Me.comboSheetName.Location = New System.Drawing.Point(93, 54)
        Me.comboSheetName.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.comboSheetName.Name = "comboSheetName"
        Me.comboSheetName.Size = New System.Drawing.Size(186, 21)
        Me.comboSheetName.TabIndex = 1
        '
        'buttonCheck
        '
        Me.buttonCheck.AutoSize = True
        Me.buttonCheck.Location = New System.Drawing.Point(531, 335)
        Me.buttonCheck.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.buttonCheck.Name = "buttonCheck"
        Me.buttonCheck.Size = New System.Drawing.Size(75, 25)
        Me.buttonCheck.TabIndex = 48
        Me.buttonCheck.TabStop = False
        Me.buttonCheck.Text = "F3:チェック"
        Me.buttonCheck.UseVisualStyleBackColor = True
        '
        'checkBlankLine
        '
        Me.checkBlankLine.AutoSize = True
        Me.checkBlankLine.Location = New System.Drawing.Point(510, 200)
        Me.checkBlankLine.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.checkBlankLine.Name = "checkBlankLine"
        Me.checkBlankLine.Size = New System.Drawing.Size(81, 17)
        Me.checkBlankLine.TabIndex = 9
        Me.checkBlankLine.Text = "空白行削除"
        Me.checkBlankLine.UseVisualStyleBackColor = True
        '
        'fncMenu
        '
        Me.fncMenu.Font = New System.Drawing.Font("メイリオ", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.fncMenu.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.fncMenu.Location = New System.Drawing.Point(0, 0)
        Me.fncMenu.Name = "fncMenu"
        Me.fncMenu.Padding = New System.Windows.Forms.Padding(5, 2, 0, 2)
        Me.fncMenu.ShowItemToolTips = True
        Me.fncMenu.Size = New System.Drawing.Size(684, 24)
        Me.fncMenu.TabIndex = 50
        Me.fncMenu.Text = "　　"
        '
        'checkMatch
        '
        Me.checkMatch.AutoSize = True
        Me.checkMatch.Location = New System.Drawing.Point(510, 220)
        Me.checkMatch.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.checkMatch.Name = "checkMatch"
        Me.checkMatch.Size = New System.Drawing.Size(88, 17)
        Me.checkMatch.TabIndex = 10
        Me.checkMatch.Text = "マッチング読込"
        Me.checkMatch.UseVisualStyleBackColor = True
        '
        'comboMatchField
        '
        Me.comboMatchField.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.comboMatchField.FormattingEnabled = True
        Me.comboMatchField.Location = New System.Drawing.Point(510, 240)
        Me.comboMatchField.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.comboMatchField.Name = "comboMatchField"
        Me.comboMatchField.Size = New System.Drawing.Size(135, 21)
        Me.comboMatchField.TabIndex = 11
        '
        'buttonSkip
        '
        Me.buttonSkip.AutoSize = True
        Me.buttonSkip.Location = New System.Drawing.Point(233, 157)
        Me.buttonSkip.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.buttonSkip.Name = "buttonSkip"
        Me.buttonSkip.Size = New System.Drawing.Size(50, 23)
        Me.buttonSkip.TabIndex = 53
        Me.buttonSkip.TabStop = False
        Me.buttonSkip.Text = "指定無"
        Me.buttonSkip.UseVisualStyleBackColor = True
        '
        'CheckBoxSpaceCut
        '
        Me.CheckBoxSpaceCut.AutoSize = True
        Me.CheckBoxSpaceCut.Location = New System.Drawing.Point(510, 270)
        Me.CheckBoxSpaceCut.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.CheckBoxSpaceCut.Name = "CheckBoxSpaceCut"
        Me.CheckBoxSpaceCut.Size = New System.Drawing.Size(103, 17)
        Me.CheckBoxSpaceCut.TabIndex = 12
        Me.CheckBoxSpaceCut.Text = "後方スペースカット"
        Me.CheckBoxSpaceCut.UseVisualStyleBackColor = True
        '
        'CheckBoxDigitCut
        '
        Me.CheckBoxDigitCut.AutoSize = True
        Me.CheckBoxDigitCut.Location = New System.Drawing.Point(510, 290)
        Me.CheckBoxDigitCut.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.CheckBoxDigitCut.Name = "CheckBoxDigitCut"
        Me.CheckBoxDigitCut.Size = New System.Drawing.Size(93, 17)
        Me.CheckBoxDigitCut.TabIndex = 13
        Me.CheckBoxDigitCut.Text = "後方桁数カット"
        Me.CheckBoxDigitCut.UseVisualStyleBackColor = True
        '
        'CheckBoxFieldCut
        '
        Me.CheckBoxFieldCut.AutoSize = True
        Me.CheckBoxFieldCut.Location = New System.Drawing.Point(510, 310)
        Me.CheckBoxFieldCut.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.CheckBoxFieldCut.Name = "CheckBoxFieldCut"
        Me.CheckBoxFieldCut.Size = New System.Drawing.Size(93, 17)
        Me.CheckBoxFieldCut.TabIndex = 14
        Me.CheckBoxFieldCut.Text = "後方項目カット"
        Me.CheckBoxFieldCut.UseVisualStyleBackColor = True
        '
        'ComboZeroPad
        '
        Me.ComboZeroPad.FormattingEnabled = True
        Me.ComboZeroPad.Location = New System.Drawing.Point(442, 54)
        Me.ComboZeroPad.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ComboZeroPad.Name = "ComboZeroPad"
        Me.ComboZeroPad.Size = New System.Drawing.Size(45, 21)
        Me.ComboZeroPad.TabIndex = 54
        '
        'LabelZeroPad
        '
        Me.LabelZeroPad.AutoSize = True
        Me.LabelZeroPad.Location = New System.Drawing.Point(300, 57)
        Me.LabelZeroPad.Name = "LabelZeroPad"
        Me.LabelZeroPad.Size = New System.Drawing.Size(66, 13)
        Me.LabelZeroPad.TabIndex = 55
        Me.LabelZeroPad.Text = "ゼロ埋め桁数"
        '
        'ComboEncode
        '
        Me.ComboEncode.BackColor = System.Drawing.Color.White
        Me.ComboEncode.Cursor = System.Windows.Forms.Cursors.Default
        Me.ComboEncode.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ComboEncode.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.ComboEncode.Location = New System.Drawing.Point(590, 108)
        Me.ComboEncode.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.ComboEncode.Name = "ComboEncode"
        Me.ComboEncode.Items.AddRange(New Object() {"Shift-JIS", "Unicode"})
        Me.ComboEncode.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ComboEncode.Size = New System.Drawing.Size(90, 21)
        Me.ComboEncode.TabIndex = 59
        '
        'LabelEncode
        '
        Me.LabelEncode.AutoSize = True
        Me.LabelEncode.BackColor = System.Drawing.SystemColors.Control
        Me.LabelEncode.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelEncode.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelEncode.Location = New System.Drawing.Point(510, 112)
        Me.LabelEncode.Name = "LabelEncode"
        Me.LabelEncode.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelEncode.Size = New System.Drawing.Size(52, 13)
        Me.LabelEncode.TabIndex = 63
        Me.LabelEncode.Text = "文字コード"
        '
        'ComboQuotation
        '
        Me.ComboQuotation.BackColor = System.Drawing.Color.White
        Me.ComboQuotation.Cursor = System.Windows.Forms.Cursors.Default
        Me.ComboQuotation.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ComboQuotation.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.ComboQuotation.Location = New System.Drawing.Point(590, 82)
        Me.ComboQuotation.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.ComboQuotation.Name = "ComboQuotation"
        Me.ComboQuotation.Items.AddRange(New Object() {"""", "'", "なし"})
        Me.ComboQuotation.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ComboQuotation.Size = New System.Drawing.Size(90, 21)
        Me.ComboQuotation.TabIndex = 58
        '
        'LabelQuotation
        '
        Me.LabelQuotation.AutoSize = True
        Me.LabelQuotation.BackColor = System.Drawing.SystemColors.Control
        Me.LabelQuotation.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelQuotation.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelQuotation.Location = New System.Drawing.Point(510, 87)
        Me.LabelQuotation.Name = "LabelQuotation"
        Me.LabelQuotation.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelQuotation.Size = New System.Drawing.Size(62, 13)
        Me.LabelQuotation.TabIndex = 62
        Me.LabelQuotation.Text = "文字引用符"
        '
        'ComboKugiriMoji
        '
        Me.ComboKugiriMoji.BackColor = System.Drawing.Color.White
        Me.ComboKugiriMoji.Cursor = System.Windows.Forms.Cursors.Default
        Me.ComboKugiriMoji.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ComboKugiriMoji.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.ComboKugiriMoji.Location = New System.Drawing.Point(590, 56)
        Me.ComboKugiriMoji.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.ComboKugiriMoji.Name = "ComboKugiriMoji"
        Me.ComboKugiriMoji.Items.AddRange(New Object() {"カンマ", "セミコロン", "タブ"})
        Me.ComboKugiriMoji.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ComboKugiriMoji.Size = New System.Drawing.Size(90, 21)
        Me.ComboKugiriMoji.TabIndex = 57
        '
        'LabelKugiriMoji
        '
        Me.LabelKugiriMoji.AutoSize = True
        Me.LabelKugiriMoji.BackColor = System.Drawing.SystemColors.Control
        Me.LabelKugiriMoji.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelKugiriMoji.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelKugiriMoji.Location = New System.Drawing.Point(510, 60)
        Me.LabelKugiriMoji.Name = "LabelKugiriMoji"
        Me.LabelKugiriMoji.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelKugiriMoji.Size = New System.Drawing.Size(59, 13)
        Me.LabelKugiriMoji.TabIndex = 61
        Me.LabelKugiriMoji.Text = "区切り文字"
        '
        'LabelFileType
        '
        Me.LabelFileType.AutoSize = True
        Me.LabelFileType.BackColor = System.Drawing.SystemColors.Control
        Me.LabelFileType.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelFileType.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelFileType.Location = New System.Drawing.Point(510, 34)
        Me.LabelFileType.Name = "LabelFileType"
        Me.LabelFileType.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelFileType.Size = New System.Drawing.Size(70, 13)
        Me.LabelFileType.TabIndex = 60
        Me.LabelFileType.Text = "ファイルの種類"
        '
        'ComboFileType
        '
        Me.ComboFileType.BackColor = System.Drawing.Color.White
        Me.ComboFileType.Cursor = System.Windows.Forms.Cursors.Default
        Me.ComboFileType.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ComboFileType.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.ComboFileType.Location = New System.Drawing.Point(590, 30)
        Me.ComboFileType.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.ComboFileType.Name = "ComboFileType"
        Me.ComboFileType.Items.AddRange(New Object() {"テキスト", "Excel"})
        Me.ComboFileType.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ComboFileType.Size = New System.Drawing.Size(90, 21)
        Me.ComboFileType.TabIndex = 56
        '
        'dRDataReadWrite
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(684, 461)
        Me.Controls.Add(Me.ComboEncode)
        Me.Controls.Add(Me.LabelEncode)
        Me.Controls.Add(Me.ComboQuotation)
        Me.Controls.Add(Me.LabelQuotation)
        Me.Controls.Add(Me.ComboKugiriMoji)
        Me.Controls.Add(Me.LabelKugiriMoji)
        Me.Controls.Add(Me.LabelFileType)
        Me.Controls.Add(Me.ComboFileType)
        Me.Controls.Add(Me.LabelZeroPad)
        Me.Controls.Add(Me.ComboZeroPad)
        Me.Controls.Add(Me.CheckBoxFieldCut)
        Me.Controls.Add(Me.CheckBoxDigitCut)
        Me.Controls.Add(Me.CheckBoxSpaceCut)
        Me.Controls.Add(Me.comboMatchField)
        Me.Controls.Add(Me.checkMatch)
        Me.Controls.Add(Me.checkBlankLine)
        Me.Controls.Add(Me.buttonCheck)
        Me.Controls.Add(Me.comboSheetName)
        Me.Controls.Add(Me.labelSheetName)
        Me.Controls.Add(Me.gridField)
        Me.Controls.Add(Me.gridOutput)
        Me.Controls.Add(Me.checkFileDelete)
        Me.Controls.Add(Me.checkDNoAdd)
        Me.Controls.Add(Me.checkHeader)
        Me.Controls.Add(Me.textHint)
        Me.Controls.Add(Me.buttonClose)
        Me.Controls.Add(Me.buttonSave)
        Me.Controls.Add(Me.buttonRun)
        Me.Controls.Add(Me.buttonReset)
        Me.Controls.Add(Me.buttonAllSet)
        Me.Controls.Add(Me.labelOutput)
        Me.Controls.Add(Me.labelField)
        Me.Controls.Add(Me.buttonFileSet)
        Me.Controls.Add(Me.textFileSet)
        Me.Controls.Add(Me.labelFileSet)
        Me.Controls.Add(Me.fncMenu)
        Me.Controls.Add(Me.buttonSkip)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Yu Gothic UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Location = New System.Drawing.Point(3, 49)
        Me.Name = "dRDataReadWrite"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = " "
        CType(Me.gridOutput, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gridField, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region
    Friend WithEvents labelFileSet As System.Windows.Forms.Label
    Friend WithEvents textFileSet As System.Windows.Forms.TextBox
    Friend WithEvents buttonFileSet As System.Windows.Forms.Button
    Friend WithEvents labelField As System.Windows.Forms.Label
    Friend WithEvents labelOutput As System.Windows.Forms.Label
    Friend WithEvents buttonAllSet As System.Windows.Forms.Button
    Friend WithEvents buttonReset As System.Windows.Forms.Button
    Friend WithEvents buttonRun As System.Windows.Forms.Button
    Friend WithEvents buttonSave As System.Windows.Forms.Button
    Friend WithEvents buttonClose As System.Windows.Forms.Button
    Friend WithEvents textHint As System.Windows.Forms.TextBox
    Friend WithEvents checkHeader As System.Windows.Forms.CheckBox
    Friend WithEvents checkDNoAdd As System.Windows.Forms.CheckBox
    Friend WithEvents checkFileDelete As System.Windows.Forms.CheckBox
    Friend WithEvents gridOutput As System.Windows.Forms.DataGridView
    Friend WithEvents gridField As System.Windows.Forms.DataGridView
    Friend WithEvents labelSheetName As System.Windows.Forms.Label
    Friend WithEvents comboSheetName As System.Windows.Forms.ComboBox
    Friend WithEvents buttonCheck As System.Windows.Forms.Button
    Friend WithEvents checkBlankLine As System.Windows.Forms.CheckBox
    Friend WithEvents fncMenu As System.Windows.Forms.MenuStrip
    Friend WithEvents checkMatch As System.Windows.Forms.CheckBox
    Friend WithEvents comboMatchField As System.Windows.Forms.ComboBox
    Friend WithEvents buttonSkip As System.Windows.Forms.Button
    Friend WithEvents OrderNo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FDsp As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FType As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FLine As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FLeng As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents F_No As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents F_Name As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents F_Type As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents F_Dnp As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents F_Leng As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CheckBoxSpaceCut As CheckBox
    Friend WithEvents CheckBoxDigitCut As CheckBox
    Friend WithEvents CheckBoxFieldCut As CheckBox
    Friend WithEvents ComboZeroPad As ComboBox
    Friend WithEvents LabelZeroPad As Label
    Public WithEvents ComboEncode As ComboBox
    Public WithEvents LabelEncode As Label
    Public WithEvents ComboQuotation As ComboBox
    Public WithEvents LabelQuotation As Label
    Public WithEvents ComboKugiriMoji As ComboBox
    Public WithEvents LabelKugiriMoji As Label
    Public WithEvents LabelFileType As Label
    Public WithEvents ComboFileType As ComboBox
End Class
