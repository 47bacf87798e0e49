' Displays the DSData work list in a grid built at load time, keeps at least 200 blank entry rows
' below the data, and runs the function-menu commands on it: master lookup, detail lines, search,
' single and bulk printing, deletion, import, and layout save or reset. Menu items reach
' FUNCTION_RET through FncMenu_Click by their Tag, and the grid events are wired in Load. State is
' shared through module globals such as PD_DATATABLE_LIST, PDADAPTER_LIST, PD_DATATABLE_PRINT,
' PD_DATATABLE_LINES, PD_SQLWORK and PD_connection_WORK, which several methods open and close
' themselves. A row receives its W_No from F_WNO when it first gets data, and its DSDataLines rows
' are keyed by that W_No.
Imports System.Data.OleDb

Public Class FRList

    ''' <summary>
    ''' List row indexes of the rows handed to the print dialog. The array is resized for every
    ''' print run.
    ''' </summary>
    Public SIDXPRINT(0) As Integer
    ''' <summary>
    ''' The grid has no field of its own. Every method finds it by this name in Me.Controls, so the
    ''' Name given in Load and this constant must stay equal.
    ''' </summary>
    Private Const CDGV As String = "DgvData"

    ''' <summary>
    ''' Builds the screen in a fixed order: MDI setup and menu first, then the grid, its columns and
    ''' data, then the handlers, and only then the autorun steps. The form stays hidden throughout,
    ''' and Me.Show is reached only when no step fails. An error jumps to the message and leaves the
    ''' form hidden.
    ''' </summary>
    Private Sub FRList_Load(sender As Object, e As EventArgs) Handles Me.Load
        On Error GoTo L1

        Me.Hide()                                           'フォーム非表示
        Me.MdiParent = FMMain                               '親フォーム
        Me.KeyPreview = True                                'キープレビューON
        Me.FormBorderStyle = Windows.Forms.FormBorderStyle.None      'ボーダースタイルなし
        Me.Dock = DockStyle.Fill                            'Fill

        ' The caption is looked up in the message XML under this form's Name, so renaming the form
        ' changes which entry is read.
        Me.Text = PF_GETXMLSTRING(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "Text")
        Me.Font = PD_FONT_LIST

        ' PF_MENUSTRIPSET fills FMMain.FncMenu for this form, and the handlers below can only be
        ' attached after the items exist.
        Call PF_MENUSTRIPSET(PD_SYSTEM_SETTING.sRunMessageXML, Me.Name, "", FMMain.FncMenu, True)

        ' Each top-level item and each of its drop-down items gets FncMenu_Click. The clicked
        ' item's Tag then picks the command in FUNCTION_RET.
        With FMMain.FncMenu
            For Each TM As ToolStripMenuItem In .Items
                AddHandler TM.Click, New System.EventHandler(AddressOf FncMenu_Click)
                For Each STM As ToolStripDropDownItem In TM.DropDownItems
                    AddHandler STM.Click, New System.EventHandler(AddressOf FncMenu_Click)
                Next
            Next
        End With
        ' FMMenu is closed while this screen is open, as by the other screens; the close shows a new one, whose Shown builds its strip.
        FMMenu.Close()
        FMMenu.Dispose()
        ' The form is sized to FMMain's client area. The Size is built from the ClientSize
        ' converted to a Point.
        Me.Size = New System.Drawing.Size(CType(FMMain.ClientSize, System.Drawing.Point))

        ' With the lines feature off, the Lines item is removed, and then every item whose Name is
        ' empty is removed, so no unnamed entries are left around it.
        If PD_SYSTEM_SETTING.sLinesCheck = False Then
            FMMain.FncMenu.Items.RemoveByKey("Lines")

            With FMMain.FncMenu
L0:
                ' After each RemoveAt the scan restarts from index 0, because the indexes behind
                ' the removed item have shifted. It ends on the first pass that finds no empty
                ' name. Items A, "", B, "" take three passes: the first removes index 1, the
                ' second removes the former index 3 (now at 2), and the third finds none.
                For r As Integer = 0 To .Items.Count - 1
                    If .Items(r).Name = "" Then
                        FMMain.FncMenu.Items.RemoveAt(r)
                        GoTo L0
                    End If
                Next
            End With
            FMMain.FncMenu.Refresh()
        End If
        PD_SQLWORK = ""

        ' The grid is added hidden and made visible only after its data is bound and its handlers
        ' are attached.
        Dim DgvData As New CS_DATAGRIDVIEW With {
            .Name = CDGV,
            .Dock = DockStyle.Fill
        }
        DgvData.Font = PD_FONT_LIST
        DgvData.Visible = False
        Me.Controls.Add(DgvData)

        ' PS_GRIDLOAD receives the new grid and the PD_DATATABLE_MASKBAS table before any data
        ' source is set.
        Call PS_GRIDLOAD(Me, CType(Me.Controls(CDGV), CS_DATAGRIDVIEW), PD_DATATABLE_MASKBAS)

        ' PDADAPTER_LIST is kept in the global because RET_CLOSE later builds its update commands
        ' from this select and writes PD_DATATABLE_LIST back through it.
        PD_SQLWORK = "Select * From DSData Order by AutoNo"
        PDADAPTER_LIST = New OleDbDataAdapter(PD_SQLWORK, PD_connection_WORK)
        PD_DATATABLE_LIST = New DataTable
        PDADAPTER_LIST.Fill(PD_DATATABLE_LIST)
        ' The blank entry rows are added to the table before binding, so the grid opens with them
        ' already below the data.
        Call NEWLINE_OPEN()

        With CType(Me.Controls(CDGV), CS_DATAGRIDVIEW)
            .DataSource = PD_DATATABLE_LIST
            ' Each handler is removed before it is added, so running this block again on the same
            ' grid still leaves exactly one subscription per event. RemoveHandler for a handler
            ' that is not attached does nothing.
            RemoveHandler .CellDoubleClick, AddressOf Me.Dgv_CellDoubleClick
            RemoveHandler .CellEnter, AddressOf Me.Dgv_CellEnter
            RemoveHandler .CellPainting, AddressOf Me.Dgv_CellPainting
            RemoveHandler .CellValidated, AddressOf Me.Dgv_CellValidated
            RemoveHandler .CellValidating, AddressOf Me.Dgv_CellValidating
            RemoveHandler .CellValueChanged, AddressOf Me.Dgv_CellValueChanged
            RemoveHandler .EditingControlShowing, AddressOf Me.Dgv_EditingControlShowing
            RemoveHandler .DataError, AddressOf Me.Dgv_DataError

            AddHandler .CellDoubleClick, AddressOf Me.Dgv_CellDoubleClick
            AddHandler .CellEnter, AddressOf Me.Dgv_CellEnter
            AddHandler .CellPainting, AddressOf Me.Dgv_CellPainting
            AddHandler .CellValidated, AddressOf Me.Dgv_CellValidated
            AddHandler .CellValidating, AddressOf Me.Dgv_CellValidating
            AddHandler .CellValueChanged, AddressOf Me.Dgv_CellValueChanged
            AddHandler .EditingControlShowing, AddressOf Me.Dgv_EditingControlShowing
            AddHandler .DataError, AddressOf Me.Dgv_DataError
        End With

        DgvData.Visible = True

        ' In autorun mode the import runs before the screen is shown, and printing and closing
        ' follow as the autorun settings ask. The close goes through FUNCTION_RET, so the form is
        ' hidden before RET_CLOSE runs.
        If PD_AUTORUN_SETTING.sAutoRun = "AUTORUN" Then
            Call RET_AUTOINPUT()
            If PD_AUTORUN_SETTING.sPrint = "ON" Then Call RET_ALLPRINT()
            If PD_AUTORUN_SETTING.sShutdown = "ON" Then Call FUNCTION_RET("Close")
        End If

        Me.Show()
        Exit Sub

L1:
        MsgBox("フォームオープン処理エラー(fRList/fRList_Load)" & vbCrLf &
                Err.Number & ":" & Err.Description, MsgBoxStyle.OkOnly, "楽送")
    End Sub

    Private Sub FRList_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        If Me.IsDisposed Then Exit Sub ' Mono raises Shown inside Show, also after the autorun close; .NET posts it and drops it.
        ' After loading, the form is activated, the grid takes focus, and every row is recolored
        ' from its PrintCheck value.
        Me.Activate()
        CType(Me.Controls(CDGV), DataGridView).Focus()
        Call SFORECOLOR(-1)
    End Sub

