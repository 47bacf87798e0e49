<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dSPreview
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dSPreview))
        Me.prtDocument = New System.Drawing.Printing.PrintDocument()
        Me.PageSetup = New System.Windows.Forms.PageSetupDialog()
        Me.prtDialog = New System.Windows.Forms.PrintDialog()
        Me.PrintToolStrip = New System.Windows.Forms.ToolStrip()
        Me.btnPrintDialog = New System.Windows.Forms.ToolStripButton()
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
        Me.prtPreview = New CS_PRINTPREVIEW()
        Me.btnDotCount = New System.Windows.Forms.ToolStripButton()
        Me.PrintToolStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'prtDialog
        '
        Me.prtDialog.UseEXDialog = True
        '
        'PrintToolStrip
        '
        Me.PrintToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnPrintDialog, Me.btnZoom, Me.btnDotCount})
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
        'prtPreview
        '
        Me.prtPreview.Dock = System.Windows.Forms.DockStyle.Fill
        Me.prtPreview.Location = New System.Drawing.Point(0, 25)
        Me.prtPreview.Name = "prtPreview"
        Me.prtPreview.Size = New System.Drawing.Size(592, 509)
        Me.prtPreview.TabIndex = 1
        '
        'btnDotCount
        '
        Me.btnDotCount.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.btnDotCount.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnDotCount.Name = "btnDotCount"
        Me.btnDotCount.Size = New System.Drawing.Size(87, 22)
        Me.btnDotCount.Text = "ドット数計算(&D)"
        '
        'dSPreview
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.ClientSize = New System.Drawing.Size(592, 534)
        Me.Controls.Add(Me.prtPreview)
        Me.Controls.Add(Me.PrintToolStrip)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Yu Gothic UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Name = "dSPreview"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "印刷プレビュー"
        Me.PrintToolStrip.ResumeLayout(False)
        Me.PrintToolStrip.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents prtDocument As System.Drawing.Printing.PrintDocument
    Friend WithEvents PageSetup As Windows.Forms.PageSetupDialog
    Friend WithEvents prtDialog As Windows.Forms.PrintDialog
    Friend WithEvents PrintToolStrip As Windows.Forms.ToolStrip
    Friend WithEvents btnPrintDialog As Windows.Forms.ToolStripButton
    Friend WithEvents prtPreview As Windows.Forms.PrintPreviewControl
    Friend WithEvents btnZoom As Windows.Forms.ToolStripDropDownButton
    Friend WithEvents itmJust As Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As Windows.Forms.ToolStripSeparator
    Friend WithEvents itm010 As Windows.Forms.ToolStripMenuItem
    Friend WithEvents itm025 As Windows.Forms.ToolStripMenuItem
    Friend WithEvents itm050 As Windows.Forms.ToolStripMenuItem
    Friend WithEvents itm075 As Windows.Forms.ToolStripMenuItem
    Friend WithEvents itm100 As Windows.Forms.ToolStripMenuItem
    Friend WithEvents itm200 As Windows.Forms.ToolStripMenuItem
    Friend WithEvents itm500 As Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnDotCount As Windows.Forms.ToolStripButton
End Class
