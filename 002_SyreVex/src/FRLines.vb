Imports System.Data.OleDb
Imports System.Drawing


''' <summary>
''' Shows the detail lines held in PD_DATATABLE_LINES in a grid that is built at run time from the
''' field definitions in PD_DATATABLE_MASKDBL, and runs menu commands against those lines and
''' against the owning card or list form. Load takes a snapshot of the main window's function menu,
''' disables it and builds the grid. Shown builds this form's own strip and only then attaches the
''' grid's cell handlers. FormClosing writes the lines back, restores the main menu and re-enables
''' the owner. Most state is shared through global PD_ tables and PD_CARD_CONTROL entries.
''' </summary>
Public Class FRLines
    ''' <summary>
    ''' Paints each row header with its 1-based row number. A ColumnIndex below zero selects the
    ''' row-header column, and a RowIndex of zero or more skips the top-left corner, so only real
    ''' rows are numbered: index 0 shows "1" and index 9 shows "10". The default parts are painted
    ''' first to keep the background and borders. The number is drawn right-aligned in the cell
    ''' shrunk by 2 pixels on each side, and Handled stops the grid from painting over it.
    ''' </summary>
    Private Sub GridView_CellPainting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs)
        If e.ColumnIndex < 0 And e.RowIndex >= 0 Then
            '  行番号の描画
            e.Paint(e.ClipBounds, DataGridViewPaintParts.All)
            Dim rect As Rectangle = e.CellBounds
            rect.Inflate(-2, -2)
            TextRenderer.DrawText(e.Graphics, (e.RowIndex + 1).ToString(), e.CellStyle.Font, rect, e.CellStyle.ForeColor, TextFormatFlags.Right Or
                                                                                         TextFormatFlags.VerticalCenter)
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Runs each time a grid cell becomes current. It switches the IME to the column's configured
    ''' mode and reruns the owner form's calculation when the field takes part in one. For columns
    ''' whose input-support code starts with 2 to 5, it loads a lookup table and opens a DrReference
    ''' window beside the cell. While that window is open this form is disabled and
    ''' PD_SYORI.sReferenceOpen stays True; every failure path resets the flag so the next cell
    ''' entry can try again.
    ''' </summary>
    Private Sub GridView_CellEnter(sender As Object, e As DataGridViewCellEventArgs)
        If TypeOf sender Is DataGridView = False Then
            Exit Sub
        End If
        Dim dgv As DataGridView = CType(sender, DataGridView)

        ' The column Tag holds the PD_CARD_CONTROL index stored when the grid was built, such as
        ' 12 for column "F012". TryParse writes 0 into the shared SCtlIdx when the Tag text is not
        ' a number.
        Integer.TryParse(dgv.Columns(dgv.CurrentCell.ColumnIndex).Tag.ToString, SCtlIdx)
        ' sIMEMODE comes from the field's F_Ime value, or is forced to "2" for postcode fields.
        ' Both the numeric code and the Japanese label are accepted; anything else, including an
        ' empty value, turns the IME off.
        Select Case PD_CARD_CONTROL(SCtlIdx).sIMEMODE
            Case "2", "ひらがな"
                dgv.ImeMode = Windows.Forms.ImeMode.Hiragana
            Case "3", "全角カタカナ", "全角ｶﾀｶﾅ"
                dgv.ImeMode = Windows.Forms.ImeMode.Katakana
            Case "4", "半角カタカナ", "半角ｶﾀｶﾅ"
                dgv.ImeMode = Windows.Forms.ImeMode.KatakanaHalf
            Case "5", "全角英数"
                dgv.ImeMode = Windows.Forms.ImeMode.AlphaFull
            Case "6", "半角英数"
                dgv.ImeMode = Windows.Forms.ImeMode.Alpha
            Case Else
                dgv.ImeMode = Windows.Forms.ImeMode.Off
        End Select
        PS_CHANGEIMEMODE(dgv.Handle, dgv.ImeMode, True)

        ' The column Tag leads to the control index and then to sDATANO. PF_CALCUCHECK with True
        ' decides whether this field triggers PF_FORM_CALCUl for the row being entered; the same
        ' check runs with False after a cell is validated.
        Dim SDataNo As Integer = CInt(dgv.Columns(e.ColumnIndex).Tag)
        SDataNo = PD_CARD_CONTROL(SDataNo).sDATANO
        If PF_CALCUCHECK(SDataNo, True) Then
            PF_FORM_CALCUl(CustomOwnerForm, e.RowIndex, False, CType(sender, DataGridView))
        End If


        ' Fields without an input-support code end here, and so does any entry while a reference
        ' window is already open, so at most one reference window is started from this form.
        If PD_CARD_CONTROL(SCtlIdx).sINPUTSUPPORT Is Nothing Then
            Exit Sub
        End If
        If PD_SYORI.sReferenceOpen Then
            Exit Sub
        End If

        Dim SStaffFrom As String = PD_CARD_CONTROL(SDataNo).sINPUTSUPPORT

        ' The code's first character is its kind. "1" marks a 選択 list, which is shown as a combo
        ' column and needs no window, so only kinds 2 to 5 continue.
        Select Case PD_CARD_CONTROL(SCtlIdx).sINPUTSUPPORT.Substring(0, 1)
            Case "2", "3", "4", "5"
            Case Else
                Exit Sub
        End Select

        Dim IListNo As Integer
        Dim WRet As Integer
        Dim RetMsg As PD_XML_MSGBOX_TYPE
        Dim SSQLWORK As String = ""

        Try
            '処理
            RetMsg = New PD_XML_MSGBOX_TYPE
            ' The code is laid out as kind (1 character), list number (3 characters) and column
            ' count (3 characters). PadRight(7) keeps short codes from throwing: "2012" pads to
            ' "2012   ", whose last three characters are blank, giving 200 columns, while
            ' "2012010" gives 10. Non-numeric digits throw and land in the Catch below.
            If "   " = SStaffFrom.PadRight(7).Substring(4, 3) Then
                IListNo = 200
            Else
                IListNo = CInt(SStaffFrom.PadRight(7).Substring(4, 3))
            End If

            Select Case SStaffFrom.PadRight(1).Substring(0, 1)
                Case "2"
                    ' Kind 2 reads the SHFDataList list on the auxiliary connection. With IListNo
                    ' 3 the loop builds ", DSF_001, DSF_002, DSF_003", and Substring(1) drops the
                    ' first comma. Rows whose DSF_001 equals the fixed marker text are left out,
                    ' rows with a null DSF_001 are kept, and the result is ordered by DSF_001.
                    For WRet = 1 To IListNo
                        SSQLWORK += ", DSF_" & WRet.ToString("000")
                    Next
                    SSQLWORK = "SELECT " & SSQLWORK.Substring(1) & " FROM SHFDataList WHERE ListNo=" & CInt(SStaffFrom.Substring(1, 3)).ToString & " And (DSF_001 Is Null Or Not DSF_001 = '-Torbenor-DummyData-Torbenor-DummyData-') ORDER BY DSF_001"
                    PDADAPTER_HOJYO = New OleDbDataAdapter(SSQLWORK, PDCONNECTION_HOJYO)

                    PD_DATATABLE_HOJYO = New DataTable
                    PDADAPTER_HOJYO.Fill(PD_DATATABLE_HOJYO)
                Case "3", "5"
                    ' Kinds 3 and 5 look up the outside definition, and CInt strips leading zeros,
                    ' so list "012" matches OutSideNo "12". A missing row, a FileCheck of "False"
                    ' or a missing .mdb file named after OutsideName in the data folder each show
                    ' an error, clear sReferenceOpen and stop before any query runs.
                    Dim DRSet() As DataRow = PD_DATATABLE_OUTSIDE.Select("OutSideNo='" & CInt(SStaffFrom.Substring(1, 3)).ToString & "'")
                    If DRSet.Length = 0 Then
                        Visible = True
                        PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "MsgBox" + PF_XMLSTRING_INDEX("ErrOutsideName"), , , , , , , )
                        PD_SYORI.sReferenceOpen = False
                        Exit Sub
                    End If
                    Dim SOutsideName As String = DRSet(0).Item("OutsideName").ToString
                    If DRSet(0).Item("FileCheck").ToString = "False" Then
                        Visible = True
                        PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "MsgBox" + PF_XMLSTRING_INDEX("ErrOutsideName"), , , , , , , )
                        PD_SYORI.sReferenceOpen = False
                        Exit Sub
                    End If
                    If Not PF_FILEEXISTS(PD_SYSTEM_SETTING.sDataFolder & SOutsideName & ".mdb") Then
                        Visible = True
                        PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "MsgBox" + PF_XMLSTRING_INDEX("ErrOutsideFileLost"), , , , , , , )
                        PD_SYORI.sReferenceOpen = False
                        Exit Sub
                    End If
                    ' The definition's getsql text runs unchanged on the main data connection, so
                    ' its columns become the reference table's columns.
                    SSQLWORK = DRSet(0).Item("getsql").ToString
                    PDADAPTER_DATA = New OleDbDataAdapter(SSQLWORK, PD_connection_DATA)
                    PD_DATATABLE_HOJYO = New DataTable
                    PDADAPTER_DATA.Fill(PD_DATATABLE_HOJYO)
                Case "4"
                    ' Kind 4 reads DMData. For lists "001" and "003", D_No comes first, followed
                    ' by IListNo-1 field columns, so a count of 3 gives "D_No, F001, F002". For
                    ' any other list, all IListNo field columns come first and D_No last, giving "
                    ' F001, F002, F003,D_No".
                    Select Case Mid(SStaffFrom, 2, 3)
                        Case "001", "003"
                            SSQLWORK = "D_No"
                            For WRet = 1 To IListNo - 1
                                SSQLWORK += ", F" & WRet.ToString("000")
                            Next
                        Case Else
                            For WRet = 1 To IListNo
                                SSQLWORK += ", F" & WRet.ToString("000")
                            Next
                            SSQLWORK = SSQLWORK.Substring(1) & ",D_No"
                    End Select
                    Dim SSortClm As String
                    ' The sort key is the first two listed columns, or the only column when there
                    ' is no comma. Tracing "D_No, F001, F002": the first comma is at 4, the
                    ' remainder " F001, F002" has its comma at 5, so Substring(0, 10) gives "D_No,
                    ' F001". A single column "D_No" has no comma, so the whole string is used.
                    If 0 > SSQLWORK.IndexOf(",") Then
                        SSortClm = SSQLWORK.Substring(0)
                    Else
                        If -1 < SSQLWORK.Substring(SSQLWORK.IndexOf(",") + 1).IndexOf(",") Then
                            SSortClm = SSQLWORK.Substring(0, SSQLWORK.IndexOf(",") + SSQLWORK.Substring(SSQLWORK.IndexOf(",") + 1).IndexOf(",") + 1)
                        Else
                            SSortClm = SSQLWORK.Substring(0, SSQLWORK.IndexOf(","))
                        End If
                    End If
                    SSQLWORK = "Select " & SSQLWORK.Substring(0) & " From DMData Order By " & SSortClm
                    PDADAPTER_DATA = New OleDbDataAdapter(SSQLWORK, PD_connection_DATA)
                    PD_DATATABLE_HOJYO = New DataTable
                    PDADAPTER_DATA.Fill(PD_DATATABLE_HOJYO)
            End Select

            ' An empty lookup shows ErrGetList and opens no window. The Catch shows the same
            ' message for any exception from building or running the query, such as non-numeric
            ' code digits or an unknown column.
            If PD_DATATABLE_HOJYO.Rows.Count = 0 Then
                PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "DrReference", "Form", "MsgBox" + PF_XMLSTRING_INDEX("ErrGetList"), , , , , , , )
                PD_SYORI.sReferenceOpen = False
                Exit Sub
            End If
        Catch ex As Exception
            Visible = True
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "DrReference", "Form", "MsgBox" + PF_XMLSTRING_INDEX("ErrGetList"), , , , , , , )
            PD_SYORI.sReferenceOpen = False
            Exit Sub
        End Try

        Dim ISelRow As Integer = dgv.CurrentCell.RowIndex
        Dim ISelClm As Integer = dgv.CurrentCell.ColumnIndex

        Dim IX1 As Integer
        Dim IY1 As Integer
        Dim IHeight As Integer
        Dim IWidth As Integer
        Dim WFont As Font
        Dim WRect As Rectangle
        ' With sOriginalForm set and sSyskbn not 3, the window uses the position and size stored
        ' on the field's control. Otherwise it is placed at the current cell's lower-right corner.
        ' For example, a form at (100, 50), a grid at (0, 0), a cell at X 40 with width 60 and Y
        ' 30 with height 20, and a 24-pixel header give left 200 and top 124.
        If PD_SYSTEM_SETTING.sOriginalForm = True AndAlso PD_SYSTEM_SETTING.sSyskbn <> 3 Then


            IX1 = PD_CARD_CONTROL(SCtlIdx).sREFERENCELEFT
            IY1 = PD_CARD_CONTROL(SCtlIdx).sREFERENCETOP
            IHeight = PD_CARD_CONTROL(SCtlIdx).sREFERENCEHEIGHT
            IWidth = PD_CARD_CONTROL(SCtlIdx).sREFERENCEWIDTH
            WFont = PD_CARD_CONTROL(SCtlIdx).sREFERENCEFONT

        Else
            Dim WPoint1 As Point = Me.Location
            Dim WPoint2 As Point = dgv.Location

            WRect = dgv.GetCellDisplayRectangle(dgv.CurrentCell.ColumnIndex, dgv.CurrentCell.RowIndex, True)
            IX1 = WPoint1.X + WPoint2.X + WRect.X + WRect.Width
            IY1 = WPoint1.Y + WPoint2.Y + WRect.Y + WRect.Height + dgv.ColumnHeadersHeight
            IHeight = PD_CARD_CONTROL(SCtlIdx).sREFERENCEHEIGHT
            IWidth = PD_CARD_CONTROL(SCtlIdx).sREFERENCEWIDTH
            WFont = PD_CARD_CONTROL(SCtlIdx).sREFERENCEFONT
        End If
        ' Setting the flag before showing the window makes FncMenu_Click, SFunction_Ret and Shown
        ' bring it forward instead of acting, and makes further cell entries return early.
        PD_SYORI.sReferenceOpen = True
        FrmR = New DrReference()
        FrmR.CustomSansyo = PD_CARD_CONTROL(SCtlIdx).sINPUTSUPPORT
        ' The current cell's text becomes the window's starting search text, and the row index
        ' tells it which line it was opened from.
        FrmR.CustomSearch = CType(sender, DataGridView).Rows(ISelRow).Cells(ISelClm).Value.ToString
        FrmR.CustomRowIndex = ISelRow
        FrmR.CustomOwnerForm = Me
        FrmR.CustomCardCheck = False
        '  半角全角切り替え
        FrmR.CsImeMode = FrmR.ImeMode
        FrmR.Owner = Me
        FrmR.CustomTop = IY1
        FrmR.CustomLeft = IX1
        FrmR.CustomHeight = IHeight
        FrmR.CustomWidth = IWidth
        FrmR.CustomFont = WFont
        ' The window gets its own copy because PD_DATATABLE_HOJYO is a shared global that later
        ' lookups replace.
        FrmR.CsDataTable = PD_DATATABLE_HOJYO.Copy
        ' This form stays disabled while the reference window is open. When the form is enabled
        ' again, FRLines_EnabledChanged puts the grid back into edit mode.
        Me.Enabled = False

        FrmR.MdiParent = FMMain
        FrmR.Show()
        FrmR.Focus()

        dgv = Nothing

    End Sub
    ''' <summary>
    ''' While a combo cell is being edited and its list is closed, Up and Down move to the same
    ''' column in the next or previous row instead of changing the combo's selection.
    ''' SuppressKeyPress keeps the combo from also acting on the key. Moves stop at the first and
    ''' last rows: on the last of 5 rows, Down stays on row index 4 but the key is still consumed.
    ''' With the list open, the keys go to the list.
    ''' </summary>
    Private Sub GridViewEditingControl_KeyDown(sender As Object, e As KeyEventArgs)

        ' The grid is fetched by its name because the sender here is the editing control, not the
        ' grid.
        Dim dgv As DataGridView = CType(Controls(SDGV), DataGridView)

        Dim column As Integer = dgv.CurrentCell.ColumnIndex
        Dim row As Integer = dgv.CurrentCell.RowIndex

        Dim dgvec As DataGridViewComboBoxEditingControl
        dgvec = DirectCast(sender, DataGridViewComboBoxEditingControl)
        Select Case e.KeyCode
            Case Keys.Down
                If Not dgvec.DroppedDown Then
                    If row + 1 < dgv.RowCount Then
                        row = row + 1
                    End If
                    e.Handled = True
                    e.SuppressKeyPress = True

                    dgv.CurrentCell = dgv(column, row)
                End If

            Case Keys.Up
                If Not dgvec.DroppedDown Then
                    If row > 0 Then
                        row = row - 1
                    End If
                    e.Handled = True
                    e.SuppressKeyPress = True

                    dgv.CurrentCell = dgv(column, row)
                End If

        End Select

        dgvec = Nothing
    End Sub
    ''' <summary>
    ''' The grid reuses one editing control per cell type, so each handler is removed before it is
    ''' added. Without the removal, every cell entry would add another copy and the handler would
    ''' run once per copy. DropDown style lets the user type a value that is not in the list, which
    ''' CellValidating then accepts.
    ''' </summary>
    Private Sub GridView_EditingControlShowing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs)

        If TypeOf e.Control Is DataGridViewComboBoxEditingControl = True Then
            Dim ctlComboBox As DataGridViewComboBoxEditingControl
            ctlComboBox = DirectCast(e.Control, DataGridViewComboBoxEditingControl)
            RemoveHandler ctlComboBox.KeyDown, AddressOf GridViewEditingControl_KeyDown
            ctlComboBox.DropDownStyle = ComboBoxStyle.DropDown
            AddHandler ctlComboBox.KeyDown, AddressOf GridViewEditingControl_KeyDown


        ElseIf TypeOf e.Control Is DataGridViewTextBoxEditingControl = True Then
            Dim ctlTextBox As DataGridViewTextBoxEditingControl = DirectCast(e.Control, DataGridViewTextBoxEditingControl)
            RemoveHandler ctlTextBox.TextChanged, AddressOf GridViewEditingControl_TextChanged
            AddHandler ctlTextBox.TextChanged, AddressOf GridViewEditingControl_TextChanged

        End If
    End Sub
    ''' <summary>
    ''' Keeps text-cell input within MaxInputLength counted in Shift_JIS bytes rather than
    ''' characters, because full-width characters take two bytes. With MaxInputLength 4, typing
    ''' "あいう" counts 6 bytes, so the text is replaced by PF_STRINGMID2(text, 1, 4) and the caret
    ''' moves to the end.
    ''' </summary>
    Private Sub GridViewEditingControl_TextChanged(sender As Object, e As EventArgs)
        Dim dgv As DataGridView = CType(Controls(SDGV), DataGridView)

        If TypeOf FindForm.ActiveControl Is DataGridViewTextBoxEditingControl Then

            Dim ctlTextBox As DataGridViewTextBoxEditingControl = DirectCast(FindForm.ActiveControl, DataGridViewTextBoxEditingControl)
            ' When a text editing control is active the current cell is a text cell, so the cast
            ' matches. MaxInputLength was set from the field's sMAXDIGIT when the column was
            ' built.
            Dim textBoxCell As DataGridViewTextBoxCell = DirectCast(dgv.CurrentCell, DataGridViewTextBoxCell)
            Dim byte_count As Integer = System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(ctlTextBox.Text)

            If byte_count > textBoxCell.MaxInputLength Then
                ctlTextBox.Text = PF_STRINGMID2(ctlTextBox.Text, 1, textBoxCell.MaxInputLength)
                ctlTextBox.SelectionStart = ctlTextBox.TextLength
            End If

        End If
        Exit Sub

    End Sub
    ''' <summary>
    ''' A combo cell whose bound value is not among the column's items raises DataError. Adding the
    ''' value to the column's items and assigning it again lets the cell show it instead of failing.
    ''' Items belong to the column, so the value is then offered in every row.
    ''' </summary>
    Private Sub GridView_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs)
        Dim dgv As DataGridView = CType(sender, DataGridView)
        If TypeOf dgv.Columns(e.ColumnIndex) Is DataGridViewComboBoxColumn Then
            Dim col As DataGridViewComboBoxColumn = CType(dgv.Columns(e.ColumnIndex), DataGridViewComboBoxColumn)
            Dim Value As String = dgv.Rows(e.RowIndex).Cells(e.ColumnIndex).Value.ToString()
            col.Items.Add(Value)
            dgv(e.ColumnIndex, e.RowIndex).Value = Value
        End If
    End Sub
    ''' <summary>
    ''' Combo cells accept only values in their list, so typed text that is not yet an item is added
    ''' to the column's items before it is stored in the cell.
    ''' </summary>
    Private Sub GridView_CellValidating(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs)
        Dim dgv As DataGridView = CType(sender, DataGridView)
        If TypeOf dgv.Columns(e.ColumnIndex) Is DataGridViewComboBoxColumn Then
            Dim col As DataGridViewComboBoxColumn = DirectCast(dgv.Columns(e.ColumnIndex), DataGridViewComboBoxColumn)
            If Not col.Items.Contains(e.FormattedValue) Then
                col.Items.Add(e.FormattedValue)
            End If
            dgv(e.ColumnIndex, e.RowIndex).Value = e.FormattedValue
        End If
    End Sub

    ''' <summary>
    ''' Reruns the owner form's calculation after a cell's value is validated. It uses the same
    ''' field lookup as GridView_CellEnter but passes False to PF_CALCUCHECK.
    ''' </summary>
    Private Sub GridView_CellValidated(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
        Dim dgv As DataGridView = CType(sender, DataGridView)
        Dim SDataNo As Integer = CInt(dgv.Columns(e.ColumnIndex).Tag)
        SDataNo = PD_CARD_CONTROL(SDataNo).sDATANO
        If PF_CALCUCHECK(SDataNo, False) Then
            PF_FORM_CALCUl(CustomOwnerForm, e.RowIndex, False, CType(Controls(SDGV), DataGridView))
        End If
        dgv = Nothing
    End Sub
    Private Sub GridView_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        If SACT Then
            Exit Sub
        End If
        SACT = True

    End Sub
    ''' <summary>
    ''' A right-click opens the popup menu at the mouse pointer. Cursor.Position is already in
    ''' screen coordinates, which ContextMenuStrip.Show(Point) expects.
    ''' </summary>
    Private Sub GridView_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Select Case e.Button
            Case MouseButtons.Right
                Dim PopupPoint As Point
                PopupPoint = Cursor.Position
                PopMenu.Show(PopupPoint)

        End Select

    End Sub
    ''' <summary>
    ''' Runs when a child window that disabled this form, such as the reference or print window,
    ''' lets it be enabled again. The grid's Enabled is cycled, the grid gets focus, and
    ''' BeginEdit(True) reopens the editor with its text selected. If an outside window set
    ''' CustomSearch in the meantime, the search runs next.
    ''' </summary>
    Private Sub FRLines_EnabledChanged(sender As Object, e As EventArgs) Handles Me.EnabledChanged
        If Enabled AndAlso Controls.ContainsKey(SDGV) Then ' Under Mono also when the box Load shows (no lines) closes, before the grid is made.
            With CType(Controls(SDGV), CS_DATAGRIDVIEW)
                .Enabled = False
                .Enabled = True
                .Focus()
                .BeginEdit(True)
            End With
            If CType(sender, Form).Enabled Then
                If CustomSearch Then
                    SRetSearch()
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Name under which SLoadMultiDefault adds the grid; every other method reaches the grid
    ''' through Controls(SDGV).
    ''' </summary>
    Private Const SDGV As String = "LineGrid"
    ''' <summary>
    ''' The open reference window. FncMenu_Click, SFunction_Ret and Shown activate it while
    ''' PD_SYORI.sReferenceOpen is True.
    ''' </summary>
    Private FrmR As DrReference
    ''' <summary>
    ''' Set from outside; when this form is next enabled, FRLines_EnabledChanged runs SRetSearch.
    ''' </summary>
    Public Property CustomSearch As Boolean = False
    Public Property CustomFORMSET As Boolean = False
    ''' <summary>
    ''' The card or list form these lines belong to. SCardFormUp and SRetAddNew read and clear its
    ''' top-level controls, calculations run against it, and FormClosing enables it again, so it
    ''' must be set before the form is shown.
    ''' </summary>
    Public Property CustomOwnerForm As System.Windows.Forms.Form
    ''' <summary>
    ''' Selects behaviour by owner. "FRList" changes the placement in Load, "FRReserve" changes the
    ''' menu set and the search target, and only "FRCard" gets the full save in SRetSave.
    ''' </summary>
    Public Property CustomOwnerName As String = ""
    ''' <summary>
    ''' Row in PD_DATATABLE_DATA or PD_DATATABLE_WORK that SRetPrintMenu prints for menu codes other
    ''' than MS0101.
    ''' </summary>
    Public Property CustomOwnerIndex As Integer = -1
    Public Property CustomCTLNAME As String = ""
    ''' <summary>
    ''' Pixel measures of the owning list's selected cell, header and line height, used only for the
    ''' FRList placement in Load.
    ''' </summary>
    Public Property CustomOwnerCellTop As Integer = 0
    Public Property CustomOwnerHeadHei As Integer = 0
    Public Property CustomOwnerLineHei As Integer = 0
    Private SACTIVECONTROLID As Integer = -1
    Private SREFGET As Boolean = False
    Private SMENUSET As String = ""
    Private SROW As Integer = -1
    Private SCOL As Integer = -1
    Private SACT As Boolean = False
    ''' <summary>
    ''' Loop counters shared by several methods. A loop over them must not call another method that
    ''' also loops on them, or the outer loop would resume at the wrong place.
    ''' </summary>
    Private I As Integer
    Private Ii As Integer
    Private Iii As Integer
    Private IEnd_I As Integer
    Private IEnd_Ii As Integer
    Private IEnd_Iii As Integer
    ''' <summary>
    ''' Snapshot of the main function menu as "Name=Enabled" per item, taken in Load and restored by
    ''' position in FormClosing.
    ''' </summary>
    Private SFncEnabled() As String
    ''' <summary>
    ''' Card-control index of the column last entered. GridView_CellEnter sets it and uses it for
    ''' its IME, input-support and placement lookups.
    ''' </summary>
    Private SCtlIdx As Integer = 0
    ''' <summary>
    ''' Takes a snapshot of the main function menu and disables it, positions and sizes the form,
    ''' builds the grid and fills the popup menu from the message XML. The form is hidden while this
    ''' runs and shown at the end.
    ''' </summary>
    Private Sub FRLines_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Under Mono ShowDialog (リスト, 更新予約確認) has disabled the main window, whose strip then reads disabled: nothing is
        ' kept or turned off (kept as off, the close left the owner's strip off for good).
        ReDim SFncEnabled(If(FMMain.Enabled, FMMain.FncMenu.Items.Count, 0) - 1)
        ' With the main window enabled and 8 menu items, the array covers indices 0 to 7. A
        ' disabled main window gives an empty array, so nothing is disabled here or restored on
        ' close.
        For IMenu As Integer = 0 To SFncEnabled.Length - 1
            ' FormClosing splits each entry on "=" and restores by position, so the main menu's
            ' item order must not change while this form is open.
            SFncEnabled(IMenu) = FMMain.FncMenu.Items(IMenu).Name & "=" & FMMain.FncMenu.Items(IMenu).Enabled
            FMMain.FncMenu.Items(IMenu).Enabled = False
        Next
        ' Close does not leave Load; the rest still runs with no rows. That is why
        ' SLoadMultiDefault stays silent about its error and Shown returns early in that case.
        If PD_DATATABLE_LINES.Rows.Count = 0 Then
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "MsgBox" + PF_XMLSTRING_INDEX("DataNothing"), , , , , , , )
            Me.Close()
        End If
        Dim SReturn As String
        Dim SWork As String
        Dim Xn As Xml.XmlElement
        Dim Nodes As Xml.XmlNodeList

        Visible = False
        Name = "FRLines"
        KeyPreview = True

        ' Keeps this form's strip from merging into the MDI parent's menu.
        FncMenu.AllowMerge = False

        If Not Modal Then MdiParent = FMMain ' Shown by ShowDialog (リスト, 更新予約確認) it stays a top-level dialog: under Mono an MDI child of the main window its modal loop disables stays disabled itself.
        Text = PF_GETXMLSTRING(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "Text")

        ' When sOriginalForm is set and sOriginalLine is not, position, font and size come from
        ' the SMCARDFORM row with CtlType 100. Any failure, or no such row, falls back to
        ' sLinesLocationX/Y and PD_FONT_CARD.
        If PD_SYSTEM_SETTING.sOriginalForm AndAlso PD_SYSTEM_SETTING.sOriginalLine = False Then
            Dim WTable As New DataTable
            Dim WTAdapter As New OleDbDataAdapter("Select * From SMCARDFORM Where CtlType=100", PD_connection_DATA)
            WTAdapter.Fill(WTable)
            If WTable.Rows.Count > 0 Then
                Try
                    Dim SCtlLeft As Integer
                    ' The stored value is divided by PD_PIXELSMM_X and parsed back as an integer.
                    ' A quotient with a fraction, such as 42 / 4 = 10.5, does not parse and leaves
                    ' the coordinate at 0.
                    Integer.TryParse((DirectCast(WTable.Rows(0).Item("CtlGridWindowLeft"), Single) / PD_PIXELSMM_X).ToString, SCtlLeft)
                    Dim SCtlTop As Integer
                    Integer.TryParse((DirectCast(WTable.Rows(0).Item("CtlGridWindowTop"), Single) / PD_PIXELSMM_Y).ToString, SCtlTop)
                    Location = New System.Drawing.Point(SCtlLeft, SCtlTop)
                    SReturn = WTable.Rows(0).Item("CtlGridFontName").ToString
                    Dim Swork2 As Single = 0
                    ' A missing or non-Single font size leaves 0. A Font of size 0 throws, which
                    ' sends control to the outer Catch and its default location and font.
                    Try
                        Swork2 = DirectCast(WTable.Rows(0).Item("CtlGridFontSize"), Single)
                    Catch ex As Exception

                    End Try
                    Font = New System.Drawing.Font(SReturn, Swork2)
                    ' SLoadMultiDefault sets Size again from the grid's columns and rows, so this
                    ' size remains only when that sizing fails.
                    Size = New Size(CType(WTable.Rows(0).Item("CtlReferenceWidth").ToString, Single) / PD_PIXELSMM_X,
                                    CType(WTable.Rows(0).Item("CtlReferenceHeight").ToString, Single) / PD_PIXELSMM_Y)
                Catch ex As Exception
                    Location = New Point(PD_SYSTEM_SETTING.sLinesLocationX, PD_SYSTEM_SETTING.sLinesLocationY)
                    Font = PD_FONT_CARD
                End Try
            Else
                Location = New Point(PD_SYSTEM_SETTING.sLinesLocationX, PD_SYSTEM_SETTING.sLinesLocationY)
                Font = PD_FONT_CARD
            End If
            WTable.Dispose()
            WTAdapter.Dispose()
            WTable = Nothing
            WTAdapter = Nothing
        Else
            Location = New Point(PD_SYSTEM_SETTING.sLinesLocationX, PD_SYSTEM_SETTING.sLinesLocationY)
            Font = PD_FONT_CARD
        End If

        ' Runs after Font is settled, because the grid copies the form's font and its row height
        ' and column widths are measured from it.
        SLoadMultiDefault()

        ' For an FRList owner, the form is placed relative to the list's selected cell. Take a
        ' main window 800 high, a 25-pixel strip, header 30, cell top 200 and line height 20: the
        ' space below is 800-25-30-200 = 545. A form under 545 high goes just below the cell, at
        ' 255 plus two margins. Otherwise a form under 255-40 = 215 high goes above it. Otherwise
        ' the form is shortened to fit below when the cell top is less than that space, and sized
        ' to the space above when it is not.
        If CustomOwnerName = "FRList" Then
            If (Me.Height < (FMMain.Height - FncMenu.Height - CustomOwnerHeadHei - CustomOwnerCellTop)) Then
                Location = New Point(PD_SYSTEM_SETTING.sLinesLocationX, FncMenu.Height + CustomOwnerHeadHei + CustomOwnerCellTop + Me.DefaultMargin.Top * 2)
            ElseIf Me.Height < (FncMenu.Height + CustomOwnerHeadHei + CustomOwnerCellTop - (CustomOwnerLineHei * 2)) Then
                Location = New Point(PD_SYSTEM_SETTING.sLinesLocationX, FncMenu.Height + CustomOwnerHeadHei + CustomOwnerCellTop - Me.Height - CustomOwnerLineHei * 2)
            ElseIf CustomOwnerCellTop < (FMMain.Height - FncMenu.Height - CustomOwnerHeadHei - CustomOwnerCellTop) Then
                Size = New Size(Size.Width, PD_SIZE_MAINFORM.Height - CustomOwnerCellTop - FncMenu.Height - CustomOwnerLineHei)
                Location = New Point(PD_SYSTEM_SETTING.sLinesLocationX, FncMenu.Height + CustomOwnerHeadHei + CustomOwnerCellTop + Me.DefaultMargin.Top * 2)
            Else
                Size = New Size(Size.Width, CustomOwnerCellTop + FncMenu.Height - Me.DefaultMargin.Top * 2)
                Location = New Point(PD_SYSTEM_SETTING.sLinesLocationX, FncMenu.Height + CustomOwnerHeadHei + Me.DefaultMargin.Top)
            End If
        End If

        '
        ' PopupMenu
        '
        PopMenu.Items.Clear()

        ' Each Item element becomes a popup entry whose Index attribute is both its Name and its
        ' Tag; the Tag is the command that FncMenu_Click passes on. Indexes starting with
        ' "Separator" become separators. The child elements Text, KeyCode, ToolTip and
        ' DropDownItem fill in the entry.
        Nodes = PF_GETXMLNODELIST(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "PopMenu", "Item", , , , , , , )

        Dim ItemM As New ToolStripMenuItem
        Dim ItemD As New ToolStripMenuItem
        Dim ItemSe As New ToolStripSeparator

        If Nodes.Count > 0 Then
            With Nodes
                IEnd_I = .Count - 1
                For I = 0 To IEnd_I
                    Xn = CType(Nodes(I), Xml.XmlElement)
                    SWork = Xn.GetAttribute("Index")

                    If Microsoft.VisualBasic.Left(SWork, 9) = "Separator" Then
                        Dim Item As New ToolStripSeparator
                        Item.Tag = SWork
                        Item.Name = SWork
                        Item.ForeColor = SystemColors.ControlDark
                        Item.Height = 4
                        ItemSe = Item

                        PopMenu.Items.Add(ItemSe)
                    Else

                        Dim Item As New ToolStripMenuItem
                        Item.Tag = SWork
                        Item.Name = SWork
                        ItemM = Item

                        Dim x As Xml.XmlNode = Nodes(I)

                        IEnd_Ii = x.ChildNodes.Count - 1
                        For Ii = 0 To IEnd_Ii
                            Select Case x.ChildNodes(Ii).Name

                                Case "Name"
                                Case "Text"
                                    ItemM.Text = x.ChildNodes(Ii).InnerText
                                Case "KeyCode"
                                    ' The text is converted to Keys as a number, so the XML must
                                    ' hold the numeric key value.
                                    ItemM.ShortcutKeys = x.ChildNodes(Ii).InnerText
                                Case "ToolTip"
                                    ItemM.ToolTipText = x.ChildNodes(Ii).InnerText
                                Case "DropDownItem"
                                    ' A DropDownItem child becomes a sub-entry with its own Index,
                                    ' Text and ToolTip, added under the current entry.
                                    Dim itemDropDown As New ToolStripMenuItem
                                    Xn = CType(x.ChildNodes(Ii), Xml.XmlElement)
                                    itemDropDown.Name = Xn.GetAttribute("Index")
                                    itemDropDown.Tag = itemDropDown.Name
                                    ItemD = itemDropDown

                                    IEnd_Iii = x.ChildNodes(Ii).ChildNodes.Count - 1
                                    For Iii = 0 To IEnd_Iii
                                        Select Case x.ChildNodes(Ii).ChildNodes(Iii).Name
                                            Case "Text"
                                                ItemD.Text = x.ChildNodes(Ii).ChildNodes(Iii).InnerText
                                            Case "ToolTip"
                                                ItemD.ToolTipText = x.ChildNodes(Ii).ChildNodes(Iii).InnerText
                                        End Select
                                    Next

                                    ItemM.DropDownItems.Add(ItemD)

                            End Select
                        Next Ii

                        x = Nothing

                        PopMenu.Items.Add(ItemM)

                    End If

                Next I

                '
                With PopMenu
                    ' Click handlers are attached once all entries exist. Every menu item and each
                    ' of its sub-items goes to FncMenu_Click, and separators are skipped. A parent
                    ' entry's own Click also arrives there with its Tag; SFunction_Ret ignores
                    ' tags it does not know.
                    IEnd_I = .Items.Count - 1
                    For I = 0 To IEnd_I
                        If TypeOf .Items(I) Is ToolStripMenuItem Then
                            AddHandler .Items(I).Click, AddressOf FncMenu_Click
                            IEnd_Ii = DirectCast(.Items(I), System.Windows.Forms.ToolStripMenuItem).DropDownItems.Count - 1
                            For Ii = 0 To IEnd_Ii
                                AddHandler DirectCast(.Items(I), System.Windows.Forms.ToolStripMenuItem).DropDownItems(Ii).Click, AddressOf FncMenu_Click
                            Next Ii
                        End If

                    Next I
                End With

            End With
        End If
        Nodes = Nothing
        ' The form is shown only now that the grid and the menu are complete.
        Visible = True

    End Sub
    ''' <summary>
    ''' While a reference window is open, a menu click only brings that window forward; otherwise
    ''' the item's Tag selects the command.
    ''' </summary>
    Private Sub FncMenu_Click(Sender As Object, e As EventArgs)

        If PD_SYORI.sReferenceOpen Then
            '   展開制御
            FrmR.Activate()
            FrmR.Focus()
        Else
            SFunction_Ret(CType(Sender, ToolStripMenuItem).Tag.ToString)
        End If
    End Sub
    ''' <summary>
    ''' Dispatches a command name. "Grid", "PageUp", "PageDown" and unknown names do nothing.
    ''' Several commands write the grid back with SRetUpdate and close the form; FormClosing then
    ''' runs SRetUpdate again, which writes only what changed in between.
    ''' </summary>
    Private Sub SFunction_Ret(Optional StrRetSyori As String = Nothing)
        If PD_SYORI.sReferenceOpen Then
            '   展開制御
            FrmR.Activate()
            FrmR.Focus()
        Else
            '   通常処理
            '
            '   メニュー処理振分
            Select Case StrRetSyori
                Case "AddNew"
                    '   新規
                    SRetAddNew()

                Case "Reserve"
                    SRetReserve()
                Case "Grid"
                Case "Save"
                    '   保存
                    SRetSave()
                Case "Lines"
                    SRetUpdate()
                    Close()
                    Dispose()
                ' "Search" raises the owner's search flag (FRCard.CustomSearch or
                ' FRReserve.CsProSearch), then writes the lines and closes; other owners get no
                ' flag.
                Case "Search"
                    If "FRCard" = CustomOwnerName Then
                        FRCard.CustomSearch = True
                    ElseIf "FRReserve" = CustomOwnerName Then
                        FRReserve.CsProSearch = True
                    End If
                    SRetUpdate()
                    Close()
                    Dispose()
                Case "Close"
                    ' For MS0201 the user is asked to confirm. Yes returns PD_SYORI.sMenuRet to
                    ' MM0101 and No keeps MS0201, but the form closes either way. Any other code
                    ' returns to MM0101.
                    Select Case PD_SYORI.sMenuRet
                        '   予約票入力

                        Case "MS0201"
                            If MsgBoxResult.Yes = PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "FRSelectBox", "Function" & PF_XMLSTRING_INDEX("Select"), "Item" & PF_XMLSTRING_INDEX("Close"), "MsgBox" & PF_XMLSTRING_INDEX("WorkData"), , , , , , ) Then
                                PD_SYORI.sMenuRet = "MM0101"
                            End If
                        Case Else
                            PD_SYORI.sMenuRet = "MM0101"
                    End Select
                    ' The grid's cell handlers are detached before Close so that the commit in
                    ' FormClosing and the teardown do not run the cell-entry, validation and
                    ' recalculation handlers. Only this command detaches them.
                    With CType(Controls(SDGV), CS_DATAGRIDVIEW)
                        RemoveHandler .CellPainting, AddressOf GridView_CellPainting
                        RemoveHandler .CellEnter, AddressOf GridView_CellEnter
                        RemoveHandler .EditingControlShowing, AddressOf GridView_EditingControlShowing
                        RemoveHandler .CellValidating, AddressOf GridView_CellValidating
                        RemoveHandler .CellValidated, AddressOf GridView_CellValidated
                        RemoveHandler .GotFocus, AddressOf GridView_GotFocus
                        RemoveHandler .MouseUp, AddressOf GridView_MouseUp
                    End With

                    Close()
                    Dispose()

                Case "PageUp"

                Case "PageDown"

                ' Print commands write the lines first so the print reads current values.
                Case "PrintMenu", "SinglePrint"
                    '   印刷関連
                    SRetUpdate()
                    SRetPrintMenu()
                Case "DeleteAll"
                    SRetDeleteAll()

            End Select
        End If

    End Sub
    ''' <summary>
    ''' Sets every column whose name starts with "F" (the field columns) to DBNull in every row;
    ''' hidden key columns such as AutoNo, D_No and L_No keep their values. Row 0's first visible
    ''' column then becomes current. Nothing reaches the database until SRetUpdate, and any error,
    ''' such as a grid with no rows, is ignored.
    ''' </summary>
    Private Sub SRetDeleteAll()
        Try
            With CType(Controls(SDGV), CS_DATAGRIDVIEW)
                Dim IFind As Boolean
                Dim IWork As Integer
                IEnd_I = .RowCount - 1
                IEnd_Ii = .ColumnCount - 1
                For I = 0 To IEnd_I
                    For Ii = 0 To IEnd_Ii
                        If Not IFind Then
                            If .Columns(Ii).Visible Then
                                IFind = True
                                IWork = Ii
                            End If

                        End If

                        If "F" = .Columns(Ii).Name.Substring(0, 1) Then
                            .Rows(I).Cells(Ii).Value = DBNull.Value
                        End If
                    Next
                Next
                .CurrentCell = .Rows(0).Cells(IWork)

            End With


        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Switches the owner card to a new, empty record. PD_SYORI.sCurrentRow -1 marks it new, the
    ''' owner's top-level text boxes and combos are cleared, textD_No is set to "0" and textField1
    ''' gets focus. When the card is already on a new record, nothing happens and this form stays
    ''' open.
    ''' </summary>
    Private Sub SRetAddNew()
        If PD_SYORI.sCurrentRow = -1 Then
        Else
            PD_SYORI.sCurrentRow = -1
            Try
                ' Only direct children of the owner are cleared; controls inside containers keep
                ' their text. A missing textD_No or textField1 ends the clearing silently.
                For Each c As Control In CustomOwnerForm.Controls
                    If TypeOf c Is CS_MaxByteTextBox Then
                        With CType(c, CS_MaxByteTextBox)
                            .Text = ""
                        End With
                    ElseIf TypeOf c Is ComboBox Then
                        With CType(c, ComboBox)
                            .Text = ""
                        End With
                    End If
                Next
                CType(CustomOwnerForm.Controls.Item("textD_No"), TextBox).Text = "0"
                CustomOwnerForm.Controls.Item("textField1").Focus()
            Catch ex As Exception

            End Try
            '
            Dim SReturn As String = PF_GETXMLSELECTNODESINNERTEXT(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "FRCard", "Form", "MsgBox" + PF_XMLSTRING_INDEX("AddNew"), , , , , , , )
            ' The status text has "_DNO_" replaced by DATANO_COUNT from the system table's first
            ' row. No status is set when the message is not found.
            If (Not SReturn = Nothing) Then
                PS_SETSTATUS(0, SReturn.Replace("_DNO_", PD_DATATABLE_SYSTEM.Rows(0).Item("DATANO_COUNT").ToString))
            End If
            Close()
            Dispose()

        End If
    End Sub
    ''' <summary>
    ''' Builds the grid: hidden key columns first, then one column per row of PD_DATATABLE_MASKDBL,
    ''' with its kind (text, combo or check box) taken from F_Setting and F_Type. It fills each
    ''' field's PD_CARD_CONTROL entry, binds the grid to PD_DATATABLE_LINES, and sizes the form to
    ''' the columns and rows, capped by the main form's area.
    ''' </summary>
    Private Sub SLoadMultiDefault()
        Dim DTMask As New DataTable
        Dim SWork As String
        Dim Iwidth As Integer = 0
        Dim Iheight As Integer = 0
        Dim MenuCTL As New ToolStripMenuItem
        Dim Grid As New CS_DATAGRIDVIEW

        Dim ColText As DataGridViewTextBoxColumn
        Dim ColCombo As DataGridViewComboBoxColumn
        Dim ColCheck As DataGridViewCheckBoxColumn
        Dim ICtlIndex As Integer = 0

        ' Measuring the check string gives one character's height and average width: a
        ' 200-pixel-wide string of 20 characters gives ItemWid 10, which sets every field column's
        ' width below.
        Dim CTLSize As Size = PF_FORMCONTROLSIZE(Font, CN_CONTROLSIZE_CHECKSTRING, 0, Nothing)
        Dim ItemHei As Integer = CTLSize.Height
        Dim ItemWid As Integer = CTLSize.Width / CN_CONTROLSIZE_CHECKSTRING.Length
        Grid.Font = Font
        Grid.EditMode = DataGridViewEditMode.EditOnEnter
        Grid.Name = SDGV
        Controls.Add(Grid)
        Try

            With Grid

                .Enabled = True
                .Location = New Point(0, 26)
                .Dock = DockStyle.Fill
                .ScrollBars = ScrollBars.Both
                .ColumnHeadersHeight = ItemHei
                .RowTemplate.Height = ItemHei
                .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
                Iheight = .ColumnHeadersHeight
                .AllowUserToAddRows = False
                .AllowUserToDeleteRows = False
                .AlternatingRowsDefaultCellStyle.BackColor = Color.LightGray
                .AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCellsExceptHeaders
                .EditMode = DataGridViewEditMode.EditOnEnter
                '
                ColText = New DataGridViewTextBoxColumn
                .Columns.Add(ColText)
                With .Columns(.Columns.Count - 1)
                    .Name = "AutoNo"
                    .DataPropertyName = "AutoNo"
                    .Visible = False
                End With

                Select Case PD_SYORI.sMenuRet
                    Case "MS0401"

                    Case "MS6701"
                        ColText = New DataGridViewTextBoxColumn
                        With .Columns(.Columns.Count - 1)
                            .Name = "Update_No"
                            .DataPropertyName = "Update_No"
                            .Visible = False
                        End With

                    Case Else
                        ColText = New DataGridViewTextBoxColumn
                        With .Columns(.Columns.Count - 1)
                            .Name = "W_No"
                            .DataPropertyName = "W_No"
                            .Visible = False
                        End With
                End Select


                ColText = New DataGridViewTextBoxColumn
                With .Columns(.Columns.Count - 1)
                    .Name = "D_No"
                    .DataPropertyName = "D_No"
                    .Visible = False
                End With

                ColText = New DataGridViewTextBoxColumn
                With .Columns(.Columns.Count - 1)
                    .Name = "L_No"
                    .DataPropertyName = "L_No"
                    .Visible = False
                End With

                ' Each mask row describes one field through F_No, F_Leng, F_Setting, F_Type,
                ' F_Name, F_InputMask and F_Ime.
                DTMask = PD_DATATABLE_MASKDBL

                IEnd_I = DTMask.Rows.Count - 1

                For I = 0 To IEnd_I

                    With .Columns
                        Dim IType As Integer = 0
                        ' F_No serves as the PD_CARD_CONTROL index, its sDATANO, the column Tag
                        ' and the column-name suffix, so F_No 12 gives column "F012" bound to the
                        ' lines table's F012.
                        ICtlIndex = DirectCast(DTMask.Rows(I).Item("F_No"), Integer)
                        With PD_CARD_CONTROL(ICtlIndex)
                            .sUSE = True
                            .sDATANO = DirectCast(DTMask.Rows(I).Item("F_No"), Integer)
                            .sMAXDIGIT = DirectCast(DTMask.Rows(I).Item("F_Leng"), Short)
                            SWork = DTMask.Rows(I).Item("F_Setting").ToString
                            ' In Visual Basic an empty string equals Nothing, so an empty
                            ' F_Setting takes the plain-text branch. PadRight(2) keeps a
                            ' one-character setting from throwing.
                            If Not SWork = Nothing Then

                                ' The first two characters choose the column kind. 選択 gives a
                                ' drop-down list; 参照, 外参 and 荷参 give text columns that get a
                                ' reference window; 印刷ＰＦ anywhere in the setting gives a list of
                                ' print forms. Otherwise F_Type chooses between a memo image list
                                ' and a check box, and a setting that matches none of these leaves
                                ' IType 0, a text column.
                                Select Case SWork.PadRight(2).Substring(0, 2)

                                    Case "選択"
                                        PD_CARD_CONTROL(ICtlIndex).sTYPE = 122
                                        IType = 2
                                    Case "参照"
                                        PD_CARD_CONTROL(ICtlIndex).sTYPE = 126
                                        IType = 6
                                    Case "外参"
                                        PD_CARD_CONTROL(ICtlIndex).sTYPE = 127
                                        IType = 7
                                    Case "荷参"
                                        PD_CARD_CONTROL(ICtlIndex).sTYPE = 128
                                        IType = 8
                                    Case Else
                                        If SWork.Contains("印刷ＰＦ") Then
                                            PD_CARD_CONTROL(ICtlIndex).sTYPE = 123
                                            IType = 3
                                        Else
                                            If DTMask.Rows(I).Item("F_Type").ToString = "メモ画像" _
                                                OrElse DTMask.Rows(I).Item("F_Type").ToString = "ﾒﾓ画像" Then
                                                PD_CARD_CONTROL(ICtlIndex).sTYPE = 125
                                                IType = 5
                                            ElseIf DTMask.Rows(I).Item("F_Type").ToString = "チェック" Then
                                                PD_CARD_CONTROL(ICtlIndex).sTYPE = 124
                                                IType = 4
                                            End If
                                        End If
                                End Select
                            Else
                                PD_CARD_CONTROL(ICtlIndex).sTYPE = 121
                                IType = 1
                            End If

                            '
                            '   データタイプにより分岐
                            '
                            Select Case IType
                                Case 2, 3, 5
                                    ColCombo = New DataGridViewComboBoxColumn
                                    PD_SQLWORK = Nothing
                                    PD_DATATABLE_HOJYO = New DataTable
                                    Select Case IType
                                        Case 2
                                            ' The list number follows 選択. Taking Mid from 選択's
                                            ' position and then from the third character leaves
                                            ' the number, so "選択5" reads ListNo 5. A setting with
                                            ' no number there throws, which ends the whole build
                                            ' in the Catch below.
                                            PD_SQLWORK = Mid(SWork, InStr(SWork, "選択"))
                                            PD_SQLWORK = "Select DropText From SHFDropList Where ListNo=" & CInt(Mid(PD_SQLWORK, 3)) & " ORDER BY DropNo"
                                            PDADAPTER_HOJYO = New OleDbDataAdapter(PD_SQLWORK, PDCONNECTION_HOJYO)
                                            PDADAPTER_HOJYO.Fill(PD_DATATABLE_HOJYO)
                                        Case 3
                                            PD_SQLWORK = "SELECT FormName as DropText FROM PPTable ORDER BY FormNo"
                                            PDADAPTER_DATA = New OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
                                            PDADAPTER_DATA.Fill(PD_DATATABLE_HOJYO)
                                        Case 5
                                            ' Lists only memos that have a file, each shown as a
                                            ' five-digit number, a colon and the memo text, such
                                            ' as "00012:text".
                                            PD_SQLWORK = "SELECT Format(Mem_No,'00000') & ':' & MemText As DropText FROM SHFMemo WHERE Mem_File Is Not Null ORDER BY MemNo"
                                            PDADAPTER_HOJYO = New OleDbDataAdapter(PD_SQLWORK, PDCONNECTION_HOJYO)
                                            PDADAPTER_HOJYO.Fill(PD_DATATABLE_HOJYO)
                                    End Select
                                    ' The array's upper bound is the row count, so it has one slot
                                    ' more than there are rows. Slot 0 stays empty to offer a
                                    ' blank choice, so 3 rows give "", a, b, c.
                                    Dim waritems(PD_DATATABLE_HOJYO.Rows.Count) As String
                                    waritems(0) = ""
                                    IEnd_Ii = PD_DATATABLE_HOJYO.Rows.Count - 1
                                    For Ii = 0 To IEnd_Ii
                                        waritems(Ii + 1) = PD_DATATABLE_HOJYO.Rows(Ii).Item("DropText").ToString()
                                    Next
                                    ' The rows are already copied into the array, so the table is
                                    ' released, along with whichever adapter filled it.
                                    PD_DATATABLE_HOJYO.Dispose()
                                    Select Case IType
                                        Case 2, 5
                                            PDADAPTER_HOJYO.Dispose()
                                        Case 3
                                            PDADAPTER_DATA.Dispose()
                                    End Select
                                    ColCombo.Items.AddRange(waritems)
                                    ColCombo.FlatStyle = FlatStyle.Flat
                                    ' DisplayStyle Nothing draws the combo cell like plain text
                                    ' until it is edited.
                                    ColCombo.DisplayStyle = DataGridViewComboBoxDisplayStyle.Nothing
                                    Grid.Columns.Add(ColCombo)
                                Case 4
                                    'チェック
                                    ColCheck = New DataGridViewCheckBoxColumn
                                    ColCheck.FlatStyle = FlatStyle.Flat
                                    Grid.Columns.Add(ColCheck)
                                Case Else
                                    ColText = New DataGridViewTextBoxColumn
                                    ' The limit here counts characters;
                                    ' GridViewEditingControl_TextChanged enforces it in Shift_JIS
                                    ' bytes while the user types.
                                    ColText.MaxInputLength = PD_CARD_CONTROL(ICtlIndex).sMAXDIGIT
                                    Grid.Columns.Add(ColText)
                            End Select

                            With Grid.Columns(Grid.Columns.Count - 1)

                                .Name = "F" & DirectCast(DTMask.Rows(I).Item("F_No"), Integer).ToString("000")
                                .HeaderText = DTMask.Rows(I).Item("F_Name").ToString
                                .DataPropertyName = .Name
                                ' The width fits the wider of the header (in Shift_JIS bytes) and
                                ' F_Leng, plus 2 characters. With ItemWid 10, a 4-byte header and
                                ' F_Leng 6 give 80, while a 10-byte header and F_Leng 8 give 120.
                                If P_SJIS.GetByteCount(DTMask.Rows(I).Item("F_Name").ToString) > DirectCast(DTMask.Rows(I).Item("F_Leng"), Short) Then

                                    .Width = ItemWid * (P_SJIS.GetByteCount(DTMask.Rows(I).Item("F_Name").ToString) + 2)
                                Else

                                    .Width = ItemWid * (DirectCast(DTMask.Rows(I).Item("F_Leng"), Short) + 2)
                                End If

                                Iwidth += .Width
                                ' F_Type sets the data type code and the alignment: numbers right,
                                ' dates centred with yyyy/MM/dd, checks centred, everything else
                                ' left. A non-empty F_InputMask then replaces the format,
                                ' including the date format.
                                Select Case DTMask.Rows(I).Item("F_Type").ToString
                                    Case "数値"
                                        PD_CARD_CONTROL(ICtlIndex).sDATATYPE = 1
                                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                                    Case "日付"
                                        PD_CARD_CONTROL(ICtlIndex).sDATATYPE = 2
                                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                                        .DefaultCellStyle.Format = "yyyy/MM/dd"
                                    Case "チェック"
                                        PD_CARD_CONTROL(ICtlIndex).sDATATYPE = 3
                                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                                    Case Else
                                        PD_CARD_CONTROL(ICtlIndex).sDATATYPE = 0
                                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                                End Select
                                If Not DTMask.Rows(I).Item("F_InputMask").ToString = "" Then
                                    .DefaultCellStyle.Format = DTMask.Rows(I).Item("F_InputMask").ToString
                                End If
                                .ReadOnly = False

                                .SortMode = DataGridViewColumnSortMode.NotSortable

                                ' GridView_CellEnter and GridView_CellValidated read the control
                                ' index back from the Tag.
                                .Tag = ICtlIndex
                                PD_CARD_CONTROL(ICtlIndex).sTEXT = .HeaderText
                                PD_CARD_CONTROL(ICtlIndex).sCONTROLNAME = .Name
                                PD_CARD_CONTROL(ICtlIndex).sCTLWIDTH = .Width
                            End With

                            PD_CARD_CONTROL(ICtlIndex).sFONT = Grid.Font
                            PD_CARD_CONTROL(ICtlIndex).sGRIDFONT = Grid.Font
                            PD_CARD_CONTROL(ICtlIndex).sREFERENCEFONT = Grid.Font
                            PD_CARD_CONTROL(ICtlIndex).sFORECOLOR = Grid.ForeColor
                            PD_CARD_CONTROL(ICtlIndex).sBACKCOLOR = Grid.BackColor
                            PD_CARD_CONTROL(ICtlIndex).sIMEMODE = DTMask.Rows(I).Item("F_Ime").ToString


                            With PD_CARD_CONTROL(ICtlIndex)
                                '
                                '   追加設定
                                .sPRINTSET = 0        'チェックボックスの場合は３が印刷方法、それ以外が印刷設定
                                ' PD_CARD_CONTROL is shared, so the extra settings are reset for
                                ' each field before F_Setting fills the ones that apply.
                                .sFURIKANASET = 0
                                .sYUBINSET = ""
                                .sINPUTSUPPORT = Nothing
                                If Not SWork = Nothing Then

                                    ' 郵便番号 builds sYUBINSET from the setting's length. "郵便番号012"
                                    ' (7 characters) gives "0012", and an 8-character setting
                                    ' gives "1" plus its 5th to 7th characters. Lengths 10, 13 and
                                    ' 16 follow the first pattern and 11, 14 and 17 the second,
                                    ' each keeping the remaining text; other lengths leave
                                    ' sYUBINSET empty. Postcode fields also force IME mode "2" and
                                    ' input mask 4.
                                    Select Case SWork.PadRight(4).Substring(0, 4)

                                        Case "印刷ＰＦ"
                                            .sPRINTSET = 1
                                        Case "フリカナ"
                                            ' The number after フリカナ is required; a setting with
                                            ' none throws and ends the build in the outer Catch.
                                            .sFURIKANASET = CInt(SWork.Replace("フリカナ", vbNullString))
                                        Case "郵便番号"

                                            If SWork.Length = 7 Then
                                                .sYUBINSET = "0" & SWork.Substring(4)
                                            ElseIf SWork.Length = 8 Then
                                                .sYUBINSET = "1" & SWork.Substring(4, 3)
                                            Else
                                                Select Case SWork.Length
                                                    Case 10, 13, 16
                                                        .sYUBINSET = "0" & SWork.Substring(4)
                                                    Case 11, 14, 17
                                                        .sYUBINSET = "1" & SWork.Substring(4, 3) & SWork.Substring(8)
                                                End Select
                                            End If
                                            .sIMEMODE = "2"
                                            .sINPUTMASK = 4
                                        Case "ｶｽﾀﾏ"
                                            ' Stores the field number formatted with "00",
                                            ' followed by the rest of the setting, in the
                                            ' system-wide sYbCdCk, so the last such field read
                                            ' wins.
                                            PD_SYSTEM_SETTING.sYbCdCk = Format(DTMask.Rows(I).Item("F_No").ToString, "00") & Replace(SWork, "ｶｽﾀﾏ", vbNullString)

                                        Case Else
                                            ' Other two-character prefixes become an sINPUTSUPPORT
                                            ' code whose first digit (1 to 5) gives the kind,
                                            ' followed by the rest of the setting. "参照012010"
                                            ' becomes "2012010", which GridView_CellEnter decodes.
                                            ' 住所 goes to sYUBINSET with the prefix "2".
                                            Select Case SWork.PadRight(2).Substring(0, 2)
                                                Case "住所"
                                                    .sYUBINSET = "2" & SWork.Replace("住所", vbNullString)
                                                Case "選択"
                                                    .sINPUTSUPPORT = "1" & SWork.Replace("選択", vbNullString)
                                                Case "参照"
                                                    .sINPUTSUPPORT = "2" & SWork.Replace("参照", vbNullString)
                                                Case "外参"
                                                    .sINPUTSUPPORT = "3" & SWork.Replace("外参", vbNullString)
                                                Case "荷参"
                                                    .sINPUTSUPPORT = "4" & SWork.Replace("荷参", vbNullString)
                                                Case "外部"
                                                    .sINPUTSUPPORT = "5" & SWork.Replace("外部", vbNullString)
                                            End Select
                                    End Select
                                End If

                            End With
                        End With
                    End With
                    PD_CONTROLCOUNT += 1

                Next

                ' Attached before binding so that bound values missing from a combo's items are
                ' absorbed while the rows load.
                AddHandler .DataError, AddressOf GridView_DataError

                ' Binding creates more columns for any table column not already bound by
                ' DataPropertyName. The loop below hides the key columns among all of them,
                ' matching W_No in either case.
                .DataSource = PD_DATATABLE_LINES

                IEnd_I = .ColumnCount - 1
                For I = 0 To IEnd_I
                    Select Case .Columns(I).DataPropertyName
                        Case "AutoNo", "D_No", "L_No", "W_No", StrConv("W_No", VbStrConv.Uppercase), "Update_No"
                            .Columns(I).Visible = False
                    End Select
                Next
                ' The header is made 1.2 times the height of a row, so a 20-pixel row gives 24.
                ' With no rows, Rows(0) throws into the Catch.
                .ColumnHeadersHeight = .Rows(0).Height * 1.2
                ' The width is the field columns' widths plus the row header, one pixel per column
                ' and a vertical scroll bar; columns added by binding are not counted.
                Iwidth += .RowHeadersWidth + .ColumnCount + SystemInformation.VerticalScrollBarWidth

                ' The height allows one row more than the row count: 5 rows of 20, a 24-pixel
                ' header, a 17-pixel scroll bar and a 25-pixel strip give 120 + 24 + 17 + 25 =
                ' 186.
                Iheight = (.RowCount + 1) * .Rows(0).Height + .ColumnHeadersHeight + SystemInformation.HorizontalScrollBarHeight + FncMenu.Height
            End With

            ' The size is capped to what remains of the main form from this form's position: a
            ' main form 768 high, a 17-pixel scroll bar and Top 100 allow at most 651.
            Dim IMinSH As Integer = PD_SIZE_MAINFORM.Height - SystemInformation.HorizontalScrollBarHeight - Me.Top
            Dim IMinSW As Integer = PD_SIZE_MAINFORM.Width - SystemInformation.VerticalScrollBarWidth - Me.Left
            If IMinSH < Iheight Then Iheight = IMinSH
            If IMinSW < Iwidth Then Iwidth = IMinSW
            Size = New Size(Iwidth, Iheight)
        Catch ex As Exception
            If PD_DATATABLE_LINES.Rows.Count > 0 Then MsgBox("明細表示エラー(" & Me.Name & ") " + Err.Description) ' No lines: Load has closed it, and the sizing by Rows(0) fails quietly.
        End Try
    End Sub
    ''' <summary>
    ''' Builds this form's strip for the given menu set, wires its items to FncMenu_Click, and
    ''' widens the form if the strip is wider than the grid.
    ''' </summary>
    Private Sub SRetMenuStrip(StrSyori As String)
        PF_MENUSTRIPSET(PD_SYSTEM_SETTING.sRunMessageXML, Me.Name, StrSyori, FncMenu, True)
        FncMenu.LayoutStyle = ToolStripLayoutStyle.HorizontalStackWithOverflow
        If PD_SYSTEM_SETTING.sLinesCheck = False Then
            ' This removes "Lines" from the main window's strip, not from this form's.
            FMMain.FncMenu.Items.RemoveByKey("Lines")
        End If

        '
        '  各メニュー項目にイベントハンドラ追加
        With FncMenu                                                    'EVアドレス追加
            ' Each item is cast to ToolStripMenuItem to reach its sub-items, so the menu set must
            ' contain menu items only.
            IEnd_I = .Items.Count - 1
            For I = 0 To IEnd_I
                AddHandler .Items(I).Click, AddressOf FncMenu_Click         'イベント追加

                '
                IEnd_Ii = DirectCast(.Items(I), System.Windows.Forms.ToolStripMenuItem).DropDownItems.Count - 1
                For Ii = 0 To IEnd_Ii
                    AddHandler DirectCast(.Items(I), System.Windows.Forms.ToolStripMenuItem).DropDownItems(Ii).Click, AddressOf FncMenu_Click      'イベント追加
                Next Ii

            Next I

        End With

        Dim bWork As Boolean

        ' For an FRCard owner, "Grid" is enabled only when the work table holds more than one row.
        If CustomOwnerName = "FRCard" Then
            If PD_DATATABLE_WORK.Rows.Count > 1 Then bWork = True
            IEnd_I = FncMenu.Items.Count - 1
            For I = 0 To IEnd_I
                If "Grid" = FncMenu.Items(I).Name Then
                    FncMenu.Items(I).Enabled = bWork
                    Exit For
                End If
            Next

        End If

        Dim icnt As Integer = 0

        ' The form's width follows the wider of the strip's total item width and the grid, plus 10
        ' pixels: items summing to 500 beside a 420-pixel grid give a client width of 510.
        With FncMenu
            IEnd_I = .Items.Count - 1
            For I = 0 To IEnd_I
                icnt += .Items(I).Width
            Next
        End With


        With CType(Controls(SDGV), CS_DATAGRIDVIEW)
            If icnt > .Width Then
                ClientSize = New Size(icnt + 10, FncMenu.Height + .Height + 10)
            Else
                ClientSize = New Size(.Width + 10, FncMenu.Height + .Height + 10)

            End If
        End With
        '
    End Sub
    ''' <summary>
    ''' Picks the menu set from PD_SYORI.sMenuRet (codes not listed leave the strip empty), then
    ''' selects the first visible cell and attaches the grid's handlers.
    ''' </summary>
    Private Sub FRLines_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        If PD_DATATABLE_LINES.Rows.Count = 0 Then Exit Sub ' Load has closed it (no lines): Mono shows it all the same.
        Dim ICrow As Integer
        Dim ICCol As Integer
        Select Case PD_SYORI.sMenuRet
            Case "MS0101"
                If CustomOwnerName = "FRReserve" Then
                    SRetMenuStrip("Reserve")
                Else
                    SRetMenuStrip("SearchStandard")
                End If
            Case "MS0201", "MS0301", "MS0401"
                SRetMenuStrip("SelectGrid")
            Case "MS6701"
                SRetMenuStrip("UpdateSet")
            Case "MS0601"
                SRetMenuStrip("FRList")
        End Select

        ' Docked controls are laid out from the back of the z-order, so sending the strip to the
        ' back docks it first, and the filling grid takes the space below it.
        FncMenu.SendToBack()

        With CType(Controls(SDGV), CS_DATAGRIDVIEW)
            ' ICrow receives the index of the first visible column and ICCol that of the first
            ' visible row, matching Item's column-then-row order.
            ICrow = 0 : ICCol = 0
            IEnd_I = .ColumnCount - 1
            For I = 0 To IEnd_I
                If .Columns(I).Visible Then
                    ICrow = I
                    Exit For
                End If
            Next
            IEnd_I = .RowCount - 1
            For I = 0 To IEnd_I
                If .Rows(I).Visible Then
                    ICCol = I
                    Exit For
                End If
            Next
            TopMost = True
            FncMenu.Focus()
            .Focus()
            ' The current cell is moved one column to the right before the handlers are attached
            ' and moved back afterwards. The final move then raises CellEnter through
            ' GridView_CellEnter for the starting cell, which sets its IME and reference support.
            ' The column to the right must exist.
            .CurrentCell = .Item(ICrow + 1, ICCol)
            AddHandler .CellPainting, AddressOf GridView_CellPainting
            AddHandler .CellEnter, AddressOf GridView_CellEnter
            AddHandler .EditingControlShowing, AddressOf GridView_EditingControlShowing
            AddHandler .CellValidating, AddressOf GridView_CellValidating
            AddHandler .CellValidated, AddressOf GridView_CellValidated
            AddHandler .GotFocus, AddressOf GridView_GotFocus
            AddHandler .MouseUp, AddressOf GridView_MouseUp
            .CurrentCell = .Item(ICrow, ICCol)
        End With

        ' A reference window already marked open is brought forward rather than left behind this
        ' form.
        If PD_SYORI.sReferenceOpen Then
            '   展開制御
            FrmR.Activate()
        End If

    End Sub
    ''' <summary>
    ''' Writes the grid's lines back. For an FRCard owner it then saves the card's work row to
    ''' DMData, as an update or a new record, keeps the widest values seen in DigitData, and writes
    ''' the line records to DMDataLines when sLinesCheck is set. Work values are written into the
    ''' SQL text directly, with quotes doubled in strings and dates placed inside #.
    ''' </summary>
    Private Sub SRetSave()

        Dim WDNo As Integer = 0
        Dim WWNo As Integer = 0
        Dim WAddNew As Boolean = False

        SRetUpdate()
        ' The rest is the card's save (its work row PD_DATATABLE_WORK(sCurrentRow)); other owners keep their lines by
        ' SRetUpdate above, as on close.
        If Not "FRCard" = CustomOwnerName Then Exit Sub
        '
        '   表画面データ取得

        WDNo = DirectCast(PD_DATATABLE_LINES.Rows(0).Item("D_No"), Integer)

        ' A D_No of 0 in the first line marks a new record. The user confirms either AddNew or
        ' EditUpdate; No stops before any card data is written, though the lines were already
        ' saved.
        If WDNo = 0 Then
            WAddNew = True
            If PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function" + PF_XMLSTRING_INDEX("SearchStandard"), "Item" + PF_XMLSTRING_INDEX("Save"), "MsgBox" + PF_XMLSTRING_INDEX("AddNew"), , , , , , ) = MsgBoxResult.No Then
                Exit Sub
            End If

        Else
            If PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function" + PF_XMLSTRING_INDEX("SearchStandard"), "Item" + PF_XMLSTRING_INDEX("Save"), "MsgBox" + PF_XMLSTRING_INDEX("EditUpdate"), , , , , , ) = MsgBoxResult.No Then
                Exit Sub
            End If
        End If

        ' The card's controls are copied into the work row first, so the SQL below is built from
        ' what is on screen.
        SCardFormUp()
        Dim DaD As OleDbDataAdapter
        Dim CmB As OleDbCommandBuilder
        Dim DaT As DataTable
        Dim DaDw As OleDbDataAdapter
        Dim CmBw As OleDbCommandBuilder
        Dim DaTw As DataTable
        Dim strTable As String
        Dim itemNo As Integer
        Dim strItem As String            '           (項目）
        Dim stritem2 As String           '           （項目詳細）
        Dim strInsert As String
        Dim strUpdate As String
        Dim ICrow As Integer

        ' The owner's calculation runs once more, for row 0 with True, before any SQL is built.
        PF_FORM_CALCUl(CustomOwnerForm, 0, True, CType(Controls(SDGV), DataGridView))
        '
        DaD = New OleDbDataAdapter
        CmB = New OleDbCommandBuilder
        DaT = New DataTable
        DaDw = New OleDbDataAdapter
        CmBw = New OleDbCommandBuilder
        DaTw = New DataTable
        strTable = ""
        itemNo = 0
        strItem = ""       '           (項目）
        stritem2 = ""      '           （項目詳細）
        strInsert = ""
        strUpdate = ""

        PD_SQLWORK = Nothing
        ' The connection is opened here and closed again at the end, and also before leaving when
        ' the numbering fails.
        If PD_connection_DATA.State = ConnectionState.Closed Then PD_connection_DATA.Open()

        With PD_DATATABLE_WORK
            '
            ICrow = PD_SYORI.sCurrentRow
            ' Update: every work column except AutoNo, W_No and Print_Date becomes "column =
            ' value". An empty value becomes False for Boolean columns and null otherwise. Strings
            ' are quoted with any quote doubled, so a'b becomes 'a''b'; dates go inside #; other
            ' types are written as their text. D_No from the row is kept as the WHERE key. An
            ' error is shown and saving continues.
            If Not WAddNew Then
                Try
                    '   更新処理
                    strUpdate = ""
                    IEnd_I = .Columns.Count - 1
                    For I = 0 To IEnd_I
                        Select Case .Columns(I).ColumnName
                            Case "AutoNo", "W_No", "Print_Date"
                            Case Else
                                stritem2 = .Columns(I).ColumnName
                                If "D_No" = stritem2 Then
                                    WDNo = DirectCast(PD_DATATABLE_WORK.Rows(ICrow).Item(stritem2), Integer)

                                End If
                                If "" = PD_DATATABLE_WORK.Rows(ICrow).Item(I).ToString Then
                                    If "Boolean" = PD_DATATABLE_WORK.Columns(I).DataType.Name Then
                                        strUpdate += ", " & stritem2 & " = False"
                                    Else
                                        strUpdate += ", " & stritem2 & " = null"

                                    End If
                                Else
                                    Select Case PD_DATATABLE_WORK.Columns(I).DataType.Name
                                        Case "String"
                                            strUpdate += ", " & stritem2 & " = '" & PD_DATATABLE_WORK.Rows(ICrow).Item(I).ToString.Replace("'", "''") & "'"
                                        Case "DateTime", "Data"
                                            strUpdate += ", " & stritem2 & " = #" & PD_DATATABLE_WORK.Rows(ICrow).Item(I).ToString & "#"
                                        Case Else
                                            strUpdate += ", " & stritem2 & " = " & PD_DATATABLE_WORK.Rows(ICrow).Item(I).ToString
                                    End Select

                                End If
                        End Select
                    Next
                    PD_command_DATA.CommandText = "Update DMData Set " & strUpdate.Substring(1) & " Where D_No = " & WDNo.ToString
                    PD_command_DATA.ExecuteNonQuery()

                Catch ex As Exception
                    MsgBox("更新エラー" + Err.Description)
                End Try
            Else
                '   新規処理
                Try
                    ' The counter is both read and advanced: a DATANO_COUNT of 57 gives WDNo 57
                    ' and leaves 58. If either step fails, nothing is inserted and the method
                    ' stops after closing the connection.
                    Try
                        PD_command_DATA.CommandText = "Select DATANO_COUNT From SSSetting"
                        WDNo = DirectCast(PD_command_DATA.ExecuteScalar, Integer)
                        PD_command_DATA.CommandText = "Update SSSetting Set DATANO_COUNT = " & (WDNo + 1).ToString
                        PD_command_DATA.ExecuteNonQuery()
                    Catch ex As Exception
                        MsgBox("追加エラー" + Err.Description)
                        If PD_connection_DATA.State = ConnectionState.Open Then PD_connection_DATA.Close()
                        Exit Sub
                    End Try

                    IEnd_I = .Columns.Count - 1
                    ICrow = PD_SYORI.sCurrentRow
                    strItem = ""       '           (項目）
                    strInsert = ""
                    ' Insert: empty values are left out of both lists so the table's defaults
                    ' apply; quoting follows the update rules.
                    For I = 0 To IEnd_I
                        stritem2 = .Columns(I).ColumnName
                        Select Case stritem2
                            Case "AutoNo", "W_No"

                            Case "Print_Date"

                            Case Else
                                If "" = PD_DATATABLE_WORK.Rows(ICrow).Item(I).ToString Then

                                Else
                                    strItem += ", " & stritem2
                                    Select Case PD_DATATABLE_WORK.Columns(I).DataType.Name
                                        Case "String"
                                            strInsert += ", '" & PD_DATATABLE_WORK.Rows(ICrow).Item(I).ToString.Replace("'", "''") & "'"
                                        Case "DateTime", "Date"
                                            strInsert += ", #" & PD_DATATABLE_WORK.Rows(ICrow).Item(I).ToString & "#"
                                        Case Else
                                            strInsert += ", " & PD_DATATABLE_WORK.Rows(ICrow).Item(I).ToString
                                    End Select
                                End If
                        End Select
                    Next
                    ' Substring(1) drops the leading comma of each list, so ", F001, F002" becomes
                    ' " F001, F002".
                    PD_command_DATA.CommandText = "Insert Into  DMData (" & strItem.Substring(1) & ") Values(" & strInsert.Substring(1) & ")"
                    PD_command_DATA.ExecuteNonQuery()

                Catch ex As Exception
                    MsgBox("追加エラー" + Err.Description)
                End Try

            End If

            Try

                ' DigitData holds one row with the widest value seen in each column. When the
                ' table does not exist, it is created with DMData's columns from the rows whose
                ' AutoNo is null, and a row with D_No 1 is added so that Rows(0) exists below.
                If Not PF_TABLEEXISTS("DigitData", 0, Nothing, True) Then

                    PD_command_DATA.CommandText = "Select * Into DigitData From DMData Where AutoNo Is Null"
                    PD_command_DATA.ExecuteNonQuery()
                    PD_command_DATA.CommandText = "Insert Into DigitData ( D_No ) values( 1 ) "
                    PD_command_DATA.ExecuteNonQuery()

                End If
                '
                PD_SQLWORK = "Select * From DigitData"
                DaD = New OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
                CmB = New OleDbCommandBuilder(DaD)
                DaT = New DataTable
                DaD.Fill(DaT)
                IEnd_I = .Columns.Count - 1
                ICrow = PD_SYORI.sCurrentRow
                For I = 0 To IEnd_I
                    ' In each column, the work value replaces the stored one when the stored value
                    ' is null or when the work value is a larger D_No, a string with more
                    ' Shift_JIS bytes ("abc", 3 bytes, is replaced by "あい", 4 bytes), a later date
                    ' or a larger number. Boolean columns are skipped. Any error leaves DigitData
                    ' unchanged.
                    If .Rows(ICrow).Item(I) Is DBNull.Value Then
                    Else
                        stritem2 = .Columns(I).ColumnName.ToString
                        Select Case stritem2
                            Case "AutoNo", "W_No"

                            Case "D_No"

                                If DirectCast(DaT.Rows(0).Item(stritem2), Integer) < DirectCast(.Rows(ICrow).Item(I), Integer) Then
                                    DaT.Rows(0).Item(stritem2) = .Rows(ICrow).Item(I)
                                End If
                            Case Else


                                If DaT.Rows(0).Item(stritem2) Is DBNull.Value Then
                                    DaT.Rows(0).Item(stritem2) = .Rows(ICrow).Item(I)
                                Else

                                    Select Case .Columns(I).DataType.Name
                                        Case "String"
                                            If P_SJis.GetByteCount(DaT.Rows(0).Item(stritem2).ToString) < P_SJis.GetByteCount(.Rows(ICrow).Item(I).ToString) Then
                                                DaT.Rows(0).Item(stritem2) = .Rows(ICrow).Item(I)
                                            End If
                                        Case "DateTime", "Date"
                                            If DirectCast(DaT.Rows(0).Item(stritem2), Date) < DirectCast(.Rows(ICrow).Item(I), Date) Then
                                                DaT.Rows(0).Item(stritem2) = .Rows(ICrow).Item(I)
                                            End If
                                        Case "Boolean"
                                        Case Else
                                            If DirectCast(DaT.Rows(0).Item(stritem2), Double) < DirectCast(.Rows(ICrow).Item(I), Double) Then
                                                DaT.Rows(0).Item(stritem2) = .Rows(ICrow).Item(I)
                                            End If
                                    End Select
                                End If
                        End Select
                    End If
                Next

                DaT.Rows(0).EndEdit()
                ' The command builder made from the same adapter supplies the UPDATE that writes
                ' row 0 back.
                DaD.Update(DaT)
            Catch ex As Exception


            End Try

        End With
        '
        '

        If PD_SYSTEM_SETTING.sLinesCheck Then
            '   明細記録
            Dim DTLines_W As DataTable = New DataTable
            Dim DTLines As DataTable = New DataTable
            '
            Dim DaW As OleDbDataAdapter

            Dim WLNo As Integer = 0

            ' For an existing record, lines are written only when the work row has a W_No. Each
            ' grid line is looked up by D_No and L_No, then inserted when no record matches and
            ' updated otherwise.
            If Not WAddNew Then
                '   データ更新
                If "" = PD_DATATABLE_WORK.Rows(PD_SYORI.sCurrentRow).Item("W_No").ToString Then
                Else
                    WWNo = DirectCast(PD_DATATABLE_WORK.Rows(PD_SYORI.sCurrentRow).Item("W_No"), Integer)

                    If PD_DATATABLE_LINES.Rows.Count > 0 Then
                        IEnd_I = PD_DATATABLE_LINES.Rows.Count - 1
                        IEnd_Ii = PD_DATATABLE_LINES.Columns.Count - 1
                        ' {0} is filled with each line's L_No through String.Format.
                        strTable = "SELECT Count(*) as Rcd FROM DMDataLines WHERE (D_No = " + WDNo.ToString + ") And (L_No = {0})"
                        For I = 0 To IEnd_I

                            WLNo = DirectCast(PD_DATATABLE_LINES.Rows(I).Item("L_No"), Integer)
                            PD_command_DATA.CommandText = String.Format(strTable, WLNo.ToString)
                            '   明細がないので追加
                            If DirectCast(PD_command_DATA.ExecuteScalar, Integer) = 0 Then
                                strItem = ""
                                strInsert = ""
                                For Ii = 0 To IEnd_Ii
                                    stritem2 = PD_DATATABLE_LINES.Columns(Ii).ColumnName
                                    Select Case stritem2
                                        Case "AutoNo", "W_No"

                                        Case "D_No"
                                            strItem += ", D_No"
                                            strInsert += "," & WDNo.ToString
                                        Case "L_No"
                                            strItem += ", L_No"
                                            strInsert += ", " & WLNo.ToString
                                        Case Else
                                            ' Empty line values are left out of the insert; in the
                                            ' update below they become False or null.
                                            If "" = PD_DATATABLE_LINES.Rows(I).Item(Ii).ToString Then
                                            Else
                                                strItem += ", " & stritem2

                                                Select Case PD_DATATABLE_LINES.Columns(Ii).DataType.Name
                                                    Case "Data", "DateTime"
                                                        strInsert += ", #" & PD_DATATABLE_LINES.Rows(I).Item(Ii).ToString & "#"
                                                    Case "String"
                                                        strInsert += ", '" & PD_DATATABLE_LINES.Rows(I).Item(Ii).ToString.Replace("'", "''") & "'"
                                                    Case Else
                                                        strInsert += ", " & PD_DATATABLE_LINES.Rows(I).Item(Ii).ToString
                                                End Select

                                            End If
                                    End Select
                                Next
                                '
                                PD_command_DATA.CommandText = "INSERT INTO DMDataLines ( " & strItem.Substring(1) & ") Values ( " & strInsert.Substring(1) & " ) "
                                PD_command_DATA.ExecuteNonQuery()
                            Else
                                strUpdate = ""
                                '   更新処理

                                For Ii = 0 To IEnd_Ii
                                    stritem2 = PD_DATATABLE_LINES.Columns(Ii).ColumnName
                                    Select Case stritem2
                                        Case "AutoNo", "W_No", "D_No", "L_No"
                                        Case Else
                                            If "" = PD_DATATABLE_LINES.Rows(I).Item(Ii).ToString Then
                                                If "Boolean" = PD_DATATABLE_LINES.Columns(Ii).DataType.Name Then
                                                    strUpdate += ", " & stritem2 & " = False"
                                                Else
                                                    strUpdate += ", " & stritem2 & " = null"

                                                End If


                                            Else
                                                Select Case PD_DATATABLE_LINES.Columns(Ii).DataType.Name
                                                    Case "Data", "DateTime"
                                                        strUpdate += ", " & stritem2 & " = #" & PD_DATATABLE_LINES.Rows(I).Item(Ii).ToString & "#"
                                                    Case "String"
                                                        strUpdate += ", " & stritem2 & " = '" & PD_DATATABLE_LINES.Rows(I).Item(Ii).ToString.Replace("'", "''") & "'"
                                                    Case Else
                                                        strUpdate += ", " & stritem2 & " = " & PD_DATATABLE_LINES.Rows(I).Item(Ii).ToString
                                                End Select
                                            End If
                                    End Select

                                Next
                                '
                                PD_command_DATA.CommandText = "Update DMDataLines Set " & strUpdate.Substring(1) & " WHERE (D_No = " + WDNo.ToString + ") And (L_No = " + WLNo.ToString + ")"
                                PD_command_DATA.ExecuteNonQuery()
                            End If

                        Next
                    End If
                End If
            Else
                '   追加処理
                If "" = PD_DATATABLE_WORK.Rows(PD_SYORI.sCurrentRow).Item("W_No").ToString Then
                    ' A new record without work lines gets sLinesCount empty lines numbered from
                    ' 1; with 3 it inserts L_No 1, 2 and 3 under the new D_No.
                    strTable = "INSERT INTO DMDataLines ( D_No, L_No )  Values( " & WDNo.ToString & ", {0} )"
                    For I = 1 To PD_SYSTEM_SETTING.sLinesCount
                        PD_command_DATA.CommandText = String.Format(strTable, I.ToString)
                        PD_command_DATA.ExecuteNonQuery()

                    Next
                    '   ワークがある
                Else
                    ' A new record with work lines copies that W_No's rows from the work database
                    ' in L_No order. D_No is replaced by the new number and L_No is kept from the
                    ' work row.
                    PD_SQLWORK = "SELECT * FROM DWDataLines WHERE W_No=" & PD_DATATABLE_WORK.Rows(PD_SYORI.sCurrentRow).Item("W_No").ToString & " ORDER BY L_No"

                    DaW = New OleDbDataAdapter(PD_SQLWORK, PD_connection_WORK)
                    DaW.Fill(DTLines_W)
                    If DTLines_W.Rows.Count > 0 Then
                        IEnd_I = DTLines_W.Rows.Count - 1
                        IEnd_Ii = DTLines_W.Columns.Count - 1
                        For I = 0 To IEnd_I
                            strItem = "" : strInsert = ""
                            For Ii = 0 To IEnd_Ii
                                stritem2 = DTLines_W.Columns(Ii).ColumnName
                                Select Case stritem2
                                    Case "AutoNo", "W_No"

                                    Case "D_No"
                                        strItem += ", " & stritem2
                                        strInsert += ", " & WDNo.ToString
                                    Case Else
                                        If "" = DTLines_W.Rows(I).Item(Ii).ToString Then
                                        Else
                                            strItem += ", " & stritem2
                                            Select Case DTLines_W.Columns(Ii).DataType.Name
                                                Case "String"
                                                    strInsert += ", '" & DTLines_W.Rows(I).Item(Ii).ToString.Replace("'", "''") & "'"
                                                Case "DateTime", "Date"
                                                    strInsert += ", #" & DTLines_W.Rows(I).Item(Ii).ToString & "#"
                                                Case Else
                                                    strInsert += ", " & DTLines_W.Rows(I).Item(Ii).ToString
                                            End Select
                                        End If
                                End Select
                            Next

                            PD_command_DATA.CommandText = "INSERT INTO DMDataLines (" & strItem.Substring(1) & " ) Values(" & strInsert.Substring(1) & ")"
                            PD_command_DATA.ExecuteNonQuery()
                        Next
                    End If
                End If
                '
            End If

            Try

                ' DigitDataLines is kept like DigitData and seeded with the new D_No and L_No 1.
                ' It is widened only from the work lines copied above; DTLines_W is created empty
                ' at the start of this block, so its row count decides.
                If Not PF_TABLEEXISTS("DigitDataLines", 0, Nothing, True) Then
                    PD_command_DATA.CommandText = "Select * Into DigitDataLines From DMDataLines Where AutoNo Is Null"
                    PD_command_DATA.ExecuteNonQuery()
                    PD_command_DATA.CommandText = "Insert Into DigitDataLines ( D_No, L_No ) values ( " & WDNo.ToString & ", 1 )"
                    PD_command_DATA.ExecuteNonQuery()
                End If
                '
                If Not DTLines_W Is Nothing Then
                    If DTLines_W.Rows.Count > 0 Then
                        PD_SQLWORK = "Select * From DigitDataLines"
                        DaD = New OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
                        CmB = New OleDbCommandBuilder(DaD)
                        DaT = New DataTable
                        DaD.Fill(DaT)
                        With DTLines_W
                            IEnd_I = .Rows.Count - 1
                            IEnd_Ii = .Columns.Count - 1
                            For I = 0 To IEnd_I

                                For Ii = 0 To IEnd_Ii
                                    If .Rows(I).Item(Ii) Is DBNull.Value Then
                                    Else
                                        stritem2 = .Columns(Ii).ColumnName
                                        Select Case stritem2
                                            Case "AutoNo", "W_No"
                                            Case "D_No", "L_No"

                                                If DirectCast(DaT.Rows(0).Item(stritem2), Integer) < DirectCast(.Rows(I).Item(Ii), Integer) Then
                                                    DaT.Rows(0).Item(stritem2) = .Rows(I).Item(Ii)
                                                End If
                                            Case Else
                                                If DaT.Rows(0).Item(stritem2) Is DBNull.Value Then
                                                    DaT.Rows(0).Item(stritem2) = .Rows(I).Item(Ii)
                                                Else
                                                    Select Case .Columns(Ii).DataType.Name
                                                        Case "String"
                                                            If P_SJis.GetByteCount(DaT.Rows(0).Item(stritem2).ToString) < P_SJis.GetByteCount(.Rows(I).Item(Ii).ToString) Then
                                                                DaT.Rows(0).Item(stritem2) = .Rows(I).Item(Ii)
                                                            End If
                                                        Case "DateTime", "Date"
                                                            If DirectCast(DaT.Rows(0).Item(stritem2), Date) < DirectCast(.Rows(I).Item(Ii), Date) Then
                                                                DaT.Rows(0).Item(stritem2) = .Rows(I).Item(Ii)
                                                            End If
                                                        Case "Boolean"
                                                        Case Else
                                                            If DirectCast(DaT.Rows(0).Item(stritem2), Double) < DirectCast(.Rows(I).Item(Ii), Double) Then
                                                                DaT.Rows(0).Item(stritem2) = .Rows(I).Item(Ii)
                                                            End If
                                                    End Select
                                                End If
                                        End Select

                                    End If
                                Next Ii

                            Next I
                        End With
                        DaT.Rows(0).EndEdit()
                        DaD.Update(DaT)
                        DTLines_W = Nothing
                    End If
                End If

            Catch ex As Exception


            End Try

        End If
        '
        If PD_connection_DATA.State = ConnectionState.Open Then PD_connection_DATA.Close()

        ' With sSaveComplet set, the user gets an EditEnd or AddEnd confirmation; the status line
        ' is cleared either way.
        If Not WAddNew Then
            If PD_SYSTEM_SETTING.sSaveComplet Then
                PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function" + PF_XMLSTRING_INDEX("SearchStandard"), "Item" + PF_XMLSTRING_INDEX("Save"), "MsgBox" + PF_XMLSTRING_INDEX("EditEnd"), , , , , , )
            End If
        Else
            If PD_SYSTEM_SETTING.sSaveComplet Then
                PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function" + PF_XMLSTRING_INDEX("SearchStandard"), "Item" + PF_XMLSTRING_INDEX("Save"), "MsgBox" + PF_XMLSTRING_INDEX("AddEnd"), , , , , , )
            End If
        End If
        PS_SETSTATUS(0, Nothing)
    End Sub
    ''' <summary>
    ''' Writes the lines, opens FRFind, and closes both this form and its owner: FRReserve for that
    ''' owner name, FRCard for any other.
    ''' </summary>
    Private Sub SRetSearch()
        SRetUpdate()
        FRFind.Show()
        Close()
        Dispose()
        Select Case CustomOwnerName
            Case "FRReserve"
                FRReserve.Close()
                FRReserve.Dispose()
            Case Else
                FRCard.Close()
                FRCard.Dispose()
        End Select

    End Sub
    ''' <summary>
    ''' Opens the print dialog for the current record. Under MS0101 it prints from the card's work
    ''' row or from the owner grid's current reserve row. Other menu codes fetch the single record
    ''' by AutoNo from DHData, DMData or DWData and print index 0. This form stays disabled until
    ''' the dialog enables it again.
    ''' </summary>
    Private Sub SRetPrintMenu()
        If Not PF_LAYOUTLISTCHECK("Form") Then
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "DrPrintMenu", "Form", "MsgBox" & PF_XMLSTRING_INDEX("NotFormList"))
            Exit Sub
        End If
        Dim DrPrint As New DrPrintMenu
        Dim IIndex As Integer
        Dim SsqlWork As String = Nothing
        PD_DATATABLE_PRINTMENU = New DataTable
        PS_PRINTMENUSET("Single")

        Select Case PD_SYORI.sMenuRet
            Case "MS0101"
                '   印刷関連
                Try
                    If CustomOwnerName = "FRCard" Then
                        SCardFormUp()
                        PD_DATATABLE_PRINT = New DataTable
                        ' PD_DATATABLE_PRINT then refers to the work table itself, not a copy, so
                        ' the dialog reads the values SCardFormUp has just written; the New table
                        ' created just before is replaced.
                        PD_DATATABLE_PRINT = PD_DATATABLE_WORK
                        PS_PRINTFIELDID()
                        With DrPrint
                            .CS_IndexStart = PD_SYORI.sCurrentRow
                            .CS_IndexEnd = PD_SYORI.sCurrentRow
                            .CS_OwnerForm = Me
                            .CS_Syori = "Search"
                            .CS_OwnerName = Me.Name
                            ' Each optional system field is read from the printed row: the layout
                            ' name, the page count (empty gives 1 page), CS_NinusiNo only when the
                            ' value is numeric, and CS_NinusiCD from the column that
                            ' sNinusiCDField names after its first character, so "XF010" reads
                            ' column "F010".
                            If Not "" = PD_SYSTEM_SETTING.sPrintLayoutName Then
                                .CS_LayoutName = PD_DATATABLE_PRINT.Rows(PD_SYORI.sCurrentRow).Item(PD_SYSTEM_SETTING.sPrintLayoutName).ToString
                            End If
                            If Not "" = PD_SYSTEM_SETTING.sPrintPagesField Then
                                If "" = PD_DATATABLE_PRINT.Rows(PD_SYORI.sCurrentRow).Item(PD_SYSTEM_SETTING.sPrintPagesField).ToString Then
                                    .CS_PrintPage = 1
                                Else
                                    .CS_PrintPage = PD_DATATABLE_PRINT.Rows(PD_SYORI.sCurrentRow).Item(PD_SYSTEM_SETTING.sPrintPagesField).ToString()
                                End If
                            End If
                            If Not "" = PD_SYSTEM_SETTING.sNinusiNoField Then
                                If IsNumeric(PD_DATATABLE_PRINT.Rows(PD_SYORI.sCurrentRow).Item(PD_SYSTEM_SETTING.sNinusiNoField)) Then
                                    .CS_NinusiNo = PD_DATATABLE_PRINT.Rows(PD_SYORI.sCurrentRow).Item(PD_SYSTEM_SETTING.sNinusiNoField).ToString
                                End If
                            End If
                            If Not "" = PD_SYSTEM_SETTING.sNinusiCDField Then
                                .CS_NinusiCD = PD_DATATABLE_PRINT.Rows(PD_SYORI.sCurrentRow).Item(Mid(PD_SYSTEM_SETTING.sNinusiCDField, 2)).ToString
                            End If
                        End With
                        Me.Enabled = False
                        DrPrint.MdiParent = FMMain
                        DrPrint.Show()
                    Else
                        Dim ISearchRow As Integer = 0
                        ' The grid's current row index is used directly as the
                        ' PD_DATATABLE_RESERVE row index, so the grid and the table must be in the
                        ' same order.
                        Dim grd As CS_DATAGRIDVIEW = CType(CustomOwnerForm.Controls("gridData"), CS_DATAGRIDVIEW)
                        ISearchRow = grd.CurrentRow.Index
                        grd = Nothing
                        PS_PRINTFIELDID()
                        PD_DATATABLE_PRINT = New DataTable
                        PD_DATATABLE_PRINT = PD_DATATABLE_RESERVE
                        With DrPrint
                            .CS_IndexStart = ISearchRow
                            .CS_IndexEnd = ISearchRow
                            .CS_OwnerForm = Me
                            .CS_Syori = "Search"
                            .CS_OwnerName = Me.Name

                            If Not "" = PD_SYSTEM_SETTING.sPrintLayoutName Then

                                .CS_LayoutName = PD_DATATABLE_PRINT.Rows(ISearchRow).Item(PD_SYSTEM_SETTING.sPrintLayoutName).ToString
                            End If

                            If Not "" = PD_SYSTEM_SETTING.sPrintPagesField Then
                                If "" = PD_DATATABLE_PRINT.Rows(ISearchRow).Item(PD_SYSTEM_SETTING.sPrintPagesField).ToString Then
                                    .CS_PrintPage = 1
                                Else
                                    .CS_PrintPage = PD_DATATABLE_PRINT.Rows(ISearchRow).Item(PD_SYSTEM_SETTING.sPrintPagesField).ToString()
                                End If
                            End If
                            If Not "" = PD_SYSTEM_SETTING.sNinusiNoField Then
                                If IsNumeric(PD_DATATABLE_PRINT.Rows(ISearchRow).Item(PD_SYSTEM_SETTING.sNinusiNoField)) Then
                                    .CS_NinusiNo = PD_DATATABLE_PRINT.Rows(ISearchRow).Item(PD_SYSTEM_SETTING.sNinusiNoField).ToString
                                End If
                            End If
                            If Not "" = PD_SYSTEM_SETTING.sNinusiCDField Then
                                .CS_NinusiCD = PD_DATATABLE_PRINT.Rows(ISearchRow).Item(Mid(PD_SYSTEM_SETTING.sNinusiCDField, 2)).ToString
                            End If
                        End With
                        Me.Enabled = False
                        DrPrint.MdiParent = FMMain
                        DrPrint.Show()
                    End If
                Catch ex As Exception
                    MsgBox("単印刷処理エラー(" & Me.Name & ") " + Err.Description)
                End Try
            Case "MS0301"
                ' IIndex is an Integer, so the AutoNo text is converted to a number here.
                IIndex = PD_DATATABLE_DATA.Rows(CustomOwnerIndex).Item("AutoNo").ToString
                SsqlWork = "DHData"

            Case "MS0401"
                IIndex = PD_DATATABLE_DATA.Rows(CustomOwnerIndex).Item("AutoNo").ToString
                SsqlWork = "DMData"
            Case Else


                If CustomOwnerForm.Name = "FRSelectBox" Then
                    IIndex = PD_DATATABLE_DATA.Rows(CustomOwnerIndex).Item("AutoNo").ToString
                Else
                    IIndex = PD_DATATABLE_WORK.Rows(CustomOwnerIndex).Item("AutoNo").ToString
                End If
                SsqlWork = "DWData"
        End Select
        '
        '
        If Not "MS0101" = PD_SYORI.sMenuRet Then
            SsqlWork = "SELECT * FROM " & SsqlWork & " WHERE AutoNo=" & IIndex
            PD_DATATABLE_PRINT = New DataTable
            ' Only MS0201 (the work database) and MS0301 and MS0401 (the data database) fill the
            ' table. The command text is set after the adapter is made, which works because the
            ' adapter reads it only when Fill runs.
            Select Case PD_SYORI.sMenuRet
                Case "MS0201"
                    PD_ADAPTER_PRINT = New OleDbDataAdapter(PD_command_WORK)
                    PD_command_WORK.CommandText = SsqlWork
                    PD_ADAPTER_PRINT.Fill(PD_DATATABLE_PRINT)
                Case "MS0301", "MS0401"
                    PDADAPTER_DATA = New OleDbDataAdapter(PD_command_DATA)
                    PD_command_DATA.CommandText = SsqlWork
                    PDADAPTER_DATA.Fill(PD_DATATABLE_PRINT)
            End Select

            PS_PRINTFIELDID()
            With DrPrint
                ' The fetched table holds just the one record, so printing starts and ends at
                ' index 0.
                .CS_IndexStart = 0
                .CS_IndexEnd = 0
                .CS_OwnerForm = Me
                .CS_Syori = "Select"
                .CS_OwnerName = Me.Name
                Try
                    If Not "" = PD_SYSTEM_SETTING.sPrintLayoutName Then
                        .CS_LayoutName = PD_DATATABLE_PRINT.Rows(0).Item(PD_SYSTEM_SETTING.sPrintLayoutName).ToString
                    End If
                    If Not "" = PD_SYSTEM_SETTING.sPrintPagesField Then
                        If "" = PD_DATATABLE_PRINT.Rows(0).Item(PD_SYSTEM_SETTING.sPrintPagesField).ToString Then
                            .CS_PrintPage = 1
                        Else
                            .CS_PrintPage = PD_DATATABLE_PRINT.Rows(0).Item(PD_SYSTEM_SETTING.sPrintPagesField).ToString()
                        End If
                    End If
                    If Not "" = PD_SYSTEM_SETTING.sNinusiNoField Then
                        If IsNumeric(PD_DATATABLE_PRINT.Rows(0).Item(PD_SYSTEM_SETTING.sNinusiNoField)) Then
                            .CS_NinusiNo = PD_DATATABLE_PRINT.Rows(0).Item(PD_SYSTEM_SETTING.sNinusiNoField).ToString
                        End If
                    End If
                    If Not "" = PD_SYSTEM_SETTING.sNinusiCDField Then
                        .CS_NinusiCD = PD_DATATABLE_PRINT.Rows(0).Item(Mid(PD_SYSTEM_SETTING.sNinusiCDField, 2)).ToString
                    End If
                Catch ex As Exception
                    MsgBox("単印刷処理エラー/" + Err.Description)
                End Try

            End With
            Me.Enabled = False
            DrPrint.MdiParent = FMMain
            DrPrint.Show()
            '
        End If
        '
    End Sub
    ''' <summary>
    ''' Copies the owner card's top-level text boxes and combos into the work row at
    ''' PD_SYORI.sCurrentRow. Each control's Tag is its PD_CARD_CONTROL index, whose sDATANO names
    ''' the column: 0 is D_No, 501 is W_No, and any other number n is "F" plus n in three digits, so
    ''' 7 writes F007. The first failure, such as sCurrentRow -1 on a new record, shows a message
    ''' and leaves the remaining controls uncopied.
    ''' </summary>
    Private Sub SCardFormUp()
        Dim Ictlno As Integer = 0
        Dim ICrow As Integer = 0
        Dim sCol As String
        Try
            Ictlno = 0
            ICrow = PD_SYORI.sCurrentRow
            For Each c As Control In CustomOwnerForm.Controls

                If TypeOf c Is CS_MaxByteTextBox Then
                    With CType(c, CS_MaxByteTextBox)

                        Ictlno = PD_CARD_CONTROL(.Tag).sDATANO   '  配列のデータNo代入
                        Select Case Ictlno
                            Case 0
                                sCol = "D_No"
                            Case 501
                                sCol = "W_No"
                            Case Else
                                '   データ追加処理
                                sCol = "F" & Ictlno.ToString("000")
                        End Select
                        '
                        '   データ追加処理
                        '
                        If .Name.PadRight(5).Substring(0, 5) = "check" Then
                            ' Text boxes whose names start with "check" act as check boxes: any
                            ' text stores True and empty text stores False.
                            If .Text = "" Then
                                PD_DATATABLE_WORK.Rows(ICrow).Item(sCol) = False
                            Else
                                PD_DATATABLE_WORK.Rows(ICrow).Item(sCol) = True
                            End If
                        Else
                            ' Other empty text stores DBNull. Numeric text in a non-string column
                            ' is stored as a Double, and everything else as text.
                            If .Text = "" Then
                                PD_DATATABLE_WORK.Rows(ICrow).Item(sCol) = DBNull.Value
                            ElseIf PD_DATATABLE_WORK.Columns(sCol).DataType IsNot GetType(String) AndAlso IsNumeric(.Text) Then
                                ' A number shown in its format (3,702) goes into a number column as its value.
                                PD_DATATABLE_WORK.Rows(ICrow).Item(sCol) = CDbl(.Text)
                            Else
                                PD_DATATABLE_WORK.Rows(ICrow).Item(sCol) = .Text
                            End If
                        End If

                    End With
                ElseIf TypeOf c Is ComboBox Then
                    With CType(c, ComboBox)
                        Ictlno = PD_CARD_CONTROL(.Tag).sDATANO   '  配列のデータNo代入
                        '   データ追加処理
                        Select Case Ictlno
                            Case 0
                                sCol = "D_No"
                            Case 501
                                sCol = "W_No"
                            Case Else
                                '   データ追加処理
                                sCol = "F" & Ictlno.ToString("000")
                        End Select
                        ' Combo text is stored as it stands, or as DBNull when empty.
                        If .Text = "" Then
                            PD_DATATABLE_WORK.Rows(ICrow).Item(sCol) = DBNull.Value
                        Else
                            PD_DATATABLE_WORK.Rows(ICrow).Item(sCol) = .Text
                        End If
                    End With

                End If
            Next
        Catch ex As Exception
            MsgBox("更新エラー" + Err.Description)
        End Try

    End Sub

    ''' <summary>
    ''' With a print layout field configured, the lines and the card are saved into the work tables
    ''' and PD_SYORI.sMenuRet becomes MS0102; without one the form only closes. FormClosing still
    ''' writes the lines in both cases.
    ''' </summary>
    Private Sub SRetReserve()
        If PD_SYSTEM_SETTING.sPrintLayoutName = Nothing Then
        Else
            SRetUpdate()
            SCardFormUp()
            PD_SYORI.sMenuRet = "MS0102"
        End If
        Close()
        Dispose()
    End Sub
    ''' <summary>
    ''' Commits grid edits to PD_DATATABLE_LINES and writes the changes through PDADAPTER_LINES;
    ''' with no lines nothing happens. EndEdit on both the grid and the current row's DataRow is
    ''' needed so the edit in progress is included in the update.
    ''' </summary>
    Private Sub SRetUpdate()
        '   明細データある
        If Not PD_DATATABLE_LINES.Rows.Count = 0 Then
            '   表示データ取り込み
            Try
                With CType(Controls(SDGV), CS_DATAGRIDVIEW)
                    .EndEdit()
                    ' The grid's row index is used as the table's row index, which holds while the
                    ' rows are unsorted and unfiltered.
                    PD_DATATABLE_LINES.Rows(.CurrentRow.Index).EndEdit()
                End With
                ' The command builder derives the INSERT, UPDATE and DELETE commands from the
                ' adapter's SELECT. Update writes only rows with pending changes and then accepts
                ' them, so repeated calls write only later edits. A failure shows a message and
                ' leaves the unwritten changes pending.
                Dim COMB As New OleDbCommandBuilder(PDADAPTER_LINES)
                PDADAPTER_LINES.Update(PD_DATATABLE_LINES)
                COMB.Dispose()
            Catch ex As Exception
                MsgBox("明細更新エラー(" & Me.Name & ") " + Err.Description)
            End Try

        End If

    End Sub
    ''' <summary>
    ''' Writes the lines back once more, restores the main menu items from the Load snapshot by
    ''' position, and re-enables the owner form.
    ''' </summary>
    Private Sub FRLines_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        SRetUpdate()
        If WindowState = FormWindowState.Maximized Then
            WindowState = FormWindowState.Normal
        End If
        PD_SYORI.sDblFrm = False
        Dim SWork() As String
        Dim BWork As Boolean
        For IMenu As Integer = 0 To SFncEnabled.Length - 1
            ' "Name=False" restores an item as disabled, and any other state text enables it. An
            ' empty snapshot restores nothing.
            SWork = SFncEnabled(IMenu).Split("=")
            If "False" = SWork(1) Then
                BWork = False
            Else
                BWork = True
            End If
            FMMain.FncMenu.Items(IMenu).Enabled = BWork
        Next
        CustomOwnerForm.Enabled = True

    End Sub

End Class
