' Shows one record of a shared work table on a card-style MDI child form, using controls that a
' layout helper builds at load time, and lets the user edit the record and move between records.
' Load picks a custom or a default layout and builds the menu strip for the current menu code. It
' then fills each box from the current row, or blanks the boxes for a new record, and only then
' attaches event handlers to the generated controls according to their type name. Each control's
' Tag holds an index into PD_CARD_CONTROL; the entry handler stores it in SIntActiveControlID, and
' the key and validation handlers read it. Holding Ctrl swaps the active box's IME mode and, on
' MS0101, the menu strip, and releasing Ctrl restores both. Re-enabling the form and closing it
' run follow-up routines chosen by PD_SYORI.sMenuRet.
Imports System.ComponentModel

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class FRCard
    Inherits System.Windows.Forms.Form
    Public ToolTip1 As System.Windows.Forms.ToolTip
    ''' <summary>
    ''' When True, re-enabling the form only runs SRetSearch and skips the dispatch on the menu
    ''' code.
    ''' </summary>
    Public Property CustomSearch As Boolean = False

    Public CustomForm As Form = Nothing
    ''' <summary>
    ''' Stays -1 until a check box or combo box is entered, because CtlBox_Enter is the only shown
    ''' writer. The KeyPress and combo Validating handlers do nothing while it is negative.
    ''' </summary>
    Dim SIntActiveControlID As Integer = -1
    ''' <summary>
    ''' Set on the first Ctrl KeyDown so that auto-repeated KeyDown events while Ctrl is held are
    ''' ignored; cleared on Ctrl release and after any Ctrl+F-key command.
    ''' </summary>
    Dim SBolCtlDown As Boolean = False
    Dim SBolTextBoxChange As Boolean = False
    Dim SBolSupportIn As Boolean = False

    Dim FrmR As New DrReference
    Dim FrmL As New FRLines
    Dim SMsg As basXML.PD_XML_MSGBOX_TYPE = Nothing
    ''' <summary>
    ''' When False, Enter/Up/Down inside a grid cell editor sends the cursor back to the first
    ''' visible cell of row 0. When True, it is reset to False and the key moves on instead.
    ''' </summary>
    Dim SBolGridLast As Boolean
    Dim SBolPaintCheck As Boolean = False
    ''' <summary>
    ''' Holds the active box's own IME mode while Ctrl is held; NoControl means nothing is saved,
    ''' which lets KeyDown save and KeyUp restore exactly once per press.
    ''' </summary>
    Dim SImeMode As System.Windows.Forms.ImeMode = Windows.Forms.ImeMode.NoControl
    Dim SBolMove As Boolean = False
    ''' <summary>
    ''' True only when the custom layout path was taken in Load.
    ''' </summary>
    Dim SBolForm As Boolean = False
    ''' <summary>
    ''' Index of the first grid column that is not hidden, found in Load. The check there only
    ''' replaces 0, so the first visible column found wins.
    ''' </summary>
    Dim SIntGridFirstCol As Integer = 0
    Dim SIntTab As Integer = -1

#Region " インデックス"
    ''' <summary>
    ''' Scratch index shared by the handlers; TextBox_KeyPress uses it for the Tag of the box that
    ''' sent the key.
    ''' </summary>
    Dim I As Integer
    Dim II As Integer

    Dim IEnd_i As Integer  'For, With文のBaseインデックス
    Dim IEnd_ii As Integer  'For, With文のBaseインデックス

#End Region
#Region " 文字列バッファー＆フラグ"
    Dim SStrControlName As String

#End Region

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()

        ' この呼び出しは Windows フォーム デザイナで必要です。
        InitializeComponent()
        ' Parent and main window are set up before Load runs; Load assigns MdiParent again.
        Me.MdiParent = FMMain
        FMMain.Show()

    End Sub
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If components IsNot Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'FRCard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(470, 277)
        Me.ControlBox = False
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(3, 69)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FRCard"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.WindowsDefaultBounds
        Me.ResumeLayout(False)

    End Sub
    Private Sub CtlBox_Enter(sender As Object, e As EventArgs)

        ' Tag must hold a number, or the conversion throws. Load attaches this handler to
        ' check-style text boxes and to combo boxes.
        SIntActiveControlID = CType(CType(sender, Control).Tag, Integer)

        If TypeOf sender Is TextBox Then
            With CType(sender, TextBox)
                ' The box's own ImeMode is reapplied through its window handle on every entry.
                BasForm.PS_CHANGEIMEMODE(.Handle, .ImeMode, True)
            End With
        ElseIf TypeOf sender Is ComboBox Then
            With CType(sender, ComboBox)
                BasForm.PS_CHANGEIMEMODE(.Handle, .ImeMode, True)
            End With
        End If
    End Sub

    Private Sub ComboBox_Validating(sender As Object, e As CancelEventArgs)
        ' Nothing is truncated until a tagged box has been entered.
        If SIntActiveControlID < 0 Then Exit Sub
        With CType(sender, ComboBox)
            If .Tag Is Nothing Then Exit Sub
            ' Cuts the text with PF_STRINGMID2, starting at position 1 and limited by MaxLength,
            ' so text typed or pasted past the limit is shortened when focus leaves.
            .Text = basKeisan.PF_STRINGMID2(.Text, 1, .MaxLength)
        End With
    End Sub
    ''' <summary>
    ''' Check-style text boxes toggle between a check mark and empty text on each click. Load shows
    ''' the mark when the stored field reads "True".
    ''' </summary>
    Private Sub CtlCheckBox_Click(sender As Object, e As EventArgs)
        With CType(sender, TextBox)
            If .Text = "" Then
                .Text = "✔"
            Else
                .Text = ""
            End If
        End With
    End Sub

    '''<summary>
    ''' 【機能】 カード画面にて、文字列の制限を行う
    '''</summary>
    Private Sub TextBox_KeyPress(sender As Object, e As KeyPressEventArgs)
        ' PF_KEYPRESS returns True for a character that the given mode rejects, and setting
        ' Handled drops that key. Mask values other than 1 to 4 accept every key.
        If SIntActiveControlID < 0 Then Exit Sub
        ' The Tag index selects this box's entry in PD_CARD_CONTROL, which carries its input mask.
        I = CType(sender, CS_MaxByteTextBox).Tag
        Select Case PD_CARD_CONTROL(I).sINPUTMASK
            Case 1, 4 '全角限定
                If BasForm.PF_KEYPRESS(2, e.KeyChar) Then e.Handled = True
            Case 2 '半角限定
                If BasForm.PF_KEYPRESS(3, e.KeyChar) Then e.Handled = True
            Case 3 '数字限定
                If BasForm.PF_KEYPRESS(4, e.KeyChar) Then e.Handled = True
        End Select
    End Sub

    Private Sub FRCard_EnabledChanged(sender As Object, e As EventArgs) Handles Me.EnabledChanged
        ' Only the change to enabled does anything; disabling the form is ignored.
        If CType(sender, Form).Enabled = True Then
            FMMain.FncMenu.Enabled = True

            If CustomSearch Then
                SRetSearch()
                Exit Sub
            End If
            Select Case PD_SYORI.sMenuRet
                ' Closed after the window that gave the card back (明細 FRLines) has gone: Mono throws when the card
                ' disposes inside the closing of the MDI window it owns.
                Case "MM0101" : BeginInvoke(New MethodInvoker(AddressOf SRetClose))
                ' MS0102 reacts to re-enabling with SRetReserve, and other menu codes do nothing
                ' here.
                Case "MS0102" : SRetReserve()
            End Select

        End If
    End Sub

    Private Sub FRCard_KeyUp(Sender As Object, e As KeyEventArgs) Handles Me.KeyUp
        ' Only the Ctrl release is handled here; the menu change applies only on the MS0101 screen.
        Select Case e.KeyCode
            Case Keys.ControlKey
                e.Handled = True

                Dim SText As TextBox
                Dim sCom As ComboBox
                ' Restores the mode saved on Ctrl down and clears the saved value, so that the
                ' next Ctrl press saves the current mode again.
                If SImeMode <> Windows.Forms.ImeMode.NoControl Then
                    If TypeOf Me.ActiveControl Is TextBox Then
                        SText = Me.ActiveControl
                        SText.ImeMode = SImeMode
                        SImeMode = Windows.Forms.ImeMode.NoControl
                        SText = Nothing
                    ElseIf TypeOf Me.ActiveControl Is ComboBox Then
                        sCom = Me.ActiveControl
                        sCom.ImeMode = SImeMode
                        SImeMode = Windows.Forms.ImeMode.NoControl
                        sCom = Nothing
                    End If
                End If

                Select Case PD_SYORI.sMenuRet

                    Case "MS0101"
                        SGetMenuStrip("SearchStandard")

                End Select
                ' Released so that the next Ctrl press is processed again.
                SBolCtlDown = False
        End Select
    End Sub

    ''' <summary>
    ''' KeyPreview is True, so these keys reach the form before the focused control.
    ''' </summary>
    Private Sub FRCard_KeyDown(Sender As Object, e As KeyEventArgs) Handles Me.KeyDown

        Try
            Select Case e.KeyCode
                Case Keys.PageUp
                    e.Handled = True
                    ' PageUp passes False and PageDown passes True to SRetRecodeMove.
                    SRetRecodeMove(False)
                Case Keys.PageDown
                    e.Handled = True
                    SRetRecodeMove(True)
                Case Keys.ControlKey
                    e.Handled = True
                    ' Ignores the repeated KeyDown events that arrive while Ctrl stays held.
                    If SBolCtlDown Then Exit Sub

                    Dim SText As TextBox
                    Dim sCom As ComboBox
                    ' Saves the mode only if none is saved yet. While Ctrl is held a text box gets
                    ' IME Off and a combo box gets IME On.
                    If SImeMode = Windows.Forms.ImeMode.NoControl Then
                        If TypeOf Me.ActiveControl Is TextBox Then
                            SText = Me.ActiveControl
                            SImeMode = SText.ImeMode
                            SText.ImeMode = Windows.Forms.ImeMode.Off
                            SText = Nothing
                        ElseIf TypeOf Me.ActiveControl Is ComboBox Then
                            sCom = Me.ActiveControl
                            SImeMode = sCom.ImeMode
                            sCom.ImeMode = Windows.Forms.ImeMode.On
                            sCom = Nothing
                        End If
                    End If

                    SBolCtlDown = True
                    Select Case PD_SYORI.sMenuRet
                        Case "MS0101"
                            SGetMenuStrip("SearchControl")
                    End Select

                Case Keys.Escape
                    e.Handled = True
                    SRetEscape()
                Case Keys.Enter, Keys.Up, Keys.Down
                    ' Grid cell editors are recognised by their full type name; every other
                    ' control gets the shared form key handling.
                    Select Case Me.ActiveControl.GetType.ToString
                        Case "System.Windows.Forms.DataGridViewTextBoxEditingControl", _
                             "System.Windows.Forms.DataGridViewComboBoxEditingControl", _
                             "System.Windows.Forms.DataGridViewCheckBoxEditingControl"

                            e.Handled = True
                            ' Suppressing the key keeps the grid from moving its own cell on
                            ' Enter/Up/Down, so the moves below are the only ones made.
                            e.SuppressKeyPress = True

                            '明細エリアにて、次のSTDが選択されていない場合、グリッドの先頭へ移動する。
                            If Not SBolGridLast Then
                                With CType(Me.Controls(CN_CARDGRID), CS_DATAGRIDVIEW)
                                    .CurrentCell = CType(Me.Controls(CN_CARDGRID), CS_DATAGRIDVIEW)(SIntGridFirstCol, 0)
                                End With
                            Else
                                SBolGridLast = False
                                If e.KeyCode = Keys.Up Then
                                    'キーがUPキーの場合、UPキーにてTABが無効になる対応（譲渡の抹消にて）
                                    With CType(Me.Controls(CN_CARDGRID), CS_DATAGRIDVIEW)
                                        ' Up on the first visible cell of row 0 moves focus out of
                                        ' the grid: forward without Shift, backward with Shift.
                                        If .CurrentCell.RowIndex = 0 AndAlso .CurrentCell.ColumnIndex = SIntGridFirstCol Then
                                            Me.SelectNextControl(Me.ActiveControl, Not ((e.KeyData And Keys.Shift) = Keys.Shift), True, True, True)
                                        End If
                                    End With
                                Else
                                    ' Enter and Down become a Tab press, moving to the next cell
                                    ' or control.
                                    SendKeys.Send("{TAB}")
                                End If
                            End If
                        Case Else
                            BasForm.PS_FORMKEYDOWN(e, Me)
                    End Select

                ' F4 is outside both ranges, and these keys only act together with Ctrl.
                Case Keys.F1 To Keys.F3, Keys.F5 To Keys.F12
                    If e.Control Then
                        e.Handled = True
                        ' Each Ctrl+F command ends the Ctrl state and resets the strip to
                        ' SearchStandard, even for F3, which has no command.
                        SBolCtlDown = False
                        Select Case e.KeyCode
                            Case Keys.F1 : SFunctionRet("CopyAddNew")
                            Case Keys.F3
                            Case Keys.F5 : SFunctionRet("PrintCopy")
                            Case Keys.F7 : SFunctionRet("SaveAddNew")
                            Case Keys.F9 : SFunctionRet("SaveReserve")
                            Case Keys.F10 : SFunctionRet("HistorySearch")
                            Case Keys.F12 : SRetClose()

                        End Select
                        SGetMenuStrip("SearchStandard")
                    End If
            End Select
        Catch ex As Exception
            ' Any error in key handling is shown in a message box titled with the handler name and
            ' then swallowed.
            MsgBox(Err.Description, , "FRCard_FormKeyDown")
        End Try
    End Sub

    Private Sub FRCard_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Dim ISuu As Integer
        Dim sName As String
        Dim SDataRow As DataRow
        Dim ISuu_dataGrid As Integer = 0
        Dim I_dataGrid As Integer = 0

        Me.Name = "FRCard"
        Me.KeyPreview = True
        Me.MdiParent = FMMain

        ' A borderless form that fills its MDI parent's client area.
        Me.FormBorderStyle = Windows.Forms.FormBorderStyle.None
        Me.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Font = PD_FONT_CARD

        Me.SuspendLayout()
        ' The custom layout is used only when sOriginalForm is set and sSyskbn is not 3. Line data
        ' is loaded first, via SRetLinesDataup, when sOriginalLine is set.
        If PD_SYSTEM_SETTING.sOriginalForm = True AndAlso PD_SYSTEM_SETTING.sSyskbn <> 3 Then '特別処理
            If PD_SYSTEM_SETTING.sOriginalLine = True Then
                SRetLinesDataup()
            End If
            BasForm.PF_FORMORIGINAL_LOAD(Me, True)
            SBolForm = True
        Else
            BasForm.PF_FORMDEFAULT_LOAD(Me, True)
        End If
        Me.ResumeLayout()
        ' The strip is built after the layout, whose grid (PD_CARD_CONTROL(999)) takes 明細 off it.
        Select Case PD_SYORI.sMenuRet
            Case "MS0101"
                SGetMenuStrip("SearchStandard")
            Case "MS0201"
                SGetMenuStrip("Select")
            Case "MS0401"
                SGetMenuStrip("Master")
            Case "MS0301"
                SGetMenuStrip("History")
        End Select

        'カーソルをデフォルト位置へ
        BasForm.PS_CHANGEIMEMODE(Me.Handle, Windows.Forms.ImeMode.Hiragana, True)
        ' A current row of -1 means a new record: text boxes are emptied, textD_No is set to "0",
        ' and PS_CARDDEFAULT applies the defaults.
        If PD_SYORI.sCurrentRow = -1 Then
            For Each ctl As Control In Me.Controls
                If TypeOf ctl Is TextBox Then
                    If ctl.Name = "textD_No" Then
                        ctl.Text = "0"
                    Else
                        ctl.Text = ""
                    End If
                ElseIf TypeOf ctl Is ComboBox Then
                    ctl.Text = ""
                End If
            Next
            BasForm.PS_CARDDEFAULT(Me, False)
        Else

            ' Reads the record at the current row index of the work table.
            SDataRow = PD_DATATABLE_WORK.Rows(PD_SYORI.sCurrentRow)
            If PD_SYORI.sCurrentRow = -1 Then
                For Each ctl As Control In Me.Controls
                    If TypeOf ctl Is ComboBox Then
                        With CType(ctl, ComboBox)
                            .Text = ""
                        End With
                    End If
                Next
                CType(Me.Controls("textD_No"), TextBox).Text = "0"
                BasForm.PS_CARDDEFAULT(Me, False)
            Else

                For Each ctl As Control In Me.Controls
                    Select Case ctl.GetType.Name
                        Case "CS_MaxByteTextBox"
                            With CType(ctl, CS_MaxByteTextBox)
                                ' sDATANO maps to a column name: 0 gives D_No, 501 gives W_No, and
                                ' any other n gives F plus three digits. For example, 7 gives F007
                                ' and 123 gives F123.
                                ISuu = PD_CARD_CONTROL(CType(.Tag, Integer)).sDATANO
                                Select Case ISuu
                                    Case 0
                                        sName = "D_No"
                                    Case 501
                                        sName = "W_No"
                                    Case Else
                                        sName = "F" & ISuu.ToString("000")
                                End Select
                                If vbNullString <> .Name.ToString Then
                                    ' PadRight(5) keeps Substring from throwing on names shorter
                                    ' than five characters.
                                    If .Name.PadRight(5).Substring(0, 5) = "check" Then
                                        If SDataRow(sName).ToString = "True" Then
                                            .Text = "✔"
                                        Else
                                            .Text = ""
                                        End If
                                    Else
                                        If ISuu = 501 Then
                                            ' W_No is filled only when the work table has that
                                            ' column, so a table without it leaves the box as it
                                            ' is.
                                            If basOledb.PF_DATATABLE_FIELDCHECK(sName, PD_DATATABLE_WORK) Then .Text = SDataRow(sName).ToString
                                        Else
                                            ' Without a Format the stored value is shown as plain
                                            ' text; otherwise it is formatted by the control's
                                            ' DataType.
                                            If .Format = "" Then
                                                .Text = SDataRow(sName).ToString
                                            Else
                                                Try
                                                    Select Case .DataType
                                                        Case "数値"
                                                            ' Numbers are converted with CDbl. DirectCast succeeds
                                                            ' only when the stored value is really a Date. Any other
                                                            ' date column type throws, and the Catch below shows
                                                            ' that as a message. A DBNull value gives "" from
                                                            ' ToString and fails the check, so the box keeps
                                                            ' whatever text it had.
                                                            If IsNumeric(SDataRow(sName).ToString) = True Then .Text = CDbl(SDataRow(sName)).ToString(.Format)
                                                        Case "日付", "日時"
                                                            If IsDate(SDataRow(sName).ToString) = True Then .Text = DirectCast(SDataRow(sName), Date).ToString(.Format)
                                                        Case Else
                                                            ' For other data types the stored text is passed
                                                            ' through VB Format with the control's format
                                                            ' string.
                                                            .Text = Format(SDataRow(sName).ToString, .Format)
                                                    End Select
                                                Catch ex As Exception
                                                    ' A value that cannot be formatted produces a
                                                    ' message, and the loop goes on to the next control.
                                                    MsgBox("データ表示FormatErr" & Err.Description)
                                                End Try

                                            End If
                                        End If
                                    End If
                                End If
                            End With
                        Case "ComboBox"
                            With CType(ctl, ComboBox)
                                ISuu = PD_CARD_CONTROL(CType(.Tag, Integer)).sDATANO
                                Select Case ISuu
                                    Case 0
                                        sName = "D_No"
                                    Case 501
                                        sName = "W_No"
                                    Case Else
                                        sName = "F" & ISuu.ToString("000")
                                End Select
                                ' Combo boxes take the stored text directly, without any
                                ' formatting.
                                .Text = SDataRow(sName).ToString
                            End With
                    End Select
                Next
            End If
        End If

        ' Handlers are attached only after the values are filled in, so the initial fill raises no
        ' TextChanged or Validating handling.
        For Each ctl As Control In Me.Controls
            Select Case ctl.GetType.Name
                Case "CS_MaxByteTextBox"

                    With CType(ctl, TextBox)
                        ' Names beginning with "check" are tick boxes and get only the Enter and
                        ' Click handlers. All other text boxes get input masking, validation,
                        ' change tracking and, if enabled in the settings, MouseClick.
                        If Strings.Left(.Name, 5) = "check" Then
                            AddHandler .Enter, AddressOf CtlBox_Enter
                            AddHandler .Click, AddressOf CtlCheckBox_Click
                        Else
                            AddHandler .KeyPress, AddressOf TextBox_KeyPress
                            ' Leaving the box runs TextBox_Validated.
                            AddHandler .Leave, AddressOf TextBox_Validated
                            AddHandler .Validating, AddressOf TextBox_Validating
                            AddHandler .TextChanged, AddressOf TextBox_TextChanged
                            If PD_SYSTEM_SETTING.sTextBoxClick = True Then
                                AddHandler .MouseClick, AddressOf TextBox_MouseClick
                            End If
                        End If
                    End With

                Case "Label"
                    With CType(ctl, Label)
                        AddHandler .MouseDoubleClick, AddressOf Label_MouseDoubleClick
                    End With

                Case "ComboBox"
                    With CType(ctl, ComboBox)
                        AddHandler .Enter, AddressOf CtlBox_Enter
                        AddHandler .Validating, AddressOf ComboBox_Validating
                    End With
                Case "CS_DATAGRIDVIEW"
                    With CType(ctl, DataGridView)
                        AddHandler .DataError, AddressOf GridView_DataError
                        AddHandler .CellPainting, AddressOf GridView_CellPainting
                        AddHandler .CellEnter, AddressOf GridView_CellEnter
                        AddHandler .EditingControlShowing, AddressOf GridView_EditingControlShowing
                        AddHandler .CellValidating, AddressOf GridView_CellValidating
                        AddHandler .CellValidated, AddressOf GridView_CellValidated

                        ' The grid shows the shared lines table.
                        .DataSource = PD_DATATABLE_LINES

                        ' Reads Rows(0), so the grid must have at least one row at this point.
                        .ColumnHeadersHeight = .Rows(0).Height
                        ISuu_dataGrid = .Rows(0).Height * .Rows.Count + .Rows.Count
                        For Each grdcol As DataGridViewColumn In .Columns
                            Select Case grdcol.DataPropertyName
                                ' Key columns stay bound but are hidden, and they are excluded
                                ' when the first visible column is chosen.
                                Case "AutoNo", "D_No", "L_No", "W_No"
                                    grdcol.Visible = False
                                    Continue For
                                Case Else
                            End Select
                            If SIntGridFirstCol = 0 Then SIntGridFirstCol = grdcol.Index
                            I_dataGrid += grdcol.Width + 1
                        Next
                        I_dataGrid += .RowHeadersWidth + System.Windows.Forms.SystemInformation.VerticalScrollBarWidth + 0
                        ISuu_dataGrid += .ColumnHeadersHeight + System.Windows.Forms.SystemInformation.HorizontalScrollBarHeight

                    End With
            End Select
        Next


    End Sub

    Private Sub FRCard_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Restores the Normal window state; all further cleanup is only for MM0101.
        Me.WindowState = System.Windows.Forms.FormWindowState.Normal
        If PD_SYORI.sMenuRet <> "MM0101" Then Exit Sub

        Try
            ' Closes and disposes the first MDI child named FRSelectBox, if there is one; errors
            ' are ignored.
            For Each MDIItem As Form In FMMain.MdiChildren
                If MDIItem.Name = "FRSelectBox" Then
                    MDIItem.Close()
                    MDIItem.Dispose()
                    Exit For
                End If
            Next
        Catch ex As Exception

        End Try

        ' The selection's rows are released with the selection (its F12 releases them in DrSelectBox_FormClosed, which
        ' closing it from here does not run), or the next 一括発行 offers its keys on an empty grid.
        PD_DATATABLE_DATA = Nothing
        ' Clears, resets and disposes the shared work table, drops its reference and disposes its
        ' adapter. An exception ends the block silently and skips the remaining steps.
        Try
            PD_DATATABLE_WORK.Clear()
            PD_DATATABLE_WORK.Reset()
            PD_DATATABLE_WORK.Dispose()
            If PD_DATATABLE_WORK IsNot Nothing Then
                PD_DATATABLE_WORK = Nothing
            End If
            PD_adapter_WORK.Dispose()
        Catch ex As Exception

        End Try

        ' Function keys are set up again and the menu window is shown once the card is gone.
        BasForm.PS_FORM_FUNCTIONSET()
        FMMenu.Show()

    End Sub

    Private Sub FncMenu_Click(Sender As Object, e As EventArgs)
        ' Menu items carry the command name in Tag, and it is passed to the same SFunctionRet that
        ' the Ctrl+F keys use.
        SFunctionRet(CType(Sender, ToolStripMenuItem).Tag.ToString)
    End Sub

End Class
