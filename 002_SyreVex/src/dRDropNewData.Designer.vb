<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dRDropNewData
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
        Me.labelDataName = New System.Windows.Forms.Label()
        Me.buttonCancel = New System.Windows.Forms.Button()
        Me.labelHint = New System.Windows.Forms.Label()
        Me.buttonOK = New System.Windows.Forms.Button()
        Me.textDataName = New System.Windows.Forms.TextBox()
        Me.labelList = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.gridList = New SyreVex.CS_DATAGRIDVIEW()
        CType(Me.gridList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'labelDataName
        '
        Me.labelDataName.AutoSize = True
        Me.labelDataName.Location = New System.Drawing.Point(9, 62)
        Me.labelDataName.Name = "labelDataName"
        Me.labelDataName.Size = New System.Drawing.Size(42, 13)
        Me.labelDataName.TabIndex = 5
        Me.labelDataName.Text = "データ名"
        '
        'buttonCancel
        '
        Me.buttonCancel.AutoSize = True
        Me.buttonCancel.Location = New System.Drawing.Point(219, 238)
        Me.buttonCancel.Name = "buttonCancel"
        Me.buttonCancel.Size = New System.Drawing.Size(69, 23)
        Me.buttonCancel.TabIndex = 3
        Me.buttonCancel.Text = "キャンセル"
        Me.buttonCancel.UseVisualStyleBackColor = True
        '
        'labelHint
        '
        Me.labelHint.AutoSize = True
        Me.labelHint.Location = New System.Drawing.Point(9, 4)
        Me.labelHint.Name = "labelHint"
        Me.labelHint.Size = New System.Drawing.Size(274, 39)
        Me.labelHint.TabIndex = 4
        Me.labelHint.Text = "新規に作成するデータ名を入力してＯＫをクリックしてください。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "キャンセルをクリッ" & _
    "クすると楽送が通常起動されます。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "データリストにあるデータ名は使用できません。"
        '
        'buttonOK
        '
        Me.buttonOK.AutoSize = True
        Me.buttonOK.Location = New System.Drawing.Point(135, 238)
        Me.buttonOK.Name = "buttonOK"
        Me.buttonOK.Size = New System.Drawing.Size(69, 23)
        Me.buttonOK.TabIndex = 2
        Me.buttonOK.Text = "ＯＫ"
        Me.buttonOK.UseVisualStyleBackColor = True
        '
        'textDataName
        '
        Me.textDataName.Location = New System.Drawing.Point(58, 57)
        Me.textDataName.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.textDataName.Name = "textDataName"
        Me.textDataName.Size = New System.Drawing.Size(225, 22)
        Me.textDataName.TabIndex = 0
        '
        'labelList
        '
        Me.labelList.AutoSize = True
        Me.labelList.Location = New System.Drawing.Point(9, 81)
        Me.labelList.Name = "labelList"
        Me.labelList.Size = New System.Drawing.Size(55, 13)
        Me.labelList.TabIndex = 6
        Me.labelList.Text = "データリスト"
        '
        'gridList
        '
        Me.gridList.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.gridList.Location = New System.Drawing.Point(10, 98)
        Me.gridList.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.gridList.Name = "gridList"
        Me.gridList.RowTemplate.Height = 21
        Me.gridList.Size = New System.Drawing.Size(279, 135)
        Me.gridList.TabIndex = 1
        '
        'dRDropNewData
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(298, 270)
        Me.ControlBox = False
        Me.Controls.Add(Me.gridList)
        Me.Controls.Add(Me.labelList)
        Me.Controls.Add(Me.textDataName)
        Me.Controls.Add(Me.labelDataName)
        Me.Controls.Add(Me.buttonCancel)
        Me.Controls.Add(Me.labelHint)
        Me.Controls.Add(Me.buttonOK)
        Me.Font = New System.Drawing.Font("Yu Gothic UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.KeyPreview = True
        Me.Name = "dRDropNewData"
        Me.Text = "dRDropNewData"
        CType(Me.gridList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents labelDataName As Label
    Friend WithEvents buttonCancel As Button
    Friend WithEvents labelHint As Label
    Friend WithEvents buttonOK As Button
    Friend WithEvents textDataName As TextBox
    Friend WithEvents labelList As Label
    Public WithEvents ToolTip1 As ToolTip
    Friend WithEvents gridList As CS_DATAGRIDVIEW
End Class
