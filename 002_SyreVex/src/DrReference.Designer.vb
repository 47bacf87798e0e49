<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class DrReference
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.LabelSearch = New System.Windows.Forms.Label()
        Me.TextSearch = New System.Windows.Forms.TextBox()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.GrvReference = New System.Windows.Forms.DataGridView()
        CType(Me.GrvReference, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LabelSearch
        '
        Me.LabelSearch.AutoSize = True
        Me.LabelSearch.Location = New System.Drawing.Point(9, 11)
        Me.LabelSearch.Name = "LabelSearch"
        Me.LabelSearch.Size = New System.Drawing.Size(40, 13)
        Me.LabelSearch.TabIndex = 0
        Me.LabelSearch.Text = "検索語"
        '
        'TextSearch
        '
        Me.TextSearch.Location = New System.Drawing.Point(51, 5)
        Me.TextSearch.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextSearch.Name = "TextSearch"
        Me.TextSearch.Size = New System.Drawing.Size(217, 22)
        Me.TextSearch.TabIndex = 1
        '
        'GrvReference
        '
        Me.GrvReference.AllowUserToAddRows = False
        Me.GrvReference.AllowUserToDeleteRows = False
        Me.GrvReference.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.DisplayedCells
        Me.GrvReference.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.GrvReference.Location = New System.Drawing.Point(9, 34)
        Me.GrvReference.Margin = New System.Windows.Forms.Padding(3, 5, 3, 5)
        Me.GrvReference.MultiSelect = False
        Me.GrvReference.Name = "GrvReference"
        Me.GrvReference.ReadOnly = True
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Yu Gothic UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.GrvReference.RowHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.GrvReference.RowHeadersWidth = 10
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.Color.Black
        Me.GrvReference.RowsDefaultCellStyle = DataGridViewCellStyle2
        Me.GrvReference.RowTemplate.Height = 21
        Me.GrvReference.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.GrvReference.Size = New System.Drawing.Size(269, 169)
        Me.GrvReference.TabIndex = 2
        '
        'DrReference
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(286, 208)
        Me.ControlBox = False
        Me.Controls.Add(Me.GrvReference)
        Me.Controls.Add(Me.TextSearch)
        Me.Controls.Add(Me.LabelSearch)
        Me.Font = New System.Drawing.Font("Yu Gothic UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DrReference"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "DrReference"
        Me.TopMost = True
        CType(Me.GrvReference, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents LabelSearch As Label
    Friend WithEvents TextSearch As TextBox
    Public WithEvents ToolTip1 As ToolTip
    Friend WithEvents GrvReference As DataGridView
End Class
