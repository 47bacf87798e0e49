<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DsPrintFormNew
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DsPrintFormNew))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.textFormName = New System.Windows.Forms.TextBox()
        Me.labelFormName = New System.Windows.Forms.Label()
        Me.textFormNo = New System.Windows.Forms.TextBox()
        Me.labelFormNo = New System.Windows.Forms.Label()
        Me.groupRotation = New System.Windows.Forms.GroupBox()
        Me.radioRotation270 = New System.Windows.Forms.RadioButton()
        Me.radioRotation180 = New System.Windows.Forms.RadioButton()
        Me.radioRotation90 = New System.Windows.Forms.RadioButton()
        Me.radioRotation0 = New System.Windows.Forms.RadioButton()
        Me.groupLabel = New System.Windows.Forms.GroupBox()
        Me.textLabelSpacingVartical = New System.Windows.Forms.TextBox()
        Me.textLabelSizeHeight = New System.Windows.Forms.TextBox()
        Me.labelLabelSpacing = New System.Windows.Forms.Label()
        Me.labelLabelSize = New System.Windows.Forms.Label()
        Me.textLabelSpacingHorizontal = New System.Windows.Forms.TextBox()
        Me.labelLabelSpacingVartical = New System.Windows.Forms.Label()
        Me.labelLabelSpacingHorizontal = New System.Windows.Forms.Label()
        Me.textLabelSizeWidth = New System.Windows.Forms.TextBox()
        Me.labelLabelSizeHeight = New System.Windows.Forms.Label()
        Me.labelLabelSizeWIdth = New System.Windows.Forms.Label()
        Me.groupImposition = New System.Windows.Forms.GroupBox()
        Me.labelKumisu = New System.Windows.Forms.Label()
        Me.checkKushizashi = New System.Windows.Forms.CheckBox()
        Me.pictureImposition = New System.Windows.Forms.PictureBox()
        Me.labelImpositionCourse = New System.Windows.Forms.Label()
        Me.radioTopBottom = New System.Windows.Forms.RadioButton()
        Me.radioLeftRight = New System.Windows.Forms.RadioButton()
        Me.textImpositionVartical = New System.Windows.Forms.TextBox()
        Me.textImpositionHorizontal = New System.Windows.Forms.TextBox()
        Me.labelImpositionVartical = New System.Windows.Forms.Label()
        Me.labelImpositionHorizontal = New System.Windows.Forms.Label()
        Me.groupMargin = New System.Windows.Forms.GroupBox()
        Me.textMarginTop = New System.Windows.Forms.TextBox()
        Me.textMarginLeft = New System.Windows.Forms.TextBox()
        Me.labelMarginTop = New System.Windows.Forms.Label()
        Me.labelMarginLeft = New System.Windows.Forms.Label()
        Me.groupOrientation = New System.Windows.Forms.GroupBox()
        Me.radioHorizontal = New System.Windows.Forms.RadioButton()
        Me.radioVartical = New System.Windows.Forms.RadioButton()
        Me.groupPaperSize = New System.Windows.Forms.GroupBox()
        Me.ButtonAddPaper = New System.Windows.Forms.Button()
        Me.labelUnit = New System.Windows.Forms.Label()
        Me.textPaperHeight = New System.Windows.Forms.TextBox()
        Me.textPaperWidth = New System.Windows.Forms.TextBox()
        Me.labelPaperSizeHeight = New System.Windows.Forms.Label()
        Me.labelPaperSizeWidth = New System.Windows.Forms.Label()
        Me.labelPaperSource = New System.Windows.Forms.Label()
        Me.labelPaperSize = New System.Windows.Forms.Label()
        Me.comboPrinter = New System.Windows.Forms.ComboBox()
        Me.labelPrinter = New System.Windows.Forms.Label()
        Me.buttonOK = New System.Windows.Forms.Button()
        Me.buttonCancel = New System.Windows.Forms.Button()
        Me.buttonProperty = New System.Windows.Forms.Button()
        Me.textPaperSize = New System.Windows.Forms.TextBox()
        Me.textPaperSource = New System.Windows.Forms.TextBox()
        Me.groupGridLine = New System.Windows.Forms.GroupBox()
        Me.labelGridUnit = New System.Windows.Forms.Label()
        Me.textGridLine = New System.Windows.Forms.TextBox()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.textKumisu = New System.Windows.Forms.TextBox()
        Me.groupRotation.SuspendLayout()
        Me.groupLabel.SuspendLayout()
        Me.groupImposition.SuspendLayout()
        CType(Me.pictureImposition, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.groupMargin.SuspendLayout()
        Me.groupOrientation.SuspendLayout()
        Me.groupPaperSize.SuspendLayout()
        Me.groupGridLine.SuspendLayout()
        Me.SuspendLayout()
        '
        'textFormName
        '
        Me.textFormName.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.textFormName.Location = New System.Drawing.Point(83, 34)
        Me.textFormName.Name = "textFormName"
        Me.textFormName.Size = New System.Drawing.Size(305, 22)
        Me.textFormName.TabIndex = 24
        '
        'labelFormName
        '
        Me.labelFormName.AutoSize = True
        Me.labelFormName.Location = New System.Drawing.Point(13, 37)
        Me.labelFormName.Name = "labelFormName"
        Me.labelFormName.Size = New System.Drawing.Size(40, 13)
        Me.labelFormName.TabIndex = 29
        Me.labelFormName.Text = "書式名"
        '
        'textFormNo
        '
        Me.textFormNo.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.textFormNo.Location = New System.Drawing.Point(83, 9)
        Me.textFormNo.Name = "textFormNo"
        Me.textFormNo.Size = New System.Drawing.Size(51, 22)
        Me.textFormNo.TabIndex = 23
        Me.textFormNo.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'labelFormNo
        '
        Me.labelFormNo.AutoSize = True
        Me.labelFormNo.Location = New System.Drawing.Point(13, 12)
        Me.labelFormNo.Name = "labelFormNo"
        Me.labelFormNo.Size = New System.Drawing.Size(43, 13)
        Me.labelFormNo.TabIndex = 28
        Me.labelFormNo.Text = "書式No"
        '
        'groupRotation
        '
        Me.groupRotation.BackColor = System.Drawing.SystemColors.Control
        Me.groupRotation.Controls.Add(Me.radioRotation270)
        Me.groupRotation.Controls.Add(Me.radioRotation180)
        Me.groupRotation.Controls.Add(Me.radioRotation90)
        Me.groupRotation.Controls.Add(Me.radioRotation0)
        Me.groupRotation.ForeColor = System.Drawing.SystemColors.ControlText
        Me.groupRotation.Location = New System.Drawing.Point(211, 238)
        Me.groupRotation.Margin = New System.Windows.Forms.Padding(0)
        Me.groupRotation.Name = "groupRotation"
        Me.groupRotation.Padding = New System.Windows.Forms.Padding(0)
        Me.groupRotation.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.groupRotation.Size = New System.Drawing.Size(177, 84)
        Me.groupRotation.TabIndex = 110
        Me.groupRotation.TabStop = False
        Me.groupRotation.Text = "印刷の回転"
        Me.groupRotation.Visible = False
        '
        'radioRotation270
        '
        Me.radioRotation270.AutoSize = True
        Me.radioRotation270.BackColor = System.Drawing.SystemColors.Control
        Me.radioRotation270.Cursor = System.Windows.Forms.Cursors.Default
        Me.radioRotation270.ForeColor = System.Drawing.SystemColors.ControlText
        Me.radioRotation270.Location = New System.Drawing.Point(106, 50)
        Me.radioRotation270.Margin = New System.Windows.Forms.Padding(0)
        Me.radioRotation270.Name = "radioRotation270"
        Me.radioRotation270.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.radioRotation270.Size = New System.Drawing.Size(54, 17)
        Me.radioRotation270.TabIndex = 27
        Me.radioRotation270.Tag = "3"
        Me.radioRotation270.Text = "270度"
        Me.radioRotation270.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.radioRotation270.UseVisualStyleBackColor = False
        '
        'radioRotation180
        '
        Me.radioRotation180.AutoSize = True
        Me.radioRotation180.BackColor = System.Drawing.SystemColors.Control
        Me.radioRotation180.Cursor = System.Windows.Forms.Cursors.Default
        Me.radioRotation180.ForeColor = System.Drawing.SystemColors.ControlText
        Me.radioRotation180.Location = New System.Drawing.Point(14, 50)
        Me.radioRotation180.Margin = New System.Windows.Forms.Padding(0)
        Me.radioRotation180.Name = "radioRotation180"
        Me.radioRotation180.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.radioRotation180.Size = New System.Drawing.Size(54, 17)
        Me.radioRotation180.TabIndex = 26
        Me.radioRotation180.Tag = "2"
        Me.radioRotation180.Text = "180度"
        Me.radioRotation180.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.radioRotation180.UseVisualStyleBackColor = False
        '
        'radioRotation90
        '
        Me.radioRotation90.AutoSize = True
        Me.radioRotation90.BackColor = System.Drawing.SystemColors.Control
        Me.radioRotation90.Cursor = System.Windows.Forms.Cursors.Default
        Me.radioRotation90.ForeColor = System.Drawing.SystemColors.ControlText
        Me.radioRotation90.Location = New System.Drawing.Point(106, 23)
        Me.radioRotation90.Margin = New System.Windows.Forms.Padding(0)
        Me.radioRotation90.Name = "radioRotation90"
        Me.radioRotation90.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.radioRotation90.Size = New System.Drawing.Size(48, 17)
        Me.radioRotation90.TabIndex = 25
        Me.radioRotation90.Tag = "1"
        Me.radioRotation90.Text = "90度"
        Me.radioRotation90.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.radioRotation90.UseVisualStyleBackColor = False
        '
        'radioRotation0
        '
        Me.radioRotation0.AutoSize = True
        Me.radioRotation0.BackColor = System.Drawing.SystemColors.Control
        Me.radioRotation0.Checked = True
        Me.radioRotation0.Cursor = System.Windows.Forms.Cursors.Default
        Me.radioRotation0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.radioRotation0.Location = New System.Drawing.Point(14, 23)
        Me.radioRotation0.Margin = New System.Windows.Forms.Padding(0)
        Me.radioRotation0.Name = "radioRotation0"
        Me.radioRotation0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.radioRotation0.Size = New System.Drawing.Size(75, 17)
        Me.radioRotation0.TabIndex = 24
        Me.radioRotation0.TabStop = True
        Me.radioRotation0.Tag = "0"
        Me.radioRotation0.Text = "0度　標準"
        Me.radioRotation0.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.radioRotation0.UseVisualStyleBackColor = False
        '
        'groupLabel
        '
        Me.groupLabel.BackColor = System.Drawing.SystemColors.Control
        Me.groupLabel.Controls.Add(Me.textLabelSpacingVartical)
        Me.groupLabel.Controls.Add(Me.textLabelSizeHeight)
        Me.groupLabel.Controls.Add(Me.labelLabelSpacing)
        Me.groupLabel.Controls.Add(Me.labelLabelSize)
        Me.groupLabel.Controls.Add(Me.textLabelSpacingHorizontal)
        Me.groupLabel.Controls.Add(Me.labelLabelSpacingVartical)
        Me.groupLabel.Controls.Add(Me.labelLabelSpacingHorizontal)
        Me.groupLabel.Controls.Add(Me.textLabelSizeWidth)
        Me.groupLabel.Controls.Add(Me.labelLabelSizeHeight)
        Me.groupLabel.Controls.Add(Me.labelLabelSizeWIdth)
        Me.groupLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.groupLabel.Location = New System.Drawing.Point(213, 330)
        Me.groupLabel.Margin = New System.Windows.Forms.Padding(0)
        Me.groupLabel.Name = "groupLabel"
        Me.groupLabel.Padding = New System.Windows.Forms.Padding(0)
        Me.groupLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.groupLabel.Size = New System.Drawing.Size(175, 122)
        Me.groupLabel.TabIndex = 109
        Me.groupLabel.TabStop = False
        Me.groupLabel.Text = "ラベル設定"
        '
        'textLabelSpacingVartical
        '
        Me.textLabelSpacingVartical.AcceptsReturn = True
        Me.textLabelSpacingVartical.BackColor = System.Drawing.SystemColors.Window
        Me.textLabelSpacingVartical.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.textLabelSpacingVartical.ForeColor = System.Drawing.SystemColors.WindowText
        Me.textLabelSpacingVartical.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.textLabelSpacingVartical.Location = New System.Drawing.Point(35, 90)
        Me.textLabelSpacingVartical.MaxLength = 0
        Me.textLabelSpacingVartical.Name = "textLabelSpacingVartical"
        Me.textLabelSpacingVartical.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.textLabelSpacingVartical.Size = New System.Drawing.Size(47, 22)
        Me.textLabelSpacingVartical.TabIndex = 21
        Me.textLabelSpacingVartical.Text = "0.00"
        Me.textLabelSpacingVartical.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'textLabelSizeHeight
        '
        Me.textLabelSizeHeight.AcceptsReturn = True
        Me.textLabelSizeHeight.BackColor = System.Drawing.SystemColors.Window
        Me.textLabelSizeHeight.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.textLabelSizeHeight.ForeColor = System.Drawing.SystemColors.WindowText
        Me.textLabelSizeHeight.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.textLabelSizeHeight.Location = New System.Drawing.Point(34, 37)
        Me.textLabelSizeHeight.MaxLength = 0
        Me.textLabelSizeHeight.Name = "textLabelSizeHeight"
        Me.textLabelSizeHeight.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.textLabelSizeHeight.Size = New System.Drawing.Size(47, 22)
        Me.textLabelSizeHeight.TabIndex = 19
        Me.textLabelSizeHeight.Text = "0.00"
        Me.textLabelSizeHeight.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'labelLabelSpacing
        '
        Me.labelLabelSpacing.AutoSize = True
        Me.labelLabelSpacing.BackColor = System.Drawing.SystemColors.Control
        Me.labelLabelSpacing.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelLabelSpacing.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelLabelSpacing.Location = New System.Drawing.Point(5, 75)
        Me.labelLabelSpacing.Name = "labelLabelSpacing"
        Me.labelLabelSpacing.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelLabelSpacing.Size = New System.Drawing.Size(29, 13)
        Me.labelLabelSpacing.TabIndex = 39
        Me.labelLabelSpacing.Text = "間隔"
        '
        'labelLabelSize
        '
        Me.labelLabelSize.AutoSize = True
        Me.labelLabelSize.BackColor = System.Drawing.SystemColors.Control
        Me.labelLabelSize.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelLabelSize.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelLabelSize.Location = New System.Drawing.Point(5, 23)
        Me.labelLabelSize.Name = "labelLabelSize"
        Me.labelLabelSize.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelLabelSize.Size = New System.Drawing.Size(33, 13)
        Me.labelLabelSize.TabIndex = 38
        Me.labelLabelSize.Text = "サイズ"
        '
        'textLabelSpacingHorizontal
        '
        Me.textLabelSpacingHorizontal.AcceptsReturn = True
        Me.textLabelSpacingHorizontal.BackColor = System.Drawing.SystemColors.Window
        Me.textLabelSpacingHorizontal.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.textLabelSpacingHorizontal.ForeColor = System.Drawing.SystemColors.WindowText
        Me.textLabelSpacingHorizontal.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.textLabelSpacingHorizontal.Location = New System.Drawing.Point(116, 90)
        Me.textLabelSpacingHorizontal.MaxLength = 0
        Me.textLabelSpacingHorizontal.Name = "textLabelSpacingHorizontal"
        Me.textLabelSpacingHorizontal.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.textLabelSpacingHorizontal.Size = New System.Drawing.Size(47, 22)
        Me.textLabelSpacingHorizontal.TabIndex = 22
        Me.textLabelSpacingHorizontal.Text = "0.00"
        Me.textLabelSpacingHorizontal.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'labelLabelSpacingVartical
        '
        Me.labelLabelSpacingVartical.AutoSize = True
        Me.labelLabelSpacingVartical.BackColor = System.Drawing.SystemColors.Control
        Me.labelLabelSpacingVartical.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelLabelSpacingVartical.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelLabelSpacingVartical.Location = New System.Drawing.Point(12, 95)
        Me.labelLabelSpacingVartical.Name = "labelLabelSpacingVartical"
        Me.labelLabelSpacingVartical.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelLabelSpacingVartical.Size = New System.Drawing.Size(18, 13)
        Me.labelLabelSpacingVartical.TabIndex = 37
        Me.labelLabelSpacingVartical.Text = "縦"
        '
        'labelLabelSpacingHorizontal
        '
        Me.labelLabelSpacingHorizontal.AutoSize = True
        Me.labelLabelSpacingHorizontal.BackColor = System.Drawing.SystemColors.Control
        Me.labelLabelSpacingHorizontal.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelLabelSpacingHorizontal.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelLabelSpacingHorizontal.Location = New System.Drawing.Point(91, 94)
        Me.labelLabelSpacingHorizontal.Name = "labelLabelSpacingHorizontal"
        Me.labelLabelSpacingHorizontal.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelLabelSpacingHorizontal.Size = New System.Drawing.Size(18, 13)
        Me.labelLabelSpacingHorizontal.TabIndex = 36
        Me.labelLabelSpacingHorizontal.Text = "横"
        '
        'textLabelSizeWidth
        '
        Me.textLabelSizeWidth.AcceptsReturn = True
        Me.textLabelSizeWidth.BackColor = System.Drawing.SystemColors.Window
        Me.textLabelSizeWidth.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.textLabelSizeWidth.ForeColor = System.Drawing.SystemColors.WindowText
        Me.textLabelSizeWidth.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.textLabelSizeWidth.Location = New System.Drawing.Point(115, 37)
        Me.textLabelSizeWidth.MaxLength = 0
        Me.textLabelSizeWidth.Name = "textLabelSizeWidth"
        Me.textLabelSizeWidth.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.textLabelSizeWidth.Size = New System.Drawing.Size(47, 22)
        Me.textLabelSizeWidth.TabIndex = 20
        Me.textLabelSizeWidth.Text = "0.00"
        Me.textLabelSizeWidth.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'labelLabelSizeHeight
        '
        Me.labelLabelSizeHeight.AutoSize = True
        Me.labelLabelSizeHeight.BackColor = System.Drawing.SystemColors.Control
        Me.labelLabelSizeHeight.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelLabelSizeHeight.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelLabelSizeHeight.Location = New System.Drawing.Point(11, 42)
        Me.labelLabelSizeHeight.Name = "labelLabelSizeHeight"
        Me.labelLabelSizeHeight.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelLabelSizeHeight.Size = New System.Drawing.Size(18, 13)
        Me.labelLabelSizeHeight.TabIndex = 33
        Me.labelLabelSizeHeight.Text = "縦"
        '
        'labelLabelSizeWIdth
        '
        Me.labelLabelSizeWIdth.AutoSize = True
        Me.labelLabelSizeWIdth.BackColor = System.Drawing.SystemColors.Control
        Me.labelLabelSizeWIdth.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelLabelSizeWIdth.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelLabelSizeWIdth.Location = New System.Drawing.Point(90, 41)
        Me.labelLabelSizeWIdth.Name = "labelLabelSizeWIdth"
        Me.labelLabelSizeWIdth.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelLabelSizeWIdth.Size = New System.Drawing.Size(18, 13)
        Me.labelLabelSizeWIdth.TabIndex = 32
        Me.labelLabelSizeWIdth.Text = "横"
        '
        'groupImposition
        '
        Me.groupImposition.BackColor = System.Drawing.SystemColors.Control
        Me.groupImposition.Controls.Add(Me.textKumisu)
        Me.groupImposition.Controls.Add(Me.labelKumisu)
        Me.groupImposition.Controls.Add(Me.checkKushizashi)
        Me.groupImposition.Controls.Add(Me.pictureImposition)
        Me.groupImposition.Controls.Add(Me.labelImpositionCourse)
        Me.groupImposition.Controls.Add(Me.radioTopBottom)
        Me.groupImposition.Controls.Add(Me.radioLeftRight)
        Me.groupImposition.Controls.Add(Me.textImpositionVartical)
        Me.groupImposition.Controls.Add(Me.textImpositionHorizontal)
        Me.groupImposition.Controls.Add(Me.labelImpositionVartical)
        Me.groupImposition.Controls.Add(Me.labelImpositionHorizontal)
        Me.groupImposition.ForeColor = System.Drawing.SystemColors.ControlText
        Me.groupImposition.Location = New System.Drawing.Point(20, 294)
        Me.groupImposition.Margin = New System.Windows.Forms.Padding(0)
        Me.groupImposition.Name = "groupImposition"
        Me.groupImposition.Padding = New System.Windows.Forms.Padding(0)
        Me.groupImposition.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.groupImposition.Size = New System.Drawing.Size(175, 158)
        Me.groupImposition.TabIndex = 108
        Me.groupImposition.TabStop = False
        Me.groupImposition.Text = "面付設定"
        '
        'labelKumisu
        '
        Me.labelKumisu.AutoSize = True
        Me.labelKumisu.BackColor = System.Drawing.SystemColors.Control
        Me.labelKumisu.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelKumisu.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelKumisu.Location = New System.Drawing.Point(80, 127)
        Me.labelKumisu.Name = "labelKumisu"
        Me.labelKumisu.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelKumisu.Size = New System.Drawing.Size(29, 13)
        Me.labelKumisu.TabIndex = 123
        Me.labelKumisu.Text = "組数"
        '
        'checkKushizashi
        '
        Me.checkKushizashi.AutoSize = True
        Me.checkKushizashi.Location = New System.Drawing.Point(12, 126)
        Me.checkKushizashi.Name = "checkKushizashi"
        Me.checkKushizashi.Size = New System.Drawing.Size(56, 17)
        Me.checkKushizashi.TabIndex = 121
        Me.checkKushizashi.Text = "串刺し"
        Me.checkKushizashi.UseVisualStyleBackColor = True
        '
        'pictureImposition
        '
        Me.pictureImposition.Location = New System.Drawing.Point(95, 72)
        Me.pictureImposition.Name = "pictureImposition"
        Me.pictureImposition.Size = New System.Drawing.Size(66, 41)
        Me.pictureImposition.TabIndex = 120
        Me.pictureImposition.TabStop = False
        '
        'labelImpositionCourse
        '
        Me.labelImpositionCourse.AutoSize = True
        Me.labelImpositionCourse.BackColor = System.Drawing.SystemColors.Control
        Me.labelImpositionCourse.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelImpositionCourse.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelImpositionCourse.Location = New System.Drawing.Point(10, 52)
        Me.labelImpositionCourse.Name = "labelImpositionCourse"
        Me.labelImpositionCourse.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelImpositionCourse.Size = New System.Drawing.Size(73, 13)
        Me.labelImpositionCourse.TabIndex = 40
        Me.labelImpositionCourse.Text = "面付進行方向"
        '
        'radioTopBottom
        '
        Me.radioTopBottom.AutoSize = True
        Me.radioTopBottom.BackColor = System.Drawing.SystemColors.Control
        Me.radioTopBottom.Cursor = System.Windows.Forms.Cursors.Default
        Me.radioTopBottom.ForeColor = System.Drawing.SystemColors.ControlText
        Me.radioTopBottom.Location = New System.Drawing.Point(12, 96)
        Me.radioTopBottom.Margin = New System.Windows.Forms.Padding(0)
        Me.radioTopBottom.Name = "radioTopBottom"
        Me.radioTopBottom.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.radioTopBottom.Size = New System.Drawing.Size(73, 17)
        Me.radioTopBottom.TabIndex = 35
        Me.radioTopBottom.Tag = "1"
        Me.radioTopBottom.Text = "上から下へ"
        Me.radioTopBottom.UseVisualStyleBackColor = False
        '
        'radioLeftRight
        '
        Me.radioLeftRight.AutoSize = True
        Me.radioLeftRight.BackColor = System.Drawing.SystemColors.Control
        Me.radioLeftRight.Checked = True
        Me.radioLeftRight.Cursor = System.Windows.Forms.Cursors.Default
        Me.radioLeftRight.ForeColor = System.Drawing.SystemColors.ControlText
        Me.radioLeftRight.Location = New System.Drawing.Point(13, 72)
        Me.radioLeftRight.Margin = New System.Windows.Forms.Padding(0)
        Me.radioLeftRight.Name = "radioLeftRight"
        Me.radioLeftRight.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.radioLeftRight.Size = New System.Drawing.Size(73, 17)
        Me.radioLeftRight.TabIndex = 34
        Me.radioLeftRight.TabStop = True
        Me.radioLeftRight.Tag = "0"
        Me.radioLeftRight.Text = "左から右へ"
        Me.radioLeftRight.UseVisualStyleBackColor = False
        '
        'textImpositionVartical
        '
        Me.textImpositionVartical.AcceptsReturn = True
        Me.textImpositionVartical.BackColor = System.Drawing.SystemColors.Window
        Me.textImpositionVartical.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.textImpositionVartical.ForeColor = System.Drawing.SystemColors.WindowText
        Me.textImpositionVartical.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.textImpositionVartical.Location = New System.Drawing.Point(46, 24)
        Me.textImpositionVartical.MaxLength = 0
        Me.textImpositionVartical.Name = "textImpositionVartical"
        Me.textImpositionVartical.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.textImpositionVartical.Size = New System.Drawing.Size(35, 22)
        Me.textImpositionVartical.TabIndex = 16
        Me.textImpositionVartical.Text = "1"
        Me.textImpositionVartical.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'textImpositionHorizontal
        '
        Me.textImpositionHorizontal.AcceptsReturn = True
        Me.textImpositionHorizontal.BackColor = System.Drawing.SystemColors.Window
        Me.textImpositionHorizontal.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.textImpositionHorizontal.ForeColor = System.Drawing.SystemColors.WindowText
        Me.textImpositionHorizontal.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.textImpositionHorizontal.Location = New System.Drawing.Point(126, 24)
        Me.textImpositionHorizontal.MaxLength = 0
        Me.textImpositionHorizontal.Name = "textImpositionHorizontal"
        Me.textImpositionHorizontal.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.textImpositionHorizontal.Size = New System.Drawing.Size(35, 22)
        Me.textImpositionHorizontal.TabIndex = 17
        Me.textImpositionHorizontal.Text = "1"
        Me.textImpositionHorizontal.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'labelImpositionVartical
        '
        Me.labelImpositionVartical.AutoSize = True
        Me.labelImpositionVartical.BackColor = System.Drawing.SystemColors.Control
        Me.labelImpositionVartical.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelImpositionVartical.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelImpositionVartical.Location = New System.Drawing.Point(20, 28)
        Me.labelImpositionVartical.Name = "labelImpositionVartical"
        Me.labelImpositionVartical.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelImpositionVartical.Size = New System.Drawing.Size(18, 13)
        Me.labelImpositionVartical.TabIndex = 33
        Me.labelImpositionVartical.Text = "縦"
        '
        'labelImpositionHorizontal
        '
        Me.labelImpositionHorizontal.AutoSize = True
        Me.labelImpositionHorizontal.BackColor = System.Drawing.SystemColors.Control
        Me.labelImpositionHorizontal.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelImpositionHorizontal.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelImpositionHorizontal.Location = New System.Drawing.Point(101, 29)
        Me.labelImpositionHorizontal.Name = "labelImpositionHorizontal"
        Me.labelImpositionHorizontal.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelImpositionHorizontal.Size = New System.Drawing.Size(18, 13)
        Me.labelImpositionHorizontal.TabIndex = 32
        Me.labelImpositionHorizontal.Text = "横"
        '
        'groupMargin
        '
        Me.groupMargin.BackColor = System.Drawing.SystemColors.Control
        Me.groupMargin.Controls.Add(Me.textMarginTop)
        Me.groupMargin.Controls.Add(Me.textMarginLeft)
        Me.groupMargin.Controls.Add(Me.labelMarginTop)
        Me.groupMargin.Controls.Add(Me.labelMarginLeft)
        Me.groupMargin.ForeColor = System.Drawing.SystemColors.ControlText
        Me.groupMargin.Location = New System.Drawing.Point(20, 238)
        Me.groupMargin.Margin = New System.Windows.Forms.Padding(0)
        Me.groupMargin.Name = "groupMargin"
        Me.groupMargin.Padding = New System.Windows.Forms.Padding(0)
        Me.groupMargin.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.groupMargin.Size = New System.Drawing.Size(175, 50)
        Me.groupMargin.TabIndex = 107
        Me.groupMargin.TabStop = False
        Me.groupMargin.Text = "余白"
        '
        'textMarginTop
        '
        Me.textMarginTop.AcceptsReturn = True
        Me.textMarginTop.BackColor = System.Drawing.SystemColors.Window
        Me.textMarginTop.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.textMarginTop.ForeColor = System.Drawing.SystemColors.WindowText
        Me.textMarginTop.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.textMarginTop.Location = New System.Drawing.Point(34, 19)
        Me.textMarginTop.MaxLength = 0
        Me.textMarginTop.Name = "textMarginTop"
        Me.textMarginTop.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.textMarginTop.Size = New System.Drawing.Size(47, 22)
        Me.textMarginTop.TabIndex = 13
        Me.textMarginTop.Text = "0.00"
        Me.textMarginTop.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'textMarginLeft
        '
        Me.textMarginLeft.AcceptsReturn = True
        Me.textMarginLeft.BackColor = System.Drawing.SystemColors.Window
        Me.textMarginLeft.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.textMarginLeft.ForeColor = System.Drawing.SystemColors.WindowText
        Me.textMarginLeft.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.textMarginLeft.Location = New System.Drawing.Point(114, 19)
        Me.textMarginLeft.MaxLength = 0
        Me.textMarginLeft.Name = "textMarginLeft"
        Me.textMarginLeft.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.textMarginLeft.Size = New System.Drawing.Size(47, 22)
        Me.textMarginLeft.TabIndex = 14
        Me.textMarginLeft.Text = "0.00"
        Me.textMarginLeft.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'labelMarginTop
        '
        Me.labelMarginTop.AutoSize = True
        Me.labelMarginTop.BackColor = System.Drawing.SystemColors.Control
        Me.labelMarginTop.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelMarginTop.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelMarginTop.Location = New System.Drawing.Point(11, 23)
        Me.labelMarginTop.Name = "labelMarginTop"
        Me.labelMarginTop.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelMarginTop.Size = New System.Drawing.Size(18, 13)
        Me.labelMarginTop.TabIndex = 33
        Me.labelMarginTop.Text = "上"
        '
        'labelMarginLeft
        '
        Me.labelMarginLeft.AutoSize = True
        Me.labelMarginLeft.BackColor = System.Drawing.SystemColors.Control
        Me.labelMarginLeft.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelMarginLeft.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelMarginLeft.Location = New System.Drawing.Point(92, 24)
        Me.labelMarginLeft.Name = "labelMarginLeft"
        Me.labelMarginLeft.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelMarginLeft.Size = New System.Drawing.Size(18, 13)
        Me.labelMarginLeft.TabIndex = 32
        Me.labelMarginLeft.Text = "左"
        '
        'groupOrientation
        '
        Me.groupOrientation.BackColor = System.Drawing.SystemColors.Control
        Me.groupOrientation.Controls.Add(Me.radioHorizontal)
        Me.groupOrientation.Controls.Add(Me.radioVartical)
        Me.groupOrientation.ForeColor = System.Drawing.SystemColors.ControlText
        Me.groupOrientation.Location = New System.Drawing.Point(278, 164)
        Me.groupOrientation.Margin = New System.Windows.Forms.Padding(0)
        Me.groupOrientation.Name = "groupOrientation"
        Me.groupOrientation.Padding = New System.Windows.Forms.Padding(0)
        Me.groupOrientation.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.groupOrientation.Size = New System.Drawing.Size(109, 70)
        Me.groupOrientation.TabIndex = 106
        Me.groupOrientation.TabStop = False
        Me.groupOrientation.Text = "用紙方向"
        '
        'radioHorizontal
        '
        Me.radioHorizontal.AutoSize = True
        Me.radioHorizontal.BackColor = System.Drawing.SystemColors.Control
        Me.radioHorizontal.Cursor = System.Windows.Forms.Cursors.Default
        Me.radioHorizontal.Enabled = False
        Me.radioHorizontal.ForeColor = System.Drawing.SystemColors.ControlText
        Me.radioHorizontal.Location = New System.Drawing.Point(22, 47)
        Me.radioHorizontal.Margin = New System.Windows.Forms.Padding(0)
        Me.radioHorizontal.Name = "radioHorizontal"
        Me.radioHorizontal.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.radioHorizontal.Size = New System.Drawing.Size(55, 17)
        Me.radioHorizontal.TabIndex = 11
        Me.radioHorizontal.Tag = "1"
        Me.radioHorizontal.Text = "横向き"
        Me.radioHorizontal.UseVisualStyleBackColor = False
        '
        'radioVartical
        '
        Me.radioVartical.AutoSize = True
        Me.radioVartical.BackColor = System.Drawing.SystemColors.Control
        Me.radioVartical.Checked = True
        Me.radioVartical.Cursor = System.Windows.Forms.Cursors.Default
        Me.radioVartical.Enabled = False
        Me.radioVartical.ForeColor = System.Drawing.SystemColors.ControlText
        Me.radioVartical.Location = New System.Drawing.Point(22, 21)
        Me.radioVartical.Name = "radioVartical"
        Me.radioVartical.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.radioVartical.Size = New System.Drawing.Size(55, 17)
        Me.radioVartical.TabIndex = 10
        Me.radioVartical.TabStop = True
        Me.radioVartical.Tag = "0"
        Me.radioVartical.Text = "縦向き"
        Me.radioVartical.UseVisualStyleBackColor = False
        '
        'groupPaperSize
        '
        Me.groupPaperSize.BackColor = System.Drawing.SystemColors.Control
        Me.groupPaperSize.Controls.Add(Me.ButtonAddPaper)
        Me.groupPaperSize.Controls.Add(Me.labelUnit)
        Me.groupPaperSize.Controls.Add(Me.textPaperHeight)
        Me.groupPaperSize.Controls.Add(Me.textPaperWidth)
        Me.groupPaperSize.Controls.Add(Me.labelPaperSizeHeight)
        Me.groupPaperSize.Controls.Add(Me.labelPaperSizeWidth)
        Me.groupPaperSize.ForeColor = System.Drawing.SystemColors.ControlText
        Me.groupPaperSize.Location = New System.Drawing.Point(19, 164)
        Me.groupPaperSize.Margin = New System.Windows.Forms.Padding(0)
        Me.groupPaperSize.Name = "groupPaperSize"
        Me.groupPaperSize.Padding = New System.Windows.Forms.Padding(0)
        Me.groupPaperSize.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.groupPaperSize.Size = New System.Drawing.Size(248, 70)
        Me.groupPaperSize.TabIndex = 105
        Me.groupPaperSize.TabStop = False
        Me.groupPaperSize.Text = "用紙サイズ"
        '
        'ButtonAddPaper
        '
        Me.ButtonAddPaper.BackColor = System.Drawing.SystemColors.Control
        Me.ButtonAddPaper.Location = New System.Drawing.Point(47, 45)
        Me.ButtonAddPaper.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.ButtonAddPaper.Name = "ButtonAddPaper"
        Me.ButtonAddPaper.Size = New System.Drawing.Size(115, 20)
        Me.ButtonAddPaper.TabIndex = 120
        Me.ButtonAddPaper.Text = "特殊サイズ作成"
        Me.ButtonAddPaper.UseVisualStyleBackColor = False
        '
        'labelUnit
        '
        Me.labelUnit.AutoSize = True
        Me.labelUnit.Location = New System.Drawing.Point(186, 48)
        Me.labelUnit.Margin = New System.Windows.Forms.Padding(0)
        Me.labelUnit.Name = "labelUnit"
        Me.labelUnit.Size = New System.Drawing.Size(47, 13)
        Me.labelUnit.TabIndex = 34
        Me.labelUnit.Text = "mm単位"
        '
        'textPaperHeight
        '
        Me.textPaperHeight.AcceptsReturn = True
        Me.textPaperHeight.BackColor = System.Drawing.SystemColors.Window
        Me.textPaperHeight.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.textPaperHeight.Enabled = False
        Me.textPaperHeight.ForeColor = System.Drawing.SystemColors.WindowText
        Me.textPaperHeight.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.textPaperHeight.Location = New System.Drawing.Point(185, 20)
        Me.textPaperHeight.MaxLength = 0
        Me.textPaperHeight.Name = "textPaperHeight"
        Me.textPaperHeight.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.textPaperHeight.Size = New System.Drawing.Size(47, 22)
        Me.textPaperHeight.TabIndex = 5
        Me.textPaperHeight.Text = "0.00"
        Me.textPaperHeight.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'textPaperWidth
        '
        Me.textPaperWidth.AcceptsReturn = True
        Me.textPaperWidth.BackColor = System.Drawing.SystemColors.Window
        Me.textPaperWidth.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.textPaperWidth.Enabled = False
        Me.textPaperWidth.ForeColor = System.Drawing.SystemColors.WindowText
        Me.textPaperWidth.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.textPaperWidth.Location = New System.Drawing.Point(65, 21)
        Me.textPaperWidth.MaxLength = 0
        Me.textPaperWidth.Name = "textPaperWidth"
        Me.textPaperWidth.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.textPaperWidth.Size = New System.Drawing.Size(47, 22)
        Me.textPaperWidth.TabIndex = 6
        Me.textPaperWidth.Text = "0.00"
        Me.textPaperWidth.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'labelPaperSizeHeight
        '
        Me.labelPaperSizeHeight.AutoSize = True
        Me.labelPaperSizeHeight.BackColor = System.Drawing.SystemColors.Control
        Me.labelPaperSizeHeight.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelPaperSizeHeight.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelPaperSizeHeight.Location = New System.Drawing.Point(131, 25)
        Me.labelPaperSizeHeight.Name = "labelPaperSizeHeight"
        Me.labelPaperSizeHeight.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelPaperSizeHeight.Size = New System.Drawing.Size(44, 13)
        Me.labelPaperSizeHeight.TabIndex = 33
        Me.labelPaperSizeHeight.Text = "縦サイズ"
        '
        'labelPaperSizeWidth
        '
        Me.labelPaperSizeWidth.AutoSize = True
        Me.labelPaperSizeWidth.BackColor = System.Drawing.SystemColors.Control
        Me.labelPaperSizeWidth.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelPaperSizeWidth.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelPaperSizeWidth.Location = New System.Drawing.Point(15, 25)
        Me.labelPaperSizeWidth.Name = "labelPaperSizeWidth"
        Me.labelPaperSizeWidth.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelPaperSizeWidth.Size = New System.Drawing.Size(44, 13)
        Me.labelPaperSizeWidth.TabIndex = 32
        Me.labelPaperSizeWidth.Text = "横サイズ"
        '
        'labelPaperSource
        '
        Me.labelPaperSource.AutoSize = True
        Me.labelPaperSource.BackColor = System.Drawing.SystemColors.Control
        Me.labelPaperSource.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelPaperSource.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelPaperSource.Location = New System.Drawing.Point(12, 140)
        Me.labelPaperSource.Name = "labelPaperSource"
        Me.labelPaperSource.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelPaperSource.Size = New System.Drawing.Size(51, 13)
        Me.labelPaperSource.TabIndex = 114
        Me.labelPaperSource.Text = "給紙方法"
        '
        'labelPaperSize
        '
        Me.labelPaperSize.AutoSize = True
        Me.labelPaperSize.BackColor = System.Drawing.SystemColors.Control
        Me.labelPaperSize.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelPaperSize.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelPaperSize.Location = New System.Drawing.Point(12, 114)
        Me.labelPaperSize.Name = "labelPaperSize"
        Me.labelPaperSize.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelPaperSize.Size = New System.Drawing.Size(55, 13)
        Me.labelPaperSize.TabIndex = 113
        Me.labelPaperSize.Text = "用紙サイズ"
        '
        'comboPrinter
        '
        Me.comboPrinter.BackColor = System.Drawing.Color.White
        Me.comboPrinter.Cursor = System.Windows.Forms.Cursors.Default
        Me.comboPrinter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.comboPrinter.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.comboPrinter.ForeColor = System.Drawing.SystemColors.WindowText
        Me.comboPrinter.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.comboPrinter.Location = New System.Drawing.Point(83, 59)
        Me.comboPrinter.Name = "comboPrinter"
        Me.comboPrinter.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comboPrinter.Size = New System.Drawing.Size(304, 21)
        Me.comboPrinter.TabIndex = 102
        '
        'labelPrinter
        '
        Me.labelPrinter.AutoSize = True
        Me.labelPrinter.BackColor = System.Drawing.SystemColors.Control
        Me.labelPrinter.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelPrinter.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelPrinter.Location = New System.Drawing.Point(12, 62)
        Me.labelPrinter.Name = "labelPrinter"
        Me.labelPrinter.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelPrinter.Size = New System.Drawing.Size(50, 13)
        Me.labelPrinter.TabIndex = 112
        Me.labelPrinter.Text = "プリンタ名"
        '
        'buttonOK
        '
        Me.buttonOK.AutoSize = True
        Me.buttonOK.Location = New System.Drawing.Point(225, 467)
        Me.buttonOK.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.buttonOK.Name = "buttonOK"
        Me.buttonOK.Size = New System.Drawing.Size(78, 38)
        Me.buttonOK.TabIndex = 115
        Me.buttonOK.Text = "OK"
        '
        'buttonCancel
        '
        Me.buttonCancel.AutoSize = True
        Me.buttonCancel.Location = New System.Drawing.Point(310, 467)
        Me.buttonCancel.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.buttonCancel.Name = "buttonCancel"
        Me.buttonCancel.Size = New System.Drawing.Size(78, 38)
        Me.buttonCancel.TabIndex = 116
        Me.buttonCancel.Text = "キャンセル"
        '
        'buttonProperty
        '
        Me.buttonProperty.BackColor = System.Drawing.SystemColors.Control
        Me.buttonProperty.Location = New System.Drawing.Point(82, 83)
        Me.buttonProperty.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.buttonProperty.Name = "buttonProperty"
        Me.buttonProperty.Size = New System.Drawing.Size(306, 26)
        Me.buttonProperty.TabIndex = 3
        Me.buttonProperty.Text = "プリンタのプロパティ"
        Me.buttonProperty.UseVisualStyleBackColor = False
        '
        'textPaperSize
        '
        Me.textPaperSize.BackColor = System.Drawing.SystemColors.Control
        Me.textPaperSize.Enabled = False
        Me.textPaperSize.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.textPaperSize.Location = New System.Drawing.Point(82, 111)
        Me.textPaperSize.Name = "textPaperSize"
        Me.textPaperSize.ReadOnly = True
        Me.textPaperSize.Size = New System.Drawing.Size(305, 22)
        Me.textPaperSize.TabIndex = 118
        '
        'textPaperSource
        '
        Me.textPaperSource.BackColor = System.Drawing.SystemColors.Control
        Me.textPaperSource.Enabled = False
        Me.textPaperSource.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.textPaperSource.Location = New System.Drawing.Point(82, 135)
        Me.textPaperSource.Name = "textPaperSource"
        Me.textPaperSource.ReadOnly = True
        Me.textPaperSource.Size = New System.Drawing.Size(305, 22)
        Me.textPaperSource.TabIndex = 119
        '
        'groupGridLine
        '
        Me.groupGridLine.BackColor = System.Drawing.SystemColors.Control
        Me.groupGridLine.Controls.Add(Me.labelGridUnit)
        Me.groupGridLine.Controls.Add(Me.textGridLine)
        Me.groupGridLine.ForeColor = System.Drawing.SystemColors.ControlText
        Me.groupGridLine.Location = New System.Drawing.Point(20, 457)
        Me.groupGridLine.Margin = New System.Windows.Forms.Padding(0)
        Me.groupGridLine.Name = "groupGridLine"
        Me.groupGridLine.Padding = New System.Windows.Forms.Padding(0)
        Me.groupGridLine.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.groupGridLine.Size = New System.Drawing.Size(173, 47)
        Me.groupGridLine.TabIndex = 107
        Me.groupGridLine.TabStop = False
        Me.groupGridLine.Text = "グリッド間隔"
        '
        'labelGridUnit
        '
        Me.labelGridUnit.AutoSize = True
        Me.labelGridUnit.Location = New System.Drawing.Point(111, 21)
        Me.labelGridUnit.Margin = New System.Windows.Forms.Padding(0)
        Me.labelGridUnit.Name = "labelGridUnit"
        Me.labelGridUnit.Size = New System.Drawing.Size(47, 13)
        Me.labelGridUnit.TabIndex = 36
        Me.labelGridUnit.Text = "mm単位"
        '
        'textGridLine
        '
        Me.textGridLine.AcceptsReturn = True
        Me.textGridLine.BackColor = System.Drawing.SystemColors.Window
        Me.textGridLine.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.textGridLine.ForeColor = System.Drawing.SystemColors.WindowText
        Me.textGridLine.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.textGridLine.Location = New System.Drawing.Point(46, 18)
        Me.textGridLine.MaxLength = 0
        Me.textGridLine.Name = "textGridLine"
        Me.textGridLine.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.textGridLine.Size = New System.Drawing.Size(47, 22)
        Me.textGridLine.TabIndex = 35
        Me.textGridLine.Text = "0.00"
        Me.textGridLine.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "左から右へ.png")
        Me.ImageList1.Images.SetKeyName(1, "上から下へ.png")
        '
        'textKumisu
        '
        Me.textKumisu.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.textKumisu.Location = New System.Drawing.Point(112, 122)
        Me.textKumisu.Name = "textKumisu"
        Me.textKumisu.Size = New System.Drawing.Size(51, 22)
        Me.textKumisu.TabIndex = 124
        Me.textKumisu.Text = "1"
        Me.textKumisu.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'DsPrintFormNew
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.ClientSize = New System.Drawing.Size(415, 513)
        Me.Controls.Add(Me.groupGridLine)
        Me.Controls.Add(Me.textPaperSource)
        Me.Controls.Add(Me.textPaperSize)
        Me.Controls.Add(Me.buttonProperty)
        Me.Controls.Add(Me.groupRotation)
        Me.Controls.Add(Me.groupLabel)
        Me.Controls.Add(Me.groupImposition)
        Me.Controls.Add(Me.groupMargin)
        Me.Controls.Add(Me.groupOrientation)
        Me.Controls.Add(Me.groupPaperSize)
        Me.Controls.Add(Me.labelPaperSource)
        Me.Controls.Add(Me.labelPaperSize)
        Me.Controls.Add(Me.comboPrinter)
        Me.Controls.Add(Me.labelPrinter)
        Me.Controls.Add(Me.buttonOK)
        Me.Controls.Add(Me.buttonCancel)
        Me.Controls.Add(Me.textFormName)
        Me.Controls.Add(Me.labelFormName)
        Me.Controls.Add(Me.textFormNo)
        Me.Controls.Add(Me.labelFormNo)
        Me.Font = New System.Drawing.Font("Yu Gothic UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dSPrintFormNew"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "新規書式設定"
        Me.groupRotation.ResumeLayout(False)
        Me.groupRotation.PerformLayout()
        Me.groupLabel.ResumeLayout(False)
        Me.groupLabel.PerformLayout()
        Me.groupImposition.ResumeLayout(False)
        Me.groupImposition.PerformLayout()
        CType(Me.pictureImposition, System.ComponentModel.ISupportInitialize).EndInit()
        Me.groupMargin.ResumeLayout(False)
        Me.groupMargin.PerformLayout()
        Me.groupOrientation.ResumeLayout(False)
        Me.groupOrientation.PerformLayout()
        Me.groupPaperSize.ResumeLayout(False)
        Me.groupPaperSize.PerformLayout()
        Me.groupGridLine.ResumeLayout(False)
        Me.groupGridLine.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents textFormName As System.Windows.Forms.TextBox
    Friend WithEvents labelFormName As System.Windows.Forms.Label
    Friend WithEvents textFormNo As System.Windows.Forms.TextBox
    Friend WithEvents labelFormNo As System.Windows.Forms.Label
    Public WithEvents groupRotation As System.Windows.Forms.GroupBox
    Public WithEvents radioRotation270 As System.Windows.Forms.RadioButton
    Public WithEvents radioRotation180 As System.Windows.Forms.RadioButton
    Public WithEvents radioRotation90 As System.Windows.Forms.RadioButton
    Public WithEvents radioRotation0 As System.Windows.Forms.RadioButton
    Public WithEvents groupLabel As System.Windows.Forms.GroupBox
    Public WithEvents textLabelSpacingVartical As System.Windows.Forms.TextBox
    Public WithEvents textLabelSizeHeight As System.Windows.Forms.TextBox
    Public WithEvents labelLabelSpacing As System.Windows.Forms.Label
    Public WithEvents labelLabelSize As System.Windows.Forms.Label
    Public WithEvents textLabelSpacingHorizontal As System.Windows.Forms.TextBox
    Public WithEvents labelLabelSpacingVartical As System.Windows.Forms.Label
    Public WithEvents labelLabelSpacingHorizontal As System.Windows.Forms.Label
    Public WithEvents textLabelSizeWidth As System.Windows.Forms.TextBox
    Public WithEvents labelLabelSizeHeight As System.Windows.Forms.Label
    Public WithEvents labelLabelSizeWIdth As System.Windows.Forms.Label
    Public WithEvents groupImposition As System.Windows.Forms.GroupBox
    Public WithEvents textImpositionVartical As System.Windows.Forms.TextBox
    Public WithEvents textImpositionHorizontal As System.Windows.Forms.TextBox
    Public WithEvents labelImpositionVartical As System.Windows.Forms.Label
    Public WithEvents labelImpositionHorizontal As System.Windows.Forms.Label
    Public WithEvents groupMargin As System.Windows.Forms.GroupBox
    Public WithEvents textMarginTop As System.Windows.Forms.TextBox
    Public WithEvents textMarginLeft As System.Windows.Forms.TextBox
    Public WithEvents labelMarginTop As System.Windows.Forms.Label
    Public WithEvents labelMarginLeft As System.Windows.Forms.Label
    Public WithEvents groupOrientation As System.Windows.Forms.GroupBox
    Public WithEvents radioHorizontal As System.Windows.Forms.RadioButton
    Public WithEvents radioVartical As System.Windows.Forms.RadioButton
    Public WithEvents groupPaperSize As System.Windows.Forms.GroupBox
    Public WithEvents textPaperHeight As System.Windows.Forms.TextBox
    Public WithEvents textPaperWidth As System.Windows.Forms.TextBox
    Public WithEvents labelPaperSizeHeight As System.Windows.Forms.Label
    Public WithEvents labelPaperSizeWidth As System.Windows.Forms.Label
    Public WithEvents labelPaperSource As System.Windows.Forms.Label
    Public WithEvents labelPaperSize As System.Windows.Forms.Label
    Public WithEvents comboPrinter As System.Windows.Forms.ComboBox
    Public WithEvents labelPrinter As System.Windows.Forms.Label
    Friend WithEvents buttonOK As System.Windows.Forms.Button
    Friend WithEvents buttonCancel As System.Windows.Forms.Button
    Friend WithEvents buttonProperty As System.Windows.Forms.Button
    Friend WithEvents textPaperSize As System.Windows.Forms.TextBox
    Friend WithEvents textPaperSource As System.Windows.Forms.TextBox
    Public WithEvents labelImpositionCourse As System.Windows.Forms.Label
    Public WithEvents radioTopBottom As System.Windows.Forms.RadioButton
    Public WithEvents radioLeftRight As System.Windows.Forms.RadioButton
    Friend WithEvents pictureImposition As System.Windows.Forms.PictureBox
    Friend WithEvents labelUnit As System.Windows.Forms.Label
    Public WithEvents groupGridLine As System.Windows.Forms.GroupBox
    Friend WithEvents labelGridUnit As System.Windows.Forms.Label
    Public WithEvents textGridLine As System.Windows.Forms.TextBox
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents ButtonAddPaper As System.Windows.Forms.Button
    Public WithEvents labelKumisu As System.Windows.Forms.Label
    Friend WithEvents checkKushizashi As System.Windows.Forms.CheckBox
    Friend WithEvents textKumisu As System.Windows.Forms.TextBox

End Class
