<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dSBarCode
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
        Me.buttonCancel = New System.Windows.Forms.Button()
        Me.comboItfBar = New System.Windows.Forms.ComboBox()
        Me.comboCode128St = New System.Windows.Forms.ComboBox()
        Me.comboNw7Check = New System.Windows.Forms.ComboBox()
        Me.comboJanGaid = New System.Windows.Forms.ComboBox()
        Me.FramMsg = New System.Windows.Forms.GroupBox()
        Me.textMsgHeight = New System.Windows.Forms.TextBox()
        Me.labelMsgHeight = New System.Windows.Forms.Label()
        Me.textMsgWidth = New System.Windows.Forms.TextBox()
        Me.labelMsgWidth = New System.Windows.Forms.Label()
        Me.textPostalBar = New System.Windows.Forms.TextBox()
        Me.FramElm = New System.Windows.Forms.GroupBox()
        Me.textElmWidth = New System.Windows.Forms.TextBox()
        Me.textElmParc = New System.Windows.Forms.TextBox()
        Me.labelElmWidth = New System.Windows.Forms.Label()
        Me.labelElmParc = New System.Windows.Forms.Label()
        Me.FramBar = New System.Windows.Forms.GroupBox()
        Me.textBarWidth = New System.Windows.Forms.TextBox()
        Me.textBarParc = New System.Windows.Forms.TextBox()
        Me.labelBarWidth = New System.Windows.Forms.Label()
        Me.labelBarParc = New System.Windows.Forms.Label()
        Me.textHeight = New System.Windows.Forms.TextBox()
        Me.comboCheckChar = New System.Windows.Forms.ComboBox()
        Me.comboMsgVisible = New System.Windows.Forms.ComboBox()
        Me.comboRotate = New System.Windows.Forms.ComboBox()
        Me.comboType = New System.Windows.Forms.ComboBox()
        Me.FramQR = New System.Windows.Forms.GroupBox()
        Me.comboQRVersion = New System.Windows.Forms.ComboBox()
        Me.comboQRMask = New System.Windows.Forms.ComboBox()
        Me.comboQRLevel = New System.Windows.Forms.ComboBox()
        Me.comboQRmodel = New System.Windows.Forms.ComboBox()
        Me.labelQRVersion = New System.Windows.Forms.Label()
        Me.labelQRMask = New System.Windows.Forms.Label()
        Me.labelQRLevel = New System.Windows.Forms.Label()
        Me.labelQRmodel = New System.Windows.Forms.Label()
        Me.labelItfBar = New System.Windows.Forms.Label()
        Me.labelCode128St = New System.Windows.Forms.Label()
        Me.labelUnit = New System.Windows.Forms.Label()
        Me.labelStartCD = New System.Windows.Forms.Label()
        Me.labelStopCD = New System.Windows.Forms.Label()
        Me.labelNw7Check = New System.Windows.Forms.Label()
        Me.labelJanGaid = New System.Windows.Forms.Label()
        Me.labelPostalBar = New System.Windows.Forms.Label()
        Me.labelCheckChar = New System.Windows.Forms.Label()
        Me.labelHeight = New System.Windows.Forms.Label()
        Me.labelMsgVisible = New System.Windows.Forms.Label()
        Me.labelRotate = New System.Windows.Forms.Label()
        Me.labelType = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.comboStartCD = New System.Windows.Forms.ComboBox()
        Me.comboStopCD = New System.Windows.Forms.ComboBox()
        Me.FramMsg.SuspendLayout()
        Me.FramElm.SuspendLayout()
        Me.FramBar.SuspendLayout()
        Me.FramQR.SuspendLayout()
        Me.SuspendLayout()
        '
        'buttonOK
        '
        Me.buttonOK.AutoSize = True
        Me.buttonOK.Location = New System.Drawing.Point(359, 267)
        Me.buttonOK.Name = "buttonOK"
        Me.buttonOK.Size = New System.Drawing.Size(78, 28)
        Me.buttonOK.TabIndex = 27
        Me.buttonOK.Text = "OK"
        '
        'buttonCancel
        '
        Me.buttonCancel.AutoSize = True
        Me.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.buttonCancel.Location = New System.Drawing.Point(359, 300)
        Me.buttonCancel.Name = "buttonCancel"
        Me.buttonCancel.Size = New System.Drawing.Size(78, 28)
        Me.buttonCancel.TabIndex = 28
        Me.buttonCancel.Text = "キャンセル"
        '
        'comboItfBar
        '
        Me.comboItfBar.BackColor = System.Drawing.Color.White
        Me.comboItfBar.Cursor = System.Windows.Forms.Cursors.Default
        Me.comboItfBar.ForeColor = System.Drawing.SystemColors.WindowText
        Me.comboItfBar.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.comboItfBar.Location = New System.Drawing.Point(354, 189)
        Me.comboItfBar.Name = "comboItfBar"
        Me.comboItfBar.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comboItfBar.Size = New System.Drawing.Size(76, 21)
        Me.comboItfBar.TabIndex = 20
        '
        'comboCode128St
        '
        Me.comboCode128St.BackColor = System.Drawing.Color.White
        Me.comboCode128St.Cursor = System.Windows.Forms.Cursors.Default
        Me.comboCode128St.ForeColor = System.Drawing.SystemColors.WindowText
        Me.comboCode128St.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.comboCode128St.Location = New System.Drawing.Point(131, 188)
        Me.comboCode128St.Name = "comboCode128St"
        Me.comboCode128St.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comboCode128St.Size = New System.Drawing.Size(137, 21)
        Me.comboCode128St.TabIndex = 19
        '
        'comboNw7Check
        '
        Me.comboNw7Check.BackColor = System.Drawing.Color.White
        Me.comboNw7Check.Cursor = System.Windows.Forms.Cursors.Default
        Me.comboNw7Check.ForeColor = System.Drawing.SystemColors.WindowText
        Me.comboNw7Check.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.comboNw7Check.Location = New System.Drawing.Point(153, 218)
        Me.comboNw7Check.Name = "comboNw7Check"
        Me.comboNw7Check.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comboNw7Check.Size = New System.Drawing.Size(205, 21)
        Me.comboNw7Check.TabIndex = 21
        '
        'comboJanGaid
        '
        Me.comboJanGaid.BackColor = System.Drawing.Color.White
        Me.comboJanGaid.Cursor = System.Windows.Forms.Cursors.Default
        Me.comboJanGaid.ForeColor = System.Drawing.SystemColors.WindowText
        Me.comboJanGaid.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.comboJanGaid.Location = New System.Drawing.Point(81, 158)
        Me.comboJanGaid.Name = "comboJanGaid"
        Me.comboJanGaid.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comboJanGaid.Size = New System.Drawing.Size(93, 21)
        Me.comboJanGaid.TabIndex = 15
        '
        'FramMsg
        '
        Me.FramMsg.AutoSize = True
        Me.FramMsg.BackColor = System.Drawing.SystemColors.Control
        Me.FramMsg.Controls.Add(Me.textMsgHeight)
        Me.FramMsg.Controls.Add(Me.labelMsgHeight)
        Me.FramMsg.Controls.Add(Me.textMsgWidth)
        Me.FramMsg.Controls.Add(Me.labelMsgWidth)
        Me.FramMsg.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FramMsg.Location = New System.Drawing.Point(294, 33)
        Me.FramMsg.Margin = New System.Windows.Forms.Padding(0)
        Me.FramMsg.Name = "FramMsg"
        Me.FramMsg.Padding = New System.Windows.Forms.Padding(0)
        Me.FramMsg.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FramMsg.Size = New System.Drawing.Size(134, 89)
        Me.FramMsg.TabIndex = 11
        Me.FramMsg.TabStop = False
        '
        'textMsgHeight
        '
        Me.textMsgHeight.AcceptsReturn = True
        Me.textMsgHeight.BackColor = System.Drawing.SystemColors.Window
        Me.textMsgHeight.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.textMsgHeight.ForeColor = System.Drawing.SystemColors.WindowText
        Me.textMsgHeight.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.textMsgHeight.Location = New System.Drawing.Point(82, 21)
        Me.textMsgHeight.MaxLength = 0
        Me.textMsgHeight.Name = "textMsgHeight"
        Me.textMsgHeight.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.textMsgHeight.Size = New System.Drawing.Size(41, 22)
        Me.textMsgHeight.TabIndex = 12
        Me.textMsgHeight.Text = "0.00"
        Me.textMsgHeight.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'labelMsgHeight
        '
        Me.labelMsgHeight.AutoSize = True
        Me.labelMsgHeight.BackColor = System.Drawing.SystemColors.Control
        Me.labelMsgHeight.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelMsgHeight.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelMsgHeight.Location = New System.Drawing.Point(3, 26)
        Me.labelMsgHeight.Margin = New System.Windows.Forms.Padding(0)
        Me.labelMsgHeight.Name = "labelMsgHeight"
        Me.labelMsgHeight.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelMsgHeight.Size = New System.Drawing.Size(76, 13)
        Me.labelMsgHeight.TabIndex = 39
        Me.labelMsgHeight.Text = "ﾒｯｾｰｼﾞ文字高"
        '
        'textMsgWidth
        '
        Me.textMsgWidth.AcceptsReturn = True
        Me.textMsgWidth.BackColor = System.Drawing.SystemColors.Window
        Me.textMsgWidth.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.textMsgWidth.ForeColor = System.Drawing.SystemColors.WindowText
        Me.textMsgWidth.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.textMsgWidth.Location = New System.Drawing.Point(82, 52)
        Me.textMsgWidth.Margin = New System.Windows.Forms.Padding(0)
        Me.textMsgWidth.MaxLength = 0
        Me.textMsgWidth.Name = "textMsgWidth"
        Me.textMsgWidth.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.textMsgWidth.Size = New System.Drawing.Size(41, 22)
        Me.textMsgWidth.TabIndex = 13
        Me.textMsgWidth.Text = "0.00"
        Me.textMsgWidth.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'labelMsgWidth
        '
        Me.labelMsgWidth.AutoSize = True
        Me.labelMsgWidth.BackColor = System.Drawing.SystemColors.Control
        Me.labelMsgWidth.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelMsgWidth.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelMsgWidth.Location = New System.Drawing.Point(3, 56)
        Me.labelMsgWidth.Margin = New System.Windows.Forms.Padding(0)
        Me.labelMsgWidth.Name = "labelMsgWidth"
        Me.labelMsgWidth.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelMsgWidth.Size = New System.Drawing.Size(76, 13)
        Me.labelMsgWidth.TabIndex = 72
        Me.labelMsgWidth.Text = "ﾒｯｾｰｼﾞ文字幅"
        '
        'textPostalBar
        '
        Me.textPostalBar.AcceptsReturn = True
        Me.textPostalBar.BackColor = System.Drawing.SystemColors.Window
        Me.textPostalBar.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.textPostalBar.ForeColor = System.Drawing.SystemColors.WindowText
        Me.textPostalBar.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.textPostalBar.Location = New System.Drawing.Point(300, 131)
        Me.textPostalBar.MaxLength = 0
        Me.textPostalBar.Name = "textPostalBar"
        Me.textPostalBar.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.textPostalBar.Size = New System.Drawing.Size(41, 22)
        Me.textPostalBar.TabIndex = 16
        Me.textPostalBar.Text = "8"
        Me.textPostalBar.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'FramElm
        '
        Me.FramElm.AutoSize = True
        Me.FramElm.BackColor = System.Drawing.SystemColors.Control
        Me.FramElm.Controls.Add(Me.textElmWidth)
        Me.FramElm.Controls.Add(Me.textElmParc)
        Me.FramElm.Controls.Add(Me.labelElmWidth)
        Me.FramElm.Controls.Add(Me.labelElmParc)
        Me.FramElm.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FramElm.Location = New System.Drawing.Point(187, 33)
        Me.FramElm.Name = "FramElm"
        Me.FramElm.Padding = New System.Windows.Forms.Padding(0)
        Me.FramElm.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FramElm.Size = New System.Drawing.Size(100, 89)
        Me.FramElm.TabIndex = 8
        Me.FramElm.TabStop = False
        '
        'textElmWidth
        '
        Me.textElmWidth.AcceptsReturn = True
        Me.textElmWidth.BackColor = System.Drawing.SystemColors.Window
        Me.textElmWidth.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.textElmWidth.ForeColor = System.Drawing.SystemColors.WindowText
        Me.textElmWidth.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.textElmWidth.Location = New System.Drawing.Point(53, 21)
        Me.textElmWidth.Margin = New System.Windows.Forms.Padding(0)
        Me.textElmWidth.MaxLength = 0
        Me.textElmWidth.Name = "textElmWidth"
        Me.textElmWidth.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.textElmWidth.Size = New System.Drawing.Size(41, 22)
        Me.textElmWidth.TabIndex = 9
        Me.textElmWidth.Text = "0.00"
        Me.textElmWidth.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'textElmParc
        '
        Me.textElmParc.AcceptsReturn = True
        Me.textElmParc.BackColor = System.Drawing.SystemColors.Window
        Me.textElmParc.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.textElmParc.ForeColor = System.Drawing.SystemColors.WindowText
        Me.textElmParc.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.textElmParc.Location = New System.Drawing.Point(53, 52)
        Me.textElmParc.Margin = New System.Windows.Forms.Padding(0)
        Me.textElmParc.MaxLength = 0
        Me.textElmParc.Name = "textElmParc"
        Me.textElmParc.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.textElmParc.Size = New System.Drawing.Size(41, 22)
        Me.textElmParc.TabIndex = 10
        Me.textElmParc.Text = "250"
        Me.textElmParc.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'labelElmWidth
        '
        Me.labelElmWidth.AutoSize = True
        Me.labelElmWidth.BackColor = System.Drawing.SystemColors.Control
        Me.labelElmWidth.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelElmWidth.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelElmWidth.Location = New System.Drawing.Point(4, 26)
        Me.labelElmWidth.Margin = New System.Windows.Forms.Padding(0)
        Me.labelElmWidth.Name = "labelElmWidth"
        Me.labelElmWidth.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelElmWidth.Size = New System.Drawing.Size(48, 13)
        Me.labelElmWidth.TabIndex = 36
        Me.labelElmWidth.Text = "ｴﾚﾒﾝﾄ幅"
        '
        'labelElmParc
        '
        Me.labelElmParc.AutoSize = True
        Me.labelElmParc.BackColor = System.Drawing.SystemColors.Control
        Me.labelElmParc.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelElmParc.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelElmParc.Location = New System.Drawing.Point(4, 56)
        Me.labelElmParc.Margin = New System.Windows.Forms.Padding(0)
        Me.labelElmParc.Name = "labelElmParc"
        Me.labelElmParc.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelElmParc.Size = New System.Drawing.Size(40, 13)
        Me.labelElmParc.TabIndex = 35
        Me.labelElmParc.Text = "細太比"
        '
        'FramBar
        '
        Me.FramBar.AutoSize = True
        Me.FramBar.BackColor = System.Drawing.SystemColors.Control
        Me.FramBar.Controls.Add(Me.textBarWidth)
        Me.FramBar.Controls.Add(Me.textBarParc)
        Me.FramBar.Controls.Add(Me.labelBarWidth)
        Me.FramBar.Controls.Add(Me.labelBarParc)
        Me.FramBar.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FramBar.Location = New System.Drawing.Point(87, 33)
        Me.FramBar.Name = "FramBar"
        Me.FramBar.Padding = New System.Windows.Forms.Padding(0)
        Me.FramBar.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FramBar.Size = New System.Drawing.Size(93, 89)
        Me.FramBar.TabIndex = 5
        Me.FramBar.TabStop = False
        '
        'textBarWidth
        '
        Me.textBarWidth.AcceptsReturn = True
        Me.textBarWidth.BackColor = System.Drawing.SystemColors.Window
        Me.textBarWidth.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.textBarWidth.ForeColor = System.Drawing.SystemColors.WindowText
        Me.textBarWidth.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.textBarWidth.Location = New System.Drawing.Point(46, 21)
        Me.textBarWidth.Margin = New System.Windows.Forms.Padding(0)
        Me.textBarWidth.MaxLength = 0
        Me.textBarWidth.Name = "textBarWidth"
        Me.textBarWidth.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.textBarWidth.Size = New System.Drawing.Size(41, 22)
        Me.textBarWidth.TabIndex = 6
        Me.textBarWidth.Text = "0.00"
        Me.textBarWidth.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'textBarParc
        '
        Me.textBarParc.AcceptsReturn = True
        Me.textBarParc.BackColor = System.Drawing.SystemColors.Window
        Me.textBarParc.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.textBarParc.ForeColor = System.Drawing.SystemColors.WindowText
        Me.textBarParc.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.textBarParc.Location = New System.Drawing.Point(46, 52)
        Me.textBarParc.Margin = New System.Windows.Forms.Padding(0)
        Me.textBarParc.MaxLength = 0
        Me.textBarParc.Name = "textBarParc"
        Me.textBarParc.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.textBarParc.Size = New System.Drawing.Size(41, 22)
        Me.textBarParc.TabIndex = 7
        Me.textBarParc.Text = "100"
        Me.textBarParc.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'labelBarWidth
        '
        Me.labelBarWidth.AutoSize = True
        Me.labelBarWidth.BackColor = System.Drawing.SystemColors.Control
        Me.labelBarWidth.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelBarWidth.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelBarWidth.Location = New System.Drawing.Point(4, 26)
        Me.labelBarWidth.Margin = New System.Windows.Forms.Padding(0)
        Me.labelBarWidth.Name = "labelBarWidth"
        Me.labelBarWidth.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelBarWidth.Size = New System.Drawing.Size(40, 13)
        Me.labelBarWidth.TabIndex = 33
        Me.labelBarWidth.Text = "領域幅"
        '
        'labelBarParc
        '
        Me.labelBarParc.AutoSize = True
        Me.labelBarParc.BackColor = System.Drawing.SystemColors.Control
        Me.labelBarParc.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelBarParc.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelBarParc.Location = New System.Drawing.Point(4, 56)
        Me.labelBarParc.Margin = New System.Windows.Forms.Padding(0)
        Me.labelBarParc.Name = "labelBarParc"
        Me.labelBarParc.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelBarParc.Size = New System.Drawing.Size(40, 13)
        Me.labelBarParc.TabIndex = 32
        Me.labelBarParc.Text = "細太比"
        '
        'textHeight
        '
        Me.textHeight.AcceptsReturn = True
        Me.textHeight.BackColor = System.Drawing.SystemColors.Window
        Me.textHeight.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.textHeight.ForeColor = System.Drawing.SystemColors.WindowText
        Me.textHeight.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.textHeight.Location = New System.Drawing.Point(39, 55)
        Me.textHeight.MaxLength = 0
        Me.textHeight.Name = "textHeight"
        Me.textHeight.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.textHeight.Size = New System.Drawing.Size(41, 22)
        Me.textHeight.TabIndex = 4
        Me.textHeight.Text = "0.00"
        Me.textHeight.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'comboCheckChar
        '
        Me.comboCheckChar.BackColor = System.Drawing.Color.White
        Me.comboCheckChar.Cursor = System.Windows.Forms.Cursors.Default
        Me.comboCheckChar.ForeColor = System.Drawing.SystemColors.WindowText
        Me.comboCheckChar.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.comboCheckChar.Location = New System.Drawing.Point(332, 12)
        Me.comboCheckChar.Name = "comboCheckChar"
        Me.comboCheckChar.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comboCheckChar.Size = New System.Drawing.Size(96, 21)
        Me.comboCheckChar.TabIndex = 3
        '
        'comboMsgVisible
        '
        Me.comboMsgVisible.BackColor = System.Drawing.Color.White
        Me.comboMsgVisible.Cursor = System.Windows.Forms.Cursors.Default
        Me.comboMsgVisible.ForeColor = System.Drawing.SystemColors.WindowText
        Me.comboMsgVisible.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.comboMsgVisible.Location = New System.Drawing.Point(81, 129)
        Me.comboMsgVisible.Name = "comboMsgVisible"
        Me.comboMsgVisible.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comboMsgVisible.Size = New System.Drawing.Size(93, 21)
        Me.comboMsgVisible.TabIndex = 14
        '
        'comboRotate
        '
        Me.comboRotate.BackColor = System.Drawing.Color.White
        Me.comboRotate.Cursor = System.Windows.Forms.Cursors.Default
        Me.comboRotate.ForeColor = System.Drawing.SystemColors.WindowText
        Me.comboRotate.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.comboRotate.Location = New System.Drawing.Point(182, 12)
        Me.comboRotate.Name = "comboRotate"
        Me.comboRotate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comboRotate.Size = New System.Drawing.Size(75, 21)
        Me.comboRotate.TabIndex = 2
        '
        'comboType
        '
        Me.comboType.BackColor = System.Drawing.Color.White
        Me.comboType.Cursor = System.Windows.Forms.Cursors.Default
        Me.comboType.ForeColor = System.Drawing.SystemColors.WindowText
        Me.comboType.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.comboType.Location = New System.Drawing.Point(39, 11)
        Me.comboType.Name = "comboType"
        Me.comboType.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comboType.Size = New System.Drawing.Size(100, 21)
        Me.comboType.TabIndex = 1
        '
        'FramQR
        '
        Me.FramQR.AutoSize = True
        Me.FramQR.BackColor = System.Drawing.SystemColors.Control
        Me.FramQR.Controls.Add(Me.comboQRVersion)
        Me.FramQR.Controls.Add(Me.comboQRMask)
        Me.FramQR.Controls.Add(Me.comboQRLevel)
        Me.FramQR.Controls.Add(Me.comboQRmodel)
        Me.FramQR.Controls.Add(Me.labelQRVersion)
        Me.FramQR.Controls.Add(Me.labelQRMask)
        Me.FramQR.Controls.Add(Me.labelQRLevel)
        Me.FramQR.Controls.Add(Me.labelQRmodel)
        Me.FramQR.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FramQR.Location = New System.Drawing.Point(11, 242)
        Me.FramQR.Margin = New System.Windows.Forms.Padding(0)
        Me.FramQR.Name = "FramQR"
        Me.FramQR.Padding = New System.Windows.Forms.Padding(0)
        Me.FramQR.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FramQR.Size = New System.Drawing.Size(337, 88)
        Me.FramQR.TabIndex = 22
        Me.FramQR.TabStop = False
        '
        'comboQRVersion
        '
        Me.comboQRVersion.BackColor = System.Drawing.Color.White
        Me.comboQRVersion.Cursor = System.Windows.Forms.Cursors.Default
        Me.comboQRVersion.ForeColor = System.Drawing.SystemColors.WindowText
        Me.comboQRVersion.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.comboQRVersion.Location = New System.Drawing.Point(61, 52)
        Me.comboQRVersion.Margin = New System.Windows.Forms.Padding(0)
        Me.comboQRVersion.Name = "comboQRVersion"
        Me.comboQRVersion.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comboQRVersion.Size = New System.Drawing.Size(96, 21)
        Me.comboQRVersion.TabIndex = 25
        '
        'comboQRMask
        '
        Me.comboQRMask.BackColor = System.Drawing.Color.White
        Me.comboQRMask.Cursor = System.Windows.Forms.Cursors.Default
        Me.comboQRMask.ForeColor = System.Drawing.SystemColors.WindowText
        Me.comboQRMask.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.comboQRMask.Location = New System.Drawing.Point(231, 52)
        Me.comboQRMask.Margin = New System.Windows.Forms.Padding(0)
        Me.comboQRMask.Name = "comboQRMask"
        Me.comboQRMask.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comboQRMask.Size = New System.Drawing.Size(96, 21)
        Me.comboQRMask.TabIndex = 26
        '
        'comboQRLevel
        '
        Me.comboQRLevel.BackColor = System.Drawing.Color.White
        Me.comboQRLevel.Cursor = System.Windows.Forms.Cursors.Default
        Me.comboQRLevel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.comboQRLevel.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.comboQRLevel.Location = New System.Drawing.Point(231, 20)
        Me.comboQRLevel.Margin = New System.Windows.Forms.Padding(0)
        Me.comboQRLevel.Name = "comboQRLevel"
        Me.comboQRLevel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comboQRLevel.Size = New System.Drawing.Size(96, 21)
        Me.comboQRLevel.TabIndex = 24
        '
        'comboQRmodel
        '
        Me.comboQRmodel.BackColor = System.Drawing.Color.White
        Me.comboQRmodel.Cursor = System.Windows.Forms.Cursors.Default
        Me.comboQRmodel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.comboQRmodel.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.comboQRmodel.Location = New System.Drawing.Point(61, 21)
        Me.comboQRmodel.Margin = New System.Windows.Forms.Padding(0)
        Me.comboQRmodel.Name = "comboQRmodel"
        Me.comboQRmodel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comboQRmodel.Size = New System.Drawing.Size(96, 21)
        Me.comboQRmodel.TabIndex = 23
        '
        'labelQRVersion
        '
        Me.labelQRVersion.AutoSize = True
        Me.labelQRVersion.BackColor = System.Drawing.SystemColors.Control
        Me.labelQRVersion.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelQRVersion.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelQRVersion.Location = New System.Drawing.Point(8, 56)
        Me.labelQRVersion.Margin = New System.Windows.Forms.Padding(0)
        Me.labelQRVersion.Name = "labelQRVersion"
        Me.labelQRVersion.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelQRVersion.Size = New System.Drawing.Size(49, 13)
        Me.labelQRVersion.TabIndex = 52
        Me.labelQRVersion.Text = "ﾊﾞｰｼﾞｮﾝ"
        '
        'labelQRMask
        '
        Me.labelQRMask.AutoSize = True
        Me.labelQRMask.BackColor = System.Drawing.SystemColors.Control
        Me.labelQRMask.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelQRMask.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelQRMask.Location = New System.Drawing.Point(177, 56)
        Me.labelQRMask.Margin = New System.Windows.Forms.Padding(0)
        Me.labelQRMask.Name = "labelQRMask"
        Me.labelQRMask.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelQRMask.Size = New System.Drawing.Size(55, 13)
        Me.labelQRMask.TabIndex = 48
        Me.labelQRMask.Text = "ﾏｽｸﾊﾟﾀｰﾝ"
        '
        'labelQRLevel
        '
        Me.labelQRLevel.AutoSize = True
        Me.labelQRLevel.BackColor = System.Drawing.SystemColors.Control
        Me.labelQRLevel.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelQRLevel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelQRLevel.Location = New System.Drawing.Point(177, 26)
        Me.labelQRLevel.Margin = New System.Windows.Forms.Padding(0)
        Me.labelQRLevel.Name = "labelQRLevel"
        Me.labelQRLevel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelQRLevel.Size = New System.Drawing.Size(53, 13)
        Me.labelQRLevel.TabIndex = 47
        Me.labelQRLevel.Text = "訂正ﾚﾍﾞﾙ"
        '
        'labelQRmodel
        '
        Me.labelQRmodel.AutoSize = True
        Me.labelQRmodel.BackColor = System.Drawing.SystemColors.Control
        Me.labelQRmodel.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelQRmodel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelQRmodel.Location = New System.Drawing.Point(9, 26)
        Me.labelQRmodel.Margin = New System.Windows.Forms.Padding(0)
        Me.labelQRmodel.Name = "labelQRmodel"
        Me.labelQRmodel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelQRmodel.Size = New System.Drawing.Size(46, 13)
        Me.labelQRmodel.TabIndex = 46
        Me.labelQRmodel.Text = "QRﾓﾃﾞﾙ"
        '
        'labelItfBar
        '
        Me.labelItfBar.AutoSize = True
        Me.labelItfBar.BackColor = System.Drawing.SystemColors.Control
        Me.labelItfBar.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelItfBar.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelItfBar.Location = New System.Drawing.Point(285, 192)
        Me.labelItfBar.Name = "labelItfBar"
        Me.labelItfBar.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelItfBar.Size = New System.Drawing.Size(63, 13)
        Me.labelItfBar.TabIndex = 84
        Me.labelItfBar.Text = "ITFﾍﾞｱﾗﾊﾞｰ"
        '
        'labelCode128St
        '
        Me.labelCode128St.AutoSize = True
        Me.labelCode128St.BackColor = System.Drawing.SystemColors.Control
        Me.labelCode128St.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelCode128St.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelCode128St.Location = New System.Drawing.Point(11, 192)
        Me.labelCode128St.Name = "labelCode128St"
        Me.labelCode128St.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelCode128St.Size = New System.Drawing.Size(116, 13)
        Me.labelCode128St.TabIndex = 83
        Me.labelCode128St.Text = "Code128ｽﾀｰﾄｺｰﾄﾞｾｯﾄ"
        '
        'labelUnit
        '
        Me.labelUnit.AutoSize = True
        Me.labelUnit.BackColor = System.Drawing.SystemColors.Control
        Me.labelUnit.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelUnit.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelUnit.Location = New System.Drawing.Point(383, 226)
        Me.labelUnit.Name = "labelUnit"
        Me.labelUnit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelUnit.Size = New System.Drawing.Size(47, 13)
        Me.labelUnit.TabIndex = 82
        Me.labelUnit.Text = "mm単位"
        '
        'labelStartCD
        '
        Me.labelStartCD.AutoSize = True
        Me.labelStartCD.BackColor = System.Drawing.SystemColors.Control
        Me.labelStartCD.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelStartCD.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelStartCD.Location = New System.Drawing.Point(196, 163)
        Me.labelStartCD.Name = "labelStartCD"
        Me.labelStartCD.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelStartCD.Size = New System.Drawing.Size(55, 13)
        Me.labelStartCD.TabIndex = 80
        Me.labelStartCD.Text = "ｽﾀｰﾄｺｰﾄﾞ"
        '
        'labelStopCD
        '
        Me.labelStopCD.AutoSize = True
        Me.labelStopCD.BackColor = System.Drawing.SystemColors.Control
        Me.labelStopCD.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelStopCD.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelStopCD.Location = New System.Drawing.Point(306, 163)
        Me.labelStopCD.Name = "labelStopCD"
        Me.labelStopCD.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelStopCD.Size = New System.Drawing.Size(61, 13)
        Me.labelStopCD.TabIndex = 79
        Me.labelStopCD.Text = "ｽﾄｯﾌﾟｺｰﾄﾞ"
        '
        'labelNw7Check
        '
        Me.labelNw7Check.AutoSize = True
        Me.labelNw7Check.BackColor = System.Drawing.SystemColors.Control
        Me.labelNw7Check.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelNw7Check.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelNw7Check.Location = New System.Drawing.Point(11, 221)
        Me.labelNw7Check.Name = "labelNw7Check"
        Me.labelNw7Check.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelNw7Check.Size = New System.Drawing.Size(139, 13)
        Me.labelNw7Check.TabIndex = 78
        Me.labelNw7Check.Text = "NW-7ﾁｪｯｸﾃﾞｼﾞｯﾄ計算方法"
        '
        'labelJanGaid
        '
        Me.labelJanGaid.AutoSize = True
        Me.labelJanGaid.BackColor = System.Drawing.SystemColors.Control
        Me.labelJanGaid.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelJanGaid.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelJanGaid.Location = New System.Drawing.Point(8, 163)
        Me.labelJanGaid.Name = "labelJanGaid"
        Me.labelJanGaid.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelJanGaid.Size = New System.Drawing.Size(74, 13)
        Me.labelJanGaid.TabIndex = 77
        Me.labelJanGaid.Text = "JANｶﾞｲﾄﾞﾊﾞｰ"
        '
        'labelPostalBar
        '
        Me.labelPostalBar.AutoSize = True
        Me.labelPostalBar.BackColor = System.Drawing.SystemColors.Control
        Me.labelPostalBar.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelPostalBar.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelPostalBar.Location = New System.Drawing.Point(196, 134)
        Me.labelPostalBar.Name = "labelPostalBar"
        Me.labelPostalBar.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelPostalBar.Size = New System.Drawing.Size(103, 13)
        Me.labelPostalBar.TabIndex = 75
        Me.labelPostalBar.Text = "ｶｽﾀﾏﾊﾞｰｺｰﾄﾞﾎﾟｲﾝﾄ"
        '
        'labelCheckChar
        '
        Me.labelCheckChar.AutoSize = True
        Me.labelCheckChar.BackColor = System.Drawing.SystemColors.Control
        Me.labelCheckChar.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelCheckChar.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelCheckChar.Location = New System.Drawing.Point(263, 14)
        Me.labelCheckChar.Name = "labelCheckChar"
        Me.labelCheckChar.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelCheckChar.Size = New System.Drawing.Size(67, 13)
        Me.labelCheckChar.TabIndex = 71
        Me.labelCheckChar.Text = "ﾁｪｯｸﾃﾞｼﾞｯﾄ"
        '
        'labelHeight
        '
        Me.labelHeight.AutoSize = True
        Me.labelHeight.BackColor = System.Drawing.SystemColors.Control
        Me.labelHeight.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelHeight.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelHeight.Location = New System.Drawing.Point(8, 59)
        Me.labelHeight.Name = "labelHeight"
        Me.labelHeight.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelHeight.Size = New System.Drawing.Size(25, 13)
        Me.labelHeight.TabIndex = 70
        Me.labelHeight.Text = "高さ"
        '
        'labelMsgVisible
        '
        Me.labelMsgVisible.AutoSize = True
        Me.labelMsgVisible.BackColor = System.Drawing.SystemColors.Control
        Me.labelMsgVisible.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelMsgVisible.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelMsgVisible.Location = New System.Drawing.Point(8, 134)
        Me.labelMsgVisible.Name = "labelMsgVisible"
        Me.labelMsgVisible.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelMsgVisible.Size = New System.Drawing.Size(65, 13)
        Me.labelMsgVisible.TabIndex = 69
        Me.labelMsgVisible.Text = "ﾒｯｾｰｼﾞ表示"
        '
        'labelRotate
        '
        Me.labelRotate.AutoSize = True
        Me.labelRotate.BackColor = System.Drawing.SystemColors.Control
        Me.labelRotate.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelRotate.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelRotate.Location = New System.Drawing.Point(150, 14)
        Me.labelRotate.Name = "labelRotate"
        Me.labelRotate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelRotate.Size = New System.Drawing.Size(32, 13)
        Me.labelRotate.TabIndex = 68
        Me.labelRotate.Text = "回転 "
        '
        'labelType
        '
        Me.labelType.AutoSize = True
        Me.labelType.BackColor = System.Drawing.SystemColors.Control
        Me.labelType.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelType.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelType.Location = New System.Drawing.Point(3, 14)
        Me.labelType.Name = "labelType"
        Me.labelType.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelType.Size = New System.Drawing.Size(31, 13)
        Me.labelType.TabIndex = 67
        Me.labelType.Text = "タイプ"
        '
        'comboStartCD
        '
        Me.comboStartCD.BackColor = System.Drawing.Color.White
        Me.comboStartCD.Cursor = System.Windows.Forms.Cursors.Default
        Me.comboStartCD.ForeColor = System.Drawing.SystemColors.WindowText
        Me.comboStartCD.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.comboStartCD.Location = New System.Drawing.Point(250, 159)
        Me.comboStartCD.Name = "comboStartCD"
        Me.comboStartCD.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comboStartCD.Size = New System.Drawing.Size(44, 21)
        Me.comboStartCD.TabIndex = 85
        '
        'comboStopCD
        '
        Me.comboStopCD.BackColor = System.Drawing.Color.White
        Me.comboStopCD.Cursor = System.Windows.Forms.Cursors.Default
        Me.comboStopCD.ForeColor = System.Drawing.SystemColors.WindowText
        Me.comboStopCD.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.comboStopCD.Location = New System.Drawing.Point(372, 159)
        Me.comboStopCD.Name = "comboStopCD"
        Me.comboStopCD.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comboStopCD.Size = New System.Drawing.Size(44, 21)
        Me.comboStopCD.TabIndex = 86
        '
        'dSBarCode
        '
        Me.AcceptButton = Me.buttonOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.CancelButton = Me.buttonCancel
        Me.ClientSize = New System.Drawing.Size(452, 345)
        Me.Controls.Add(Me.comboNw7Check)
        Me.Controls.Add(Me.comboStopCD)
        Me.Controls.Add(Me.comboStartCD)
        Me.Controls.Add(Me.comboItfBar)
        Me.Controls.Add(Me.comboCode128St)
        Me.Controls.Add(Me.comboJanGaid)
        Me.Controls.Add(Me.FramMsg)
        Me.Controls.Add(Me.textPostalBar)
        Me.Controls.Add(Me.FramElm)
        Me.Controls.Add(Me.FramBar)
        Me.Controls.Add(Me.textHeight)
        Me.Controls.Add(Me.comboCheckChar)
        Me.Controls.Add(Me.comboMsgVisible)
        Me.Controls.Add(Me.comboRotate)
        Me.Controls.Add(Me.comboType)
        Me.Controls.Add(Me.FramQR)
        Me.Controls.Add(Me.labelItfBar)
        Me.Controls.Add(Me.labelCode128St)
        Me.Controls.Add(Me.labelUnit)
        Me.Controls.Add(Me.labelStartCD)
        Me.Controls.Add(Me.labelStopCD)
        Me.Controls.Add(Me.labelNw7Check)
        Me.Controls.Add(Me.labelJanGaid)
        Me.Controls.Add(Me.labelPostalBar)
        Me.Controls.Add(Me.labelCheckChar)
        Me.Controls.Add(Me.labelHeight)
        Me.Controls.Add(Me.labelMsgVisible)
        Me.Controls.Add(Me.labelRotate)
        Me.Controls.Add(Me.labelType)
        Me.Controls.Add(Me.buttonOK)
        Me.Controls.Add(Me.buttonCancel)
        Me.Font = New System.Drawing.Font("Yu Gothic UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dSBarCode"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "バーコード設定"
        Me.FramMsg.ResumeLayout(False)
        Me.FramMsg.PerformLayout()
        Me.FramElm.ResumeLayout(False)
        Me.FramElm.PerformLayout()
        Me.FramBar.ResumeLayout(False)
        Me.FramBar.PerformLayout()
        Me.FramQR.ResumeLayout(False)
        Me.FramQR.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents buttonOK As Button
    Friend WithEvents buttonCancel As Button
    Public WithEvents comboItfBar As ComboBox
    Public WithEvents comboCode128St As ComboBox
    Public WithEvents comboNw7Check As ComboBox
    Public WithEvents comboJanGaid As ComboBox
    Public WithEvents FramMsg As GroupBox
    Public WithEvents textMsgHeight As TextBox
    Public WithEvents labelMsgHeight As Label
    Public WithEvents textPostalBar As TextBox
    Public WithEvents FramElm As GroupBox
    Public WithEvents textElmWidth As TextBox
    Public WithEvents textElmParc As TextBox
    Public WithEvents labelElmWidth As Label
    Public WithEvents labelElmParc As Label
    Public WithEvents FramBar As GroupBox
    Public WithEvents textBarWidth As TextBox
    Public WithEvents textBarParc As TextBox
    Public WithEvents labelBarWidth As Label
    Public WithEvents labelBarParc As Label
    Public WithEvents textMsgWidth As TextBox
    Public WithEvents textHeight As TextBox
    Public WithEvents comboCheckChar As ComboBox
    Public WithEvents comboMsgVisible As ComboBox
    Public WithEvents comboRotate As ComboBox
    Public WithEvents comboType As ComboBox
    Public WithEvents FramQR As GroupBox
    Public WithEvents comboQRVersion As ComboBox
    Public WithEvents comboQRMask As ComboBox
    Public WithEvents comboQRLevel As ComboBox
    Public WithEvents comboQRmodel As ComboBox
    Public WithEvents labelQRVersion As Label
    Public WithEvents labelQRMask As Label
    Public WithEvents labelQRLevel As Label
    Public WithEvents labelQRmodel As Label
    Public WithEvents labelItfBar As Label
    Public WithEvents labelCode128St As Label
    Public WithEvents labelUnit As Label
    Public WithEvents labelStartCD As Label
    Public WithEvents labelStopCD As Label
    Public WithEvents labelNw7Check As Label
    Public WithEvents labelJanGaid As Label
    Public WithEvents labelPostalBar As Label
    Public WithEvents labelMsgWidth As Label
    Public WithEvents labelCheckChar As Label
    Public WithEvents labelHeight As Label
    Public WithEvents labelMsgVisible As Label
    Public WithEvents labelRotate As Label
    Public WithEvents labelType As Label
    Public WithEvents ToolTip1 As ToolTip
    Public WithEvents comboStartCD As ComboBox
    Public WithEvents comboStopCD As ComboBox
End Class
