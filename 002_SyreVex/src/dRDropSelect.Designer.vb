<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class dRDropSelect
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.groupSelect = New System.Windows.Forms.GroupBox()
        Me.radioDropAddTo = New System.Windows.Forms.RadioButton()
        Me.radioAddnew = New System.Windows.Forms.RadioButton()
        Me.radioDropSelect = New System.Windows.Forms.RadioButton()
        Me.radioSelect = New System.Windows.Forms.RadioButton()
        Me.radioMaster = New System.Windows.Forms.RadioButton()
        Me.buttonCancel = New System.Windows.Forms.Button()
        Me.buttonOK = New System.Windows.Forms.Button()
        Me.labelHint = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.groupSelect.SuspendLayout()
        Me.SuspendLayout()
        '
        'groupSelect
        '
        Me.groupSelect.AutoSize = True
        Me.groupSelect.Controls.Add(Me.radioDropAddTo)
        Me.groupSelect.Controls.Add(Me.radioAddnew)
        Me.groupSelect.Controls.Add(Me.radioDropSelect)
        Me.groupSelect.Controls.Add(Me.radioSelect)
        Me.groupSelect.Controls.Add(Me.radioMaster)
        Me.groupSelect.Location = New System.Drawing.Point(10, 46)
        Me.groupSelect.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.groupSelect.Name = "groupSelect"
        Me.groupSelect.Padding = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.groupSelect.Size = New System.Drawing.Size(346, 163)
        Me.groupSelect.TabIndex = 0
        Me.groupSelect.TabStop = False
        Me.groupSelect.Text = "処理選択"
        '
        'radioDropAddTo
        '
        Me.radioDropAddTo.AutoSize = True
        Me.radioDropAddTo.Location = New System.Drawing.Point(13, 74)
        Me.radioDropAddTo.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.radioDropAddTo.Name = "radioDropAddTo"
        Me.radioDropAddTo.Size = New System.Drawing.Size(281, 17)
        Me.radioDropAddTo.TabIndex = 2
        Me.radioDropAddTo.TabStop = True
        Me.radioDropAddTo.Text = "ドロップ作成されたデータに追加データとして読み込みします。"
        Me.radioDropAddTo.UseVisualStyleBackColor = True
        '
        'radioAddnew
        '
        Me.radioAddnew.AutoSize = True
        Me.radioAddnew.Location = New System.Drawing.Point(13, 24)
        Me.radioAddnew.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.radioAddnew.Name = "radioAddnew"
        Me.radioAddnew.Size = New System.Drawing.Size(233, 17)
        Me.radioAddnew.TabIndex = 0
        Me.radioAddnew.TabStop = True
        Me.radioAddnew.Text = "新規にデータを作成してマスタに読み込みします。"
        Me.radioAddnew.UseVisualStyleBackColor = True
        '
        'radioDropSelect
        '
        Me.radioDropSelect.AutoSize = True
        Me.radioDropSelect.Location = New System.Drawing.Point(13, 49)
        Me.radioDropSelect.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.radioDropSelect.Name = "radioDropSelect"
        Me.radioDropSelect.Size = New System.Drawing.Size(281, 17)
        Me.radioDropSelect.TabIndex = 1
        Me.radioDropSelect.TabStop = True
        Me.radioDropSelect.Text = "ドロップ作成されたデータの一時データとして読み込みします。"
        Me.radioDropSelect.UseVisualStyleBackColor = True
        '
        'radioSelect
        '
        Me.radioSelect.AutoSize = True
        Me.radioSelect.Location = New System.Drawing.Point(13, 124)
        Me.radioSelect.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.radioSelect.Name = "radioSelect"
        Me.radioSelect.Size = New System.Drawing.Size(224, 17)
        Me.radioSelect.TabIndex = 4
        Me.radioSelect.TabStop = True
        Me.radioSelect.Text = "既存データの一時データとして読み込みします。"
        Me.radioSelect.UseVisualStyleBackColor = True
        '
        'radioMaster
        '
        Me.radioMaster.AutoSize = True
        Me.radioMaster.Location = New System.Drawing.Point(13, 99)
        Me.radioMaster.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.radioMaster.Name = "radioMaster"
        Me.radioMaster.Size = New System.Drawing.Size(209, 17)
        Me.radioMaster.TabIndex = 3
        Me.radioMaster.TabStop = True
        Me.radioMaster.Text = "既存データのマスタに追加読み込みします。"
        Me.radioMaster.UseVisualStyleBackColor = True
        '
        'buttonCancel
        '
        Me.buttonCancel.AutoSize = True
        Me.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.buttonCancel.Location = New System.Drawing.Point(277, 214)
        Me.buttonCancel.Name = "buttonCancel"
        Me.buttonCancel.Size = New System.Drawing.Size(75, 25)
        Me.buttonCancel.TabIndex = 2
        Me.buttonCancel.Text = "キャンセル"
        Me.buttonCancel.UseVisualStyleBackColor = True
        '
        'buttonOK
        '
        Me.buttonOK.AutoSize = True
        Me.buttonOK.Location = New System.Drawing.Point(183, 214)
        Me.buttonOK.Name = "buttonOK"
        Me.buttonOK.Size = New System.Drawing.Size(75, 25)
        Me.buttonOK.TabIndex = 1
        Me.buttonOK.Text = "ＯＫ"
        Me.buttonOK.UseVisualStyleBackColor = True
        '
        'labelHint
        '
        Me.labelHint.AutoSize = True
        Me.labelHint.Location = New System.Drawing.Point(9, 4)
        Me.labelHint.Name = "labelHint"
        Me.labelHint.Size = New System.Drawing.Size(244, 26)
        Me.labelHint.TabIndex = 3
        Me.labelHint.Text = "変換処理の内容を選択してＯＫをクリックしてください。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "キャンセルをクリックすると楽送が通常起動されます。"
        '
        'dRDropSelect
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(368, 253)
        Me.ControlBox = False
        Me.Controls.Add(Me.labelHint)
        Me.Controls.Add(Me.buttonCancel)
        Me.Controls.Add(Me.buttonOK)
        Me.Controls.Add(Me.groupSelect)
        Me.Font = New System.Drawing.Font("Yu Gothic UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Name = "dRDropSelect"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "dRDropSelect"
        Me.groupSelect.ResumeLayout(False)
        Me.groupSelect.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents groupSelect As GroupBox
    Friend WithEvents radioDropSelect As RadioButton
    Friend WithEvents radioSelect As RadioButton
    Friend WithEvents radioMaster As RadioButton
    Friend WithEvents buttonCancel As Button
    Friend WithEvents buttonOK As Button
    Friend WithEvents labelHint As Label
    Public WithEvents ToolTip1 As ToolTip
    Friend WithEvents radioAddnew As RadioButton
    Friend WithEvents radioDropAddTo As RadioButton
End Class
