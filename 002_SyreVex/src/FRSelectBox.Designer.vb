Partial Class FRSelectBox
    Inherits System.Windows.Forms.Form

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FRSelectBox))
        Me.comboANDOR = New System.Windows.Forms.ComboBox()
        Me.comboField1 = New System.Windows.Forms.ComboBox()
        Me.textWhere1 = New System.Windows.Forms.TextBox()
        Me.comboWhere1 = New System.Windows.Forms.ComboBox()
        Me.comboWhere2 = New System.Windows.Forms.ComboBox()
        Me.textWhere2 = New System.Windows.Forms.TextBox()
        Me.comboField2 = New System.Windows.Forms.ComboBox()
        Me.comboWhere3 = New System.Windows.Forms.ComboBox()
        Me.textWhere3 = New System.Windows.Forms.TextBox()
        Me.comboField3 = New System.Windows.Forms.ComboBox()
        Me.comboWhere4 = New System.Windows.Forms.ComboBox()
        Me.textWhere4 = New System.Windows.Forms.TextBox()
        Me.comboField4 = New System.Windows.Forms.ComboBox()
        Me.comboWhere5 = New System.Windows.Forms.ComboBox()
        Me.textWhere5 = New System.Windows.Forms.TextBox()
        Me.comboField5 = New System.Windows.Forms.ComboBox()
        Me.comboWhere10 = New System.Windows.Forms.ComboBox()
        Me.textWhere10 = New System.Windows.Forms.TextBox()
        Me.comboField10 = New System.Windows.Forms.ComboBox()
        Me.comboWhere9 = New System.Windows.Forms.ComboBox()
        Me.textWhere9 = New System.Windows.Forms.TextBox()
        Me.comboField9 = New System.Windows.Forms.ComboBox()
        Me.comboWhere8 = New System.Windows.Forms.ComboBox()
        Me.textWhere8 = New System.Windows.Forms.TextBox()
        Me.comboField8 = New System.Windows.Forms.ComboBox()
        Me.comboWhere7 = New System.Windows.Forms.ComboBox()
        Me.textWhere7 = New System.Windows.Forms.TextBox()
        Me.comboField7 = New System.Windows.Forms.ComboBox()
        Me.comboWhere6 = New System.Windows.Forms.ComboBox()
        Me.textWhere6 = New System.Windows.Forms.TextBox()
        Me.comboField6 = New System.Windows.Forms.ComboBox()
        Me.buttonRun = New System.Windows.Forms.Button()
        Me.buttonClear1 = New System.Windows.Forms.Button()
        Me.buttonClear2 = New System.Windows.Forms.Button()
        Me.buttonClear3 = New System.Windows.Forms.Button()
        Me.buttonClear4 = New System.Windows.Forms.Button()
        Me.buttonClear5 = New System.Windows.Forms.Button()
        Me.buttonClear10 = New System.Windows.Forms.Button()
        Me.buttonClear9 = New System.Windows.Forms.Button()
        Me.buttonClear8 = New System.Windows.Forms.Button()
        Me.buttonClear7 = New System.Windows.Forms.Button()
        Me.buttonClear6 = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.labelOrderby = New System.Windows.Forms.Label()
        Me.dgvSelect = New SyreVex.CS_DATAGRIDVIEW()
        CType(Me.dgvSelect, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'comboANDOR
        '
        Me.comboANDOR.FormattingEnabled = True
        Me.comboANDOR.Location = New System.Drawing.Point(15, 15)
        Me.comboANDOR.Name = "comboANDOR"
        Me.comboANDOR.Size = New System.Drawing.Size(160, 21)
        Me.comboANDOR.TabIndex = 0
        '
        'comboField1
        '
        Me.comboField1.FormattingEnabled = True
        Me.comboField1.Location = New System.Drawing.Point(15, 47)
        Me.comboField1.Name = "comboField1"
        Me.comboField1.Size = New System.Drawing.Size(110, 21)
        Me.comboField1.TabIndex = 1
        '
        'textWhere1
        '
        Me.textWhere1.Enabled = False
        Me.textWhere1.Location = New System.Drawing.Point(131, 47)
        Me.textWhere1.Name = "textWhere1"
        Me.textWhere1.Size = New System.Drawing.Size(170, 22)
        Me.textWhere1.TabIndex = 2
        '
        'comboWhere1
        '
        Me.comboWhere1.FormattingEnabled = True
        Me.comboWhere1.Location = New System.Drawing.Point(307, 47)
        Me.comboWhere1.Name = "comboWhere1"
        Me.comboWhere1.Size = New System.Drawing.Size(80, 21)
        Me.comboWhere1.TabIndex = 3
        '
        'comboWhere2
        '
        Me.comboWhere2.FormattingEnabled = True
        Me.comboWhere2.Location = New System.Drawing.Point(307, 72)
        Me.comboWhere2.Name = "comboWhere2"
        Me.comboWhere2.Size = New System.Drawing.Size(80, 21)
        Me.comboWhere2.TabIndex = 6
        '
        'textWhere2
        '
        Me.textWhere2.Enabled = False
        Me.textWhere2.Location = New System.Drawing.Point(131, 71)
        Me.textWhere2.Name = "textWhere2"
        Me.textWhere2.Size = New System.Drawing.Size(170, 22)
        Me.textWhere2.TabIndex = 5
        '
        'comboField2
        '
        Me.comboField2.FormattingEnabled = True
        Me.comboField2.Location = New System.Drawing.Point(15, 72)
        Me.comboField2.Name = "comboField2"
        Me.comboField2.Size = New System.Drawing.Size(110, 21)
        Me.comboField2.TabIndex = 4
        '
        'comboWhere3
        '
        Me.comboWhere3.FormattingEnabled = True
        Me.comboWhere3.Location = New System.Drawing.Point(307, 97)
        Me.comboWhere3.Name = "comboWhere3"
        Me.comboWhere3.Size = New System.Drawing.Size(80, 21)
        Me.comboWhere3.TabIndex = 9
        '
        'textWhere3
        '
        Me.textWhere3.Enabled = False
        Me.textWhere3.Location = New System.Drawing.Point(131, 96)
        Me.textWhere3.Name = "textWhere3"
        Me.textWhere3.Size = New System.Drawing.Size(170, 22)
        Me.textWhere3.TabIndex = 8
        '
        'comboField3
        '
        Me.comboField3.FormattingEnabled = True
        Me.comboField3.Location = New System.Drawing.Point(15, 97)
        Me.comboField3.Name = "comboField3"
        Me.comboField3.Size = New System.Drawing.Size(110, 21)
        Me.comboField3.TabIndex = 7
        '
        'comboWhere4
        '
        Me.comboWhere4.FormattingEnabled = True
        Me.comboWhere4.Location = New System.Drawing.Point(307, 122)
        Me.comboWhere4.Name = "comboWhere4"
        Me.comboWhere4.Size = New System.Drawing.Size(80, 21)
        Me.comboWhere4.TabIndex = 12
        '
        'textWhere4
        '
        Me.textWhere4.Enabled = False
        Me.textWhere4.Location = New System.Drawing.Point(131, 121)
        Me.textWhere4.Name = "textWhere4"
        Me.textWhere4.Size = New System.Drawing.Size(170, 22)
        Me.textWhere4.TabIndex = 11
        '
        'comboField4
        '
        Me.comboField4.FormattingEnabled = True
        Me.comboField4.Location = New System.Drawing.Point(15, 122)
        Me.comboField4.Name = "comboField4"
        Me.comboField4.Size = New System.Drawing.Size(110, 21)
        Me.comboField4.TabIndex = 10
        '
        'comboWhere5
        '
        Me.comboWhere5.FormattingEnabled = True
        Me.comboWhere5.Location = New System.Drawing.Point(307, 147)
        Me.comboWhere5.Name = "comboWhere5"
        Me.comboWhere5.Size = New System.Drawing.Size(80, 21)
        Me.comboWhere5.TabIndex = 15
        '
        'textWhere5
        '
        Me.textWhere5.Enabled = False
        Me.textWhere5.Location = New System.Drawing.Point(131, 146)
        Me.textWhere5.Name = "textWhere5"
        Me.textWhere5.Size = New System.Drawing.Size(170, 22)
        Me.textWhere5.TabIndex = 14
        '
        'comboField5
        '
        Me.comboField5.FormattingEnabled = True
        Me.comboField5.Location = New System.Drawing.Point(15, 147)
        Me.comboField5.Name = "comboField5"
        Me.comboField5.Size = New System.Drawing.Size(110, 21)
        Me.comboField5.TabIndex = 13
        '
        'comboWhere10
        '
        Me.comboWhere10.FormattingEnabled = True
        Me.comboWhere10.Location = New System.Drawing.Point(722, 147)
        Me.comboWhere10.Name = "comboWhere10"
        Me.comboWhere10.Size = New System.Drawing.Size(80, 21)
        Me.comboWhere10.TabIndex = 30
        '
        'textWhere10
        '
        Me.textWhere10.Enabled = False
        Me.textWhere10.Location = New System.Drawing.Point(546, 146)
        Me.textWhere10.Name = "textWhere10"
        Me.textWhere10.Size = New System.Drawing.Size(170, 22)
        Me.textWhere10.TabIndex = 29
        '
        'comboField10
        '
        Me.comboField10.FormattingEnabled = True
        Me.comboField10.Location = New System.Drawing.Point(430, 147)
        Me.comboField10.Name = "comboField10"
        Me.comboField10.Size = New System.Drawing.Size(110, 21)
        Me.comboField10.TabIndex = 28
        '
        'comboWhere9
        '
        Me.comboWhere9.FormattingEnabled = True
        Me.comboWhere9.Location = New System.Drawing.Point(722, 122)
        Me.comboWhere9.Name = "comboWhere9"
        Me.comboWhere9.Size = New System.Drawing.Size(80, 21)
        Me.comboWhere9.TabIndex = 27
        '
        'textWhere9
        '
        Me.textWhere9.Enabled = False
        Me.textWhere9.Location = New System.Drawing.Point(546, 121)
        Me.textWhere9.Name = "textWhere9"
        Me.textWhere9.Size = New System.Drawing.Size(170, 22)
        Me.textWhere9.TabIndex = 26
        '
        'comboField9
        '
        Me.comboField9.FormattingEnabled = True
        Me.comboField9.Location = New System.Drawing.Point(430, 122)
        Me.comboField9.Name = "comboField9"
        Me.comboField9.Size = New System.Drawing.Size(110, 21)
        Me.comboField9.TabIndex = 25
        '
        'comboWhere8
        '
        Me.comboWhere8.FormattingEnabled = True
        Me.comboWhere8.Location = New System.Drawing.Point(722, 97)
        Me.comboWhere8.Name = "comboWhere8"
        Me.comboWhere8.Size = New System.Drawing.Size(80, 21)
        Me.comboWhere8.TabIndex = 24
        '
        'textWhere8
        '
        Me.textWhere8.Enabled = False
        Me.textWhere8.Location = New System.Drawing.Point(546, 96)
        Me.textWhere8.Name = "textWhere8"
        Me.textWhere8.Size = New System.Drawing.Size(170, 22)
        Me.textWhere8.TabIndex = 23
        '
        'comboField8
        '
        Me.comboField8.FormattingEnabled = True
        Me.comboField8.Location = New System.Drawing.Point(430, 97)
        Me.comboField8.Name = "comboField8"
        Me.comboField8.Size = New System.Drawing.Size(110, 21)
        Me.comboField8.TabIndex = 22
        '
        'comboWhere7
        '
        Me.comboWhere7.FormattingEnabled = True
        Me.comboWhere7.Location = New System.Drawing.Point(722, 72)
        Me.comboWhere7.Name = "comboWhere7"
        Me.comboWhere7.Size = New System.Drawing.Size(80, 21)
        Me.comboWhere7.TabIndex = 21
        '
        'textWhere7
        '
        Me.textWhere7.Enabled = False
        Me.textWhere7.Location = New System.Drawing.Point(546, 71)
        Me.textWhere7.Name = "textWhere7"
        Me.textWhere7.Size = New System.Drawing.Size(170, 22)
        Me.textWhere7.TabIndex = 20
        '
        'comboField7
        '
        Me.comboField7.FormattingEnabled = True
        Me.comboField7.Location = New System.Drawing.Point(430, 72)
        Me.comboField7.Name = "comboField7"
        Me.comboField7.Size = New System.Drawing.Size(110, 21)
        Me.comboField7.TabIndex = 19
        '
        'comboWhere6
        '
        Me.comboWhere6.FormattingEnabled = True
        Me.comboWhere6.Location = New System.Drawing.Point(722, 47)
        Me.comboWhere6.Name = "comboWhere6"
        Me.comboWhere6.Size = New System.Drawing.Size(80, 21)
        Me.comboWhere6.TabIndex = 18
        '
        'textWhere6
        '
        Me.textWhere6.Enabled = False
        Me.textWhere6.Location = New System.Drawing.Point(546, 47)
        Me.textWhere6.Name = "textWhere6"
        Me.textWhere6.Size = New System.Drawing.Size(170, 22)
        Me.textWhere6.TabIndex = 17
        '
        'comboField6
        '
        Me.comboField6.FormattingEnabled = True
        Me.comboField6.Location = New System.Drawing.Point(430, 47)
        Me.comboField6.Name = "comboField6"
        Me.comboField6.Size = New System.Drawing.Size(110, 21)
        Me.comboField6.TabIndex = 16
        '
        'buttonRun
        '
        Me.buttonRun.AutoSize = True
        Me.buttonRun.Location = New System.Drawing.Point(194, 13)
        Me.buttonRun.Name = "buttonRun"
        Me.buttonRun.Size = New System.Drawing.Size(75, 25)
        Me.buttonRun.TabIndex = 31
        Me.buttonRun.Text = "実行"
        Me.buttonRun.UseVisualStyleBackColor = True
        '
        'buttonClear1
        '
        Me.buttonClear1.AutoSize = True
        Me.buttonClear1.Image = CType(resources.GetObject("buttonClear1.Image"), System.Drawing.Image)
        Me.buttonClear1.Location = New System.Drawing.Point(393, 45)
        Me.buttonClear1.Name = "buttonClear1"
        Me.buttonClear1.Size = New System.Drawing.Size(22, 22)
        Me.buttonClear1.TabIndex = 33
        Me.buttonClear1.UseVisualStyleBackColor = True
        '
        'buttonClear2
        '
        Me.buttonClear2.AutoSize = True
        Me.buttonClear2.Image = CType(resources.GetObject("buttonClear2.Image"), System.Drawing.Image)
        Me.buttonClear2.Location = New System.Drawing.Point(393, 70)
        Me.buttonClear2.Name = "buttonClear2"
        Me.buttonClear2.Size = New System.Drawing.Size(22, 22)
        Me.buttonClear2.TabIndex = 34
        Me.buttonClear2.UseVisualStyleBackColor = True
        '
        'buttonClear3
        '
        Me.buttonClear3.AutoSize = True
        Me.buttonClear3.Image = CType(resources.GetObject("buttonClear3.Image"), System.Drawing.Image)
        Me.buttonClear3.Location = New System.Drawing.Point(393, 95)
        Me.buttonClear3.Name = "buttonClear3"
        Me.buttonClear3.Size = New System.Drawing.Size(22, 22)
        Me.buttonClear3.TabIndex = 35
        Me.buttonClear3.UseVisualStyleBackColor = True
        '
        'buttonClear4
        '
        Me.buttonClear4.AutoSize = True
        Me.buttonClear4.Image = CType(resources.GetObject("buttonClear4.Image"), System.Drawing.Image)
        Me.buttonClear4.Location = New System.Drawing.Point(393, 120)
        Me.buttonClear4.Name = "buttonClear4"
        Me.buttonClear4.Size = New System.Drawing.Size(22, 22)
        Me.buttonClear4.TabIndex = 36
        Me.buttonClear4.UseVisualStyleBackColor = True
        '
        'buttonClear5
        '
        Me.buttonClear5.AutoSize = True
        Me.buttonClear5.Image = CType(resources.GetObject("buttonClear5.Image"), System.Drawing.Image)
        Me.buttonClear5.Location = New System.Drawing.Point(393, 145)
        Me.buttonClear5.Name = "buttonClear5"
        Me.buttonClear5.Size = New System.Drawing.Size(22, 22)
        Me.buttonClear5.TabIndex = 37
        Me.buttonClear5.UseVisualStyleBackColor = True
        '
        'buttonClear10
        '
        Me.buttonClear10.AutoSize = True
        Me.buttonClear10.Image = CType(resources.GetObject("buttonClear10.Image"), System.Drawing.Image)
        Me.buttonClear10.Location = New System.Drawing.Point(808, 146)
        Me.buttonClear10.Name = "buttonClear10"
        Me.buttonClear10.Size = New System.Drawing.Size(22, 22)
        Me.buttonClear10.TabIndex = 42
        Me.buttonClear10.UseVisualStyleBackColor = True
        '
        'buttonClear9
        '
        Me.buttonClear9.AutoSize = True
        Me.buttonClear9.Image = CType(resources.GetObject("buttonClear9.Image"), System.Drawing.Image)
        Me.buttonClear9.Location = New System.Drawing.Point(808, 121)
        Me.buttonClear9.Name = "buttonClear9"
        Me.buttonClear9.Size = New System.Drawing.Size(22, 22)
        Me.buttonClear9.TabIndex = 41
        Me.buttonClear9.UseVisualStyleBackColor = True
        '
        'buttonClear8
        '
        Me.buttonClear8.AutoSize = True
        Me.buttonClear8.Image = CType(resources.GetObject("buttonClear8.Image"), System.Drawing.Image)
        Me.buttonClear8.Location = New System.Drawing.Point(808, 96)
        Me.buttonClear8.Name = "buttonClear8"
        Me.buttonClear8.Size = New System.Drawing.Size(22, 22)
        Me.buttonClear8.TabIndex = 40
        Me.buttonClear8.UseVisualStyleBackColor = True
        '
        'buttonClear7
        '
        Me.buttonClear7.AutoSize = True
        Me.buttonClear7.Image = CType(resources.GetObject("buttonClear7.Image"), System.Drawing.Image)
        Me.buttonClear7.Location = New System.Drawing.Point(808, 71)
        Me.buttonClear7.Name = "buttonClear7"
        Me.buttonClear7.Size = New System.Drawing.Size(22, 22)
        Me.buttonClear7.TabIndex = 39
        Me.buttonClear7.UseVisualStyleBackColor = True
        '
        'buttonClear6
        '
        Me.buttonClear6.AutoSize = True
        Me.buttonClear6.Image = CType(resources.GetObject("buttonClear6.Image"), System.Drawing.Image)
        Me.buttonClear6.Location = New System.Drawing.Point(808, 46)
        Me.buttonClear6.Name = "buttonClear6"
        Me.buttonClear6.Size = New System.Drawing.Size(22, 22)
        Me.buttonClear6.TabIndex = 38
        Me.buttonClear6.UseVisualStyleBackColor = True
        '
        'labelOrderby
        '
        Me.labelOrderby.AutoSize = True
        Me.labelOrderby.Location = New System.Drawing.Point(301, 18)
        Me.labelOrderby.Name = "labelOrderby"
        Me.labelOrderby.Size = New System.Drawing.Size(0, 13)
        Me.labelOrderby.TabIndex = 43
        '
        'dgvSelect
        '
        Me.dgvSelect.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.dgvSelect.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvSelect.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.dgvSelect.Location = New System.Drawing.Point(10, 178)
        Me.dgvSelect.Name = CDGV
        Me.dgvSelect.RowTemplate.Height = 21
        Me.dgvSelect.Size = New System.Drawing.Size(928, 277)
        Me.dgvSelect.TabIndex = 32
        '
        'FRSelectBox
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.ClientSize = New System.Drawing.Size(946, 460)
        Me.ControlBox = False
        Me.Controls.Add(Me.labelOrderby)
        Me.Controls.Add(Me.buttonClear10)
        Me.Controls.Add(Me.buttonClear9)
        Me.Controls.Add(Me.buttonClear8)
        Me.Controls.Add(Me.buttonClear7)
        Me.Controls.Add(Me.buttonClear6)
        Me.Controls.Add(Me.buttonClear5)
        Me.Controls.Add(Me.buttonClear4)
        Me.Controls.Add(Me.buttonClear3)
        Me.Controls.Add(Me.buttonClear2)
        Me.Controls.Add(Me.buttonClear1)
        Me.Controls.Add(Me.dgvSelect)
        Me.Controls.Add(Me.buttonRun)
        Me.Controls.Add(Me.comboWhere10)
        Me.Controls.Add(Me.textWhere10)
        Me.Controls.Add(Me.comboField10)
        Me.Controls.Add(Me.comboWhere9)
        Me.Controls.Add(Me.textWhere9)
        Me.Controls.Add(Me.comboField9)
        Me.Controls.Add(Me.comboWhere8)
        Me.Controls.Add(Me.textWhere8)
        Me.Controls.Add(Me.comboField8)
        Me.Controls.Add(Me.comboWhere7)
        Me.Controls.Add(Me.textWhere7)
        Me.Controls.Add(Me.comboField7)
        Me.Controls.Add(Me.comboWhere6)
        Me.Controls.Add(Me.textWhere6)
        Me.Controls.Add(Me.comboField6)
        Me.Controls.Add(Me.comboWhere5)
        Me.Controls.Add(Me.textWhere5)
        Me.Controls.Add(Me.comboField5)
        Me.Controls.Add(Me.comboWhere4)
        Me.Controls.Add(Me.textWhere4)
        Me.Controls.Add(Me.comboField4)
        Me.Controls.Add(Me.comboWhere3)
        Me.Controls.Add(Me.textWhere3)
        Me.Controls.Add(Me.comboField3)
        Me.Controls.Add(Me.comboWhere2)
        Me.Controls.Add(Me.textWhere2)
        Me.Controls.Add(Me.comboField2)
        Me.Controls.Add(Me.comboWhere1)
        Me.Controls.Add(Me.textWhere1)
        Me.Controls.Add(Me.comboField1)
        Me.Controls.Add(Me.comboANDOR)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Yu Gothic UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FRSelectBox"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.WindowsDefaultBounds
        Me.Text = "FRSelectBox"
        CType(Me.dgvSelect, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents comboANDOR As System.Windows.Forms.ComboBox
    Friend WithEvents comboField1 As System.Windows.Forms.ComboBox
    Friend WithEvents textWhere1 As System.Windows.Forms.TextBox
    Friend WithEvents comboWhere1 As System.Windows.Forms.ComboBox
    Friend WithEvents comboWhere2 As System.Windows.Forms.ComboBox
    Friend WithEvents textWhere2 As System.Windows.Forms.TextBox
    Friend WithEvents comboField2 As System.Windows.Forms.ComboBox
    Friend WithEvents comboWhere3 As System.Windows.Forms.ComboBox
    Friend WithEvents textWhere3 As System.Windows.Forms.TextBox
    Friend WithEvents comboField3 As System.Windows.Forms.ComboBox
    Friend WithEvents comboWhere4 As System.Windows.Forms.ComboBox
    Friend WithEvents textWhere4 As System.Windows.Forms.TextBox
    Friend WithEvents comboField4 As System.Windows.Forms.ComboBox
    Friend WithEvents comboWhere5 As System.Windows.Forms.ComboBox
    Friend WithEvents textWhere5 As System.Windows.Forms.TextBox
    Friend WithEvents comboField5 As System.Windows.Forms.ComboBox
    Friend WithEvents comboWhere10 As System.Windows.Forms.ComboBox
    Friend WithEvents textWhere10 As System.Windows.Forms.TextBox
    Friend WithEvents comboField10 As System.Windows.Forms.ComboBox
    Friend WithEvents comboWhere9 As System.Windows.Forms.ComboBox
    Friend WithEvents textWhere9 As System.Windows.Forms.TextBox
    Friend WithEvents comboField9 As System.Windows.Forms.ComboBox
    Friend WithEvents comboWhere8 As System.Windows.Forms.ComboBox
End Class