#Region "データグリッド"

    ''' <summary>
    ''' A double-click on the column header row (RowIndex -1) does nothing. Otherwise the column of
    ''' the current cell, not e.ColumnIndex, decides: PrintCheck toggles the print mark, and any
    ''' other column opens the search dialogs.
    ''' </summary>
    Private Sub Dgv_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs)
        On Error GoTo L0
        If e.RowIndex = -1 Then Exit Sub
        With CType(Me.Controls(CDGV), DataGridView)
            If .Columns(.CurrentCell.ColumnIndex).Name = "PrintCheck" Then
                Call PRINTCHECK()
            Else
                Call RET_SEARCH()
            End If
        End With
        Exit Sub
L0:
        MsgBox("データグリッドダブルクリック処理エラー(fRList/Dgv_CellDoubleClick)" & vbCrLf &
                Err.Number & ":" & Err.Description, MsgBoxStyle.OkOnly, "楽送")
    End Sub

    ''' <summary>
    ''' Runs when a cell is entered. It records the row in PD_SYORI.sCurrentRow, starts editing at
    ''' once, sets the grid's IME mode from the column's card-control entry, and may open the
    ''' reference dialog. The column's Tag is used as the index into PD_CARD_CONTROL, so every grid
    ''' column needs a numeric Tag; a missing one ends at the error message.
    ''' </summary>
    Private Sub Dgv_CellEnter(sender As Object, e As DataGridViewCellEventArgs)
        On Error GoTo L19
        If TypeOf sender Is DataGridView = False Then Exit Sub

        PD_SYORI.sCurrentRow = e.RowIndex
        With CType(sender, DataGridView)
            .BeginEdit(False)
            Dim ix As Integer = .Columns(.CurrentCell.ColumnIndex).Tag

            ' The numeric code and its text name select the same mode. Any unlisted value, an
            ' empty one included, switches the IME off.
            Select Case PD_CARD_CONTROL(ix).sIMEMODE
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

            ' The chosen mode is also passed, with the grid's window handle, to PS_CHANGEIMEMODE.
            Call PS_CHANGEIMEMODE(.Handle, .ImeMode, True)

            ' While PD_SYORI.sReferenceOpen is set, entering a cell opens no further reference
            ' dialog. The IME setting above still applies.
            If PD_SYORI.sReferenceOpen = True Then Exit Sub
            '　サジェスト                                     'コードアシスト
            Select Case Strings.Left(PD_CARD_CONTROL(ix).sINPUTSUPPORT, 1)
                ' Only input-support values starting with 2 to 5 open the dialog, and the full
                ' value is handed to it as CustomSansyo. The current cell's text becomes the
                ' search text; a DBNull cell gives an empty string.
                Case "2", "3", "4", "5"
                    Dim xR As Integer = .CurrentCell.RowIndex
                    Dim xC As Integer = .CurrentCell.ColumnIndex
                    Dim strSearchText As String = .Rows(xR).Cells(xC).Value.ToString

                    Dim fDialog As DrReference = New DrReference With {
                            .CustomSansyo = PD_CARD_CONTROL(ix).sINPUTSUPPORT,
                            .CustomSearch = strSearchText,
                            .CustomRowIndex = xR,
                            .CustomOwnerForm = Me,
                            .CustomCardCheck = False,
                            .CsImeMode = CType(sender, DataGridView).ImeMode,
                            .Owner = Me
                        }
                    ' The reference dialog is modeless, so grid events keep running while it is
                    ' open.
                    ' The parent set before Show, as for FRList in FMMenu.SMenuRet.
                    fDialog.MdiParent = FMMain
                    fDialog.Show()
            End Select
        End With
        Exit Sub
L19:
        MsgBox("データグリッドセル移動処理エラー(fRList/Dgv_CellEnter)" & vbCrLf &
                Err.Number & ":" & Err.Description, MsgBoxStyle.OkOnly, "楽送")
    End Sub

    ''' <summary>
    ''' Draws 1-based row numbers into the row headers of data rows. The default header is painted
    ''' first, then the number is drawn right-aligned in the cell shrunk by 2 pixels on each side,
    ''' so grid row 0 shows "1". Setting Handled stops the grid from painting the header again over
    ''' the number. Column headers and ordinary cells keep the default painting.
    ''' </summary>
    Private Sub Dgv_CellPainting(ByVal sender As Object, ByVal e As DataGridViewCellPaintingEventArgs)
        On Error GoTo L0
        If e.ColumnIndex < 0 And e.RowIndex >= 0 Then
            e.Paint(e.ClipBounds, DataGridViewPaintParts.All)
            Dim rect As System.Drawing.Rectangle = e.CellBounds
            rect.Inflate(-2, -2)
            TextRenderer.DrawText(e.Graphics,
                                  (e.RowIndex + 1).ToString(),
                                  e.CellStyle.Font,
                                  rect,
                                  e.CellStyle.ForeColor,
                                  TextFormatFlags.Right Or TextFormatFlags.VerticalCenter)
            e.Handled = True
        End If
        Exit Sub
L0:
        MsgBox("データグリッドセル描画処理エラー(fRList/Dgv_CellPainting)" & vbCrLf &
                Err.Number & ":" & Err.Description, MsgBoxStyle.OkOnly, "楽送")
    End Sub

    ''' <summary>
    ''' Only combo columns are handled. Text typed into a combo that is not among its items is added
    ''' to the items, so the cell can hold free text, and is then written into the cell. The
    ''' print-layout column is the exception: an unknown layout name shows the error message and is
    ''' not written into the cell.
    ''' </summary>
    Private Sub Dgv_CellValidating(sender As Object, e As DataGridViewCellValidatingEventArgs)
        On Error GoTo L0
        Dim DgvData As DataGridView = sender

        If TypeOf DgvData.Columns(e.ColumnIndex) Is System.Windows.Forms.DataGridViewComboBoxColumn Then
            Dim combo As DataGridViewComboBoxColumn = CType(DgvData.Columns(e.ColumnIndex), DataGridViewComboBoxColumn)
            If combo.Items.Contains(e.FormattedValue) = False Then
                If DgvData.Columns(e.ColumnIndex).Name.ToString = PD_SYSTEM_SETTING.sPrintLayoutName Then
                    PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function", "Item" & PF_XMLSTRING_INDEX("SinglePrint"), "MsgBox" & PF_XMLSTRING_INDEX("ErrPrintLayout"))
                    Exit Sub
                Else
                    combo.Items.Add(e.FormattedValue)
                End If
            End If
            DgvData(e.ColumnIndex, e.RowIndex).Value = e.FormattedValue
        End If
        Exit Sub
L0:
        MsgBox("データグリッドセル検査処理エラー(fRList/Dgv_CellValidating)" & vbCrLf &
                Err.Number & ":" & Err.Description, MsgBoxStyle.OkOnly, "楽送")
    End Sub

    ''' <summary>
    ''' After a cell is left, its column Tag leads to the card-control entry and then to that
    ''' entry's data number. When PF_CALCUCHECK reports that this number takes part in a
    ''' calculation, PF_FORM_CALCUl is called with row -1.
    ''' </summary>
    Private Sub Dgv_CellValidated(sender As Object, e As DataGridViewCellEventArgs)
        On Error GoTo L0
        Dim DgvData As DataGridView = sender
        ' dno first holds the card index taken from the Tag and is then overwritten with that card
        ' entry's data number.
        Dim dno As Integer = DgvData.Columns(e.ColumnIndex).Tag
        dno = PD_CARD_CONTROL(dno).sDATANO
        If PF_CALCUCHECK(dno, False) = True Then
            PF_FORM_CALCUl(Me, -1, False, Nothing)
        End If
        Exit Sub
L0:
        MsgBox("データグリッド計算処理エラー(fRList/Dgv_CellValidated)" & vbCrLf &
                Err.Number & ":" & Err.Description, MsgBoxStyle.OkOnly, "楽送")
    End Sub

    ''' <summary>
    ''' A change to D_No pulls the master record into the row through SET_MASTER. Separately, a row
    ''' still without a W_No receives a new one from F_WNO as soon as any column gets a non-empty
    ''' value, so the first value typed into a blank row numbers it. A failure in either step ends
    ''' at the error message.
    ''' </summary>
    Private Sub Dgv_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs)
        On Error GoTo L0

        With CType(sender, DataGridView)
            If .Columns(e.ColumnIndex).Name = "D_No" Then
                Call SET_MASTER(e.RowIndex)
            End If

            Dim dRow As DataRow = CType(.Rows(e.RowIndex).DataBoundItem, DataRowView).Row
            ' A DBNull W_No reads as an empty string here, which marks the row as not yet
            ' numbered.
            If dRow("W_No").ToString = "" Then
                If dRow(.Columns(e.ColumnIndex).Name).ToString <> "" Then
                    dRow("W_No") = F_WNO()
                    ' Redraws the form so the new work number shows at once.
                    Me.Refresh()
                End If
            End If
        End With

        Exit Sub
L0:

        MsgBox("データグリッドセル変更処理エラー(fRList/Dgv_CellValueChanged)" & vbCrLf &
                Err.Number & ":" & Err.Description, MsgBoxStyle.OkOnly, "楽送")
    End Sub

    ''' <summary>
    ''' Handles data errors in combo columns whose loaded value is not among the column's items. The
    ''' value, as text, is added to the items and written back, so the cell shows it. Row-header
    ''' errors (column -1) and other column types are left alone.
    ''' </summary>
    Private Sub Dgv_DataError(ByVal sender As Object, ByVal e As DataGridViewDataErrorEventArgs)
        On Error GoTo L0
        If e.ColumnIndex < 0 Then Exit Sub
        Dim DgvData As DataGridView = sender
        If TypeOf DgvData.Columns(e.ColumnIndex) Is System.Windows.Forms.DataGridViewComboBoxColumn Then
            Dim combo As DataGridViewComboBoxColumn = CType(DgvData.Columns(e.ColumnIndex), DataGridViewComboBoxColumn)
            ' A DBNull value becomes an empty string, which is then added as an item like any
            ' other text.
            Dim SetString As String = DgvData(e.ColumnIndex, e.RowIndex).Value.ToString
            If combo.Items.Contains(SetString) = False Then
                combo.Items.Add(SetString)
            End If
            DgvData(e.ColumnIndex, e.RowIndex).Value = SetString
        End If
        Exit Sub
L0:
        MsgBox("データグリッド計算処理エラー(fRList/Dgv_DataError)" & vbCrLf &
                Err.Number & ":" & Err.Description, MsgBoxStyle.OkOnly, "楽送")
    End Sub

    ''' <summary>
    ''' Switches the combo editor to DropDown so text can be typed as well as picked; CellValidating
    ''' then adds new text to the items. The KeyDown handler is detached before it is attached
    ''' because the grid can hand out the same editing control again, and a second subscription
    ''' would run the handler twice per key.
    ''' </summary>
    Private Sub Dgv_EditingControlShowing(
                                sender As Object,
                                e As DataGridViewEditingControlShowingEventArgs)
        On Error GoTo L0
        If TypeOf e.Control Is DataGridViewComboBoxEditingControl Then
            Dim DgvData As DataGridView = sender
            Dim cmb As DataGridViewComboBoxEditingControl = e.Control
            RemoveHandler cmb.KeyDown, AddressOf Me.Dgv_EditingControl_KeyDown
            cmb.DropDownStyle = ComboBoxStyle.DropDown
            AddHandler cmb.KeyDown, AddressOf Me.Dgv_EditingControl_KeyDown
        End If

        Exit Sub
L0:
        MsgBox("データグリッドコントロールカスタム処理エラー(fRList/Dgv_EditingControlShowing)" & vbCrLf &
                Err.Number & ":" & Err.Description, MsgBoxStyle.OkOnly, "楽送")
    End Sub

    ''' <summary>
    ''' With the combo list closed, Up and Down move to the same column in the row above or below
    ''' instead of changing the combo's selection, and the key is consumed either way. With the list
    ''' open, the keys go to the combo as usual.
    ''' </summary>
    Private Sub Dgv_EditingControl_KeyDown(sender As Object,
                                           e As KeyEventArgs)
        On Error GoTo L0
        Dim DgvData As DataGridView = CType(Me.Controls(CDGV), DataGridView)

        Dim xC As Integer = DgvData.CurrentCell.ColumnIndex
        Dim xR As Integer = DgvData.CurrentCell.RowIndex
        Dim combo As DataGridViewComboBoxEditingControl = sender

        Select Case e.KeyCode
            Case Keys.Down
                If combo.DroppedDown = False Then
                    ' xR + 1 is compared with RowCount. With 250 rows and the last row current
                    ' (index 249), xR stays 249 and the current cell is set to itself; Up on row 0
                    ' works the same way.
                    If xR + 1 < DgvData.RowCount Then
                        xR = xR + 1
                    End If
                    e.Handled = True
                    e.SuppressKeyPress = True
                    DgvData.CurrentCell = DgvData(xC, xR)
                End If
            Case Keys.Up
                If combo.DroppedDown = False Then
                    If xR > 0 Then
                        xR = xR - 1
                    End If
                    e.Handled = True
                    e.SuppressKeyPress = True
                    DgvData.CurrentCell = DgvData(xC, xR)
                End If
        End Select
        Exit Sub
L0:
        MsgBox("データグリッドキーダウン処理エラー(fRList/Dgv_EditingControl_KeyDown)" & vbCrLf &
                Err.Number & ":" & Err.Description, MsgBoxStyle.OkOnly, "楽送")
    End Sub
#End Region

    ''' <summary>
    ''' Public so that the menu items wired in Load can reach it. A menu item without a Tag makes
    ''' ToString fail and shows the error message.
    ''' </summary>
    Public Sub FncMenu_Click(Sender As Object, e As EventArgs)
        On Error GoTo L0
        Call FUNCTION_RET(CType(Sender, ToolStripMenuItem).Tag.ToString)
        Exit Sub
L0:
        MsgBox("メニュークリック処理エラー(fRList/FncMenu_Click)" & vbCrLf &
                Err.Number & ":" & Err.Description, MsgBoxStyle.OkOnly, "楽送")
    End Sub

    ''' <summary>
    ''' Maps a command name to its routine. "Update" and any name not listed do nothing. "Close"
    ''' hides the form before RET_CLOSE writes the data and leaves.
    ''' </summary>
    Private Sub FUNCTION_RET(Optional strRetSyori As String = Nothing)
        On Error GoTo L23

        Select Case strRetSyori
            Case "AutoInput"
                Call RET_AUTOINPUT()

            Case "DataInput"
                Call RET_DATAINPUT()

            Case "Update"

            Case "Delete"
                Call RET_DELETE()

            Case "Lines"
                Call RET_LINES()

            Case "Search"
                Call RET_SEARCH()

            Case "SinglePrint"
                Call RET_SINGLEPRINT()

            Case "AllPrint"
                Call RET_ALLPRINT()

            Case "Close"
                Me.Hide()
                Call RET_CLOSE()

            Case "LayoutSave"
                Call RET_LAYOUTSAVE()

            Case "LayoutReset"
                Call RET_LAYOUTRESET()

        End Select
        Exit Sub

