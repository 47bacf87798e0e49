' Runs an entry screen for one row of the shared work table PD_DATATABLE_WORK, the row at
' PD_SYORI.sCurrentRow, with a one-page print preview of that row beside it. Load builds the
' controls, gives the row a W_No through WORKNO_ADD, copies the row into the controls and then
' hooks the editing handlers. Edits go back to the row on Leave, or through DATATABLE_ADD and
' DATATABLE_UPDATE before a move, a print or a screen change. FORMCHANGE picks the printer row for
' the chosen layout and queues PREVIEW_CREATE, whose PrintPage handler draws each layout row
' through PRINTPAGE.
Imports System.ComponentModel
Imports System.Runtime.InteropServices

Partial Friend Class FRCardSimp

    '印刷プレビュウ関連================================================================================
    Private SPRINTDOC As System.Drawing.Printing.PrintDocument
    ''' <summary>
    ''' Layout rows for the current form, filled by PREVIEW_CREATE from its PPImg table with two
    ''' added Int32 columns, DummySet and DummyCount; PRINTPAGE draws them in the query's order.
    ''' </summary>
    Private SLAYOUTTABLE As System.Data.DataTable
    ''' <summary>
    ''' Set only in Load, so FORMCHANGE reads the layout field from the row that was current when
    ''' the screen opened, not from a row reached later with RECORD_DSP.
    ''' </summary>
    Private SDATAROW As System.Data.DataRow
    ''' <summary>
    ''' Adapter that fills SPRINTERTABLE in FORMCHANGE; it is disposed there once the printer row
    ''' has been read.
    ''' </summary>
    Private SADP As System.Data.OleDb.OleDbDataAdapter
    ''' <summary>
    ''' PPPrinter rows for SFORMNO with DefaultCheck set; FORMCHANGE, LOADPRINTERSETTING and
    ''' PREVIEW_CREATE read only row 0.
    ''' </summary>
    Private SPRINTERTABLE As System.Data.DataTable
    ''' <summary>
    ''' SettingNo of printer row 0, stored by FORMCHANGE and passed to LOADPRINTERSETTING.
    ''' </summary>
    Private SSETTINGNO As Integer
    ''' <summary>
    ''' Counts PREVIEW_CREATE runs; it is incremented once per preview built.
    ''' </summary>
    Private SCNT As Integer = 0
    ''' <summary>
    ''' The four bounds start at 999 and 0 so the first layout row's min and max comparisons in
    ''' PRINTPAGE always replace them; PRINTPAGE resets them to these values at the start of each
    ''' page.
    ''' </summary>
    Private SPRETOP As Single = 999
    Private SPREBOTTOM As Single = 0
    Private SPRELEFT As Single = 999
    Private SPRERIGHT As Single = 0
    ''' <summary>
    ''' Running number for the page, set to 1 by PRINTPREVIEW before each page and raised by
    ''' PRINTPAGE after it; PF_PRINTDATAGET receives it together with the SPRNRENSTR pattern.
    ''' </summary>
    Private SPRNRENBAN As Integer = 0
    Private SPRNRENSTR As String = ""
    ''' <summary>
    ''' Page counter: PREVIEW_CREATE sets it to 0 and PRINTPREVIEW adds 1 before each call to
    ''' PRINTPAGE.
    ''' </summary>
    Private SPAGENO As Integer = 0
    ''' <summary>
    ''' FORMCHANGE sets it False before each preview; while it is True, PRINTPAGE skips text rows
    ''' marked transparent, and PRINTPREVIEW reports a missing image file only while it is False.
    ''' </summary>
    Private SPRINTCHECK As Boolean
    ''' <summary>
    ''' Set by PREVIEW_CREATE when the printer row's Landscape value is "1".
    ''' </summary>
    Private SLANDSCAPE As Boolean = False
    ''' <summary>
    ''' Printer resolution read by PREVIEW_CREATE after LOADPRINTERSETTING; the Y value falls back
    ''' to X when the driver reports 0.
    ''' </summary>
    Private SPRNDPIX As Integer = 0
    Private SPRNDPIY As Integer = 0
    Private SCOUNTLINES As Integer = 0
    '余白========================================================================================
    '0.1mm単位>>mm単位
    Private SPAPERMARGIN_LEFT As Single = 0
    Private SPAPERMARGIN_TOP As Single = 0
    ''' <summary>
    ''' Hard margins and paper size in millimetres, from PageSettings values in hundredths of an
    ''' inch times 0.254, set in PREVIEW_CREATE.
    ''' </summary>
    Private SHARDMARGINX As Single = 0
    Private SHARDMARGINY As Single = 0
    Private SPAPERSIZE_HEIGHT As Single = 0
    Private SPAPERSIZE_WIDTH As Single = 0
    ''' <summary>
    ''' PFormNo for which the PropetySize message was last shown, so LOADPRINTERSETTING shows it
    ''' once per form until another form's row shows it.
    ''' </summary>
    Private SMSGPROPETY As Integer = 0
    '多面関連
    Private SPAGECOUNT As Integer = 1
    ''' <summary>
    ''' Both reset by FORMCHANGE before each preview is queued.
    ''' </summary>
    Private SPAGEDATA As Integer = 0
    ''' <summary>
    ''' Passed to the barcode drawing call in PRINTPAGE as the printer resolution.
    ''' </summary>
    Private SPRINTERRESOLUTIONX As Integer = 0
    Private SPRINTERRESOLUTIONY As Integer = 0
    ''' <summary>
    ''' Set True by PRINTPREVIEW before each page; if it is False after PRINTPAGE while SPRINTCHECK
    ''' is False, the NotImageFile message is shown.
    ''' </summary>
    Private SFILECHECK As Boolean = False
    ''' <summary>
    ''' Imposition counts, label size and spacing read by PREVIEW_CREATE; any count of 0 becomes 1
    ''' once either count is above 1, and the product SImpV * SImpH goes to PF_PRINTDATAGET.
    ''' </summary>
    Private SImpV, SImpH, SImpC As Integer
    Private SSizH, SSizW, SSpsV, SSpsH As Single
    ''' <summary>
    ''' Page count given to PF_PRINTDATAGET; FORMCHANGE resets it to 1.
    ''' </summary>
    Private SPAGES As Integer = 1
    ''' <summary>
    ''' Set to 0 by LOADPRINTERSETTING and raised by 1 after each page, then passed to
    ''' PF_PRINTCALCU.
    ''' </summary>
    Private SNUMBERLING As Integer = 0
    ''' <summary>
    ''' FORMCHANGE sets it to 1 and PRINTPAGE takes 1 off after each page.
    ''' </summary>
    Private SPRINTPAGES As Integer
    '=====================================================================================
    Private SFORMROWINDEX As Integer = -1

    ''' <summary>
    ''' FormNo of the chosen print-menu row; it picks the PPPrinter rows and names the PPImg layout
    ''' table, so 12 reads PPImg00012.
    ''' </summary>
    Private SFORMNO As Integer = 0
    Private SFORMNAME As String = ""
    ''' <summary>
    ''' Value of the layout field in SDATAROW, stored by FORMCHANGE and passed to PS_PRINTNNSGET
    ''' before each page while SNNSPRINT is True.
    ''' </summary>
    Private SNNSCODE As String = ""
    ''' <summary>
    ''' Set by FORMCHANGE from the print-menu row's FormUpdate and Class columns.
    ''' </summary>
    Private SHISTORYCHK As Boolean = False
    Private SENDCHECK As Boolean = False
    Public CustomForm As Form = Nothing

    ''' <summary>
    ''' Tag of the control last entered; -1 means none yet, and the combo box and key-press handlers
    ''' do nothing while it is negative.
    ''' </summary>
    Private SACTIVECONTROLID As Integer = -1
    Private SMENUSET As String = ""
    ''' <summary>
    ''' True while Ctrl is held, so the repeated KeyDown of a held key does not save the IME mode
    ''' again over the one already saved.
    ''' </summary>
    Private SCTLDOWN As Boolean = False
    ''' <summary>
    ''' Set by TextChanged and cleared at the end of Leave; it decides whether Leave runs postal
    ''' support, postal barcode, calculation and preview refresh.
    ''' </summary>
    Private STEXTBOXCHANGE As Boolean
    ''' <summary>
    ''' True while Leave runs postal support, so text written by that support does not set
    ''' STEXTBOXCHANGE again.
    ''' </summary>
    Private SSUPPORTIN As Boolean
    Private SPAGESET As Boolean
    ''' <summary>
    ''' True when FORMCHANGE found a layout value to look up; PRINTPAGE then calls PS_PRINTNNSGET
    ''' and PREVIEW_CREATE skips filling PD_DATATABLE_NINUSHI.
    ''' </summary>
    Private SNNSPRINT As Boolean
    ''' <summary>
    ''' Nothing for Integer is 0, and FORMCHANGE also uses 0 for a row without NextPrintNo.
    ''' </summary>
    Private SNEXTFORMNO As Integer = Nothing
    Private SNEXTMSGCHK As Boolean = False
    ''' <summary>
    ''' The pop-up opened from an input-support code; TextBox_Enter and GridView_CellEnter replace
    ''' it with a new instance on each opening and dispose it after ShowDialog.
    ''' </summary>
    Private FrmR As New DrReference

    Private sMsg As basXML.PD_XML_MSGBOX_TYPE = Nothing
    ''' <summary>
    ''' True when the grid's current cell is in its last row and last column; KeyDown then leaves
    ''' the grid rather than going back to its first cell.
    ''' </summary>
    Private SGRIDLAST As Boolean
    ''' <summary>
    ''' Set after the border shapes are added once, so later Paint events and CONTROL_BORDER do not
    ''' add another ShapeContainer.
    ''' </summary>
    Private SPAINTCHECK As Boolean = False
    ''' <summary>
    ''' IME mode saved while Ctrl is held; Nothing for this enum is its zero value, NoControl, which
    ''' is also the start value, so the KeyDown test for NoControl and the restore tests against
    ''' Nothing check the same state.
    ''' </summary>
    Private SIMEMODE As System.Windows.Forms.ImeMode = System.Windows.Forms.ImeMode.NoControl
    ''' <summary>
    ''' True while RECORD_DSP fills the controls, so TextChanged, Leave, Validating and the grid
    ''' validation handlers ignore changes made by code.
    ''' </summary>
    Private SMOVE As Boolean = False
    ' The box and text Validating refused last: Mono validates the box again when the message box gives the focus
    ' back, and a refusal shown each time would come back for ever (as PF_GRID_REFUSEDAGAIN for grids).
    Private SREFUSED As String = Nothing
    Private SFORM As Boolean = False
    ''' <summary>
    ''' Index of the first grid column left visible after the key columns are hidden, set in Load;
    ''' KeyDown and EditingControlShowing treat row 0 of this column as the grid's first cell.
    ''' </summary>
    Private SGRIDFIRSTCOL As Integer = 0
    '=====Tab処理==============
    Private STAB As Integer = -1
    '=============DPIコントロール
    <DllImport("winspool.drv", EntryPoint:="OpenPrinterW", SetLastError:=True, CharSet:=CharSet.Unicode, ExactSpelling:=True, CallingConvention:=CallingConvention.StdCall)>
    Private Shared Function OpenPrinter(ByVal pPrinterName As String, ByRef hPrinter As IntPtr, ByVal pDefault As IntPtr) As Boolean
    End Function
    <DllImport("winspool.Drv", EntryPoint:="ClosePrinter", SetLastError:=True, CharSet:=CharSet.Unicode, ExactSpelling:=True, CallingConvention:=CallingConvention.StdCall)>
    Private Shared Function ClosePrinter(ByVal hPrinter As IntPtr) As Boolean
    End Function
    <DllImport("winspool.Drv", EntryPoint:="DocumentPropertiesW", SetLastError:=True, CharSet:=CharSet.Unicode, ExactSpelling:=True, CallingConvention:=CallingConvention.StdCall)>
    Private Shared Function DocumentProperties(ByVal hWnd As IntPtr, ByVal hPrinter As IntPtr, <MarshalAs(UnmanagedType.LPTStr)> ByVal pDeviceName As String, ByVal pDevModeOutput As IntPtr, ByVal pDevModeInput As IntPtr, ByVal fMode As Integer) As Integer
    End Function
    <DllImport("kernel32", EntryPoint:="GlobalLock", SetLastError:=True, CharSet:=CharSet.Auto)>
    Private Shared Function GlobalLock(ByVal hmem As IntPtr) As IntPtr
    End Function
    Private Declare Auto Function GlobalFree Lib "kernel32" (ByVal hmem As IntPtr) As Integer

    Private Declare Auto Function GlobalUnlock Lib "kernel32" (ByVal hMem As IntPtr) As Integer
    '============================
    Private Sub CtlBox_Enter(sender As Object, e As System.EventArgs)
        ' Tag holds the control's index in PD_CARD_CONTROL; it becomes the active id that
        ' RET_LINES uses to name the control for FRLines.
        SACTIVECONTROLID = CType(sender, Control).Tag
        If TypeOf sender Is TextBox Then
            With CType(sender, TextBox)
                PS_CHANGEIMEMODE(.Handle, .ImeMode, True)
            End With
        ElseIf TypeOf sender Is ComboBox Then
            With CType(sender, ComboBox)
                PS_CHANGEIMEMODE(.Handle, .ImeMode, True)
            End With
        End If
    End Sub

    ''' <summary>
    ''' Runs only after a control has been entered and only for combo boxes with a Tag; it trims
    ''' typed text, which is not bound by MaxLength, to that length.
    ''' </summary>
    Private Sub ComboBox_Validating(sender As Object, e As CancelEventArgs)
        If SACTIVECONTROLID < 0 Then Exit Sub
        Dim iForm As Integer
        With CType(sender, ComboBox)
            If .Tag Is Nothing Then Exit Sub
            iForm = Integer.Parse(.Tag.ToString)
            ' PF_STRINGMID2 takes the text from position 1 up to MaxLength, so the row written
            ' later never holds a longer value from this box.
            .Text = PF_STRINGMID2(.Text, 1, .MaxLength)
        End With

    End Sub

    ''' <summary>
    ''' Writes the picked item to the current work row at once and, when this combo box is the
    ''' layout field, switches the preview to that layout.
    ''' </summary>
    Private Sub ComboBox_DropDownClosed(sender As Object, e As EventArgs)
        If SACTIVECONTROLID < 0 Then Exit Sub
        Dim iForm As Integer
        With CType(sender, ComboBox)
            If .Tag Is Nothing Then Exit Sub
            iForm = Integer.Parse(.Tag.ToString)
        End With
        ' The column is "F" plus the three-digit data number, so data number 3 names column F003.
        Dim sFName As String = "F" & PD_CARD_CONTROL(iForm).sDATANO.ToString("000")
        Dim sSansyo As String = ""

        ' With no item picked (SelectedIndex -1) the value stays "" and the column is set to
        ' DBNull rather than an empty string.
        If Not CType(sender, ComboBox).SelectedIndex = -1 Then
            sSansyo = CType(sender, ComboBox).SelectedItem.ToString
        End If

        If sSansyo = "" Then
            PD_DATATABLE_WORK.Rows(PD_SYORI.sCurrentRow).Item(sFName) = System.DBNull.Value
        Else
            PD_DATATABLE_WORK.Rows(PD_SYORI.sCurrentRow).Item(sFName) = sSansyo
        End If
        '印刷レイアウトが伝票種に設定されている項目の場合
        If PD_SYSTEM_SETTING.sPrintLayoutName = "F" & PD_CARD_CONTROL(iForm).sDATANO.ToString("000") Then
            '印刷メニューに対象コンボボックスに指定されている伝票種データを検索
            For idx As Integer = 0 To PD_DATATABLE_PRINTMENU.Rows.Count - 1
                ' Matches the picked text against FormName in the print menu; the first match wins
                ' and Exit For stops the search.
                If sSansyo = PD_DATATABLE_PRINTMENU.Rows(idx).Item("FormName").ToString Then
                    'フォームインデックスの検査
                    If Not SFORMROWINDEX = idx Then
                        ' The layout is rebuilt only when the match is a different print-menu row,
                        ' so picking the current layout again does not requeue the preview.
                        SFORMROWINDEX = idx

                        ' The print source is pointed at the work table and adapter, so PRINTPAGE
                        ' reads the same row the screen edits.
                        PD_ADAPTER_PRINT = PD_adapter_WORK
                        PD_DATATABLE_PRINT = New DataTable
                        PD_DATATABLE_PRINT = PD_DATATABLE_WORK
                        PS_PRINTFIELDID()

                        '伝票書式変更
                        FORMCHANGE(SFORMROWINDEX)
                    End If
                    Exit For
                End If
            Next
        End If


    End Sub
    ''' <summary>
    ''' Text boxes whose names start with "check" act as check boxes: a click toggles the text
    ''' between "✔" and "", and the save code turns that into True or False.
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
    ''' <summary>
    ''' Filters typed characters by the control's input mask; PF_KEYPRESS returns True for a
    ''' character to refuse, and setting Handled drops it.
    ''' </summary>
    Private Sub TextBox_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs)
        If SACTIVECONTROLID < 0 Then Exit Sub
        Dim iForm As Integer = CType(sender, CS_MaxByteTextBox).Tag
        ' Masks 1 and 4 share filter 2, mask 2 uses filter 3 and mask 3 uses filter 4; any other
        ' mask lets every key through.
        Select Case PD_CARD_CONTROL(iForm).sINPUTMASK
            Case 4, 1
                If PF_KEYPRESS(2, e.KeyChar) Then e.Handled = True
            Case 2
                If PF_KEYPRESS(3, e.KeyChar) Then e.Handled = True
            Case 3
                If PF_KEYPRESS(4, e.KeyChar) Then e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' Clears, resets and disposes the shared work table and its adapter when the screen closes;
    ''' any error here is swallowed so closing still completes.
    ''' </summary>
    Private Sub FRCardSimp_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Try
            Call PD_DATATABLE_WORK.Clear()
            Call PD_DATATABLE_WORK.Reset()
            PD_DATATABLE_WORK.Dispose()
            If Not PD_DATATABLE_WORK Is Nothing Then
                PD_DATATABLE_WORK = Nothing
            End If
            '========================================
            PD_adapter_WORK.Dispose()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Only menu MS0101 gets Ctrl-release handling; for other menus the handler returns at once, so
    ''' SCTLDOWN stays True after a Ctrl press until an F-key clears it.
    ''' </summary>
    Private Sub FRCardSimp_KeyUp(ByVal Sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyUp
        If Not PD_SYORI.sMenuRet = "MS0101" Then Exit Sub

        Select Case e.KeyCode
            Case (Keys.ControlKey)
                e.Handled = True
                ' Restores the IME mode saved on Ctrl down to the active box and clears the saved
                ' value, so the next Ctrl press saves a fresh one.
                If Not SIMEMODE = Nothing Then
                    If TypeOf Me.ActiveControl Is TextBox Then
                        With CType(Me.ActiveControl, TextBox)
                            .ImeMode = SIMEMODE
                            SIMEMODE = Nothing
                        End With
                    ElseIf TypeOf Me.ActiveControl Is ComboBox Then
                        With CType(Me.ActiveControl, ComboBox)
                            .ImeMode = SIMEMODE
                            SIMEMODE = Nothing
                        End With
                    End If
                End If

                Select Case PD_SYORI.sMenuRet
                    Case "MS0101"
                        GET_MENUSTRIP()
                End Select

                ' Clearing the flag lets the next Ctrl press save the IME mode again.
                SCTLDOWN = False
        End Select
    End Sub

    ''' <summary>
    ''' KeyPreview is set in Load, so keys reach this handler before the focused control; keys not
    ''' taken here go on to PS_FORMKEYDOWN or to the control.
    ''' </summary>
    Private Sub FRCardSimp_KeyDown(ByVal Sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        Try
            'フォームレベルでのファンクションキー入力処理ルーチン
            'キー入力がテキストボックス内で未処理の場合、制御がフォームレベルに戻り
            'このルーチンで処理されます。
            Dim iCnt As Integer
            '以下は、例として表示したにすぎません、ファンクションキーによって
            '必要な処理が異なります。
            Select Case e.KeyCode
                ' PageUp and PageDown save the current row and move one record back or forward
                ' through RET_RECORDMOVE.
                Case (Keys.PageUp)
                    e.Handled = True
                    Call RET_RECORDMOVE(False)
                Case (Keys.PageDown)
                    e.Handled = True
                    Call RET_RECORDMOVE(True)
                ' On the first Ctrl press the IME is switched off for a text box and on for a
                ' combo box after saving its mode, so KeyUp can restore it.
                Case (Keys.ControlKey)
                    e.Handled = True
                    ' A held key repeats KeyDown; leaving here keeps the first saved IME mode.
                    If SCTLDOWN = True Then Exit Sub
                    If SIMEMODE = System.Windows.Forms.ImeMode.NoControl Then
                        If TypeOf Me.ActiveControl Is TextBox Then
                            With CType(Me.ActiveControl, TextBox)
                                SIMEMODE = .ImeMode
                                .ImeMode = Windows.Forms.ImeMode.Off
                            End With
                        ElseIf TypeOf Me.ActiveControl Is ComboBox Then
                            With CType(Me.ActiveControl, ComboBox)
                                SIMEMODE = .ImeMode
                                .ImeMode = Windows.Forms.ImeMode.On
                            End With
                        End If
                    End If
                    SCTLDOWN = True
                    Select Case PD_SYORI.sMenuRet
                        Case "MS0101"
                            Call GET_MENUSTRIP()
                    End Select
                Case (Keys.Escape)
                    e.Handled = True
                    '未処理のエスケープキーなのでBEEP音を鳴らさせないために、Handleをtrueに設定して
                    '制御をOSに返さないようにする
                    '特に未処理ＥＳＣはメインメニューに戻る動作とする
                    RET_ESCAPE()
                ' Inside a grid editing control Enter and arrows are taken from the grid;
                ' elsewhere PS_FORMKEYDOWN handles them for the form.
                Case Keys.Enter, Keys.Down, Keys.Up
                    Select Case Me.ActiveControl.GetType.ToString
                        Case "System.Windows.Forms.DataGridViewTextBoxEditingControl",
                             "System.Windows.Forms.DataGridViewComboBoxEditingControl",
                             "System.Windows.Forms.DataGridViewCheckBoxEditingControl"

                            e.Handled = True
                            e.SuppressKeyPress = True
                            ' Unless the last cell is current, the key moves back to row 0 of the
                            ' first visible column instead of the grid's own move.
                            If Not SGRIDLAST Then
                                With CType(Me.Controls.Item(CN_CARDGRID), CS_DATAGRIDVIEW)
                                    '上記カラムはなくなる為、２カラム目を変換
                                    .CurrentCell = CType(Me.Controls.Item(CN_CARDGRID), CS_DATAGRIDVIEW)(SGRIDFIRSTCOL, 0)
                                End With
                            Else
                                ' Cleared first, so only the key pressed right after reaching the
                                ' last cell leaves the grid.
                                SGRIDLAST = False
                                If e.KeyCode = Keys.Up Then
                                    With CType(Me.Controls.Item(CN_CARDGRID), CS_DATAGRIDVIEW)
                                        If .CurrentCell.RowIndex = 0 AndAlso .CurrentCell.ColumnIndex = SGRIDFIRSTCOL Then
                                            ' Focus goes to the previous control only when the
                                            ' current cell is row 0 of the first visible column;
                                            ' Shift reverses the direction.
                                            Me.SelectNextControl(Me.ActiveControl, Not ((e.KeyData And Keys.Shift) = Keys.Shift), True, True, True)
                                        End If
                                    End With
                                Else
                                    ' Sending Tab moves focus out of the grid to the next control.
                                    SendKeys.Send("{TAB}")
                                End If
                            End If
                        ' Keys not inside a grid editing control are handed to PS_FORMKEYDOWN with
                        ' this form.
                        Case Else
                            Call PS_FORMKEYDOWN(e, Me)
                    End Select

                ' F1 to F3 and F5 to F12 are swallowed and clear the Ctrl flag; F4 is not listed,
                ' so it still reaches the focused control, where a ComboBox uses it to open its
                ' list.
                Case Keys.F1 To Keys.F3, Keys.F5 To Keys.F12
                    e.Handled = True
                    SCTLDOWN = False
            End Select


        Catch ex As Exception
            MsgBox(Err.Description, , "fRCardSimp_FormKeyDown")
        End Try
    End Sub



    ''' <summary>
    ''' Builds and fills the screen in a set order: layout controls first, then the W_No, then the
    ''' control values, then the print menu and layout preview, and only then the event handlers, so
    ''' filling the controls raises none of them.
    ''' </summary>
    Private Sub FRCardSimp_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Me.Name = "FRCardSimp"
        'ユーザサイズ定義エラーカウンタ
        Dim ErrCnt As Integer = 0
        ' KeyPreview lets FRCardSimp_KeyDown and KeyUp see keys before the focused control does.
        Me.KeyPreview = True
        Me.MdiParent = FMMain
        Me.FormBorderStyle = Windows.Forms.FormBorderStyle.None
        Me.Dock = DockStyle.Fill
        Me.Font = PD_FONT_CARD
        '================================
        Dim InstalledFonts As New Drawing.Text.InstalledFontCollection
        '使用可能なフォントファミリの配列を取得する
        Dim ff As Drawing.FontFamily() = InstalledFonts.Families
        ' PD_FONTARRAY receives every installed family name, and PD_FONTNOTHING is cleared;
        ' PRINTPREVIEW later reports its contents when it is not empty.
        PD_FONTARRAY = New ArrayList()
        Dim iFont As Integer = 0
        For Each f As Drawing.FontFamily In ff
            PD_FONTARRAY.Add(f.Name)
        Next
        PD_FONTNOTHING = ""

        With prtPreview
            .Top = 0
            ' The preview control is placed at the top and given half the client width.
            .Width = Me.ClientSize.Width * 0.5
        End With
        'メニューバー情報取得
        Call GET_MENUSTRIP()

        Me.SuspendLayout()
        'オリジナルフォーム設定がＯＮの場合、オリジナル設定データよりロードする
        If PD_SYSTEM_SETTING.sOriginalForm = True Then
            ' With sSyskbn 3 the original layout is not used and the default layout loads, even
            ' when sOriginalForm is set.
            If Not PD_SYSTEM_SETTING.sSyskbn = 3 Then
                If PD_SYSTEM_SETTING.sOriginalLine = True Then
                    'ラインデーターは上位へ
                    Call RET_LINESDATAUP()
                End If
                Call PF_FORMORIGINAL_LOAD(Me, True)
                ' SFORM records that the original layout was loaded.
                SFORM = True
            Else
                Call PF_FORMDEFAULT_LOAD(Me, True)
            End If
        Else
            Call PF_FORMDEFAULT_LOAD(Me, True)
        End If
        Me.ResumeLayout()

        ' Hiragana is the IME mode for the form as it opens; each box gets its own mode when
        ' entered.
        Call PS_CHANGEIMEMODE(Me.Handle, System.Windows.Forms.ImeMode.Hiragana, True)
        Dim TableName As String = ""
        Dim Formkbn As Integer = 0
        'フォームへの表示
        Dim iCtl As Integer, sCol As Integer


        ' WORKNO_ADD runs before the row is read so a new row already carries its W_No and padded
        ' lines when the controls are filled.
        WORKNO_ADD()

        '28.07.25タグ指定によるコントロール検索変更
        SDATAROW = PD_DATATABLE_WORK.Rows(PD_SYORI.sCurrentRow)
        ' Row -1 marks an unsaved record: combo boxes are blanked, D_No shows "0" and
        ' PS_CARDDEFAULT fills the defaults instead of reading a row.
        If PD_SYORI.sCurrentRow = -1 Then
            For Each oCtl As Control In Me.Controls
                If TypeOf oCtl Is ComboBox Then
                    With CType(oCtl, ComboBox)
                        .Text = ""
                    End With
                End If
            Next
            CType(Me.Controls.Item("textD_No"), TextBox).Text = "0"
            PS_CARDDEFAULT(Me, False)
        Else
            For Each oCtl As Control In Me.Controls
                Select Case oCtl.GetType.Name
                    Case "CS_MaxByteTextBox"
                        With CType(oCtl, CS_MaxByteTextBox)
                            iCtl = CType(.Tag, Integer)
                            ' Data number 0 maps to D_No, 501 to W_No, and any other number to "F"
                            ' plus three digits, so 12 maps to F012.
                            Select Case PD_CARD_CONTROL(iCtl).sDATANO
                                Case 0
                                    TableName = "D_No"
                                Case 501
                                    TableName = "W_No"
                                Case Else
                                    TableName = "F" & PD_CARD_CONTROL(iCtl).sDATANO.ToString("000")
                            End Select
                            If Nothing = .Name.ToString Then Continue For
                            ' PadRight(5) keeps Substring from failing on names shorter than five
                            ' characters, such as "txt".
                            If .Name.PadRight(5).Substring(0, 5) = "check" Then
                                ' Check fields store Boolean values, shown as "✔" for True and ""
                                ' otherwise.
                                If SDATAROW.Item(TableName).ToString = "True" Then
                                    .Text = "✔"
                                Else
                                    .Text = ""
                                End If
                            Else
                                ' The W_No box is filled only when PF_DATATABLE_FIELDCHECK
                                ' confirms the work table has that column.
                                If PD_CARD_CONTROL(iCtl).sDATANO = 501 Then
                                    '作業連番の場合、データが存在しなければデータベースをヌルで上書き保存する
                                    '画面からデータテーブルに読み込み時に既に値を作成している
                                    If PF_DATATABLE_FIELDCHECK(TableName, PD_DATATABLE_WORK) Then
                                        .Text = SDATAROW.Item(TableName).ToString
                                    End If
                                Else
                                    '通常のテキストボックス、ラベル処理
                                    If .Format = "" Then
                                        '2024/05/02 表示形式設定がされてない為、Cr_Stdが読み込めない場合、本体よりＹプロ移行不可に対応
                                        .Text = SDATAROW.Item(TableName).ToString
                                    Else
                                        Try
                                            ' Numeric and date values are formatted only when
                                            ' IsNumeric or IsDate accept them; otherwise the box
                                            ' keeps its text, and other types go through Format on
                                            ' the string.
                                            Select Case .DataType
                                                Case "数値"
                                                    If IsNumeric(SDATAROW.Item(TableName).ToString) Then
                                                        .Text = CType(SDATAROW.Item(TableName), Double).ToString(.Format)
                                                    End If
                                                Case "日付", "日時"
                                                    If IsDate(SDATAROW.Item(TableName).ToString) Then
                                                        .Text = CType(SDATAROW.Item(TableName), Date).ToString(.Format)
                                                    End If
                                                Case Else
                                                    ' Format applies the control's format string to the
                                                    ' text, not to a typed value.
                                                    .Text = Format(SDATAROW.Item(TableName).ToString, .Format)
                                            End Select
                                        Catch ex As Exception
                                            MsgBox("データ表示FormatErr" & Err.Description)
                                        End Try
                                    End If
                                End If
                            End If
                        End With
                    ' Combo boxes take the stored text as it is, with no format applied.
                    Case "ComboBox"
                        '28.07.25タグ指定によるコントロール検索変更
                        With CType(oCtl, ComboBox)
                            iCtl = CType(.Tag, Integer)
                            Select Case PD_CARD_CONTROL(iCtl).sDATANO
                                Case 0
                                    TableName = "D_No"
                                Case 501
                                    TableName = "W_No"
                                Case Else
                                    TableName = "F" & PD_CARD_CONTROL(iCtl).sDATANO.ToString("000")
                            End Select
                            .Text = SDATAROW.Item(TableName).ToString

                        End With

                End Select
            Next
        End If '行番号０流れ

        '■□■□■□印刷メニュー関連呼び出し■□
        PD_DATATABLE_PRINTMENU = New DataTable()

        ' Fills PD_DATATABLE_PRINTMENU for single printing before the layout field is matched
        ' against its FormName column.
        Call PS_PRINTMENUSET("Single")
        Call PS_PRINTMEMORYSET()

        '伝票種データがある場合のフォームインデックス更新処理追加
        If Not SDATAROW.Item(PD_SYSTEM_SETTING.sPrintLayoutName).ToString = "" Then
            ' When the row names a layout, its print-menu row becomes SFORMROWINDEX and FORMCHANGE
            ' builds the first preview; with no match SFORMROWINDEX stays -1 and no preview is
            ' made.
            Dim sMenuNo As String = SDATAROW.Item(PD_SYSTEM_SETTING.sPrintLayoutName).ToString
            '印刷メニューに対象コンボボックスに指定されている伝票種データを検索
            For idx As Integer = 0 To PD_DATATABLE_PRINTMENU.Rows.Count - 1
                If sMenuNo = PD_DATATABLE_PRINTMENU.Rows(idx).Item("FormName").ToString Then
                    'フォームインデックスの検査
                    SFORMROWINDEX = idx

                    PD_ADAPTER_PRINT = PD_adapter_WORK
                    PD_DATATABLE_PRINT = New DataTable
                    PD_DATATABLE_PRINT = PD_DATATABLE_WORK
                    PS_PRINTFIELDID()

                    '伝票書式変更
                    FORMCHANGE(SFORMROWINDEX)

                    Exit For
                End If
            Next
        End If
        Dim iWidth As Integer = 0
        Dim iHeight As Integer = 0
        ' Handlers are attached here, after every control holds its first value, so the filling
        ' above raised no TextChanged or Validating work.
        For Each oCtl As Control In Me.Controls
            Dim sCtlName As String = oCtl.GetType.Name
            Select Case sCtlName
                Case "CS_MaxByteTextBox"
                    Dim textCTL = CType(oCtl, TextBox)
                    ' Check boxes get only Enter and Click; typed text boxes get KeyPress, Leave,
                    ' Validating and TextChanged, and TextBox_Enter is added later in Shown.
                    If Microsoft.VisualBasic.Left(textCTL.Name, 5) = "check" Then
                        AddHandler textCTL.Enter, AddressOf CtlBox_Enter
                        AddHandler textCTL.Click, AddressOf CtlCheckBox_Click
                    Else
                        AddHandler textCTL.KeyPress, AddressOf TextBox_KeyPress
                        AddHandler textCTL.Leave, AddressOf TextBox_Leave
                        AddHandler textCTL.Validating, New CancelEventHandler(AddressOf TextBox_Validating)
                        AddHandler textCTL.TextChanged, AddressOf TextBox_TextChanged
                    End If
                Case "Label"
                    AddHandler CType(oCtl, Label).MouseDoubleClick, AddressOf Label_MouseDoubleClick
                Case "ComboBox"
                    With CType(oCtl, ComboBox)
                        AddHandler .Enter, AddressOf CtlBox_Enter
                        AddHandler .Validating, AddressOf ComboBox_Validating
                        AddHandler .DropDownClosed, AddressOf ComboBox_DropDownClosed
                    End With
                ' The grid is bound to PD_DATATABLE_LINES, which WORKNO_ADD has already filled;
                ' Rows(0) assumes at least one line row.
                Case "CS_DATAGRIDVIEW"

                    With CType(oCtl, DataGridView)
                        AddHandler .DataError, AddressOf GridView_DataError
                        AddHandler .CellPainting, AddressOf GridView_CellPainting
                        AddHandler .CellEnter, AddressOf GridView_CellEnter
                        AddHandler .EditingControlShowing, AddressOf GridView_EditingControlShowing
                        AddHandler .CellValidating, AddressOf GridView_CellValidating
                        AddHandler .CellValidated, AddressOf GridView_CellValidated

                        .DataSource = PD_DATATABLE_LINES
                        .ColumnHeadersHeight = .Rows(0).Height
                        iHeight = .Rows(0).Height * .Rows.Count + .Rows.Count
                        '「D_No」と「L_No」はウィンドウ幅カウントに含まない
                        For Each Col As DataGridViewColumn In .Columns
                            Select Case Col.DataPropertyName
                                ' AutoNo, D_No, L_No and W_No are hidden, so keyboard moves and
                                ' the first-cell tests start from the first data column.
                                Case "AutoNo", "D_No", "L_No", "W_No"
                                    Col.Visible = False
                                    Continue For
                            End Select
                            ' Only the first column left visible sets SGRIDFIRSTCOL, as long as
                            ' the value is still 0.
                            If SGRIDFIRSTCOL = 0 Then SGRIDFIRSTCOL = Col.Index
                            iWidth = iWidth + Col.Width + 1
                        Next
                        iWidth = iWidth + .RowHeadersWidth + SystemInformation.VerticalScrollBarWidth   '垂直スクロールバーの幅を考慮に入れる
                        iHeight = iHeight + .ColumnHeadersHeight + SystemInformation.HorizontalScrollBarHeight  '水平スクロールバーの高さを加算

                    End With
            End Select
        Next

    End Sub
    ''' <summary>
    ''' Menu item tags name the action that FUNCTION_RET runs.
    ''' </summary>
    Private Sub FncMenu_Click(ByVal Sender As Object, ByVal e As System.EventArgs)
        Call Me.FUNCTION_RET(DirectCast(Sender, ToolStripMenuItem).Tag)
    End Sub
    ''' <summary>
    ''' Restores any IME mode saved on Ctrl down before dispatching, because a menu click can come
    ''' while Ctrl is held and KeyUp would not restore it.
    ''' </summary>
    Private Sub FUNCTION_RET(Optional ByVal strRetSyori As String = Nothing)
        Try
            If Not SIMEMODE = Nothing Then
                If TypeOf Me.ActiveControl Is TextBox Then
                    With CType(Me.ActiveControl, TextBox)
                        .ImeMode = SIMEMODE
                        SIMEMODE = Nothing
                    End With
                ElseIf TypeOf Me.ActiveControl Is ComboBox Then
                    With CType(Me.ActiveControl, ComboBox)
                        .ImeMode = SIMEMODE
                        SIMEMODE = Nothing
                    End With
                End If
            End If

            ' "Other" and any unknown tag do nothing.
            Select Case strRetSyori
                Case "PrintMenu"
                    '単印刷処理追加
                    Dim iRet As Boolean = False
                    ' The search screen opens only when the print dialog reports customSearch and
                    ' the menu is MS0101.
                    iRet = RET_PRINTMENU()
                    If iRet Then
                        Select Case PD_SYORI.sMenuRet
                            Case "MS0101"
                                RET_SEARCH()
                        End Select
                    End If

                Case "Grid"
                    Call RET_GRID()
                Case "Lines"
                    Call RET_LINES()
                Case "Search"
                    Call RET_SEARCH()
                Case "Close"
                    Call RET_CLOSE()
                Case "PageUp"

                    Call RET_RECORDMOVE(False)
                Case "PageDown"
                    Call RET_RECORDMOVE(True)
                Case "Other"
                    Exit Sub
                Case Else
                    Exit Sub
            End Select
        Catch ex As Exception
            MsgBox(Err.Description)
        End Try
    End Sub
    ''' <summary>
    ''' Closing FMMain closes this screen too, since it is an MDI child of FMMain.
    ''' </summary>
    Private Sub RET_CLOSE()
        FMMain.Close()
    End Sub
    ''' <summary>
    ''' Shows one work row: with bNew, intRow is the work-table index itself; otherwise intRow is a
    ''' row of PD_DATATABLE_DATA whose key is looked up in the work table. SMOVE is raised for the
    ''' whole refill.
    ''' </summary>
    Private Sub RECORD_DSP(ByVal intRow As Integer, Optional bNew As Boolean = False)
        Dim TableName As String = ""
        Dim Formkbn As Integer = 0
        'フォームへの表示
        Dim iCtl, iNo As Integer
        iCtl = -1
        iNo = -1
        Dim sCol As Integer = -1
        Dim iMotoRow = -1
        SMOVE = True

        ' RET_RECORDMOVE passes True when it moves by work-table index, and Leave passes True to
        ' redisplay the current row after a calculation.
        If bNew Then
            sCol = intRow
        Else
            ' For MS0301 the data row is matched by W_No; for other menus by D_No.
            If PD_SYORI.sMenuRet = "MS0301" Then
                'パターン伝票検索後・他伝票の場合該当する作業番号を検索する
                iMotoRow = CInt(PD_DATATABLE_DATA.Rows(intRow).Item("W_No").ToString)
                For iCnt As Integer = 0 To PD_DATATABLE_WORK.Rows.Count - 1
                    If iMotoRow = PD_DATATABLE_WORK.Rows(iCnt).Item("W_No") Then
                        sCol = iCnt
                        Exit For
                    End If
                Next
            Else
                ' With no data table, or intRow past its end, intRow is used as the work index
                ' directly.
                If PD_DATATABLE_DATA Is Nothing Then
                    iMotoRow = 0
                    sCol = intRow
                Else
                    If intRow > PD_DATATABLE_DATA.Rows.Count - 1 Then
                        iMotoRow = 0
                        sCol = intRow
                    Else
                        iMotoRow = PD_DATATABLE_DATA.Rows(intRow).Item("D_No")
                        For iCnt As Integer = 0 To PD_DATATABLE_WORK.Rows.Count - 1
                            If iMotoRow = PD_DATATABLE_WORK.Rows(iCnt).Item("D_No") Then
                                sCol = iCnt
                                Exit For
                            End If
                        Next
                    End If
                End If
            End If
        End If


        ' No work row matched, so a new one is added and filled from PD_DATATABLE_DATA row
        ' sGridRow, skipping AutoNo.
        If sCol = -1 Then
            '現状の処理にあわせてデータテーブルの構造にした場合
            PD_DATATABLE_WORK.Rows.Add()
            sCol = PD_DATATABLE_WORK.Rows.Count - 1
            With PD_DATATABLE_DATA
                Dim iCnt As Integer
                For iCnt = 0 To .Columns.Count - 1
                    If Not "AutoNo" = .Columns(iCnt).ColumnName Then
                        ' Columns are copied by name, so every data column other than AutoNo must
                        ' also exist in the work table.
                        PD_DATATABLE_WORK.Rows(sCol).Item(.Columns(iCnt).ColumnName) = .Rows(PD_SYORI.sGridRow).Item(iCnt)
                    End If
                Next

            End With
            Select Case PD_SYORI.sMenuRet
                Case "MS0101", "MS0201"
                    Call PS_DATADEFAULT(PD_DATATABLE_WORK.Rows(sCol), Nothing)
            End Select
        End If

        ' The same column mapping and formats as Load are used, reading row sCol instead of
        ' SDATAROW.
        For Each oCtl As Control In Me.Controls
            If TypeOf oCtl Is CS_MaxByteTextBox Then
                With CType(oCtl, CS_MaxByteTextBox)
                    iCtl = CType(.Tag, Integer)
                    If Nothing = .Name.ToString Then Continue For
                    Select Case PD_CARD_CONTROL(iCtl).sDATANO
                        Case 0
                            TableName = "D_No"
                        Case 501
                            TableName = "W_No"
                        Case Else
                            TableName = "F" & PD_CARD_CONTROL(iCtl).sDATANO.ToString("000")
                    End Select
                    If .Name.PadRight(5).Substring(0, 5) = "check" Then
                        If PD_DATATABLE_WORK.Rows(sCol).Item(TableName).ToString = "True" Then
                            .Text = "✔"
                        Else
                            .Text = ""
                        End If
                    Else
                        If PD_CARD_CONTROL(iCtl).sDATANO = 501 Then
                            '作業連番の場合、データが存在しなければデータベースをヌルで上書き保存する
                            '画面からデータテーブルに読み込み時に既に値を作成している
                            If PF_DATATABLE_FIELDCHECK(TableName, PD_DATATABLE_WORK) Then
                                .Text = PD_DATATABLE_WORK.Rows(sCol).Item(TableName).ToString
                            End If
                        Else
                            '通常のテキストボックス、ラベル処理
                            If .Format = "" Then
                                '2024/05/02 表示形式設定がされてない為、Cr_Stdが読み込めない場合、本体よりＹプロ移行不可に対応
                                .Text = PD_DATATABLE_WORK.Rows(sCol).Item(TableName).ToString
                            Else
                                Try
                                    Select Case .DataType
                                        Case "数値"
                                            If IsNumeric(PD_DATATABLE_WORK.Rows(sCol).Item(TableName).ToString) Then
                                                .Text = CType(PD_DATATABLE_WORK.Rows(sCol).Item(TableName), Double).ToString(.Format)
                                            End If
                                        Case "日付", "日時"
                                            If IsDate(PD_DATATABLE_WORK.Rows(sCol).Item(TableName).ToString) Then
                                                .Text = CType(PD_DATATABLE_WORK.Rows(sCol).Item(TableName), Date).ToString(.Format)
                                            End If
                                        Case Else
                                            .Text = Format(PD_DATATABLE_WORK.Rows(sCol).Item(TableName).ToString, .Format)
                                    End Select
                                Catch ex As Exception
                                    MsgBox("データ表示FormatErr" & Err.Description)
                                End Try
                            End If
                        End If
                    End If
                End With
            ElseIf TypeOf oCtl Is ComboBox Then
                '28.07.25タグ指定によるコントロール検索変更
                With CType(oCtl, ComboBox)
                    iCtl = CType(.Tag, Integer)
                    Select Case PD_CARD_CONTROL(iCtl).sDATANO
                        Case 0
                            TableName = "D_No"
                        Case 501
                            TableName = "W_No"
                        Case Else
                            TableName = "F" & PD_CARD_CONTROL(iCtl).sDATANO.ToString("000")
                    End Select
                    ' Mono: a Text that names no item keeps the previous record's selection (Windows clears
                    ' it), and picking that item again then changed nothing.
                    .SelectedIndex = -1
                    .Text = PD_DATATABLE_WORK.Rows(sCol).Item(TableName).ToString

                End With
            End If
        Next

        ' The displayed row becomes current only after all controls are filled, so handlers
        ' outside SMOVE read the new row.
        PD_SYORI.sCurrentRow = sCol

        ' A D_No of "0" marks a record not yet saved to the data table: the form takes the NewData
        ' colour and the status bar shows the DATANO count from the system table.
        If "0" = CType(Me.Controls.Item("textD_No"), TextBox).Text Then
            Me.BackColor = Color.FromArgb(PF_GETXMLSTRING(PD_SYSTEM_SETTING.sSettingXML, "System_Setting", "MenuColor", "NewData", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing))
            PS_SETSTATUS(0, "マスタ登録時のＤＡＮｏ: " & PD_DATATABLE_SYSTEM.Rows(0).Item("DATANO_COUNT").ToString)
        Else
            Me.BackColor = SystemColors.Control
            PS_SETSTATUS(0, "")
        End If
        SMOVE = False
    End Sub
    ''' <summary>
    ''' Saves the current row, then moves one step: when sGridRow is negative it moves through work
    ''' rows by sCurrentRow, otherwise through PD_DATATABLE_DATA rows by sGridRow, and a message is
    ''' shown at either end.
    ''' </summary>
    Private Sub RET_RECORDMOVE(ByVal bolUpDown As Boolean)
        '該当テーブルデータの最終行であれば更新処理は行わない

        If PD_SYORI.sCurrentRow = -1 Then Exit Sub

        Dim iRow As Integer
        Dim msg As New PD_XML_MSGBOX_TYPE

        ' Edits are copied into the row before moving, since RECORD_DSP overwrites the controls.
        Call DATATABLE_UPDATE(False)

        iRow = PD_SYORI.sGridRow

        ' For example, with sGridRow -1, sCurrentRow 2 and 5 work rows, PageDown moves to row 3;
        ' at row 4 the PageDown message is shown instead.
        If bolUpDown = True Then
            If iRow < 0 Then
                If PD_SYORI.sCurrentRow + 1 < PD_DATATABLE_WORK.Rows.Count Then
                    iRow = PD_SYORI.sCurrentRow + 1
                    PD_SYORI.sCurrentRow = iRow
                Else
                    PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function" & PF_XMLSTRING_INDEX("SearchStandard"), "Item" & PF_XMLSTRING_INDEX("PageDown"), "MsgBox" & PF_XMLSTRING_INDEX("Nothing"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                    Exit Sub
                End If
            Else
                If PD_SYORI.sGridRow + 1 < PD_DATATABLE_DATA.Rows.Count Then
                    iRow = iRow + 1
                    PD_SYORI.sGridRow = iRow
                Else
                    PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function" & PF_XMLSTRING_INDEX("SearchStandard"), "Item" & PF_XMLSTRING_INDEX("PageDown"), "MsgBox" & PF_XMLSTRING_INDEX("Nothing"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                    Exit Sub
                End If
            End If
        Else
            ' PageUp stops at index 0 with the PageUp message.
            If iRow < 0 Then
                If PD_SYORI.sCurrentRow = 0 Then
                    PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function" & PF_XMLSTRING_INDEX("SearchStandard"), "Item" & PF_XMLSTRING_INDEX("PageUp"), "MsgBox" & PF_XMLSTRING_INDEX("Nothing"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                    Exit Sub
                Else
                    iRow = PD_SYORI.sCurrentRow - 1
                    PD_SYORI.sCurrentRow = iRow
                End If
            Else
                If PD_SYORI.sGridRow = 0 Then
                    PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function" & PF_XMLSTRING_INDEX("SearchStandard"), "Item" & PF_XMLSTRING_INDEX("PageUp"), "MsgBox" & PF_XMLSTRING_INDEX("Nothing"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                    Exit Sub
                Else
                    iRow = iRow - 1
                    PD_SYORI.sGridRow = iRow
                End If
            End If
        End If
        ' bNew is True exactly when sGridRow is negative, so RECORD_DSP reads iRow as a work-table
        ' index.
        Call RECORD_DSP(iRow, PD_SYORI.sGridRow < 0)
    End Sub
    ''' <summary>
    ''' Saves the row and its lines, then opens DrPrintMenuSimp for the current row only; returns
    ''' True when the dialog sets customSearch, so the caller can open the search screen.
    ''' </summary>
    Private Function RET_PRINTMENU() As Boolean
        ' The preview document exists only after PREVIEW_CREATE has run; without it the PrintMenu
        ' message is shown and nothing is saved.
        If prtPreview.Document Is Nothing Then
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function", "Item" & PF_XMLSTRING_INDEX("PrintMenu"), "MsgBox" & PF_XMLSTRING_INDEX("Nothing"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            Return False
        End If
        ''固定ラインの場合・既にラインデーターの登録が完了しているとする

        If Not PD_SYSTEM_SETTING.sOriginalForm = True Then
            ' Without the original layout, RET_LINESDATAUP saves the row and pads its lines before
            ' printing.
            Call RET_LINESDATAUP()
        Else
            ' With the original layout and a lines grid, the row is added or updated, and pending
            ' grid edits are committed and written through a command builder for PDADAPTER_LINES.
            If Not Me.Controls.IndexOfKey(CN_CARDGRID) = -1 Then
                If PD_SYORI.sCurrentRow = -1 Then
                    Call DATATABLE_ADD(False)
                Else
                    Call DATATABLE_UPDATE(False)
                End If

                With CType(Me.Controls.Item(CN_CARDGRID), CS_DATAGRIDVIEW)
                    .EndEdit()
                End With
                ' EndEdit on the grid and on row 0 commits the edit still open, so Update sends
                ' it.
                PD_DATATABLE_LINES.Rows.Item(0).EndEdit()
                Dim MyAdpCommand As New OleDb.OleDbCommandBuilder(PDADAPTER_LINES)
                PDADAPTER_LINES.Update(PD_DATATABLE_LINES)
                MyAdpCommand.Dispose()
            Else
                Call RET_LINESDATAUP()
            End If
        End If
        ' Start and end index are both the current row, so the dialog prints this one record.
        Dim DrPrintMenuSimp As New DrPrintMenuSimp
        DrPrintMenuSimp.customIndexStart = PD_SYORI.sCurrentRow
        DrPrintMenuSimp.customIndexEnd = PD_SYORI.sCurrentRow
        DrPrintMenuSimp.customOwnerForm = Me
        With DrPrintMenuSimp
            Dim bolCheck As DialogResult = Nothing

            Try

                '単印刷処理
                PD_ADAPTER_PRINT = PD_adapter_WORK
                PD_DATATABLE_PRINT = New DataTable
                PD_DATATABLE_PRINT = PD_DATATABLE_WORK
                PS_PRINTFIELDID()

                ' The layout name, page count and the two code fields are read from the current
                ' work row; a failure here is reported, and the dialog still opens.
                Dim DtRowData As DataRow = PD_DATATABLE_WORK.Rows(PD_SYORI.sCurrentRow)
                If Nothing <> PD_SYSTEM_SETTING.sPrintLayoutName Then
                    .customLayoutName = DtRowData.Item(PD_SYSTEM_SETTING.sPrintLayoutName).ToString     'レイアウト
                End If
                ' An empty page-count value gives 1 page.
                If Not PD_SYSTEM_SETTING.sPrintPagesField = Nothing Then
                    If Nothing = DtRowData.Item(PD_SYSTEM_SETTING.sPrintPagesField).ToString Then
                        .customPrintPage = 1
                    Else
                        .customPrintPage = DtRowData.Item(PD_SYSTEM_SETTING.sPrintPagesField)     'データ参照印刷枚数
                    End If
                End If
                ' A value that is not numeric becomes -1.
                If Not PD_SYSTEM_SETTING.sNinusiNoField = Nothing Then
                    If IsNumeric(DtRowData.Item(PD_SYSTEM_SETTING.sNinusiNoField).ToString) Then
                        .customNinusiNo = DtRowData.Item(PD_SYSTEM_SETTING.sNinusiNoField)     '荷主Ｎｏ
                    Else
                        .customNinusiNo = -1
                    End If
                End If
                If Not PD_SYSTEM_SETTING.sNinusiCDField = Nothing Then
                    ' The first character of sNinusiCDField is dropped before it is used as the
                    ' column name.
                    .customNinusiCD = DtRowData.Item(PD_SYSTEM_SETTING.sNinusiCDField.Substring(1)).ToString   '荷主コード
                End If

            Catch ex As Exception
                MsgBox("単印刷処理エラー(fRCardSimp:S_RET_PRINTMENU)/" & Err.Description)
            End Try

            ' ShowDialog blocks until the print dialog closes; only customSearch decides the
            ' result.
            bolCheck = .ShowDialog()

            If .customSearch = True Then
                Return True
            End If

        End With
        Return False
    End Function
    ''' <summary>
    ''' Saves the row before switching to FRGrid, then closes and disposes this screen.
    ''' </summary>
    Private Sub RET_GRID()
        Call DATATABLE_UPDATE(False)
        FRGrid.Show()
        Me.Close()
        MyBase.Dispose()
    End Sub
    ''' <summary>
    ''' On Error Resume Next lets the screen close even when showing FRFind fails.
    ''' </summary>
    Private Sub RET_SEARCH()
        On Error Resume Next
        FRFind.Show()
        Me.Close()
    End Sub
    ''' <summary>
    ''' Saves the current row and makes sure its detail lines reach sLinesCount for the current
    ''' menu, reloading PD_DATATABLE_LINES and setting PintSubCol.
    ''' </summary>
    Private Sub RET_LINESDATAUP()
        '================================================
        Dim lWork_D_No As Long = Nothing, lWork_W_No As Long = Nothing
        Dim iWorkCount As Integer = Nothing   'データカウント

        Dim bolNo As Boolean = False
        Try
            ' An empty W_No box, or no such box, sets bolNo, which lets DATATABLE_UPDATE allocate
            ' a W_No under MS0101.
            If DirectCast(Me.Controls.Item("textW_No"), CS_MaxByteTextBox).Text = "" Then
                '明細追加の場合Trueの値を返す
                bolNo = True
            Else
                bolNo = False
            End If
        Catch ex As Exception
            bolNo = True
        End Try

        ' Row -1 is new, so the row is added; otherwise the existing row is updated.
        If PD_SYORI.sCurrentRow = -1 Then
            DATATABLE_ADD(bolNo)
        Else
            Call DATATABLE_UPDATE(bolNo)
        End If


        '明細の場合、作業明細ファイルが無い時の処理が必要
        'ライン処理================
        '作業明細を確認して無ければ固定明細の先頭ｎ行分コピー
        If PD_SYSTEM_SETTING.sLinesCheck = True Then
            '既に書いた連番を再読み込み
            Dim drwork As DataRow = PD_DATATABLE_WORK.Rows(PD_SYORI.sCurrentRow)
            ' An empty D_No counts as 0, which later skips copying master lines.
            If drwork.Item("D_No").ToString = "" Then
                lWork_D_No = 0
            Else
                lWork_D_No = drwork.Item("D_No")
            End If
            ' Under MS0401 W_No is not read and stays 0.
            If Not PD_SYORI.sMenuRet = "MS0401" Then lWork_W_No = drwork.Item("W_No")
            'カウント処理
            iWorkCount = 0
            Select Case PD_SYORI.sMenuRet
                Case "MS0401"
                    '全体部分では方単体明細のみを処理する
                    '作業ファイル部分ラインのカウント
                    '   「D_No」によるカウント
                    PD_SQLWORK = "Select Count(D_No) as 件数 From DMDataLines Where D_No=" & PD_DATATABLE_WORK.Rows(PD_SYORI.sCurrentRow).Item("D_No").ToString
                    ' Under MS0401 lines live in DMDataLines under D_No; missing L_No values up to
                    ' sLinesCount are inserted as empty lines.
                    iWorkCount = Integer.Parse(PF_EXECUTESCALAR(PD_SQLWORK, 0, False))
                    '行数不足の場合の最大行までの空行を補充する
                    Dim i As Integer
                    ' For example, with 7 lines and sLinesCount 10, L_No 8, 9 and 10 are inserted.
                    If iWorkCount < PD_SYSTEM_SETTING.sLinesCount Then
                        For i = iWorkCount + 1 To PD_SYSTEM_SETTING.sLinesCount
                            PD_SQLWORK = "INSERT INTO DMDataLines (D_No,L_No) Values(" & lWork_D_No.ToString & "," & i.ToString & ")"
                            PF_EXECUTENONQUERY(PD_SQLWORK, 0, False)
                        Next
                    End If
                    'データテーブルに反映
                    PD_SQLWORK = "Select * From DMDataLines Where D_No=" & lWork_D_No.ToString & " And L_No<=" & PD_SYSTEM_SETTING.sLinesCount.ToString & " Order By L_No"
                    PD_DATATABLE_LINES = New DataTable()
                    PDADAPTER_LINES = New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
                    PDADAPTER_LINES.Fill(PD_DATATABLE_LINES)
                    PintSubCol = 3

                ' Under MS0101 and MS0201 lines live in DWDataLines under W_No in the work
                ' database.
                Case "MS0101", "MS0201"
                    '作業ファイル部分ラインのカウント
                    '   「D_No=0またはNull」の場合	
                    '   作業ラインに登録
                    Try
                        ' Pending edits in the current lines table are written first, so the count
                        ' below sees them; errors here are ignored.
                        If Not (PDADAPTER_LINES Is Nothing) Then
                            If Not (PD_DATATABLE_LINES Is Nothing) Then
                                PDADAPTER_LINES.Update(PD_DATATABLE_LINES)
                            End If
                        End If
                    Catch ex As Exception

                    End Try

                    PD_SQLWORK = "Select Count(W_No) as 件数 From DWDataLines Where W_No=" & PD_DATATABLE_WORK.Rows(PD_SYORI.sCurrentRow).Item("W_No").ToString

                    iWorkCount = Integer.Parse(PF_EXECUTESCALAR(PD_SQLWORK, 1, False))
                    If iWorkCount < PD_SYSTEM_SETTING.sLinesCount Then
                        ' A record with a D_No first copies its master lines from DMDataLines; a
                        ' new record with D_No 0 only gets empty lines.
                        If Not lWork_D_No = 0 Then
                            ' The IN clause names the work database file, so this statement runs
                            ' on the data connection but inserts into the work file's DWDataLines.
                            PD_SQLWORK = "INSERT INTO DWDataLines (D_No,L_No,W_NO," & PD_MASKLIST_LINE & ") In '" & PD_SYSTEM_SETTING.sWorkFolder & "_work.mdb' "
                            PD_SQLWORK = PD_SQLWORK & " SELECT D_No, L_No, " & PD_DATATABLE_WORK.Rows(PD_SYORI.sCurrentRow).Item("W_No").ToString & " AS W_NO, " & PD_MASKLIST_LINE & " "
                            PD_SQLWORK = PD_SQLWORK & "FROM DMDataLines WHERE D_No=" & lWork_D_No.ToString & " And L_No>" & iWorkCount.ToString
                            PF_EXECUTENONQUERY(PD_SQLWORK, 0, False)

                            'データテーブルに反映
                            PD_SQLWORK = "Select * From DWDataLines Where W_No=" & lWork_W_No.ToString & " Order By L_No"
                            PD_DATATABLE_LINES = New DataTable()
                            PDADAPTER_LINES = New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_WORK)
                            Dim MyAdpCommand As New OleDb.OleDbCommandBuilder(PDADAPTER_LINES)
                            MyAdpCommand.ConflictOption = ConflictOption.OverwriteChanges
                            MyAdpCommand.SetAllValues = False

                            PDADAPTER_LINES.Fill(PD_DATATABLE_LINES)
                            PS_LINEDEFAULT(PD_DATATABLE_LINES)
                            PDADAPTER_LINES.Update(PD_DATATABLE_LINES)
                            MyAdpCommand.Dispose()
                        End If
                    End If
                    '行数不足の場合の最大行までの空行を補充する
                    '   空行を作業ラインに登録
                    PD_SQLWORK = "Select Count(W_No) as 件数 From DWDataLines Where W_No=" & PD_DATATABLE_WORK.Rows(PD_SYORI.sCurrentRow).Item("W_No").ToString
                    iWorkCount = CInt(PF_EXECUTESCALAR(PD_SQLWORK, 1, False))
                    ' Any lines still missing are inserted empty with L_No counting up to
                    ' sLinesCount, then reloaded and given PS_LINEDEFAULT values.
                    If iWorkCount < PD_SYSTEM_SETTING.sLinesCount Then
                        For i As Integer = iWorkCount + 1 To PD_SYSTEM_SETTING.sLinesCount
                            PD_SQLWORK = "INSERT INTO DWDataLines (D_No,L_No,W_NO) Values(" & lWork_D_No.ToString & "," & i.ToString & "," & lWork_W_No.ToString & ")"
                            PF_EXECUTENONQUERY(PD_SQLWORK, 1, False)
                        Next
                        'データテーブルに反映
                        PD_SQLWORK = "Select * From DWDataLines Where W_No=" & lWork_W_No.ToString & " Order By L_No"
                        PD_DATATABLE_LINES = New DataTable()
                        PDADAPTER_LINES = New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_WORK)
                        Dim MyAdpCommand2 As New OleDb.OleDbCommandBuilder(PDADAPTER_LINES)
                        MyAdpCommand2.ConflictOption = ConflictOption.OverwriteChanges
                        MyAdpCommand2.SetAllValues = False
                        PDADAPTER_LINES.Fill(PD_DATATABLE_LINES)
                        PS_LINEDEFAULT(PD_DATATABLE_LINES)
                        PDADAPTER_LINES.Update(PD_DATATABLE_LINES)
                        MyAdpCommand2.Dispose()
                    End If
                    'データテーブルに反映
                    PD_SQLWORK = "Select * From DWDataLines Where W_No=" & lWork_W_No.ToString & " Order By L_No"
                    ' The final reload has no command builder, so this adapter has no update
                    ' command of its own.
                    PD_DATATABLE_LINES = New DataTable()
                    PDADAPTER_LINES = New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_WORK)
                    PDADAPTER_LINES.Fill(PD_DATATABLE_LINES)
                    PintSubCol = 4

                ' Under MS0301 lines are counted, copied and read in DHDataLines on the data
                ' connection.
                Case "MS0301"
                    '作業ファイル部分ラインのカウント
                    '   「D_No」によるカウント
                    PD_SQLWORK = "Select Count(D_No) as 件数 From DHDataLines Where W_No=" & PD_DATATABLE_WORK.Rows(PD_SYORI.sCurrentRow).Item("W_No").ToString
                    iWorkCount = Integer.Parse(PF_EXECUTESCALAR(PD_SQLWORK, 0, False))
                    '行数不足の場合の最大行までの空行を補充する
                    '   空行を履歴ラインに登録
                    If iWorkCount < PD_SYSTEM_SETTING.sLinesCount Then
                        ' In MS0301 the missing lines are copied within DHDataLines under this
                        ' row's W_No, in the data database, where they are counted and read.
                        PD_SQLWORK = "INSERT INTO DHDataLines (D_No,L_No,W_No," & PD_MASKLIST_LINE & ") "
                        PD_SQLWORK = PD_SQLWORK & " SELECT D_No, L_No, " & PD_DATATABLE_WORK.Rows(PD_SYORI.sCurrentRow).Item("W_No").ToString & " AS W_NO, " & PD_MASKLIST_LINE & " "
                        PD_SQLWORK = PD_SQLWORK & "FROM DHDataLines WHERE D_No=" & lWork_D_No.ToString & " And L_No>" & iWorkCount.ToString
                        PF_EXECUTENONQUERY(PD_SQLWORK, 0, False)

                    End If
                    'データテーブルに反映
                    PD_SQLWORK = "Select * From DHDataLines Where W_No=" & PD_DATATABLE_WORK.Rows(PD_SYORI.sCurrentRow).Item("W_No").ToString & " Order By L_No"
                    PD_DATATABLE_LINES = New DataTable()
                    PDADAPTER_LINES = New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
                    PDADAPTER_LINES.Fill(PD_DATATABLE_LINES)
                    PintSubCol = 4

            End Select
        End If
    End Sub

    ''' <summary>
    ''' Opens FRLines modally after saving the row and padding lines, telling it which control was
    ''' active through its name.
    ''' </summary>
    Private Sub RET_LINES()
        'ライン処理================
        If PD_SYSTEM_SETTING.sLinesCheck = True Then
            Call RET_LINESDATAUP()

            PD_SYORI.sDblFrm = True
            Dim frmLines As FRLines
            Try
                ' The caption is set to "LinesOpen" before FRLines opens.
                Me.Text = "LinesOpen"
                frmLines = New FRLines With {
                    .CustomOwnerName = Me.Name,
                    .CustomOwnerForm = Me
                }
                'コントロール名を入力タグから取得する
                For Each CS As Control In Me.Controls
                    ' Labels are skipped; the first control whose numeric Tag equals
                    ' SACTIVECONTROLID names the control for FRLines.
                    If TypeOf CS Is Label Then
                    ElseIf IsNumeric(CS.Tag) Then
                        If Integer.Parse(CS.Tag.ToString) = SACTIVECONTROLID Then
                            frmLines.CustomCTLNAME = CS.Name
                            Exit For
                        End If
                    End If
                Next
                frmLines.ShowDialog()
                ' FRLines can set sMenuRet to MM0101, which closes the main form.
                If PD_SYORI.sMenuRet = "MM0101" Then Call RET_CLOSE()
            Catch ex As Exception
                PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "FRLines", "Form", "MsgBox" & PF_XMLSTRING_INDEX("GridOpen"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            End Try
        End If
    End Sub


    ''' <summary>
    ''' Gives a new work row its W_No, then pads its DWDataLines to sLinesCount, copying master
    ''' lines when D_No is set; the steps match the MS0101 branch of RET_LINESDATAUP.
    ''' </summary>
    Private Sub WORKNO_ADD()
        '作業連番追加処理
        Try
            Dim lWork_D_No As Long = 0, lWork_W_No As Long = 0
            If PD_connection_DATA.State = ConnectionState.Closed Then
                PD_connection_DATA.Open()
            End If
            '新規の場合・追加処理から　継続処理
            If Nothing = PD_DATATABLE_WORK.Rows(PD_SYORI.sCurrentRow).Item("W_No").ToString Then
                ' The counter in SSSetting is read, given to the row and stored back plus one, so
                ' with 120 stored the row gets 120 and the setting becomes 121.
                PD_SQLWORK = "Select WorkNo_Count " &
                             "From SSSetting"

                lWork_W_No = Long.Parse(PF_EXECUTESCALAR(PD_SQLWORK, 0, True))

                PD_DATATABLE_WORK.Rows(PD_SYORI.sCurrentRow).Item("W_No") = lWork_W_No

                PD_SQLWORK = "Update SSSetting " &
                             "Set WorkNo_Count = " & (lWork_W_No + 1).ToString

                PF_EXECUTENONQUERY(PD_SQLWORK, 0, True)
            End If
            'ライン処理================
            '作業明細を確認して無ければ固定明細の先頭ｎ行分コピー
            If PD_SYSTEM_SETTING.sLinesCheck = True Then
                '既に書いた連番を再読み込み
                Dim drwork As DataRow = PD_DATATABLE_WORK.Rows(PD_SYORI.sCurrentRow)
                If drwork.Item("D_No").ToString = "" Then
                    lWork_D_No = 0
                Else
                    lWork_D_No = drwork.Item("D_No")
                End If
                lWork_W_No = drwork.Item("W_No")
                'カウント処理
                Dim iWorkCount As Integer = 0
                ' Pending grid edits are written before counting; any error is ignored.
                Try
                    If Not (PDADAPTER_LINES Is Nothing) Then
                        If Not (PD_DATATABLE_LINES Is Nothing) Then
                            PDADAPTER_LINES.Update(PD_DATATABLE_LINES)
                        End If
                    End If
                Catch ex As Exception

                End Try

                PD_SQLWORK = "Select Count(W_No) as 件数 From DWDataLines Where W_No=" & PD_DATATABLE_WORK.Rows(PD_SYORI.sCurrentRow).Item("W_No").ToString
                iWorkCount = Integer.Parse(PF_EXECUTESCALAR(PD_SQLWORK, 1, False))
                ' Master lines are copied only when D_No is not 0 and fewer than sLinesCount work
                ' lines exist.
                If iWorkCount < PD_SYSTEM_SETTING.sLinesCount Then
                    If Not lWork_D_No = 0 Then
                        PD_SQLWORK = "INSERT INTO DWDataLines (D_No,L_No,W_NO," & PD_MASKLIST_LINE & ") In '" & PD_SYSTEM_SETTING.sWorkFolder & "_work.mdb' "
                        PD_SQLWORK = PD_SQLWORK & " SELECT D_No, L_No, " & PD_DATATABLE_WORK.Rows(PD_SYORI.sCurrentRow).Item("W_No").ToString & " AS W_NO, " & PD_MASKLIST_LINE & " "
                        PD_SQLWORK = PD_SQLWORK & "FROM DMDataLines WHERE D_No=" & lWork_D_No.ToString & " And L_No>" & iWorkCount.ToString
                        PF_EXECUTENONQUERY(PD_SQLWORK, 0, False)

                        'データテーブルに反映
                        PD_SQLWORK = "Select * From DWDataLines Where W_No=" & lWork_W_No.ToString & " Order By L_No"
                        PD_DATATABLE_LINES = New DataTable()
                        PDADAPTER_LINES = New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_WORK)
                        Dim MyAdpCommand As New OleDb.OleDbCommandBuilder(PDADAPTER_LINES)
                        MyAdpCommand.ConflictOption = ConflictOption.OverwriteChanges
                        MyAdpCommand.SetAllValues = False
                        PDADAPTER_LINES.Fill(PD_DATATABLE_LINES)
                        PS_LINEDEFAULT(PD_DATATABLE_LINES)
                        PDADAPTER_LINES.Update(PD_DATATABLE_LINES)
                        MyAdpCommand.Dispose()
                    End If
                End If
                '行数不足の場合の最大行までの空行を補充する
                '   空行を作業ラインに登録
                PD_SQLWORK = "Select Count(W_No) as 件数 From DWDataLines Where W_No=" & PD_DATATABLE_WORK.Rows(PD_SYORI.sCurrentRow).Item("W_No").ToString
                iWorkCount = CInt(PF_EXECUTESCALAR(PD_SQLWORK, 1, False))
                ' Blank lines fill the rest up to sLinesCount, then the table is reloaded with
                ' PS_LINEDEFAULT values and written back.
                If iWorkCount < PD_SYSTEM_SETTING.sLinesCount Then
                    For i As Integer = iWorkCount + 1 To PD_SYSTEM_SETTING.sLinesCount
                        PD_SQLWORK = "INSERT INTO DWDataLines (D_No,L_No,W_NO) Values(" & lWork_D_No.ToString & "," & i.ToString & "," & lWork_W_No.ToString & ")"
                        PF_EXECUTENONQUERY(PD_SQLWORK, 1, False)
                    Next
                    'データテーブルに反映
                    PD_SQLWORK = "Select * From DWDataLines Where W_No=" & lWork_W_No.ToString & " Order By L_No"
                    PD_DATATABLE_LINES = New DataTable()
                    PDADAPTER_LINES = New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_WORK)
                    Dim MyAdpCommand2 As New OleDb.OleDbCommandBuilder(PDADAPTER_LINES)
                    MyAdpCommand2.ConflictOption = ConflictOption.OverwriteChanges
                    MyAdpCommand2.SetAllValues = False
                    PDADAPTER_LINES.Fill(PD_DATATABLE_LINES)
                    PS_LINEDEFAULT(PD_DATATABLE_LINES)
                    PDADAPTER_LINES.Update(PD_DATATABLE_LINES)
                    MyAdpCommand2.Dispose()
                End If
                'データテーブルに反映
                PD_SQLWORK = "Select * From DWDataLines Where W_No=" & lWork_W_No.ToString & " Order By L_No"
                PD_DATATABLE_LINES = New DataTable()
                PDADAPTER_LINES = New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_WORK)
                PDADAPTER_LINES.Fill(PD_DATATABLE_LINES)
                PintSubCol = 4
            End If
        Catch ex As Exception
            MsgBox("作業連番追加" & Err.Description)
        End Try
    End Sub
    ''' <summary>
    ''' Builds a new work row from the controls, appends it and makes it current, then enables the
    ''' Grid menu once the table has two or more rows.
    ''' </summary>
    Private Sub DATATABLE_ADD(ByVal bolNo As Boolean)

        'データテーブルに当該行を追加する
        Try
            Dim iForm As Integer = 0
            Dim sFName As String = ""
            Dim HangeDr As DataRow = PD_DATATABLE_WORK.NewRow()
            '新規の場合に操作されていないコントロールのリセット
            For Each CS As Control In Me.Controls
                If TypeOf CS Is CS_MaxByteTextBox Then
                    With CType(CS, CS_MaxByteTextBox)
                        iForm = PD_CARD_CONTROL(CInt(.Tag)).sDATANO
                        Select Case iForm
                            Case 0
                                sFName = "D_No"
                            Case 501
                                sFName = "W_No"
                            Case Else
                                sFName = "F" & iForm.ToString("000")
                        End Select
                        If .Name.PadRight(5).Substring(0, 5) = "check" Then
                            If .Text = "" Then
                                HangeDr.Item(sFName) = False
                            Else
                                HangeDr.Item(sFName) = True
                            End If
                        Else
                            If .Text = "" Then
                                ' An empty D_No box is saved as "0" and shown as "0", which
                                ' RECORD_DSP and Validating treat as an unsaved record.
                                If iForm = 0 Then
                                    HangeDr.Item(sFName) = "0"
                                    .Text = "0"
                                Else
                                    HangeDr.Item(sFName) = System.DBNull.Value
                                End If
                            Else
                                HangeDr.Item(sFName) = .Text
                            End If
                        End If
                    End With
                ElseIf TypeOf CS Is ComboBox Then
                    With CType(CS, ComboBox)
                        iForm = PD_CARD_CONTROL(CInt(.Tag)).sDATANO
                        Select Case iForm
                            Case 0
                                sFName = "D_No"
                            Case 501
                                sFName = "W_No"
                            Case Else
                                sFName = "F" & iForm.ToString("000")
                        End Select
                        If .Text = "" Then
                            HangeDr.Item(sFName) = System.DBNull.Value
                        Else
                            HangeDr.Item(sFName) = .Text
                        End If
                    End With
                End If
            Next

            ' The row is added only after every control is copied; an error ends the loop and the
            ' row is not added.
            PD_DATATABLE_WORK.Rows.Add(HangeDr)
            PD_SYORI.sCurrentRow = PD_DATATABLE_WORK.Rows.Count - 1
        Catch ex As Exception
            MsgBox("データテーブル追加" & Err.Description)
        End Try
        With FMMain.FncMenu
            ' With fewer than two rows the Grid menu is disabled, since the grid would show only
            ' this record.
            If PD_DATATABLE_WORK.Rows.Count < 2 Then
                .Items.Item("Grid").Enabled = False
            Else
                .Items.Item("Grid").Enabled = True
            End If
        End With
    End Sub
    ''' <summary>
    ''' Copies every text box and combo box into the current work row; under MS0101 with bolNo set
    ''' it first gives an empty W_No a value from the SSSetting counter and shows it.
    ''' </summary>
    Private Sub DATATABLE_UPDATE(ByVal bolNo As Boolean)
        Dim lWork_No As Long = 0
        Try
            ' bolNo comes from RET_LINESDATAUP; other callers pass False, so they never allocate a
            ' W_No here.
            If bolNo = True Then
                If PD_SYORI.sMenuRet = "MS0101" Then
                    If "" = PD_DATATABLE_WORK.Rows(PD_SYORI.sCurrentRow).Item("W_No").ToString Then
                        If PD_connection_DATA.State = ConnectionState.Closed Then
                            PD_connection_DATA.Open()
                        End If
                        PD_SQLWORK = "Select WorkNo_Count " &
                                     "From SSSetting"
                        lWork_No = Long.Parse(PF_EXECUTESCALAR(PD_SQLWORK, 0, True))
                        PD_SQLWORK = "Update SSSetting " &
                                     "Set WorkNo_Count = " & (lWork_No + 1).ToString

                        PF_EXECUTENONQUERY(PD_SQLWORK, 0, True)
                        PD_DATATABLE_WORK.Rows(PD_SYORI.sCurrentRow).Item("W_No") = lWork_No
                    Else
                        lWork_No = CInt(PD_DATATABLE_WORK.Rows(PD_SYORI.sCurrentRow).Item("W_No"))
                    End If
                    Try
                        CType(Me.Controls.Item("textW_No"), CS_MaxByteTextBox).Text = lWork_No.ToString
                    Catch ex As Exception
                    End Try
                End If
            End If
        Catch ex As Exception
            MsgBox("作業連番追加" & Err.Description)
        End Try


        'データテーブルに当該行を更新する
        Try
            Dim iForm As Integer = 0
            Dim sFName As String = ""
            ' sCurrentRow must point at an existing row; check boxes store Boolean values and
            ' empty text stores DBNull.
            Dim DtRowData As DataRow = PD_DATATABLE_WORK.Rows(PD_SYORI.sCurrentRow)
            ' An exception ends the copy, and fields after the failing control are not updated; its
            ' message is shown, as FRCard's update shows it.
            For Each CS As Control In Me.Controls
                If TypeOf CS Is CS_MaxByteTextBox Then
                    With CType(CS, CS_MaxByteTextBox)
                        iForm = PD_CARD_CONTROL(CInt(.Tag)).sDATANO
                        Select Case iForm
                            Case 0
                                sFName = "D_No"
                            Case 501
                                sFName = "W_No"
                            Case Else
                                sFName = "F" & iForm.ToString("000")
                        End Select
                        If .Name.PadRight(5).Substring(0, 5) = "check" Then
                            If .Text = "" Then
                                DtRowData.Item(sFName) = False
                            Else
                                DtRowData.Item(sFName) = True
                            End If
                        Else
                            If .Text = "" Then
                                DtRowData.Item(sFName) = System.DBNull.Value
                            Else
                                DtRowData.Item(sFName) = .Text
                            End If
                        End If
                    End With
                ElseIf TypeOf CS Is ComboBox Then
                    With CType(CS, ComboBox)
                        iForm = PD_CARD_CONTROL(CInt(.Tag)).sDATANO
                        Select Case iForm
                            Case 0
                                sFName = "D_No"
                            Case 501
                                sFName = "W_No"
                            Case Else
                                sFName = "F" & iForm.ToString("000")
                        End Select
                        If .Text = "" Then
                            DtRowData.Item(sFName) = System.DBNull.Value
                        Else
                            DtRowData.Item(sFName) = .Text
                        End If
                    End With
                End If
            Next
        Catch ex As Exception
            MsgBox("更新エラー" & Err.Description)
        End Try
    End Sub

    '2015.07.14

    Private Sub TextBox_TextChanged(sender As Object, e As EventArgs)
        ' Marks the box as changed and, when its control names a target field, passes sender and
        ' target to PS_FURIKANA.
        If SMOVE Then           'テキストボックス変更の場合
            Exit Sub
        End If
        If PD_DATATABLE_WORK Is Nothing Then Exit Sub
        If TypeOf sender Is CS_MaxByteTextBox = False Then Exit Sub

        Try
            ' Text written during postal support does not count as a user change.
            If Not SSUPPORTIN Then STEXTBOXCHANGE = True
            Dim iForm As Integer = Integer.Parse(CType(sender, CS_MaxByteTextBox).Tag.ToString)
            Dim iField As Integer = 0
            ' A positive sFURIKANASET names the target box, so 12 looks for "textField12"; only
            ' the first match is used.
            If PD_CARD_CONTROL(iForm).sFURIKANASET > 0 Then
                iField = PD_CARD_CONTROL(iForm).sFURIKANASET
                For Each oCtl As Control In Me.Controls
                    If TypeOf oCtl Is CS_MaxByteTextBox AndAlso oCtl.Name = "textField" & iField Then
                        Dim CF As CS_MaxByteTextBox = CType(sender, CS_MaxByteTextBox)
                        Dim CT As CS_MaxByteTextBox = CType(oCtl, CS_MaxByteTextBox)
                        Call PS_FURIKANA(CF, CT)
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Refuses text that doesn't fit a numeric type (1) or a date type (2 or 4) and keeps focus in
    ''' the box; for saved records, PF_OVERLAP_CARD then reports fields whose values overlap other
    ''' records.
    ''' </summary>
    Private Sub TextBox_Validating(sender As Object, e As CancelEventArgs)
        If PD_SYORI.sAppEnd Then Exit Sub
        If SMOVE Then
            Exit Sub
        End If
        With CType(sender, TextBox)
            Dim iForm As Integer = Integer.Parse(.Tag.ToString)

            If CType(sender, TextBox).Text <> "" Then
                ' Empty text is never refused.
                Select Case PD_CARD_CONTROL(iForm).sDATATYPE
                    Case (1)
                        '入力値が数値でない場合エラーとする
                        If Not IsNumeric(.Text) Then
                            If SREFUSED <> .Name & .Text Then PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "MsgBox" & PF_XMLSTRING_INDEX("ErrInput"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                            SREFUSED = .Name & .Text
                            e.Cancel = True
                            Exit Sub
                        End If
                    Case (2), (4)
                        '入力値が日付でない場合エラーとする
                        If Not IsDate(.Text) Then
                            If SREFUSED <> .Name & .Text Then PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "MsgBox" & PF_XMLSTRING_INDEX("ErrInput"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                            SREFUSED = .Name & .Text
                            e.Cancel = True
                            Exit Sub
                        End If
                    Case Else

                End Select
            End If
            'Excel.Closeによる制御が入る場合があります。
            '処理内容でそれを判断する場合の処理
            If PD_SYORI.sMenuRet = "MS0301" Then Exit Sub


            ' Overlap checks run only for records that have a D_No and not under MS0301.
            If "0" = CType(Me.Controls.Item("textD_No"), TextBox).Text Then Exit Sub

            ' A positive return is the count of overlapping records; the message only informs and
            ' does not cancel the leave.
            Dim iRet As Integer = PF_OVERLAP_CARD(False, Me, .Name.ToString)

            If iRet > 0 Then

                sMsg = PF_GETXMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "MsgBox" & PF_XMLSTRING_INDEX("textBoxOverlap"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                Dim sOverlap As String = Nothing
                ' Each F_Name is added with a leading comma, then Substring(1) drops the first
                ' one, so names A and B give "(A,B)".
                For idx As Integer = 0 To PD_ROWOVERLAP.Length - 1
                    sOverlap = sOverlap & "," & PD_ROWOVERLAP(idx).Item("F_Name").ToString
                Next
                sOverlap = "(" & sOverlap.Substring(1) & ")"
                MsgBox(sMsg.sMSGTEXT.Replace("_NO_", iRet.ToString).Replace("_FIELD_", sOverlap), sMsg.sMSGSTYLE, sMsg.sMSGTITLE)
            End If
        End With
    End Sub
    ''' <summary>
    ''' Escape closes only the first owned form named DrReference; other owned forms stay open.
    ''' </summary>
    Private Sub RET_ESCAPE()
        Dim frmSans As Form
        For Each frmSans In Me.OwnedForms
            If frmSans.Name = "DrReference" Then
                frmSans.Close()
                Exit Sub
            End If

        Next
    End Sub
    ''' <summary>
    ''' Selects the text, applies the control's IME mode and, for support codes starting with 2 to
    ''' 5, opens DrReference modally; an OK result moves focus to the next control.
    ''' </summary>
    Private Sub TextBox_Enter(sender As Object, e As System.EventArgs)
        With CType(sender, CS_MaxByteTextBox)
            .SelectionStart = 0
            .SelectionLength = 255
            Dim iForm As Integer = CInt(.Tag.ToString)
            .ImeMode = PD_CARD_CONTROL(iForm).sIntIMEMODE
            STAB = .TabIndex
            If PD_CARD_CONTROL(iForm).sINPUTSUPPORT Is Nothing Then
                Exit Sub
            End If
            Dim sSanyo As String = PD_CARD_CONTROL(iForm).sINPUTSUPPORT
            ' sReferenceOpen blocks a second reference dialog while one is already showing.
            If Not PD_SYORI.sReferenceOpen Then
                Select Case sSanyo.PadRight(1).Substring(0, 1)
                    Case "2", "3", "4", "5"
                        Me.FrmR = New DrReference With {
                            .CustomSansyo = sSanyo,
                            .CustomOwnerForm = Me,
                            .CustomCardCheck = False,
                            .CustomLeft = PD_CARD_CONTROL(iForm).sREFERENCELEFT,
                            .CustomTop = PD_CARD_CONTROL(iForm).sREFERENCETOP,
                            .CustomWidth = PD_CARD_CONTROL(iForm).sREFERENCEWIDTH,
                            .CustomHeight = PD_CARD_CONTROL(iForm).sREFERENCEHEIGHT,
                            .CustomFont = PD_CARD_CONTROL(iForm).sREFERENCEFONT
                        }
                        FrmR.CustomSearch = .Text
                        FrmR.CsImeMode = .ImeMode
                        FrmR.CsCtlWidth = .Width
                        PD_SYORI.sReferenceOpen = True
                        FrmR.Owner = Me
                        ' FrmR owns its own result; this screen only moves focus on OK and then
                        ' disposes it.
                        If FrmR.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                            Me.SelectNextControl(CType(sender, CS_MaxByteTextBox), True, True, True, True)
                        End If
                        FrmR.Dispose()

                End Select
            End If
        End With
    End Sub
    ''' <summary>
    ''' Writes the box to the current row and, when its text changed, runs postal support, postal
    ''' barcode, form calculation and a preview rebuild, in that order.
    ''' </summary>
    Private Sub TextBox_Leave(sender As Object, e As System.EventArgs)
        If SMOVE Then           'テキストボックス変更の場合
            Exit Sub
        End If
        If -1 = PD_SYORI.sCurrentRow Then Exit Sub
        If TypeOf sender Is CS_MaxByteTextBox = False Then Exit Sub
        If PD_DATATABLE_WORK Is Nothing Then Exit Sub
        Dim iForm As Integer = CType(sender, CS_MaxByteTextBox).Tag
        Dim iNow As Integer = 0

        With CType(sender, CS_MaxByteTextBox)
            ' The name is always "F" plus the data number here, so D_No and W_No boxes give F000
            ' and F501 and are left out.
            Dim sFName = "F" & PD_CARD_CONTROL(CInt(.Tag)).sDATANO.ToString("000")
            If "F000" = sFName OrElse "F501" = sFName Then Exit Sub
            If .Name.PadRight(5).Substring(0, 5) = "check" Then
                If .Text = "" Then
                    PD_DATATABLE_WORK.Rows(PD_SYORI.sCurrentRow).Item(sFName) = False
                Else
                    PD_DATATABLE_WORK.Rows(PD_SYORI.sCurrentRow).Item(sFName) = True
                End If
            Else
                If .Text = "" Then

                    PD_DATATABLE_WORK.Rows(PD_SYORI.sCurrentRow).Item(sFName) = System.DBNull.Value
                Else
                    ' A text its column can't hold (a date field's 2024/13/01) is left out of the row:
                    ' Validating, raised after Leave, refuses it with its message.
                    Try
                        PD_DATATABLE_WORK.Rows(PD_SYORI.sCurrentRow).Item(sFName) = .Text
                    Catch ex As Exception
                    End Try
                End If
            End If
        End With

        ' Only edits by the user trigger the follow-up work; both flags are cleared at the end.
        If STEXTBOXCHANGE Then
            '郵便番号サポートの場合処理実行
            If Not PD_CARD_CONTROL(iForm).sYUBINSET = "" Then
                SSUPPORTIN = True
                ' Characters 2 to 4 of sYUBINSET give the main target field, so "P012015016" picks
                ' textField12.
                Dim iControl As Integer = Integer.Parse(PD_CARD_CONTROL(iForm).sYUBINSET.Substring(1, 3))
                For Each oCtl As Control In Me.Controls
                    If Not TypeOf oCtl Is CS_MaxByteTextBox Then Continue For
                    If Not oCtl.Name = "textField" & iControl Then Continue For
                    '郵便コントロールが特定されたフォーム項目で検索
                    Dim CS() As CS_MaxByteTextBox = Nothing
                    Dim oCtl2 As Control
                    If 4 < PD_CARD_CONTROL(iForm).sYUBINSET.Length Then
                        ' Each further group of three characters names one more target box;
                        ' "P012015016" gives (10 - 4) / 3 = 2 groups, textField15 and textField16.
                        ReDim CS((PD_CARD_CONTROL(iForm).sYUBINSET.Length - 4) / 3 - 1)
                        For iCnt As Integer = 0 To (PD_CARD_CONTROL(iForm).sYUBINSET.Length - 4) / 3 - 1
                            iControl = PD_CARD_CONTROL(iForm).sYUBINSET.Substring(4 + (iCnt * 3), 3)
                            ' A group of "000" leaves that slot Nothing.
                            If 0 = iControl Then
                                Continue For
                            End If
                            For Each oCtl2 In Me.Controls
                                If Not TypeOf oCtl2 Is CS_MaxByteTextBox Then Continue For
                                If Not oCtl2.Name = "textField" & iControl Then Continue For
                                CS(iCnt) = CType(oCtl2, CS_MaxByteTextBox)
                                'オリジナルフォームのため制限なし
                                Exit For
                            Next
                        Next
                    End If
                    ' PF_POSTALSUPPOT gets the source, main target, setting and extra targets; a
                    ' True result stops the search.
                    If PF_POSTALSUPPOT(CType(sender, CS_MaxByteTextBox), CType(oCtl, CS_MaxByteTextBox), PD_CARD_CONTROL(iForm).sYUBINSET, CS) Then
                        Exit For
                    End If
                Next
            End If
            ' The first postbar row whose GetID contains this field's three-digit number, such as
            ' "012", gets PF_POSTALBARSET.
            If 0 < PD_DATATABLE_POSTBAR.Rows.Count Then
                Dim sFName As String = PD_CARD_CONTROL(iForm).sDATANO.ToString("000")
                Dim sID As String = Nothing
                For iCnt As Integer = 0 To PD_DATATABLE_POSTBAR.Rows.Count - 1
                    sID = PD_DATATABLE_POSTBAR.Rows(iCnt).Item("GetID").ToString
                    If sID = Nothing Then Continue For
                    If -1 < sID.IndexOf(sFName) Then
                        Call PF_POSTALBARSET(Me, PD_DATATABLE_POSTBAR.Rows(iCnt).Item("SetID").ToString, sID)
                        Exit For
                    End If
                Next
            End If

            ' After a calculation the current row is redisplayed under SMOVE so computed fields
            ' show their new values.
            If PF_CALCUCHECK(iForm, False) Then
                Call PF_FORM_CALCUl(Me, -1, False, Nothing)
                Call RECORD_DSP(PD_SYORI.sCurrentRow, True)
            End If

            '単印刷処理追加
            PD_ADAPTER_PRINT = PD_adapter_WORK
            ' The print source is pointed at the work table again, and FORMCHANGE rebuilds the
            ' preview so it shows the edited value.
            PD_DATATABLE_PRINT = New DataTable
            PD_DATATABLE_PRINT = PD_DATATABLE_WORK
            PS_PRINTFIELDID()

            '伝票書式変更
            FORMCHANGE(SFORMROWINDEX)
            '===================================
            STEXTBOXCHANGE = False
            SSUPPORTIN = False
        End If
    End Sub

    '================================================================================================
    'グリッドビューイベント処理
    '================================================================================================
    Private Sub GridView_CellPainting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs)
        ' Row header cells are painted with the 1-based row number on the right, so row index 0
        ' shows "1".
        If e.ColumnIndex < 0 And e.RowIndex >= 0 Then
            e.Paint(e.ClipBounds, DataGridViewPaintParts.All)
            Dim indexRect As Rectangle = e.CellBounds
            indexRect.Inflate(-2, -2)
            TextRenderer.DrawText(e.Graphics, (e.RowIndex + 1).ToString, e.CellStyle.Font, indexRect, e.CellStyle.ForeColor, TextFormatFlags.Right Or TextFormatFlags.VerticalCenter)
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Marks the last cell and opens DrReference for support codes starting with 2 to 5, using the
    ''' current cell's value as the search text.
    ''' </summary>
    Private Sub GridView_CellEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
        If TypeOf sender Is DataGridView = False Then Exit Sub

        Dim GridCtl As DataGridView = CType(sender, DataGridView)

        '表示されていない列なら処理しない
        '隠しフィールドの場合の処理
        If Not CType(sender, DataGridView).Columns(GridCtl.CurrentCell.ColumnIndex).Displayed Then
            Exit Sub
        End If
        ' SGRIDLAST is True only for the last row's last column; KeyDown reads it to leave the
        ' grid.
        If GridCtl.CurrentCell.RowIndex = (GridCtl.Rows.Count - 1) AndAlso
            GridCtl.CurrentCell.ColumnIndex = (GridCtl.Columns.Count - 1) Then
            SGRIDLAST = True
        Else
            SGRIDLAST = False
        End If
        ' The column Tag holds the control index that gives the IME mode and support settings.
        Dim iForm As Integer = Integer.Parse(GridCtl.Columns(GridCtl.CurrentCell.ColumnIndex).Tag.ToString)
        GridCtl.ImeMode = PD_CARD_CONTROL(iForm).sIntIMEMODE
        If Not GridCtl.Focus Then
            Exit Sub
        End If

        If Not PD_SYORI.sReferenceOpen Then
            If PD_CARD_CONTROL(iForm).sINPUTSUPPORT Is Nothing Then
                Exit Sub
            End If
            Try
                ' The Try covers a null cell Value and short support codes; any error just skips
                ' the dialog.
                Select Case PD_CARD_CONTROL(iForm).sINPUTSUPPORT.Substring(0, 1)
                    Case "2", "3", "4", "5"
                        Dim iGRow As Integer = GridCtl.CurrentCell.RowIndex
                        Dim iGCol As Integer = GridCtl.CurrentCell.ColumnIndex
                        '制御フラグを参照表示中に設定

                        PD_SYORI.sReferenceOpen = True

                        Me.FrmR = New DrReference With {
                            .CustomSansyo = PD_CARD_CONTROL(iForm).sINPUTSUPPORT,
                            .CustomRowIndex = iGRow,
                            .CustomOwnerForm = Me,
                            .CustomCardCheck = True,
                            .Owner = Me,
                            .CustomLeft = Convert.ToInt32(PD_CARD_CONTROL(iForm).sREFERENCELEFT),
                            .CustomTop = Convert.ToInt32(PD_CARD_CONTROL(iForm).sREFERENCETOP),
                            .CustomWidth = Convert.ToInt32(PD_CARD_CONTROL(iForm).sREFERENCEWIDTH),
                            .CustomHeight = Convert.ToInt32(PD_CARD_CONTROL(iForm).sREFERENCEHEIGHT),
                            .CustomFont = PD_CARD_CONTROL(iForm).sREFERENCEFONT
                        }
                        FrmR.CustomSearch = GridCtl.Rows.Item(iGRow).Cells(iGCol).Value.ToString
                        FrmR.CsImeMode = GridCtl.ImeMode
                        FrmR.CsCtlWidth = GridCtl.Width
                        PD_SYORI.sReferenceOpen = True

                        ' On OK, Tab moves to the next cell.
                        If FrmR.ShowDialog() = Windows.Forms.DialogResult.OK Then
                            SendKeys.Send("{TAB}")
                        End If
                        FrmR.Dispose()
                End Select
            Catch ex As Exception

            End Try

        End If

    End Sub
    ''' <summary>
    ''' A combo cell holding a value not in its list raises DataError; the value is added to the
    ''' list and written back so the cell can show it.
    ''' </summary>
    Private Sub GridView_DataError(sender As Object, e As System.Windows.Forms.DataGridViewDataErrorEventArgs)
        Dim Value As String = ""
        With CType(sender, DataGridView)

            If TypeOf .Columns(e.ColumnIndex) Is DataGridViewComboBoxColumn Then
                Dim CmbColumn As DataGridViewComboBoxColumn
                CmbColumn = CType(.Columns(e.ColumnIndex), DataGridViewComboBoxColumn)
                Value = .Rows(e.RowIndex).Cells(e.ColumnIndex).Value
                CmbColumn.Items.Add(Value)
                .Item(e.ColumnIndex, e.RowIndex).Value = Value
            End If
        End With

    End Sub
    ''' <summary>
    ''' Editing controls are reused between cells, so the handler is removed before it is added
    ''' again, and it is added only for row 0 of the first visible column.
    ''' </summary>
    Private Sub GridView_EditingControlShowing(sender As Object, e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs)
        If TypeOf e.Control Is DataGridViewTextBoxEditingControl Then

            Dim GridCtl As DataGridView = CType(sender, DataGridView)
            Dim CtlText As DataGridViewTextBoxEditingControl = CType(e.Control, DataGridViewTextBoxEditingControl)
            RemoveHandler CtlText.PreviewKeyDown, AddressOf GRIDVIEW_PreviewKeyDown
            If GridCtl.CurrentCell.RowIndex = 0 AndAlso
                GridCtl.CurrentCell.ColumnIndex = SGRIDFIRSTCOL Then
                AddHandler CtlText.PreviewKeyDown, AddressOf GRIDVIEW_PreviewKeyDown
            End If
        ElseIf TypeOf e.Control Is DataGridViewComboBoxEditingControl Then
            Dim GridCtl As DataGridView = CType(sender, DataGridView)
            Dim ComCtl As DataGridViewComboBoxEditingControl = CType(e.Control, DataGridViewComboBoxEditingControl)
            ComCtl.DropDownStyle = ComboBoxStyle.DropDown
            RemoveHandler ComCtl.PreviewKeyDown, AddressOf GRIDVIEW_PreviewKeyDown
            If GridCtl.CurrentCell.RowIndex = 0 AndAlso
                GridCtl.CurrentCell.ColumnIndex = SGRIDFIRSTCOL Then
                AddHandler ComCtl.PreviewKeyDown, AddressOf GRIDVIEW_PreviewKeyDown
            End If
        End If
    End Sub
    ''' <summary>
    ''' Up in the first cell moves focus back out of the grid with Shift+Tab; the handler removes
    ''' itself so it fires once per edit.
    ''' </summary>
    Private Sub GRIDVIEW_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs)
        Select Case e.KeyCode
            Case Keys.Up
                e.IsInputKey = True
                RemoveHandler CType(sender, Control).PreviewKeyDown, AddressOf GRIDVIEW_PreviewKeyDown
                SendKeys.Send("+{TAB}")
        End Select
    End Sub

    ''' <summary>
    ''' For combo columns typed text is added to the list if missing and stored in the cell, so free
    ''' text is accepted.
    ''' </summary>
    Private Sub GridView_CellValidating(sender As Object, e As System.Windows.Forms.DataGridViewCellValidatingEventArgs)
        If SMOVE Then
            Exit Sub
        End If
        With CType(sender, DataGridView)
            If TypeOf .Columns(e.ColumnIndex) Is DataGridViewComboBoxColumn Then
                Dim CmbColumn As DataGridViewComboBoxColumn
                CmbColumn = CType(.Columns(e.ColumnIndex), DataGridViewComboBoxColumn)
                If Not CmbColumn.Items.Contains(e.FormattedValue) Then
                    CmbColumn.Items.Add(e.FormattedValue)
                End If
                .Item(e.ColumnIndex, e.RowIndex).Value = e.FormattedValue
            End If
        End With
    End Sub
    ''' <summary>
    ''' Runs PF_FORM_CALCUl for the edited grid row when the column's data number has a calculation.
    ''' </summary>
    Private Sub GridView_CellValidated(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs)
        If SMOVE Then
            Exit Sub
        End If
        Dim iForm As Integer
        With CType(sender, DataGridView)

            iForm = CType(.Columns(e.ColumnIndex).Tag, Integer)
            iForm = PD_CARD_CONTROL(iForm).sDATANO
            If PF_CALCUCHECK(iForm, False) Then
                Call PF_FORM_CALCUl(Me, e.RowIndex, False, Nothing)
            End If
        End With
    End Sub
    ''' <summary>
    ''' Builds the function menu for this screen, removes Lines when lines are off or for the PYOS
    ''' type, wires each item and sub-item to FncMenu_Click and sets the Grid item's enabled state.
    ''' </summary>
    Private Sub GET_MENUSTRIP()
        PF_MENUSTRIPSET(PD_SYSTEM_SETTING.sRunMessageXML, Me.Name, "", FMMain.FncMenu, True)
        '項目の設定=========================
        '明細指定がない場合は削除
        With FMMain.FncMenu
            If Not PD_SYSTEM_SETTING.sLinesCheck Then
                If .Items.ContainsKey("Lines") Then
                    .Items.RemoveByKey("Lines")
                End If
            End If
            If USERTYPE.PYOS = PD_CARD_CONTROL(999).sTYPE Then
                If .Items.ContainsKey("Lines") Then
                    .Items.RemoveByKey("Lines")
                End If
            End If
            Dim TL As ToolStripMenuItem
            Dim TS As ToolStripDropDownItem
            For Each TL In .Items
                AddHandler TL.Click, AddressOf FncMenu_Click
                For Each TS In TL.DropDownItems
                    AddHandler TS.Click, AddressOf FncMenu_Click
                Next
            Next

            ' Grid is disabled without a data table and, under MS0101, with fewer than two data
            ' rows.
            If PD_DATATABLE_DATA Is Nothing Then
                .Items.Item("Grid").Enabled = False
            Else
                If PD_SYORI.sMenuRet = "MS0101" Then
                    If PD_DATATABLE_DATA.Rows.Count < 2 Then
                        .Items.Item("Grid").Enabled = False
                    Else
                        .Items.Item("Grid").Enabled = True
                    End If
                Else
                    .Items.Item("Grid").Enabled = True
                End If
            End If
            ' SendToBack keeps the menu strip behind the docked controls.
            .SendToBack()
        End With
    End Sub
    ''' <summary>
    ''' Draws one filled rectangle per used control index 0 to 998 with a non-default border colour;
    ''' D_No and W_No get ControlLight as fill.
    ''' </summary>
    Private Sub CONTROL_BORDER()
        'オリジナルフォーム指定がない場合抜ける
        If Not PD_SYSTEM_SETTING.sOriginalForm Then Exit Sub
        If IsNothing(PD_CARD_CONTROL) Then Exit Sub
        If SPAINTCHECK Then Exit Sub

        ' The shapes go into one ShapeContainer added to the form's controls.
        Dim sc = New Microsoft.VisualBasic.PowerPacks.ShapeContainer()
        Me.Controls.Add(sc)
        Dim sh As Microsoft.VisualBasic.PowerPacks.RectangleShape

        ' Under MS0401 the W_No field gets no border.
        For iForm As Integer = 0 To 998
            '作業連番フィールドの場合訂正モード以外では操作をスルーする
            Dim typeFc As PC_FORMCONTROL_CONTEXT
            typeFc = PD_CARD_CONTROL(iForm)
            If PD_SYORI.sMenuRet = "MS0401" AndAlso PD_CARD_CONTROL(iForm).sDATANO = 501 Then Continue For

            'ディスプレイされるコントロールオンリー
            If typeFc.sUSE Then
                '線の色がデフォルトのコントロールは処理に加えない
                If typeFc.sBORDERCOLOR = SystemColors.Control Then Continue For
                sh = New Microsoft.VisualBasic.PowerPacks.RectangleShape()
                sh.BorderColor = typeFc.sBORDERCOLOR
                sh.BorderWidth = Convert.ToInt32(typeFc.sBORDERWIDTH)
                Select Case PD_CARD_CONTROL(iForm).sDATANO
                    Case 0, 501
                        sh.BackColor = SystemColors.ControlLight
                    Case Else
                        sh.BackColor = typeFc.sBACKCOLOR
                End Select
                sh.BackStyle = Microsoft.VisualBasic.PowerPacks.BackStyle.Opaque
                sh.Location = New Point(Convert.ToInt32(typeFc.sCTLLEFT), Convert.ToInt32(typeFc.sCTLTOP))
                sh.Size = New Size(Convert.ToInt32(typeFc.sCTLWIDTH), Convert.ToInt32(typeFc.sCTLHEIGHT))
                sh.Enabled = False
                sc.Shapes.Add(sh)
                sh.BringToFront()
            End If
        Next
        SPAINTCHECK = True
    End Sub

    ''' <summary>
    ''' For a label of a "メモ画像" field, opens the memo image named by the number at the start of the
    ''' matching combo box.
    ''' </summary>
    Private Sub Label_MouseDoubleClick(sender As Object, e As MouseEventArgs)
        Dim sFile As String = Nothing
        With CType(sender, Label)
            If .Tag Is Nothing Then Exit Sub
            If Nothing = .Tag.ToString Then Exit Sub
            If 4 > .Tag.ToString.Length Then Exit Sub
            ' The Tag must have at least four characters and its number starts at the second one,
            ' so "L012" gives 12 and the combo box "comboField12".
            Dim iForm As Integer = Integer.Parse(.Tag.ToString.Substring(1))

            '画像メモ・メモならフォームを表示
            Dim bFind As Boolean = False
            For iCnt As Integer = 0 To PD_DATATABLE_MASKBAS.Rows.Count - 1
                If Not iForm.ToString = PD_DATATABLE_MASKBAS.Rows(iCnt).Item("F_No").ToString Then Continue For
                If Not "メモ画像" = PD_DATATABLE_MASKBAS.Rows(iCnt).Item("F_Type").ToString Then Continue For
                bFind = True
                Exit For
            Next
            If Not bFind Then
                Exit Sub
            End If
            'フォーム内の整合性チェック
            Dim CmbCTL As ComboBox = CType((Me.Controls("comboField" & iForm)), ComboBox)
            If Nothing = CmbCTL.Text Then Exit Sub

            ' The first five characters must be numeric, so "00012 note" gives 12 and selects
            ' MEM_NO '12'.
            Dim sMemo = CmbCTL.Text.PadRight(5).Substring(0, 5)

            If Not IsNumeric(sMemo) Then Exit Sub
            Dim drMemo() As DataRow = PD_DATATABLE_MEMO.Select("MEM_NO='" & CInt(sMemo) & "'")
            If drMemo.Length = 0 Then
                drMemo = Nothing
                Exit Sub
            End If
            sFile = drMemo(0).Item("MEM_FILE").ToString
            If sFile = Nothing Then
                PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "MsgBox" & PF_XMLSTRING_INDEX("MemImageSettingNothing"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                Exit Sub
            End If
            If PF_FILEEXISTS(sFile) = False Then
                PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "MsgBox" & PF_XMLSTRING_INDEX("MemImageFileNothing"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                Exit Sub
            End If

        End With
        Dim FRW As New dRMemoImage With {
            .csFileName = sFile
        }
        FRW.ShowDialog()
        FRW.Dispose()
    End Sub
    ''' <summary>
    ''' TextBox_Enter is attached only here, so entering boxes during Load does nothing; the box
    ''' that already has focus gets it called directly.
    ''' </summary>
    Private Sub FRCardSimp_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        '■█■█■█■█■█■██■█■█■█■█■█■█■█■█■█■█■
        For Each oCtl As Control In Me.Controls
            Dim sCtlName As String = oCtl.GetType.Name
            Select Case sCtlName
                Case "CS_MaxByteTextBox"
                    Dim textCTL = CType(oCtl, TextBox)
                    If Microsoft.VisualBasic.Left(textCTL.Name, 5) = "check" Then

                    Else
                        AddHandler textCTL.Enter, AddressOf TextBox_Enter
                        ' D_No and W_No set the active id to 0 and 501; other boxes use their Tag.
                        If textCTL.Focused Then
                            Select Case textCTL.Name
                                Case "textD_No"
                                    SACTIVECONTROLID = 0
                                Case "textW_No"
                                    SACTIVECONTROLID = 501
                                Case Else
                                    SACTIVECONTROLID = textCTL.Tag
                            End Select
                            TextBox_Enter(oCtl, e)
                        End If
                    End If
                Case Else
            End Select
        Next
        Try
            '2016.11.21 on
            If Integer.Parse(CType(Me.Controls.Item("textD_No"), TextBox).Text) = 0 Then
            ElseIf PD_SYSTEM_SETTING.sFocusField = Nothing Then
            Else
                ' For saved records, focus goes to the box or combo box whose data number equals
                ' sFocusField.
                Dim fFlag As Boolean = False
                'フィールドコントロールの検索
                For Each oCtl As Control In Me.Controls
                    If "textD_No" = oCtl.Name Then
                        Continue For
                    ElseIf TypeOf oCtl Is TextBox Then
                        With CType(oCtl, TextBox)

                            If PD_SYSTEM_SETTING.sFocusField = PD_CARD_CONTROL(.Tag).sDATANO Then
                                oCtl.Focus()
                                fFlag = True
                                Exit For
                            End If
                        End With
                    ElseIf TypeOf oCtl Is ComboBox Then
                        With CType(oCtl, ComboBox)
                            If PD_SYSTEM_SETTING.sFocusField = PD_CARD_CONTROL(.Tag).sDATANO Then
                                oCtl.Focus()
                                fFlag = True
                                Exit For
                            End If
                        End With
                    ElseIf TypeOf oCtl Is CS_DATAGRIDVIEW Then
                    End If
                Next

                '該当するものがない場合画面の最上部を対象にする
                If fFlag = False Then
                    ' With no match, the lowest TabIndex among non-label controls other than
                    ' textD_No sets SACTIVECONTROLID; 1000 starts the search above any TabIndex,
                    ' and focus itself is not moved.
                    Dim iminTab As Integer = 1000

                    For Each oCtl As Control In Me.Controls

                        ' textD_No falls into an empty branch, so it is neither skipped nor
                        ' compared.
                        If "textD_No" = oCtl.Name Then
                        ElseIf oCtl.Name.Contains("label") Then
                            Continue For
                        Else
                            If iminTab > oCtl.TabIndex Then
                                iminTab = oCtl.TabIndex
                                SACTIVECONTROLID = Integer.Parse(oCtl.Tag.ToString)
                            End If
                        End If
                    Next
                End If
            End If
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Adds the border shapes once on the first paint, as CONTROL_BORDER does.
    ''' </summary>
    Private Sub FRCardSimp_Paint(sender As Object, e As PaintEventArgs) Handles Me.Paint
        'オリジナルフォーム指定がない場合抜ける
        If Not PD_SYSTEM_SETTING.sOriginalForm Then Exit Sub
        If IsNothing(PD_CARD_CONTROL) Then Exit Sub
        If SPAINTCHECK Then Exit Sub

        ' The ShapeContainer is added once; SPAINTCHECK stops later paints from adding more.
        Dim sc = New Microsoft.VisualBasic.PowerPacks.ShapeContainer()
        Me.Controls.Add(sc)
        Dim sh As Microsoft.VisualBasic.PowerPacks.RectangleShape

        For iForm As Integer = 0 To 998
            ' With sSyskbn 3, fields other than D_No and W_No get a border only when
            ' PF_SIMPLEFIELD returns a non-zero value.
            If PD_SYSTEM_SETTING.sSyskbn = 3 _
                AndAlso PD_CARD_CONTROL(iForm).sDATANO <> 0 _
                AndAlso PD_CARD_CONTROL(iForm).sDATANO <> 501 _
                AndAlso PF_SIMPLEFIELD(PD_CARD_CONTROL(iForm).sDATANO) = 0 Then Continue For

            With PD_CARD_CONTROL(iForm)
                If PD_SYORI.sMenuRet = "MS0401" AndAlso _
                   PD_CARD_CONTROL(iForm).sDATANO = 501 Then Continue For
                If .sUSE = True Then
                    If Not .sBORDERCOLOR = SystemColors.Control Then
                        '線の色がデフォルトのコントロールは処理に加えない
                        sh = New Microsoft.VisualBasic.PowerPacks.RectangleShape()
                        Select Case PD_CARD_CONTROL(iForm).sDATANO
                            Case 0, 501
                                sh.BackColor = SystemColors.ControlLight
                            Case Else
                                sh.BackColor = .sBACKCOLOR
                        End Select

                        sh.BorderColor = .sBORDERCOLOR
                        sh.BorderWidth = Convert.ToInt32(.sBORDERWIDTH)
                        sh.BackStyle = Microsoft.VisualBasic.PowerPacks.BackStyle.Opaque

                        sh.Location = New Point(Convert.ToInt32(.sCTLLEFT), Convert.ToInt32(.sCTLTOP))
                        sh.Size = New Size(Convert.ToInt32(.sCTLWIDTH), Convert.ToInt32(.sCTLHEIGHT))
                        sh.Enabled = False
                        sc.Shapes.Add(sh)
                        sh.BringToFront()

                    End If
                End If
            End With
        Next
        SPAINTCHECK = True
    End Sub

    '印刷プレビュウ関連================================================================================
    'ページプリント呼び出し
    Private Sub PRINTPAGE(ByRef grpwrk As Drawing.Graphics)

        ' Draws every layout row for the current work row on one page in millimetres, then sizes
        ' the preview zoom from the area the rows cover.
        Dim sOut As String = Nothing, iCnt As Integer = 0
        'レイアウト==========
        '0.1mm単位>>mm単位
        Dim gmtop As Single = SPAPERMARGIN_TOP, gmleft As Single = SPAPERMARGIN_LEFT   '余白
        Dim gmtop2 As Single = SPAPERMARGIN_TOP, gmleft2 As Single = SPAPERMARGIN_LEFT

        Dim DataType As Integer = 0
        'データタイプ全般
        Dim imgNo As Integer = 0
        Dim imgLine As Integer = 0
        Dim imgSiki As String = ""
        'イメージの共通設定
        Dim imgTop As Single = 0
        Dim imgLeft As Single = 0
        Dim imgHigh As Single = 0
        Dim imgWidh As Single = 0
        '表示幅高さ計算用
        Dim wLeft As Integer = 0
        Dim wTop As Integer = 0
        'レイアウトのデータ行の生成
        Dim DtRowLayout As DataRow = Nothing

        '▼バーコード==============================================================
        'バーコードの場合のグラフィック作成
        'バーコード変更　追加

        Dim gpImgPrint As Drawing.Bitmap = Nothing
        Dim grImgPrint As Drawing.Graphics = Nothing
        'グラフィック初期指定
        '向き設定
        Dim PageSet As System.Drawing.Printing.PageSettings = SPRINTDOC.DefaultPageSettings
        'ペーパーサイズによる向き切り替えに対応
        If PageSet.Landscape = False Then
            'ペーパーサイズが　横向き＞≡
            wLeft = CInt(PageSet.PaperSize.Width * 0.254 / PD_PIXELSMM_X * grpwrk.DpiX / PD_SIZE_DPIX)
            wTop = CInt(PageSet.PaperSize.Height * 0.254 / PD_PIXELSMM_Y * grpwrk.DpiY / PD_SIZE_DPIY)
        Else
            wLeft = CInt(PageSet.PaperSize.Height * 0.254 / PD_PIXELSMM_X * grpwrk.DpiX / PD_SIZE_DPIX)
            wTop = CInt(PageSet.PaperSize.Width * 0.254 / PD_PIXELSMM_Y * grpwrk.DpiY / PD_SIZE_DPIY)
        End If
        PageSet = Nothing
        ' The bounds are reset so each page measures only its own rows.
        SPRETOP = 999
        SPREBOTTOM = 0
        SPRELEFT = 999
        SPRERIGHT = 0
        '==========================================================================
        'グラフィックの初期化====================================================================================
        gpImgPrint = Nothing
        grImgPrint = Nothing
        'R1.4問題（DPI毎の座標サイズ化＞mm対応）===================================
        '座標系　ミリ設定（バーコード関係の設定のため）
        grpwrk.PageUnit = Drawing.GraphicsUnit.Millimeter


        'このページのデータを取得 
        Try
            '抽出されているデータの中からデータテーブルを作成する
            '該当レコードをデータテーブル追加点のコントロールへ追加
            PD_DATAROW_PRINT = PD_DATATABLE_PRINT.Rows(PD_SYORI.sCurrentRow)

            ' Print data comes from PD_DATATABLE_PRINT at the current row, plus the looked-up
            ' values and line data when those options are on.
            If SNNSPRINT = True Then
                PS_PRINTNNSGET(SNNSCODE)
            End If
            If PD_SYSTEM_SETTING.sLinesCheck Then
                PS_PRINTLINEGET()
            End If
        Catch ex As Exception
            MsgBox("S_PRINTPAGE_DATAROWGET" & Err.Description)
        End Try
        ' Rows are drawn in the query's order, so later rows draw over earlier ones.
        For iCnt = 0 To SLAYOUTTABLE.Rows.Count - 1


            DtRowLayout = SLAYOUTTABLE.Rows(iCnt)

            'データ抽出（帳票固有部分ここから-----------------------------------------------------------------
            imgTop = 0
            imgLeft = 0
            imgHigh = 0
            imgWidh = 0
            DataType = 0
            imgNo = Nothing '0
            imgLine = Nothing
            'データの位置，サイズを処理する
            'データ作成処理
            Try
                ' Empty data and line numbers leave imgNo and imgLine at 0.
                If Not DtRowLayout.Item(PD_IMAGEDATA_DATANO).ToString = "" Then imgNo = DtRowLayout.Item(PD_IMAGEDATA_DATANO)
                If Not DtRowLayout.Item(PD_IMAGEDATA_LINENO).ToString = "" Then imgLine = Integer.Parse(DtRowLayout.Item(PD_IMAGEDATA_LINENO).ToString)
                Dim iLineCnt As Integer = 0
                ' PF_PRINTDATAGET returns the string for this row with its format applied.
                sOut = Nothing
                '対象の文字列を取得

                sOut = PF_PRINTDATAGET(DtRowLayout, imgNo, imgLine, SPRNRENBAN, SPRNRENSTR, SPRINTCHECK, 0, Nothing, Nothing, SPAGENO, iLineCnt, iCnt, SLAYOUTTABLE, SFILECHECK, (SImpV * SImpH), SPAGES)        'フォーマットによる文字列修正
                '■データ行番の実質カウントはFT,BT関係のデータのため変更対象は「データ行番（FT,BT）」
                '                   .且、従来ページに対するデータ展開がマイナスの為定型処理順変更の必要あり
                '該当レコードのライン配置データがヌルの場合スルー

            Catch ex As Exception
                MsgBox("S_PRINTPAGE_STRINGGET:" & Err.Description)
            End Try

            Try
                ' A formula row runs PF_PRINTCALCU on the string; an empty result skips the row.
                If Not DtRowLayout.Item(PD_IMAGEDATA_SIKI).ToString = "" Then
                    sOut = PF_PRINTCALCU(sOut, DtRowLayout.Item(PD_IMAGEDATA_SIKI), DtRowLayout.Item("ImgType").ToString, SNUMBERLING, 0, imgLine, 0)
                    ' When PF_PRINTCALCU returns "Torbenor-CalcuErr", the formula text itself is
                    ' printed in place of a result; an empty result skips the row entirely.
                    If sOut = "Torbenor-CalcuErr" Then sOut = DtRowLayout.Item(PD_IMAGEDATA_SIKI)
                    If sOut = Nothing Then
                        'データがブランクの場合データ抽出処理から抜ける
                        Continue For
                    End If
                Else
                    '2017.04.20 追加 on
                    '計算項目がない場合、データがブランクのものの書式表示処理を行う
                    If sOut = Nothing Then
                        'データがブランクの場合データ抽出処理から抜ける
                        Continue For
                    End If
                    '2017.04.20 追加 end

                End If

            Catch ex As Exception
                MsgBox("S_PRINTPAGE_SALCU:" & Err.Description)
            End Try
            '2015.11.10 追加
            'データ編集完了


            'データ抽出=================================================================================================
            '        '【重複する物を定型的に一カ所にまとめる】
            '        '①データキー
            '        '②データタイプ
            '        '③格納する情報を社内変数に格納する

            Try
                ' Empty position and size cells stay 0; the running bounds include the margin, so
                ' a row at 10 with a 5 margin raises the bound to 15.
                If Not DtRowLayout.Item(PD_IMAGEDATA_LEFT).ToString = "" Then imgLeft = DtRowLayout.Item(PD_IMAGEDATA_LEFT)
                If Not DtRowLayout.Item(PD_IMAGEDATA_TOP).ToString = "" Then imgTop = DtRowLayout.Item(PD_IMAGEDATA_TOP)
                If Not DtRowLayout.Item(PD_IMAGEDATA_HEIGHT).ToString = "" Then imgHigh = DtRowLayout.Item(PD_IMAGEDATA_HEIGHT)
                If Not DtRowLayout.Item(PD_IMAGEDATA_WIDTH).ToString = "" Then imgWidh = DtRowLayout.Item(PD_IMAGEDATA_WIDTH)
                '2014.10.15 追加 on
                '前ページのデータ行数以内ならMAXTOPを1段階高くする
                '2015.11.17 変更
                If SPRETOP > (gmtop + imgTop) Then
                    SPRETOP = (gmtop + imgTop)
                End If
                If SPRELEFT > (gmleft + imgLeft) Then
                    SPRELEFT = (gmleft + imgLeft)
                End If
                If SPREBOTTOM < (gmtop + imgTop + imgHigh) Then
                    SPREBOTTOM = (gmtop + imgTop + imgHigh)
                End If
                If SPRERIGHT < (gmleft + imgLeft + imgWidh) Then
                    SPRERIGHT = (gmleft + imgLeft + imgWidh)
                End If
            Catch ex As Exception
                MsgBox("S_PRINTPAGE_POSITION:" & Err.Description)
            End Try

            Dim DtLayer As Integer
            ' The type column picks the drawing call: lines and graphics, images, or text.
            DtLayer = DtRowLayout.Item(PD_IMAGEDATA_TYPE)

            Try

                Select Case DtLayer
                    '画像の場合・画像を印刷・（フォーマットは将来的に指定）
                    'グラフィックの場合（回転処理に対応）
                    'TYPEコードによるグラフィック作成に対応
                    Case VP.CtlID.LineObj, VP.CtlID.Graphic
                        'グラフィックの場合（回転処理に対応）
                        'グラフィック作成処理

                        PS_PRINTGRAPHIC(grpwrk,
                                        DtRowLayout,
                                        sOut,
                                        gmleft + imgLeft, gmtop + imgTop,
                                        imgWidh,
                                        imgHigh,
                                        grImgPrint,
                                        False)
                    Case VP.CtlID.Image, VP.CtlID.Freename

                        'イメージの場合画像情報のみの抽出
                        PS_PRINTIMAGE(grpwrk, DtRowLayout, sOut, gmleft + imgLeft, gmtop + imgTop, SPRINTCHECK, grImgPrint, gmleft2, gmtop2, False, True, True)
                    Case Else
                        '文字列の場合
                        If SPRINTCHECK AndAlso
                           DtRowLayout.Item(PD_IMAGEDATA_TRANSPARENT) = True Then
                            'データ抽出処理ベースから抜ける
                            Continue For
                        End If

                        '描画位置を指定する場所（基本は左上）
                        Select Case DtRowLayout.Item(PD_IMAGEDATA_ALIGN)
                            ' Centred alignments go through PS_PRINTIMAGE instead of text drawing.
                            Case IMAGEALIGN_TYPE.IMAGE_CENTER, IMAGEALIGN_TYPE.IMAGE_CENTER_MIDDLE, IMAGEALIGN_TYPE.IMAGE_MIDDLE
                                PS_PRINTIMAGE(grpwrk, DtRowLayout, sOut, gmleft + imgLeft, gmtop + imgTop, SPRINTCHECK, grImgPrint, 0, 0, False, True, True)

                            Case Else
                                ' Barcode types go to BarcodeApi with the printer resolution; the
                                ' VolPict type draws plain text through PS_PRINTSTRING.
                                If Not DtRowLayout.Item(PD_IMAGEDATA_BARTYPE) = VP.BARTYPE.VolPict Then
                                    BarcodeApi.PS_PRINTBARCODE(grpwrk, DtRowLayout, sOut, gmleft + imgLeft, gmtop + imgTop, imgWidh, imgHigh, SPRINTERRESOLUTIONX, SPRINTERRESOLUTIONY, grImgPrint, False, 0, 0, True, True)
                                Else
                                    PS_PRINTSTRING(grpwrk,
                                                   DtRowLayout,
                                                   sOut,
                                                   gmleft + imgLeft, gmtop + imgTop,
                                                    imgWidh,
                                                   imgHigh,
                                                    0,
                                                grImgPrint,
                                                False,
                                                       0,
                                                       0,
                                                False, SPRINTCHECK, imgNo, imgLine)
                                End If
                        End Select
                End Select

            Catch ex As Exception
                MsgBox("S_PRINTPAGE_DROWS:" & Err.Description)
            End Try
            ' ResetTransform clears any rotation left by the previous row before the next one is
            ' drawn.
            grpwrk.ResetTransform()

        Next iCnt

        '複数ページの場合処理追加
        SNUMBERLING += 1
        ' The page counters move on after the page so the next page reads the next numbers.
        SPRNRENBAN += 1
        SPRINTPAGES -= 1

        ' The bounds are turned back from millimetres with the pixel-per-mm values before the zoom
        ' is computed.
        SPRETOP = SPRETOP / PD_PIXELSMM_Y
        SPRELEFT = SPRELEFT / PD_PIXELSMM_X
        SPREBOTTOM = SPREBOTTOM / PD_PIXELSMM_Y
        SPRERIGHT = SPRERIGHT / PD_PIXELSMM_X
        'スクロールバーの幅と高さを取得
        Dim w As Integer = SystemInformation.VerticalScrollBarWidth
        Dim h As Integer = SystemInformation.HorizontalScrollBarHeight
        ' The side with less spare room sets the zoom: in an 800 by 600 preview with SPRERIGHT 400
        ' and SPREBOTTOM 500, height wins and the zoom is (600 - 17) / 500 = 1.166 for a 17-pixel
        ' scroll bar.
        Dim ZoomPre As Double = 0
        '縦向きの場合
        '縦方向の基準で表示を行うようにする（横は見えなくていい）
        If prtPreview.ClientSize.Width - SPRERIGHT < prtPreview.ClientSize.Height - SPREBOTTOM Then
            'SPRERIGHTが０なら
            If SPRERIGHT = 0 Then
                ZoomPre = 1
            Else
                '横を枠内に収める
                ZoomPre = (prtPreview.ClientSize.Width - w) / (SPRERIGHT)
            End If
        Else
            'SPREBOTTOMが０なら
            If SPREBOTTOM = 0 Then
                ZoomPre = 1
            Else
                '縦を枠内に収める
                ZoomPre = (prtPreview.ClientSize.Height - h) / (SPREBOTTOM) '枠内サイズ-Pannelマージン-Pannelパデング

            End If
        End If
        prtPreview.Zoom = ZoomPre
    End Sub
    'サンプルプリントプレビュウ
    Private Sub PRINTPREVIEW(sender As Object, e As Drawing.Printing.PrintPageEventArgs)
        ' PrintPage handler for the preview: it sets the running number and its pattern, draws one
        ' page, ends the document and reports missing image files and fonts.
        SPRNRENBAN = 1
        SFILECHECK = True
        PD_FONTNOTHING = ""
        'check=========================================================
        SPRNRENSTR = PD_DATATABLE_PRINTMENU.Rows(SFORMROWINDEX).Item("Renban").ToString
        ' An empty Renban pattern becomes "000".
        If Nothing = SPRNRENSTR Then
            SPRNRENSTR = "000"
        End If

        'ページプリント呼び出し
        Try
            SPAGENO += 1
            PRINTPAGE(e.Graphics)
            ' HasMorePages is False, so the preview has exactly one page.
            e.HasMorePages = False
            If SPRINTCHECK = False Then
                If SFILECHECK = False Then
                    PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "DrPrintMenu", "Form", "MsgBox" & PF_XMLSTRING_INDEX("NotImageFile"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                End If
            End If
        Catch ex As Exception
            MsgBox("S_SINGLE_PRINTPREVIEW:" & Err.Description)
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "DrPrintMenu", "Form", "MsgBox" & PF_XMLSTRING_INDEX("ErrPreviewSet"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
        End Try
        If Not PD_FONTNOTHING = "" Then
            Dim msg As PD_XML_MSGBOX_TYPE
            msg = PF_GETXMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "dROrintMenu", "Form", "MsgBox" & PF_XMLSTRING_INDEX("FontNothing"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            ' Mono: shown once the page is made; Mono's preview makes its pages again on each repaint until they are
            ' made, so a box opened here opened another on every repaint behind it.
            Dim sFonts As String = PD_FONTNOTHING
            BeginInvoke(Sub() MsgBox(msg.sMSGTEXT & vbNewLine & sFonts, msg.sMSGSTYLE, msg.sMSGTITLE))

        End If

    End Sub
    '---------------------------------------------------------------------------------
    'コントロール関連データ生成処理(完全置き換え)
    '---------------------------------------------------------------------------------
    'フォームインデックス指定した状態での書式切り替え処理
    Private Sub FORMCHANGE(ByVal intIndex As Integer)
        ' Reads print-menu row intIndex for its form, page and option flags, picks the default
        ' printer row, and queues the preview; any missing piece clears the preview instead.
        If 0 > intIndex Then Exit Sub
        If PD_DATATABLE_PRINTMENU.Rows.Count = 0 Then Exit Sub

        PD_FONTNOTHING = ""
        Try
            If PD_DATATABLE_PRINTMENU.Rows.Count < 1 Then Exit Sub

            'フォームインデックスをもとにした印刷関連データの抽出
            Dim DtRowPrinter As DataRow
            DtRowPrinter = PD_DATATABLE_PRINTMENU.Rows(intIndex)

            SFORMNO = DtRowPrinter.Item("FormNo")
            SFORMNAME = DtRowPrinter.Item("FormName").ToString

            SPAGES = 1
            SPAGESET = False
            '印刷ページ数
            SPRINTPAGES = 1
            '荷主印字判定
            If Not "0" = DtRowPrinter.Item("RepNNS").ToString Then
                ' The RepNNS branch needs both sNinusiNoField and a layout value in SDATAROW;
                ' otherwise SNNSPRINT stays False.
                If "" = PD_SYSTEM_SETTING.sNinusiNoField Then
                    SNNSPRINT = False
                Else
                    If Not "" = SDATAROW.Item(PD_SYSTEM_SETTING.sPrintLayoutName).ToString Then
                        'フォームインデックス指定（単印刷用）修正
                        SNNSCODE = SDATAROW.Item(PD_SYSTEM_SETTING.sPrintLayoutName).ToString
                        PS_PRINTNNSGET(SNNSCODE)
                        SNNSPRINT = True
                    Else
                        SNNSPRINT = False
                    End If
                End If
            Else
                SNNSPRINT = False
            End If

            '更新履歴作成処理
            If DtRowPrinter.Item("FormUpdate") = True Then
                SHISTORYCHK = True
            Else
                SHISTORYCHK = False
            End If

            'Loadの時点でで取得する
            If "" = DtRowPrinter.Item("NextPrintNo").ToString Then
                SNEXTFORMNO = 0
                SNEXTMSGCHK = False
            Else
                ' A NextPrintNo of "" or 0 means no follow-up form.
                If 0 = DtRowPrinter.Item("NextPrintNo") Then
                    SNEXTFORMNO = 0
                    SNEXTMSGCHK = False
                Else
                    SNEXTFORMNO = CInt(DtRowPrinter.Item("NextPrintNo"))
                    SNEXTMSGCHK = CBool(DtRowPrinter.Item("NextPrintCheck"))
                End If
            End If

            Dim CLASSSET As String = DtRowPrinter.Item("Class").ToString
            If "" = CLASSSET Then
                '自動送信をNO処理
                SENDCHECK = False
            Else
                ' The third character of Class decides SENDCHECK, so "ABT" sets it True.
                If "T" = CLASSSET.Substring(2, 1) Then
                    '自動送信をYESに設定
                    SENDCHECK = True
                Else
                    '自動送信をNO処理
                    SENDCHECK = False
                End If
            End If

            'フォーム番号指定によるプリンター設定データテーブルの生成
            '新単印刷はデフォルトのプリンター設定へ
            If PD_connection_DATA.State = ConnectionState.Closed Then
                PD_connection_DATA.Open()
            End If
            ' Only the printer row with DefaultCheck True for this form is used.
            PD_SQLWORK = "SELECT * FROM PPPrinter Where PFormNo=" & SFORMNO & " And DefaultCheck = True"
            SPRINTERTABLE = New DataTable
            SADP = New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
            SADP.Fill(SPRINTERTABLE)
            If SPRINTERTABLE.Rows.Count > 0 Then

                Dim MSGTYPE As PD_XML_MSGBOX_TYPE = Nothing

                'Settingデータ設定は追加モードの場合スルーする
                '初期の書式印刷設定の呼び出し
                SSETTINGNO = SPRINTERTABLE.Rows(0).Item("SettingNo")
                '==========================================================================
                'プリンター毎の設定が無い場合はデフォルトの呼び出し
                'printdocument
                SPRINTDOC = New System.Drawing.Printing.PrintDocument

                ' An unknown printer or empty DriverData jumps to PREVIEWRESET and shows no
                ' preview.
                If PF_PRINTERCHECK(SPRINTERTABLE.Rows(0).Item("PrinterName").ToString) = False Then
                    PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "DrPrintMenu", "Form", "MsgBox" & PF_XMLSTRING_INDEX("PrinterNot"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                    GoTo PREVIEWRESET
                Else
                    'プリンターコントロール名setting
                    Try
                        If Nothing = SPRINTERTABLE.Rows(0).Item("DriverData").ToString Then
                            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "DrPrintMenu", "Form", "MsgBox" & PF_XMLSTRING_INDEX("ErrPrinterSettingGet"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                            GoTo PREVIEWRESET
                        End If
                    Catch ex As Exception
                        PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "DrPrintMenu", "Form", "MsgBox" & PF_XMLSTRING_INDEX("ErrPrinterSettingGet"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                        GoTo PREVIEWRESET
                    End Try
                    SPRINTDOC.PrinterSettings.PrinterName = SPRINTERTABLE.Rows(0).Item("PrinterName").ToString
                End If

            Else
                ' Without a default printer row PREVIEW_CREATE has no row to lay out from.
                GoTo PREVIEWRESET
            End If
            ' The adapter is disposed once the printer row is read.
            SADP.Dispose()
            'SET処理=====================================================================

            'この後のレイアウト用データの処理を放り込む場所================
            '多面参考指定処理

            '初期設定便宜上省略




            '印刷ページ数初期化
            SPAGECOUNT = 1
            'データタイプポインタを初期化

            SPAGEDATA = 0

            If PD_connection_DATA.State = ConnectionState.Open Then
                PD_connection_DATA.Close()
            End If


            SPRINTCHECK = False

            ' PREPARETION returns before the preview exists, since it only queues PREVIEW_CREATE.
            Call PREPARETION(False)


        Catch ex As Exception
            MsgBox("fRCardSimp/S_FORMCHANGE:Err / " & Err.Description)
        End Try
        Exit Sub
' Clearing the document makes RET_PRINTMENU refuse to print until a later FORMCHANGE succeeds.
PREVIEWRESET:
        prtPreview.Document = Nothing
        prtPreview.InvalidatePreview()
    End Sub
    Private Sub LOADPRINTERSETTING(ByVal intFormNo As Integer, ByVal intSettingNo As Integer)
        ' Applies the stored driver data to SPRINTDOC when PF_PROPETYSIZE accepts it for this
        ' printer; otherwise picks paper and source by name, then replaces a mismatched paper size
        ' with a custom one.
        SNUMBERLING = 0
        Dim bytes As Byte() = Nothing
        Dim driverPtr As IntPtr = IntPtr.Zero

        If SPRINTERTABLE.Rows.Count > 0 Then

            'プリンター毎の設定が無い場合はデフォルトの呼び出し
            'printdocument

            '単印刷のみ処理


            'プリンタードライバー設置時にTypeがバイト型なら（データが６４バイト以外の場合もある）
            'プリンターコントロール名setting
            If Not Nothing = SPRINTERTABLE.Rows(0).Item("DriverData").ToString Then
                ' DriverData is copied into unmanaged memory, and SetHdevmode reads the printer
                ' settings from it.
                bytes = SPRINTERTABLE.Rows(0).Item("DriverData")
                Dim bolX As Boolean = PF_PROPETYSIZE(bytes, SPRINTDOC.PrinterSettings.PrinterName)
                If bolX Then
                    driverPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(bytes.Length)
                    System.Runtime.InteropServices.Marshal.Copy(bytes, 0, driverPtr, bytes.Length)
                    SPRINTDOC.PrinterSettings.SetHdevmode(driverPtr)

                    '2020.09.21
                    '用紙指定がユーザー定義の場合用紙サイズを変更する
                    Dim psz As System.Drawing.Printing.PageSettings = SPRINTDOC.DefaultPageSettings
                    ' For raw kind 256 the size is rebuilt from the printable area's far edges.
                    If psz.PaperSize.RawKind = 256 Then
                        Dim PSWidth = psz.PrintableArea.X + psz.PrintableArea.Width
                        Dim PSHeight = psz.PrintableArea.Y + psz.PrintableArea.Height
                        psz.PaperSize = New System.Drawing.Printing.PaperSize("カスタムユーザー", PSWidth, PSHeight) With {.RawKind = 256}
                    Else
                        If (Not psz.PaperSize.RawKind = 0 OrElse Not psz.PaperSize.PaperName = "custom") AndAlso
                            psz.PaperSize.PaperName <> SPRINTERTABLE.Rows(0).Item("PaperName").ToString Then

                            ' Millimetres become hundredths of an inch, so a width of 210 gives
                            ' Ceiling(210 / 25.4 * 100) = 827.
                            Dim PSWidth = Math.Ceiling(CInt(SPRINTERTABLE.Rows(0).Item("PaperWidht")) / 25.4F * 100)
                            Dim PSHeight = Math.Ceiling(CInt(SPRINTERTABLE.Rows(0).Item("PaperHeight")) / 25.4F * 100)

                            psz.PaperSize = New System.Drawing.Printing.PaperSize("カスタムユーザー", PSWidth, PSHeight) With {.RawKind = 256}

                        End If
                    End If
                Else
                    ' The PropetySize message is shown once per PFormNo, tracked in SMSGPROPETY.
                    If Not SMSGPROPETY = SPRINTERTABLE.Rows(0).Item("PFormNo") Then
                        SMSGPROPETY = SPRINTERTABLE.Rows(0).Item("PFormNo")
                        PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "MsgBox" & PF_XMLSTRING_INDEX("PropetySize"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                    End If
                    Dim sPrinterName As String = SPRINTERTABLE.Rows(0).Item("papername").ToString
                    ' The first paper size and source whose names match the printer row are used;
                    ' with no match the defaults stay.
                    For Each ps As System.Drawing.Printing.PaperSize In SPRINTDOC.PrinterSettings.PaperSizes
                        If ps.PaperName = sPrinterName Then
                            SPRINTDOC.DefaultPageSettings.PaperSize = ps
                            Exit For
                        End If
                    Next
                    sPrinterName = SPRINTERTABLE.Rows(0).Item("sourcename").ToString
                    For Each ps As System.Drawing.Printing.PaperSource In SPRINTDOC.PrinterSettings.PaperSources
                        If ps.SourceName = sPrinterName Then
                            SPRINTDOC.DefaultPageSettings.PaperSource = ps
                            Exit For
                        End If
                    Next

                    'ペーパーサイズに変化があった場合は無効にする（プレビュウのみ）2020.2.17
                    Dim psz As System.Drawing.Printing.PageSettings = SPRINTDOC.DefaultPageSettings
                    If psz.PaperSize.RawKind = 256 Then
                        Dim PSWidth = psz.PrintableArea.X + psz.PrintableArea.Width
                        Dim PSHeight = psz.PrintableArea.Y + psz.PrintableArea.Height
                        psz.PaperSize = New System.Drawing.Printing.PaperSize("カスタムユーザー", PSWidth, PSHeight) With {.RawKind = 256}
                    Else
                        If (Not psz.PaperSize.RawKind = 0 OrElse Not psz.PaperSize.PaperName = "custom") AndAlso
                            psz.PaperSize.PaperName <> SPRINTERTABLE.Rows(0).Item("PaperName").ToString Then

                            Dim PSWidth = Math.Ceiling(CInt(SPRINTERTABLE.Rows(0).Item("PaperWidht")) / 25.4F * 100)
                            Dim PSHeight = Math.Ceiling(CInt(SPRINTERTABLE.Rows(0).Item("PaperHeight")) / 25.4F * 100)

                            psz.PaperSize = New System.Drawing.Printing.PaperSize("カスタムユーザー", PSWidth, PSHeight) With {.RawKind = 256}

                        End If
                    End If


                End If

            End If


        End If


        'SET処理=====================================================================

    End Sub
    ''' <summary>
    ''' Builds a fresh PrintDocument for the chosen form, reads margins, imposition, paper and
    ''' resolution, loads the layout rows and hooks PRINTPREVIEW, then shows the document in the
    ''' preview control.
    ''' </summary>
    Private Sub PREVIEW_CREATE()
        'オプション=============================================================================================
        '単票フォームとして処理を行う========================================================================

        '印刷処理を初期化
        SPRINTDOC = New Drawing.Printing.PrintDocument With {.DocumentName = SFORMNAME & " [" & PD_APPTITLE & "]"}

        '印刷ページポインタ初期化
        SPAGENO = 0
        ' Page and line counters restart for each new preview.
        SCOUNTLINES = 0
        'レイアウト用テーブルをもとに座標設定
        Dim DtRowPrinter As DataRow = SPRINTERTABLE.Rows(0)
        SPAPERMARGIN_LEFT = DtRowPrinter.Item("MarginLeft")
        SPAPERMARGIN_TOP = Single.Parse(DtRowPrinter.Item("MarginTop").ToString)
        '多面指定は空白サイズ指定と同義

        SImpV = DtRowPrinter.Item("ImpositionVartical")
        SImpH = DtRowPrinter.Item("ImpositionHorizontal")
        ' Imposition is used when either count is above 1, and a 0 count becomes 1, so 3 by 0
        ' becomes 3 by 1.
        If SImpV > 1 OrElse
            SImpH > 1 Then
            If SImpV = 0 Then
                SImpV = 1
            End If
            If SImpH = 0 Then
                SImpH = 1
            End If
            SImpC = DtRowPrinter.Item("ImpositionCourse")
            SSizH = DtRowPrinter.Item("LabelSizeHeight")
            SSizW = DtRowPrinter.Item("LabelSizeWidth")
            SSpsV = DtRowPrinter.Item("SpacingVartical")
            SSpsH = DtRowPrinter.Item("SpacingHorizontal")
        Else
            SImpV = 1
            SImpH = 1
            SImpC = 0
            SSizH = 0
            SSizW = 0
            SSpsV = 0
            SSpsH = 0
        End If

        SPRINTDOC.PrinterSettings.PrinterName = DtRowPrinter.Item("PrinterName").ToString
        '余白処理は伝票種からに変更・折り返し

        '=======================================================================
        'プリンター毎の設定が無い場合はデフォルトの呼び出し
        Dim printset As System.Drawing.Printing.PageSettings = SPRINTDOC.DefaultPageSettings
        ' These are read before LOADPRINTERSETTING, so they come from the printer's default page
        ' settings; a hard margin of 25 becomes 6.35 mm.
        SHARDMARGINX = printset.HardMarginX * 0.254F
        SHARDMARGINY = printset.HardMarginY * 0.254F
        SPAPERSIZE_HEIGHT = printset.PaperSize.Height * 0.254F
        SPAPERSIZE_WIDTH = printset.PaperSize.Width * 0.254F
        '解放処理============================
        printset = Nothing
        '向きの取得
        If DtRowPrinter.Item("Landscape").ToString = "1" Then
            SLANDSCAPE = True
        Else
            SLANDSCAPE = False
        End If

        'ドライバー作成処理が必要・
        'ドライバの無い場合・デフォルト設定のドライバー取得
        LOADPRINTERSETTING(SFORMNO, SSETTINGNO)


        'プリンター解像度取得
        SPRNDPIX = SPRINTDOC.DefaultPageSettings.PrinterResolution.X
        ' Some drivers report only X, so Y copies X when it is 0.
        If SPRINTDOC.DefaultPageSettings.PrinterResolution.Y = 0 Then
            SPRNDPIY = SPRNDPIX
        Else

            SPRNDPIY = SPRINTDOC.DefaultPageSettings.PrinterResolution.Y
        End If

        '印刷イベント追加
        '書式レイアウト呼び出し処理
        Try
            ' The form number is padded to five digits for the table name, so form 12 reads
            ' PPImg00012.
            SLAYOUTTABLE = New DataTable
            '印刷メモリーデータ取得
            PD_SQLWORK = "Select * From PPImg" & SFORMNO.ToString("00000") & " Order By ImgZOrder Desc,ImgSect,ImgTop,ImgLeft"
            PDADAPTER_DATA = New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
            PDADAPTER_DATA.Fill(SLAYOUTTABLE)
            'ダミー印刷設定追加
            Dim sSiki As String = Nothing
            With SLAYOUTTABLE
                ' The column count before each Add is the new column's index, stored for the print
                ' code.
                PD_IMAGEDATA_DUMMYSET = .Columns.Count
                .Columns.Add("DummySet", System.Type.GetType("System.Int32"))
                PD_IMAGEDATA_DUMMYCOUNT = .Columns.Count
                .Columns.Add("DummyCount", System.Type.GetType("System.Int32"))
                For iC As Integer = 0 To SLAYOUTTABLE.Rows.Count - 1
                    sSiki = .Rows(iC).Item("ImgSiki").ToString
                    If sSiki = Nothing Then
                        .Rows(iC).Item("DummySet") = 0
                        .Rows(iC).Item("DummyCount") = 0
                    Else
                        ' For a "ダミー印刷" formula, characters 2 to 4 give DummySet, so "#005ダミー印刷"
                        ' gives 5; a non-numeric part throws and shows ErrLayoutSet.
                        If sSiki.Contains("ダミー印刷") Then
                            .Rows(iC).Item("DummySet") = Integer.Parse(sSiki.PadRight(4).Substring(1, 3))
                            .Rows(iC).Item("DummyCount") = 0
                        Else
                            .Rows(iC).Item("DummySet") = 0
                            .Rows(iC).Item("DummyCount") = 0
                        End If
                    End If
                Next
            End With
            ' Without the RepNNS option, PD_DATATABLE_NINUSHI is filled only with DMData rows
            ' whose D_No is null.
            If Not SNNSPRINT Then
                '荷主で使用される伝票一覧テーブル呼び出し
                PD_SQLWORK = "Select * From DMData Where D_No Is Null"
                PD_DATATABLE_NINUSHI = New DataTable
                PDADAPTER_DATA = New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
                PDADAPTER_DATA.Fill(PD_DATATABLE_NINUSHI)
            End If

            ' The handler is added once per new document, so each page runs PRINTPREVIEW once.
            AddHandler SPRINTDOC.PrintPage, AddressOf PRINTPREVIEW
        Catch ex As Exception
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "DrPrintMenu", "Form", "MsgBox" & PF_XMLSTRING_INDEX("ErrLayoutSet"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
        End Try
        '()ここで改ページ時のトップデータ取得処理・あり

        'レイアウトの設定/取得
        'プリントコントロール生成（仮）
        Try

            Dim w As Integer = SystemInformation.VerticalScrollBarWidth
            Dim h As Integer = SystemInformation.HorizontalScrollBarHeight
            Dim ZoomPre As Single = 0
            '====================================================================================
            'プレビューイメージ表示処理
            SCNT += 1

            ' InvalidatePreview makes the control build its pages again from the new document.
            prtPreview.Document = SPRINTDOC
            prtPreview.InvalidatePreview()

        Catch ex As Exception
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "DrPrintMenu", "Form", "MsgBox" & PF_XMLSTRING_INDEX("ErrLayoutSet"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
        End Try
    End Sub

    '並列データ対応
    Private Async Sub PREPARETION(ByVal bolSyori As Boolean)
        ' PREVIEW_CREATE is queued to this screen's thread, which owns the preview control, so runs
        ' follow one another. An Async Sub cannot be awaited by its caller, so no caller learns
        ' when the preview is ready.
        Dim prepareTask As Task = System.Threading.Tasks.Task.Factory.StartNew(AddressOf PREVIEW_CREATE, Threading.CancellationToken.None, TaskCreationOptions.None, TaskScheduler.FromCurrentSynchronizationContext())

        Await prepareTask
    End Sub
End Class
