<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dRDropReadData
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
        Me.labelList = New System.Windows.Forms.Label()
        Me.gridList = New SyreVex.CS_DATAGRIDVIEW()
        Me.buttonCancel = New System.Windows.Forms.Button()
        Me.labelHint = New System.Windows.Forms.Label()
        Me.buttonOK = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        CType(Me.gridList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'labelList
        '
        Me.labelList.AutoSize = True
        Me.labelList.Location = New System.Drawing.Point(5, 54)
        Me.labelList.Name = "labelList"
        Me.labelList.Size = New System.Drawing.Size(55, 13)
        Me.labelList.TabIndex = 13
        Me.labelList.Text = "データリスト"
        '
        'gridList
        '
        Me.gridList.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.gridList.Location = New System.Drawing.Point(8, 71)
        Me.gridList.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.gridList.Name = "gridList"
        Me.gridList.RowTemplate.Height = 21
        Me.gridList.Size = New System.Drawing.Size(279, 128)
        Me.gridList.TabIndex = 10
        '
        'buttonCancel
        '
        Me.buttonCancel.AutoSize = True
        Me.buttonCancel.Location = New System.Drawing.Point(215, 212)
        Me.buttonCancel.Name = "buttonCancel"
        Me.buttonCancel.Size = New System.Drawing.Size(69, 23)
        Me.buttonCancel.TabIndex = 9
        Me.buttonCancel.Text = "キャンセル"
        Me.buttonCancel.UseVisualStyleBackColor = True
        '
        'labelHint
        '
        Me.labelHint.AutoSize = True
        Me.labelHint.Location = New System.Drawing.Point(5, 4)
        Me.labelHint.Name = "labelHint"
        Me.labelHint.Size = New System.Drawing.Size(229, 39)
        Me.labelHint.TabIndex = 11
        Me.labelHint.Text = "ドロップされたファイルを読込するデータを選んで" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "ＯＫをクリックしてください。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "キャンセルをクリックすると楽送が通常起動されます。"
        '
        'buttonOK
        '
        Me.buttonOK.AutoSize = True
        Me.buttonOK.Location = New System.Drawing.Point(121, 212)
        Me.buttonOK.Name = "buttonOK"
        Me.buttonOK.Size = New System.Drawing.Size(69, 23)
        Me.buttonOK.TabIndex = 8
        Me.buttonOK.Text = "ＯＫ"
        Me.buttonOK.UseVisualStyleBackColor = True
        '
        'dRDropReadData
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(296, 244)
        Me.ControlBox = False
        Me.Controls.Add(Me.labelList)
        Me.Controls.Add(Me.gridList)
        Me.Controls.Add(Me.buttonCancel)
        Me.Controls.Add(Me.labelHint)
        Me.Controls.Add(Me.buttonOK)
        Me.Font = New System.Drawing.Font("Yu Gothic UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Name = "dRDropReadData"
        Me.Text = "dRDropReadData"
        CType(Me.gridList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents labelList As Label
    Friend WithEvents gridList As CS_DATAGRIDVIEW
    Friend WithEvents buttonCancel As Button
    Friend WithEvents labelHint As Label
    Friend WithEvents buttonOK As Button
    Public WithEvents ToolTip1 As ToolTip
End Class
