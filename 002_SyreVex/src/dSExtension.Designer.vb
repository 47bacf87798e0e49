<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dSExtension
    Inherits System.Windows.Forms.Form

#Region "Windows フォーム デザイナーで生成されたコード "

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' フォームのインスタンスをクリーンアップするために
    ''' Dispose をオーバーライドします
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If Not components Is Nothing Then
                    components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    ' メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    ' Windows フォーム デザイナーで変更できます。  
    ' コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.textWidth = New System.Windows.Forms.TextBox()
        Me.textPich = New System.Windows.Forms.TextBox()
        Me.groupAngle = New System.Windows.Forms.GroupBox()
        Me.radioAngle270 = New System.Windows.Forms.RadioButton()
        Me.radioAngle180 = New System.Windows.Forms.RadioButton()
        Me.radioAngle90 = New System.Windows.Forms.RadioButton()
        Me.radioAngle0 = New System.Windows.Forms.RadioButton()
        Me.textScaling = New System.Windows.Forms.TextBox()
        Me.buttonCancel = New System.Windows.Forms.Button()
        Me.buttonOK = New System.Windows.Forms.Button()
        Me.labelWidth = New System.Windows.Forms.Label()
        Me.labelPich = New System.Windows.Forms.Label()
        Me.labelScaling = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.groupAutoSet = New System.Windows.Forms.GroupBox()
        Me.radioAutoSet2 = New System.Windows.Forms.RadioButton()
        Me.radioAutoSet1 = New System.Windows.Forms.RadioButton()
        Me.radioAutoSet0 = New System.Windows.Forms.RadioButton()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.textLines = New System.Windows.Forms.TextBox()
        Me.labelLines = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.textBegin = New System.Windows.Forms.TextBox()
        Me.labelBegin = New System.Windows.Forms.Label()
        Me.groupAlign = New System.Windows.Forms.GroupBox()
        Me.radioRight = New System.Windows.Forms.RadioButton()
        Me.radioCenter = New System.Windows.Forms.RadioButton()
        Me.radioLeft = New System.Windows.Forms.RadioButton()
        Me.radioJust = New System.Windows.Forms.RadioButton()
        Me.groupDirection = New System.Windows.Forms.GroupBox()
        Me.radioVertical = New System.Windows.Forms.RadioButton()
        Me.radioHorizontal = New System.Windows.Forms.RadioButton()
        Me.checkTransparent = New System.Windows.Forms.CheckBox()
        Me.groupAngle.SuspendLayout()
        Me.groupAutoSet.SuspendLayout()
        Me.groupAlign.SuspendLayout()
        Me.groupDirection.SuspendLayout()
        Me.SuspendLayout()
        '
        'textWidth
        '
        Me.textWidth.AcceptsReturn = True
        Me.textWidth.BackColor = System.Drawing.SystemColors.Window
        Me.textWidth.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.textWidth.Enabled = False
        Me.textWidth.ForeColor = System.Drawing.SystemColors.WindowText
        Me.textWidth.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.textWidth.Location = New System.Drawing.Point(167, 140)
        Me.textWidth.MaxLength = 10
        Me.textWidth.Name = "textWidth"
        Me.textWidth.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.textWidth.Size = New System.Drawing.Size(45, 22)
        Me.textWidth.TabIndex = 4
        Me.textWidth.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'textPich
        '
        Me.textPich.AcceptsReturn = True
        Me.textPich.BackColor = System.Drawing.SystemColors.Window
        Me.textPich.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.textPich.ForeColor = System.Drawing.SystemColors.WindowText
        Me.textPich.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.textPich.Location = New System.Drawing.Point(65, 44)
        Me.textPich.MaxLength = 5
        Me.textPich.Name = "textPich"
        Me.textPich.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.textPich.Size = New System.Drawing.Size(45, 22)
        Me.textPich.TabIndex = 1
        Me.textPich.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'groupAngle
        '
        Me.groupAngle.AutoSize = True
        Me.groupAngle.BackColor = System.Drawing.SystemColors.Control
        Me.groupAngle.Controls.Add(Me.radioAngle270)
        Me.groupAngle.Controls.Add(Me.radioAngle180)
        Me.groupAngle.Controls.Add(Me.radioAngle90)
        Me.groupAngle.Controls.Add(Me.radioAngle0)
        Me.groupAngle.ForeColor = System.Drawing.SystemColors.ControlText
        Me.groupAngle.Location = New System.Drawing.Point(9, 242)
        Me.groupAngle.Margin = New System.Windows.Forms.Padding(0)
        Me.groupAngle.Name = "groupAngle"
        Me.groupAngle.Padding = New System.Windows.Forms.Padding(0)
        Me.groupAngle.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.groupAngle.Size = New System.Drawing.Size(165, 71)
        Me.groupAngle.TabIndex = 7
        Me.groupAngle.TabStop = False
        Me.groupAngle.Text = "回転"
        '
        'radioAngle270
        '
        Me.radioAngle270.AutoSize = True
        Me.radioAngle270.BackColor = System.Drawing.SystemColors.Control
        Me.radioAngle270.Cursor = System.Windows.Forms.Cursors.Default
        Me.radioAngle270.ForeColor = System.Drawing.SystemColors.ControlText
        Me.radioAngle270.Location = New System.Drawing.Point(99, 39)
        Me.radioAngle270.Margin = New System.Windows.Forms.Padding(0)
        Me.radioAngle270.Name = "radioAngle270"
        Me.radioAngle270.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.radioAngle270.Size = New System.Drawing.Size(54, 17)
        Me.radioAngle270.TabIndex = 4
        Me.radioAngle270.Tag = "3"
        Me.radioAngle270.Text = "270度"
        Me.radioAngle270.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.radioAngle270.UseVisualStyleBackColor = False
        '
        'radioAngle180
        '
        Me.radioAngle180.AutoSize = True
        Me.radioAngle180.BackColor = System.Drawing.SystemColors.Control
        Me.radioAngle180.Cursor = System.Windows.Forms.Cursors.Default
        Me.radioAngle180.ForeColor = System.Drawing.SystemColors.ControlText
        Me.radioAngle180.Location = New System.Drawing.Point(99, 19)
        Me.radioAngle180.Margin = New System.Windows.Forms.Padding(0)
        Me.radioAngle180.Name = "radioAngle180"
        Me.radioAngle180.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.radioAngle180.Size = New System.Drawing.Size(54, 17)
        Me.radioAngle180.TabIndex = 3
        Me.radioAngle180.Tag = "2"
        Me.radioAngle180.Text = "180度"
        Me.radioAngle180.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.radioAngle180.UseVisualStyleBackColor = False
        '
        'radioAngle90
        '
        Me.radioAngle90.AutoSize = True
        Me.radioAngle90.BackColor = System.Drawing.SystemColors.Control
        Me.radioAngle90.Cursor = System.Windows.Forms.Cursors.Default
        Me.radioAngle90.ForeColor = System.Drawing.SystemColors.ControlText
        Me.radioAngle90.Location = New System.Drawing.Point(12, 39)
        Me.radioAngle90.Margin = New System.Windows.Forms.Padding(0)
        Me.radioAngle90.Name = "radioAngle90"
        Me.radioAngle90.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.radioAngle90.Size = New System.Drawing.Size(48, 17)
        Me.radioAngle90.TabIndex = 2
        Me.radioAngle90.Tag = "1"
        Me.radioAngle90.Text = "90度"
        Me.radioAngle90.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.radioAngle90.UseVisualStyleBackColor = False
        '
        'radioAngle0
        '
        Me.radioAngle0.AutoSize = True
        Me.radioAngle0.BackColor = System.Drawing.SystemColors.Control
        Me.radioAngle0.Checked = True
        Me.radioAngle0.Cursor = System.Windows.Forms.Cursors.Default
        Me.radioAngle0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.radioAngle0.Location = New System.Drawing.Point(12, 19)
        Me.radioAngle0.Margin = New System.Windows.Forms.Padding(0)
        Me.radioAngle0.Name = "radioAngle0"
        Me.radioAngle0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.radioAngle0.Size = New System.Drawing.Size(75, 17)
        Me.radioAngle0.TabIndex = 1
        Me.radioAngle0.TabStop = True
        Me.radioAngle0.Tag = "0"
        Me.radioAngle0.Text = "0度　標準"
        Me.radioAngle0.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.radioAngle0.UseVisualStyleBackColor = False
        '
        'textScaling
        '
        Me.textScaling.AcceptsReturn = True
        Me.textScaling.BackColor = System.Drawing.SystemColors.Window
        Me.textScaling.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.textScaling.ForeColor = System.Drawing.SystemColors.WindowText
        Me.textScaling.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.textScaling.Location = New System.Drawing.Point(65, 16)
        Me.textScaling.MaxLength = 3
        Me.textScaling.Name = "textScaling"
        Me.textScaling.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.textScaling.Size = New System.Drawing.Size(45, 22)
        Me.textScaling.TabIndex = 0
        Me.textScaling.Text = "100"
        Me.textScaling.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'buttonCancel
        '
        Me.buttonCancel.AutoSize = True
        Me.buttonCancel.BackColor = System.Drawing.SystemColors.Control
        Me.buttonCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.buttonCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.buttonCancel.Location = New System.Drawing.Point(169, 38)
        Me.buttonCancel.Name = "buttonCancel"
        Me.buttonCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.buttonCancel.Size = New System.Drawing.Size(69, 23)
        Me.buttonCancel.TabIndex = 9
        Me.buttonCancel.Text = "ｷｬﾝｾﾙ"
        Me.buttonCancel.UseVisualStyleBackColor = False
        '
        'buttonOK
        '
        Me.buttonOK.AutoSize = True
        Me.buttonOK.BackColor = System.Drawing.SystemColors.Control
        Me.buttonOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.buttonOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.buttonOK.Location = New System.Drawing.Point(169, 10)
        Me.buttonOK.Name = "buttonOK"
        Me.buttonOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.buttonOK.Size = New System.Drawing.Size(69, 23)
        Me.buttonOK.TabIndex = 8
        Me.buttonOK.Text = "OK"
        Me.buttonOK.UseVisualStyleBackColor = False
        '
        'labelWidth
        '
        Me.labelWidth.AutoSize = True
        Me.labelWidth.BackColor = System.Drawing.SystemColors.Control
        Me.labelWidth.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelWidth.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelWidth.Location = New System.Drawing.Point(121, 142)
        Me.labelWidth.Name = "labelWidth"
        Me.labelWidth.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelWidth.Size = New System.Drawing.Size(40, 13)
        Me.labelWidth.TabIndex = 30
        Me.labelWidth.Text = "領域巾"
        '
        'labelPich
        '
        Me.labelPich.AutoSize = True
        Me.labelPich.BackColor = System.Drawing.Color.Transparent
        Me.labelPich.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelPich.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelPich.Location = New System.Drawing.Point(9, 46)
        Me.labelPich.Name = "labelPich"
        Me.labelPich.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelPich.Size = New System.Drawing.Size(51, 13)
        Me.labelPich.TabIndex = 29
        Me.labelPich.Text = "文字間隔"
        '
        'labelScaling
        '
        Me.labelScaling.AutoSize = True
        Me.labelScaling.BackColor = System.Drawing.Color.Transparent
        Me.labelScaling.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelScaling.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelScaling.Location = New System.Drawing.Point(9, 18)
        Me.labelScaling.Name = "labelScaling"
        Me.labelScaling.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelScaling.Size = New System.Drawing.Size(51, 13)
        Me.labelScaling.TabIndex = 26
        Me.labelScaling.Tag = "1"
        Me.labelScaling.Text = "拡大縮小"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(114, 46)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(21, 13)
        Me.Label1.TabIndex = 32
        Me.Label1.Tag = "0"
        Me.Label1.Text = "cm"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(217, 144)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(21, 13)
        Me.Label2.TabIndex = 34
        Me.Label2.Tag = "0"
        Me.Label2.Text = "cm"
        '
        'groupAutoSet
        '
        Me.groupAutoSet.AutoSize = True
        Me.groupAutoSet.BackColor = System.Drawing.SystemColors.Control
        Me.groupAutoSet.Controls.Add(Me.radioAutoSet2)
        Me.groupAutoSet.Controls.Add(Me.radioAutoSet1)
        Me.groupAutoSet.Controls.Add(Me.radioAutoSet0)
        Me.groupAutoSet.ForeColor = System.Drawing.SystemColors.ControlText
        Me.groupAutoSet.Location = New System.Drawing.Point(9, 137)
        Me.groupAutoSet.Margin = New System.Windows.Forms.Padding(0)
        Me.groupAutoSet.Name = "groupAutoSet"
        Me.groupAutoSet.Padding = New System.Windows.Forms.Padding(0)
        Me.groupAutoSet.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.groupAutoSet.Size = New System.Drawing.Size(104, 99)
        Me.groupAutoSet.TabIndex = 3
        Me.groupAutoSet.TabStop = False
        Me.groupAutoSet.Text = "自動調整"
        '
        'radioAutoSet2
        '
        Me.radioAutoSet2.AutoSize = True
        Me.radioAutoSet2.BackColor = System.Drawing.SystemColors.Control
        Me.radioAutoSet2.Cursor = System.Windows.Forms.Cursors.Default
        Me.radioAutoSet2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.radioAutoSet2.Location = New System.Drawing.Point(11, 63)
        Me.radioAutoSet2.Margin = New System.Windows.Forms.Padding(0)
        Me.radioAutoSet2.Name = "radioAutoSet2"
        Me.radioAutoSet2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.radioAutoSet2.Size = New System.Drawing.Size(63, 17)
        Me.radioAutoSet2.TabIndex = 3
        Me.radioAutoSet2.Tag = "2"
        Me.radioAutoSet2.Text = "折り返し"
        Me.radioAutoSet2.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.radioAutoSet2.UseVisualStyleBackColor = False
        '
        'radioAutoSet1
        '
        Me.radioAutoSet1.AutoSize = True
        Me.radioAutoSet1.BackColor = System.Drawing.SystemColors.Control
        Me.radioAutoSet1.Cursor = System.Windows.Forms.Cursors.Default
        Me.radioAutoSet1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.radioAutoSet1.Location = New System.Drawing.Point(11, 41)
        Me.radioAutoSet1.Margin = New System.Windows.Forms.Padding(0)
        Me.radioAutoSet1.Name = "radioAutoSet1"
        Me.radioAutoSet1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.radioAutoSet1.Size = New System.Drawing.Size(69, 17)
        Me.radioAutoSet1.TabIndex = 2
        Me.radioAutoSet1.Tag = "1"
        Me.radioAutoSet1.Text = "拡大縮小"
        Me.radioAutoSet1.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.radioAutoSet1.UseVisualStyleBackColor = False
        '
        'radioAutoSet0
        '
        Me.radioAutoSet0.AutoSize = True
        Me.radioAutoSet0.BackColor = System.Drawing.SystemColors.Control
        Me.radioAutoSet0.Checked = True
        Me.radioAutoSet0.Cursor = System.Windows.Forms.Cursors.Default
        Me.radioAutoSet0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.radioAutoSet0.Location = New System.Drawing.Point(11, 20)
        Me.radioAutoSet0.Margin = New System.Windows.Forms.Padding(0)
        Me.radioAutoSet0.Name = "radioAutoSet0"
        Me.radioAutoSet0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.radioAutoSet0.Size = New System.Drawing.Size(42, 17)
        Me.radioAutoSet0.TabIndex = 1
        Me.radioAutoSet0.TabStop = True
        Me.radioAutoSet0.Tag = "0"
        Me.radioAutoSet0.Text = "なし"
        Me.radioAutoSet0.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.radioAutoSet0.UseVisualStyleBackColor = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(114, 18)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(16, 13)
        Me.Label3.TabIndex = 36
        Me.Label3.Tag = "0"
        Me.Label3.Text = "%"
        '
        'textLines
        '
        Me.textLines.AcceptsReturn = True
        Me.textLines.BackColor = System.Drawing.SystemColors.Window
        Me.textLines.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.textLines.Enabled = False
        Me.textLines.ForeColor = System.Drawing.SystemColors.WindowText
        Me.textLines.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.textLines.Location = New System.Drawing.Point(167, 166)
        Me.textLines.MaxLength = 5
        Me.textLines.Name = "textLines"
        Me.textLines.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.textLines.Size = New System.Drawing.Size(45, 22)
        Me.textLines.TabIndex = 5
        Me.textLines.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'labelLines
        '
        Me.labelLines.AutoSize = True
        Me.labelLines.BackColor = System.Drawing.SystemColors.Control
        Me.labelLines.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelLines.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelLines.Location = New System.Drawing.Point(121, 169)
        Me.labelLines.Name = "labelLines"
        Me.labelLines.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelLines.Size = New System.Drawing.Size(40, 13)
        Me.labelLines.TabIndex = 38
        Me.labelLines.Text = "行間隔"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(217, 171)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(21, 13)
        Me.Label4.TabIndex = 39
        Me.Label4.Tag = "0"
        Me.Label4.Text = "cm"
        '
        'textBegin
        '
        Me.textBegin.AcceptsReturn = True
        Me.textBegin.BackColor = System.Drawing.SystemColors.Window
        Me.textBegin.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.textBegin.Enabled = False
        Me.textBegin.ForeColor = System.Drawing.SystemColors.WindowText
        Me.textBegin.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.textBegin.Location = New System.Drawing.Point(214, 192)
        Me.textBegin.MaxLength = 5
        Me.textBegin.Name = "textBegin"
        Me.textBegin.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.textBegin.Size = New System.Drawing.Size(35, 22)
        Me.textBegin.TabIndex = 6
        '
        'labelBegin
        '
        Me.labelBegin.AutoSize = True
        Me.labelBegin.BackColor = System.Drawing.SystemColors.Control
        Me.labelBegin.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelBegin.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelBegin.Location = New System.Drawing.Point(120, 195)
        Me.labelBegin.Name = "labelBegin"
        Me.labelBegin.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelBegin.Size = New System.Drawing.Size(89, 13)
        Me.labelBegin.TabIndex = 41
        Me.labelBegin.Text = "折り返し行頭文字"
        '
        'groupAlign
        '
        Me.groupAlign.AutoSize = True
        Me.groupAlign.BackColor = System.Drawing.SystemColors.Control
        Me.groupAlign.Controls.Add(Me.radioRight)
        Me.groupAlign.Controls.Add(Me.radioCenter)
        Me.groupAlign.Controls.Add(Me.radioLeft)
        Me.groupAlign.Controls.Add(Me.radioJust)
        Me.groupAlign.ForeColor = System.Drawing.SystemColors.ControlText
        Me.groupAlign.Location = New System.Drawing.Point(9, 71)
        Me.groupAlign.Margin = New System.Windows.Forms.Padding(0)
        Me.groupAlign.Name = "groupAlign"
        Me.groupAlign.Padding = New System.Windows.Forms.Padding(0)
        Me.groupAlign.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.groupAlign.Size = New System.Drawing.Size(239, 60)
        Me.groupAlign.TabIndex = 2
        Me.groupAlign.TabStop = False
        Me.groupAlign.Text = "文字配置"
        '
        'radioRight
        '
        Me.radioRight.AutoSize = True
        Me.radioRight.BackColor = System.Drawing.SystemColors.Control
        Me.radioRight.Cursor = System.Windows.Forms.Cursors.Default
        Me.radioRight.ForeColor = System.Drawing.SystemColors.ControlText
        Me.radioRight.Location = New System.Drawing.Point(67, 24)
        Me.radioRight.Margin = New System.Windows.Forms.Padding(0)
        Me.radioRight.Name = "radioRight"
        Me.radioRight.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.radioRight.Size = New System.Drawing.Size(36, 17)
        Me.radioRight.TabIndex = 2
        Me.radioRight.Tag = "1"
        Me.radioRight.Text = "右"
        Me.radioRight.UseVisualStyleBackColor = False
        '
        'radioCenter
        '
        Me.radioCenter.AutoSize = True
        Me.radioCenter.BackColor = System.Drawing.SystemColors.Control
        Me.radioCenter.Cursor = System.Windows.Forms.Cursors.Default
        Me.radioCenter.ForeColor = System.Drawing.SystemColors.ControlText
        Me.radioCenter.Location = New System.Drawing.Point(124, 24)
        Me.radioCenter.Margin = New System.Windows.Forms.Padding(0)
        Me.radioCenter.Name = "radioCenter"
        Me.radioCenter.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.radioCenter.Size = New System.Drawing.Size(47, 17)
        Me.radioCenter.TabIndex = 3
        Me.radioCenter.Tag = "2"
        Me.radioCenter.Text = "中央"
        Me.radioCenter.UseVisualStyleBackColor = False
        '
        'radioLeft
        '
        Me.radioLeft.AutoSize = True
        Me.radioLeft.BackColor = System.Drawing.SystemColors.Control
        Me.radioLeft.Checked = True
        Me.radioLeft.Cursor = System.Windows.Forms.Cursors.Default
        Me.radioLeft.ForeColor = System.Drawing.SystemColors.ControlText
        Me.radioLeft.Location = New System.Drawing.Point(11, 24)
        Me.radioLeft.Margin = New System.Windows.Forms.Padding(0)
        Me.radioLeft.Name = "radioLeft"
        Me.radioLeft.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.radioLeft.Size = New System.Drawing.Size(36, 17)
        Me.radioLeft.TabIndex = 1
        Me.radioLeft.TabStop = True
        Me.radioLeft.Tag = "0"
        Me.radioLeft.Text = "左"
        Me.radioLeft.UseVisualStyleBackColor = False
        '
        'radioJust
        '
        Me.radioJust.AutoSize = True
        Me.radioJust.BackColor = System.Drawing.SystemColors.Control
        Me.radioJust.Cursor = System.Windows.Forms.Cursors.Default
        Me.radioJust.ForeColor = System.Drawing.SystemColors.ControlText
        Me.radioJust.Location = New System.Drawing.Point(180, 24)
        Me.radioJust.Margin = New System.Windows.Forms.Padding(0)
        Me.radioJust.Name = "radioJust"
        Me.radioJust.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.radioJust.Size = New System.Drawing.Size(47, 17)
        Me.radioJust.TabIndex = 4
        Me.radioJust.Tag = "3"
        Me.radioJust.Text = "均等"
        Me.radioJust.UseVisualStyleBackColor = False
        '
        'groupDirection
        '
        Me.groupDirection.AutoSize = True
        Me.groupDirection.BackColor = System.Drawing.SystemColors.Control
        Me.groupDirection.Controls.Add(Me.radioVertical)
        Me.groupDirection.Controls.Add(Me.radioHorizontal)
        Me.groupDirection.ForeColor = System.Drawing.SystemColors.ControlText
        Me.groupDirection.Location = New System.Drawing.Point(181, 243)
        Me.groupDirection.Margin = New System.Windows.Forms.Padding(0)
        Me.groupDirection.Name = "groupDirection"
        Me.groupDirection.Padding = New System.Windows.Forms.Padding(0)
        Me.groupDirection.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.groupDirection.Size = New System.Drawing.Size(70, 71)
        Me.groupDirection.TabIndex = 42
        Me.groupDirection.TabStop = False
        Me.groupDirection.Text = "向き"
        '
        'radioVertical
        '
        Me.radioVertical.AutoSize = True
        Me.radioVertical.BackColor = System.Drawing.SystemColors.Control
        Me.radioVertical.Cursor = System.Windows.Forms.Cursors.Default
        Me.radioVertical.ForeColor = System.Drawing.SystemColors.ControlText
        Me.radioVertical.Location = New System.Drawing.Point(8, 39)
        Me.radioVertical.Margin = New System.Windows.Forms.Padding(0)
        Me.radioVertical.Name = "radioVertical"
        Me.radioVertical.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.radioVertical.Size = New System.Drawing.Size(55, 17)
        Me.radioVertical.TabIndex = 2
        Me.radioVertical.Tag = "1"
        Me.radioVertical.Text = "縦書き"
        Me.radioVertical.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.radioVertical.UseVisualStyleBackColor = False
        '
        'radioHorizontal
        '
        Me.radioHorizontal.AutoSize = True
        Me.radioHorizontal.BackColor = System.Drawing.SystemColors.Control
        Me.radioHorizontal.Checked = True
        Me.radioHorizontal.Cursor = System.Windows.Forms.Cursors.Default
        Me.radioHorizontal.ForeColor = System.Drawing.SystemColors.ControlText
        Me.radioHorizontal.Location = New System.Drawing.Point(8, 19)
        Me.radioHorizontal.Margin = New System.Windows.Forms.Padding(0)
        Me.radioHorizontal.Name = "radioHorizontal"
        Me.radioHorizontal.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.radioHorizontal.Size = New System.Drawing.Size(55, 17)
        Me.radioHorizontal.TabIndex = 1
        Me.radioHorizontal.TabStop = True
        Me.radioHorizontal.Tag = "0"
        Me.radioHorizontal.Text = "横書き"
        Me.radioHorizontal.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.radioHorizontal.UseVisualStyleBackColor = False
        '
        'checkTransparent
        '
        Me.checkTransparent.AutoSize = True
        Me.checkTransparent.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.checkTransparent.Location = New System.Drawing.Point(119, 217)
        Me.checkTransparent.Name = "checkTransparent"
        Me.checkTransparent.Size = New System.Drawing.Size(92, 17)
        Me.checkTransparent.TabIndex = 43
        Me.checkTransparent.Text = "印刷時非表示"
        Me.checkTransparent.UseVisualStyleBackColor = True
        '
        'dSExtension
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.buttonCancel
        Me.ClientSize = New System.Drawing.Size(261, 327)
        Me.Controls.Add(Me.checkTransparent)
        Me.Controls.Add(Me.groupDirection)
        Me.Controls.Add(Me.groupAlign)
        Me.Controls.Add(Me.textBegin)
        Me.Controls.Add(Me.labelBegin)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.textLines)
        Me.Controls.Add(Me.labelLines)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.groupAutoSet)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.textWidth)
        Me.Controls.Add(Me.textPich)
        Me.Controls.Add(Me.groupAngle)
        Me.Controls.Add(Me.textScaling)
        Me.Controls.Add(Me.buttonCancel)
        Me.Controls.Add(Me.buttonOK)
        Me.Controls.Add(Me.labelWidth)
        Me.Controls.Add(Me.labelPich)
        Me.Controls.Add(Me.labelScaling)
        Me.Font = New System.Drawing.Font("Yu Gothic UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dSExtension"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "拡張書式"
        Me.groupAngle.ResumeLayout(False)
        Me.groupAngle.PerformLayout()
        Me.groupAutoSet.ResumeLayout(False)
        Me.groupAutoSet.PerformLayout()
        Me.groupAlign.ResumeLayout(False)
        Me.groupAlign.PerformLayout()
        Me.groupDirection.ResumeLayout(False)
        Me.groupDirection.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents textWidth As System.Windows.Forms.TextBox
    Public WithEvents textPich As System.Windows.Forms.TextBox
    Public WithEvents groupAngle As System.Windows.Forms.GroupBox
    Public WithEvents radioAngle270 As System.Windows.Forms.RadioButton
    Public WithEvents radioAngle180 As System.Windows.Forms.RadioButton
    Public WithEvents radioAngle90 As System.Windows.Forms.RadioButton
    Public WithEvents radioAngle0 As System.Windows.Forms.RadioButton
    Public WithEvents textScaling As System.Windows.Forms.TextBox
    Public WithEvents buttonCancel As System.Windows.Forms.Button
    Public WithEvents buttonOK As System.Windows.Forms.Button
    Public WithEvents labelWidth As System.Windows.Forms.Label
    Public WithEvents labelPich As System.Windows.Forms.Label
    Public WithEvents labelScaling As System.Windows.Forms.Label
    Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents groupAutoSet As System.Windows.Forms.GroupBox
    Public WithEvents radioAutoSet2 As System.Windows.Forms.RadioButton
    Public WithEvents radioAutoSet1 As System.Windows.Forms.RadioButton
    Public WithEvents radioAutoSet0 As System.Windows.Forms.RadioButton
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents textLines As System.Windows.Forms.TextBox
    Public WithEvents labelLines As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents textBegin As System.Windows.Forms.TextBox
    Public WithEvents labelBegin As System.Windows.Forms.Label
    Public WithEvents groupAlign As System.Windows.Forms.GroupBox
    Public WithEvents radioCenter As System.Windows.Forms.RadioButton
    Public WithEvents radioLeft As System.Windows.Forms.RadioButton
    Public WithEvents radioJust As System.Windows.Forms.RadioButton
    Public WithEvents radioRight As System.Windows.Forms.RadioButton
    Public WithEvents groupDirection As System.Windows.Forms.GroupBox
    Public WithEvents radioVertical As System.Windows.Forms.RadioButton
    Public WithEvents radioHorizontal As System.Windows.Forms.RadioButton
    Friend WithEvents checkTransparent As System.Windows.Forms.CheckBox
#End Region

End Class
