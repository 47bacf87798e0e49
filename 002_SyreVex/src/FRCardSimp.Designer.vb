<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class FRCardSimp
    Inherits System.Windows.Forms.Form
#Region "Windows フォーム デザイナーで生成されたコード "

    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
        MyBase.New()

        InitializeComponent()
        Me.MdiParent = FMMain
        FMMain.Show()

    End Sub
    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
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
    Public ToolTip1 As System.Windows.Forms.ToolTip
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.prtPreview = New CS_PRINTPREVIEW()
        Me.SuspendLayout()
        '
        'prtPreview
        '
        Me.prtPreview.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.prtPreview.Dock = System.Windows.Forms.DockStyle.Right
        Me.prtPreview.Location = New System.Drawing.Point(50, 0)
        Me.prtPreview.Margin = New System.Windows.Forms.Padding(2)
        Me.prtPreview.Name = "prtPreview"
        Me.prtPreview.Size = New System.Drawing.Size(500, 478)
        Me.prtPreview.TabIndex = 49
        Me.prtPreview.TabStop = False
        '
        'FRCardSimp
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(550, 478)
        Me.ControlBox = False
        Me.Controls.Add(Me.prtPreview)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(3, 69)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FRCardSimp"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.WindowsDefaultBounds
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents prtPreview As PrintPreviewControl
#End Region
End Class
