<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class dSPrintOutSideField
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
        Me.listOutSide = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader4 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.labelDataName = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.popMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.comboFieldSelect = New SyreVex.CS_COMBOBOX()
        Me.SuspendLayout()
        '
        'listOutSide
        '
        Me.listOutSide.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.listOutSide.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.listOutSide.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.listOutSide.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3, Me.ColumnHeader4})
        Me.listOutSide.ForeColor = System.Drawing.SystemColors.WindowText
        Me.listOutSide.FullRowSelect = True
        Me.listOutSide.Location = New System.Drawing.Point(3, 37)
        Me.listOutSide.Margin = New System.Windows.Forms.Padding(3, 6, 3, 6)
        Me.listOutSide.Name = "listOutSide"
        Me.listOutSide.Size = New System.Drawing.Size(334, 263)
        Me.listOutSide.TabIndex = 34
        Me.listOutSide.Tag = "1"
        Me.listOutSide.UseCompatibleStateImageBehavior = False
        Me.listOutSide.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Tag = "0"
        Me.ColumnHeader1.Text = "番号"
        Me.ColumnHeader1.Width = 50
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Tag = "1"
        Me.ColumnHeader2.Text = "項目名"
        Me.ColumnHeader2.Width = 250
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
        'labelDataName
        '
        Me.labelDataName.AutoSize = True
        Me.labelDataName.BackColor = System.Drawing.SystemColors.Control
        Me.labelDataName.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelDataName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelDataName.Location = New System.Drawing.Point(0, 13)
        Me.labelDataName.Name = "labelDataName"
        Me.labelDataName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelDataName.Size = New System.Drawing.Size(75, 13)
        Me.labelDataName.TabIndex = 32
        Me.labelDataName.Tag = "0"
        Me.labelDataName.Text = "外部リンク項目"
        Me.labelDataName.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'popMenu
        '
        Me.popMenu.Name = "PopupMenu"
        Me.popMenu.Size = New System.Drawing.Size(61, 4)
        '
        'comboFieldSelect
        '
        Me.comboFieldSelect.CustomBorderColor = System.Drawing.Color.Transparent
        Me.comboFieldSelect.CustomBorderWidth = 1
        Me.comboFieldSelect.FormattingEnabled = True
        Me.comboFieldSelect.Location = New System.Drawing.Point(95, 11)
        Me.comboFieldSelect.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.comboFieldSelect.Name = "comboFieldSelect"
        Me.comboFieldSelect.Size = New System.Drawing.Size(223, 21)
        Me.comboFieldSelect.TabIndex = 35
        '
        'dSPrintOutSideField
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(339, 302)
        Me.Controls.Add(Me.comboFieldSelect)
        Me.Controls.Add(Me.listOutSide)
        Me.Controls.Add(Me.labelDataName)
        Me.Font = New System.Drawing.Font("Yu Gothic UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dSPrintOutSideField"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "dSPrintOutSideField"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents listOutSide As System.Windows.Forms.ListView
    Public WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Public WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Public WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Public WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Public WithEvents labelDataName As System.Windows.Forms.Label
    Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents popMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents comboFieldSelect As SyreVex.CS_COMBOBOX
End Class
