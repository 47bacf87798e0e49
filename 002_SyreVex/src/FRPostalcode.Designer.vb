<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRPostalcode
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
        Me.labelHint = New System.Windows.Forms.Label()
        Me.progressBarDownLoad = New System.Windows.Forms.ProgressBar()
        Me.buttonRun = New System.Windows.Forms.Button()
        Me.buttonCancel = New System.Windows.Forms.Button()
        Me.buttonClose = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'labelHint
        '
        Me.labelHint.Location = New System.Drawing.Point(13, 9)
        Me.labelHint.Name = "labelHint"
        Me.labelHint.Size = New System.Drawing.Size(347, 77)
        Me.labelHint.TabIndex = 0
        Me.labelHint.Text = "Label1"
        Me.labelHint.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'progressBarDownLoad
        '
        Me.progressBarDownLoad.Location = New System.Drawing.Point(20, 89)
        Me.progressBarDownLoad.Name = "progressBarDownLoad"
        Me.progressBarDownLoad.Size = New System.Drawing.Size(330, 22)
        Me.progressBarDownLoad.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.progressBarDownLoad.TabIndex = 1
        Me.progressBarDownLoad.Visible = False
        '
        'buttonRun
        '
        Me.buttonRun.AutoSize = True
        Me.buttonRun.Location = New System.Drawing.Point(15, 128)
        Me.buttonRun.Name = "buttonRun"
        Me.buttonRun.Size = New System.Drawing.Size(76, 33)
        Me.buttonRun.TabIndex = 2
        Me.buttonRun.Text = "実行"
        Me.buttonRun.UseVisualStyleBackColor = True
        '
        'buttonCancel
        '
        Me.buttonCancel.AutoSize = True
        Me.buttonCancel.Location = New System.Drawing.Point(143, 128)
        Me.buttonCancel.Name = "buttonCancel"
        Me.buttonCancel.Size = New System.Drawing.Size(78, 33)
        Me.buttonCancel.TabIndex = 3
        Me.buttonCancel.Text = "キャンセル"
        Me.buttonCancel.UseVisualStyleBackColor = True
        '
        'buttonClose
        '
        Me.buttonClose.AutoSize = True
        Me.buttonClose.Location = New System.Drawing.Point(265, 128)
        Me.buttonClose.Name = "buttonClose"
        Me.buttonClose.Size = New System.Drawing.Size(76, 33)
        Me.buttonClose.TabIndex = 4
        Me.buttonClose.Text = "閉じる"
        Me.buttonClose.UseVisualStyleBackColor = True
        '
        'FRPostalcode
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 17.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(371, 182)
        Me.Controls.Add(Me.buttonClose)
        Me.Controls.Add(Me.buttonCancel)
        Me.Controls.Add(Me.buttonRun)
        Me.Controls.Add(Me.progressBarDownLoad)
        Me.Controls.Add(Me.labelHint)
        Me.Font = New System.Drawing.Font("メイリオ", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FRPostalcode"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "FRPostalcode"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents labelHint As System.Windows.Forms.Label
    Friend WithEvents progressBarDownLoad As System.Windows.Forms.ProgressBar
    Friend WithEvents buttonRun As System.Windows.Forms.Button
    Friend WithEvents buttonCancel As System.Windows.Forms.Button
    Friend WithEvents buttonClose As System.Windows.Forms.Button
    Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
End Class
