<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fSCset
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

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.popMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.picGuideY = New System.Windows.Forms.PictureBox()
        Me.picGuideX = New System.Windows.Forms.PictureBox()
        Me.picBox = New System.Windows.Forms.Panel()
        Me.picCps = New System.Windows.Forms.PictureBox()
        CType(Me.picGuideY, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picGuideX, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.picBox.SuspendLayout()
        CType(Me.picCps, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'popMenu
        '
        Me.popMenu.Name = "PopupMenu"
        Me.popMenu.Size = New System.Drawing.Size(61, 4)
        '
        'picGuideY
        '
        Me.picGuideY.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.picGuideY.BackColor = System.Drawing.SystemColors.ScrollBar
        Me.picGuideY.Location = New System.Drawing.Point(0, 18)
        Me.picGuideY.Name = "picGuideY"
        Me.picGuideY.Size = New System.Drawing.Size(18, 520)
        Me.picGuideY.TabIndex = 32
        Me.picGuideY.TabStop = False
        '
        'picGuideX
        '
        Me.picGuideX.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.picGuideX.BackColor = System.Drawing.SystemColors.ScrollBar
        Me.picGuideX.Location = New System.Drawing.Point(19, 0)
        Me.picGuideX.Name = "picGuideX"
        Me.picGuideX.Size = New System.Drawing.Size(756, 18)
        Me.picGuideX.TabIndex = 31
        Me.picGuideX.TabStop = False
        '
        'picBox
        '
        Me.picBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.picBox.AutoScroll = True
        Me.picBox.BackColor = System.Drawing.SystemColors.Window
        Me.picBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picBox.Controls.Add(Me.picCps)
        Me.picBox.Cursor = System.Windows.Forms.Cursors.Default
        Me.picBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.picBox.Location = New System.Drawing.Point(18, 18)
        Me.picBox.Margin = New System.Windows.Forms.Padding(0)
        Me.picBox.Name = "picBox"
        Me.picBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picBox.Size = New System.Drawing.Size(757, 520)
        Me.picBox.TabIndex = 33
        Me.picBox.TabStop = True
        '
        'picCps
        '
        Me.picCps.BackColor = System.Drawing.Color.Transparent
        Me.picCps.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.picCps.Location = New System.Drawing.Point(0, 0)
        Me.picCps.Name = "picCps"
        Me.picCps.Size = New System.Drawing.Size(206, 208)
        Me.picCps.TabIndex = 36
        Me.picCps.TabStop = False
        '
        'fSCset
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(776, 538)
        Me.Controls.Add(Me.picGuideY)
        Me.Controls.Add(Me.picGuideX)
        Me.Controls.Add(Me.picBox)
        Me.DoubleBuffered = True
        Me.KeyPreview = True
        Me.Name = "fSCset"
        Me.Text = "Form1"
        CType(Me.picGuideY, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picGuideX, System.ComponentModel.ISupportInitialize).EndInit()
        Me.picBox.ResumeLayout(False)
        CType(Me.picCps, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents popMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents picGuideY As System.Windows.Forms.PictureBox
    Friend WithEvents picGuideX As System.Windows.Forms.PictureBox
    Public WithEvents picBox As System.Windows.Forms.Panel
    Friend WithEvents picCps As System.Windows.Forms.PictureBox
End Class
