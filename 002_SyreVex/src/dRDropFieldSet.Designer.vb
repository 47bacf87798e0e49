<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dRDropFieldSet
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
        Me.gridList = New System.Windows.Forms.DataGridView()
        Me.buttonCancel = New System.Windows.Forms.Button()
        Me.labelHint = New System.Windows.Forms.Label()
        Me.buttonOK = New System.Windows.Forms.Button()
        Me.checkPostalBar = New System.Windows.Forms.CheckBox()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.checkKeisyo = New System.Windows.Forms.CheckBox()
        Me.labelKeisyo = New System.Windows.Forms.Label()
        Me.textKeisyo = New System.Windows.Forms.TextBox()
        Me.checkMailField = New System.Windows.Forms.CheckBox()
        Me.checkPostalNomal = New System.Windows.Forms.CheckBox()
        Me.buttonFile = New System.Windows.Forms.Button()
        Me.LabelAddressWide = New System.Windows.Forms.Label()
        Me.ComboAddressWide = New System.Windows.Forms.ComboBox()
        CType(Me.gridList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'labelList
        '
        Me.labelList.AutoSize = True
        Me.labelList.Location = New System.Drawing.Point(5, 65)
        Me.labelList.Name = "labelList"
        Me.labelList.Size = New System.Drawing.Size(53, 13)
        Me.labelList.TabIndex = 18
        Me.labelList.Text = "項目リスト"
        '
        'gridList
        '
        Me.gridList.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.gridList.Location = New System.Drawing.Point(8, 82)
        Me.gridList.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.gridList.Name = "gridList"
        Me.gridList.RowTemplate.Height = 21
        Me.gridList.Size = New System.Drawing.Size(297, 210)
        Me.gridList.TabIndex = 0
        '
        'buttonCancel
        '
        Me.buttonCancel.AutoSize = True
        Me.buttonCancel.Location = New System.Drawing.Point(235, 370)
        Me.buttonCancel.Name = "buttonCancel"
        Me.buttonCancel.Size = New System.Drawing.Size(73, 29)
        Me.buttonCancel.TabIndex = 99
        Me.buttonCancel.Text = "キャンセル"
        Me.buttonCancel.UseVisualStyleBackColor = True
        '
        'labelHint
        '
        Me.labelHint.AutoSize = True
        Me.labelHint.Location = New System.Drawing.Point(5, 5)
        Me.labelHint.Name = "labelHint"
        Me.labelHint.Size = New System.Drawing.Size(256, 52)
        Me.labelHint.TabIndex = 17
        Me.labelHint.Text = "ドロップされたファイルの項目に郵便番号などを割り当てて" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "ＯＫをクリックしてください。カスタマコードを計算する場合は" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "チェックを入れてください。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "キャンセルをクリックすると楽送が通常起動されます。"
        '
        'buttonOK
        '
        Me.buttonOK.AutoSize = True
        Me.buttonOK.Location = New System.Drawing.Point(160, 370)
        Me.buttonOK.Name = "buttonOK"
        Me.buttonOK.Size = New System.Drawing.Size(69, 29)
        Me.buttonOK.TabIndex = 98
        Me.buttonOK.Text = "ＯＫ"
        Me.buttonOK.UseVisualStyleBackColor = True
        '
        'checkPostalBar
        '
        Me.checkPostalBar.AutoSize = True
        Me.checkPostalBar.Location = New System.Drawing.Point(17, 345)
        Me.checkPostalBar.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.checkPostalBar.Name = "checkPostalBar"
        Me.checkPostalBar.Size = New System.Drawing.Size(110, 17)
        Me.checkPostalBar.TabIndex = 3
        Me.checkPostalBar.Text = "カスタマーコード計算"
        Me.checkPostalBar.UseVisualStyleBackColor = True
        '
        'checkKeisyo
        '
        Me.checkKeisyo.AutoSize = True
        Me.checkKeisyo.Location = New System.Drawing.Point(17, 301)
        Me.checkKeisyo.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.checkKeisyo.Name = "checkKeisyo"
        Me.checkKeisyo.Size = New System.Drawing.Size(70, 17)
        Me.checkKeisyo.TabIndex = 1
        Me.checkKeisyo.Text = "敬称付加"
        Me.checkKeisyo.UseVisualStyleBackColor = True
        '
        'labelKeisyo
        '
        Me.labelKeisyo.AutoSize = True
        Me.labelKeisyo.Location = New System.Drawing.Point(15, 323)
        Me.labelKeisyo.Name = "labelKeisyo"
        Me.labelKeisyo.Size = New System.Drawing.Size(84, 13)
        Me.labelKeisyo.TabIndex = 21
        Me.labelKeisyo.Text = "個人名付加文字"
        '
        'textKeisyo
        '
        Me.textKeisyo.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.textKeisyo.Location = New System.Drawing.Point(99, 319)
        Me.textKeisyo.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.textKeisyo.Name = "textKeisyo"
        Me.textKeisyo.Size = New System.Drawing.Size(51, 22)
        Me.textKeisyo.TabIndex = 2
        '
        'checkMailField
        '
        Me.checkMailField.AutoSize = True
        Me.checkMailField.Location = New System.Drawing.Point(17, 365)
        Me.checkMailField.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.checkMailField.Name = "checkMailField"
        Me.checkMailField.Size = New System.Drawing.Size(105, 17)
        Me.checkMailField.TabIndex = 4
        Me.checkMailField.Text = "メール便項目追加"
        Me.checkMailField.UseVisualStyleBackColor = True
        '
        'checkPostalNomal
        '
        Me.checkPostalNomal.AutoSize = True
        Me.checkPostalNomal.Location = New System.Drawing.Point(17, 385)
        Me.checkPostalNomal.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.checkPostalNomal.Name = "checkPostalNomal"
        Me.checkPostalNomal.Size = New System.Drawing.Size(103, 17)
        Me.checkPostalNomal.TabIndex = 5
        Me.checkPostalNomal.Text = "郵便番号正規化"
        Me.checkPostalNomal.UseVisualStyleBackColor = True
        '
        'buttonFile
        '
        Me.buttonFile.AutoSize = True
        Me.buttonFile.Location = New System.Drawing.Point(235, 46)
        Me.buttonFile.Name = "buttonFile"
        Me.buttonFile.Size = New System.Drawing.Size(71, 29)
        Me.buttonFile.TabIndex = 24
        Me.buttonFile.Text = "追加ファイル"
        Me.buttonFile.UseVisualStyleBackColor = True
        '
        'LabelAddressWide
        '
        Me.LabelAddressWide.AutoSize = True
        Me.LabelAddressWide.BackColor = System.Drawing.SystemColors.Control
        Me.LabelAddressWide.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelAddressWide.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelAddressWide.Location = New System.Drawing.Point(165, 310)
        Me.LabelAddressWide.Name = "LabelAddressWide"
        Me.LabelAddressWide.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelAddressWide.Size = New System.Drawing.Size(104, 13)
        Me.LabelAddressWide.TabIndex = 62
        Me.LabelAddressWide.Text = "住所の全角半角統一"
        '
        'ComboAddressWide
        '
        Me.ComboAddressWide.BackColor = System.Drawing.Color.White
        Me.ComboAddressWide.Cursor = System.Windows.Forms.Cursors.Default
        Me.ComboAddressWide.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ComboAddressWide.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.ComboAddressWide.Location = New System.Drawing.Point(165, 330)
        Me.ComboAddressWide.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.ComboAddressWide.Name = "ComboAddressWide"
        Me.ComboAddressWide.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ComboAddressWide.Size = New System.Drawing.Size(132, 21)
        Me.ComboAddressWide.TabIndex = 6
        '
        'dRDropFieldSet
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(315, 413)
        Me.ControlBox = False
        Me.Controls.Add(Me.LabelAddressWide)
        Me.Controls.Add(Me.ComboAddressWide)
        Me.Controls.Add(Me.buttonFile)
        Me.Controls.Add(Me.checkPostalNomal)
        Me.Controls.Add(Me.checkMailField)
        Me.Controls.Add(Me.textKeisyo)
        Me.Controls.Add(Me.labelKeisyo)
        Me.Controls.Add(Me.checkKeisyo)
        Me.Controls.Add(Me.checkPostalBar)
        Me.Controls.Add(Me.labelList)
        Me.Controls.Add(Me.gridList)
        Me.Controls.Add(Me.buttonCancel)
        Me.Controls.Add(Me.labelHint)
        Me.Controls.Add(Me.buttonOK)
        Me.Font = New System.Drawing.Font("Yu Gothic UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Name = "dRDropFieldSet"
        Me.Text = "dRDropFieldSet"
        CType(Me.gridList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents labelList As Label
    Friend WithEvents gridList As DataGridView
    Friend WithEvents buttonCancel As Button
    Friend WithEvents labelHint As Label
    Friend WithEvents buttonOK As Button
    Friend WithEvents checkPostalBar As CheckBox
    Public WithEvents ToolTip1 As ToolTip
    Friend WithEvents checkKeisyo As CheckBox
    Friend WithEvents labelKeisyo As Label
    Friend WithEvents textKeisyo As TextBox
    Friend WithEvents checkMailField As CheckBox
    Friend WithEvents checkPostalNomal As CheckBox
    Friend WithEvents buttonFile As Button
    Public WithEvents LabelAddressWide As Label
    Public WithEvents ComboAddressWide As ComboBox
End Class
