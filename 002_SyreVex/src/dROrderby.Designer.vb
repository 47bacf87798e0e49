<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dROrderby
#Region "Windows フォーム デザイナで必要です。"
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub
    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents buttonDesc As System.Windows.Forms.Button
    Public WithEvents buttonClear As System.Windows.Forms.Button
    Public WithEvents buttonAsc As System.Windows.Forms.Button
    Public WithEvents buttonRun As System.Windows.Forms.Button
    Public WithEvents Column1 As System.Windows.Forms.ColumnHeader
    Public WithEvents Column2 As System.Windows.Forms.ColumnHeader
    Public WithEvents listField As System.Windows.Forms.ListView
    Public WithEvents labelHint As System.Windows.Forms.Label
    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.buttonDesc = New System.Windows.Forms.Button()
        Me.buttonClear = New System.Windows.Forms.Button()
        Me.buttonAsc = New System.Windows.Forms.Button()
        Me.buttonRun = New System.Windows.Forms.Button()
        Me.listField = New System.Windows.Forms.ListView()
        Me.Column1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Column2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.labelHint = New System.Windows.Forms.Label()
        Me.listOrderby = New System.Windows.Forms.ListView()
        Me.Orderby = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.SuspendLayout()
        '
        'buttonDesc
        '
        Me.buttonDesc.AutoSize = True
        Me.buttonDesc.BackColor = System.Drawing.SystemColors.Control
        Me.buttonDesc.Cursor = System.Windows.Forms.Cursors.Default
        Me.buttonDesc.ForeColor = System.Drawing.SystemColors.ControlText
        Me.buttonDesc.Location = New System.Drawing.Point(323, 267)
        Me.buttonDesc.Name = "buttonDesc"
        Me.buttonDesc.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.buttonDesc.Size = New System.Drawing.Size(69, 23)
        Me.buttonDesc.TabIndex = 6
        Me.buttonDesc.TabStop = False
        Me.buttonDesc.Tag = "1"
        Me.buttonDesc.Text = "降順"
        Me.buttonDesc.UseVisualStyleBackColor = False
        '
        'buttonClear
        '
        Me.buttonClear.AutoSize = True
        Me.buttonClear.BackColor = System.Drawing.SystemColors.Control
        Me.buttonClear.Cursor = System.Windows.Forms.Cursors.Default
        Me.buttonClear.ForeColor = System.Drawing.SystemColors.ControlText
        Me.buttonClear.Location = New System.Drawing.Point(85, 267)
        Me.buttonClear.Name = "buttonClear"
        Me.buttonClear.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.buttonClear.Size = New System.Drawing.Size(69, 23)
        Me.buttonClear.TabIndex = 4
        Me.buttonClear.TabStop = False
        Me.buttonClear.Tag = "1"
        Me.buttonClear.Text = "クリア"
        Me.buttonClear.UseVisualStyleBackColor = False
        '
        'buttonAsc
        '
        Me.buttonAsc.AutoSize = True
        Me.buttonAsc.BackColor = System.Drawing.SystemColors.Control
        Me.buttonAsc.Cursor = System.Windows.Forms.Cursors.Default
        Me.buttonAsc.ForeColor = System.Drawing.SystemColors.ControlText
        Me.buttonAsc.Location = New System.Drawing.Point(249, 267)
        Me.buttonAsc.Name = "buttonAsc"
        Me.buttonAsc.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.buttonAsc.Size = New System.Drawing.Size(69, 23)
        Me.buttonAsc.TabIndex = 1
        Me.buttonAsc.TabStop = False
        Me.buttonAsc.Tag = "0"
        Me.buttonAsc.Text = "昇順"
        Me.buttonAsc.UseVisualStyleBackColor = False
        '
        'buttonRun
        '
        Me.buttonRun.AutoSize = True
        Me.buttonRun.BackColor = System.Drawing.SystemColors.Control
        Me.buttonRun.Cursor = System.Windows.Forms.Cursors.Default
        Me.buttonRun.ForeColor = System.Drawing.SystemColors.ControlText
        Me.buttonRun.Location = New System.Drawing.Point(11, 267)
        Me.buttonRun.Name = "buttonRun"
        Me.buttonRun.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.buttonRun.Size = New System.Drawing.Size(69, 23)
        Me.buttonRun.TabIndex = 0
        Me.buttonRun.TabStop = False
        Me.buttonRun.Tag = "0"
        Me.buttonRun.Text = "実行"
        Me.buttonRun.UseVisualStyleBackColor = False
        '
        'listField
        '
        Me.listField.BackColor = System.Drawing.SystemColors.Window
        Me.listField.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.Column1, Me.Column2})
        Me.listField.ForeColor = System.Drawing.SystemColors.WindowText
        Me.listField.FullRowSelect = True
        Me.listField.Location = New System.Drawing.Point(205, 70)
        Me.listField.Name = "listField"
        Me.listField.Size = New System.Drawing.Size(189, 192)
        Me.listField.TabIndex = 7
        Me.listField.UseCompatibleStateImageBehavior = False
        Me.listField.View = System.Windows.Forms.View.Details
        '
        'Column1
        '
        Me.Column1.Text = "番号"
        Me.Column1.Width = 0
        '
        'Column2
        '
        Me.Column2.Text = "項目"
        Me.Column2.Width = 180
        '
        'labelHint
        '
        Me.labelHint.AutoSize = True
        Me.labelHint.BackColor = System.Drawing.SystemColors.Control
        Me.labelHint.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelHint.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelHint.Location = New System.Drawing.Point(9, 8)
        Me.labelHint.Name = "labelHint"
        Me.labelHint.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelHint.Size = New System.Drawing.Size(353, 52)
        Me.labelHint.TabIndex = 9
        Me.labelHint.Text = "並べ替え設定方法" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "　右のリストから項目を選び、昇順・降" &
                            "順をクリックすると式の枠に表示されます。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "　" &
                            "式を完成させて実行をクリックすると並べ替えが実行されます。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "　式をクリア" &
                            "するにはクリアをクリックしてください。"
        '
        'listOrderby
        '
        Me.listOrderby.BackColor = System.Drawing.SystemColors.Window
        Me.listOrderby.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.Orderby})
        Me.listOrderby.ForeColor = System.Drawing.SystemColors.WindowText
        Me.listOrderby.FullRowSelect = True
        Me.listOrderby.Location = New System.Drawing.Point(11, 70)
        Me.listOrderby.Name = "listOrderby"
        Me.listOrderby.Size = New System.Drawing.Size(189, 192)
        Me.listOrderby.TabIndex = 10
        Me.listOrderby.UseCompatibleStateImageBehavior = False
        Me.listOrderby.View = System.Windows.Forms.View.Details
        '
        'Orderby
        '
        Me.Orderby.Text = "並べ替え設定"
        Me.Orderby.Width = 190
        '
        'dROrderby
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(404, 295)
        Me.Controls.Add(Me.listOrderby)
        Me.Controls.Add(Me.buttonDesc)
        Me.Controls.Add(Me.buttonClear)
        Me.Controls.Add(Me.buttonAsc)
        Me.Controls.Add(Me.buttonRun)
        Me.Controls.Add(Me.listField)
        Me.Controls.Add(Me.labelHint)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Yu Gothic UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Location = New System.Drawing.Point(184, 250)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dROrderby"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "並べ替え設定"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents listOrderby As System.Windows.Forms.ListView
    Public WithEvents Orderby As System.Windows.Forms.ColumnHeader
#End Region
End Class
