<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dRPostalAddressSelect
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
        Me.listAddress = New System.Windows.Forms.ListBox()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'labelHint
        '
        Me.labelHint.AutoSize = True
        Me.labelHint.Location = New System.Drawing.Point(12, 10)
        Me.labelHint.Name = "labelHint"
        Me.labelHint.Size = New System.Drawing.Size(254, 39)
        Me.labelHint.TabIndex = 0
        Me.labelHint.Text = "入力された郵便番号に該当する住所が複数存在します。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "リストから選んでEnter 又は ダブルクリックしてください。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Escを押すと住所入力されま" &
    "せん。"
        '
        'listAddress
        '
        Me.listAddress.FormattingEnabled = True
        Me.listAddress.Location = New System.Drawing.Point(15, 62)
        Me.listAddress.Name = "listAddress"
        Me.listAddress.Size = New System.Drawing.Size(274, 121)
        Me.listAddress.TabIndex = 1
        '
        'dRPostalAddressSelect
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(301, 199)
        Me.Controls.Add(Me.listAddress)
        Me.Controls.Add(Me.labelHint)
        Me.Font = New System.Drawing.Font("Yu Gothic UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Name = "dRPostalAddressSelect"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "dRPostalAddressSelect"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents labelHint As Label
    Friend WithEvents listAddress As ListBox
    Public WithEvents ToolTip1 As ToolTip
End Class
