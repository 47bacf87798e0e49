<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRLines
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
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.FncMenu = New System.Windows.Forms.MenuStrip()
        Me.PopMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.SuspendLayout()
        '
        'FncMenu
        '
        Me.FncMenu.Location = New System.Drawing.Point(0, 0)
        Me.FncMenu.Name = "FncMenu"
        Me.FncMenu.Padding = New System.Windows.Forms.Padding(7, 3, 0, 3)
        Me.FncMenu.Size = New System.Drawing.Size(410, 24)
        Me.FncMenu.TabIndex = 36
        '
        'PopMenu
        '
        Me.PopMenu.Name = "PopupMenu"
        Me.PopMenu.Size = New System.Drawing.Size(61, 4)
        '
        'FRLines
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 18.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(410, 191)
        Me.Controls.Add(Me.FncMenu)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MinimizeBox = False
        Me.Name = "FRLines"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Form1"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Public WithEvents ToolTip1 As ToolTip
    Friend WithEvents FncMenu As MenuStrip
    Friend WithEvents PopMenu As ContextMenuStrip
End Class
