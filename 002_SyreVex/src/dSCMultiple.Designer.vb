<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dSCMultiple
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
        Me.popMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.fncMenu = New System.Windows.Forms.MenuStrip()
        Me.メニューバーToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.fncMenu.SuspendLayout()
        Me.SuspendLayout()
        '
        'popMenu
        '
        Me.popMenu.Name = "PopupMenu"
        Me.popMenu.Size = New System.Drawing.Size(61, 4)
        '
        'fncMenu
        '
        Me.fncMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.メニューバーToolStripMenuItem})
        Me.fncMenu.Location = New System.Drawing.Point(0, 0)
        Me.fncMenu.Name = "fncMenu"
        Me.fncMenu.Padding = New System.Windows.Forms.Padding(7, 3, 0, 3)
        Me.fncMenu.Size = New System.Drawing.Size(252, 25)
        Me.fncMenu.TabIndex = 37
        '
        'メニューバーToolStripMenuItem
        '
        Me.メニューバーToolStripMenuItem.Name = "メニューバーToolStripMenuItem"
        Me.メニューバーToolStripMenuItem.Size = New System.Drawing.Size(70, 19)
        Me.メニューバーToolStripMenuItem.Text = "メニューバー"
        '
        'dSCMultiple
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 11.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(252, 100)
        Me.Controls.Add(Me.fncMenu)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dSCMultiple"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "複数行"
        Me.fncMenu.ResumeLayout(False)
        Me.fncMenu.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents popMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents fncMenu As System.Windows.Forms.MenuStrip
    Friend WithEvents メニューバーToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class