L23:
        MsgBox("処理指定エラー(fRList/S_FUNCTION_RET)" & vbCrLf &
                Err.Number & ":" & Err.Description, MsgBoxStyle.OkOnly, "楽送")
    End Sub

#Region "印刷メニュー"

    ''' <summary>
    ''' Prints the current row alone. The pending edit is committed first and the print-menu data is
    ''' prepared. The row is copied to PD_DATATABLE_PRINT only when it has a W_No and no PrintCheck
    ''' mark. An empty copy or a missing layout value ends with a message, and any failure inside
    ''' the second Try shows the single-print error message instead of the dialog.
    ''' </summary>
    Private Sub RET_SINGLEPRINT()
        With CType(Me.Controls(CDGV), CS_DATAGRIDVIEW)
            Try
                ' A value typed into a combo cell is committed by moving the current cell to the
                ' next column, or to the previous one on the last column, and back again, which
                ' runs the validation handlers above. Errors from this step are ignored.
                If TypeOf .Columns(.CurrentCell.ColumnIndex) Is DataGridViewComboBoxColumn Then
                    Dim ix As Integer = .CurrentCell.ColumnIndex
                    If ix + 1 < .Columns.Count Then
                        .CurrentCell = .Rows(.CurrentCell.RowIndex).Cells(ix + 1)
                    Else
                        .CurrentCell = .Rows(.CurrentCell.RowIndex).Cells(ix - 1)
                    End If
                    .CurrentCell = .Rows(.CurrentCell.RowIndex).Cells(ix)
                End If
            Catch ex As Exception
            End Try

            ' Both the grid edit and the bound DataRow's edit are ended, so the row's values are
            ' final before it is copied.
            .EndEdit()
            If 0 <= .CurrentRow.Index Then
                CType(.CurrentRow.DataBoundItem, DataRowView).Row.EndEdit()
            End If

        End With

        ' Without a single-print layout list there is nothing to print with, so the message is
        ' shown and the dialog is not opened.
        If PF_LAYOUTLISTCHECK("Single") = False Then
            Call PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "DrPrintMenu", "Form", "MsgBox" & PF_XMLSTRING_INDEX("NotFormList"))
            Exit Sub
        End If

        PD_DATATABLE_PRINTMENU = New DataTable
        Call PS_PRINTMENUSET("Single")

        Call PS_PRINTMEMORYSET()
        'フォントを取得する
        Dim oFonts As New System.Drawing.Text.InstalledFontCollection
        Dim ffAry As System.Drawing.FontFamily() = oFonts.Families

        'フォント名を追加
        PD_FONTARRAY = New ArrayList()
        Dim i As Integer = 0
        For Each ff As System.Drawing.FontFamily In ffAry
            PD_FONTARRAY.Add(ff.Name)
        Next
        PD_FONTNOTHING = ""

        Dim DrPrints As New DrPrintMenuSimp            'プリントドラフト
        Dim xGRIDNAME As String
        xGRIDNAME = Nothing
        Dim iRow As Integer = 0

        Try
            With CType(Me.Controls(CDGV), DataGridView)
                PD_DATATABLE_PRINT = CType(.DataSource, DataTable)
                ' iRow is the row's position in PD_DATATABLE_LIST, which differs from the grid
                ' index when the grid is sorted. The copy below uses the table position.
                iRow = PD_DATATABLE_LIST.Rows.IndexOf(CType(.CurrentRow.DataBoundItem, DataRowView).Row)
                PD_SYORI.sCurrentRow = .CurrentRow.Index
            End With

            DrPrints.customIndexStart = 0
            DrPrints.customIndexEnd = 0
            DrPrints.customOwnerForm = Me
            PD_DATATABLE_PRINT = New DataTable
            ' Clone takes the list's columns without its rows, so the print table starts empty
            ' with the same schema.
            PD_DATATABLE_PRINT = PD_DATATABLE_LIST.Clone

            Array.Resize(SIDXPRINT, 1)
            '作業番号がINかつ印刷チェック,がない時
            If PD_DATATABLE_LIST.Rows(iRow).Item("W_No").ToString <> "" And
               PD_DATATABLE_LIST.Rows(iRow).Item("PrintCheck").ToString = "" Then
                PD_DATATABLE_PRINT.ImportRow(PD_DATATABLE_LIST.Rows(iRow))
                ' SIDXPRINT(0) gives the print dialog the list index of the row being printed.
                SIDXPRINT(0) = iRow
            End If
            ' sCurrentRow is set to 0, the position of the one copied row in PD_DATATABLE_PRINT.
            PD_SYORI.sCurrentRow = 0

            DrPrints.customIndexPrint = SIDXPRINT

            If PD_DATATABLE_PRINT.Rows.Count = 0 Then
                Call PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function", "Item" & PF_XMLSTRING_INDEX("SinglePrint"), "MsgBox" & PF_XMLSTRING_INDEX("ErrNoData"))
                Exit Sub
            End If
            ' With a layout column configured, a row whose layout value is empty cannot be
            ' printed.
            If "" <> PD_SYSTEM_SETTING.sPrintLayoutName Then
                If PD_DATATABLE_PRINT.Rows(0).Item(PD_SYSTEM_SETTING.sPrintLayoutName).ToString = "" Then
                    Call PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function", "Item" & PF_XMLSTRING_INDEX("SinglePrint"), "MsgBox" & PF_XMLSTRING_INDEX("ErrPrintLayout"))
                    Exit Sub
                End If
            End If
            PD_DATATABLE_LINES = New DataTable
            ' With detail lines on, the current row's lines are first brought up to the configured
            ' count. PD_DATATABLE_LINES is then loaded with the AutoNo of each line of the printed
            ' W_No, in L_No order.
            If PD_SYSTEM_SETTING.sLinesCheck = True Then
                Call RET_LINESDATAUP()
                Dim sMask As String = "AutoNo,W_No,D_No,L_No"
                For Ix As Integer = 0 To PD_DATATABLE_MASKDBL.Rows.Count - 1
                    If sMask <> "" Then sMask = sMask & ","
                    sMask = sMask & "F" & DirectCast(PD_DATATABLE_MASKDBL.Rows(Ix).Item("F_No"), Integer).ToString("000")
                Next
                PD_SQLWORK = "Select AutoNo From DSDataLines Where W_No=" & PD_DATATABLE_PRINT.Rows(0).Item("W_No").ToString & " Order By L_No"
                PDADAPTER_LINES = New OleDbDataAdapter(PD_SQLWORK, PD_connection_WORK)
                PDADAPTER_LINES.Fill(PD_DATATABLE_LINES)
            End If

            '	印刷のカスタムプロパティにプリントフィールドデータセット
            Call PS_PRINTFIELDID()

            DrPrints.customSyori = "Single"
            DrPrints.customOwnerName = Me.Name
            If "" <> PD_SYSTEM_SETTING.sPrintLayoutName Then
                DrPrints.customLayoutName = PD_DATATABLE_PRINT.Rows(0).Item(PD_SYSTEM_SETTING.sPrintLayoutName).ToString
            End If
            ' A numeric value in the pages field sets the page count. A non-numeric or empty value
            ' leaves the dialog's own value.
            If "" <> PD_SYSTEM_SETTING.sPrintPagesField Then
                If IsNumeric(PD_DATATABLE_PRINT.Rows(0).Item(PD_SYSTEM_SETTING.sPrintPagesField).ToString) Then
                    DrPrints.customPrintPage = CInt(PD_DATATABLE_PRINT.Rows(0).Item(PD_SYSTEM_SETTING.sPrintPagesField).ToString)
                End If
            End If
            If "" <> PD_SYSTEM_SETTING.sNinusiNoField Then
                If IsNumeric(PD_DATATABLE_PRINT.Rows(0).Item(PD_SYSTEM_SETTING.sNinusiNoField)) Then
                    DrPrints.customNinusiNo = CInt(PD_DATATABLE_PRINT.Rows(0).Item(PD_SYSTEM_SETTING.sNinusiNoField).ToString)
                End If
            End If
            If "" <> PD_SYSTEM_SETTING.sNinusiCDField Then
                ' Mid from position 2 drops the first character of the setting to get the column
                ' name, so a setting of "XCode" reads column "Code".
                DrPrints.customNinusiCD = PD_DATATABLE_PRINT.Rows(0).Item(Mid(PD_SYSTEM_SETTING.sNinusiCDField, 2)).ToString
            End If

            DrPrints.ShowDialog()   '印刷
            ' After the dialog closes, the current row is recolored from its PrintCheck value.
            Call SFORECOLOR(CType(Me.Controls(CDGV), DataGridView).CurrentRow.Index)

        Catch ex As Exception
            Call PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "DrPrintMenu", "Form", "MsgBox" & PF_XMLSTRING_INDEX("ErrSinglePrint"))
        End Try
    End Sub

    ''' <summary>
    ''' Prints every eligible row, or the selected ones, through one dialog. PRINTDATA fills
    ''' PD_DATATABLE_PRINT and SIDXPRINT. The run stops with a message when no row qualifies or when
    ''' any row lacks a layout name. Lines are prepared for the grid's current row only, and the
    ''' total page count is computed before the dialog opens.
    ''' </summary>
    Private Function RET_ALLPRINT() As Boolean
        If PF_LAYOUTLISTCHECK("All") = False Then
            Call PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "DrPrintMenu", "Form", "MsgBox" & PF_XMLSTRING_INDEX("NotFormList"))
            Return False
        End If

        With CType(Me.Controls(CDGV), CS_DATAGRIDVIEW)
            PD_DATATABLE_PRINTMENU = New DataTable
            Call PS_PRINTMENUSET("All")
            Call PS_PRINTMEMORYSET()

            'フォントを取得する
            Dim oFonts As New System.Drawing.Text.InstalledFontCollection
            Dim ffAry As System.Drawing.FontFamily() = oFonts.Families

            'フォント名を追加
            PD_FONTARRAY = New ArrayList()
            For Each ff As System.Drawing.FontFamily In ffAry
                PD_FONTARRAY.Add(ff.Name)
            Next
            PD_FONTNOTHING = ""
            Call PRINTDATA()

            If PD_DATATABLE_PRINT.Rows.Count = 0 Then
                Call PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function", "Item" & PF_XMLSTRING_INDEX("AllPrint"), "MsgBox" & PF_XMLSTRING_INDEX("ErrNoData"))
                Exit Function
            End If
            If "" <> PD_SYSTEM_SETTING.sPrintLayoutName Then
                Dim xrowSel() As DataRow
                ' The filter picks rows whose layout column is empty or null, and a single such
                ' row stops the whole run.
                xrowSel = PD_DATATABLE_PRINT.Select(PD_SYSTEM_SETTING.sPrintLayoutName & " = '' Or " & PD_SYSTEM_SETTING.sPrintLayoutName & " IS NULL")
                If 0 < xrowSel.Length Then
                    Call PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function", "Item" & PF_XMLSTRING_INDEX("SinglePrint"), "MsgBox" & PF_XMLSTRING_INDEX("ErrPrintLayout"))
                    Exit Function
                End If
            End If

            ' Both line calls work on the grid's current row, not on each printed row.
            Call RET_LINESDATAUP()
            Call RET_LINETABLEPRINT()
            '	印刷のカスタムプロパティにプリントフィールドデータセット
            Call PS_PRINTFIELDID()

            '印刷へ 
            Dim DrPrints As New DrPrintMenuSimp            'プリントドラフト
            Try
                DrPrints.customIndexStart = 0
                ' The empty case has already returned, so the end index is at least 0.
                DrPrints.customIndexEnd = PD_DATATABLE_PRINT.Rows.Count - 1
                ' Total pages: without a pages field each row counts as one page. With the field,
                ' the row values are summed and an empty value counts as 1, so "", "3" and "2"
                ' give 6. If the field is missing from the table, the row count is used. A
                ' non-numeric value throws in CInt, and the Catch then reports it instead of the dialog.
                If PD_SYSTEM_SETTING.sPrintPagesField = "" Then
                    DrPrints.CS_TOTALPAGE = PD_DATATABLE_PRINT.Rows.Count
                Else
                    If PD_DATATABLE_PRINT.Columns.Contains(PD_SYSTEM_SETTING.sPrintPagesField) = True Then
                        Dim Ipages As Integer = 0
                        Application.DoEvents()
                        For irow As Integer = 0 To PD_DATATABLE_PRINT.Rows.Count - 1
                            If PD_DATATABLE_PRINT.Rows(irow).Item(PD_SYSTEM_SETTING.sPrintPagesField).ToString = "" Then
                                Ipages = Ipages + 1
                            Else
                                Ipages = Ipages + CInt(PD_DATATABLE_PRINT.Rows(irow).Item(PD_SYSTEM_SETTING.sPrintPagesField).ToString)
                            End If
                        Next irow
                        DrPrints.CS_TOTALPAGE = Ipages
                    Else
                        DrPrints.CS_TOTALPAGE = PD_DATATABLE_PRINT.Rows.Count
                    End If
                End If

                DrPrints.customOwnerForm = Me
                DrPrints.customSyori = "All"
                DrPrints.customOwnerName = Me.Name
                DrPrints.customNinusiNo = -1
                ' SIDXPRINT is passed as PRINTDATA left it: the list indexes of the selected rows,
                ' or an empty array when no selection was used.
                DrPrints.customIndexPrint = SIDXPRINT

                DrPrints.ShowDialog()   '印刷
                ' All rows are recolored afterwards.
                Call SFORECOLOR(-1)

            Catch ex As Exception
                MsgBox("全件印刷処理エラー(fRList/RET_ALLPRINT)" & vbCrLf & ex.Message, MsgBoxStyle.OkOnly, "楽送")
            End Try
        End With
    End Function

    ''' <summary>
    ''' Deletes the selected rows, or the current row when none is selected, after a confirmation. A
    ''' row is not removed from the table: every column except AutoNo is set to DBNull, so it stays
    ''' in place as a blank row. When DSDataLines exists, its rows for the row's W_No are deleted
    ''' first. NEWLINE then tops the blank rows back up.
    ''' </summary>
    Private Sub RET_DELETE()

        If MsgBoxResult.No = PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function", "Item" & PF_XMLSTRING_INDEX("Delete"), "MsgBox" & PF_XMLSTRING_INDEX("Run")) Then
            Exit Sub
        End If

        If PD_connection_WORK.State = ConnectionState.Closed Then PD_connection_WORK.Open()
        ' The work connection is opened before the table check and closed again at the end of this
        ' method.
        Dim lines As Boolean = PF_TABLEEXISTS("DSDataLines", 1, Nothing, True)

        Dim DgvData As CS_DATAGRIDVIEW = CType(Me.Controls(CDGV), CS_DATAGRIDVIEW)
        With DgvData
            .EndEdit() ' Mono writes the open cell's unchanged editor text back over the row blanked below.
            Dim iCount As Integer = .SelectedRows.Count
            ' With no selected rows, the loop still runs once, on the current row.
            If iCount = 0 Then iCount = 1
            ' The selected rows are visited from the last selection position to the first.
            For PI As Integer = iCount - 1 To 0 Step -1
                Dim dt As DataTable = CType(DgvData.DataSource, DataTable)
                Dim IRow As Integer = 0
                If .SelectedRows.Count = 0 Then
                    IRow = .CurrentRow.Index
                Else
                    IRow = .SelectedRows(PI).Index
                End If
                Dim dRow As DataRow = CType(.Rows(IRow).DataBoundItem, DataRowView).Row
                If lines Then
                    ' A row without a W_No has no lines to delete, so no SQL is run for it.
                    If .Rows(IRow).Cells("W_No").Value.ToString <> "" Then
                        PD_SQLWORK = "Delete * From DSDataLines Where W_No=" & .Rows(IRow).Cells("W_No").Value.ToString
                        Call PF_EXECUTENONQUERY(PD_SQLWORK, 1, True)
                    End If
                End If
                ' Blanking W_No also makes the row count as free in NEWLINE, which looks for W_No
                ' IS NULL. With 200 blank rows, deleting 3 rows gives 203 blanks, and NEWLINE adds
                ' none.
                For i As Integer = 0 To dt.Columns.Count - 1
                    Dim ColumnNameString As String = dt.Columns(i).ColumnName
                    Select Case ColumnNameString
                        Case "AutoNo"
                            Continue For
                        Case "W_No"
                            dRow(i) = DBNull.Value
                        Case Else
                            dRow(i) = DBNull.Value
                    End Select
                Next
                dRow.EndEdit()
            Next

        End With

        Call NEWLINE()
        If PD_connection_WORK.State = ConnectionState.Open Then PD_connection_WORK.Close()

    End Sub

