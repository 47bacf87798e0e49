<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class DrDropOpen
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
        Me.RadioAddnew = New System.Windows.Forms.RadioButton()
        Me.RadioDropSelect = New System.Windows.Forms.RadioButton()
        Me.RadioDropAddTo = New System.Windows.Forms.RadioButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.RichAddnew = New System.Windows.Forms.RichTextBox()
        Me.RichDropSelect = New System.Windows.Forms.RichTextBox()
        Me.RichDropAddTo = New System.Windows.Forms.RichTextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.RichHint1 = New System.Windows.Forms.RichTextBox()
        Me.RichHint2 = New System.Windows.Forms.RichTextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.RichHint3 = New System.Windows.Forms.RichTextBox()
        Me.RadioMaster = New System.Windows.Forms.RadioButton()
        Me.RadioSelect = New System.Windows.Forms.RadioButton()
        Me.RichHint4 = New System.Windows.Forms.RichTextBox()
        Me.RichHint5 = New System.Windows.Forms.RichTextBox()
        Me.BtnDspChg = New System.Windows.Forms.Button()
        Me.BtnOK = New System.Windows.Forms.Button()
        Me.BtnCancel = New System.Windows.Forms.Button()
        Me.LblOldDsp = New System.Windows.Forms.Label()
        Me.GrpOldSelect = New System.Windows.Forms.GroupBox()
        Me.RdoOldDropAddTo = New System.Windows.Forms.RadioButton()
        Me.RdoOldAddnew = New System.Windows.Forms.RadioButton()
        Me.RdoOldDropSelect = New System.Windows.Forms.RadioButton()
        Me.RdoOldSelect = New System.Windows.Forms.RadioButton()
        Me.RdoOldMaster = New System.Windows.Forms.RadioButton()
        Me.GrpOldSelect.SuspendLayout()
        Me.SuspendLayout()
        '
        'RadioAddnew
        '
        Me.RadioAddnew.Appearance = System.Windows.Forms.Appearance.Button
        Me.RadioAddnew.BackgroundImage = My.Resources.Resources.楽送DMアイコン01_新規
        Me.RadioAddnew.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.RadioAddnew.Location = New System.Drawing.Point(50, 120)
        Me.RadioAddnew.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.RadioAddnew.Name = "RadioAddnew"
        Me.RadioAddnew.Size = New System.Drawing.Size(120, 120)
        Me.RadioAddnew.TabIndex = 4
        Me.RadioAddnew.TabStop = True
        Me.RadioAddnew.UseVisualStyleBackColor = True
        '
        'RadioDropSelect
        '
        Me.RadioDropSelect.Appearance = System.Windows.Forms.Appearance.Button
        Me.RadioDropSelect.BackgroundImage = My.Resources.Resources.楽送DMアイコン02_一時作業
        Me.RadioDropSelect.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.RadioDropSelect.Location = New System.Drawing.Point(225, 120)
        Me.RadioDropSelect.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.RadioDropSelect.Name = "RadioDropSelect"
        Me.RadioDropSelect.Size = New System.Drawing.Size(120, 120)
        Me.RadioDropSelect.TabIndex = 5
        Me.RadioDropSelect.TabStop = True
        Me.RadioDropSelect.UseVisualStyleBackColor = True
        '
        'RadioDropAddTo
        '
        Me.RadioDropAddTo.Appearance = System.Windows.Forms.Appearance.Button
        Me.RadioDropAddTo.BackgroundImage = My.Resources.Resources.楽送DMアイコン03_追加登録
        Me.RadioDropAddTo.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.RadioDropAddTo.Location = New System.Drawing.Point(398, 120)
        Me.RadioDropAddTo.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.RadioDropAddTo.Name = "RadioDropAddTo"
        Me.RadioDropAddTo.Size = New System.Drawing.Size(120, 120)
        Me.RadioDropAddTo.TabIndex = 6
        Me.RadioDropAddTo.TabStop = True
        Me.RadioDropAddTo.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label1.Location = New System.Drawing.Point(25, 25)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(530, 240)
        Me.Label1.TabIndex = 7
        '
        'RichAddnew
        '
        Me.RichAddnew.BackColor = System.Drawing.SystemColors.Control
        Me.RichAddnew.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.RichAddnew.Enabled = False
        Me.RichAddnew.Location = New System.Drawing.Point(50, 100)
        Me.RichAddnew.Name = "RichAddnew"
        Me.RichAddnew.Size = New System.Drawing.Size(133, 25)
        Me.RichAddnew.TabIndex = 10
        Me.RichAddnew.TabStop = False
        Me.RichAddnew.Text = "①新規住所録の作成"
        '
        'RichDropSelect
        '
        Me.RichDropSelect.BackColor = System.Drawing.SystemColors.Control
        Me.RichDropSelect.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.RichDropSelect.Enabled = False
        Me.RichDropSelect.Location = New System.Drawing.Point(225, 100)
        Me.RichDropSelect.Name = "RichDropSelect"
        Me.RichDropSelect.Size = New System.Drawing.Size(133, 25)
        Me.RichDropSelect.TabIndex = 11
        Me.RichDropSelect.TabStop = False
        Me.RichDropSelect.Text = "②一時作業データの作成"
        '
        'RichDropAddTo
        '
        Me.RichDropAddTo.BackColor = System.Drawing.SystemColors.Control
        Me.RichDropAddTo.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.RichDropAddTo.Enabled = False
        Me.RichDropAddTo.Location = New System.Drawing.Point(398, 100)
        Me.RichDropAddTo.Name = "RichDropAddTo"
        Me.RichDropAddTo.Size = New System.Drawing.Size(115, 25)
        Me.RichDropAddTo.TabIndex = 12
        Me.RichDropAddTo.TabStop = False
        Me.RichDropAddTo.Text = "③データの追加登録"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label2.Font = New System.Drawing.Font("Meiryo UI", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.White
        Me.Label2.Location = New System.Drawing.Point(25, 25)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(530, 30)
        Me.Label2.TabIndex = 13
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label3.Font = New System.Drawing.Font("Meiryo UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.White
        Me.Label3.Location = New System.Drawing.Point(37, 29)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(156, 26)
        Me.Label3.TabIndex = 14
        Me.Label3.Text = "宛名用データで使う"
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.White
        Me.Label4.Font = New System.Drawing.Font("Meiryo UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label4.Location = New System.Drawing.Point(412, 32)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(126, 18)
        Me.Label4.TabIndex = 15
        Me.Label4.Text = "　ドロップデータベース　"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(40, 64)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(307, 15)
        Me.Label5.TabIndex = 16
        Me.Label5.Text = "ドロップしたデータの取り込み方を下記の中から選択してください。"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Meiryo UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label6.Location = New System.Drawing.Point(235, 88)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(71, 14)
        Me.Label6.TabIndex = 17
        Me.Label6.Text = "既存住所録へ"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Meiryo UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label7.Location = New System.Drawing.Point(408, 88)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(71, 14)
        Me.Label7.TabIndex = 18
        Me.Label7.Text = "既存住所録へ"
        '
        'RichHint1
        '
        Me.RichHint1.BackColor = System.Drawing.SystemColors.Control
        Me.RichHint1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.RichHint1.Enabled = False
        Me.RichHint1.Font = New System.Drawing.Font("Meiryo UI", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.RichHint1.Location = New System.Drawing.Point(225, 240)
        Me.RichHint1.Name = "RichHint1"
        Me.RichHint1.Size = New System.Drawing.Size(200, 18)
        Me.RichHint1.TabIndex = 19
        Me.RichHint1.Text = "※既存データと同じ項目が必要です。"
        '
        'RichHint2
        '
        Me.RichHint2.BackColor = System.Drawing.SystemColors.Control
        Me.RichHint2.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.RichHint2.Enabled = False
        Me.RichHint2.Font = New System.Drawing.Font("Meiryo UI", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.RichHint2.Location = New System.Drawing.Point(398, 240)
        Me.RichHint2.Name = "RichHint2"
        Me.RichHint2.Size = New System.Drawing.Size(138, 18)
        Me.RichHint2.TabIndex = 20
        Me.RichHint2.Text = "※既存データと同じ項目が必要です。"
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.Color.White
        Me.Label8.Font = New System.Drawing.Font("Meiryo UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Label8.Location = New System.Drawing.Point(425, 288)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(113, 18)
        Me.Label8.TabIndex = 24
        Me.Label8.Text = "　楽送データベース　"
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.Color.Gray
        Me.Label9.Font = New System.Drawing.Font("Meiryo UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label9.ForeColor = System.Drawing.Color.White
        Me.Label9.Location = New System.Drawing.Point(37, 285)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(182, 26)
        Me.Label9.TabIndex = 23
        Me.Label9.Text = "楽送の既存データで使う"
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.Color.Gray
        Me.Label10.Font = New System.Drawing.Font("Meiryo UI", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label10.ForeColor = System.Drawing.Color.White
        Me.Label10.Location = New System.Drawing.Point(25, 281)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(530, 30)
        Me.Label10.TabIndex = 22
        '
        'Label11
        '
        Me.Label11.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label11.Location = New System.Drawing.Point(25, 281)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(530, 202)
        Me.Label11.TabIndex = 21
        '
        'RichHint3
        '
        Me.RichHint3.BackColor = System.Drawing.SystemColors.Control
        Me.RichHint3.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.RichHint3.Enabled = False
        Me.RichHint3.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.RichHint3.Location = New System.Drawing.Point(40, 320)
        Me.RichHint3.Name = "RichHint3"
        Me.RichHint3.Size = New System.Drawing.Size(450, 20)
        Me.RichHint3.TabIndex = 25
        Me.RichHint3.Text = "こちらの機能を使うには、事前に楽送システム内で【予約データ取込】の設定が必要" &
    "になります。"
        '
        'RadioMaster
        '
        Me.RadioMaster.Appearance = System.Windows.Forms.Appearance.Button
        Me.RadioMaster.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.RadioMaster.Location = New System.Drawing.Point(80, 356)
        Me.RadioMaster.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.RadioMaster.Name = "RadioMaster"
        Me.RadioMaster.Size = New System.Drawing.Size(150, 62)
        Me.RadioMaster.TabIndex = 26
        Me.RadioMaster.TabStop = True
        Me.RadioMaster.Text = "④ 楽送の既存データに　" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "　　追加登録"
        Me.RadioMaster.UseVisualStyleBackColor = True
        '
        'RadioSelect
        '
        Me.RadioSelect.Appearance = System.Windows.Forms.Appearance.Button
        Me.RadioSelect.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.RadioSelect.Location = New System.Drawing.Point(340, 356)
        Me.RadioSelect.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.RadioSelect.Name = "RadioSelect"
        Me.RadioSelect.Size = New System.Drawing.Size(150, 62)
        Me.RadioSelect.TabIndex = 27
        Me.RadioSelect.TabStop = True
        Me.RadioSelect.Text = "⑤ 楽送の既存データに　" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "　　作業用データとして読込"
        Me.RadioSelect.UseVisualStyleBackColor = True
        '
        'RichHint4
        '
        Me.RichHint4.BackColor = System.Drawing.SystemColors.Control
        Me.RichHint4.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.RichHint4.Enabled = False
        Me.RichHint4.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.RichHint4.Location = New System.Drawing.Point(38, 432)
        Me.RichHint4.Name = "RichHint4"
        Me.RichHint4.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.None
        Me.RichHint4.Size = New System.Drawing.Size(252, 38)
        Me.RichHint4.TabIndex = 28
        Me.RichHint4.Text = "・楽送のシステム内から作成した既存データベースに" & Global.Microsoft.VisualBasic.ChrW(10) & "　データを追加登録します。"
        '
        'RichHint5
        '
        Me.RichHint5.BackColor = System.Drawing.SystemColors.Control
        Me.RichHint5.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.RichHint5.Enabled = False
        Me.RichHint5.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.RichHint5.Location = New System.Drawing.Point(298, 430)
        Me.RichHint5.Name = "RichHint5"
        Me.RichHint5.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.None
        Me.RichHint5.Size = New System.Drawing.Size(252, 38)
        Me.RichHint5.TabIndex = 29
        Me.RichHint5.Text = "・楽送のシステム内から作成した既存データベースに" & Global.Microsoft.VisualBasic.ChrW(10) & "　一時作業用のデータを作成します。"
        '
        'BtnDspChg
        '
        Me.BtnDspChg.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.BtnDspChg.Location = New System.Drawing.Point(25, 504)
        Me.BtnDspChg.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.BtnDspChg.Name = "BtnDspChg"
        Me.BtnDspChg.Size = New System.Drawing.Size(100, 26)
        Me.BtnDspChg.TabIndex = 33
        Me.BtnDspChg.Text = "旧画面に切替"
        '
        'BtnOK
        '
        Me.BtnOK.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.BtnOK.Location = New System.Drawing.Point(238, 505)
        Me.BtnOK.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.BtnOK.Name = "BtnOK"
        Me.BtnOK.Size = New System.Drawing.Size(100, 26)
        Me.BtnOK.TabIndex = 31
        Me.BtnOK.Text = "読込実行"
        '
        'BtnCancel
        '
        Me.BtnCancel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.BtnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BtnCancel.Location = New System.Drawing.Point(455, 504)
        Me.BtnCancel.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.BtnCancel.Name = "BtnCancel"
        Me.BtnCancel.Size = New System.Drawing.Size(100, 26)
        Me.BtnCancel.TabIndex = 32
        Me.BtnCancel.Text = "キャンセル"
        '
        'LblOldDsp
        '
        Me.LblOldDsp.Font = New System.Drawing.Font("Meiryo UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LblOldDsp.Location = New System.Drawing.Point(20, 10)
        Me.LblOldDsp.Name = "LblOldDsp"
        Me.LblOldDsp.Size = New System.Drawing.Size(540, 480)
        Me.LblOldDsp.TabIndex = 34
        Me.LblOldDsp.Text = "変換処理の内容を選択してＯＫをクリックしてください。"
        '
        'GrpOldSelect
        '
        Me.GrpOldSelect.AutoSize = True
        Me.GrpOldSelect.Controls.Add(Me.RdoOldDropAddTo)
        Me.GrpOldSelect.Controls.Add(Me.RdoOldAddnew)
        Me.GrpOldSelect.Controls.Add(Me.RdoOldDropSelect)
        Me.GrpOldSelect.Controls.Add(Me.RdoOldSelect)
        Me.GrpOldSelect.Controls.Add(Me.RdoOldMaster)
        Me.GrpOldSelect.Font = New System.Drawing.Font("Meiryo UI", 11.0!)
        Me.GrpOldSelect.Location = New System.Drawing.Point(23, 52)
        Me.GrpOldSelect.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.GrpOldSelect.Name = "GrpOldSelect"
        Me.GrpOldSelect.Padding = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.GrpOldSelect.Size = New System.Drawing.Size(515, 183)
        Me.GrpOldSelect.TabIndex = 35
        Me.GrpOldSelect.TabStop = False
        Me.GrpOldSelect.Text = "処理選択"
        '
        'RdoOldDropAddTo
        '
        Me.RdoOldDropAddTo.AutoSize = True
        Me.RdoOldDropAddTo.Location = New System.Drawing.Point(13, 80)
        Me.RdoOldDropAddTo.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.RdoOldDropAddTo.Name = "RdoOldDropAddTo"
        Me.RdoOldDropAddTo.Size = New System.Drawing.Size(377, 23)
        Me.RdoOldDropAddTo.TabIndex = 2
        Me.RdoOldDropAddTo.TabStop = True
        Me.RdoOldDropAddTo.Text = "ドロップ作成されたデータに追加データとして読み込みします。"
        Me.RdoOldDropAddTo.UseVisualStyleBackColor = True
        '
        'RdoOldAddnew
        '
        Me.RdoOldAddnew.AutoSize = True
        Me.RdoOldAddnew.Location = New System.Drawing.Point(13, 24)
        Me.RdoOldAddnew.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.RdoOldAddnew.Name = "RdoOldAddnew"
        Me.RdoOldAddnew.Size = New System.Drawing.Size(312, 23)
        Me.RdoOldAddnew.TabIndex = 0
        Me.RdoOldAddnew.TabStop = True
        Me.RdoOldAddnew.Text = "新規にデータを作成してマスタに読み込みします。"
        Me.RdoOldAddnew.UseVisualStyleBackColor = True
        '
        'RdoOldDropSelect
        '
        Me.RdoOldDropSelect.AutoSize = True
        Me.RdoOldDropSelect.Location = New System.Drawing.Point(13, 52)
        Me.RdoOldDropSelect.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.RdoOldDropSelect.Name = "RdoOldDropSelect"
        Me.RdoOldDropSelect.Size = New System.Drawing.Size(377, 23)
        Me.RdoOldDropSelect.TabIndex = 1
        Me.RdoOldDropSelect.TabStop = True
        Me.RdoOldDropSelect.Text = "ドロップ作成されたデータの一時データとして読み込みします。"
        Me.RdoOldDropSelect.UseVisualStyleBackColor = True
        '
        'RdoOldSelect
        '
        Me.RdoOldSelect.AutoSize = True
        Me.RdoOldSelect.Location = New System.Drawing.Point(13, 137)
        Me.RdoOldSelect.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.RdoOldSelect.Name = "RdoOldSelect"
        Me.RdoOldSelect.Size = New System.Drawing.Size(300, 23)
        Me.RdoOldSelect.TabIndex = 4
        Me.RdoOldSelect.TabStop = True
        Me.RdoOldSelect.Text = "既存データの一時データとして読み込みします。"
        Me.RdoOldSelect.UseVisualStyleBackColor = True
        '
        'RdoOldMaster
        '
        Me.RdoOldMaster.AutoSize = True
        Me.RdoOldMaster.Location = New System.Drawing.Point(13, 108)
        Me.RdoOldMaster.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.RdoOldMaster.Name = "RdoOldMaster"
        Me.RdoOldMaster.Size = New System.Drawing.Size(278, 23)
        Me.RdoOldMaster.TabIndex = 3
        Me.RdoOldMaster.TabStop = True
        Me.RdoOldMaster.Text = "既存データのマスタに追加読み込みします。"
        Me.RdoOldMaster.UseVisualStyleBackColor = True
        '
        'DrDropOpen
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(579, 546)
        Me.ControlBox = False
        Me.Controls.Add(Me.GrpOldSelect)
        Me.Controls.Add(Me.LblOldDsp)
        Me.Controls.Add(Me.BtnDspChg)
        Me.Controls.Add(Me.BtnOK)
        Me.Controls.Add(Me.BtnCancel)
        Me.Controls.Add(Me.RichHint5)
        Me.Controls.Add(Me.RichHint4)
        Me.Controls.Add(Me.RadioSelect)
        Me.Controls.Add(Me.RadioMaster)
        Me.Controls.Add(Me.RichHint3)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.RichHint2)
        Me.Controls.Add(Me.RichHint1)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.RadioDropAddTo)
        Me.Controls.Add(Me.RichDropAddTo)
        Me.Controls.Add(Me.RadioDropSelect)
        Me.Controls.Add(Me.RichDropSelect)
        Me.Controls.Add(Me.RadioAddnew)
        Me.Controls.Add(Me.RichAddnew)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label11)
        Me.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DrDropOpen"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "読込処理選択"
        Me.GrpOldSelect.ResumeLayout(False)
        Me.GrpOldSelect.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents RadioAddnew As RadioButton
    Friend WithEvents RadioDropSelect As RadioButton
    Friend WithEvents RadioDropAddTo As RadioButton
    Friend WithEvents Label1 As Label
    Friend WithEvents RichAddnew As RichTextBox
    Friend WithEvents RichDropSelect As RichTextBox
    Friend WithEvents RichDropAddTo As RichTextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents RichHint1 As RichTextBox
    Friend WithEvents RichHint2 As RichTextBox
    Friend WithEvents Label8 As Label
    Friend WithEvents Label9 As Label
    Friend WithEvents Label10 As Label
    Friend WithEvents Label11 As Label
    Friend WithEvents RichHint3 As RichTextBox
    Friend WithEvents RadioMaster As RadioButton
    Friend WithEvents RadioSelect As RadioButton
    Friend WithEvents RichHint4 As RichTextBox
    Friend WithEvents RichHint5 As RichTextBox
    Friend WithEvents BtnDspChg As Button
    Friend WithEvents BtnOK As Button
    Friend WithEvents BtnCancel As Button
    Friend WithEvents LblOldDsp As Label
    Friend WithEvents GrpOldSelect As GroupBox
    Friend WithEvents RdoOldDropAddTo As RadioButton
    Friend WithEvents RdoOldAddnew As RadioButton
    Friend WithEvents RdoOldDropSelect As RadioButton
    Friend WithEvents RdoOldSelect As RadioButton
    Friend WithEvents RdoOldMaster As RadioButton
End Class
