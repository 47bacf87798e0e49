<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FMMain
#Region "Windows フォーム デザイナーで生成されたコード "

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub
    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub
    Public WithEvents _SbStatusBar_Panel1 As System.Windows.Forms.ToolStripStatusLabel
    Public WithEvents _SbStatusBar_Panel2 As System.Windows.Forms.ToolStripStatusLabel
    Public WithEvents SbStatusBar As System.Windows.Forms.StatusStrip
    'Windows フォーム デザイナーで必要です。
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Private components As System.ComponentModel.IContainer
    '注意: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。 
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FMMain))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SbStatusBar = New System.Windows.Forms.StatusStrip()
        Me._SbStatusBar_Panel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me._SbStatusBar_Panel2 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.FncMenu = New System.Windows.Forms.MenuStrip()
        Me.SbStatusBar.SuspendLayout()
        Me.SuspendLayout()
        '
        'SbStatusBar
        '
        Me.SbStatusBar.BackColor = System.Drawing.SystemColors.ScrollBar
        Me.SbStatusBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me._SbStatusBar_Panel1, Me._SbStatusBar_Panel2})
        Me.SbStatusBar.Location = New System.Drawing.Point(0, 655)
        Me.SbStatusBar.Name = "SbStatusBar"
        Me.SbStatusBar.Size = New System.Drawing.Size(904, 22)
        Me.SbStatusBar.TabIndex = 0
        '
        '_SbStatusBar_Panel1
        '
        Me._SbStatusBar_Panel1.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me._SbStatusBar_Panel1.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me._SbStatusBar_Panel1.Margin = New System.Windows.Forms.Padding(0)
        Me._SbStatusBar_Panel1.Name = "_SbStatusBar_Panel1"
        Me._SbStatusBar_Panel1.Size = New System.Drawing.Size(854, 22)
        Me._SbStatusBar_Panel1.Spring = True
        Me._SbStatusBar_Panel1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        '_SbStatusBar_Panel2
        '
        Me._SbStatusBar_Panel2.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me._SbStatusBar_Panel2.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me._SbStatusBar_Panel2.Margin = New System.Windows.Forms.Padding(0)
        Me._SbStatusBar_Panel2.Name = "_SbStatusBar_Panel2"
        Me._SbStatusBar_Panel2.Size = New System.Drawing.Size(4, 22)
        Me._SbStatusBar_Panel2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'FncMenu
        '
        Me.FncMenu.Font = New System.Drawing.Font("メイリオ", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FncMenu.Location = New System.Drawing.Point(0, 0)
        Me.FncMenu.Name = "FncMenu"
        Me.FncMenu.ShowItemToolTips = True
        Me.FncMenu.Size = New System.Drawing.Size(904, 24)
        Me.FncMenu.TabIndex = 7
        Me.FncMenu.Text = "　　"
        '
        'FMMain
        '
        Me.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.ClientSize = New System.Drawing.Size(904, 677)
        Me.Controls.Add(Me.SbStatusBar)
        Me.Controls.Add(Me.FncMenu)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.IsMdiContainer = True
        Me.Location = New System.Drawing.Point(11, 49)
        Me.MainMenuStrip = Me.FncMenu
        Me.Name = "FMMain"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text = "SyreVex"
        Me.SbStatusBar.ResumeLayout(False)
        Me.SbStatusBar.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents FncMenu As System.Windows.Forms.MenuStrip
#End Region
End Class
