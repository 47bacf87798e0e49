<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FMMenu
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FMMenu))
        Me.FucMenu1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ImgList = New System.Windows.Forms.ImageList(Me.components)
        Me.ListMenu = New System.Windows.Forms.ListView()
        Me.LabelData = New System.Windows.Forms.Label()
        Me.TextData = New System.Windows.Forms.TextBox()
        Me.ButtonMdbChange = New System.Windows.Forms.Button()
        Me.LabelBack1 = New System.Windows.Forms.Label()
        Me.LabelReserveCount = New System.Windows.Forms.Label()
        Me.LabelReserveCountBack = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'FucMenu1
        '
        Me.FucMenu1.Name = "FucMenu1"
        Me.FucMenu1.Size = New System.Drawing.Size(80, 20)
        Me.FucMenu1.Tag = "1"
        Me.FucMenu1.Text = "F1:荷札発行"
        '
        'ImgList
        '
        Me.ImgList.ImageStream = CType(resources.GetObject("ImgList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImgList.TransparentColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(243, Byte), Integer))
        Me.ImgList.Images.SetKeyName(0, "ico01-検索発行.ico")
        Me.ImgList.Images.SetKeyName(1, "ico02-一括発行.ico")
        Me.ImgList.Images.SetKeyName(2, "ico03-履歴検索.ico")
        Me.ImgList.Images.SetKeyName(3, "ico04-マスタ編集.ico")
        Me.ImgList.Images.SetKeyName(4, "ico05-補助機能.ico")
        Me.ImgList.Images.SetKeyName(5, "ico06-設定管理.ico")
        Me.ImgList.Images.SetKeyName(6, "ico07-終了.ico")
        Me.ImgList.Images.SetKeyName(7, "ico08-選択データ.ico")
        Me.ImgList.Images.SetKeyName(8, "ico09-参照データ.ico")
        Me.ImgList.Images.SetKeyName(9, "ico10-印刷メモリ.ico")
        Me.ImgList.Images.SetKeyName(10, "ico11-バックアップ.ico")
        Me.ImgList.Images.SetKeyName(11, "ico12-郵便辞書取込.ico")
        Me.ImgList.Images.SetKeyName(12, "ico13-データ入出力.ico")
        Me.ImgList.Images.SetKeyName(13, "ico14-印刷設定.ico")
        Me.ImgList.Images.SetKeyName(14, "ico15-リスト設定.ico")
        Me.ImgList.Images.SetKeyName(15, "ico16-項目設定.ico")
        Me.ImgList.Images.SetKeyName(16, "ico17-計算式.ico")
        Me.ImgList.Images.SetKeyName(17, "ico18-ファイル管理.ico")
        Me.ImgList.Images.SetKeyName(18, "ico19-初期設定.ico")
        Me.ImgList.Images.SetKeyName(19, "ico20-コメント編集.ico")
        Me.ImgList.Images.SetKeyName(20, "ico21-検索印刷.ico")
        Me.ImgList.Images.SetKeyName(21, "ico22-選択印刷.ico")
        Me.ImgList.Images.SetKeyName(22, "ico23-問番管理.ico")
        Me.ImgList.Images.SetKeyName(23, "ico24-印刷書式設定.ico")
        Me.ImgList.Images.SetKeyName(24, "ico25-カード画面設計.ico")
        Me.ImgList.Images.SetKeyName(25, "ico26-更新予約確認.ico")
        Me.ImgList.Images.SetKeyName(26, "ico27-項目設定.ico")
        Me.ImgList.Images.SetKeyName(27, "ico28-戻る.ico")
        Me.ImgList.Images.SetKeyName(28, "ico29-終了.ico")
        Me.ImgList.Images.SetKeyName(29, "ico30-マニュアル.ico")
        '
        'ListMenu
        '
        Me.ListMenu.Alignment = System.Windows.Forms.ListViewAlignment.[Default]
        Me.ListMenu.BackColor = System.Drawing.SystemColors.Control
        Me.ListMenu.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ListMenu.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ListMenu.HideSelection = False
        Me.ListMenu.LargeImageList = Me.ImgList
        Me.ListMenu.Location = New System.Drawing.Point(0, 84)
        Me.ListMenu.MultiSelect = False
        Me.ListMenu.Name = "ListMenu"
        Me.ListMenu.Scrollable = False
        Me.ListMenu.ShowItemToolTips = True
        Me.ListMenu.Size = New System.Drawing.Size(215, 270)
        Me.ListMenu.SmallImageList = Me.ImgList
        Me.ListMenu.TabIndex = 41
        Me.ListMenu.TileSize = New System.Drawing.Size(300, 52)
        Me.ListMenu.UseCompatibleStateImageBehavior = False
        '
        'LabelData
        '
        Me.LabelData.AutoSize = True
        Me.LabelData.BackColor = System.Drawing.Color.FromArgb(CType(CType(70, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(70, Byte), Integer))
        Me.LabelData.ForeColor = System.Drawing.Color.White
        Me.LabelData.Location = New System.Drawing.Point(7, 12)
        Me.LabelData.Name = "LabelData"
        Me.LabelData.Size = New System.Drawing.Size(43, 17)
        Me.LabelData.TabIndex = 42
        Me.LabelData.Text = "Label1"
        '
        'TextData
        '
        Me.TextData.Location = New System.Drawing.Point(7, 35)
        Me.TextData.Name = "TextData"
        Me.TextData.Size = New System.Drawing.Size(190, 24)
        Me.TextData.TabIndex = 43
        '
        'ButtonMdbChange
        '
        Me.ButtonMdbChange.AutoSize = True
        Me.ButtonMdbChange.Location = New System.Drawing.Point(110, 2)
        Me.ButtonMdbChange.Name = "ButtonMdbChange"
        Me.ButtonMdbChange.Size = New System.Drawing.Size(70, 27)
        Me.ButtonMdbChange.TabIndex = 44
        Me.ButtonMdbChange.Text = "Button1"
        Me.ButtonMdbChange.UseVisualStyleBackColor = True
        '
        'LabelBack1
        '
        Me.LabelBack1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelBack1.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.LabelBack1.Location = New System.Drawing.Point(0, 0)
        Me.LabelBack1.Name = "LabelBack1"
        Me.LabelBack1.Size = New System.Drawing.Size(215, 62)
        Me.LabelBack1.TabIndex = 45
        '
        'LabelReserveCount
        '
        Me.LabelReserveCount.AutoSize = True
        Me.LabelReserveCount.BackColor = System.Drawing.SystemColors.ControlLight
        Me.LabelReserveCount.Location = New System.Drawing.Point(12, 64)
        Me.LabelReserveCount.Name = "LabelReserveCount"
        Me.LabelReserveCount.Size = New System.Drawing.Size(43, 17)
        Me.LabelReserveCount.TabIndex = 46
        Me.LabelReserveCount.Text = "Label1"
        '
        'LabelReserveCountBack
        '
        Me.LabelReserveCountBack.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelReserveCountBack.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        Me.LabelReserveCountBack.Location = New System.Drawing.Point(0, 62)
        Me.LabelReserveCountBack.Name = "LabelReserveCountBack"
        Me.LabelReserveCountBack.Size = New System.Drawing.Size(215, 18)
        Me.LabelReserveCountBack.TabIndex = 47
        '
        'FMMenu
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 17.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.ClientSize = New System.Drawing.Size(214, 439)
        Me.ControlBox = False
        Me.Controls.Add(Me.LabelReserveCount)
        Me.Controls.Add(Me.ButtonMdbChange)
        Me.Controls.Add(Me.TextData)
        Me.Controls.Add(Me.LabelData)
        Me.Controls.Add(Me.ListMenu)
        Me.Controls.Add(Me.LabelBack1)
        Me.Controls.Add(Me.LabelReserveCountBack)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("メイリオ", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.Name = "FMMenu"
        Me.Opacity = 0R
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents FucMenu1 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents ImgList As System.Windows.Forms.ImageList
    Friend WithEvents ListMenu As System.Windows.Forms.ListView
    Friend WithEvents LabelData As System.Windows.Forms.Label
    Friend WithEvents TextData As System.Windows.Forms.TextBox
    Friend WithEvents ButtonMdbChange As System.Windows.Forms.Button
    Friend WithEvents LabelBack1 As System.Windows.Forms.Label
    Friend WithEvents LabelReserveCount As Label
    Friend WithEvents LabelReserveCountBack As Label
End Class
