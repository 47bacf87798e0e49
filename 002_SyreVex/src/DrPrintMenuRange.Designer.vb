<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DrPrintMenuRange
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
        Me.LabelEnd = New System.Windows.Forms.Label()
        Me.LabelStart = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ButtonOK = New System.Windows.Forms.Button()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.TextStart = New System.Windows.Forms.TextBox()
        Me.TextEnd = New System.Windows.Forms.TextBox()
        Me.LabelHint = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'LabelEnd
        '
        Me.LabelEnd.AutoSize = True
        Me.LabelEnd.ForeColor = System.Drawing.Color.Black
        Me.LabelEnd.Location = New System.Drawing.Point(95, 70)
        Me.LabelEnd.Name = "LabelEnd"
        Me.LabelEnd.Size = New System.Drawing.Size(46, 13)
        Me.LabelEnd.TabIndex = 16
        Me.LabelEnd.Text = "件目まで"
        '
        'LabelStart
        '
        Me.LabelStart.AutoSize = True
        Me.LabelStart.ForeColor = System.Drawing.Color.Black
        Me.LabelStart.Location = New System.Drawing.Point(95, 47)
        Me.LabelStart.Name = "LabelStart"
        Me.LabelStart.Size = New System.Drawing.Size(46, 13)
        Me.LabelStart.TabIndex = 15
        Me.LabelStart.Text = "件目から"
        '
        'ButtonOK
        '
        Me.ButtonOK.AutoSize = True
        Me.ButtonOK.Location = New System.Drawing.Point(108, 90)
        Me.ButtonOK.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Size = New System.Drawing.Size(64, 23)
        Me.ButtonOK.TabIndex = 2
        Me.ButtonOK.Text = "ＯＫ"
        Me.ButtonOK.UseVisualStyleBackColor = True
        '
        'ButtonCancel
        '
        Me.ButtonCancel.AutoSize = True
        Me.ButtonCancel.Location = New System.Drawing.Point(177, 90)
        Me.ButtonCancel.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(64, 23)
        Me.ButtonCancel.TabIndex = 3
        Me.ButtonCancel.Text = "キャンセル"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'TextStart
        '
        Me.TextStart.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.TextStart.Location = New System.Drawing.Point(39, 42)
        Me.TextStart.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextStart.Name = "TextStart"
        Me.TextStart.Size = New System.Drawing.Size(51, 22)
        Me.TextStart.TabIndex = 0
        Me.TextStart.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TextEnd
        '
        Me.TextEnd.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.TextEnd.Location = New System.Drawing.Point(39, 66)
        Me.TextEnd.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextEnd.Name = "TextEnd"
        Me.TextEnd.Size = New System.Drawing.Size(51, 22)
        Me.TextEnd.TabIndex = 1
        Me.TextEnd.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'LabelHint
        '
        Me.LabelHint.AutoSize = True
        Me.LabelHint.ForeColor = System.Drawing.Color.Black
        Me.LabelHint.Location = New System.Drawing.Point(9, 8)
        Me.LabelHint.Name = "LabelHint"
        Me.LabelHint.Size = New System.Drawing.Size(240, 26)
        Me.LabelHint.TabIndex = 21
        Me.LabelHint.Text = "印刷の範囲を指定してください。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "ＯＫをクリックすると指定範囲で印刷が実行されま" &
    "す。"
        '
        'DrPrintMenuRange
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(256, 118)
        Me.ControlBox = False
        Me.Controls.Add(Me.LabelHint)
        Me.Controls.Add(Me.TextEnd)
        Me.Controls.Add(Me.TextStart)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonOK)
        Me.Controls.Add(Me.LabelEnd)
        Me.Controls.Add(Me.LabelStart)
        Me.Font = New System.Drawing.Font("Yu Gothic UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Name = "DrPrintMenuRange"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "DrPrintMenuRange"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LabelEnd As Label
    Friend WithEvents LabelStart As Label
    Public WithEvents ToolTip1 As ToolTip
    Friend WithEvents ButtonOK As Button
    Friend WithEvents ButtonCancel As Button
    Friend WithEvents TextStart As TextBox
    Friend WithEvents TextEnd As TextBox
    Friend WithEvents LabelHint As Label
End Class
