<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DrDataClean
  '重要: 以下のプロシージャは Windows フォーム デザイナで必要です。
  'Windows フォーム デザイナを使用して変更できます。  
  'コード エディタを使って変更しないでください。
  Inherits System.Windows.Forms.Form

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
  Public WithEvents ButtonCancel As System.Windows.Forms.Button
  Public WithEvents ButtonRun As System.Windows.Forms.Button
  Public WithEvents LabelHint As System.Windows.Forms.Label
  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
    Me.components = New System.ComponentModel.Container()
    Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
    Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
    Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
    Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
    Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
    Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
    Me.ButtonCancel = New System.Windows.Forms.Button()
    Me.ButtonRun = New System.Windows.Forms.Button()
    Me.LabelHint = New System.Windows.Forms.Label()
    Me.GridField = New System.Windows.Forms.DataGridView()
    Me.F_No = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.F_Name = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.GridCheck = New System.Windows.Forms.DataGridView()
    Me.OrderNo = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.FName = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.FNo = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.LabelCheck = New System.Windows.Forms.Label()
    Me.LabelField = New System.Windows.Forms.Label()
    Me.ButtonClear = New System.Windows.Forms.Button()
    Me.CheckSpace = New System.Windows.Forms.CheckBox()
    Me.CheckSuji = New System.Windows.Forms.CheckBox()
    Me.CheckKana = New System.Windows.Forms.CheckBox()
    Me.CheckGaiji = New System.Windows.Forms.CheckBox()
    Me.CheckMailFile = New System.Windows.Forms.CheckBox()
    Me.CheckDuplication = New System.Windows.Forms.CheckBox()
    Me.CheckDigit = New System.Windows.Forms.CheckBox()
    Me.CheckIzon = New System.Windows.Forms.CheckBox()
    Me.GridCheck2 = New System.Windows.Forms.DataGridView()
    Me.OrderNo2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.FName2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.FNo2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.GridCheck3 = New System.Windows.Forms.DataGridView()
    Me.OrderNo3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.FName3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.FNo3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.LabelCheck2 = New System.Windows.Forms.Label()
    Me.LabelCheck3 = New System.Windows.Forms.Label()
    Me.LabelCheck4 = New System.Windows.Forms.Label()
    Me.GridCheck4 = New System.Windows.Forms.DataGridView()
    Me.OrderNo4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.FName4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.FNo4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.popMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
    Me.CheckYBNOSUPPORT = New System.Windows.Forms.CheckBox()
    Me.CheckAzaRemove = New System.Windows.Forms.CheckBox()
    CType(Me.GridField, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.GridCheck, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.GridCheck2, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.GridCheck3, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.GridCheck4, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.SuspendLayout()
    '
    'ButtonCancel
    '
    Me.ButtonCancel.AutoSize = True
    Me.ButtonCancel.BackColor = System.Drawing.SystemColors.Control
    Me.ButtonCancel.Cursor = System.Windows.Forms.Cursors.Default
    Me.ButtonCancel.ForeColor = System.Drawing.SystemColors.ControlText
    Me.ButtonCancel.Location = New System.Drawing.Point(197, 440)
    Me.ButtonCancel.Name = "ButtonCancel"
    Me.ButtonCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.ButtonCancel.Size = New System.Drawing.Size(81, 23)
    Me.ButtonCancel.TabIndex = 1
    Me.ButtonCancel.TabStop = False
    Me.ButtonCancel.Tag = "1"
    Me.ButtonCancel.Text = "中止"
    Me.ButtonCancel.UseVisualStyleBackColor = False
    '
    'ButtonRun
    '
    Me.ButtonRun.AutoSize = True
    Me.ButtonRun.BackColor = System.Drawing.SystemColors.Control
    Me.ButtonRun.Cursor = System.Windows.Forms.Cursors.Default
    Me.ButtonRun.ForeColor = System.Drawing.SystemColors.ControlText
    Me.ButtonRun.Location = New System.Drawing.Point(8, 440)
    Me.ButtonRun.Name = "ButtonRun"
    Me.ButtonRun.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.ButtonRun.Size = New System.Drawing.Size(81, 23)
    Me.ButtonRun.TabIndex = 0
    Me.ButtonRun.TabStop = False
    Me.ButtonRun.Tag = "0"
    Me.ButtonRun.Text = "実行"
    Me.ButtonRun.UseVisualStyleBackColor = False
    '
    'LabelHint
    '
    Me.LabelHint.AutoSize = True
    Me.LabelHint.BackColor = System.Drawing.SystemColors.Control
    Me.LabelHint.Cursor = System.Windows.Forms.Cursors.Default
    Me.LabelHint.ForeColor = System.Drawing.SystemColors.ControlText
    Me.LabelHint.Location = New System.Drawing.Point(4, 4)
    Me.LabelHint.Name = "LabelHint"
    Me.LabelHint.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.LabelHint.Size = New System.Drawing.Size(330, 26)
    Me.LabelHint.TabIndex = 13
    Me.LabelHint.Text = "重複チェックする項目をリストから指定して実行をクリックしてください。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "一度に指定できる項目は１０個迄です。複数行の項目は指定できません。"
    '
    'GridField
    '
    Me.GridField.AllowUserToAddRows = False
    Me.GridField.AllowUserToDeleteRows = False
    Me.GridField.AllowUserToResizeColumns = False
    Me.GridField.AllowUserToResizeRows = False
    Me.GridField.ColumnHeadersHeight = 25
    Me.GridField.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
    Me.GridField.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.F_No, Me.F_Name})
    Me.GridField.Location = New System.Drawing.Point(7, 70)
    Me.GridField.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
    Me.GridField.Name = "GridField"
    Me.GridField.ReadOnly = True
    Me.GridField.RowHeadersVisible = False
    Me.GridField.RowTemplate.Height = 21
    Me.GridField.Size = New System.Drawing.Size(175, 350)
    Me.GridField.TabIndex = 3
    '
    'F_No
    '
    DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
    Me.F_No.DefaultCellStyle = DataGridViewCellStyle1
    Me.F_No.HeaderText = "番号"
    Me.F_No.Name = "F_No"
    Me.F_No.ReadOnly = True
    Me.F_No.Width = 40
    '
    'F_Name
    '
    Me.F_Name.HeaderText = "項目名"
    Me.F_Name.Name = "F_Name"
    Me.F_Name.ReadOnly = True
    Me.F_Name.Width = 132
    '
    'GridCheck
    '
    Me.GridCheck.AllowDrop = True
    Me.GridCheck.AllowUserToAddRows = False
    Me.GridCheck.AllowUserToDeleteRows = False
    Me.GridCheck.AllowUserToResizeColumns = False
    Me.GridCheck.AllowUserToResizeRows = False
    Me.GridCheck.ColumnHeadersHeight = 25
    Me.GridCheck.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
    Me.GridCheck.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.OrderNo, Me.FName, Me.FNo})
    Me.GridCheck.Location = New System.Drawing.Point(197, 70)
    Me.GridCheck.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
    Me.GridCheck.Name = "GridCheck"
    Me.GridCheck.ReadOnly = True
    Me.GridCheck.RowHeadersVisible = False
    Me.GridCheck.RowTemplate.Height = 21
    Me.GridCheck.Size = New System.Drawing.Size(175, 260)
    Me.GridCheck.TabIndex = 4
    '
    'OrderNo
    '
    DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
    Me.OrderNo.DefaultCellStyle = DataGridViewCellStyle2
    Me.OrderNo.HeaderText = "順番"
    Me.OrderNo.Name = "OrderNo"
    Me.OrderNo.ReadOnly = True
    Me.OrderNo.Width = 40
    '
    'FName
    '
    Me.FName.HeaderText = "項目名"
    Me.FName.Name = "FName"
    Me.FName.ReadOnly = True
    Me.FName.Width = 132
    '
    'FNo
    '
    Me.FNo.HeaderText = "項目番号"
    Me.FNo.Name = "FNo"
    Me.FNo.ReadOnly = True
    Me.FNo.Visible = False
    '
    'LabelCheck
    '
    Me.LabelCheck.AutoSize = True
    Me.LabelCheck.Location = New System.Drawing.Point(197, 54)
    Me.LabelCheck.Name = "LabelCheck"
    Me.LabelCheck.Size = New System.Drawing.Size(81, 13)
    Me.LabelCheck.TabIndex = 47
    Me.LabelCheck.Text = "重複チェック項目"
    '
    'LabelField
    '
    Me.LabelField.AutoSize = True
    Me.LabelField.Location = New System.Drawing.Point(7, 54)
    Me.LabelField.Name = "LabelField"
    Me.LabelField.Size = New System.Drawing.Size(53, 13)
    Me.LabelField.TabIndex = 46
    Me.LabelField.Text = "データ項目"
    '
    'ButtonClear
    '
    Me.ButtonClear.AutoSize = True
    Me.ButtonClear.BackColor = System.Drawing.SystemColors.Control
    Me.ButtonClear.Cursor = System.Windows.Forms.Cursors.Default
    Me.ButtonClear.ForeColor = System.Drawing.SystemColors.ControlText
    Me.ButtonClear.Location = New System.Drawing.Point(859, 440)
    Me.ButtonClear.Name = "ButtonClear"
    Me.ButtonClear.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.ButtonClear.Size = New System.Drawing.Size(81, 23)
    Me.ButtonClear.TabIndex = 2
    Me.ButtonClear.TabStop = False
    Me.ButtonClear.Tag = "1"
    Me.ButtonClear.Text = "クリア"
    Me.ButtonClear.UseVisualStyleBackColor = False
    '
    'CheckSpace
    '
    Me.CheckSpace.AutoSize = True
    Me.CheckSpace.Location = New System.Drawing.Point(197, 361)
    Me.CheckSpace.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
    Me.CheckSpace.Name = "CheckSpace"
    Me.CheckSpace.Size = New System.Drawing.Size(116, 17)
    Me.CheckSpace.TabIndex = 6
    Me.CheckSpace.TabStop = False
    Me.CheckSpace.Text = "スペースを除いて比較"
    Me.CheckSpace.UseVisualStyleBackColor = True
    '
    'CheckSuji
    '
    Me.CheckSuji.AutoSize = True
    Me.CheckSuji.Location = New System.Drawing.Point(197, 381)
    Me.CheckSuji.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
    Me.CheckSuji.Name = "CheckSuji"
    Me.CheckSuji.Size = New System.Drawing.Size(218, 17)
    Me.CheckSuji.TabIndex = 7
    Me.CheckSuji.TabStop = False
    Me.CheckSuji.Text = "漢数字とアラビア数字を同じ文字として比較"
    Me.CheckSuji.UseVisualStyleBackColor = True
    '
    'CheckKana
    '
    Me.CheckKana.AutoSize = True
    Me.CheckKana.Location = New System.Drawing.Point(197, 401)
    Me.CheckKana.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
    Me.CheckKana.Name = "CheckKana"
    Me.CheckKana.Size = New System.Drawing.Size(196, 17)
    Me.CheckKana.TabIndex = 8
    Me.CheckKana.TabStop = False
    Me.CheckKana.Text = "ひらがなとカタカナを同じ文字として比較"
    Me.CheckKana.UseVisualStyleBackColor = True
    '
    'CheckGaiji
    '
    Me.CheckGaiji.AutoSize = True
    Me.CheckGaiji.Location = New System.Drawing.Point(387, 340)
    Me.CheckGaiji.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
    Me.CheckGaiji.Name = "CheckGaiji"
    Me.CheckGaiji.Size = New System.Drawing.Size(177, 17)
    Me.CheckGaiji.TabIndex = 9
    Me.CheckGaiji.TabStop = False
    Me.CheckGaiji.Text = "外字チェック(環境依存文字は除く)"
    Me.CheckGaiji.UseVisualStyleBackColor = True
    '
    'CheckMailFile
    '
    Me.CheckMailFile.AutoSize = True
    Me.CheckMailFile.Location = New System.Drawing.Point(577, 340)
    Me.CheckMailFile.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
    Me.CheckMailFile.Name = "CheckMailFile"
    Me.CheckMailFile.Size = New System.Drawing.Size(122, 17)
    Me.CheckMailFile.TabIndex = 11
    Me.CheckMailFile.TabStop = False
    Me.CheckMailFile.Text = "楽送郵便辞書を使用"
    Me.CheckMailFile.UseVisualStyleBackColor = True
    '
    'CheckDuplication
    '
    Me.CheckDuplication.AutoSize = True
    Me.CheckDuplication.Location = New System.Drawing.Point(197, 340)
    Me.CheckDuplication.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
    Me.CheckDuplication.Name = "CheckDuplication"
    Me.CheckDuplication.Size = New System.Drawing.Size(78, 17)
    Me.CheckDuplication.TabIndex = 5
    Me.CheckDuplication.TabStop = False
    Me.CheckDuplication.Text = "重複チェック"
    Me.CheckDuplication.UseVisualStyleBackColor = True
    '
    'CheckDigit
    '
    Me.CheckDigit.AutoSize = True
    Me.CheckDigit.Location = New System.Drawing.Point(767, 340)
    Me.CheckDigit.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
    Me.CheckDigit.Name = "CheckDigit"
    Me.CheckDigit.Size = New System.Drawing.Size(100, 17)
    Me.CheckDigit.TabIndex = 14
    Me.CheckDigit.TabStop = False
    Me.CheckDigit.Text = "最大桁数チェック"
    Me.CheckDigit.UseVisualStyleBackColor = True
    '
    'CheckIzon
    '
    Me.CheckIzon.AutoSize = True
    Me.CheckIzon.Location = New System.Drawing.Point(387, 360)
    Me.CheckIzon.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
    Me.CheckIzon.Name = "CheckIzon"
    Me.CheckIzon.Size = New System.Drawing.Size(178, 17)
    Me.CheckIzon.TabIndex = 10
    Me.CheckIzon.TabStop = False
    Me.CheckIzon.Text = "外字チェック(環境依存文字を含む)"
    Me.CheckIzon.UseVisualStyleBackColor = True
    '
    'GridCheck2
    '
    Me.GridCheck2.AllowDrop = True
    Me.GridCheck2.AllowUserToAddRows = False
    Me.GridCheck2.AllowUserToDeleteRows = False
    Me.GridCheck2.AllowUserToResizeColumns = False
    Me.GridCheck2.AllowUserToResizeRows = False
    Me.GridCheck2.ColumnHeadersHeight = 25
    Me.GridCheck2.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
    Me.GridCheck2.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.OrderNo2, Me.FName2, Me.FNo2})
    Me.GridCheck2.Location = New System.Drawing.Point(387, 70)
    Me.GridCheck2.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
    Me.GridCheck2.Name = "GridCheck2"
    Me.GridCheck2.ReadOnly = True
    Me.GridCheck2.RowHeadersVisible = False
    Me.GridCheck2.RowTemplate.Height = 21
    Me.GridCheck2.Size = New System.Drawing.Size(175, 260)
    Me.GridCheck2.TabIndex = 48
    '
    'OrderNo2
    '
    DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
    Me.OrderNo2.DefaultCellStyle = DataGridViewCellStyle3
    Me.OrderNo2.HeaderText = "順番"
    Me.OrderNo2.Name = "OrderNo2"
    Me.OrderNo2.ReadOnly = True
    Me.OrderNo2.Width = 40
    '
    'FName2
    '
    Me.FName2.HeaderText = "項目名"
    Me.FName2.Name = "FName2"
    Me.FName2.ReadOnly = True
    Me.FName2.Width = 132
    '
    'FNo2
    '
    Me.FNo2.HeaderText = "項目番号"
    Me.FNo2.Name = "FNo2"
    Me.FNo2.ReadOnly = True
    Me.FNo2.Visible = False
    '
    'GridCheck3
    '
    Me.GridCheck3.AllowDrop = True
    Me.GridCheck3.AllowUserToAddRows = False
    Me.GridCheck3.AllowUserToDeleteRows = False
    Me.GridCheck3.AllowUserToResizeColumns = False
    Me.GridCheck3.AllowUserToResizeRows = False
    Me.GridCheck3.ColumnHeadersHeight = 25
    Me.GridCheck3.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
    Me.GridCheck3.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.OrderNo3, Me.FName3, Me.FNo3})
    Me.GridCheck3.Location = New System.Drawing.Point(577, 70)
    Me.GridCheck3.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
    Me.GridCheck3.Name = "GridCheck3"
    Me.GridCheck3.ReadOnly = True
    Me.GridCheck3.RowHeadersVisible = False
    Me.GridCheck3.RowTemplate.Height = 21
    Me.GridCheck3.Size = New System.Drawing.Size(175, 260)
    Me.GridCheck3.TabIndex = 49
    '
    'OrderNo3
    '
    DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
    Me.OrderNo3.DefaultCellStyle = DataGridViewCellStyle4
    Me.OrderNo3.HeaderText = "順番"
    Me.OrderNo3.Name = "OrderNo3"
    Me.OrderNo3.ReadOnly = True
    Me.OrderNo3.Width = 40
    '
    'FName3
    '
    Me.FName3.HeaderText = "項目名"
    Me.FName3.Name = "FName3"
    Me.FName3.ReadOnly = True
    Me.FName3.Width = 132
    '
    'FNo3
    '
    Me.FNo3.HeaderText = "項目番号"
    Me.FNo3.Name = "FNo3"
    Me.FNo3.ReadOnly = True
    Me.FNo3.Visible = False
    '
    'LabelCheck2
    '
    Me.LabelCheck2.AutoSize = True
    Me.LabelCheck2.Location = New System.Drawing.Point(387, 54)
    Me.LabelCheck2.Name = "LabelCheck2"
    Me.LabelCheck2.Size = New System.Drawing.Size(81, 13)
    Me.LabelCheck2.TabIndex = 50
    Me.LabelCheck2.Text = "外字チェック項目"
    '
    'LabelCheck3
    '
    Me.LabelCheck3.AutoSize = True
    Me.LabelCheck3.Location = New System.Drawing.Point(577, 54)
    Me.LabelCheck3.Name = "LabelCheck3"
    Me.LabelCheck3.Size = New System.Drawing.Size(81, 13)
    Me.LabelCheck3.TabIndex = 51
    Me.LabelCheck3.Text = "郵便チェック項目"
    '
    'LabelCheck4
    '
    Me.LabelCheck4.AutoSize = True
    Me.LabelCheck4.Location = New System.Drawing.Point(767, 54)
    Me.LabelCheck4.Name = "LabelCheck4"
    Me.LabelCheck4.Size = New System.Drawing.Size(103, 13)
    Me.LabelCheck4.TabIndex = 56
    Me.LabelCheck4.Text = "最大桁数チェック項目"
    '
    'GridCheck4
    '
    Me.GridCheck4.AllowDrop = True
    Me.GridCheck4.AllowUserToAddRows = False
    Me.GridCheck4.AllowUserToDeleteRows = False
    Me.GridCheck4.AllowUserToResizeColumns = False
    Me.GridCheck4.AllowUserToResizeRows = False
    Me.GridCheck4.ColumnHeadersHeight = 25
    Me.GridCheck4.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
    Me.GridCheck4.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.OrderNo4, Me.FName4, Me.FNo4})
    Me.GridCheck4.Location = New System.Drawing.Point(767, 70)
    Me.GridCheck4.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
    Me.GridCheck4.Name = "GridCheck4"
    Me.GridCheck4.ReadOnly = True
    Me.GridCheck4.RowHeadersVisible = False
    Me.GridCheck4.RowTemplate.Height = 21
    Me.GridCheck4.Size = New System.Drawing.Size(175, 260)
    Me.GridCheck4.TabIndex = 55
    '
    'OrderNo4
    '
    DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
    Me.OrderNo4.DefaultCellStyle = DataGridViewCellStyle5
    Me.OrderNo4.HeaderText = "順番"
    Me.OrderNo4.Name = "OrderNo4"
    Me.OrderNo4.ReadOnly = True
    Me.OrderNo4.Width = 40
    '
    'FName4
    '
    Me.FName4.HeaderText = "項目名"
    Me.FName4.Name = "FName4"
    Me.FName4.ReadOnly = True
    Me.FName4.Width = 132
    '
    'FNo4
    '
    Me.FNo4.HeaderText = "項目番号"
    Me.FNo4.Name = "FNo4"
    Me.FNo4.ReadOnly = True
    Me.FNo4.Visible = False
    '
    'popMenu
    '
    Me.popMenu.Name = "PopupMenu"
    Me.popMenu.Size = New System.Drawing.Size(61, 4)
    '
    'CheckYBNOSUPPORT
    '
    Me.CheckYBNOSUPPORT.AutoSize = True
    Me.CheckYBNOSUPPORT.Location = New System.Drawing.Point(577, 361)
    Me.CheckYBNOSUPPORT.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
    Me.CheckYBNOSUPPORT.Name = "CheckYBNOSUPPORT"
    Me.CheckYBNOSUPPORT.Size = New System.Drawing.Size(92, 17)
    Me.CheckYBNOSUPPORT.TabIndex = 12
    Me.CheckYBNOSUPPORT.TabStop = False
    Me.CheckYBNOSUPPORT.Text = "郵便番号推測"
    Me.CheckYBNOSUPPORT.UseVisualStyleBackColor = True
    '
    'CheckAzaRemove
    '
    Me.CheckAzaRemove.AutoSize = True
    Me.CheckAzaRemove.Location = New System.Drawing.Point(577, 381)
    Me.CheckAzaRemove.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
    Me.CheckAzaRemove.Name = "CheckAzaRemove"
    Me.CheckAzaRemove.Size = New System.Drawing.Size(141, 17)
    Me.CheckAzaRemove.TabIndex = 13
    Me.CheckAzaRemove.TabStop = False
    Me.CheckAzaRemove.Text = "大字・字を除いてマッチング"
    Me.CheckAzaRemove.UseVisualStyleBackColor = True
    '
    'DrDataClean
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.BackColor = System.Drawing.SystemColors.Control
    Me.ClientSize = New System.Drawing.Size(984, 481)
    Me.Controls.Add(Me.CheckAzaRemove)
    Me.Controls.Add(Me.CheckYBNOSUPPORT)
    Me.Controls.Add(Me.LabelCheck4)
    Me.Controls.Add(Me.GridCheck4)
    Me.Controls.Add(Me.LabelCheck3)
    Me.Controls.Add(Me.LabelCheck2)
    Me.Controls.Add(Me.GridCheck3)
    Me.Controls.Add(Me.GridCheck2)
    Me.Controls.Add(Me.CheckIzon)
    Me.Controls.Add(Me.CheckDigit)
    Me.Controls.Add(Me.CheckDuplication)
    Me.Controls.Add(Me.CheckMailFile)
    Me.Controls.Add(Me.CheckGaiji)
    Me.Controls.Add(Me.CheckKana)
    Me.Controls.Add(Me.CheckSuji)
    Me.Controls.Add(Me.CheckSpace)
    Me.Controls.Add(Me.ButtonClear)
    Me.Controls.Add(Me.GridField)
    Me.Controls.Add(Me.GridCheck)
    Me.Controls.Add(Me.LabelCheck)
    Me.Controls.Add(Me.LabelField)
    Me.Controls.Add(Me.ButtonCancel)
    Me.Controls.Add(Me.ButtonRun)
    Me.Controls.Add(Me.LabelHint)
    Me.Cursor = System.Windows.Forms.Cursors.Default
    Me.Font = New System.Drawing.Font("Yu Gothic UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
    Me.Location = New System.Drawing.Point(184, 250)
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "DrDataClean"
    Me.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.ShowIcon = False
    Me.ShowInTaskbar = False
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
    Me.Text = "5"
    CType(Me.GridField, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.GridCheck, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.GridCheck2, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.GridCheck3, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.GridCheck4, System.ComponentModel.ISupportInitialize).EndInit()
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
  Friend WithEvents GridField As System.Windows.Forms.DataGridView
  Friend WithEvents GridCheck As System.Windows.Forms.DataGridView
  Friend WithEvents LabelCheck As System.Windows.Forms.Label
  Friend WithEvents LabelField As System.Windows.Forms.Label
  Public WithEvents ButtonClear As System.Windows.Forms.Button
  Friend WithEvents CheckSpace As System.Windows.Forms.CheckBox
  Friend WithEvents CheckSuji As System.Windows.Forms.CheckBox
  Friend WithEvents CheckKana As System.Windows.Forms.CheckBox
  Friend WithEvents CheckGaiji As System.Windows.Forms.CheckBox
  Friend WithEvents CheckMailFile As System.Windows.Forms.CheckBox
  Friend WithEvents CheckDuplication As System.Windows.Forms.CheckBox
  Friend WithEvents CheckDigit As System.Windows.Forms.CheckBox
  Friend WithEvents CheckIzon As System.Windows.Forms.CheckBox
  Friend WithEvents GridCheck2 As System.Windows.Forms.DataGridView
  Friend WithEvents GridCheck3 As System.Windows.Forms.DataGridView
  Friend WithEvents LabelCheck2 As System.Windows.Forms.Label
  Friend WithEvents LabelCheck3 As System.Windows.Forms.Label
  Friend WithEvents LabelCheck4 As System.Windows.Forms.Label
  Friend WithEvents GridCheck4 As System.Windows.Forms.DataGridView
  Friend WithEvents popMenu As System.Windows.Forms.ContextMenuStrip
  Friend WithEvents F_No As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents F_Name As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents OrderNo As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents FName As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents FNo As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents OrderNo2 As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents FName2 As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents FNo2 As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents OrderNo3 As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents FName3 As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents FNo3 As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents OrderNo4 As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents FName4 As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents FNo4 As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents CheckYBNOSUPPORT As CheckBox
  Friend WithEvents CheckAzaRemove As CheckBox
End Class
