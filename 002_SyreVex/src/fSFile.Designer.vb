<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fSFile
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
        Me.listData = New System.Windows.Forms.ListBox()
        Me.fncMenu = New System.Windows.Forms.MenuStrip()
        Me.SuspendLayout()
        '
        'listData
        '
        Me.listData.Dock = System.Windows.Forms.DockStyle.Fill
        Me.listData.IntegralHeight = False
        Me.listData.Name = "listData"
        Me.listData.Sorted = True
        Me.listData.TabIndex = 0
        '
        'fncMenu
        '
        Me.fncMenu.Font = New System.Drawing.Font("メイリオ", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.fncMenu.Location = New System.Drawing.Point(0, 0)
        Me.fncMenu.Name = "fncMenu"
        Me.fncMenu.ShowItemToolTips = True
        Me.fncMenu.Size = New System.Drawing.Size(520, 24)
        Me.fncMenu.TabIndex = 1
        '
        'fSFile
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(520, 360)
        Me.Controls.Add(Me.listData)
        Me.Controls.Add(Me.fncMenu)
        Me.Font = New System.Drawing.Font("Yu Gothic UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.KeyPreview = True
        Me.MainMenuStrip = Me.fncMenu
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "fSFile"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "ファイル管理"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents listData As System.Windows.Forms.ListBox
    Friend WithEvents fncMenu As System.Windows.Forms.MenuStrip
End Class
