<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dYbAdr
#Region "Windows フォーム デザイナーで生成されたコード "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows フォーム デザイナーで必要です。
		InitializeComponent()
		'MainForm を起動する
		Me.MdiParent = FMMain
		FMMain.Show()
	End Sub
	'Form は dispose をオーバーライドしてコンポーネント一覧をクリーンアップします。
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Windows フォーム デザイナーで必要です。
	Private components As System.ComponentModel.IContainer
	Public WithEvents btnCancel As System.Windows.Forms.Button
	Public WithEvents btnOK As System.Windows.Forms.Button
	Public WithEvents _ListAdr_ColumnHeader_1 As System.Windows.Forms.ColumnHeader
	Public WithEvents _ListAdr_ColumnHeader_2 As System.Windows.Forms.ColumnHeader
	Public WithEvents _ListAdr_ColumnHeader_3 As System.Windows.Forms.ColumnHeader
	Public WithEvents _ListAdr_ColumnHeader_4 As System.Windows.Forms.ColumnHeader
	Public WithEvents ListAdr As System.Windows.Forms.ListView
	'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
	'Windows フォーム デザイナーを使用して変更できます。
	'コード エディターを使って変更しないでください。
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.btnCancel = New System.Windows.Forms.Button
		Me.btnOK = New System.Windows.Forms.Button
		Me.ListAdr = New System.Windows.Forms.ListView
		Me._ListAdr_ColumnHeader_1 = New System.Windows.Forms.ColumnHeader
		Me._ListAdr_ColumnHeader_2 = New System.Windows.Forms.ColumnHeader
		Me._ListAdr_ColumnHeader_3 = New System.Windows.Forms.ColumnHeader
		Me._ListAdr_ColumnHeader_4 = New System.Windows.Forms.ColumnHeader
		Me.SuspendLayout()
		Me.btnCancel.AutoSize = True
		Me.btnCancel.BackColor = System.Drawing.SystemColors.Control
		Me.btnCancel.Cursor = System.Windows.Forms.Cursors.Default
		Me.btnCancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.btnCancel.Location = New System.Drawing.Point(432, 176)
		Me.btnCancel.Name = "btnCancel"
		Me.btnCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.btnCancel.Size = New System.Drawing.Size(81, 25)
		Me.btnCancel.TabIndex = 1
		Me.btnCancel.Text = "ｷｬﾝｾﾙ"
		Me.btnCancel.UseVisualStyleBackColor = False
		Me.btnOK.AutoSize = True
		Me.btnOK.BackColor = System.Drawing.SystemColors.Control
		Me.btnOK.Cursor = System.Windows.Forms.Cursors.Default
		Me.btnOK.ForeColor = System.Drawing.SystemColors.ControlText
		Me.btnOK.Location = New System.Drawing.Point(344, 176)
		Me.btnOK.Name = "btnOK"
		Me.btnOK.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.btnOK.Size = New System.Drawing.Size(81, 25)
		Me.btnOK.TabIndex = 0
		Me.btnOK.Text = "OK"
		Me.btnOK.UseVisualStyleBackColor = False
		Me.ListAdr.BackColor = System.Drawing.SystemColors.Window
		Me.ListAdr.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me._ListAdr_ColumnHeader_1, Me._ListAdr_ColumnHeader_2, Me._ListAdr_ColumnHeader_3, Me._ListAdr_ColumnHeader_4})
		Me.ListAdr.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.ListAdr.ForeColor = System.Drawing.SystemColors.WindowText
		Me.ListAdr.FullRowSelect = True
		Me.ListAdr.Location = New System.Drawing.Point(0, 0)
		Me.ListAdr.Name = "ListAdr"
		Me.ListAdr.Size = New System.Drawing.Size(529, 169)
		Me.ListAdr.TabIndex = 2
		Me.ListAdr.UseCompatibleStateImageBehavior = False
		Me.ListAdr.View = System.Windows.Forms.View.Details
		Me._ListAdr_ColumnHeader_1.Text = "郵便番号"
		Me._ListAdr_ColumnHeader_1.Width = 75
		Me._ListAdr_ColumnHeader_2.Text = "住所"
		Me._ListAdr_ColumnHeader_2.Width = 430
		Me._ListAdr_ColumnHeader_3.Text = "住所1"
		Me._ListAdr_ColumnHeader_3.Width = 0
		Me._ListAdr_ColumnHeader_4.Text = "住所2"
		Me._ListAdr_ColumnHeader_4.Width = 0
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(530, 210)
		Me.ControlBox = False
		Me.Controls.Add(Me.btnCancel)
		Me.Controls.Add(Me.btnOK)
		Me.Controls.Add(Me.ListAdr)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Location = New System.Drawing.Point(184, 250)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "dYbAdr"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.WindowsDefaultBounds
		Me.Text = "住所郵便番号検索"
		Me.ResumeLayout(False)
		Me.PerformLayout()
	End Sub
#End Region 
End Class
