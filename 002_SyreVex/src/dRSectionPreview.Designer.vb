<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dRSectionPreview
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

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dRSectionPreview))
        Me.prtDialog = New System.Windows.Forms.PrintDialog()
        Me.PrintToolStrip = New System.Windows.Forms.ToolStrip()
        Me.btnPrintDialog = New System.Windows.Forms.ToolStripButton()
        Me.btnPageSetting = New System.Windows.Forms.ToolStripButton()
        Me.btnBack = New System.Windows.Forms.ToolStripButton()
        Me.txtPage = New System.Windows.Forms.ToolStripTextBox()
        Me.btnNext = New System.Windows.Forms.ToolStripButton()
        Me.btnZoom = New System.Windows.Forms.ToolStripDropDownButton()
        Me.itmJust = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.itm010 = New System.Windows.Forms.ToolStripMenuItem()
        Me.itm025 = New System.Windows.Forms.ToolStripMenuItem()
        Me.itm050 = New System.Windows.Forms.ToolStripMenuItem()
        Me.itm075 = New System.Windows.Forms.ToolStripMenuItem()
        Me.itm100 = New System.Windows.Forms.ToolStripMenuItem()
        Me.itm200 = New System.Windows.Forms.ToolStripMenuItem()
        Me.itm500 = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnFontSize = New System.Windows.Forms.ToolStripDropDownButton()
        Me.itemLarge = New System.Windows.Forms.ToolStripMenuItem()
        Me.itemMedium = New System.Windows.Forms.ToolStripMenuItem()
        Me.itemSmall = New System.Windows.Forms.ToolStripMenuItem()
        Me.itemCustom = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.itemEdit = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnSortby = New System.Windows.Forms.ToolStripDropDownButton()
        Me.SortStandard = New System.Windows.Forms.ToolStripMenuItem()
        Me.SortConflict = New System.Windows.Forms.ToolStripMenuItem()
        Me.prtPreview = New CS_PRINTPREVIEW()
        Me.btnOutput = New System.Windows.Forms.ToolStripButton()
        Me.PrintToolStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'prtDialog
        '
        Me.prtDialog.UseEXDialog = True
        '
        'PrintToolStrip
        '
        Me.PrintToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnPrintDialog, Me.btnPageSetting, Me.btnBack, Me.txtPage, Me.btnNext, Me.btnZoom, Me.btnFontSize, Me.btnSortby, Me.btnOutput})
        Me.PrintToolStrip.Location = New System.Drawing.Point(0, 0)
        Me.PrintToolStrip.Name = "PrintToolStrip"
        Me.PrintToolStrip.Size = New System.Drawing.Size(592, 25)
        Me.PrintToolStrip.TabIndex = 0
        Me.PrintToolStrip.Text = "印刷(&P)"
        '
        'btnPrintDialog
        '
        Me.btnPrintDialog.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.btnPrintDialog.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnPrintDialog.Name = "btnPrintDialog"
        Me.btnPrintDialog.Size = New System.Drawing.Size(50, 22)
        Me.btnPrintDialog.Text = "印刷(&P)"
        '
        'btnPageSetting
        '
        Me.btnPageSetting.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.btnPageSetting.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnPageSetting.Name = "btnPageSetting"
        Me.btnPageSetting.Size = New System.Drawing.Size(79, 22)
        Me.btnPageSetting.Text = "ページ設定(&U)"
        Me.btnPageSetting.ToolTipText = "ページ設定(&U)"
        '
        'btnBack
        '
        Me.btnBack.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.btnBack.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnBack.Name = "btnBack"
        Me.btnBack.Size = New System.Drawing.Size(51, 22)
        Me.btnBack.Text = "前ページ"
        Me.btnBack.ToolTipText = "前ページ"
        '
        'txtPage
        '
        Me.txtPage.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtPage.Name = "txtPage"
        Me.txtPage.Size = New System.Drawing.Size(50, 25)
        Me.txtPage.Text = "1"
        Me.txtPage.TextBoxTextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'btnNext
        '
        Me.btnNext.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.btnNext.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(51, 22)
        Me.btnNext.Text = "次ページ"
        '
        'btnZoom
        '
        Me.btnZoom.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.btnZoom.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.itmJust, Me.ToolStripSeparator1, Me.itm010, Me.itm025, Me.itm050, Me.itm075, Me.itm100, Me.itm200, Me.itm500})
        Me.btnZoom.Image = CType(resources.GetObject("btnZoom.Image"), System.Drawing.Image)
        Me.btnZoom.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnZoom.Name = "btnZoom"
        Me.btnZoom.Size = New System.Drawing.Size(61, 22)
        Me.btnZoom.Text = "ズーム(&Z)"
        '
        'itmJust
        '
        Me.itmJust.Name = "itmJust"
        Me.itmJust.Size = New System.Drawing.Size(166, 22)
        Me.itmJust.Text = "ウィンドウに合わせる"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(163, 6)
        '
        'itm010
        '
        Me.itm010.Name = "itm010"
        Me.itm010.Size = New System.Drawing.Size(166, 22)
        Me.itm010.Text = "10%"
        '
        'itm025
        '
        Me.itm025.Name = "itm025"
        Me.itm025.Size = New System.Drawing.Size(166, 22)
        Me.itm025.Text = "25%"
        '
        'itm050
        '
        Me.itm050.Name = "itm050"
        Me.itm050.Size = New System.Drawing.Size(166, 22)
        Me.itm050.Text = "50%"
        '
        'itm075
        '
        Me.itm075.Name = "itm075"
        Me.itm075.Size = New System.Drawing.Size(166, 22)
        Me.itm075.Text = "75%"
        '
        'itm100
        '
        Me.itm100.Name = "itm100"
        Me.itm100.Size = New System.Drawing.Size(166, 22)
        Me.itm100.Text = "100%"
        '
        'itm200
        '
        Me.itm200.Name = "itm200"
        Me.itm200.Size = New System.Drawing.Size(166, 22)
        Me.itm200.Text = "200%"
        '
        'itm500
        '
        Me.itm500.Name = "itm500"
        Me.itm500.Size = New System.Drawing.Size(166, 22)
        Me.itm500.Text = "500%"
        '
        'btnFontSize
        '
        Me.btnFontSize.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.btnFontSize.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.itemLarge, Me.itemMedium, Me.itemSmall, Me.itemCustom, Me.ToolStripSeparator2, Me.itemEdit})
        Me.btnFontSize.Image = CType(resources.GetObject("btnFontSize.Image"), System.Drawing.Image)
        Me.btnFontSize.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnFontSize.Name = "btnFontSize"
        Me.btnFontSize.Size = New System.Drawing.Size(96, 22)
        Me.btnFontSize.Text = "割符文字サイズ"
        '
        'itemLarge
        '
        Me.itemLarge.CheckOnClick = True
        Me.itemLarge.Name = "itemLarge"
        Me.itemLarge.Size = New System.Drawing.Size(110, 22)
        Me.itemLarge.Text = "大"
        '
        'itemMedium
        '
        Me.itemMedium.CheckOnClick = True
        Me.itemMedium.Name = "itemMedium"
        Me.itemMedium.Size = New System.Drawing.Size(110, 22)
        Me.itemMedium.Text = "中"
        '
        'itemSmall
        '
        Me.itemSmall.CheckOnClick = True
        Me.itemSmall.Name = "itemSmall"
        Me.itemSmall.Size = New System.Drawing.Size(110, 22)
        Me.itemSmall.Text = "小"
        '
        'itemCustom
        '
        Me.itemCustom.CheckOnClick = True
        Me.itemCustom.Name = "itemCustom"
        Me.itemCustom.Size = New System.Drawing.Size(110, 22)
        Me.itemCustom.Text = "ユーザー"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(107, 6)
        '
        'itemEdit
        '
        Me.itemEdit.Name = "itemEdit"
        Me.itemEdit.Size = New System.Drawing.Size(110, 22)
        Me.itemEdit.Text = "編集"
        '
        'btnSortby
        '
        Me.btnSortby.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.btnSortby.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SortStandard, Me.SortConflict})
        Me.btnSortby.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnSortby.Name = "btnSortby"
        Me.btnSortby.Size = New System.Drawing.Size(56, 22)
        Me.btnSortby.Text = "出力順"
        '
        'SortStandard
        '
        Me.SortStandard.Checked = True
        Me.SortStandard.CheckState = System.Windows.Forms.CheckState.Checked
        Me.SortStandard.Name = "SortStandard"
        Me.SortStandard.Size = New System.Drawing.Size(152, 22)
        Me.SortStandard.Text = "標準"
        '
        'SortConflict
        '
        Me.SortConflict.Name = "SortConflict"
        Me.SortConflict.Size = New System.Drawing.Size(152, 22)
        Me.SortConflict.Text = "帳合"
        '
        'prtPreview
        '
        Me.prtPreview.Dock = System.Windows.Forms.DockStyle.Fill
        Me.prtPreview.Location = New System.Drawing.Point(0, 25)
        Me.prtPreview.Name = "prtPreview"
        Me.prtPreview.Size = New System.Drawing.Size(592, 509)
        Me.prtPreview.TabIndex = 1
        '
        'btnOutput
        '
        Me.btnOutput.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.btnOutput.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnOutput.Name = "btnOutput"
        Me.btnOutput.Size = New System.Drawing.Size(61, 22)
        Me.btnOutput.Text = "データ出力"
        '
        'dRSectionPreview
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.ClientSize = New System.Drawing.Size(592, 534)
        Me.Controls.Add(Me.prtPreview)
        Me.Controls.Add(Me.PrintToolStrip)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Yu Gothic UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Name = "dRSectionPreview"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "印刷プレビュー"
        Me.PrintToolStrip.ResumeLayout(False)
        Me.PrintToolStrip.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents prtDialog As PrintDialog
    Friend WithEvents PrintToolStrip As ToolStrip
    Friend WithEvents btnPrintDialog As ToolStripButton
    Friend WithEvents btnPageSetting As ToolStripButton
    Friend WithEvents prtPreview As PrintPreviewControl
    Friend WithEvents btnBack As ToolStripButton
    Friend WithEvents txtPage As ToolStripTextBox
    Friend WithEvents btnNext As ToolStripButton
    Friend WithEvents btnZoom As ToolStripDropDownButton
    Friend WithEvents itmJust As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents itm010 As ToolStripMenuItem
    Friend WithEvents itm025 As ToolStripMenuItem
    Friend WithEvents itm050 As ToolStripMenuItem
    Friend WithEvents itm075 As ToolStripMenuItem
    Friend WithEvents itm100 As ToolStripMenuItem
    Friend WithEvents itm200 As ToolStripMenuItem
    Friend WithEvents itm500 As ToolStripMenuItem
    Friend WithEvents btnFontSize As ToolStripDropDownButton
    Friend WithEvents itemLarge As ToolStripMenuItem
    Friend WithEvents itemMedium As ToolStripMenuItem
    Friend WithEvents itemSmall As ToolStripMenuItem
    Friend WithEvents itemCustom As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As ToolStripSeparator
    Friend WithEvents itemEdit As ToolStripMenuItem
    Friend WithEvents btnSortby As ToolStripDropDownButton
    Friend WithEvents SortStandard As ToolStripMenuItem
    Friend WithEvents SortConflict As ToolStripMenuItem
    Friend WithEvents btnOutput As ToolStripButton
End Class
