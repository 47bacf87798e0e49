<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fRUpdate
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
        Me.labelStatus = New System.Windows.Forms.Label()
        Me.groupSyori = New System.Windows.Forms.GroupBox()
        Me.radioRun = New System.Windows.Forms.RadioButton()
        Me.radioMonth = New System.Windows.Forms.RadioButton()
        Me.radioWeek = New System.Windows.Forms.RadioButton()
        Me.radioDay = New System.Windows.Forms.RadioButton()
        Me.buttonRun = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.rtxtNewest = New System.Windows.Forms.RichTextBox()
        Me.groupSyori.SuspendLayout()
        Me.SuspendLayout()
        '
        'labelStatus
        '
        Me.labelStatus.AutoSize = True
        Me.labelStatus.Location = New System.Drawing.Point(12, 7)
        Me.labelStatus.Name = "labelStatus"
        Me.labelStatus.Size = New System.Drawing.Size(146, 13)
        Me.labelStatus.TabIndex = 0
        Me.labelStatus.Text = "使用中のバージョンは1.1.1.1です"
        '
        'groupSyori
        '
        Me.groupSyori.AutoSize = True
        Me.groupSyori.Controls.Add(Me.radioRun)
        Me.groupSyori.Controls.Add(Me.radioMonth)
        Me.groupSyori.Controls.Add(Me.radioWeek)
        Me.groupSyori.Controls.Add(Me.radioDay)
        Me.groupSyori.Location = New System.Drawing.Point(46, 132)
        Me.groupSyori.Margin = New System.Windows.Forms.Padding(0)
        Me.groupSyori.Name = "groupSyori"
        Me.groupSyori.Padding = New System.Windows.Forms.Padding(0)
        Me.groupSyori.Size = New System.Drawing.Size(293, 122)
        Me.groupSyori.TabIndex = 2
        Me.groupSyori.TabStop = False
        Me.groupSyori.Text = "アップデートを行いますか？"
        '
        'radioRun
        '
        Me.radioRun.AutoSize = True
        Me.radioRun.Location = New System.Drawing.Point(59, 18)
        Me.radioRun.Name = "radioRun"
        Me.radioRun.Size = New System.Drawing.Size(43, 17)
        Me.radioRun.TabIndex = 0
        Me.radioRun.TabStop = True
        Me.radioRun.Text = "行う"
        Me.radioRun.UseVisualStyleBackColor = True
        '
        'radioMonth
        '
        Me.radioMonth.AutoSize = True
        Me.radioMonth.Location = New System.Drawing.Point(59, 87)
        Me.radioMonth.Name = "radioMonth"
        Me.radioMonth.Size = New System.Drawing.Size(105, 17)
        Me.radioMonth.TabIndex = 3
        Me.radioMonth.TabStop = True
        Me.radioMonth.Text = "１月間は行わない"
        Me.radioMonth.UseVisualStyleBackColor = True
        '
        'radioWeek
        '
        Me.radioWeek.AutoSize = True
        Me.radioWeek.Location = New System.Drawing.Point(59, 64)
        Me.radioWeek.Name = "radioWeek"
        Me.radioWeek.Size = New System.Drawing.Size(105, 17)
        Me.radioWeek.TabIndex = 2
        Me.radioWeek.TabStop = True
        Me.radioWeek.Text = "１週間は行わない"
        Me.radioWeek.UseVisualStyleBackColor = True
        '
        'radioDay
        '
        Me.radioDay.AutoSize = True
        Me.radioDay.Location = New System.Drawing.Point(59, 41)
        Me.radioDay.Name = "radioDay"
        Me.radioDay.Size = New System.Drawing.Size(94, 17)
        Me.radioDay.TabIndex = 1
        Me.radioDay.TabStop = True
        Me.radioDay.Text = "今日は行わない"
        Me.radioDay.UseVisualStyleBackColor = True
        '
        'buttonRun
        '
        Me.buttonRun.Location = New System.Drawing.Point(126, 264)
        Me.buttonRun.Name = "buttonRun"
        Me.buttonRun.Size = New System.Drawing.Size(96, 32)
        Me.buttonRun.TabIndex = 3
        Me.buttonRun.Text = "実　行"
        Me.buttonRun.UseVisualStyleBackColor = True
        '
        'rtxtNewest
        '
        Me.rtxtNewest.Location = New System.Drawing.Point(15, 27)
        Me.rtxtNewest.Name = "rtxtNewest"
        Me.rtxtNewest.ReadOnly = True
        Me.rtxtNewest.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.Vertical
        Me.rtxtNewest.Size = New System.Drawing.Size(356, 95)
        Me.rtxtNewest.TabIndex = 5
        Me.rtxtNewest.Text = ""
        '
        'fRUpdate
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.ClientSize = New System.Drawing.Size(383, 309)
        Me.Controls.Add(Me.rtxtNewest)
        Me.Controls.Add(Me.buttonRun)
        Me.Controls.Add(Me.groupSyori)
        Me.Controls.Add(Me.labelStatus)
        Me.Font = New System.Drawing.Font("Yu Gothic UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "fRUpdate"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "アップデート確認"
        Me.groupSyori.ResumeLayout(False)
        Me.groupSyori.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents labelStatus As Label
    Friend WithEvents groupSyori As GroupBox
    Friend WithEvents radioRun As RadioButton
    Friend WithEvents radioMonth As RadioButton
    Friend WithEvents radioWeek As RadioButton
    Friend WithEvents radioDay As RadioButton
    Friend WithEvents buttonRun As Button
    Public WithEvents ToolTip1 As ToolTip
    Friend WithEvents rtxtNewest As RichTextBox
End Class
