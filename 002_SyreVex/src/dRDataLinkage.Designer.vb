<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dRDataLinkage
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
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.gridLinkageList = New System.Windows.Forms.DataGridView()
        Me.buttonOK = New System.Windows.Forms.Button()
        Me.labelSettingNo = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.fncMenu = New System.Windows.Forms.MenuStrip()
        Me.textFormNo = New System.Windows.Forms.TextBox()
        CType(Me.gridLinkageList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'gridLinkageList
        '
        Me.gridLinkageList.AllowUserToAddRows = False
        Me.gridLinkageList.AllowUserToDeleteRows = False
        Me.gridLinkageList.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.DisplayedCells
        Me.gridLinkageList.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.gridLinkageList.Location = New System.Drawing.Point(8, 62)
        Me.gridLinkageList.Margin = New System.Windows.Forms.Padding(3, 5, 3, 5)
        Me.gridLinkageList.MultiSelect = False
        Me.gridLinkageList.Name = "gridLinkageList"
        Me.gridLinkageList.ReadOnly = True
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Yu Gothic UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.gridLinkageList.RowHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.gridLinkageList.RowHeadersWidth = 10
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.Color.Black
        Me.gridLinkageList.RowsDefaultCellStyle = DataGridViewCellStyle4
        Me.gridLinkageList.RowTemplate.Height = 21
        Me.gridLinkageList.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.gridLinkageList.Size = New System.Drawing.Size(269, 232)
        Me.gridLinkageList.TabIndex = 1
        '
        'buttonOK
        '
        Me.buttonOK.AutoSize = True
        Me.buttonOK.BackColor = System.Drawing.SystemColors.Control
        Me.buttonOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.buttonOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.buttonOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.buttonOK.Location = New System.Drawing.Point(203, 33)
        Me.buttonOK.Margin = New System.Windows.Forms.Padding(3, 5, 3, 5)
        Me.buttonOK.Name = "buttonOK"
        Me.buttonOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.buttonOK.Size = New System.Drawing.Size(72, 27)
        Me.buttonOK.TabIndex = 12
        Me.buttonOK.Text = "F5:実行"
        Me.buttonOK.UseVisualStyleBackColor = False
        '
        'labelSettingNo
        '
        Me.labelSettingNo.AutoSize = True
        Me.labelSettingNo.BackColor = System.Drawing.SystemColors.Control
        Me.labelSettingNo.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelSettingNo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelSettingNo.Location = New System.Drawing.Point(9, 36)
        Me.labelSettingNo.Name = "labelSettingNo"
        Me.labelSettingNo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelSettingNo.Size = New System.Drawing.Size(43, 13)
        Me.labelSettingNo.TabIndex = 33
        Me.labelSettingNo.Tag = "0"
        Me.labelSettingNo.Text = "設定No"
        '
        'fncMenu
        '
        Me.fncMenu.Location = New System.Drawing.Point(0, 0)
        Me.fncMenu.Name = "fncMenu"
        Me.fncMenu.ShowItemToolTips = True
        Me.fncMenu.Size = New System.Drawing.Size(285, 24)
        Me.fncMenu.TabIndex = 49
        Me.fncMenu.Text = "　　"
        '
        'textFormNo
        '
        Me.textFormNo.AcceptsReturn = True
        Me.textFormNo.BackColor = System.Drawing.SystemColors.Window
        Me.textFormNo.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.textFormNo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.textFormNo.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.textFormNo.Location = New System.Drawing.Point(74, 34)
        Me.textFormNo.Margin = New System.Windows.Forms.Padding(3, 5, 3, 5)
        Me.textFormNo.MaxLength = 0
        Me.textFormNo.Name = "textFormNo"
        Me.textFormNo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.textFormNo.Size = New System.Drawing.Size(54, 22)
        Me.textFormNo.TabIndex = 0
        Me.textFormNo.Tag = "1"
        Me.textFormNo.Text = "1"
        Me.textFormNo.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'dRDataLinkage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.ClientSize = New System.Drawing.Size(285, 304)
        Me.Controls.Add(Me.textFormNo)
        Me.Controls.Add(Me.gridLinkageList)
        Me.Controls.Add(Me.buttonOK)
        Me.Controls.Add(Me.labelSettingNo)
        Me.Controls.Add(Me.fncMenu)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Yu Gothic UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(3, 5, 3, 5)
        Me.Name = "dRDataLinkage"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "dRDataLinkage"
        CType(Me.gridLinkageList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents gridLinkageList As System.Windows.Forms.DataGridView
    Public WithEvents buttonOK As System.Windows.Forms.Button
    Public WithEvents labelSettingNo As System.Windows.Forms.Label
    Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents fncMenu As MenuStrip
    Public WithEvents textFormNo As TextBox
End Class
