<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRReserve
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
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents labelData As System.Windows.Forms.Label
    Public WithEvents labelLayout As System.Windows.Forms.Label
    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.labelData = New System.Windows.Forms.Label()
        Me.labelLayout = New System.Windows.Forms.Label()
        Me.gridLayout = New System.Windows.Forms.DataGridView()
        CType(Me.gridLayout, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'labelData
        '
        Me.labelData.BackColor = System.Drawing.SystemColors.Control
        Me.labelData.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelData.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.labelData.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelData.Location = New System.Drawing.Point(289, 12)
        Me.labelData.Name = "labelData"
        Me.labelData.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelData.Size = New System.Drawing.Size(188, 20)
        Me.labelData.TabIndex = 5
        Me.labelData.Text = "予約内容"
        '
        'labelLayout
        '
        Me.labelLayout.BackColor = System.Drawing.SystemColors.Control
        Me.labelLayout.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelLayout.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.labelLayout.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelLayout.Location = New System.Drawing.Point(9, 12)
        Me.labelLayout.Name = "labelLayout"
        Me.labelLayout.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelLayout.Size = New System.Drawing.Size(188, 20)
        Me.labelLayout.TabIndex = 4
        Me.labelLayout.Text = "書式別件数"
        '
        'gridLayout
        '
        Me.gridLayout.ColumnHeadersHeight = 25
        Me.gridLayout.Location = New System.Drawing.Point(15, 33)
        Me.gridLayout.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.gridLayout.Name = "gridLayout"
        Me.gridLayout.RowHeadersWidth = 25
        Me.gridLayout.RowTemplate.Height = 21
        Me.gridLayout.Size = New System.Drawing.Size(266, 450)
        Me.gridLayout.TabIndex = 7
        '
        'FRReserve
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 18.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(632, 496)
        Me.ControlBox = False
        Me.Controls.Add(Me.gridLayout)
        Me.Controls.Add(Me.labelData)
        Me.Controls.Add(Me.labelLayout)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ForeColor = System.Drawing.Color.Black
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(3, 49)
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Name = "FRReserve"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.WindowsDefaultBounds
        Me.Text = "荷札予約発行"
        CType(Me.gridLayout, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents gridLayout As DataGridView
End Class
