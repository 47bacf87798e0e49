<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dRPreparation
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
        Me.labelDsp = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'labelDsp
        '
        Me.labelDsp.Location = New System.Drawing.Point(12, 23)
        Me.labelDsp.Name = "labelDsp"
        Me.labelDsp.Size = New System.Drawing.Size(127, 23)
        Me.labelDsp.TabIndex = 0
        Me.labelDsp.Text = "データ準備中"
        Me.labelDsp.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'dRPreparation
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(151, 73)
        Me.Controls.Add(Me.labelDsp)
        Me.Font = New System.Drawing.Font("Yu Gothic UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dRPreparation"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "楽送"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents labelDsp As System.Windows.Forms.Label
End Class
