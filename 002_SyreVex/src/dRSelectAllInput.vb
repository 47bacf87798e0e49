' Builds, once the form is visible, an editor for one record: a text, check or combo control per
' single-line field definition row, filled from the current row of a copy of the data table, plus
' a bound grid of detail lines in a rebuilt DADataLines work table when sLinesCheck is set. Every
' control and grid column carries its field number in Tag, which indexes the shared S_CARD_CONTROL
' array; the event handlers read IME mode, input mask, furigana, postal and reference settings
' from that entry. Load copies PD_DATATABLE_DATA into PD_DATATABLE_ALLINPUT, then Shown creates
' the card controls, which read that copy and set S_TOP, and only after that builds the grid at
' S_TOP. Run turns every non-empty control into a comma-separated list of F### assignments and
' passes it, with the grid table, to a progress dialog. Option Strict Off lets Object values such
' as Tag or Controls(name) be assigned to typed variables without explicit casts.
Option Strict Off

Imports System.ComponentModel



''' <summary>
''' All input controls, labels and the grid on this form are created at run time by
''' S_LOAD_CARDDEFAULT and S_LOAD_MULTIDEFAULT, and their handlers are wired there with AddHandler
''' rather than with Handles clauses.
''' </summary>
Public Class dRSelectAllInput

    '----- グリッド作成 -----------------------------------------------------------
    'フラット描画する。
    Private S_TOP As Integer = 0
    ''' <summary>
    ''' Per-field settings indexed by field number (F_No), with valid indexes 0 to 999; a definition
    ''' row whose F_No falls outside that range throws when its entry is written. Card and grid
    ''' building write into the same array, and the grid is built after the card, so for a field
    ''' number present in both definition tables the grid step overwrites the settings it assigns.
    ''' </summary>
    Private S_CARD_CONTROL(999) As BasConst.PC_FORMCONTROL_CONTEXT    'コントロールコンテキスト
    ''' <summary>
    ''' Replaced in S_LOAD_MULTIDEFAULT by an adapter that selects DADataLines ordered by L_No and
    ''' fills S_TBLLINE.
    ''' </summary>
    Private S_ADPLINE As New OleDb.OleDbDataAdapter                          'データグリッドアダプタ
    ''' <summary>
    ''' Detail-line table bound to the grid and handed to the calculation routine and to the Run
    ''' progress dialog; it is filled only when sLinesCheck is set and otherwise holds no rows.
    ''' </summary>
    Private S_TBLLINE As New DataTable                                     '明細行印刷用テーブル
    '----- グリッド作成 -----------------------------------------------------------

    Private S_ACTIVECONTROLID As Integer = -1             'アクティブコントロール
    ''' <summary>
    ''' Set by textBox_TextChanged when the edited field has a postal setting and cleared by
    ''' textBox_Validated after the postal lookup. The lookup therefore runs on leaving a field only
    ''' if its text changed since the last lookup.
    ''' </summary>
    Private S_TEXTBOXCHANGE As Boolean = False
    ''' <summary>
    ''' Reference dialog; a new instance is created before each display and disposed after it
    ''' closes.
    ''' </summary>
    Private FrmR As New DrReference                              '参照画面

    ''' <summary>
    ''' Control name given to the grid; the combo key handler uses it to find the grid again in
    ''' Me.Controls.
    ''' </summary>
    Private Const S_DGV As String = "LineGrid"

    ''' <summary>
    ''' Draws the 1-based row number into each row header cell. The cell is first painted normally,
    ''' and then the number is drawn right-aligned and vertically centred inside the header, shrunk
    ''' by 2 pixels on each side. For example, RowIndex 0 shows 1 and RowIndex 4 shows 5. Column
    ''' headers (RowIndex -1) and data cells (ColumnIndex 0 or more) are left to default painting.
    ''' </summary>
    Private Sub GridView_CellPainting(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs)
        ' ColumnIndex below 0 means the row header column; RowIndex 0 or more excludes the
        ' top-left corner and the column header cells.
        If e.ColumnIndex < 0 And e.RowIndex >= 0 Then
            e.Paint(e.ClipBounds, DataGridViewPaintParts.All)
            Dim rect As Rectangle = e.CellBounds
            rect.Inflate(-2, -2)
            TextRenderer.DrawText(e.Graphics, (e.RowIndex + 1).ToString, e.CellStyle.Font, rect, e.CellStyle.ForeColor, TextFormatFlags.Right Or TextFormatFlags.VerticalCenter)
            ' Marks the cell as painted so the grid does not draw its default header content over
            ' the number.
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Runs for the combo box editing control of a grid cell. While the list is closed, Up and Down
    ''' move the current cell to the row above or below in the same column instead of changing the
    ''' selected item. At the first or last row the position is clamped, so the same cell is
    ''' selected again but the key is still consumed. While the list is open, the keys are left
    ''' alone and move within the list.
    ''' </summary>
    Private Sub GridViewEditingControl_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        ' Option Strict Off allows the Control returned by name to be assigned to a DataGridView
        ' variable directly.
        Dim dgv As DataGridView = Me.Controls(S_DGV)
        Dim cx As Integer = dgv.CurrentCell.ColumnIndex
        Dim cy As Integer = dgv.CurrentCell.RowIndex
        Dim cb As DataGridViewComboBoxEditingControl = CType(sender, DataGridViewComboBoxEditingControl)

        Select Case e.KeyCode
            Case Keys.Down
                If Not cb.DroppedDown Then
                    If cy + 1 < dgv.RowCount Then
                        cy = cy + 1
                    End If
                    ' Both flags stop the combo from also acting on the key after the current cell
                    ' has been moved.
                    e.Handled = True
                    e.SuppressKeyPress = True
                    ' Assigning CurrentCell ends editing of the old cell. Because the grid uses
                    ' EditOnEnter, the new cell starts editing at once.
                    dgv.CurrentCell = dgv(cx, cy)
                End If
            Case Keys.Up
                If Not cb.DroppedDown Then
                    If cy > 0 Then
                        cy = cy - 1
                    End If
                    e.Handled = True
                    e.SuppressKeyPress = True
                    dgv.CurrentCell = dgv(cx, cy)
                End If
        End Select
        cb = Nothing
    End Sub

    ''' <summary>
    ''' On entering a grid cell, finds the column's field entry through the column Tag and sets the
    ''' grid IME mode from its sIMEMODE. For fields whose input support code starts with 2 to 5, it
    ''' then opens the reference dialog modally, with the cell's current value as search text and
    ''' the row index, unless the shared flag says a reference dialog is open.
    ''' </summary>
    Private Sub GridView_CellEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
        If TypeOf (sender) IsNot DataGridView Then
            Exit Sub
        End If
        Dim dgv As DataGridView = CType(sender, DataGridView)
        ' The Tag holds the field number set when the column was built. It is converted to
        ' Integer, back to String, and again to Integer at each use, so a non-numeric Tag throws.
        Dim strName As String = CStr(CInt(dgv.Columns(dgv.CurrentCell.ColumnIndex).Tag.ToString))

        '----- IMEMODE設定 -----------------------------------------------------
        Select Case S_CARD_CONTROL(CInt(strName)).sIMEMODE
            ' Codes are accepted either as digits or as names. For example, "4" or 半角カタカナ gives
            ' KatakanaHalf, and an empty or unknown value turns the IME off. Postal fields carry
            ' "2", so they open in Hiragana mode.
            Case "2", "ひらがな"
                dgv.ImeMode = ImeMode.Hiragana
            Case "3", "全角カタカナ", "全角ｶﾀｶﾅ"
                dgv.ImeMode = ImeMode.Katakana
            Case "4", "半角カタカナ", "半角ｶﾀｶﾅ"
                dgv.ImeMode = ImeMode.KatakanaHalf
            Case "5", "全角英数"
                dgv.ImeMode = ImeMode.AlphaFull
            Case "6", "半角英数"
                dgv.ImeMode = ImeMode.Alpha
            Case Else
                dgv.ImeMode = ImeMode.Off
        End Select
        '----- IMEMODE設定 -----------------------------------------------------

        '----- 入力支援設定 ----------------------------------------------------
        If S_CARD_CONTROL(CInt(strName)).sINPUTSUPPORT Is Nothing Then
            ' Fields with no input support setting never open the reference dialog.
            Exit Sub
        End If
        ' Shared flag that textBox_Enter sets before it shows its own dialog; while it is True, no
        ' grid cell opens another one.
        If PD_SYORI.sReferenceOpen = True Then
            Exit Sub
        End If
        Dim strSupport As String = S_CARD_CONTROL(CInt(strName)).sINPUTSUPPORT
        ' PadRight(1) lets an empty code be read as one character without error. sINPUTSUPPORT is
        ' the kind digit followed by the rest of the setting. For example, setting 参照12 is stored
        ' as 212, whose first character 2 opens the dialog; code 1 (選択) does not open it.
        Select Case strSupport.PadRight(1).Substring(0, 1)
            Case "2", "3", "4", "5"
                FrmR = New DrReference
                Dim intRow As Integer = dgv.CurrentCell.RowIndex
                Dim intCol As Integer = dgv.CurrentCell.ColumnIndex
                ' The dialog receives the full support string, the cell text as search text, the
                ' row index and this form as owner form. CustomCardCheck is False in both places
                ' where this form opens the dialog.
                FrmR.CustomSansyo = strSupport
                FrmR.CustomSearch = Convert.ToString(dgv.Rows(intRow).Cells(intCol).Value)
                FrmR.CustomRowIndex = intRow
                FrmR.CustomOwnerForm = Me
                FrmR.CustomCardCheck = False
                FrmR.Owner = Me
                ' ShowDialog blocks until the dialog closes. Its result is not examined here, and
                ' the dialog is disposed right after.
                FrmR.ShowDialog()
                FrmR.Dispose()
        End Select
        '----- 入力支援設定 ----------------------------------------------------
        dgv = Nothing
    End Sub

    ''' <summary>
    ''' For combo cells, switches the editing control to DropDown style so that text not in the list
    ''' can be typed, and hooks its KeyDown. The grid reuses one editing control across cells, so
    ''' the handler is removed before it is added. This keeps exactly one subscription however many
    ''' times a cell is edited.
    ''' </summary>
    Private Sub GridView_EditingControlShowing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs)
        If TypeOf (e.Control) Is DataGridViewComboBoxEditingControl Then
            Dim dgv As DataGridView = CType(sender, DataGridView)
            '------- コンボボックスキーキャッチ -------
            Dim cb As DataGridViewComboBoxEditingControl = CType(e.Control, DataGridViewComboBoxEditingControl)
            RemoveHandler cb.KeyDown, AddressOf GridViewEditingControl_KeyDown
            cb.DropDownStyle = ComboBoxStyle.DropDown
            AddHandler cb.KeyDown, AddressOf GridViewEditingControl_KeyDown
            '------- コンボボックスキーキャッチ -------
        End If
    End Sub

    ''' <summary>
    ''' Handles a grid data error on a combo column, which arises when a cell's value is not among
    ''' the column's items, for example a value read from DADataLines. The value is added to the
    ''' column's item list and written back so the cell can show it. Errors on other column types
    ''' are given no handling here.
    ''' </summary>
    Private Sub GridView_DataError(ByVal sender As Object, ByVal e As DataGridViewDataErrorEventArgs)
        Dim strValue As String = ""
        Dim dgv As DataGridView = CType(sender, DataGridView)

        If TypeOf dgv.Columns(e.ColumnIndex) Is DataGridViewComboBoxColumn Then
            Dim cb As DataGridViewComboBoxColumn = CType(dgv.Columns(e.ColumnIndex), DataGridViewComboBoxColumn)
            strValue = dgv.Rows(e.RowIndex).Cells(e.ColumnIndex).Value.ToString
            ' Items belong to the column, so the added value becomes selectable in every row of
            ' that column.
            cb.Items.Add(strValue)
            dgv(e.ColumnIndex, e.RowIndex).Value = strValue
        End If
    End Sub

    ''' <summary>
    ''' Before a combo cell commits, adds the typed text to the column's items if it is not already
    ''' there, so a DropDown-style entry outside the list becomes a valid value; Contains keeps
    ''' duplicates out. The text is then stored as the cell value. For example, typing XYZ in a
    ''' column that lists A and B adds XYZ as a third item.
    ''' </summary>
    Private Sub GridView_CellValidating(ByVal sender As Object, ByVal e As DataGridViewCellValidatingEventArgs)
        Dim dgv As DataGridView = CType(sender, DataGridView)
        If TypeOf dgv.Columns(e.ColumnIndex) Is DataGridViewComboBoxColumn Then
            Dim cb As DataGridViewComboBoxColumn = CType(dgv.Columns(e.ColumnIndex), DataGridViewComboBoxColumn)
            If Not cb.Items.Contains(e.FormattedValue) Then
                cb.Items.Add(e.FormattedValue)
            End If
            dgv(e.ColumnIndex, e.RowIndex).Value = e.FormattedValue
        End If
    End Sub

    ''' <summary>
    ''' After a grid cell validates, maps the column Tag to its field entry. If PF_CALCUCHECK
    ''' returns True for that field's data number, it calls PF_ALLINPUTFORM_CALCUl with the edited
    ''' row index, the current data row and the line table.
    ''' </summary>
    Private Sub GridView_CellValidated(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
        Dim dgv As DataGridView = CType(sender, DataGridView)
        Dim intDataNo As Integer = CInt(dgv.Columns(e.ColumnIndex).Tag)

        ' sDATANO was set equal to F_No when the column was built, so for grid columns this lookup
        ' returns the same number as the Tag.
        intDataNo = S_CARD_CONTROL(intDataNo).sDATANO

        If PF_CALCUCHECK(intDataNo, False) Then
            PF_ALLINPUTFORM_CALCUl(Me, e.RowIndex, False, PD_DATATABLE_ALLINPUT.Rows(PD_SYORI.sCurrentRow), S_TBLLINE, S_CARD_CONTROL)
        End If
        dgv = Nothing
    End Sub

    ''' <summary>
    ''' Shared by all card controls; records the Tag field number so textBox_KeyPress knows which
    ''' entry's mask to apply. On text boxes it is attached before textBox_Enter, so the number is
    ''' already updated when that handler runs.
    ''' </summary>
    Private Sub ctlBox_Enter(ByVal sender As Object, ByVal e As System.EventArgs)
        S_ACTIVECONTROLID = CInt(CType(sender, Control).Tag)
    End Sub

    ''' <summary>
    ''' Emulates a check box with a read-only text box: each click toggles the text between empty
    ''' and the ChrW(10004) mark. S_RET_RUN and the value loader test for exactly this mark, so any
    ''' other text counts as unchecked.
    ''' </summary>
    Private Sub ctlCheckBox_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim sc As TextBox = CType(sender, TextBox)
        If sc.Text = "" Then
            sc.Text = ChrW(10004)
        Else
            sc.Text = ""
        End If
        sc = Nothing
    End Sub

    ''' <summary>
    ''' Filters keys by the active field's sINPUTMASK; a True result from PF_KEYPRESS rejects the
    ''' key by setting Handled. In this form, masks are 2 for 数値 fields, 3 for 日付 and 日時 fields, 4
    ''' for postal-code fields and 0 otherwise. So numeric fields use the DEC_NO check, date fields
    ''' use check 4, postal fields use the NUM check, and mask 0 lets every key through.
    ''' </summary>
    Private Sub textBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Select Case S_CARD_CONTROL(S_ACTIVECONTROLID).sINPUTMASK
            Case 1, 4   '数値
                '数値チェック
                If PF_KEYPRESS(PD_TYPECHECK.NUM, e.KeyChar) Then
                    e.Handled = True
                End If
            Case 2      '日付
                '数値チェック
                If PF_KEYPRESS(PD_TYPECHECK.DEC_NO, e.KeyChar) Then
                    e.Handled = True
                End If
            Case 3      '日時
                '数値チェック
                If PF_KEYPRESS(4, e.KeyChar) Then
                    e.Handled = True
                End If
        End Select
    End Sub

    ''' <summary>
    ''' On entering a card text box, selects up to its first 255 characters so typing replaces them.
    ''' For input support codes starting with 2 to 5, it then opens the reference dialog with the
    ''' current text as search text. If the dialog returns OK, focus moves to the next tab stop,
    ''' wrapping past the last control.
    ''' </summary>
    Private Sub textBox_Enter(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim sc As CS_MaxByteTextBox = CType(sender, CS_MaxByteTextBox)
        sc.SelectionStart = 0
        sc.SelectionLength = 255

        Dim intControl As Integer = CInt(sc.Tag.ToString) '現在のコントロール

        If S_CARD_CONTROL(intControl).sINPUTSUPPORT Is Nothing Then
            Exit Sub
        End If
        ' Skips the dialog while the shared flag says one is open.
        If PD_SYORI.sReferenceOpen = True Then
            Exit Sub
        End If
        Dim strSupport As String = S_CARD_CONTROL(intControl).sINPUTSUPPORT
        Select Case strSupport.PadRight(1).Substring(0, 1)
            Case "2", "3", "4", "5"
                FrmR = New DrReference
                FrmR.CustomSansyo = strSupport
                FrmR.CustomSearch = sc.Text
                FrmR.CustomOwnerForm = Me
                FrmR.CustomCardCheck = False

                ' The flag is set before the dialog is shown. While it is True, neither this
                ' handler nor GridView_CellEnter opens another reference dialog.
                PD_SYORI.sReferenceOpen = True
                FrmR.Owner = Me
                If FrmR.ShowDialog() = DialogResult.OK Then
                    ' Arguments: move forward, tab stops only, include nested containers, and wrap
                    ' to the first control after the last.
                    SelectNextControl(CType(sender, CS_MaxByteTextBox), True, True, True, True)
                End If
                FrmR.Dispose()
        End Select
        sc = Nothing
    End Sub

    ''' <summary>
    ''' Attached to Leave rather than Validated. If the text changed and the field has a postal
    ''' setting, characters 1 to 3 of sYUBINSET name the target field. For example, setting 郵便番号012
    ''' gives sYUBINSET 0012, so 012 selects textField12, which is passed with this box to
    ''' PF_POSTALSUPPOT. Then, if PF_CALCUCHECK accepts the field, recalculation runs with row index
    ''' -1, including the line table only when the grid is enabled.
    ''' </summary>
    Private Sub textBox_Validated(ByVal sender As Object, ByVal e As System.EventArgs)
        If TypeOf sender IsNot CS_MaxByteTextBox Then
            Exit Sub
        End If
        Dim intcontrol As Integer = CInt(CType(sender, CS_MaxByteTextBox).Tag)
        Dim intPost As Integer = 0

        If S_TEXTBOXCHANGE = True Then
            If S_CARD_CONTROL(intcontrol).sYUBINSET <> "" Then
                ' Substring(1, 3) requires sYUBINSET to have at least four characters. Its first
                ' character is the kind prefix (0, 1 or 2) added when the settings were parsed.
                intPost = CInt(S_CARD_CONTROL(intcontrol).sYUBINSET.Substring(1, 3))
                ' Unlike the furigana search, this loop does not stop at the first name match.
                For Each c As Control In Me.Controls
                    If TypeOf c Is CS_MaxByteTextBox Then
                        If c.Name = "textField" & CStr(intPost) Then
                            PF_POSTALSUPPOT(CType(sender, CS_MaxByteTextBox), CType(c, CS_MaxByteTextBox), S_CARD_CONTROL(intcontrol).sYUBINSET, Nothing)
                        End If
                    End If
                Next
                ' Cleared only after a lookup, inside the postal branch.
                S_TEXTBOXCHANGE = False
            End If
        End If

        ' The Tag is passed directly as the field number here, whereas the grid path passes
        ' sDATANO; both equal F_No.
        If PF_CALCUCHECK(intcontrol, False) Then
            If PD_SYSTEM_SETTING.sLinesCheck = False Then
                PF_ALLINPUTFORM_CALCUl(Me, -1, False, PD_DATATABLE_ALLINPUT.Rows(PD_SYORI.sCurrentRow), Nothing, S_CARD_CONTROL)
            Else
                PF_ALLINPUTFORM_CALCUl(Me, -1, False, PD_DATATABLE_ALLINPUT.Rows(PD_SYORI.sCurrentRow), S_TBLLINE, S_CARD_CONTROL)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Keeps the furigana target updated while typing. If sFURIKANASET holds a field number above
    ''' 0, the first text box named textField plus that number is passed to PS_FURIKANA together
    ''' with this box; for example, setting フリカナ15 targets textField15. It also marks a postal field
    ''' as changed for textBox_Validated. Any exception is discarded, so typing is never
    ''' interrupted.
    ''' </summary>
    Private Sub textBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If TypeOf sender IsNot CS_MaxByteTextBox Then
            Exit Sub
        End If
        Try
            Dim intControl As Integer = CInt(CType(sender, CS_MaxByteTextBox).Tag)
            Dim intFuri As Integer = 0
            If S_CARD_CONTROL(intControl).sFURIKANASET > 0 Then
                intFuri = S_CARD_CONTROL(intControl).sFURIKANASET
                For Each c As Control In Me.Controls
                    If TypeOf c Is CS_MaxByteTextBox Then
                        If c.Name = "textField" & CStr(intFuri) Then
                            PS_FURIKANA(CType(sender, CS_MaxByteTextBox), CType(c, CS_MaxByteTextBox))
                            Exit For
                        End If
                    End If
                Next
            End If
            If S_CARD_CONTROL(intControl).sYUBINSET <> "" Then
                S_TEXTBOXCHANGE = True
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Menu items carry their action name in Tag, which S_FUNCTION_RET dispatches.
    ''' </summary>
    Private Sub fncMenu_Click(ByVal Sender As Object, ByVal e As System.EventArgs)
        S_FUNCTION_RET(CStr(CType(Sender, ToolStripMenuItem).Tag))
    End Sub
    ''' <summary>
    ''' Run starts S_RET_RUN, and Close closes and disposes the form; any other tag, or Nothing,
    ''' does nothing.
    ''' </summary>
    Private Sub S_FUNCTION_RET(Optional ByVal strRetSyori As String = Nothing)
        Select Case strRetSyori
            Case "Run"
                S_RET_RUN()
            Case "Close"
                Me.Close()
                Me.Dispose()
        End Select
    End Sub

    ''' <summary>
    ''' Up, Down and Enter are passed to PS_FORMKEYDOWN together with this form. F1 to F12 are
    ''' matched but perform no action, and other keys are ignored. Errors raised inside are shown in
    ''' a message box rather than propagated.
    ''' </summary>
    Private Sub DRSelectAllInput_KeyDown(ByVal Sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try

            Select Case e.KeyCode
                Case Keys.Up, Keys.Down, Keys.Enter
                    PS_FORMKEYDOWN(e, Me)
                Case Keys.F1 To Keys.F12
            End Select
        Catch ex As Exception
            MsgBox(Err.Description)
        End Try
    End Sub

    ''' <summary>
    ''' Prepares the form before it is shown: name, caption and menu from the message XML, size and
    ''' position from the main window, menu click wiring, and the working copy of the data table
    ''' that S_LOAD_CARDDEFAULT reads during Shown. Name is set first because it is the key for the
    ''' caption and menu lookups.
    ''' </summary>
    Private Sub dRSelectAllInput_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        '項目定義XMLの名前でフォームを設定
        Me.Name = "dRSelectAllInput"
        '-------------------------------------------
        '   表示メッセージ定義XMLよりメニュー内容取得
        '-------------------------------------------
        '   本処理を使用した場合、MultiLanguageタグは設定不要。
        '   変換処理にて行う。但し、Oem機は変換処理は行わない。
        '-------------------------------------------
        Me.Text = PF_GETXMLSTRING(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "Text", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
        ' This font is also what PF_FORMCONTROLSIZE measures later for check boxes and grid column
        ' widths.
        Me.Font = PD_FONT_CARD
        '-------------------------------------------
        'メインをサイズから設定
        Me.Size = New Size(FMMain.ClientSize.Width, FMMain.ClientSize.Height - FMMain.FncMenu.Height - FMMain.SbStatusBar.Height)
        ' The size set above is the main client width and the main client height minus its menu
        ' and status bar. The form is then placed 10 pixels right of and 50 pixels below the main
        ' window's position.
        Me.Location = New Point(FMMain.Location.X + 10, FMMain.Location.Y + 50)
        ' Builds the menu items from the message XML for this form name. The loop below wires
        ' every top-level item, and each item one drop-down level below it, to fncMenu_Click;
        ' deeper levels are not wired.
        PF_MENUSTRIPSET(PD_SYSTEM_SETTING.sRunMessageXML, Me.Name, "", fncMenu, True)
        With fncMenu
            For i As Integer = 0 To .Items.Count - 1
                AddHandler .Items(i).Click, AddressOf fncMenu_Click
                For ii As Integer = 0 To CType(.Items(i), ToolStripMenuItem).DropDownItems.Count - 1
                    AddHandler CType(.Items(i), ToolStripMenuItem).DropDownItems(ii).Click, AddressOf fncMenu_Click
                Next
            Next
        End With

        ' The new table is replaced on the next line by a copy of PD_DATATABLE_DATA.
        ' S_LOAD_CARDDEFAULT later reads values from this copy at PD_SYORI.sCurrentRow.
        PD_DATATABLE_ALLINPUT = New DataTable
        PD_DATATABLE_ALLINPUT = PD_DATATABLE_DATA.Copy

    End Sub
    ''' <summary>
    ''' Run action. After a Yes to the confirmation message, it walks Me.Controls in the order they
    ''' were added and appends one assignment per non-empty card field, separated by commas. Each is
    ''' F### followed by = and a literal: True or False for check fields, an invariant-culture
    ''' number, a #yyyy/MM/dd HH:mm:ss# date, or a quoted string; for example
    ''' F003='abc',F007=12.5,F010=True. If anything was collected, dRProgres runs with it, the
    ''' completion message follows, and DialogResult is set to OK.
    ''' </summary>
    Private Sub S_RET_RUN()
        '-------------------------------------------
        '   表示メッセージ定義XMLよりメッセージ読込(Function)
        '   罫線設定
        '-------------------------------------------
        If MsgBoxResult.No = PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function", "Item" & PF_XMLSTRING_INDEX("Run"), "MsgBox" & PF_XMLSTRING_INDEX("Run"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing) Then
            ' Answering No leaves the form open with nothing collected.
            Exit Sub
        End If
        Dim strselect As String = ""
        Dim idkey As String = Nothing
        For Each c As Control In Me.Controls
            If TypeOf c Is CS_MaxByteTextBox Then
                With CType(c, CS_MaxByteTextBox)
                    If .Text = "" Then
                        Continue For
                    Else
                        ' The key is F plus the field number padded to three digits; for example,
                        ' field 7 gives F007.
                        idkey = "F" & S_CARD_CONTROL(CInt(.Tag)).sDATANO.ToString("000")
                        ' Check fields are recognised by the check prefix of their name;
                        ' PadRight(5) keeps Substring valid for shorter names.
                        If .Name.PadRight(5).Substring(0, 5) = "check" Then
                            If vbNullString <> strselect Then
                                strselect &= ","
                            End If
                            strselect &= idkey & "="

                            ' A non-empty check field becomes True when its text is exactly the
                            ' mark, and False otherwise.
                            If .Text = ChrW(10004) Then
                                strselect &= "True"
                            Else
                                strselect &= "False"
                            End If
                        Else
                            ' Any conversion failure inside this block drops the field silently
                            ' through the empty Catch.
                            Try
                                ' DataType was copied from F_Type when the box was created.
                                Select Case .DataType
                                    Case "数値"
                                        ' Text that is not numeric is skipped without a message.
                                        ' Numbers are written with the invariant culture, so the
                                        ' decimal separator is always a point; under a culture
                                        ' with comma grouping, text 1,234.5 becomes 1234.5.
                                        If IsNumeric(.Text) Then
                                            If vbNullString <> strselect Then
                                                strselect &= ","
                                            End If
                                            strselect &= idkey & "=" & CDbl(.Text).ToString(System.Globalization.CultureInfo.InvariantCulture)
                                        End If
                                    Case "日付", "日時"
                                        ' Dates are wrapped in # and always written with a time,
                                        ' so a date-only entry gets 00:00:00; text that does not
                                        ' parse as a date is skipped.
                                        If IsDate(.Text) Then
                                            If vbNullString <> strselect Then
                                                strselect &= ","
                                            End If
                                            strselect &= idkey & "=#" & CDate(.Text).ToString("yyyy/MM/dd HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & "#"
                                        End If
                                    Case Else
                                        If vbNullString <> strselect Then
                                            strselect &= ","
                                        End If
                                        ' Single quotes are doubled inside the quoted literal; for
                                        ' example, it's becomes 'it''s'.
                                        strselect &= idkey & "='" & .Text.Replace("'", "''") & "'"
                                End Select
                            Catch ex As Exception

                            End Try
                        End If
                    End If
                End With
            ElseIf TypeOf c Is ComboBox Then
                ' Combos always contribute a quoted string, whatever the field type, with quotes
                ' doubled as for text.
                With CType(c, ComboBox)
                    If .Text = "" Then
                        Continue For
                    Else
                        If strselect <> "" Then
                            strselect &= ","
                        End If
                        ' Format(n, "000") yields the same F### key as ToString("000") does for
                        ' text fields.
                        strselect &= "F" & Format(S_CARD_CONTROL(CInt(.Tag)).sDATANO, "000") & "="
                        strselect &= "'" & .Text.Replace("'", "''") & "'"
                    End If
                End With
            End If
        Next
        ' If no field is filled in, nothing is run, no end message appears and DialogResult is not
        ' set.
        If strselect = "" Then
            Exit Sub
        End If

        ' The progress dialog receives the processing name AllInput, the assignment list and this
        ' form, and it receives the detail-line table only when the grid is enabled.
        Dim sryu As New dRProgres
        sryu.CustomSyori = "AllInput"
        sryu.AllInputSQL = strselect
        If PD_SYSTEM_SETTING.sLinesCheck Then
            sryu.AllInputLine = S_TBLLINE
        End If
        sryu.CustomOwnerForm = Me
        ' Shown modally with this form as owner and disposed when it returns.
        sryu.ShowDialog(Me)
        sryu.Dispose()
        '-------------------------------------------
        '   表示メッセージ定義XMLよりメッセージ読込(Function)
        '   罫線設定
        '-------------------------------------------
        PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function", "Item" & PF_XMLSTRING_INDEX("Run"), "MsgBox" & PF_XMLSTRING_INDEX("End"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
        ' If this form was opened with ShowDialog, setting DialogResult closes it and returns OK
        ' to the caller.
        Me.DialogResult = DialogResult.OK
    End Sub

    ''' <summary>
    ''' Creates one control and one label per row of PD_DATATABLE_MASKBAS, skipping rows whose
    ''' F_Section is True, and records each field's settings in S_CARD_CONTROL. It then sets S_TOP
    ''' below the last row, fills the controls from the current row of PD_DATATABLE_ALLINPUT and
    ''' calls PS_CARDDEFAULT. Event handlers are attached only after that, so loading the values
    ''' triggers no furigana, postal-flag or calculation handler.
    ''' </summary>
    Private Sub S_LOAD_CARDDEFAULT()
        Dim wkName As String = Nothing
        Dim wkSetting As String = Nothing
        Dim wkMask As String = Nothing
        Dim intSelectMode As Integer = 0
        Dim intTop As Integer = 0
        Dim intLeft As Integer = 0
        Dim intTab As Integer = 0
        Dim intControl As Integer = 0

        '----- コントロール定義 ----------------------------------------------------
        Dim ctlFont As Font = PD_FONT_CARD              '使用フォント
        Dim ctlChar As String = ""               '使用文字
        Dim ctlRate As Integer = 16            '使用率
        Dim ctlSize As Size                     'コントロールサイズ
        Dim ctlLeft As Integer                  'コントロールサイズより設定
        Dim ctlTop As Integer                   'コントロールサイズより設定
        '----- コントロール定義 ----------------------------------------------------

        Dim intCHK_H As Integer                         'チェックサイズの高さ
        Dim intCHK_W As Integer                         'チェックサイズの幅
        ' ctlSize is the label size returned for the card font. Controls start 16 pixels to the
        ' right of the label width, and the first row is placed relative to a point 10 pixels
        ' below the menu.
        With PF_FORMCONTROLSIZE(ctlFont, ctlChar, ctlRate, Nothing)
            ctlSize = New Size(.Width, .Height)
            ctlLeft = ctlSize.Width + 16
            ctlTop = fncMenu.Height + 10

            '----- チェックサイズ ------------------------------------------------
            With PF_FORMCONTROLSIZE(Me.Font, CN_CONTROLSIZE_CHECKSTRING, 0, Nothing)
                ' intCHK_H, the measured text height, is used as the height of every card control.
                intCHK_H = .Height                     '高さ 目的こっち
                ' Average character width of the measured string. For example, a measured width of
                ' 80 over a 10-character string gives 8; every control width below is a multiple
                ' of this value.
                intCHK_W = CInt(.Width / CN_CONTROLSIZE_CHECKSTRING.Length)             '幅
            End With
            '----- チェックサイズ ------------------------------------------------
        End With

        Try
            For i As Integer = 0 To PD_DATATABLE_MASKBAS.Rows.Count - 1 Step 1
                ' Section rows produce no control; F_Section must convert to Boolean.
                If CBool(PD_DATATABLE_MASKBAS.Rows(i).Item("F_Section")) Then
                    Continue For
                End If
                wkSetting = PD_DATATABLE_MASKBAS.Rows(i).Item("F_Setting").ToString
                ' F_No is the field number used as index into S_CARD_CONTROL, as control name
                ' suffix and as Tag.
                intControl = CInt(PD_DATATABLE_MASKBAS.Rows(i).Item("F_No").ToString)
                '----- 選択区分設定 ------------------------------------------------------
                intSelectMode = 0
                If vbNullString <> wkSetting Then
                    ' The first two characters of F_Setting choose the control kind. 選択 gives 1
                    ' (combo from a drop list); 参照, 外参, 荷参 and 外部 give 11 to 14 (text box with
                    ' reference support); any other setting containing 印刷ＰＦ gives 2 (combo filled
                    ' from PPTable.FormName). PadRight(2) lets one-character settings be tested.
                    Select Case wkSetting.PadRight(2).Substring(0, 2)
                        Case "選択"
                            intSelectMode = 1
                        Case "参照"
                            intSelectMode = 11
                        Case "外参"
                            intSelectMode = 12
                        Case "荷参"
                            intSelectMode = 13
                        Case "外部"
                            intSelectMode = 14
                        Case Else
                            If wkSetting.Contains("印刷ＰＦ") Then
                                intSelectMode = 2
                            End If
                    End Select
                End If
                ' Without a recognised setting, F_Type decides: チェック gives 4 (check text box) and
                ' メモ画像 gives 3 (combo of memo entries). Anything else stays 0, a plain text box.
                If intSelectMode = 0 Then
                    Select Case PD_DATATABLE_MASKBAS.Rows(i).Item("F_Type").ToString
                        Case "チェック"
                            intSelectMode = 4
                        Case "メモ画像", "ﾒﾓ画像"
                            intSelectMode = 3
                        Case Else
                    End Select
                End If
                '----- 選択区分設定 ------------------------------------------------------
                '----- コントロール作成 ------------------------------------------------------
                Select Case intSelectMode
                    ' Check fields are read-only boxes, two average characters wide, toggled by
                    ' ctlCheckBox_Click; their sINPUTMASK is not set.
                    Case 4
                        '----- チェックボックス作成 --------------------------------------------
                        Dim sc As New CS_MaxByteTextBox
                        With sc
                            S_CARD_CONTROL(intControl).sUSE = True
                            S_CARD_CONTROL(intControl).sDATANO = intControl
                            S_CARD_CONTROL(intControl).sDATANAME = PD_DATATABLE_MASKBAS.Rows(i).Item("F_Name").ToString
                            .Name = "checkField" & CStr(intControl)
                            S_CARD_CONTROL(intControl).sCONTROLNAME = .Name
                            .Font = PD_FONT_CARD
                            .ForeColor = Color.Black
                            .BackColor = Color.White
                            .ImeMode = ImeMode.Off
                            .TextAlign = HorizontalAlignment.Center
                            .ReadOnly = True
                            .Size = New Size(intCHK_W * 2, intCHK_H)
                            .Location = New Point(ctlLeft, ctlTop + intTop + 1)
                            .Tag = intControl
                        End With
                        Me.Controls.Add(sc)
                    ' Text boxes are created for plain fields and for the four reference kinds.
                    Case 0, 11, 12, 13, 14
                        '----- テキストボックス作成 --------------------------------------------
                        Dim sc As New CS_MaxByteTextBox
                        With sc
                            S_CARD_CONTROL(intControl).sUSE = True
                            S_CARD_CONTROL(intControl).sDATANO = intControl
                            S_CARD_CONTROL(intControl).sDATANAME = PD_DATATABLE_MASKBAS.Rows(i).Item("F_Name").ToString
                            .Name = "textField" & CStr(intControl)
                            S_CARD_CONTROL(intControl).sCONTROLNAME = .Name
                            .Tag = intControl
                            .AutoSize = False
                            .TabIndex = intTab
                            ' The width allows two characters beyond the byte limit; for example,
                            ' F_Leng 10 at 8 pixels per character gives 96 pixels.
                            .MaxByteLength = CInt(PD_DATATABLE_MASKBAS.Rows(i).Item("F_Leng").ToString)
                            .Size = New Size(intCHK_W * (.MaxByteLength + 2), intCHK_H)
                            ' intTop is updated only here, to the height of the latest text box.
                            ' Every row is placed at ctlTop + intTop + 1, and ctlTop then advances
                            ' by intTop + 1, so rows are spaced by that height plus one pixel.
                            ' Rows handled before the first text box use intTop 0 and advance by
                            ' one pixel each.
                            intTop = sc.Height
                            S_CARD_CONTROL(intControl).sMAXDIGIT = .MaxLength
                            .Location = New Point(ctlLeft, ctlTop + intTop + 1)
                            wkMask = PD_DATATABLE_MASKBAS.Rows(i).Item("F_InputMask").ToString
                            ' sDATATYPE is 1 for 数値, 2 for 日付, 4 for 日時 and 0 otherwise. Dates and
                            ' date-times get a default display format when F_InputMask is empty.
                            Select Case PD_DATATABLE_MASKBAS.Rows(i).Item("F_Type").ToString
                                Case "数値"
                                    S_CARD_CONTROL(intControl).sDATATYPE = 1
                                    S_CARD_CONTROL(intControl).sINPUTMASK = 2
                                    .TextAlign = HorizontalAlignment.Right
                                Case "日付"
                                    S_CARD_CONTROL(intControl).sDATATYPE = 2
                                    S_CARD_CONTROL(intControl).sINPUTMASK = 3
                                    .TextAlign = HorizontalAlignment.Center
                                    ' In Visual Basic, comparing a String with Nothing using = is
                                    ' also True for an empty string, so an empty mask gets the
                                    ' default too.
                                    If wkMask = Nothing Then
                                        wkMask = "yyyy/MM/dd"
                                    End If
                                Case "日時"
                                    S_CARD_CONTROL(intControl).sDATATYPE = 4
                                    S_CARD_CONTROL(intControl).sINPUTMASK = 3
                                    .TextAlign = HorizontalAlignment.Center
                                    If wkMask = Nothing Then
                                        wkMask = "yyyy/MM/dd HH:mm:ss"
                                    End If
                                Case Else
                                    S_CARD_CONTROL(intControl).sDATATYPE = 0
                                    .TextAlign = HorizontalAlignment.Left
                            End Select
                            ' DataType and Format are read back when values are loaded and when
                            ' S_RET_RUN builds its literals.
                            .DataType = PD_DATATABLE_MASKBAS.Rows(i).Item("F_Type").ToString
                            .Format = wkMask
                            ' Repeats the mask assignment of the block above and additionally sets
                            ' 0 for other types. A setting containing 郵便番号 anywhere then overrides
                            ' the mask with 4.
                            Select Case PD_DATATABLE_MASKBAS.Rows(i).Item("F_Type").ToString
                                Case "数値"
                                    S_CARD_CONTROL(intControl).sINPUTMASK = 2
                                Case "日付"
                                    S_CARD_CONTROL(intControl).sINPUTMASK = 3
                                Case "日時"
                                    S_CARD_CONTROL(intControl).sINPUTMASK = 3
                                Case Else
                                    S_CARD_CONTROL(intControl).sINPUTMASK = 0
                            End Select
                            If InStr(wkSetting, "郵便番号") <> 0 Then
                                S_CARD_CONTROL(intControl).sINPUTMASK = 4
                            End If
                            '----- IMEMODE設定 -------------------------------------------------
                            Select Case PD_DATATABLE_MASKBAS.Rows(i).Item("F_Ime").ToString
                                Case "2", "ひらがな"
                                    .ImeMode = ImeMode.Hiragana
                                Case "3", "全角カタカナ", "全角ｶﾀｶﾅ"
                                    .ImeMode = ImeMode.Katakana
                                Case "4", "半角カタカナ", "半角ｶﾀｶﾅ"
                                    .ImeMode = ImeMode.KatakanaHalf
                                Case "5", "全角英数"
                                    .ImeMode = ImeMode.AlphaFull
                                Case "6", "半角英数"
                                    .ImeMode = ImeMode.Alpha
                                Case Else
                                    .ImeMode = ImeMode.Off
                            End Select
                        End With
                        '----- IMEMODE設定 -------------------------------------------------
                        Me.Controls.Add(sc)
                    ' Combo fields use DropDown style, which accepts free text. The list is a
                    ' blank entry followed by the DropText values of the query chosen by the mode.
                    Case Else
                        '----- コンボボックスコントロール作成 一部固定 ----------------------------
                        Dim cb As New ComboBox
                        With cb
                            S_CARD_CONTROL(intControl).sUSE = True
                            S_CARD_CONTROL(intControl).sDATANO = intControl
                            S_CARD_CONTROL(intControl).sDATANAME = PD_DATATABLE_MASKBAS.Rows(i).Item("F_Name").ToString
                            .Name = "comboField" & CStr(intControl)
                            S_CARD_CONTROL(intControl).sCONTROLNAME = .Name
                            .Tag = intControl
                            .Font = PD_FONT_CARD
                            .DropDownStyle = ComboBoxStyle.DropDown
                            .MaxLength = CInt(PD_DATATABLE_MASKBAS.Rows(i).Item("F_Leng"))
                            ' Four characters beyond MaxLength; for example, F_Leng 6 at 8 pixels
                            ' gives 80 pixels.
                            .Size = New Size(intCHK_W * (.MaxLength + 4), intCHK_H)
                            .Location = New Point(ctlLeft, ctlTop + intTop + 1)
                            '----- IMEMODE設定 -------------------------------------------------
                            Select Case PD_DATATABLE_MASKBAS.Rows(i).Item("F_Ime").ToString
                                Case "2", "ひらがな"
                                    .ImeMode = ImeMode.Hiragana
                                Case "3", "全角カタカナ", "全角ｶﾀｶﾅ"
                                    .ImeMode = ImeMode.Katakana
                                Case "4", "半角カタカナ", "半角ｶﾀｶﾅ"
                                    .ImeMode = ImeMode.KatakanaHalf
                                Case "5", "全角英数"
                                    .ImeMode = ImeMode.AlphaFull
                                Case "6", "半角英数"
                                    .ImeMode = ImeMode.Alpha
                                Case Else
                                    .ImeMode = ImeMode.Off
                            End Select
                            '----- IMEMODE設定 -------------------------------------------------
                            PD_SQLWORK = Nothing
                            ' PD_SQLWORK, PD_DATATABLE_HOJYO and the adapters are shared variables
                            ' overwritten for every combo field.
                            PD_DATATABLE_HOJYO = New DataTable
                            Select Case intSelectMode
                                Case 1
                                    ' Takes the setting from 選択 onward and reads the digits after
                                    ' those two characters as the list number; setting 選択5 gives
                                    ' ListNo=5. A non-numeric remainder makes CInt throw, which
                                    ' ends the whole build through the outer Catch.
                                    PD_SQLWORK = Mid(wkSetting, InStr(wkSetting, "選択"))
                                    PD_SQLWORK = "Select DropText From SHFDropList Where ListNo=" & CInt(Mid(PD_SQLWORK, 3)) & " ORDER BY DropNo"
                                    PDADAPTER_HOJYO = New OleDb.OleDbDataAdapter(PD_SQLWORK, PDCONNECTION_HOJYO)
                                    PDADAPTER_HOJYO.Fill(PD_DATATABLE_HOJYO)
                                Case 2
                                    ' Mode 2 reads through PD_connection_DATA rather than
                                    ' PDCONNECTION_HOJYO, so it uses PDADAPTER_DATA.
                                    PD_SQLWORK = "SELECT FormName as DropText FROM PPTable ORDER BY FormNo"
                                    PDADAPTER_DATA = New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
                                    PDADAPTER_DATA.Fill(PD_DATATABLE_HOJYO)
                                Case 3
                                    ' Each memo entry shows as its number padded to five digits, a
                                    ' colon and its text; for example, number 12 with text note
                                    ' gives 00012:note. Only entries with a non-null file are
                                    ' listed.
                                    PD_SQLWORK = "SELECT Format(Mem_No,'00000') & ':' & Mem_Text As DropText FROM SHFMemo WHERE Mem_File Is Not Null ORDER BY Mem_No"
                                    PDADAPTER_HOJYO = New OleDb.OleDbDataAdapter(PD_SQLWORK, PDCONNECTION_HOJYO)
                                    PDADAPTER_HOJYO.Fill(PD_DATATABLE_HOJYO)
                            End Select
                            ' The array bound is Rows.Count, which gives Rows.Count + 1 slots:
                            ' slot 0 is the blank choice, and the rows fill slot 1 onward. With no
                            ' rows, the list holds only the blank entry.
                            Dim adval(PD_DATATABLE_HOJYO.Rows.Count) As String 'コンボ入力用
                            adval(0) = ""
                            For ii As Integer = 0 To PD_DATATABLE_HOJYO.Rows.Count - 1 Step 1
                                adval(ii + 1) = PD_DATATABLE_HOJYO.Rows(ii).Item("DropText").ToString
                            Next
                            PD_DATATABLE_HOJYO.Dispose()
                            ' Disposes the adapter that matches the mode used above.
                            Select Case intSelectMode
                                Case 1, 3
                                    PDADAPTER_HOJYO.Dispose()
                                Case 2
                                    PDADAPTER_DATA.Dispose()
                            End Select
                            .Items.AddRange(adval)
                            .TabIndex = intTab
                            .TabStop = True
                        End With
                        Me.Controls.Add(cb)
                End Select
                '----- ラベル作成 --------------------------------------------------------
                Dim lb As New Label
                ' The label sits at x 10, three pixels lower than its control, and is brought to
                ' the front so it is drawn above any control it overlaps.
                With lb
                    .Name = "labelField" & CStr(intControl)
                    .Font = PD_FONT_CARD
                    .Size = ctlSize
                    .Location = New Point(10, ctlTop + intTop + 4)
                    .BackColor = Color.Transparent
                    .Text = PD_DATATABLE_MASKBAS.Rows(i).Item("F_Name").ToString
                End With
                Me.Controls.Add(lb)
                lb.BringToFront()
                ''----- ラベル作成 --------------------------------------------------------
                With S_CARD_CONTROL(intControl)
                    ' Resets the support settings before parsing, so each entry reflects only its
                    ' current definition row.
                    .sPRINTSET = 0
                    .sFURIKANASET = 0
                    .sYUBINSET = ""
                    .sINPUTSUPPORT = Nothing
                    If wkSetting <> Nothing Then
                        ' The first four characters of the setting decide. 印刷ＰＦ sets the print
                        ' flag, and フリカナN stores N as the furigana target. 郵便番号 builds sYUBINSET
                        ' and forces IME code 2 and mask 4, while ｶｽﾀﾏ writes a system-wide
                        ' setting. Otherwise the two-character prefixes are tried.
                        Select Case wkSetting.PadRight(4).Substring(0, 4)
                            Case "印刷ＰＦ"
                                .sPRINTSET = 1
                            Case "フリカナ"
                                ' The rest must be an integer; フリカナ15 gives 15. An empty or
                                ' non-numeric remainder makes CInt throw into the outer Catch.
                                .sFURIKANASET = CInt(wkSetting.Replace("フリカナ", ""))
                            Case "郵便番号"
                                ' sYUBINSET is a kind digit followed by characters from the
                                ' setting. Length 7 gives 0 plus the three characters after the
                                ' prefix; length 8 gives 1 plus those three, dropping the eighth
                                ' character. Lengths 10, 13 and 16 give 0 plus everything after
                                ' the prefix, and lengths 11, 14 and 17 give 1, the three
                                ' characters after the prefix, and everything from the ninth
                                ' character on. For example, 郵便番号0120345 (length 11) gives
                                ' 1012345. Other lengths leave sYUBINSET empty.
                                If wkSetting.Length = 7 Then
                                    .sYUBINSET = "0" & wkSetting.Substring(4)
                                ElseIf wkSetting.Length = 8 Then
                                    .sYUBINSET = "1" & wkSetting.Substring(4, 3)
                                Else
                                    Select Case wkSetting.Length
                                        Case 10, 13, 16
                                            .sYUBINSET = "0" & wkSetting.Substring(4)
                                        Case 11, 14, 17
                                            .sYUBINSET = "1" & wkSetting.Substring(4, 3) & wkSetting.Substring(8)
                                    End Select
                                End If
                                .sIMEMODE = "2"
                                .sINPUTMASK = 4
                            Case "ｶｽﾀﾏ"
                                ' Stores the field number as three digits followed by the rest of
                                ' the setting; for example, field 5 with ｶｽﾀﾏ9 stores 0059. A
                                ' later ｶｽﾀﾏ row replaces an earlier one.
                                PD_SYSTEM_SETTING.sYbCdCk = CInt(PD_DATATABLE_MASKBAS.Rows(i).Item("F_No").ToString).ToString("000") & wkSetting.Replace("ｶｽﾀﾏ", "")
                            Case Else
                                ' Two-character prefixes: 住所 stores 2 plus the rest in sYUBINSET,
                                ' and 選択, 参照, 外参, 荷参 and 外部 store 1 to 5 plus the rest in
                                ' sINPUTSUPPORT. For example, 参照12 becomes 212, whose first digit
                                ' the Enter handlers test.
                                Select Case wkSetting.PadRight(2).Substring(0, 2)
                                    Case "住所"
                                        .sYUBINSET = "2" & wkSetting.Replace("住所", "")
                                    Case "選択"
                                        .sINPUTSUPPORT = "1" & wkSetting.Replace("選択", "")
                                    Case "参照"
                                        .sINPUTSUPPORT = "2" & wkSetting.Replace("参照", "")
                                    Case "外参"
                                        .sINPUTSUPPORT = "3" & wkSetting.Replace("外参", "")
                                    Case "荷参"
                                        .sINPUTSUPPORT = "4" & wkSetting.Replace("荷参", "")
                                    Case "外部"
                                        .sINPUTSUPPORT = "5" & wkSetting.Replace("外部", "")
                                End Select
                        End Select
                        If -1 < wkSetting.IndexOf("カーソル") Then
                        End If
                    End If
                End With
                '----- システム定義結果 --------------------------------------------------
                ctlTop = ctlTop + intTop + 1
            Next
            '----- コントロール作成 --------------------------------------------------

            intControl = intControl + 1
            ' The Y that the next row would have used; the grid is placed there.
            S_TOP = ctlTop + intTop + 1

            '-------------------------------------------
            Dim tbl_data As Integer = 0
            Dim data_key As String = ""
            ' Values come from the row of the working copy at PD_SYORI.sCurrentRow.
            Dim data_row As Integer = PD_SYORI.sCurrentRow
            For Each c As Control In Me.Controls
                ' Matches the exact runtime type name, so only CS_MaxByteTextBox and ComboBox
                ' controls are filled and labels are skipped.
                Select Case c.GetType.Name
                    Case "CS_MaxByteTextBox"
                        With CType(c, CS_MaxByteTextBox)
                            tbl_data = S_CARD_CONTROL(CInt(.Tag)).sDATANO
                            ' Field 0 maps to column D_No, field 501 to W_No, and any other n to F
                            ' plus three digits; for example, 12 gives F012.
                            Select Case tbl_data
                                Case 0
                                    data_key = "D_No"
                                Case 501
                                    data_key = "W_No"
                                Case Else
                                    data_key = "F" & Format(tbl_data, "000")
                            End Select
                            If .Name.PadRight(5).Substring(0, 5) = "check" Then
                                ' A stored value whose text is exactly True shows the mark;
                                ' anything else, including DBNull, shows empty.
                                If PD_DATATABLE_ALLINPUT.Rows(data_row).Item(data_key).ToString = "True" Then
                                    .Text = ChrW(10004)
                                Else
                                    .Text = ""
                                End If
                            Else
                                If tbl_data = 501 Then
                                    ' Field 501 is filled only when PF_DATATABLE_FIELDCHECK
                                    ' accepts W_No for PD_DATATABLE_WORK.
                                    If PF_DATATABLE_FIELDCHECK(data_key, PD_DATATABLE_WORK) Then
                                        .Text = PD_DATATABLE_ALLINPUT.Rows(data_row).Item(data_key).ToString
                                    End If
                                Else
                                    ' Without a display format, the stored text is copied as it
                                    ' is. With one, numbers and dates are reformatted; for
                                    ' example, 1234 with format #,##0 shows 1,234. Values that do
                                    ' not parse leave the box empty, and formatting errors are
                                    ' discarded.
                                    If .Format = "" Then
                                        .Text = PD_DATATABLE_ALLINPUT.Rows(data_row).Item(data_key).ToString
                                    Else
                                        Try
                                            Select Case .DataType
                                                Case "数値"
                                                    If IsNumeric(PD_DATATABLE_ALLINPUT.Rows(data_row).Item(data_key).ToString) Then
                                                        .Text = (CDbl(PD_DATATABLE_ALLINPUT.Rows(data_row).Item(data_key).ToString)).ToString(.Format)
                                                    End If
                                                Case "日付", "日時"
                                                    If IsDate(PD_DATATABLE_ALLINPUT.Rows(data_row).Item(data_key).ToString) Then
                                                        .Text = (CDate(PD_DATATABLE_ALLINPUT.Rows(data_row).Item(data_key).ToString)).ToString(.Format)
                                                    End If
                                                Case Else
                                                    .Text = PD_DATATABLE_ALLINPUT.Rows(data_row).Item(data_key).ToString
                                            End Select
                                        Catch ex As Exception

                                        End Try
                                    End If
                                End If
                            End If
                        End With
                    Case "ComboBox"
                        With CType(c, ComboBox)
                            tbl_data = S_CARD_CONTROL(CInt(.Tag)).sDATANO
                            Select Case tbl_data
                                Case 0
                                    data_key = "D_No"
                                Case 501
                                    data_key = "W_No"
                                Case Else
                                    data_key = "F" & Format(tbl_data, "000")
                            End Select
                            ' Combos take the stored text even when it is not among the list
                            ' items, which DropDown style allows.
                            .Text = PD_DATATABLE_ALLINPUT.Rows(data_row).Item(data_key).ToString
                        End With
                End Select
            Next
            '-------------------------------------------

        Catch ex As Exception
            ' Any failure while building or loading shows its message and stops the remaining
            ' rows, but PS_CARDDEFAULT and the handler wiring below still run.
            MsgBox(Err.Description)
        End Try
        PS_CARDDEFAULT(Me, True)

        ' Handlers are attached only after the values are in place. Check fields get Enter and
        ' Click. Other text boxes get Enter twice (ctlBox_Enter first, then textBox_Enter),
        ' KeyPress, TextChanged, and Leave routed to textBox_Validated. Combos get only
        ' ctlBox_Enter, so no key filter or recalculation runs for them.
        For Each c As Control In Me.Controls
            If TypeOf c Is TextBox Then
                With CType(c, TextBox)
                    If Strings.Left(.Name, 5) = "check" Then
                        AddHandler .Enter, AddressOf ctlBox_Enter
                        AddHandler .Click, AddressOf ctlCheckBox_Click
                    Else
                        AddHandler .Enter, AddressOf ctlBox_Enter
                        AddHandler .KeyPress, AddressOf textBox_KeyPress
                        AddHandler .Leave, AddressOf textBox_Validated
                        AddHandler .TextChanged, AddressOf textBox_TextChanged
                        AddHandler .Enter, AddressOf textBox_Enter
                    End If
                End With
            ElseIf TypeOf c Is ComboBox Then
                With CType(c, ComboBox)
                    AddHandler .Enter, AddressOf ctlBox_Enter
                End With
            End If
        Next
    End Sub
    ''' <summary>
    ''' Builds the detail-line grid at y intTop. It adds four hidden key columns (W_No is left out
    ''' when sMenuRet is MS0401), then one column per PD_DATATABLE_MASKDBL row, whose kind comes
    ''' from F_Setting and F_Type, and records each field in S_CARD_CONTROL. It then wires the grid
    ''' events, binds S_TBLLINE filled from DADataLines, and sizes the grid to its columns and rows.
    ''' Any error is shown in a message box with its description.
    ''' </summary>
    Private Sub S_LOAD_MULTIDEFAULT(ByVal intTop As Integer)
        '----- グリット作成 ------------------------------------------------------
        Dim dtt As New DataTable
        Dim wkSetting As String
        Dim intSelectMode As Integer
        Dim intHeight As Integer = 0
        Dim intWidth As Integer = 0
        Dim ms As New ToolStripMenuItem
        Dim tc As New CS_DATAGRIDVIEW
        Dim cTextColumn1 As DataGridViewTextBoxColumn        'テキストボックス
        Dim cComboBoxColumn1 As DataGridViewComboBoxColumn   'コンボボックス
        Dim chkColumn1 As DataGridViewCheckBoxColumn         'チェックボックス
        Dim intControl As Integer = 0

        '----- コントロール定義 ----------------------------------------------------
        Dim intGridH As Integer                                 'データグリッドの行、縦幅
        Dim intGridHeader As Integer = 0                        'データグリッドのヘッダー縦幅
        Dim intGridW As Integer                                 'データグリッドの行の横幅
        ' Average character width used for column widths, measured the same way as in
        ' S_LOAD_CARDDEFAULT.
        With PF_FORMCONTROLSIZE(Me.Font, CN_CONTROLSIZE_CHECKSTRING, 0, Nothing)
            intGridH = .Height                                  '高さ 目的こっち
            intGridW = CInt(.Width / CN_CONTROLSIZE_CHECKSTRING.Length)             '幅
        End With
        '----- コントロール定義 ----------------------------------------------------

        '----- Grid設定 ----------------------------------------------------------
        With tc
            .Font = PD_FONT_CARD
            .EditMode = DataGridViewEditMode.EditOnEnter
            .Name = S_DGV
            .Location = New Point(0, intTop)
            ' The grid is added to the form before it is configured; BringToFront keeps it above
            ' any card controls it overlaps.
            Me.Controls.Add(tc)
            tc.BringToFront()
        End With
        Try
            With tc
                .Enabled = True
                .ScrollBars = ScrollBars.Both
                .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
                ' Provisional header height of 1.2 font heights; it is replaced by the first row's
                ' height once data is bound.
                .ColumnHeadersHeight = CInt(.Font.Height * 1.2)
                intHeight = .ColumnHeadersHeight
                .AllowUserToAddRows = False
                .AllowUserToDeleteRows = False
                .AlternatingRowsDefaultCellStyle.BackColor = Color.WhiteSmoke
                ' With AutoGenerateColumns off, only the columns added below appear, whatever
                ' other columns the bound table holds.
                .AutoGenerateColumns = False
                'データグリッドの行の高さ自動調整
                .AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCellsExceptHeaders
                ' The row template height is the measured text height; AllCellsExceptHeaders then
                ' lets rows grow to fit their content.
                .RowTemplate.Height = intGridH
                .EditMode = DataGridViewEditMode.EditOnEnter

                '----- 明細行PD_DADATALINE_DEFAULTよりグリッド項目作成　-------------------------
                cTextColumn1 = New DataGridViewTextBoxColumn         'テキストボックス
                ' Hidden key columns bind to the table's AutoNo, W_No, D_No and L_No by
                ' DataPropertyName, so those values stay with the rows without being shown.
                .Columns.Add(cTextColumn1)
                With .Columns(.Columns.Count - 1)
                    .Name = "AutoNo"
                    .DataPropertyName = "AutoNo"
                    .Visible = False
                End With
                ' W_No is left out when PD_SYORI.sMenuRet is MS0401.
                If PD_SYORI.sMenuRet <> "MS0401" Then
                    cTextColumn1 = New DataGridViewTextBoxColumn         'テキストボックス
                    .Columns.Add(cTextColumn1)
                    With .Columns(.Columns.Count - 1)
                        .Name = "W_No"
                        .DataPropertyName = "W_No"
                        .Visible = False
                    End With
                End If
                cTextColumn1 = New DataGridViewTextBoxColumn         'テキストボックス
                .Columns.Add(cTextColumn1)
                With .Columns(.Columns.Count - 1)
                    .Name = "D_No"
                    .DataPropertyName = "D_No"
                    .Visible = False
                End With
                cTextColumn1 = New DataGridViewTextBoxColumn         'テキストボックス
                .Columns.Add(cTextColumn1)
                With .Columns(.Columns.Count - 1)
                    .Name = "L_No"
                    .DataPropertyName = "L_No"
                    .Visible = False
                End With
                '複数行カード定義設定
                dtt = PD_DATATABLE_MASKDBL

                ' Each definition row gives one visible column; its entry is marked as used and
                ' gets its data number and length from the row. PD_CONTROLCOUNT is raised once per
                ' column at the end of the loop body.
                For i As Integer = 0 To dtt.Rows.Count - 1 Step 1
                    intControl = CInt(dtt.Rows(i).Item("F_No").ToString)
                    With S_CARD_CONTROL(intControl)
                        .sUSE = True
                        .sDATANO = CInt(dtt.Rows(i).Item("F_No").ToString)
                        .sMAXDIGIT = CInt(dtt.Rows(i).Item("F_Leng").ToString)
                    End With
                    wkSetting = dtt.Rows(i).Item("F_Setting").ToString
                    ' Kind rules: an empty setting gives mode 5 for メモ画像, 4 for チェック, and 1
                    ' otherwise, in which case sTYPE is left unchanged. A non-empty setting gives
                    ' 2 for 選択, 6 to 9 for 参照, 外参, 荷参 and 外部, 3 when it contains 印刷ＰＦ, and 1
                    ' otherwise. sTYPE gets the matching code from 121 to 129.
                    intSelectMode = 1
                    If vbNullString = wkSetting Then
                        Select Case dtt.Rows(i).Item("F_Type").ToString
                            Case "メモ画像", "ﾒﾓ画像"
                                S_CARD_CONTROL(intControl).sTYPE = 125
                                intSelectMode = 5
                            Case "チェック"
                                S_CARD_CONTROL(intControl).sTYPE = 124
                                intSelectMode = 4
                        End Select
                    Else
                        Select Case wkSetting.PadRight(2).Substring(0, 2)
                            Case "選択"
                                S_CARD_CONTROL(intControl).sTYPE = 122
                                intSelectMode = 2
                            Case "参照"
                                S_CARD_CONTROL(intControl).sTYPE = 126
                                intSelectMode = 6
                            Case "外参"
                                S_CARD_CONTROL(intControl).sTYPE = 127
                                intSelectMode = 7
                            Case "荷参"
                                S_CARD_CONTROL(intControl).sTYPE = 128
                                intSelectMode = 8
                            Case "外部"
                                S_CARD_CONTROL(intControl).sTYPE = 129
                                intSelectMode = 9
                            Case Else
                                If -1 < wkSetting.IndexOf("印刷ＰＦ") Then
                                    S_CARD_CONTROL(intControl).sTYPE = 123
                                    intSelectMode = 3
                                Else
                                    S_CARD_CONTROL(intControl).sTYPE = 121
                                    intSelectMode = 1
                                End If
                        End Select
                    End If

                    ' Modes 2, 3 and 5 become combo columns filled like the card combos, and mode
                    ' 4 becomes a check box column. All others, including the reference kinds 6 to
                    ' 9, become text columns; references are opened from GridView_CellEnter.
                    Select Case intSelectMode
                        Case 2, 3, 5
                            cComboBoxColumn1 = New DataGridViewComboBoxColumn    'コンボボックス
                            PD_SQLWORK = Nothing
                            PD_DATATABLE_HOJYO = New DataTable
                            Select Case intSelectMode
                                Case 2
                                    PD_SQLWORK = Mid(wkSetting, InStr(wkSetting, "選択"))
                                    PD_SQLWORK = "Select DropText From SHFDropList Where ListNo=" & CInt(Mid(PD_SQLWORK, 3)) & " ORDER BY DropNo"
                                    PDADAPTER_HOJYO = New OleDb.OleDbDataAdapter(PD_SQLWORK, PDCONNECTION_HOJYO)
                                    PDADAPTER_HOJYO.Fill(PD_DATATABLE_HOJYO)
                                Case 3
                                    PD_SQLWORK = "SELECT FormName as DropText FROM PPTable ORDER BY FormNo"
                                    PDADAPTER_DATA = New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
                                    PDADAPTER_DATA.Fill(PD_DATATABLE_HOJYO)
                                Case 5
                                    PD_SQLWORK = "SELECT Format(Mem_No,'00000') & ':' & Mem_Text As DropText FROM SHFMemo WHERE Mem_File Is Not Null ORDER BY Mem_No"
                                    PDADAPTER_HOJYO = New OleDb.OleDbDataAdapter(PD_SQLWORK, PDCONNECTION_HOJYO)
                                    PDADAPTER_HOJYO.Fill(PD_DATATABLE_HOJYO)
                            End Select
                            Dim adval(PD_DATATABLE_HOJYO.Rows.Count) As String 'コンボ入力用
                            adval(0) = ""
                            For ii As Integer = 0 To PD_DATATABLE_HOJYO.Rows.Count - 1 Step 1
                                adval(ii + 1) = PD_DATATABLE_HOJYO.Rows(ii).Item("DropText").ToString
                            Next
                            PD_DATATABLE_HOJYO.Dispose()
                            Select Case intSelectMode
                                Case 2, 5
                                    PDADAPTER_HOJYO.Dispose()
                                Case 3
                                    PDADAPTER_DATA.Dispose()
                            End Select
                            With cComboBoxColumn1
                                .Items.AddRange(adval)
                                .FlatStyle = FlatStyle.Flat
                                ' DisplayStyle Nothing hides the drop-down button until the cell
                                ' is edited.
                                .DisplayStyle = DataGridViewComboBoxDisplayStyle.Nothing
                            End With
                            .Columns.Add(cComboBoxColumn1)
                        Case 4
                            chkColumn1 = New DataGridViewCheckBoxColumn          'チェックボックス
                            With chkColumn1
                                .FlatStyle = FlatStyle.Flat
                            End With
                            .Columns.Add(chkColumn1)
                        Case Else
                            cTextColumn1 = New DataGridViewTextBoxColumn         'テキストボックス
                            .Columns.Add(cTextColumn1)
                    End Select
                    With .Columns(.Columns.Count - 1)
                        ' Name and DataPropertyName are F plus the three-digit field number, which
                        ' binds the column to the matching DADataLines column; for example, field
                        ' 12 binds to F012.
                        .Name = "F" & CInt(dtt.Rows(i).Item("F_No").ToString).ToString("000")

                        '項目定義から
                        .HeaderText = dtt.Rows(i).Item("F_Name").ToString

                        .DataPropertyName = .Name

                        ' The width is two characters beyond the field length; intWidth sums the
                        ' visible columns for sizing the grid later.
                        .Width = intGridW * (S_CARD_CONTROL(intControl).sMAXDIGIT + 2)

                        intWidth += .Width
                        ' In the grid, sDATATYPE is 1 for 数値, 2 for 日付, 3 for チェック and 0
                        ' otherwise, so 日時 columns are left-aligned text here. 日付 columns default
                        ' to yyyy/MM/dd.
                        Select Case dtt.Rows(i).Item("F_Type").ToString
                            Case "数値"
                                S_CARD_CONTROL(intControl).sDATATYPE = 1
                                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                            Case "日付"
                                S_CARD_CONTROL(intControl).sDATATYPE = 2
                                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                                .DefaultCellStyle.Format = "yyyy/MM/dd"
                            Case "チェック"
                                S_CARD_CONTROL(intControl).sDATATYPE = 3
                                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                            Case Else
                                S_CARD_CONTROL(intControl).sDATATYPE = 0
                                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                        End Select
                        '複数行カードは項目定義でマスクを保持
                        If dtt.Rows(i).Item("F_InputMask").ToString <> "" Then
                            ' A non-empty F_InputMask replaces any default cell format.
                            .DefaultCellStyle.Format = dtt.Rows(i).Item("F_InputMask").ToString
                        End If
                        .ReadOnly = False
                        .SortMode = DataGridViewColumnSortMode.NotSortable
                        Select Case intSelectMode
                            Case 6, 7, 8
                        End Select

                        ' The Tag carries the field number that GridView_CellEnter and
                        ' GridView_CellValidated read.
                        .Tag = intControl
                        '-------------------------------------------
                        S_CARD_CONTROL(intControl).sTEXT = .HeaderText
                        S_CARD_CONTROL(intControl).sCONTROLNAME = .Name
                        S_CARD_CONTROL(intControl).sCTLWIDTH = .Width
                    End With
                    ' The inner With has ended, so .Font, .ForeColor and .BackColor here refer to
                    ' the grid.
                    S_CARD_CONTROL(intControl).sFONT = .Font
                    S_CARD_CONTROL(intControl).sGRIDFONT = .Font
                    S_CARD_CONTROL(intControl).sREFERENCEFONT = .Font
                    S_CARD_CONTROL(intControl).sFORECOLOR = .ForeColor
                    S_CARD_CONTROL(intControl).sBACKCOLOR = .BackColor
                    ' sIMEMODE is read by GridView_CellEnter; a postal setting below overrides it
                    ' with 2.
                    S_CARD_CONTROL(intControl).sIMEMODE = dtt.Rows(i).Item("F_Ime").ToString
                    With S_CARD_CONTROL(intControl)
                        .sPRINTSET = 0
                        .sFURIKANASET = 0
                        .sYUBINSET = ""
                        .sINPUTSUPPORT = Nothing

                        ' Settings are parsed by the same rules as the card fields and write the
                        ' same entry fields.
                        If wkSetting <> Nothing Then
                            Select Case wkSetting.PadRight(4).Substring(0, 4)
                                Case "印刷ＰＦ"
                                    .sPRINTSET = 1
                                Case "フリカナ"
                                    .sFURIKANASET = CInt(wkSetting.Replace("フリカナ", ""))
                                Case "郵便番号"
                                    If wkSetting.Length = 7 Then
                                        .sYUBINSET = "0" & wkSetting.Substring(4)
                                    ElseIf wkSetting.Length = 8 Then
                                        .sYUBINSET = "1" & wkSetting.Substring(4, 3)
                                    Else
                                        Select Case wkSetting.Length
                                            Case 10, 13, 16
                                                .sYUBINSET = "0" & wkSetting.Substring(4)
                                            Case 11, 14, 17
                                                .sYUBINSET = "1" & wkSetting.Substring(4, 3) & wkSetting.Substring(8)
                                        End Select
                                    End If
                                    .sIMEMODE = "2"
                                    .sINPUTMASK = 4
                                Case "ｶｽﾀﾏ"
                                    PD_SYSTEM_SETTING.sYbCdCk = CInt(dtt.Rows(i).Item("F_No")).ToString("000") & wkSetting.Replace("ｶｽﾀﾏ", "")
                                Case Else
                                    Select Case wkSetting.PadRight(2).Substring(0, 2)
                                        Case "住所"
                                            .sYUBINSET = "2" & wkSetting.Replace("住所", "")
                                        Case "選択"
                                            .sINPUTSUPPORT = "1" & wkSetting.Replace("選択", "")
                                        Case "参照"
                                            .sINPUTSUPPORT = "2" & wkSetting.Replace("参照", "")
                                        Case "外参"
                                            .sINPUTSUPPORT = "3" & wkSetting.Replace("外参", "")
                                        Case "荷参"
                                            .sINPUTSUPPORT = "4" & wkSetting.Replace("荷参", "")
                                        Case "外部"
                                            .sINPUTSUPPORT = "5" & wkSetting.Replace("外部", "")
                                    End Select
                            End Select
                            If -1 < wkSetting.IndexOf("カーソル") Then
                            End If
                        End If
                    End With
                    '-------------------------------------------
                    PD_CONTROLCOUNT += 1
                Next

                'データグリッドの行番号表示イベント
                AddHandler .CellPainting, AddressOf Me.GridView_CellPainting

                '行移動（フォーカス移動）イベント
                AddHandler .CellEnter, AddressOf GridView_CellEnter

                'コンボボックスの入力イベントハンドラ設定
                AddHandler .EditingControlShowing, AddressOf GridView_EditingControlShowing

                'セル検証イベント（コンボボックス登録用）
                AddHandler .CellValidating, AddressOf GridView_CellValidating

                'セル終了イベント
                AddHandler .CellValidated, AddressOf GridView_CellValidated

                'データグリッドerror（getvalue用）
                AddHandler .DataError, AddressOf GridView_DataError

                '----- データグリッドにアダプタ割り当て開始 -------------------------------------
                Dim SQL As String = "Select * From DADataLines Order by L_No"
                ' Loads DADataLines, which the Shown handler rebuilds just before this call,
                ' ordered by line number on the work connection, and binds the table to the grid.
                ' Bound columns match by DataPropertyName.
                S_ADPLINE = New OleDb.OleDbDataAdapter(SQL, PD_connection_WORK)
                S_ADPLINE.Fill(S_TBLLINE)
                .DataSource = S_TBLLINE
                For i As Integer = 0 To .ColumnCount - 1 Step 1
                    Select Case .Columns(i).DataPropertyName
                        ' Hides the key columns again after binding; StrConv produces W_NO, which
                        ' covers an upper-case property name.
                        Case "AutoNo", "D_No", "L_No", "W_No", StrConv("W_No", VbStrConv.Uppercase, 0)
                            .Columns(i).Visible = False
                    End Select
                Next i
                ' Rows(0) requires at least one line; with sLinesCount 0 it throws, and the outer
                ' Catch reports the error.
                .ColumnHeadersHeight = .Rows(0).Height
                ' The width is the visible column widths plus the row header width and one pixel
                ' per column, plus a vertical scroll bar. The height is the row count times the
                ' first row height plus the header, plus a horizontal scroll bar. For example,
                ' columns of 96 and 64 pixels, a row header of 41 and six columns in all give 96 +
                ' 64 + 41 + 6 = 207 wide. Five 20-pixel rows and a 20-pixel header give 120 high.
                intWidth = intWidth + .RowHeadersWidth + .ColumnCount
                intHeight = .RowCount * .Rows(0).Height + .ColumnHeadersHeight
                .Size = New Size(intWidth + SystemInformation.VerticalScrollBarWidth, intHeight + SystemInformation.HorizontalScrollBarHeight)
                .Refresh()
                '----- データグリッドにアダプタ割り当て終了 -------------------------------------
            End With
        Catch ex As Exception
            MsgBox("複数行グリッド作成エラー" & Err.Description)
        End Try


    End Sub
    ''' <summary>
    ''' Builds the form content once it is visible, starting with the card controls. Only when
    ''' sLinesCheck is set does it go on to recreate DADataLines with sLinesCount blank lines, build
    ''' the grid below the card at S_TOP, and focus the first TextBox in control order. When the
    ''' grid is disabled, the method returns right after the card without setting focus.
    ''' </summary>
    Private Sub dRSelectAllInput_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown

        S_LOAD_CARDDEFAULT()

        '複数行グリッド作成
        If PD_SYSTEM_SETTING.sLinesCheck = False Then
            Exit Sub
        End If

        Dim strsql As String = ""
        ' Drops any existing DADataLines so that SELECT INTO can create it again.
        If PF_TABLEEXISTS("DADataLines", 1, Nothing, False) Then
            strsql = "Drop Table DADataLines"
            PF_EXECUTENONQUERY(strsql, 1, False)
        End If
        ' Creates DADataLines with the columns of DWDataLines, copying only rows whose AutoNo is
        ' null, and then makes AutoNo its primary key.
        strsql = "SELECT * INTO DADataLines FROM DWDataLines WHERE AutoNo Is Null"
        PF_EXECUTENONQUERY(strsql, 1, False)
        strsql = "alter table DADataLines add constraint AutoNo PRIMARY key (AutoNo)"
        PF_EXECUTENONQUERY(strsql, 1, False)
        ' Inserts one line per configured line count, with W_No and D_No set to 0 and L_No
        ' counting from 1; for example, sLinesCount 3 gives L_No 1, 2 and 3. The grid shows the
        ' lines ordered by L_No.
        For ii As Integer = 1 To PD_SYSTEM_SETTING.sLinesCount Step 1
            strsql = "INSERT INTO DADataLines ( W_No, D_No, L_No ) values(0, 0, " & ii & ");"
            PF_EXECUTENONQUERY(strsql, 1, False)
        Next

        ' S_TOP is set only by S_LOAD_CARDDEFAULT, so the card must be built before this call.
        S_LOAD_MULTIDEFAULT(S_TOP)

        ' Check fields are TextBoxes too, so the first TextBox in Controls order may be a check
        ' field. Focusing a text field raises its Enter handlers, so a first field with reference
        ' support opens its dialog at once.
        For Each c As Control In Me.Controls
            If TypeOf c Is TextBox Then
                c.Focus()
                Exit Sub
            End If
        Next

    End Sub

End Class
