<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dRSortingCode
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
        Me.ComboShip = New System.Windows.Forms.ComboBox()
        Me.labelShip = New System.Windows.Forms.Label()
        Me.ComboSort1 = New System.Windows.Forms.ComboBox()
        Me.labelSortTo = New System.Windows.Forms.Label()
        Me.ComboPost1 = New System.Windows.Forms.ComboBox()
        Me.labelPostTo = New System.Windows.Forms.Label()
        Me.buttonRun = New System.Windows.Forms.Button()
        Me.buttonCancel = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ComboSort2 = New System.Windows.Forms.ComboBox()
        Me.labelSortFr = New System.Windows.Forms.Label()
        Me.ComboPost2 = New System.Windows.Forms.ComboBox()
        Me.labelPostFr = New System.Windows.Forms.Label()
        Me.ComboPost = New System.Windows.Forms.ComboBox()
        Me.LabelPost = New System.Windows.Forms.Label()
        Me.ComboSort = New System.Windows.Forms.ComboBox()
        Me.LabelSort = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'ComboShip
        '
        Me.ComboShip.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboShip.FormattingEnabled = True
        Me.ComboShip.Location = New System.Drawing.Point(90, 10)
        Me.ComboShip.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ComboShip.Name = "ComboShip"
        Me.ComboShip.Size = New System.Drawing.Size(169, 19)
        Me.ComboShip.TabIndex = 1
        '
        'labelShip
        '
        Me.labelShip.AutoSize = True
        Me.labelShip.Location = New System.Drawing.Point(10, 15)
        Me.labelShip.Name = "labelShip"
        Me.labelShip.Size = New System.Drawing.Size(71, 11)
        Me.labelShip.TabIndex = 27
        Me.labelShip.Text = "運送会社選択"
        '
        'ComboSort1
        '
        Me.ComboSort1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboSort1.FormattingEnabled = True
        Me.ComboSort1.Location = New System.Drawing.Point(400, 70)
        Me.ComboSort1.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ComboSort1.Name = "ComboSort1"
        Me.ComboSort1.Size = New System.Drawing.Size(169, 19)
        Me.ComboSort1.TabIndex = 3
        '
        'labelSortTo
        '
        Me.labelSortTo.AutoSize = True
        Me.labelSortTo.Location = New System.Drawing.Point(310, 75)
        Me.labelSortTo.Name = "labelSortTo"
        Me.labelSortTo.Size = New System.Drawing.Size(71, 11)
        Me.labelSortTo.TabIndex = 25
        Me.labelSortTo.Text = "宛先仕分番号"
        '
        'ComboPost1
        '
        Me.ComboPost1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboPost1.FormattingEnabled = True
        Me.ComboPost1.Location = New System.Drawing.Point(90, 70)
        Me.ComboPost1.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ComboPost1.Name = "ComboPost1"
        Me.ComboPost1.Size = New System.Drawing.Size(169, 19)
        Me.ComboPost1.TabIndex = 2
        '
        'labelPostTo
        '
        Me.labelPostTo.AutoSize = True
        Me.labelPostTo.Location = New System.Drawing.Point(10, 75)
        Me.labelPostTo.Name = "labelPostTo"
        Me.labelPostTo.Size = New System.Drawing.Size(71, 11)
        Me.labelPostTo.TabIndex = 23
        Me.labelPostTo.Text = "宛先郵便番号"
        '
        'buttonRun
        '
        Me.buttonRun.AutoSize = True
        Me.buttonRun.Location = New System.Drawing.Point(90, 150)
        Me.buttonRun.Name = "buttonRun"
        Me.buttonRun.Size = New System.Drawing.Size(70, 21)
        Me.buttonRun.TabIndex = 6
        Me.buttonRun.Text = "実行"
        '
        'buttonCancel
        '
        Me.buttonCancel.AutoSize = True
        Me.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.No
        Me.buttonCancel.Location = New System.Drawing.Point(189, 150)
        Me.buttonCancel.Name = "buttonCancel"
        Me.buttonCancel.Size = New System.Drawing.Size(70, 21)
        Me.buttonCancel.TabIndex = 7
        Me.buttonCancel.Text = "キャンセル"
        '
        'ComboSort2
        '
        Me.ComboSort2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboSort2.FormattingEnabled = True
        Me.ComboSort2.Location = New System.Drawing.Point(400, 100)
        Me.ComboSort2.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ComboSort2.Name = "ComboSort2"
        Me.ComboSort2.Size = New System.Drawing.Size(169, 19)
        Me.ComboSort2.TabIndex = 5
        '
        'labelSortFr
        '
        Me.labelSortFr.AutoSize = True
        Me.labelSortFr.Location = New System.Drawing.Point(310, 105)
        Me.labelSortFr.Name = "labelSortFr"
        Me.labelSortFr.Size = New System.Drawing.Size(71, 11)
        Me.labelSortFr.TabIndex = 31
        Me.labelSortFr.Text = "荷主仕分番号"
        '
        'ComboPost2
        '
        Me.ComboPost2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboPost2.FormattingEnabled = True
        Me.ComboPost2.Location = New System.Drawing.Point(90, 100)
        Me.ComboPost2.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ComboPost2.Name = "ComboPost2"
        Me.ComboPost2.Size = New System.Drawing.Size(169, 19)
        Me.ComboPost2.TabIndex = 4
        '
        'labelPostFr
        '
        Me.labelPostFr.AutoSize = True
        Me.labelPostFr.Location = New System.Drawing.Point(10, 105)
        Me.labelPostFr.Name = "labelPostFr"
        Me.labelPostFr.Size = New System.Drawing.Size(71, 11)
        Me.labelPostFr.TabIndex = 30
        Me.labelPostFr.Text = "荷主郵便番号"
        '
        'ComboPost
        '
        Me.ComboPost.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboPost.FormattingEnabled = True
        Me.ComboPost.Location = New System.Drawing.Point(90, 40)
        Me.ComboPost.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ComboPost.Name = "ComboPost"
        Me.ComboPost.Size = New System.Drawing.Size(169, 19)
        Me.ComboPost.TabIndex = 32
        '
        'LabelPost
        '
        Me.LabelPost.AutoSize = True
        Me.LabelPost.Location = New System.Drawing.Point(10, 45)
        Me.LabelPost.Name = "LabelPost"
        Me.LabelPost.Size = New System.Drawing.Size(71, 11)
        Me.LabelPost.TabIndex = 33
        Me.LabelPost.Text = "郵便番号項目"
        '
        'ComboSort
        '
        Me.ComboSort.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboSort.FormattingEnabled = True
        Me.ComboSort.Location = New System.Drawing.Point(400, 40)
        Me.ComboSort.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ComboSort.Name = "ComboSort"
        Me.ComboSort.Size = New System.Drawing.Size(169, 19)
        Me.ComboSort.TabIndex = 34
        '
        'LabelSort
        '
        Me.LabelSort.AutoSize = True
        Me.LabelSort.Location = New System.Drawing.Point(310, 45)
        Me.LabelSort.Name = "LabelSort"
        Me.LabelSort.Size = New System.Drawing.Size(71, 11)
        Me.LabelSort.TabIndex = 35
        Me.LabelSort.Text = "仕分番号項目"
        '
        'dRSortingCode
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 11.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(584, 211)
        Me.Controls.Add(Me.ComboSort)
        Me.Controls.Add(Me.LabelSort)
        Me.Controls.Add(Me.LabelPost)
        Me.Controls.Add(Me.ComboPost)
        Me.Controls.Add(Me.ComboSort2)
        Me.Controls.Add(Me.labelSortFr)
        Me.Controls.Add(Me.ComboPost2)
        Me.Controls.Add(Me.labelPostFr)
        Me.Controls.Add(Me.ComboShip)
        Me.Controls.Add(Me.labelShip)
        Me.Controls.Add(Me.ComboSort1)
        Me.Controls.Add(Me.labelSortTo)
        Me.Controls.Add(Me.ComboPost1)
        Me.Controls.Add(Me.labelPostTo)
        Me.Controls.Add(Me.buttonRun)
        Me.Controls.Add(Me.buttonCancel)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dRSortingCode"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "dRSortingCode"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ComboShip As ComboBox
    Friend WithEvents labelShip As Label
    Friend WithEvents ComboSort1 As ComboBox
    Friend WithEvents labelSortTo As Label
    Friend WithEvents ComboPost1 As ComboBox
    Friend WithEvents labelPostTo As Label
    Friend WithEvents buttonRun As Button
    Friend WithEvents buttonCancel As Button
    Public WithEvents ToolTip1 As ToolTip
    Friend WithEvents ComboSort2 As ComboBox
    Friend WithEvents labelSortFr As Label
    Friend WithEvents ComboPost2 As ComboBox
    Friend WithEvents labelPostFr As Label
    Friend WithEvents ComboPost As ComboBox
    Friend WithEvents LabelPost As Label
    Friend WithEvents ComboSort As ComboBox
    Friend WithEvents LabelSort As Label
End Class