#End Region

#Region "他"
#Region "明細横マスタ"

    ''' <summary>
    ''' Opens the detail-lines screen for the current row. It needs the lines feature on, a line
    ''' count above 0 and a W_No on the row, and returns otherwise, with a message when the W_No is
    ''' missing. The lines are first brought up to the configured count and then loaded in L_No
    ''' order for FRLines.
    ''' </summary>
    Private Sub RET_LINES()
        If PD_SYSTEM_SETTING.sLinesCheck = True Then
            If PD_SYSTEM_SETTING.sLinesCount <= 0 Then
                Exit Sub
            End If

            Call RET_LINESDATAUP()

            'WNOを求める
            Dim IWNO As Integer = 0
            With CType(Me.Controls(CDGV), CS_DATAGRIDVIEW)
                If DBNull.Value Is .Rows(.CurrentCell.RowIndex).Cells("W_No").Value Then
                    Call PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function", "Item" & PF_XMLSTRING_INDEX("Lines"), "MsgBox" & PF_XMLSTRING_INDEX("ErrW_NO"))
                    Exit Sub
                End If
                IWNO = CInt(.Rows(.CurrentCell.RowIndex).Cells("W_No").Value)
            End With

            PD_SQLWORK = "Select * From DSDataLines Where W_No=" & IWNO & " Order By L_No"
            PD_DATATABLE_LINES = New DataTable
            PDADAPTER_LINES = New OleDbDataAdapter(PD_SQLWORK, PD_connection_WORK)
            PDADAPTER_LINES.Fill(PD_DATATABLE_LINES)

            'ダブラレフラグをセット
            PintSubCol = 4
            PD_SYORI.sDblFrm = True
            Dim frmDbl As New FRLines
            'GridViewに幅をカスタムプロパティに入れる
            With CType(Me.Controls(CDGV), CS_DATAGRIDVIEW)
                ' The top of the current row's display rectangle, the column header height and the
                ' current cell's height are handed to FRLines.
                frmDbl.CustomOwnerCellTop = .GetRowDisplayRectangle(.CurrentCell.RowIndex, False).Top
                frmDbl.CustomOwnerHeadHei = .ColumnHeadersHeight
                frmDbl.CustomOwnerLineHei = .CurrentCell.Size.Height
            End With
            Try
                Me.Text = "LinesOpen"
                frmDbl.CustomOwnerName = Me.Name
                frmDbl.CustomOwnerForm = Me
                ' After FRLines closes, a menu return code of MM0101 makes this screen close as
                ' well, through RET_CLOSE.
                frmDbl.ShowDialog()
                '終了で移動マスタに戻る
                If PD_SYORI.sMenuRet = "MM0101" Then
                    Call RET_CLOSE()
                End If
            Catch ex As Exception
                Call PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "FRLines", "Form", "MsgBox" & PF_XMLSTRING_INDEX("GridOpen"))
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Fills the current row from a record found through two dialogs: dRListSearch supplies the
    ''' SQL, and dRListSelect lets the user pick a record into a detached row. The record replaces
    ''' every column except W_No, which is kept or newly assigned. With lines on, the row's lines
    ''' are replaced by the master lines for the picked D_No and padded to the configured count.
    ''' Defaults are applied afterwards.
    ''' </summary>
    Private Sub RET_SEARCH()
        'フォーカスを取得 
        With CType(Me.Controls(CDGV), CS_DATAGRIDVIEW)
            Dim intWNo As Long = 0
            Dim blnNo As Boolean

            Dim dg As New dRListSearch
            dg.StartPosition = FormStartPosition.CenterParent
            If dg.ShowDialog = Windows.Forms.DialogResult.OK Then
                .Focus()
                'データテーブルからカレント行を取得 
                Dim dt As DataTable = CType(.DataSource, DataTable)
                ' NewRow gives a row with the list's columns that is not added to the table, and
                ' the select dialog fills it.
                Dim dn As New dRListSelect With {
                    .PpStrSQL = dg.PpStrSQL,
                                .PpDataRow = dt.NewRow, 'データテーブル用にデータローを取得
                                .StartPosition = FormStartPosition.CenterParent
                            }
                If dn.ShowDialog = DialogResult.OK Then
                    .EndEdit() ' Mono writes the open cell's unchanged editor text back over the record put into the row below.
                    Dim ix As Integer = dt.Rows.IndexOf(CType(.CurrentRow.DataBoundItem, DataRowView).Row)
                    ' blnNo marks a row with no work number yet. Such a row gets one from F_WNO,
                    ' and only a row that already had one has old lines to delete.
                    If dt.Rows(ix).Item("W_No").ToString = "" Then
                        blnNo = True
                    Else
                        blnNo = False
                    End If
                    For i As Integer = 0 To dt.Columns.Count - 1
                        Dim ColumnNameString As String
                        ColumnNameString = dt.Columns(i).ColumnName
                        Select Case ColumnNameString
                            Case "W_No"
                                If (blnNo) Then
                                    intWNo = F_WNO()
                                    dt.Rows(ix)(i) = intWNo
                                Else
                                    intWNo = CLng(dt.Rows(ix)(i))
                                End If
                                Continue For
                            Case Else
                                dt.Rows(ix)(i) = dn.PpDataRow(dt.Columns(i).ColumnName)
                        End Select
                    Next

                    dt.Rows(ix).EndEdit()
                    If PD_SYSTEM_SETTING.sLinesCheck = True Then
                        Dim sMask As String = ""
                        For iy As Integer = 0 To PD_DATATABLE_MASKDBL.Rows.Count - 1
                            If sMask <> "" Then sMask = sMask & ", "
                            sMask = sMask & "F" & DirectCast(PD_DATATABLE_MASKDBL.Rows(iy).Item("F_No"), Integer).ToString("000")
                        Next
                        If blnNo = False Then
                            PD_SQLWORK = "DELETE W_No FROM DSDataLines WHERE W_No = " & intWNo & ";"
                            Call PF_EXECUTENONQUERY(PD_SQLWORK, 1, False)
                        End If
                        ' The In clause names the _work.mdb file in the work folder as the insert
                        ' target. Each line of the picked D_No in DMDataLines is copied with the
                        ' row's W_No and the mask columns listed in sMask.
                        PD_SQLWORK = "INSERT INTO DSDataLines (D_No,L_No,W_No," & sMask & ")  In '" & PD_SYSTEM_SETTING.sWorkFolder & "_work.mdb' Select D_No,L_No," & intWNo & " As W_No," & sMask & " FROM DMDataLines WHERE D_No=" & dn.PpDataRow("D_No").ToString & " Order By L_No"
                        Call PF_EXECUTENONQUERY(PD_SQLWORK, 0, False)
                        PD_SQLWORK = "Select Count(W_No) From DSDataLines Where W_No=" & intWNo
                        Dim sW As String = PF_EXECUTESCALAR(PD_SQLWORK, 1, False)
                        Dim intCnt As Integer = Int32.Parse(sW)

                        ' Missing lines are added empty. With sLinesCount 10 and 6 lines copied,
                        ' L_No 7 to 10 are inserted.
                        If intCnt < PD_SYSTEM_SETTING.sLinesCount Then
                            For Ir As Integer = intCnt + 1 To PD_SYSTEM_SETTING.sLinesCount
                                PD_SQLWORK = "INSERT INTO DSDataLines (D_No,L_No,W_No) " &
                                                "Values(" & dn.PpDataRow("D_No").ToString & "," & Ir.ToString & "," & intWNo.ToString & ")"
                                Call PF_EXECUTENONQUERY(PD_SQLWORK, 1, False)
                            Next
                        End If
                    End If
                    'if blanck, do default
                    Call PS_DATADEFAULT(dt.Rows(ix), Nothing)
                    Call PS_DEFAULTUPDATESQL_LINE(intWNo)
                    ' Moving down one row and back re-enters the current row, which runs CellEnter
                    ' again. This needs a row below the current one.
                    .CurrentCell = .Item(.CurrentCell.ColumnIndex, .CurrentCell.RowIndex + 1)
                    .CurrentCell = .Item(.CurrentCell.ColumnIndex, .CurrentCell.RowIndex - 1)
                End If
                dn.Dispose()
            End If
            dg.Dispose()
        End With
    End Sub

    ''' <summary>
    ''' Makes sure DSDataLines holds the configured number of lines for the current row's W_No and
    ''' reloads them into PD_DATATABLE_LINES. Missing lines are first taken from the master lines of
    ''' the row's D_No beyond the existing count and then padded with empty lines. Any error, such
    ''' as an empty W_No in CInt, is ignored. The work connection is closed at the end whether or
    ''' not it was open on entry.
    ''' </summary>
    Private Sub RET_LINESDATAUP()
        If PD_SYSTEM_SETTING.sLinesCheck = True Then
            Try
                If PD_connection_WORK.State = ConnectionState.Closed Then
                    PD_connection_WORK.Open()
                End If
                Dim intDno As Long
                Dim intWno As Long
                With CType(Me.Controls(CDGV), CS_DATAGRIDVIEW)
                    Dim IRow As Integer = PD_DATATABLE_LIST.Rows.IndexOf(CType(.CurrentRow.DataBoundItem, DataRowView).Row)
                    ' A row without a D_No uses 0, so no master lines match and only empty lines
                    ' are added.
                    If PD_DATATABLE_LIST.Rows(IRow).Item("D_No").ToString = "" Then
                        intDno = 0
                    Else
                        intDno = CInt(PD_DATATABLE_LIST.Rows(IRow).Item("D_No").ToString)
                    End If
                    Dim lngCnt As Integer = 0
                    intWno = CInt(PD_DATATABLE_LIST.Rows(IRow).Item("W_No").ToString())
                    PD_SQLWORK = "Select Count(W_No) as 件数 From DSDataLines Where W_No=" & PD_DATATABLE_LIST.Rows(IRow).Item("W_No").ToString()
                    lngCnt = CInt(PF_EXECUTESCALAR(PD_SQLWORK, 1, True))
                    ' With sLinesCount 10, 3 lines present and a master of 8 lines, master L_No 4
                    ' to 8 are copied, the recount gives 8, and L_No 9 and 10 are added empty.
                    If lngCnt < PD_SYSTEM_SETTING.sLinesCount Then
                        PD_SQLWORK = "INSERT INTO DSDataLines (D_No,L_No,W_No," & PD_MASKLIST_LINE & ") In '" & PD_SYSTEM_SETTING.sWorkFolder & "_work.mdb' " &
                                    "SELECT D_No,L_No," & PD_DATATABLE_LIST.Rows(IRow).Item("W_No").ToString() & " AS W_No," & PD_MASKLIST_LINE & " FROM DMDataLines WHERE D_No = " & intDno & " And L_No>" & lngCnt
                        Call PF_EXECUTENONQUERY(PD_SQLWORK, 0, False)
                    End If
                    PD_SQLWORK = "Select Count(W_No) as 件数 From DSDataLines Where W_No=" & PD_DATATABLE_LIST.Rows(IRow).Item("W_No").ToString()
                    lngCnt = CInt(PF_EXECUTESCALAR(PD_SQLWORK, 1, True))
                    If lngCnt < PD_SYSTEM_SETTING.sLinesCount Then
                        For ir As Integer = lngCnt + 1 To PD_SYSTEM_SETTING.sLinesCount
                            PD_SQLWORK = "INSERT INTO DSDataLines (D_No,L_No,W_No) " &
                                        "Values(" & intDno & "," & ir & "," & intWno & ")"
                            Call PF_EXECUTENONQUERY(PD_SQLWORK, 1, True)
                        Next
                    End If

                    ' The reload selects only the key columns and the mask columns, ordered by
                    ' L_No.
                    PD_SQLWORK = "Select AutoNo,W_NO,D_No,L_No," & PD_MASKLIST_LINE & " From DSDataLines Where W_No=" & intWno & " Order By L_No"

                    PD_DATATABLE_LINES = New DataTable
                    PDADAPTER_LINES = New OleDbDataAdapter(PD_SQLWORK, PD_connection_WORK)
                    PDADAPTER_LINES.Fill(PD_DATATABLE_LINES)
                    PintSubCol = 4

                End With
            Catch ex As Exception
            End Try
        End If
        If PD_connection_WORK.State = ConnectionState.Open Then PD_connection_WORK.Close()
    End Sub

    ''' <summary>
    ''' Loads all DSDataLines rows of the current row's W_No into PD_DATATABLE_LINES for printing.
    ''' DirectCast needs the W_No to be a boxed Integer. Any failure, a DBNull W_No included, is
    ''' ignored, and a failure before the reload leaves the previous lines table in place.
    ''' </summary>
    Private Sub RET_LINETABLEPRINT()
        If PD_SYSTEM_SETTING.sLinesCheck = True Then
            Try
                Dim intWNO As Long
                With CType(Me.Controls(CDGV), CS_DATAGRIDVIEW)
                    Dim IRow As Integer = PD_DATATABLE_LIST.Rows.IndexOf(CType(.CurrentRow.DataBoundItem, DataRowView).Row)
                    intWNO = DirectCast(PD_DATATABLE_LIST.Rows(IRow)("W_No"), Integer)
                End With
                PD_SQLWORK = "Select * From DSDataLines Where W_No=" & intWNO.ToString
                PD_DATATABLE_LINES = New DataTable
                PDADAPTER_LINES = New OleDbDataAdapter(PD_SQLWORK, PD_connection_WORK)
                PDADAPTER_LINES.Fill(PD_DATATABLE_LINES)
                PintSubCol = 4
            Catch ex As Exception
            End Try
        End If

    End Sub

    '終了　SaveChange	
    Private Sub RET_CLOSE()
        ' Saves the list and leaves the screen. In autorun the main window closes. Otherwise this
        ' form closes, and the menu is shown here unless FormClosing has already shown it.
        On Error GoTo L0
        ' Writes every pending change of the list table to DSData before leaving (the blank entry rows too, which
        ' PS_SAVE_LIST leaves out by their empty W_No).
        Dim Cb As New OleDbCommandBuilder(PDADAPTER_LIST)
        PDADAPTER_LIST.Update(PD_DATATABLE_LIST)
        If PD_AUTORUN_SETTING.sAutoRun = "AUTORUN" Then
            FMMain.Close()
            Exit Sub
        End If

        Me.Close()
        Me.Dispose()
        ' Under Mono the menu FormClosing showed (from 明細's F12) has built its strip in Shown already; built again here it
        ' lost リスト and its handlers.
        If PD_SYORI.sMenuRet = "MM0101" Then Exit Sub
        ' With any other return code the menu is handled here: the code is set to MM0101 and the
        ' function strip is set up before the menu is shown.
        PD_SYORI.sMenuRet = "MM0101"
        Call PS_FORM_FUNCTIONSET()
        FMMenu.Show()
        Exit Sub

L0:
        MsgBox("フォーム終了処理エラー(fRList/S_RET_CLOSE)" & vbCrLf &
                Err.Number & ":" & Err.Description, MsgBoxStyle.OkOnly, "楽送")

    End Sub

    ''' <summary>
    ''' Runs on every close. PS_SAVE_LIST runs first, then the window is set back to normal. Only
    ''' with return code MM0101 are the work table and adapter released, with errors ignored, and
    ''' the menu shown; RET_CLOSE checks the same code after Close so the menu is not shown a second
    ''' time.
    ''' </summary>
    Private Sub FRList_FormClosing(Sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        Call PS_SAVE_LIST()
        '一度maxを解除しないと、最小化ボタンが効かない
        Me.WindowState = FormWindowState.Normal
        If PD_SYORI.sMenuRet = "MM0101" Then
            Try
                PD_DATATABLE_WORK.Clear()
                PD_DATATABLE_WORK.Reset()
                PD_DATATABLE_WORK.Dispose()
                If Not PD_DATATABLE_WORK Is Nothing Then PD_DATATABLE_DATA = Nothing
                PD_adapter_WORK.Dispose()

            Catch ex As Exception
            End Try
            Call PS_FORM_FUNCTIONSET()
            FMMenu.Show()
        End If
    End Sub
#End Region

#Region "取込関係"
    ''' <summary>
    ''' Imports through the Drdatareadwrite dialog. Old WInport tables are dropped first, so their
    ''' presence afterwards shows that the dialog produced new data; without them nothing changes.
    ''' Every DSData row is then deleted, the empty list is bound again, and each WInport row is
    ''' appended with all columns except AutoNo. These rows stay pending in the table until
    ''' RET_CLOSE writes them.
    ''' </summary>
    Private Sub RET_DATAINPUT()

        If PF_TABLEEXISTS("WInport", 1, Nothing, False) Then PF_EXECUTENONQUERY("Drop Table WInport", 1, False)
        If PF_TABLEEXISTS("WInportLines", 1, Nothing, False) Then PF_EXECUTENONQUERY("Drop Table WInportLines", 1, False)

        Dim DrGue As Drdatareadwrite = New Drdatareadwrite With {
            .CustomOwnerForm = Me,
            .CustomInOut = True
        }
        DrGue.ShowDialog()
        If PF_TABLEEXISTS("WInport", 1, Nothing, False) = False Then Exit Sub

        ' Deletes every DSData row in the database, so the list rebuilt below holds only the
        ' imported rows.
        If PF_TABLEEXISTS("DSData", 1, Nothing, False) Then PF_EXECUTENONQUERY("Delete AutoNo From DSData", 1, False)

        PD_SQLWORK = "Select * From DSData Order by AutoNo"
        PDADAPTER_LIST = New OleDbDataAdapter(PD_SQLWORK, PD_connection_WORK)
        PD_DATATABLE_LIST = New DataTable
        PDADAPTER_LIST.Fill(PD_DATATABLE_LIST)

        With CType(Me.Controls(CDGV), CS_DATAGRIDVIEW)
            .DataSource = PD_DATATABLE_LIST
        End With

        'workを使ってDSdataに追記	
        Dim WTable As New DataTable
        PD_SQLWORK = "Select * From WInport Order By W_No"
        PD_adapter_WORK = New OleDbDataAdapter(PD_SQLWORK, PD_connection_WORK)
        PD_adapter_WORK.Fill(WTable)

        With WTable
            For cnt As Integer = 0 To .Rows.Count - 1
                ' Every WInport column except AutoNo must exist in the list table, or the
                ' assignment fails.
                PD_DATATABLE_LIST.Rows.Add()
                Dim IRow As Integer = PD_DATATABLE_LIST.Rows.Count - 1
                For y As Integer = 0 To .Columns.Count - 1
                    Dim ColumnNameString As String = .Columns(y).ColumnName
                    Select Case ColumnNameString
                        Case "AutoNo"
                            Continue For
                        Case Else
                            PD_DATATABLE_LIST.Rows(IRow)(.Columns(y).ColumnName) = .Rows(cnt)(y)
                    End Select
                Next y
                PD_DATATABLE_LIST.Rows(IRow).EndEdit()
            Next
        End With

        Call NEWLINE()
        CType(Me.Controls(CDGV), DataGridView).CurrentCell = CType(Me.Controls(CDGV), DataGridView).Rows(0).Cells(0) ' The first row current, as .NET makes it when rows come into the emptied list (Mono leaves none; F5 and PRINTDATA read it).
    End Sub

    ''' <summary>
    ''' Runs an import from saved settings without the import dialog. The SWInOut entry used is the
    ''' default one or the number given in the autorun settings. Its field list comes from
    ''' SWInOutList in InOutOrder, and its file can be overridden by sReadFile. After the checks and
    ''' an optional confirmation, dRProgres performs the import. On completion the list is rebuilt
    ''' from WInport as in RET_DATAINPUT, and defaults are applied to each row.
    ''' </summary>
    Private Sub RET_AUTOINPUT()
        Dim strSQL As String = ""
        Dim dtS As New DataTable
        Dim dtD As New DataTable
        If "" = PD_AUTORUN_SETTING.sReadSet Then
            strSQL = "DefaultCheck=True"
        Else
            strSQL = "InOutNo=" & PD_AUTORUN_SETTING.sReadSet.ToString
        End If
        Dim dap As New OleDbDataAdapter("Select * From SWInOut Where " & strSQL, PD_connection_DATA)
        dap.Fill(dtS)
        ' No matching setting row ends with a message. Only the first matching row is used below.
        If dtS.Rows.Count = 0 Then
            Call PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "dRDataReadWrite", "MsgBox" & PF_XMLSTRING_INDEX("FieldSetNothing"))
            Exit Sub
        End If

        strSQL = "Select * From SWInOutList Where MenuRet='" & dtS.Rows(0).Item("MenuRet").ToString & "' And InOutNo=" & dtS.Rows(0).Item("InOutNo").ToString & " Order By InOutOrder"
        dap = New OleDbDataAdapter(strSQL, PD_connection_DATA)
        dap.Fill(dtD)

        Dim Filename As String
        Filename = dtS.Rows(0).Item("InOutFile").ToString
        If "" <> PD_AUTORUN_SETTING.sReadFile Then Filename = PD_AUTORUN_SETTING.sReadFile

        ' Comparing with Nothing through = treats Nothing as an empty string, so an empty file
        ' name is caught here.
        If Nothing = Filename.ToString Then
            Call PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "dRDataReadWrite", "MsgBox" & PF_XMLSTRING_INDEX("FileNothing"))
            Exit Sub
        End If

        If PF_FILEEXISTS(Filename) = False Then
            Call PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "dRDataReadWrite", "MsgBox" & PF_XMLSTRING_INDEX("FileNothing"))
            Exit Sub
        End If

        If dtD.Rows.Count = 0 Then
            Call PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "dRDataReadWrite", "MsgBox" & PF_XMLSTRING_INDEX("FieldSetNothing"))
            Exit Sub
        End If

        ' File type names map to internal codes below, and an unlisted name keeps 0.
        Dim sFileType As Integer = 0
        ' The InOutDNoAdd text is converted to Boolean. Text such as "True" or "False" converts;
        ' other text raises an error.
        Dim blnDNo As Boolean = dtS.Rows(0).Item("InOutDNoAdd").ToString
        ' An empty or missing sAutoMode asks for confirmation, and any set value skips the
        ' question.
        If Nothing = PD_AUTORUN_SETTING.sAutoMode Then
            If MsgBoxResult.No = PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function", "Item" & PF_XMLSTRING_INDEX("AutoInput"), "MsgBox" & PF_XMLSTRING_INDEX("Run")) Then
                Exit Sub
            End If
        End If

        'ここからデータ取込処理
        Select Case dtS.Rows(0).Item("InOutType").ToString
            Case "TextCsv"
                sFileType = 1
            Case "TextTab"
                sFileType = 2
            Case "ShiftTab"
                sFileType = 4
            Case "Excel"
                sFileType = 3
        End Select

        Dim DtCol As New DataTable

        With DtCol
            .Columns.Add("OrderNo", GetType(Integer))
            .Columns.Add("FDsp", GetType(String))
            .Columns.Add("FName", GetType(String))
            .Columns.Add("FType", GetType(String))
            .Columns.Add("FLine", GetType(Integer))
            .Columns.Add("FLeng", GetType(Integer))
        End With

        For i As Integer = 0 To dtD.Rows.Count - 1
            DtCol.Rows.Add(
                dtD.Rows(i).Item("InOutOrder"),
                dtD.Rows(i).Item("InOutDsp"),
                dtD.Rows(i).Item("InOutName"),
                dtD.Rows(i).Item("InOutType"),
                dtD.Rows(i).Item("InOutLines"),
                dtD.Rows(i).Item("InOutLeng")
                )
        Next

        Dim DrS As New dRProgres With {
            .CustomOwnerForm = Me,
            .CustomHeaderCheck = dtS.Rows(0).Item("InOutHeader").ToString,
            .CustomSetFileName = Filename,
            .CustomSetSheetName = dtS.Rows(0).Item("InOutSheet").ToString,
            .CustomDNoCheck = blnDNo,
            .CustomFileDelete = dtS.Rows(0).Item("InOutFileDelete").ToString,
            .CustomBlankLine = dtS.Rows(0).Item("InOutBlankLine").ToString,
            .CustomDatatable = DtCol.Copy,
            .CustomMatchField = dtS.Rows(0).Item("InOutMatch").ToString,
            .CustomKugiriMoji = dtS.Rows(0).Item("InOutKugiriMoji").ToString,
            .CustomQuotation = dtS.Rows(0).Item("InOutQuotation").ToString,
            .CustomEncode = dtS.Rows(0).Item("InOutEncode").ToString
        }

        ' The internal code is translated again for dRProgres. "Excel" becomes 3, then
        ' CustomSetFileType 2 with CustomSyori "ExcelInput"; "TextTab" becomes 2, then type 1 with
        ' "TextInput". An unlisted type gets type 0 and no CustomSyori.
        Select Case sFileType
            Case 4
                DrS.CustomSetFileType = 3 'Shift
            Case 3
                DrS.CustomSetFileType = 2 'Excel
            Case 2
                DrS.CustomSetFileType = 1 'Tab
            Case Else
                DrS.CustomSetFileType = 0 'Csv
        End Select
        ' The dialog was given a Copy of DtCol, so the original can be disposed before ShowDialog.
        DtCol.Dispose()

        Select Case sFileType
            Case 1, 2, 4
                DrS.CustomSyori = "TextInput"
            Case 3
                DrS.CustomSyori = "ExcelInput"
        End Select
        DrS.ShowDialog()

        Dim SDno As Integer = DrS.CustomDno
        Dim SWno As Integer = DrS.CustomWno
        Dim intResult As Integer = DrS.CustomSet

        ' Only a Complete result continues. Any other result shows the cancel message and stops.
        If intResult = clsdRProgres.CustomSet.Complete Then
            ' The completion message is skipped only when sAutoMode is exactly "AUTO".
            If "AUTO" <> PD_AUTORUN_SETTING.sAutoMode Then
                Call PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "dRDataReadWrite", "MsgBox" & PF_XMLSTRING_INDEX("InputComplete"))
            End If

            ' DSData rows with a W_No of SWno or more are loaded into PD_DATATABLE_DATA. When
            ' WInportLines exists, the matching DSDataLines rows are loaded into
            ' PD_DATATABLE_LINES.
            PD_SQLWORK = "Select * From DSData Where W_No >= " & SWno & " Order By W_No"
            PD_adapter_WORK = New OleDbDataAdapter(PD_SQLWORK, PD_connection_WORK)
            PD_DATATABLE_DATA = New DataTable
            PD_adapter_WORK.Fill(PD_DATATABLE_DATA)

            If PF_TABLEEXISTS("WInportLines", 1, Nothing, False) Then
                PD_SQLWORK = "Select * From DSDataLines Where W_No >= " & SWno & " Order By W_No"
                PDADAPTER_LINES = New OleDbDataAdapter(PD_SQLWORK, PD_connection_WORK)
                PD_DATATABLE_LINES = New DataTable
                PDADAPTER_LINES.Fill(PD_DATATABLE_LINES)
            End If
            CType(Me.Controls(CDGV), CS_DATAGRIDVIEW).DataSource = PD_DATATABLE_LIST
        Else
            Call PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "dRDataReadWrite", "MsgBox" & PF_XMLSTRING_INDEX("InputCancel"))
            Exit Sub
        End If

        If PF_TABLEEXISTS("WInport", 1, Nothing, False) = False Then Exit Sub

        ' As in RET_DATAINPUT, DSData is emptied and the list is rebuilt from WInport. Here each
        ' appended row also gets PS_DATADEFAULT.
        If PF_TABLEEXISTS("DSData", 1, Nothing, False) Then PF_EXECUTENONQUERY("Delete AutoNo From DSData", 1, False)

        PD_SQLWORK = "Select * From DSData Order by AutoNo"
        PDADAPTER_LIST = New OleDbDataAdapter(PD_SQLWORK, PD_connection_WORK)
        PD_DATATABLE_LIST = New DataTable
        PDADAPTER_LIST.Fill(PD_DATATABLE_LIST)

        With CType(Me.Controls(CDGV), CS_DATAGRIDVIEW)
            .DataSource = PD_DATATABLE_LIST
        End With

        'workを使ってDSdataに追記	
        Dim wTable As New DataTable()
        PD_SQLWORK = "Select * From WInport Order By W_No"
        PD_adapter_WORK = New OleDbDataAdapter(PD_SQLWORK, PD_connection_WORK)
        PD_adapter_WORK.Fill(wTable)

        With wTable
            For cnt As Integer = 0 To .Rows.Count - 1
                PD_DATATABLE_LIST.Rows.Add()
                Dim IRow As Integer = PD_DATATABLE_LIST.Rows.Count - 1
                For y As Integer = 0 To .Columns.Count - 1
                    Dim ColumnNameString As String = .Columns(y).ColumnName
                    Select Case ColumnNameString
                        Case "AutoNo"
                            Continue For
                        Case Else
                            PD_DATATABLE_LIST.Rows(IRow)(.Columns(y).ColumnName) = .Rows(cnt)(y)  'Thisで入れるとｴﾗｰになる
                    End Select
                Next y

                PD_DATATABLE_LIST.Rows(IRow).EndEdit()
                'if blanck, do default
                Call PS_DATADEFAULT(PD_DATATABLE_LIST.Rows(IRow), Nothing)
            Next
        End With

        ' Line defaults are applied from SWno, then the blank rows are topped up.
        Call PS_DEFAULTUPDATESQL_LINE(SWno)
        Call NEWLINE()
        CType(Me.Controls(CDGV), DataGridView).CurrentCell = CType(Me.Controls(CDGV), DataGridView).Rows(0).Cells(0) ' The first row current, as .NET makes it when rows come into the emptied list (Mono leaves none; PRINTDATA reads it).
    End Sub

#End Region

#Region "行挿入"
    ''' <summary>
    ''' Fills row Rowi from the DMData master record for its D_No. Long.Parse throws on an
    ''' empty or non-numeric D_No, and the exception reaches Dgv_CellValueChanged's handler.
    ''' </summary>
    Private Sub SET_MASTER(Rowi As Integer)
        With CType(Me.Controls(CDGV), CS_DATAGRIDVIEW)
            Dim wList As DataTable = CType(.DataSource, DataTable)
            ' The grid index is turned into the table position through the bound DataRow, so the
            ' right row is filled on a sorted grid.
            Dim IRow As Integer = wList.Rows.IndexOf(CType(.Rows(Rowi).DataBoundItem, DataRowView).Row)
            Dim intWNo As Long = 0
            Dim intDNo As Long = Long.Parse(wList.Rows(IRow)("D_No").ToString)

            Dim blnNo As Boolean
            If wList.Rows(IRow)("W_No").ToString = "" Then
                blnNo = True
            Else
                blnNo = False
            End If

            If PD_connection_WORK.State = ConnectionState.Closed Then PD_connection_WORK.Open()
            Dim dtM As New DataTable
            ' The master record is read from DMData in the data database named by sDataFolder and
            ' sMdbName, through the work connection with an In clause.
            PD_SQLWORK = "SELECT * FROM DMData In '" & PD_SYSTEM_SETTING.sDataFolder & PD_SYSTEM_SETTING.sMdbName & ".mdb' WHERE D_No = " & intDNo
            PD_adapter_WORK = New OleDbDataAdapter(PD_SQLWORK, PD_connection_WORK)
            PD_adapter_WORK.Fill(dtM)
            ' An unknown D_No shows NotFind and clears D_No, and the row's other values stay as
            ' they were.
            If dtM.Rows.Count = 0 Then
                Call PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "MsgBox" & PF_XMLSTRING_INDEX("NotFind"))
                wList.Rows(IRow)("D_No") = DBNull.Value
            Else
                For i As Integer = 0 To wList.Columns.Count - 1
                    Dim ColumnNameString As String
                    ColumnNameString = wList.Columns(i).ColumnName
                    Select Case ColumnNameString
                        ' AutoNo, Print_Date and PrintCheck are kept, so filling from the master
                        ' does not reset a row's print status.
                        Case "AutoNo", "Print_Date", "PrintCheck"
                            Continue For
                        Case "W_No"
                            If blnNo = True Then
                                ' The connection is opened before F_WNO, and F_WNO closes it again
                                ' before returning.
                                If PD_connection_WORK.State = ConnectionState.Closed Then PD_connection_WORK.Open()
                                intWNo = F_WNO()
                                wList.Rows(IRow)(i) = intWNo
                            Else
                                intWNo = CLng(wList.Rows(IRow)(i))
                            End If
                            Continue For
                        Case Else
                            ' Every other list column is taken from the master record by name, so
                            ' each one must exist in DMData.
                            If dtM.Rows.Count <> 0 Then wList.Rows(IRow)(i) = dtM.Rows(0)(wList.Columns(i).ColumnName)
                    End Select
                Next
                wList.Rows(IRow).EndEdit()

                Dim sMask As String = ""
                For Ix As Integer = 0 To PD_DATATABLE_MASKDBL.Rows.Count - 1
                    If sMask <> "" Then sMask = sMask & ","
                    sMask = sMask & "F" & DirectCast(PD_DATATABLE_MASKDBL.Rows(Ix).Item("F_No"), Integer).ToString("000")
                Next
                ' A newly numbered row gets the master lines copied, and a row that already had a
                ' W_No first loses its old lines. Both happen only with lines on.
                If blnNo = True Then
                    'Ｏ.Ｋ SQLで
                    If PD_SYSTEM_SETTING.sLinesCheck = True Then
                        PD_SQLWORK = "INSERT INTO DSDataLines (D_No,L_No,W_No," & sMask & ") " &
                                    "Select D_No,L_No," & intWNo & " As W_No," & sMask & " FROM DMDataLines In '" & PD_SYSTEM_SETTING.sDataFolder & PD_SYSTEM_SETTING.sMdbName & ".mdb' " &
                                    "WHERE D_No=" & intDNo & " Order By L_No"
                        Call PF_EXECUTENONQUERY(PD_SQLWORK, 1, False)
                    End If
                ElseIf PD_SYSTEM_SETTING.sLinesCheck = True Then
                    'SQLで
                    PD_SQLWORK = "DELETE W_No FROM DSDataLines WHERE W_No = " & intWNo & ";"
                    Call PF_EXECUTENONQUERY(PD_SQLWORK, 1, False)
                    PD_SQLWORK = "INSERT INTO DSDataLines (D_No,L_No,W_No," & sMask & ") " &
                                "Select D_No,L_No," & intWNo & " As W_No," & sMask & " FROM DMDataLines In '" & PD_SYSTEM_SETTING.sDataFolder & PD_SYSTEM_SETTING.sMdbName & ".mdb' " &
                                "WHERE D_No=" & intDNo & " Order By L_No"
                    Call PF_EXECUTENONQUERY(PD_SQLWORK, 1, False)
                End If

                If PD_SYSTEM_SETTING.sLinesCheck = True Then
                    '不足している行を追加
                    If PD_connection_WORK.State = ConnectionState.Closed Then PD_connection_WORK.Open()
                    PD_SQLWORK = "Select Count(W_No) From DSDataLines Where W_No=" & intWNo
                    Dim sW As String = PF_EXECUTESCALAR(PD_SQLWORK, 1, True)
                    Dim intCnt As Integer = Int32.Parse(sW)
                    ' Missing lines are added empty up to sLinesCount, as in RET_SEARCH.
                    If intCnt < PD_SYSTEM_SETTING.sLinesCount Then
                        For Ir As Integer = intCnt + 1 To PD_SYSTEM_SETTING.sLinesCount
                            PD_SQLWORK = "INSERT INTO DSDataLines (D_No,L_No,W_No) " &
                                "Values(" & intDNo & "," & Ir.ToString & "," & intWNo.ToString & ")"
                            Call PF_EXECUTENONQUERY(PD_SQLWORK, 1, True)
                        Next
                    End If
                End If
                'if blanck, do default
                Call PS_DATADEFAULT(wList.Rows(IRow), Nothing)
                Call PS_DEFAULTUPDATESQL_LINE(intWNo)
                ' NEWLINE tops up the blank rows, since a newly numbered row no longer counts as
                ' blank.
                Call NEWLINE()
            End If
        End With
        If PD_connection_WORK.State = ConnectionState.Open Then PD_connection_WORK.Close()
    End Sub

#End Region

#Region "行前景色"
    ''' <summary>
    ''' Colors a row by its PrintCheck mark: purple when marked, black when empty. -1 recolors every
    ''' row. Each grid row is read through the table row bound to it.
    ''' </summary>
    Private Sub SFORECOLOR(ByVal iRow As Integer)
        On Error GoTo L0
        Dim col As Color
        With CType(Me.Controls(CDGV), CS_DATAGRIDVIEW)
            If -1 = iRow Then
                For iRow = 0 To .Rows.Count - 1
                    ' The grid's new-row placeholder is skipped.
                    If .Rows(iRow).IsNewRow Then Continue For
                    If CType(.Rows(iRow).DataBoundItem, DataRowView).Row.Item("PrintCheck").ToString = "" Then
                        col = Color.Black
                    Else
                        col = Color.Purple
                    End If
                    For iCol As Integer = 0 To .Columns.Count - 1
                        ' The color is set cell by cell through each cell's Style.
                        .Item(iCol, iRow).Style.ForeColor = col
                    Next
                Next
            Else
                ' A single index must point to a bound data row; otherwise the error ends at the
                ' message.
                If CType(.Rows(iRow).DataBoundItem, DataRowView).Row.Item("PrintCheck").ToString = "" Then
                    col = Color.Black
                Else
                    col = Color.Purple
                End If
                For iCol As Integer = 0 To .Columns.Count - 1
                    .Item(iCol, iRow).Style.ForeColor = col
                Next
            End If
        End With

        Exit Sub
L0:
        MsgBox("データグリッド前景色処理エラー(fRList/S_FORECOLOR)" & vbCrLf &
                Err.Number & ":" & Err.Description, MsgBoxStyle.OkOnly, "楽送")
    End Sub
#End Region

#Region "残り行挿入"

    ''' <summary>
    ''' Appends exactly 200 blank rows whatever the list holds. The loop bounds are read once, so
    ''' the rows added inside do not extend the loop: with 50 rows, i runs from 51 to 250, which is
    ''' 200 passes.
    ''' </summary>
    Private Sub NEWLINE_OPEN()
        On Error GoTo L0
        For i As Integer = PD_DATATABLE_LIST.Rows.Count + 1 To PD_DATATABLE_LIST.Rows.Count + 200
            Dim row As DataRow = PD_DATATABLE_LIST.NewRow
            PD_DATATABLE_LIST.Rows.Add(row)
        Next
        Exit Sub

