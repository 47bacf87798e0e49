<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dRDropExcelSheet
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
        Me.buttonOK = New System.Windows.Forms.Button()
        Me.labelHint = New System.Windows.Forms.Label()
        Me.buttonCancel = New System.Windows.Forms.Button()
        Me.labelSheet = New System.Windows.Forms.Label()
        Me.comboSheet = New System.Windows.Forms.ComboBox()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.labelFile = New System.Windows.Forms.Label()
        Me.labelFileName = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'buttonOK
        '
        Me.buttonOK.AutoSize = True
        Me.buttonOK.Location = New System.Drawing.Point(127, 95)
        Me.buttonOK.Name = "buttonOK"
        Me.buttonOK.Size = New System.Drawing.Size(75, 25)
        Me.buttonOK.TabIndex = 1
        Me.buttonOK.Text = "ＯＫ"
        Me.buttonOK.UseVisualStyleBackColor = True
        '
        'labelHint
        '
        Me.labelHint.AutoSize = True
        Me.labelHint.Location = New System.Drawing.Point(4, 4)
        Me.labelHint.Name = "labelHint"
        Me.labelHint.Size = New System.Drawing.Size(249, 26)
        Me.labelHint.TabIndex = 3
        Me.labelHint.Text = "エクセルの対象シートを選んでＯＫをクリックしてください。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "キャンセルをクリックすると楽送が通常起動され" & _
    "ます。"
        '
        'buttonCancel
        '
        Me.buttonCancel.AutoSize = True
        Me.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.buttonCancel.Location = New System.Drawing.Point(221, 95)
        Me.buttonCancel.Name = "buttonCancel"
        Me.buttonCancel.Size = New System.Drawing.Size(75, 25)
        Me.buttonCancel.TabIndex = 2
        Me.buttonCancel.Text = "キャンセル"
        Me.buttonCancel.UseVisualStyleBackColor = True
        '
        'labelSheet
        '
        Me.labelSheet.AutoSize = True
        Me.labelSheet.Location = New System.Drawing.Point(10, 69)
        Me.labelSheet.Name = "labelSheet"
        Me.labelSheet.Size = New System.Drawing.Size(53, 13)
        Me.labelSheet.TabIndex = 4
        Me.labelSheet.Text = "対象シート"
        '
        'comboSheet
        '
        Me.comboSheet.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.comboSheet.FormattingEnabled = True
        Me.comboSheet.Location = New System.Drawing.Point(69, 66)
        Me.comboSheet.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.comboSheet.Name = "comboSheet"
        Me.comboSheet.Size = New System.Drawing.Size(227, 21)
        Me.comboSheet.TabIndex = 0
        '
        'labelFile
        '
        Me.labelFile.AutoSize = True
        Me.labelFile.Location = New System.Drawing.Point(10, 41)
        Me.labelFile.Name = "labelFile"
        Me.labelFile.Size = New System.Drawing.Size(50, 13)
        Me.labelFile.TabIndex = 5
        Me.labelFile.Text = "ファイル名"
        '
        'labelFileName
        '
        Me.labelFileName.AutoSize = True
        Me.labelFileName.Location = New System.Drawing.Point(66, 41)
        Me.labelFileName.Name = "labelFileName"
        Me.labelFileName.Size = New System.Drawing.Size(39, 13)
        Me.labelFileName.TabIndex = 6
        Me.labelFileName.Text = "Label1"
        '
        'dRDropExcelSheet
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(305, 127)
        Me.ControlBox = False
        Me.Controls.Add(Me.labelFileName)
        Me.Controls.Add(Me.labelFile)
        Me.Controls.Add(Me.comboSheet)
        Me.Controls.Add(Me.labelSheet)
        Me.Controls.Add(Me.buttonCancel)
        Me.Controls.Add(Me.labelHint)
        Me.Controls.Add(Me.buttonOK)
        Me.Font = New System.Drawing.Font("Yu Gothic UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.KeyPreview = True
        Me.Name = "dRDropExcelSheet"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "変換シート設定"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents buttonOK As Button
    Friend WithEvents labelHint As Label
    Friend WithEvents buttonCancel As Button
    Friend WithEvents labelSheet As Label
    Friend WithEvents comboSheet As ComboBox
    Public WithEvents ToolTip1 As ToolTip
    Friend WithEvents labelFile As Label
    Friend WithEvents labelFileName As Label
End Class
