<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dRListSearch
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
        Me.BtnRun = New System.Windows.Forms.Button()
        Me.BtnCancel = New System.Windows.Forms.Button()
        Me.TxtSearchText = New System.Windows.Forms.TextBox()
        Me.LblSearchText = New SyreVex.CS_LABEL()
        Me.SuspendLayout()
        '
        'BtnRun
        '
        Me.BtnRun.Font = New System.Drawing.Font("メイリオ", 9.0!)
        Me.BtnRun.Location = New System.Drawing.Point(105, 40)
        Me.BtnRun.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.BtnRun.Name = "BtnRun"
        Me.BtnRun.Size = New System.Drawing.Size(70, 23)
        Me.BtnRun.TabIndex = 3
        Me.BtnRun.Text = "OK"
        Me.BtnRun.UseVisualStyleBackColor = True
        '
        'BtnCancel
        '
        Me.BtnCancel.Font = New System.Drawing.Font("メイリオ", 9.0!)
        Me.BtnCancel.Location = New System.Drawing.Point(235, 40)
        Me.BtnCancel.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.BtnCancel.Name = "BtnCancel"
        Me.BtnCancel.Size = New System.Drawing.Size(70, 23)
        Me.BtnCancel.TabIndex = 4
        Me.BtnCancel.Text = "CANCEL"
        Me.BtnCancel.UseVisualStyleBackColor = True
        '
        'TxtSearchText
        '
        Me.TxtSearchText.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.TxtSearchText.Location = New System.Drawing.Point(105, 7)
        Me.TxtSearchText.Name = "TxtSearchText"
        Me.TxtSearchText.Size = New System.Drawing.Size(200, 25)
        Me.TxtSearchText.TabIndex = 2
        '
        'LblSearchText
        '
        Me.LblSearchText.AutoSize = True
        Me.LblSearchText.CustomBorderColor = System.Drawing.Color.Transparent
        Me.LblSearchText.CustomBorderWidth = 1
        Me.LblSearchText.CustomMultiDigit = 0
        Me.LblSearchText.CustomMultiLines = 0
        Me.LblSearchText.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LblSearchText.Location = New System.Drawing.Point(10, 10)
        Me.LblSearchText.Name = "LblSearchText"
        Me.LblSearchText.Size = New System.Drawing.Size(78, 18)
        Me.LblSearchText.TabIndex = 1
        Me.LblSearchText.Text = "Search Text"
        '
        'dRListSearch
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 18.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(334, 67)
        Me.Controls.Add(Me.TxtSearchText)
        Me.Controls.Add(Me.BtnCancel)
        Me.Controls.Add(Me.BtnRun)
        Me.Controls.Add(Me.LblSearchText)
        Me.Font = New System.Drawing.Font("メイリオ", 9.0!)
        Me.Location = New System.Drawing.Point(20, 20)
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dRListSearch"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "Search Dialog"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents LblSearchText As SyreVex.CS_LABEL
    Friend WithEvents BtnRun As Button
    Friend WithEvents BtnCancel As Button
    Friend WithEvents TxtSearchText As TextBox
End Class