L0:
        MsgBox("空白行追加処理エラー(fRList/S_NEWLINE_OPEN)" & vbCrLf &
                Err.Number & ":" & Err.Description, MsgBoxStyle.OkOnly, "楽送")
    End Sub

    ''' <summary>
    ''' Tops the blank rows, those with a null W_No, back up to 200. With 180 blank rows it adds 20.
    ''' With 200 or more the count is 0 or negative, and nothing is added.
    ''' </summary>
    Private Sub NEWLINE()
        On Error GoTo L0
        With CType(Me.Controls(CDGV), CS_DATAGRIDVIEW)
            Dim dt As DataTable = CType(.DataSource, DataTable)
            Dim dr() As DataRow = dt.Select("W_No IS NULL")
            Dim Items As Integer = 200 - dr.Length
            For i As Integer = PD_DATATABLE_LIST.Rows.Count + 1 To PD_DATATABLE_LIST.Rows.Count + Items
                Dim row As DataRow = PD_DATATABLE_LIST.NewRow
                PD_DATATABLE_LIST.Rows.Add(row)
            Next
        End With
        Exit Sub
L0:
        MsgBox("空白行追加処理エラー(fRList/S_NEWLINE)" & vbCrLf &
                Err.Number & ":" & Err.Description, MsgBoxStyle.OkOnly, "楽送")
    End Sub

