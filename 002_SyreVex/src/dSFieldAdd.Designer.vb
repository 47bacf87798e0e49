<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dSFieldAdd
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
        Me.components = New System.ComponentModel.Container()
        Me.tabSet = New System.Windows.Forms.TabControl()
        Me.tabPage1 = New System.Windows.Forms.TabPage()
        Me.lstDFld1 = New System.Windows.Forms.ListView()
        Me.lstDFld1ColHead0 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.lstDFld1ColHead1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.lstDFld1ColHead2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.lstDFld1ColHead3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.tabPage2 = New System.Windows.Forms.TabPage()
        Me.lstDFld2 = New System.Windows.Forms.ListView()
        Me.lstDFld5ColHead0 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.lstDFld5ColHead1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.lstDFld5ColHead2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.lstDFld5ColHead3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.tabPage3 = New System.Windows.Forms.TabPage()
        Me.lstDFld3 = New System.Windows.Forms.ListView()
        Me.lstDFld2ColHead0 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.lstDFld2ColHead1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.lstDFld2ColHead2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.lstDFld2ColHead3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.tabPage4 = New System.Windows.Forms.TabPage()
        Me.lstDFld4 = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader4 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.tabPage5 = New System.Windows.Forms.TabPage()
        Me.lstDFld5 = New System.Windows.Forms.ListView()
        Me.ColumnHeader5 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader6 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader7 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader8 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.popMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.fncMenu = New System.Windows.Forms.MenuStrip()
        Me.tabSet.SuspendLayout()
        Me.tabPage1.SuspendLayout()
        Me.tabPage2.SuspendLayout()
        Me.tabPage3.SuspendLayout()
        Me.tabPage4.SuspendLayout()
        Me.tabPage5.SuspendLayout()
        Me.SuspendLayout()
        '
        'tabSet
        '
        Me.tabSet.Controls.Add(Me.tabPage1)
        Me.tabSet.Controls.Add(Me.tabPage2)
        Me.tabSet.Controls.Add(Me.tabPage3)
        Me.tabSet.Controls.Add(Me.tabPage4)
        Me.tabSet.Controls.Add(Me.tabPage5)
        Me.tabSet.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabSet.ItemSize = New System.Drawing.Size(42, 18)
        Me.tabSet.Location = New System.Drawing.Point(0, 0)
        Me.tabSet.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.tabSet.Multiline = True
        Me.tabSet.Name = "tabSet"
        Me.tabSet.SelectedIndex = 0
        Me.tabSet.ShowToolTips = True
        Me.tabSet.Size = New System.Drawing.Size(309, 351)
        Me.tabSet.SizeMode = System.Windows.Forms.TabSizeMode.FillToRight
        Me.tabSet.TabIndex = 10
        '
        'tabPage1
        '
        Me.tabPage1.Controls.Add(Me.lstDFld1)
        Me.tabPage1.Location = New System.Drawing.Point(4, 22)
        Me.tabPage1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.tabPage1.Name = "tabPage1"
        Me.tabPage1.Size = New System.Drawing.Size(301, 325)
        Me.tabPage1.TabIndex = 0
        Me.tabPage1.Tag = "1"
        Me.tabPage1.Text = "基本"
        '
        'lstDFld1
        '
        Me.lstDFld1.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lstDFld1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lstDFld1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.lstDFld1ColHead0, Me.lstDFld1ColHead1, Me.lstDFld1ColHead2, Me.lstDFld1ColHead3})
        Me.lstDFld1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstDFld1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstDFld1.FullRowSelect = True
        Me.lstDFld1.Location = New System.Drawing.Point(0, 0)
        Me.lstDFld1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.lstDFld1.Name = "lstDFld1"
        Me.lstDFld1.Size = New System.Drawing.Size(301, 325)
        Me.lstDFld1.TabIndex = 29
        Me.lstDFld1.Tag = "1"
        Me.lstDFld1.UseCompatibleStateImageBehavior = False
        Me.lstDFld1.View = System.Windows.Forms.View.Details
        '
        'lstDFld1ColHead0
        '
        Me.lstDFld1ColHead0.Tag = "0"
        Me.lstDFld1ColHead0.Text = "番号"
        Me.lstDFld1ColHead0.Width = 71
        '
        'lstDFld1ColHead1
        '
        Me.lstDFld1ColHead1.Tag = "1"
        Me.lstDFld1ColHead1.Text = "項目名"
        Me.lstDFld1ColHead1.Width = 271
        '
        'lstDFld1ColHead2
        '
        Me.lstDFld1ColHead2.Tag = "2"
        Me.lstDFld1ColHead2.Text = "桁"
        Me.lstDFld1ColHead2.Width = 0
        '
        'lstDFld1ColHead3
        '
        Me.lstDFld1ColHead3.Tag = "3"
        Me.lstDFld1ColHead3.Text = "形式"
        Me.lstDFld1ColHead3.Width = 0
        '
        'tabPage2
        '
        Me.tabPage2.Controls.Add(Me.lstDFld2)
        Me.tabPage2.Location = New System.Drawing.Point(4, 22)
        Me.tabPage2.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.tabPage2.Name = "tabPage2"
        Me.tabPage2.Size = New System.Drawing.Size(301, 325)
        Me.tabPage2.TabIndex = 1
        Me.tabPage2.Tag = "2"
        Me.tabPage2.Text = "複行"
        '
        'lstDFld2
        '
        Me.lstDFld2.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(230, Byte), Integer))
        Me.lstDFld2.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lstDFld2.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.lstDFld5ColHead0, Me.lstDFld5ColHead1, Me.lstDFld5ColHead2, Me.lstDFld5ColHead3})
        Me.lstDFld2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstDFld2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstDFld2.FullRowSelect = True
        Me.lstDFld2.Location = New System.Drawing.Point(0, 0)
        Me.lstDFld2.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.lstDFld2.Name = "lstDFld2"
        Me.lstDFld2.Size = New System.Drawing.Size(301, 325)
        Me.lstDFld2.TabIndex = 28
        Me.lstDFld2.Tag = "2"
        Me.lstDFld2.UseCompatibleStateImageBehavior = False
        Me.lstDFld2.View = System.Windows.Forms.View.Details
        '
        'lstDFld5ColHead0
        '
        Me.lstDFld5ColHead0.Tag = "0"
        Me.lstDFld5ColHead0.Text = "番号"
        Me.lstDFld5ColHead0.Width = 71
        '
        'lstDFld5ColHead1
        '
        Me.lstDFld5ColHead1.Tag = "1"
        Me.lstDFld5ColHead1.Text = "項目名"
        Me.lstDFld5ColHead1.Width = 271
        '
        'lstDFld5ColHead2
        '
        Me.lstDFld5ColHead2.Tag = "2"
        Me.lstDFld5ColHead2.Text = "桁"
        Me.lstDFld5ColHead2.Width = 0
        '
        'lstDFld5ColHead3
        '
        Me.lstDFld5ColHead3.Tag = "3"
        Me.lstDFld5ColHead3.Text = "形式"
        Me.lstDFld5ColHead3.Width = 0
        '
        'tabPage3
        '
        Me.tabPage3.Controls.Add(Me.lstDFld3)
        Me.tabPage3.Location = New System.Drawing.Point(4, 22)
        Me.tabPage3.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.tabPage3.Name = "tabPage3"
        Me.tabPage3.Size = New System.Drawing.Size(301, 325)
        Me.tabPage3.TabIndex = 2
        Me.tabPage3.Tag = "3"
        Me.tabPage3.Text = "荷主"
        '
        'lstDFld3
        '
        Me.lstDFld3.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        Me.lstDFld3.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lstDFld3.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.lstDFld2ColHead0, Me.lstDFld2ColHead1, Me.lstDFld2ColHead2, Me.lstDFld2ColHead3})
        Me.lstDFld3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstDFld3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstDFld3.FullRowSelect = True
        Me.lstDFld3.Location = New System.Drawing.Point(0, 0)
        Me.lstDFld3.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.lstDFld3.Name = "lstDFld3"
        Me.lstDFld3.Size = New System.Drawing.Size(301, 325)
        Me.lstDFld3.TabIndex = 0
        Me.lstDFld3.Tag = "3"
        Me.lstDFld3.UseCompatibleStateImageBehavior = False
        Me.lstDFld3.View = System.Windows.Forms.View.Details
        '
        'lstDFld2ColHead0
        '
        Me.lstDFld2ColHead0.Tag = "0"
        Me.lstDFld2ColHead0.Text = "番号"
        Me.lstDFld2ColHead0.Width = 71
        '
        'lstDFld2ColHead1
        '
        Me.lstDFld2ColHead1.Tag = "1"
        Me.lstDFld2ColHead1.Text = "項目"
        Me.lstDFld2ColHead1.Width = 271
        '
        'lstDFld2ColHead2
        '
        Me.lstDFld2ColHead2.Tag = "2"
        Me.lstDFld2ColHead2.Text = "桁"
        Me.lstDFld2ColHead2.Width = 0
        '
        'lstDFld2ColHead3
        '
        Me.lstDFld2ColHead3.Tag = "3"
        Me.lstDFld2ColHead3.Text = "形式"
        Me.lstDFld2ColHead3.Width = 0
        '
        'tabPage4
        '
        Me.tabPage4.Controls.Add(Me.lstDFld4)
        Me.tabPage4.Location = New System.Drawing.Point(4, 22)
        Me.tabPage4.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.tabPage4.Name = "tabPage4"
        Me.tabPage4.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.tabPage4.Size = New System.Drawing.Size(301, 325)
        Me.tabPage4.TabIndex = 3
        Me.tabPage4.Text = "印刷メモリ"
        Me.tabPage4.UseVisualStyleBackColor = True
        '
        'lstDFld4
        '
        Me.lstDFld4.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lstDFld4.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lstDFld4.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3, Me.ColumnHeader4})
        Me.lstDFld4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstDFld4.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstDFld4.FullRowSelect = True
        Me.lstDFld4.Location = New System.Drawing.Point(3, 4)
        Me.lstDFld4.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.lstDFld4.Name = "lstDFld4"
        Me.lstDFld4.Size = New System.Drawing.Size(295, 317)
        Me.lstDFld4.TabIndex = 30
        Me.lstDFld4.Tag = "1"
        Me.lstDFld4.UseCompatibleStateImageBehavior = False
        Me.lstDFld4.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Tag = "0"
        Me.ColumnHeader1.Text = "番号"
        Me.ColumnHeader1.Width = 71
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Tag = "1"
        Me.ColumnHeader2.Text = "項目名"
        Me.ColumnHeader2.Width = 271
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Tag = "2"
        Me.ColumnHeader3.Text = "桁"
        Me.ColumnHeader3.Width = 0
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Tag = "3"
        Me.ColumnHeader4.Text = "形式"
        Me.ColumnHeader4.Width = 0
        '
        'tabPage5
        '
        Me.tabPage5.Controls.Add(Me.lstDFld5)
        Me.tabPage5.Location = New System.Drawing.Point(4, 22)
        Me.tabPage5.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.tabPage5.Name = "tabPage5"
        Me.tabPage5.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.tabPage5.Size = New System.Drawing.Size(301, 325)
        Me.tabPage5.TabIndex = 4
        Me.tabPage5.Tag = "5"
        Me.tabPage5.Text = "定数"
        Me.tabPage5.UseVisualStyleBackColor = True
        '
        'lstDFld5
        '
        Me.lstDFld5.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lstDFld5.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lstDFld5.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader5, Me.ColumnHeader6, Me.ColumnHeader7, Me.ColumnHeader8})
        Me.lstDFld5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstDFld5.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstDFld5.FullRowSelect = True
        Me.lstDFld5.Location = New System.Drawing.Point(3, 4)
        Me.lstDFld5.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.lstDFld5.Name = "lstDFld5"
        Me.lstDFld5.Size = New System.Drawing.Size(295, 317)
        Me.lstDFld5.TabIndex = 31
        Me.lstDFld5.Tag = "5"
        Me.lstDFld5.UseCompatibleStateImageBehavior = False
        Me.lstDFld5.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Tag = "0"
        Me.ColumnHeader5.Text = "番号"
        Me.ColumnHeader5.Width = 50
        '
        'ColumnHeader6
        '
        Me.ColumnHeader6.Tag = "1"
        Me.ColumnHeader6.Text = "定数名"
        Me.ColumnHeader6.Width = 140
        '
        'ColumnHeader7
        '
        Me.ColumnHeader7.Tag = "2"
        Me.ColumnHeader7.Text = "桁"
        Me.ColumnHeader7.Width = 0
        '
        'ColumnHeader8
        '
        Me.ColumnHeader8.Tag = "3"
        Me.ColumnHeader8.Text = "形式"
        Me.ColumnHeader8.Width = 140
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
        Me.fncMenu.ShowItemToolTips = True
        Me.fncMenu.Size = New System.Drawing.Size(309, 24)
        Me.fncMenu.TabIndex = 50
        Me.fncMenu.Text = "　　"
        '
        'dSFieldAdd
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(309, 351)
        Me.Controls.Add(Me.fncMenu)
        Me.Controls.Add(Me.tabSet)
        Me.Font = New System.Drawing.Font("Yu Gothic UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dSFieldAdd"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "項目追加"
        Me.tabSet.ResumeLayout(False)
        Me.tabPage1.ResumeLayout(False)
        Me.tabPage2.ResumeLayout(False)
        Me.tabPage3.ResumeLayout(False)
        Me.tabPage4.ResumeLayout(False)
        Me.tabPage5.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents tabSet As System.Windows.Forms.TabControl
    Public WithEvents tabPage1 As System.Windows.Forms.TabPage
    Public WithEvents lstDFld1 As System.Windows.Forms.ListView
    Public WithEvents lstDFld1ColHead0 As System.Windows.Forms.ColumnHeader
    Public WithEvents lstDFld1ColHead1 As System.Windows.Forms.ColumnHeader
    Public WithEvents lstDFld1ColHead2 As System.Windows.Forms.ColumnHeader
    Public WithEvents lstDFld1ColHead3 As System.Windows.Forms.ColumnHeader
    Public WithEvents tabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents tabPage4 As System.Windows.Forms.TabPage
    Public WithEvents lstDFld4 As System.Windows.Forms.ListView
    Public WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Public WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Public WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Public WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Public WithEvents lstDFld2 As System.Windows.Forms.ListView
    Public WithEvents lstDFld5ColHead0 As System.Windows.Forms.ColumnHeader
    Public WithEvents lstDFld5ColHead1 As System.Windows.Forms.ColumnHeader
    Public WithEvents lstDFld5ColHead2 As System.Windows.Forms.ColumnHeader
    Public WithEvents lstDFld5ColHead3 As System.Windows.Forms.ColumnHeader
    Public WithEvents tabPage3 As System.Windows.Forms.TabPage
    Public WithEvents lstDFld3 As System.Windows.Forms.ListView
    Public WithEvents lstDFld2ColHead0 As System.Windows.Forms.ColumnHeader
    Public WithEvents lstDFld2ColHead1 As System.Windows.Forms.ColumnHeader
    Public WithEvents lstDFld2ColHead2 As System.Windows.Forms.ColumnHeader
    Public WithEvents lstDFld2ColHead3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents tabPage5 As System.Windows.Forms.TabPage
    Public WithEvents lstDFld5 As System.Windows.Forms.ListView
    Public WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
    Public WithEvents ColumnHeader6 As System.Windows.Forms.ColumnHeader
    Public WithEvents ColumnHeader7 As System.Windows.Forms.ColumnHeader
    Public WithEvents ColumnHeader8 As System.Windows.Forms.ColumnHeader
    Friend WithEvents popMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents fncMenu As System.Windows.Forms.MenuStrip
End Class
