Imports System.ComponentModel
Imports System.Data.OleDb
Imports Microsoft.VisualBasic.PowerPacks

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class dRSectionWarifuEdit
    Inherits System.Windows.Forms.Form

    '画面上の定数
    Const GAP_LEFT As Integer = 0
    ''' <summary>
    ''' The four GAP values are zero or negative pixel offsets; any of the four that are used are
    ''' fixed at compile time.
    ''' </summary>
    Const GAP_RIGHT As Integer = -4
    Const GAP_TOP As Integer = 0
    Const GAP_Bottom As Integer = -4
    Const GAP_Line As Integer = -2
    Const GRP_LineWidth As Integer = 2
    ''' <summary>
    ''' Unselected and selected outlines differ only by dash style, dotted versus solid.
    ''' </summary>
    Const C_OBJ_NONSELECT As Drawing2D.DashStyle = Drawing2D.DashStyle.Dot
    Const C_OBJ_RETSELECT As Drawing2D.DashStyle = Drawing2D.DashStyle.Solid

    '画面内変数宣言

    Private S_EDITCHECK As Boolean = False   '編集チェック　True:変更有　False:変更なし
    ''' <summary>
    ''' Once bound to an adapter, an OleDbCommandBuilder generates that adapter's insert, update and
    ''' delete commands from its select command.
    ''' </summary>
    Private S_ADP As OleDbDataAdapter        'データアダプター
    Private S_CMD As OleDbCommandBuilder     'オートコマンドビルダー
    Private S_TBL As DataTable               'ＤＢテーブル
    Private S_ROW As DataRow                 'データテーブルの行
    Private S_MOV As Single = 0              'データテーブルで検索する場所
    Private S_NAM As String = Nothing        'データテーブルの印刷名称
    Private S_BMP As Bitmap = Nothing        'エディット情報用Bitmapクラス
    Private S_PRINTERDPIX As Integer = 0     'プリンター解像度X(＝今選択されているプリンターの解像度)
    Private S_PRINTERDPIY As Integer = 0     'プリンター解像度Y(＝今選択されているプリンターの解像度)
    ''' <summary>
    ''' At the default of 1.0, S_RET_SHPRESIZE divides millimetres by PD_PIXELSMM_X or PD_PIXELSMM_Y
    ''' alone.
    ''' </summary>
    Private S_RATE As Single = 1.0           'MM→Pixel変換率(S_PRINTERDPIX / PD_PIXELSMM_X)
    Private S_PAPERSIZE_HEIGHT As Single = 0 '用紙縦サイズ
    Private S_PAPERSIZE_WIDTH As Single = 0  '用紙横サイズ
    Private S_PAPERMARGIN_TOP As Single = 0  '用紙上余白
    ''' <summary>
    ''' S_RET_SHPRESIZE adds the Single millimetre margin, not this Integer field.
    ''' </summary>
    Private S_PAPERMARGIN_TOP_P As Integer = 0
    Private S_PAPERMARGIN_LEFT As Single = 0 '用紙左余白
    Private S_PAPERMARGIN_LEFT_P As Integer = 0
    ''' <summary>
    ''' Holds 20 entries, indexed 0 to 19 by each shape's Tag.
    ''' </summary>
    Private S_PRINTIMAGE(19) As PC_PRINTIMAGE_CONTEXT '前票印字領域
    Private S_PICIMGSIZE As Size             'Bitmapの項目サイズ
    Private S_PICIMGPOINT As Point           'Bitmapの項目位置
    Private S_MARKMOVE As Boolean = False    'マーキング選択の移動チェック　TRUE: 移動中 FALSE: 移動完了
    Private S_MOUSEDOWN As String = ""       'エディットイベントチェック
    Private S_MARKWIDTH As Integer = 4
    Private S_MARKHEIGHT As Integer = 4
    '基本セクションで使用するメインコントロール
    Private S_MAINPICTUREBOX As PictureBox              'ピクチャーイベントコントロール
    ''' <summary>
    ''' S_RET_SHPRESIZE reads this container without a Nothing check, so it must be assigned before
    ''' that method runs.
    ''' </summary>
    Private S_SHAPECONTAINER As ShapeContainer         'シェイプコントロール
    Private S_SHAPEMOVE As RectangleShape              'シェイプ移動コントロール
    '移動前ポイント、サイズ保管
    Private S_ORIGINALPOINT As Point                   '移動前のポイント
    Private S_ORIGINALSIZE As Size                     '移動前のサイズ
    Private S_ORIGINALNAME As String = ""              '移動前の項目名称
    Private S_MAINPANELSTART As Point                  'メインパネルの座標
    Private S_MAINPANELEND As Point                    'メインパネルの座標

    '（クリック時の）マウスポインター座標
    Private S_CMPIXELS_X As Single = 0                 'ピクセル座標X
    Private S_CMPIXELS_Y As Single = 0                 'ピクセル座標Y

    ''' <summary>
    ''' InitializeComponent builds only the designer controls; S_SHAPECONTAINER, S_TBL and the other
    ''' runtime fields stay Nothing until set elsewhere.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base Dispose run even if disposing the component container
        ' throws.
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
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.picBox = New System.Windows.Forms.Panel()
        Me.picCps = New System.Windows.Forms.PictureBox()
        Me.picGuideY = New System.Windows.Forms.PictureBox()
        Me.picGuideX = New System.Windows.Forms.PictureBox()
        Me.popMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.fncMenu = New System.Windows.Forms.MenuStrip()
        Me.picBox.SuspendLayout()
        CType(Me.picCps, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picGuideY, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picGuideX, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'picBox
        '
        Me.picBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.picBox.AutoScroll = True
        Me.picBox.BackColor = System.Drawing.SystemColors.ScrollBar
        Me.picBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picBox.Controls.Add(Me.picCps)
        Me.picBox.Cursor = System.Windows.Forms.Cursors.Default
        Me.picBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.picBox.Location = New System.Drawing.Point(18, 18)
        Me.picBox.Margin = New System.Windows.Forms.Padding(0)
        Me.picBox.Name = "picBox"
        Me.picBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picBox.Size = New System.Drawing.Size(757, 520)
        Me.picBox.TabIndex = 30
        Me.picBox.TabStop = True
        '
        'picCps
        '
        Me.picCps.BackColor = System.Drawing.Color.Transparent
        Me.picCps.Location = New System.Drawing.Point(0, 0)
        Me.picCps.Name = "picCps"
        Me.picCps.Size = New System.Drawing.Size(206, 208)
        Me.picCps.TabIndex = 36
        Me.picCps.TabStop = False
        '
        'picGuideY
        '
        Me.picGuideY.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.picGuideY.BackColor = System.Drawing.SystemColors.ScrollBar
        Me.picGuideY.Location = New System.Drawing.Point(0, 18)
        Me.picGuideY.Name = "picGuideY"
        Me.picGuideY.Size = New System.Drawing.Size(18, 520)
        Me.picGuideY.TabIndex = 18
        Me.picGuideY.TabStop = False
        '
        'picGuideX
        '
        Me.picGuideX.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.picGuideX.BackColor = System.Drawing.SystemColors.ScrollBar
        Me.picGuideX.Location = New System.Drawing.Point(18, 0)
        Me.picGuideX.Name = "picGuideX"
        Me.picGuideX.Size = New System.Drawing.Size(757, 18)
        Me.picGuideX.TabIndex = 17
        Me.picGuideX.TabStop = False
        '
        'popMenu
        '
        Me.popMenu.Name = "PopupMenu"
        Me.popMenu.Size = New System.Drawing.Size(61, 4)
        '
        'fncMenu
        '
        Me.fncMenu.Location = New System.Drawing.Point(0, 0)
        Me.fncMenu.Name = "fncMenu"
        Me.fncMenu.Padding = New System.Windows.Forms.Padding(7, 3, 0, 3)
        Me.fncMenu.Size = New System.Drawing.Size(775, 24)
        Me.fncMenu.TabIndex = 35
        '
        'dRSectionWarifuEdit
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 18.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(775, 540)
        Me.Controls.Add(Me.picGuideY)
        Me.Controls.Add(Me.picGuideX)
        Me.Controls.Add(Me.picBox)
        Me.Controls.Add(Me.fncMenu)
        Me.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Name = "dRSectionWarifuEdit"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "Form1"
        Me.picBox.ResumeLayout(False)
        CType(Me.picCps, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picGuideY, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picGuideX, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    ''' <summary>
    ''' WithEvents lets Handles clauses bind to these controls' events.
    ''' </summary>
    Public WithEvents ToolTip1 As ToolTip
    Public WithEvents picBox As Panel
    ''' <summary>
    ''' The two guide boxes run along the left and top edges and stretch with the form through their
    ''' anchors.
    ''' </summary>
    Friend WithEvents picGuideY As PictureBox
    Friend WithEvents picGuideX As PictureBox
    Friend WithEvents popMenu As ContextMenuStrip
    ''' <summary>
    ''' picCps sits inside picBox, which has AutoScroll on, so a picCps larger than the panel makes
    ''' it scroll.
    ''' </summary>
    Friend WithEvents picCps As PictureBox
    Friend WithEvents fncMenu As MenuStrip

    ''' <summary>
    ''' Re-fits every print-area rectangle to the current scale. A rectangle whose Tag is a number
    ''' is placed from the S_PRINTIMAGE entry at that index; all other shapes are left as they are.
    ''' </summary>
    Private Sub S_RET_SHPRESIZE()

        Dim intWk1 As Integer = 0
        Dim intWk2 As Integer = 0
        Dim shpWk As RectangleShape

        ' Walks the shapes from last to first; with an empty container the loop body never runs.
        For intWk1 = S_SHAPECONTAINER.Shapes.Count - 1 To 0 Step -1

            '印字Rectの場合
            If TypeOf S_SHAPECONTAINER.Shapes.Item(intWk1) Is RectangleShape Then

                '該当オブジェクトを取得
                shpWk = S_SHAPECONTAINER.Shapes.Item(intWk1)

                '印字オブジェクトであることを確認
                With shpWk
                    ' Shapes with no Tag or a non-numeric Tag are not print areas and are skipped.
                    If .Tag Is Nothing Then
                        Continue For
                    End If
                    ' A Tag such as "3" passes this check and is converted next, while a Tag such
                    ' as "A1" skips the shape.
                    If IsNumeric(.Tag.ToString) = False Then
                        Continue For
                    End If
                    ' CInt rounds a fractional Tag to the nearest whole number, with halves going
                    ' to the even number. A result outside 0 to 19 makes the next line throw.
                    intWk2 = CInt(.Tag)
                End With

                ' The index is only read here; the S_PRINTIMAGE entries are not changed.
                With S_PRINTIMAGE(intWk2)

                    ' Margins are added in millimetres before scaling, so pixel = (mm + margin) *
                    ' S_RATE / PD_PIXELSMM_X. For example, with S_RATE = 2 and PD_PIXELSMM_X = 10,
                    ' a left of 20 plus a margin of 5 gives 25 * 2 / 10 = 5.
                    shpWk.Left = CInt((.sRECTLEFT + S_PAPERMARGIN_LEFT) * S_RATE / PD_PIXELSMM_X)
                    ' Both axes share S_RATE, but the vertical values divide by PD_PIXELSMM_Y
                    ' instead of the X constant.
                    shpWk.Top = CInt((.sRECTTOP + S_PAPERMARGIN_TOP) * S_RATE / PD_PIXELSMM_Y)

                    ' Width and height are sizes, not positions, so no margin is added.
                    shpWk.Width = CInt((.sRECTWIDTH) * S_RATE / PD_PIXELSMM_X)
                    ' CInt rounds halves to even, so a computed height of 6.5 becomes 6 and 7.5
                    ' becomes 8. For example, with S_RATE = 2, PD_PIXELSMM_Y = 10 and a height of
                    ' 30, the result is 30 * 2 / 10 = 6.
                    shpWk.Height = CInt((.sRECTHEIGHT) * S_RATE / PD_PIXELSMM_Y)

                End With

            End If
        Next

    End Sub

End Class