#End Region

#Region "印刷プロジェクト　取出データの順番、行数追加、印刷チェック"

    ''' <summary>
    ''' Fills PD_DATATABLE_PRINT with the rows to print and SIDXPRINT with their list positions,
    ''' after committing the open edit. With a selection, the user chooses between the selected rows
    ''' and all rows; answering No jumps to L1 and takes all rows. In every branch, only rows with a
    ''' W_No and an empty PrintCheck qualify. Errors show their description.
    ''' </summary>
    Private Sub PRINTDATA()
        Try
            Dim DgvData As DataGridView = CType(Me.Controls(CDGV), CS_DATAGRIDVIEW)

            Dim iRow As Integer = DgvData.CurrentCell.RowIndex

            DgvData.EndEdit()
            If DgvData.CurrentRow.IsNewRow = False Then
                CType(DgvData.Rows(iRow).DataBoundItem, DataRowView).Row.EndEdit()
            End If

            If 0 < DgvData.SelectedRows.Count Then
                If MsgBoxResult.No = PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function", "Item" & PF_XMLSTRING_INDEX("AllPrint"), "MsgBox" & PF_XMLSTRING_INDEX("MultiSelect")) Then
                    GoTo L1
                End If
                PD_DATATABLE_PRINT = New DataTable
                PD_DATATABLE_PRINT = PD_DATATABLE_LIST.Clone
                ' SIDXPRINT is sized to the selection and holds list indexes by selection
                ' position. Only rows that have a W_No and no PrintCheck mark are copied.
                Array.Resize(SIDXPRINT, DgvData.SelectedRows.Count)
                ' iy walks the selection from its last position to its first, and SIDXPRINT(iy)
                ' stores the row's PD_DATATABLE_LIST index at the same position.
                For iy As Integer = DgvData.SelectedRows.Count - 1 To 0 Step -1
                    If DgvData.SelectedRows(iy).IsNewRow = False Then
                        Dim xRow As DataRow = CType(DgvData.SelectedRows(iy).DataBoundItem, DataRowView).Row
                        If xRow.Item("W_No").ToString <> "" And
                            xRow.Item("PrintCheck").ToString = "" Then
                            PD_DATATABLE_PRINT.ImportRow(xRow)
                            SIDXPRINT(iy) = PD_DATATABLE_LIST.Rows.IndexOf(xRow)
                        End If
                    End If
                Next
            Else
L1:
                ' Without a selection, SIDXPRINT is emptied.
                Array.Resize(SIDXPRINT, 0)
                Dim DV As New DataView
                If CType(Me.Controls(CDGV), DataGridView).SortOrder.ToString = "None" Then
                    Dim sMsg As String = PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "Text" & PF_XMLSTRING_INDEX("PrintCheckText")).InnerText
                    ' On an unsorted grid the qualifying rows are taken in table order. With none,
                    ' the previous print table is cleared in place and keeps its columns.
                    Dim RowSel() As DataRow = PD_DATATABLE_LIST.Select("NOT W_No IS NULL AND (PrintCheck IS NULL OR ''=PrintCheck)")
                    If RowSel.Length = 0 Then
                        PD_DATATABLE_PRINT.Clear()
                    Else
                        PD_DATATABLE_PRINT = RowSel.CopyToDataTable
                    End If
                Else
                    ' On a sorted grid, the same rows are taken in the grid's sort order, with the
                    ' same W_No and PrintCheck filter.
                    DV = New DataView(PD_DATATABLE_LIST)
                    If CType(Me.Controls(CDGV), DataGridView).SortOrder.ToString = "Descending" Then
                        ' The sort expression uses the grid column's Name, which must match a
                        ' table column for the DataView to accept it.
                        DV.Sort = CType(Me.Controls(CDGV), DataGridView).SortedColumn.Name & " DESC"
                    Else
                        DV.Sort = CType(Me.Controls(CDGV), DataGridView).SortedColumn.Name & " ASC"
                    End If
                    DV.RowFilter = "NOT W_No IS NULL AND (PrintCheck IS NULL OR ''=PrintCheck)"
                    PD_DATATABLE_PRINT = DV.ToTable
                End If
            End If
        Catch ex As Exception
            MsgBox(Err.Description)
        End Try
    End Sub
#End Region

#Region "印刷チェック"

    ''' <summary>
    ''' Toggles the print mark of the current row when the current cell is in PrintCheck. An empty
    ''' mark becomes the PrintCheck text from the message XML, and any other value becomes empty.
    ''' Rows without a W_No and the new-row placeholder are left alone. The row is then recolored:
    ''' purple when marked, black when not.
    ''' </summary>
    Private Sub PRINTCHECK()
        On Error GoTo L0

        Dim DgvData As DataGridView = CType(Me.Controls(CDGV), DataGridView)
        If DgvData.CurrentRow.IsNewRow = True Then Exit Sub

        If "PrintCheck" = DgvData.Columns(DgvData.CurrentCell.ColumnIndex).Name Then
            PD_SYORI.sGridRow = DgvData.CurrentRow.Index
            With CType(DgvData.CurrentRow.DataBoundItem, DataRowView).Row
                If DBNull.Value Is .Item("W_No") Then
                    Exit Sub
                End If
                Dim sMsg As String = PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "Text" & PF_XMLSTRING_INDEX("PrintCheckText")).InnerText
                If .Item("PrintCheck").ToString = "" Then
                    .Item("PrintCheck") = sMsg
                Else
                    .Item("PrintCheck") = ""
                End If

                Call SFORECOLOR(PD_SYORI.sGridRow)
            End With
        End If
        Exit Sub
L0:
        MsgBox("データグリッドキーダウン処理エラー(fRList/S_PRINTCHECK)" & vbCrLf &
                Err.Number & ":" & Err.Description, MsgBoxStyle.OkOnly, "楽送")
    End Sub

#End Region

#Region "ロレイアウト"

    ''' <summary>
    ''' After a confirmation, deletes the saved grid layout for the current return code, then sets
    ''' the code to MM0101 and closes, so FormClosing shows the menu.
    ''' </summary>
    Private Sub RET_LAYOUTRESET()
        If MsgBoxResult.No = PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function", "Item" & PF_XMLSTRING_INDEX("Other"), "DropDownItem" & PF_XMLSTRING_INDEX("LayoutReset"), "MsgBox" & PF_XMLSTRING_INDEX("Run")) Then Exit Sub
        'テーブルがない時作成
        Call PS_GRIDLAYOUT_TABLE()
        PD_SQLWORK = "Delete From SMGridLayout Where MenuRet='" & PD_SYORI.sMenuRet & "'"
        Call PF_EXECUTENONQUERY(PD_SQLWORK, 0, False)
        PD_SYORI.sMenuRet = "MM0101"
        Me.Close()
    End Sub

    ''' <summary>
    ''' Saves the header height and each column's width, visibility and display order under the
    ''' current return code. An empty grid is skipped, since row 0's height is read. The old layout
    ''' is read first and restored if any insert fails.
    ''' </summary>
    Private Sub RET_LAYOUTSAVE()
        If CType(Me.Controls(CDGV), CS_DATAGRIDVIEW).Rows.Count = 0 Then Exit Sub
        If MsgBoxResult.No = PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function", "Item" & PF_XMLSTRING_INDEX("Other"), "DropDownItem" & PF_XMLSTRING_INDEX("LayoutSave"), "MsgBox" & PF_XMLSTRING_INDEX("Run")) Then Exit Sub

        'テーブルがない時作成
        Call PS_GRIDLAYOUT_TABLE()

        Dim dtOld As New DataTable
        ' With AcceptChangesDuringFill off, the read rows stay in the Added state, so
        ' dapOld.Update inserts them again after the delete.
        Dim dapOld As New OleDbDataAdapter("Select * From SMGridLayout Where MenuRet=?", PD_connection_DATA) With {
            .AcceptChangesDuringFill = False
        }
        dapOld.SelectCommand.Parameters.AddWithValue("?", PD_SYORI.sMenuRet)
        dapOld.Fill(dtOld)

        PD_SQLWORK = "Delete From SMGridLayout Where MenuRet='" & PD_SYORI.sMenuRet & "'"
        Call PF_EXECUTENONQUERY(PD_SQLWORK, 0, False)

        With CType(Me.Controls(CDGV), CS_DATAGRIDVIEW)
            If PD_connection_DATA.State = ConnectionState.Closed Then PD_connection_DATA.Open()
            ' PF_EXECUTENONQUERY shows an insert error itself and returns -1. The previous layout
            ' is then written back and no success message is shown.
            Try
                PD_SQLWORK = "INSERT INTO SMGridLayout (MenuRet,ColumnID,ColumnName,RowHeight,ColumnWidth,ColumnVew) "
                ' The header height is stored as a row with ColumnID -1.
                PD_SQLWORK = PD_SQLWORK & "VALUES ('" & PD_SYORI.sMenuRet & "',-1,'HeaderHeight'," & .ColumnHeadersHeight & ",0,0)"
                If PF_EXECUTENONQUERY(PD_SQLWORK, 0, True) < 0 Then Throw New DataException(PD_SQLWORK)

                For cnt As Integer = 0 To .Columns.Count - 1
                    PD_SQLWORK = "INSERT INTO SMGridLayout (MenuRet,ColumnID,ColumnName,RowHeight,ColumnWidth,ColumnVew,DspID) "
                    ' One row per column in grid order. Visible is written as its True or False
                    ' text, and DisplayIndex goes into DspID.
                    PD_SQLWORK = PD_SQLWORK & "VALUES ('" & PD_SYORI.sMenuRet & "'," & cnt & ",'" & .Columns(cnt).Name & "'," & .Rows(0).Height & "," & .Columns(cnt).Width & "," & .Columns(cnt).Visible & "," & .Columns(cnt).DisplayIndex & ")"
                    If PF_EXECUTENONQUERY(PD_SQLWORK, 0, True) < 0 Then Throw New DataException(PD_SQLWORK)

                Next cnt
            Catch ex As Exception
                ' Any partial new layout is deleted before the old rows are restored.
                PD_SQLWORK = "Delete From SMGridLayout Where MenuRet='" & PD_SYORI.sMenuRet & "'"
                Call PF_EXECUTENONQUERY(PD_SQLWORK, 0, True)
                Dim cbOld As New OleDbCommandBuilder(dapOld) With {.QuotePrefix = "[", .QuoteSuffix = "]"}
                dapOld.Update(dtOld)
                If PD_connection_DATA.State = ConnectionState.Open Then PD_connection_DATA.Close()
                MsgBox("レイアウト保存処理エラー(fRList/RET_LAYOUTSAVE)" & vbCrLf & ex.Message, MsgBoxStyle.OkOnly, "楽送")
                Exit Sub
            End Try
            If PD_connection_DATA.State = ConnectionState.Open Then PD_connection_DATA.Close()
        End With
        Call PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function", "Item" & PF_XMLSTRING_INDEX("Other"), "DropDownItem" & PF_XMLSTRING_INDEX("LayoutSave"), "MsgBox" & PF_XMLSTRING_INDEX("End"))
    End Sub
#End Region
#End Region

    ''' <summary>
    ''' Hands out the next work number. It reads WorkNo_Count from SSSetting in the data database,
    ''' stores that value plus one, and returns the value it read. With WorkNo_Count at 120 the row
    ''' gets 120 and the setting becomes 121. On an error it shows a message and raises the error again.
    ''' </summary>
    Private Function F_WNO() As Long
        On Error GoTo L1
        Dim str_work_file_no As Long = 0
        If PD_connection_WORK.State = ConnectionState.Closed Then
            PD_connection_WORK.Open()
        End If
        PD_SQLWORK = "Select WorkNo_Count From SSSetting In '" & PD_SYSTEM_SETTING.sDataFolder & PD_SYSTEM_SETTING.sMdbName & ".mdb'"
        ' Long.Parse fails on an empty or non-numeric counter, and the error path below handles
        ' that.
        str_work_file_no = Long.Parse(PF_EXECUTESCALAR(PD_SQLWORK, 1, False))
        PD_SQLWORK = "Update SSSetting In '" & PD_SYSTEM_SETTING.sDataFolder & PD_SYSTEM_SETTING.sMdbName & ".mdb' Set WorkNo_Count = " & (str_work_file_no + 1).ToString
        Call PF_EXECUTENONQUERY(PD_SQLWORK, 1, False)
        F_WNO = str_work_file_no
L0:
        ' The success path ends here, and the error path closes it the same way. PD_connection_WORK
        ' is therefore always left closed, even when the caller had opened it, so callers that
        ' keep working reopen it themselves.
        If PD_connection_WORK.State = ConnectionState.Open Then
            PD_connection_WORK.Close()
        End If
        Exit Function
L1:
        MsgBox("作業番号取得エラー(fRList/F_WNO)" & vbCrLf &
                Err.Number & ":" & Err.Description, MsgBoxStyle.OkOnly, "楽送")
        If PD_connection_WORK.State = ConnectionState.Open Then PD_connection_WORK.Close()
        ' The error is raised again so the caller's own handler runs and no number is assigned.
        Err.Raise(Err.Number, Err.Source, Err.Description)
    End Function

End Class
