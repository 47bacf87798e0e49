''' <summary>
''' Shows the drop-down lists kept in SHFDropList in a runtime-built grid, one row per list number
''' and name with a count of its entries, and lets the user add, rename, delete or open a list. Load
''' builds the grid columns from the form's XML field definitions, fills the grid, wires the grid
''' events and hooks every FMMain.FncMenu item to FncMenu_Click, whose item Tag FUNCTION_RET turns
''' into save, delete, edit or close. The grid handlers limit input: on saved rows the list number
''' is locked once set, and the last data row's number must be 1 to 999 and not used by another row.
''' Opening a list in FRComboData disables and minimizes this form. Re-enabling it raises
''' EnabledChanged, which rebuilds the menu hooks and reloads the grid, but only while the bound
''' table has no unsaved changes.
''' </summary>
Public Class FRComboList
    ''' <summary>
    ''' Every handler finds the grid through Me.Controls by this key, so it must match the Name that
    ''' Load gives the grid.
    ''' </summary>
    Private Const SDGV As String = "gridComboList"
    ''' <summary>
    ''' Row count of the grid's table, stored after the reloads in EnabledChanged and RET_SAVE and
    ''' after a delete.
    ''' </summary>
    Private SINTSETROWS As Integer = 0

#Region "グリッドのイベント処理"
    Private Sub GridView_CellBeginEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs)
        With DirectCast(sender, DataGridView)
            ' The new-row placeholder accepts a number and a name, but not the count column (index
            ' 2), which the database fills in.
            If e.RowIndex = .NewRowIndex Then
                If e.ColumnIndex = 2 Then
                    '最終行列Total
                    e.Cancel = True
                Else
                    'フラグをFalseにセット
                    e.Cancel = False
                End If
            Else
                Select Case e.ColumnIndex
                    ' On a saved row the number can be typed only while the cell is empty. A
                    ' changed number would make RET_SAVE find no rows for it and insert a new list
                    ' instead of renaming the old one.
                    Case 0
                        'ロータスNo
                        If "" = .Rows(e.RowIndex).Cells(e.ColumnIndex).FormattedValue Then
                            'フラグをFalseにセット
                            e.Cancel = False
                        Else
                            '編集中止（EndEdit)
                            e.Cancel = True
                        End If
                    ' The name stays editable on every row. RET_SAVE writes it back with an Update
                    ' keyed on the number.
                    Case 1
                        'ロータス名
                        'フラグをFalseにセット
                        e.Cancel = False
                    Case Else
                        '編集中止（EndEdit)
                        e.Cancel = True
                End Select
            End If
        End With
    End Sub
    ''' <summary>
    ''' The grid reuses one TextBox editing control for all text cells. The filter is therefore
    ''' removed on every show and added back only for column 0. Otherwise the name column would
    ''' inherit the digits filter and the handler would be attached again on each edit.
    ''' RemoveHandler with a new delegate still works because delegates with the same target and
    ''' method compare equal.
    ''' </summary>
    Private Sub GridView_EditingControlShowing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs)
        If TypeOf e.Control Is DataGridViewTextBoxEditingControl Then
            With DirectCast(sender, DataGridView)
                Dim TB As DataGridViewTextBoxEditingControl = DirectCast(e.Control, DataGridViewTextBoxEditingControl)
                RemoveHandler TB.KeyPress, New KeyPressEventHandler(AddressOf GridViewTextBox_KeyPress)

                '項目TextBox
                If 0 = .CurrentCell.OwningColumn.Index Then
                    AddHandler TB.KeyPress, New KeyPressEventHandler(AddressOf GridViewTextBox_KeyPress)
                End If
            End With
        End If
    End Sub
    'ロータスNo,ロータス名のKey--Check
    Private Sub GridViewTextBox_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
        ' Lets only digits, '-' and Backspace through and swallows every other key by setting
        ' Handled. A typed '-' still fails the range check in CellValidating, because any negative
        ' number is below 1.
        Select Case e.KeyChar
            Case "0"c To "9"c, "-"c
                '通過
            Case ChrW(Keys.Back)
                '通過
            Case Else
                e.Handled = True
        End Select
    End Sub
    Private Sub GridView_CellValidating(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs)
        If PF_GRID_REFUSEDAGAIN(sender, e) Then Exit Sub   ' Mono validates a refused cell again after its message (BasForm.MonoWorkarounds)
        Dim Type As PD_XML_MSGBOX_TYPE = Nothing
        With DirectCast(Me.Controls(SDGV), CS_DATAGRIDVIEW)
            ' Checks only the current row when it is the last data row, just above the
            ' placeholder. For example, with five data rows NewRowIndex is 5 and only row 4 is
            ' checked. Only the number column (0) is checked.
            If .CurrentRow.Index = .NewRowIndex - 1 Then
                Select Case e.ColumnIndex
                    Case 0
                        'ロータスNo
                        If "" = e.FormattedValue.ToString() Then
                            'XMLMSG 2210
                            'this.Name,"MsgBox","ListNoNull"
                            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Name, "DataGridView", "Field" & PF_XMLSTRING_INDEX("0"), "MsgBox" & PF_XMLSTRING_INDEX("ListNoNull"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                            '編集中止（EndEdit)
                            e.Cancel = True
                        Else
                            Dim INTVAL As Integer
                            ' TryParse rejects text that is not a whole number, such as "-", "1-2"
                            ' or a value beyond Integer range. Those cases and values over 999 get
                            ' the "Over" message, and Cancel keeps the cell in edit mode.
                            If Not Integer.TryParse(e.FormattedValue.ToString(), INTVAL) OrElse 999 < INTVAL Then
                                'XMLMSG 2211
                                'this.Name,"MsgBox","Over"
                                PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Name, "DataGridView", "Field" & PF_XMLSTRING_INDEX("0"), "MsgBox" & PF_XMLSTRING_INDEX("Over"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                                '編集中止（EndEdit)
                                e.Cancel = True
                            ElseIf 1 > INTVAL Then
                                'XMLMSG 2211
                                'this.Name,"MsgBox","Over"
                                PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Name, "DataGridView", "Field" & PF_XMLSTRING_INDEX("0"), "MsgBox" & PF_XMLSTRING_INDEX("Over"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                                '編集中止（EndEdit)
                                e.Cancel = True
                            Else
                                ' Compares the new number with column 0 of every other row and
                                ' skips DBNull cells. A cell whose Value is Nothing converts to 0
                                ' and can never match, because INTKEY is at least 1 here.
                                Dim INTKEY As Integer = CInt(e.FormattedValue)
                                For LOOPCNT As Integer = 0 To .Rows.Count - 1 Step 1
                                    If LOOPCNT <> e.RowIndex Then
                                        If Not IsDBNull(.Rows(LOOPCNT).Cells(0).Value) AndAlso INTKEY = CInt(.Rows(LOOPCNT).Cells(0).Value) Then
                                            'XMLMSG 2212
                                            'this.Name,"MsgBox","Overlap"
                                            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Name, "DataGridView", "Field" & PF_XMLSTRING_INDEX("0"), "MsgBox" & PF_XMLSTRING_INDEX("Overlap"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                                            '編集中止（EndEdit)
                                            e.Cancel = True
                                            ' Stops at the first duplicate so the message is shown
                                            ' only once.
                                            Exit Sub
                                        End If
                                    End If
                                Next
                            End If
                        End If
                End Select
            End If
        End With
    End Sub
    Private Sub GridView_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
        With DirectCast(Me.Controls(SDGV), CS_DATAGRIDVIEW)
            ' Acts only while the changed cell is the one being edited. It copies the cell's
            ' committed value back into the editor text, so the editor shows a value set in code.
            ' A value of Nothing leaves the editor text as it is.
            If .IsCurrentCellInEditMode Then
                If e.RowIndex = .CurrentCell.RowIndex And e.ColumnIndex = .CurrentCell.ColumnIndex Then
                    If Not .EditingControl Is Nothing Then
                        Dim lIDataGridViewEditingControl As IDataGridViewEditingControl = DirectCast(.EditingControl, IDataGridViewEditingControl)
                        If Not DirectCast(Me.Controls(SDGV), CS_DATAGRIDVIEW).CurrentCell.Value Is Nothing Then
                            lIDataGridViewEditingControl.EditingControlFormattedValue = CStr(DirectCast(Me.Controls(SDGV), CS_DATAGRIDVIEW).CurrentCell.Value)
                        End If
                        lIDataGridViewEditingControl = Nothing
                    End If
                End If
            End If
        End With
    End Sub
    Private Sub GridView_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
        ' A double-click opens the current row's list, the same as the EditRun menu command.
        RET_EDITRUN()
    End Sub
#End Region

#Region "Function メニュー・ボタンイベント処理"
    Private Sub FncMenu_Click(ByVal Sender As System.Object, ByVal e As System.EventArgs)
        ' The clicked item's Tag holds the command name that FUNCTION_RET dispatches on.
        FUNCTION_RET(CType(Sender, ToolStripMenuItem).Tag)
    End Sub
    Private Sub FUNCTION_RET(Optional ByVal strRetSyori As String = Nothing)
        ' Any runtime error in the chosen command jumps to the end label and is dropped without a
        ' message. An unknown or empty Tag does nothing.
        On Error GoTo Err_Renamed
        Select Case strRetSyori
            Case "EditRun"                  '編集実行
                RET_EDITRUN()
            Case "Save"                     '保存
                RET_SAVE()
            Case "Delete"                   '削除
                RET_DELETE()
            Case "Close"                    '終了
                Me.Close()
                Me.Dispose()
                ' The label sits at the end of the Sub, so this jump simply leaves it after the
                ' form is disposed.
                GoTo Err_Renamed
            Case Else
        End Select
        Exit Sub
Err_Renamed:
    End Sub
    '保存（追加・更新）
    Private Sub RET_SAVE()
        ' Saves every grid row to SHFDropList after one confirmation, then reloads the grid. An
        ' error at any step ends the Sub silently, and rows already written stay written.
        On Error GoTo Err_Renamed
        Dim STRCNT As String = ""
        Dim STRNAM As String = ""
        Dim STRLisNo As String = ""
        Dim STRLisNam As String = ""
        Dim intRtn As Integer
        Dim OBJtable As DataTable
        With DirectCast(Me.Controls(SDGV), CS_DATAGRIDVIEW)
            ' EndEdit commits the text still in the editor so the checks below see it.
            ' PS_GRID_DROPBLANK then runs on the grid before anything is checked.
            .EndEdit() : PS_GRID_DROPBLANK(DirectCast(Me.Controls(SDGV), CS_DATAGRIDVIEW))
            '新規処理
            For ROWCNT As Integer = 0 To .RowCount - 1 Step 1
                ' Rows before NewRowIndex are the data rows, so the placeholder is skipped. One
                ' row with an empty number or name stops the whole save before the confirmation,
                ' and nothing is written.
                If ROWCNT < .NewRowIndex Then
                    If "" = .Rows(ROWCNT).Cells(1).FormattedValue Or "" = .Rows(ROWCNT).Cells(0).FormattedValue Then
                        'XMLMSG 2139
                        'this.name,"Item"&Save,"Nothing"
                        PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Name, "Function", "Item" & PF_XMLSTRING_INDEX("Save"), "MsgBox" & PF_XMLSTRING_INDEX("Nothing"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                        '処理終了
                        Exit Sub
                    End If
                End If
            Next
            'XMLMSG 2060
            'this.name,"Item"&"Save","Run"
            If MsgBoxResult.Yes =
                    PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Name, "Function", "Item" & PF_XMLSTRING_INDEX("Save"), "MsgBox" & PF_XMLSTRING_INDEX("Run"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing) Then
                For ROWCNT As Integer = 0 To .RowCount - 1 Step 1
                    If ROWCNT < .NewRowIndex Then
                        If "" <> .Rows(ROWCNT).Cells(0).FormattedValue Then
                            ' The number is placed in the SQL without quotes because ListNo is
                            ' numeric. The row count decides between insert and rename.
                            PD_SQLWORK = "Select Count([ListNo]) as CT From SHFDropList Where ListNo = " & .Rows(ROWCNT).Cells(0).FormattedValue
                            STRCNT = PF_EXECUTESCALAR(PD_SQLWORK, 2, False)
                            ' For example, number 12 with no rows in the table gives "0", and a
                            ' single row is inserted with DropNo -999999999. If list 12 already
                            ' has three rows, the Update renames all three. Doubling single quotes
                            ' keeps a name such as O'Neil inside the SQL literal.
                            If "0" = STRCNT Then
                                '登録
                                PD_SQLWORK _
                                    = "INSERT INTO SHFDropList ( ListNo, ListNam, DropNo ) Values(" & .Rows(ROWCNT).Cells(0).FormattedValue & ",'" & Replace(CStr(.Rows(ROWCNT).Cells(1).FormattedValue), "'", "''") & "',-999999999)"
                            Else
                                '修正
                                PD_SQLWORK _
                                    = "Update SHFDropList Set ListNam='" & Replace(CStr(.Rows(ROWCNT).Cells(1).FormattedValue), "'", "''") & "' Where ListNo = " & CStr(.Rows(ROWCNT).Cells(0).FormattedValue)
                            End If
                            intRtn = PF_EXECUTENONQUERY(PD_SQLWORK, 2, False)
                        End If
                    End If
                Next
                'XMLMSG 0091
                'this.name,"Item"&"Save","Complete"
                PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Name, "Function", "Item" & PF_XMLSTRING_INDEX("Save"), "MsgBox" & PF_XMLSTRING_INDEX("Complete"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                ' Keeps the current row's number before rebinding. Setting DataSource resets the
                ' current cell, and the loop below puts the cursor back on the same list.
                STRLisNo = .Rows(.CurrentRow.Index).Cells(0).FormattedValue.ToString()
                OBJtable = New DataTable
                OBJtable.Columns.Add("ListNo", Type.GetType("System.Int32"))
                OBJtable.Columns.Add("ListNam", Type.GetType("System.String"))
                OBJtable.Columns.Add("Cnt", Type.GetType("System.Int32"))
                ' Counts, per list, the rows whose DropNo is not -999999999. A list saved just
                ' now, which has only its inserted row, shows 0. The grouping includes ListNam, so
                ' rows of one number with different names would show as separate grid rows, and
                ' RET_EDITRUN refuses to open that case.
                PD_SQLWORK _
                    = "Select ListNo,ListNam,Sum(IIF(-999999999=DropNo,0,1)) As Cnt From SHFDropList Group By ListNo,ListNam"
                PDADAPTER_HOJYO = New OleDb.OleDbDataAdapter(PD_SQLWORK, PDCONNECTION_HOJYO)
                PDADAPTER_HOJYO.Fill(OBJtable)
                SINTSETROWS = OBJtable.Rows.Count
                With DirectCast(Me.Controls(SDGV), CS_DATAGRIDVIEW)
                    ' The new table becomes the DataSource and has no pending changes yet.
                    ' EnabledChanged later calls GetChanges on this same table.
                    .DataSource = OBJtable
                End With
                ' Matches on the formatted number text. If nothing matches, the cursor stays where
                ' the rebinding left it.
                For ROWCNT As Integer = 0 To .Rows.Count - 1 Step 1
                    If STRLisNo = .Rows(ROWCNT).Cells(0).FormattedValue.ToString() Then
                        .CurrentCell = .Rows(ROWCNT).Cells(0)
                        Exit For
                    End If
                Next
                OBJtable.Dispose()
                PDADAPTER_HOJYO.Dispose()
            End If
        End With
        Exit Sub
Err_Renamed:
    End Sub
    '削除処理
    Private Sub RET_DELETE()
        ' Deletes the current row's list after a confirmation that shows its name. Errors end the
        ' Sub silently.
        On Error GoTo Err_Renamed

        Dim STRNAM As String
        Dim intCurRow As Integer
        Dim intLisNo As Integer
        Dim MsgBoxType As PD_XML_MSGBOX_TYPE
        With DirectCast(Me.Controls(SDGV), CS_DATAGRIDVIEW)
            MsgBoxType = PF_GETXMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Name, "Function", "Item" & PF_XMLSTRING_INDEX("Delete"), "MsgBox" & PF_XMLSTRING_INDEX("Run"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            ' The list name is put in front of the confirmation text, so the user sees which list
            ' will be removed. Its row is taken before the question: Mono disables and enables the form around a
            ' message box, and EnabledChanged binds the grid again, which puts the current row back on the first.
            intCurRow = .CurrentRow.Index
            If MsgBoxResult.Yes = MsgBox(.Rows(intCurRow).Cells("ListNam").FormattedValue & MsgBoxType.sMSGTEXT, MsgBoxType.sMSGSTYLE, MsgBoxType.sMSGTITLE) Then

                ' The number is read from the bound Value, not the formatted text, and is used in
                ' the Delete.
                intLisNo = CType(.Rows(intCurRow).Cells("ListNo").Value, Integer)

                ' Removes every SHFDropList row with this number, both the list's own row and all
                ' its entries.
                PD_SQLWORK = "Delete From SHFDropList Where ListNo = " & intLisNo
                PF_EXECUTENONQUERY(PD_SQLWORK, 2, False)
                ' The grid row is removed directly instead of reloading the grid, so the count and
                ' order shown stay as they were. Its row goes from the table (Mono's Rows.RemoveAt drops only the grid row).
                .DataSource.Rows.Remove(CType(.Rows(intCurRow).DataBoundItem, DataRowView).Row)
                SINTSETROWS = .Rows.Count
            End If
        End With

        Exit Sub
Err_Renamed:
    End Sub
    '編集処理

    Private Sub RET_EDITRUN()

        '2019/2/15 追加開始
        Dim sintJOINEDCNT As Integer = 0
        ' Holds the current row's name. It goes into the name-consistency query and is handed to
        ' FRComboData.
        Dim STRLisNam As String
        STRLisNam = ""
        '2019/2/15 追加終了

        If "" = (DirectCast(Me.Controls(SDGV), CS_DATAGRIDVIEW)).Rows((DirectCast(Me.Controls(SDGV), CS_DATAGRIDVIEW)).CurrentRow.Index).Cells("ListNo").FormattedValue Then
            ' On the placeholder or a row with no number, nothing happens, and no edit is
            ' committed.
            Exit Sub
        End If
        With DirectCast(Me.Controls(SDGV), CS_DATAGRIDVIEW)
            .EndEdit()
            ' EndEdit commits any open edit and runs CellValidating, so the number is checked
            ' again on the committed value.
            If "" = .Rows(.CurrentRow.Index).Cells("ListNo").FormattedValue Then
                Exit Sub
            End If
            ' A list without a name shows a message, and the editor is not opened.
            If "" = .Rows(.CurrentRow.Index).Cells("ListNam").FormattedValue Then
                'XMLMSG 2072
                'this.name,"Item"&"EditRun","ListNameNull"
                PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, _
                    "DspMessage", Name, "Function", _
                    "Item" & PF_XMLSTRING_INDEX("EditRun"), _
                    "MsgBox" & PF_XMLSTRING_INDEX("ListNameNull"), _
                    Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            Else
                '2019/2/15 追加開始
                sintJOINEDCNT = .Rows(.CurrentRow.Index).Cells("ListNo").FormattedValue
                ' The number was taken from the formatted text by implicit conversion to Integer.
                ' The name is kept as shown in the grid.
                STRLisNam = .Rows(.CurrentRow.Index).Cells("ListNam").FormattedValue

                Dim OBJAdapter As OleDb.OleDbDataAdapter
                Dim OBJtable As DataTable
                Dim CT As Integer
                ' Finds rows of this number whose stored name differs from the name in the grid,
                ' which means a rename has not been saved yet. For example, list 7 is stored as
                ' "A" and the grid shows "B": the query returns the "A" rows, CT is above 0, and
                ' the editor stays closed until the user saves.
                PD_SQLWORK = "Select * From SHFDropList Where ListNo = " & sintJOINEDCNT & " And ListNam <> '" & Replace(STRLisNam, "'", "''") & "'"
                OBJAdapter = New OleDb.OleDbDataAdapter(PD_SQLWORK, PDCONNECTION_HOJYO)
                OBJtable = New DataTable
                OBJAdapter.Fill(OBJtable)
                CT = OBJtable.Rows.Count
                OBJtable.Dispose()
                OBJAdapter.Dispose()
                If CT > 0 Then
                    'XMLMSG 2087
                    'this.name,"Item"&"EditRun","ListNameChange"
                    PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Name, "Function", "Item" & PF_XMLSTRING_INDEX("EditRun"), "MsgBox" & PF_XMLSTRING_INDEX("ListNameChange"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                    Exit Sub
                End If
                '2019/2/15 追加終了

                Dim fRComboData As FRComboData = New FRComboData
                ' The editor gets the list number, its name and this form as its owner.
                fRComboData.CustomListNo = sintJOINEDCNT
                fRComboData.CustomListName = STRLisNam
                fRComboData.CustomOwnerForm = Me
                ' The entry editor is not modal. This screen is minimized and disabled while it is
                ' open. Enabling it again fires EnabledChanged, which refreshes the menu and the
                ' counts.
                ' The parent set before Show, as for FRList in FMMenu.SMenuRet.
                fRComboData.MdiParent = FMMain
                fRComboData.Show()
                Me.WindowState = FormWindowState.Minimized
                Me.Enabled = False
            End If
        End With
    End Sub
#End Region

#Region "Form Method/Event"
    Private Sub FRComboList_EnabledChanged(sender As Object, e As EventArgs) Handles Me.EnabledChanged
        Dim OBJtable As DataTable
        ' Mono also disables and enables the form around every message box: rows not saved yet are kept.
        If Me.Enabled AndAlso DirectCast(Me.Controls(SDGV), CS_DATAGRIDVIEW).DataSource.GetChanges() Is Nothing Then
            '初期表示時　Fnc　と　Fix
            If PF_MENUSTRIPSET(PD_SYSTEM_SETTING.sRunMessageXML, Me.Name, "", FMMain.FncMenu, True) = False Then
                MsgBox("Function Set Err")
            End If

            '-----------------------------------
            '初期設定（FncMenu）
            '-----------------------------------
            For TPMENU As Integer = 0 To FMMain.FncMenu.Items.Count - 1 Step 1
                ' Hooks FncMenu_Click to each top-level item and to each of its drop-down items as
                ' they stand after PF_MENUSTRIPSET, the same loop as in Load.
                AddHandler FMMain.FncMenu.Items(TPMENU).Click, _
                    New EventHandler(AddressOf FncMenu_Click)
                For SBMENU As Integer = 0 To CType(FMMain.FncMenu.Items(TPMENU), ToolStripMenuItem).DropDownItems.Count - 1 Step 1
                    AddHandler CType(FMMain.FncMenu.Items(TPMENU), ToolStripMenuItem).DropDownItems(SBMENU).Click, _
                        New EventHandler(AddressOf FncMenu_Click)
                Next
            Next

            'OBJtable
            OBJtable = New DataTable
            OBJtable.Columns.Add("ListNo", Type.GetType("System.Int32"))
            OBJtable.Columns.Add("ListNam", Type.GetType("System.String"))
            OBJtable.Columns.Add("Cnt", Type.GetType("System.Int32"))
            ' Counts entries per list as rows whose DropNo is null or not -999999999. This is the
            ' same query as the first load in Load.
            PD_SQLWORK = "Select ListNo,ListNam,Sum(IIF((IsNull(DropNo) Or Not -999999999=DropNo),1,0)) As Cnt From SHFDropList Group By ListNo,ListNam"
            PDADAPTER_HOJYO = New OleDb.OleDbDataAdapter(PD_SQLWORK, PDCONNECTION_HOJYO)
            PDADAPTER_HOJYO.Fill(OBJtable)
            SINTSETROWS = OBJtable.Rows.Count
            With DirectCast(Me.Controls(SDGV), CS_DATAGRIDVIEW)
                .DataSource = OBJtable
            End With
        End If
    End Sub

    Private Sub FRComboList_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Restores the normal size because the form may still be minimized from RET_EDITRUN. It
        ' then enables every top-level function menu item again.
        Me.WindowState = FormWindowState.Normal
        For Each OBJ As ToolStripMenuItem In FMMain.FncMenu.Items
            OBJ.Enabled = True
        Next
        PD_PRINTIMAGE_COPY = Nothing
        'ファンクションキー制御R
        Call PS_FORM_FUNCTIONSET()
        ' FMMenu, which Load closed and disposed, is shown again when this list screen closes.
        FMMenu.Show()
    End Sub

    Private Sub FRComboList_Load(sender As Object, e As EventArgs) Handles Me.Load
        'Form名を設定する
        Me.Name = "FRComboList"
        Dim SINTSETCOL As Integer = 0
        Dim SINTWDTCOL As Integer = 0
        ' The form sits inside FMMain, and its texts come from the XML entry for this form.
        MdiParent = FMMain
        Font = PD_FONT_POPUP
        Text = PF_GETXMLSTRING(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Name, "Form", "Text", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)

        '-----------------------------------
        'グリッドビュー作成
        '-----------------------------------
        Dim GridView As New CS_DATAGRIDVIEW
        ' The grid is created in code and not by the designer. Its events are therefore wired with
        ' AddHandler further down instead of Handles.
        GridView.Dock = DockStyle.Fill
        GridView.Name = "gridComboList"
        Me.Controls.Add(GridView)

        With GridView
            'スクロールバーを表示する
            .ScrollBars = ScrollBars.Both
            '列をサイズ変更不可にする
            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
            ' Header height is 1.2 times the text height, and header resizing is off so that
            ' height stays fixed.
            .ColumnHeadersHeight = CInt(PF_TEXTHEIGHT(.Font) * 1.2)
            '最下行に新しい行を追加する
            .AllowUserToAddRows = True
            '行の削除を許可しない
            .AllowUserToDeleteRows = False
            '1行ごとに背景色を変更する
            .AlternatingRowsDefaultCellStyle.BackColor = Color.LightGray
            '行の高さを自動合わせを無効にする
            .AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.None
            '行見出しの幅を自動的に調整する
            .RowHeadersWidth = PF_FORM_STRINGSIZE(Me, .Font, 4, Nothing).Width
            'コントロール内にドロップされたデータを受け入れる(無効）
            .AllowDrop = False
            '複数行選択の禁止
            .MultiSelect = False
            '行を選択
            .SelectionMode = DataGridViewSelectionMode.RowHeaderSelect
            '列（text）の設定
            Dim lxEL2 As Xml.XmlElement
            Dim colTXT As DataGridViewTextBoxColumn
            ' Each Field element under this form's DataGridView entry defines one column, in
            ' order.
            Dim lxNDL = PF_GETXMLNODELIST(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Name, "DataGridView", "Field", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            For IK As Integer = 0 To lxNDL.Count - 1 Step 1
                lxEL2 = lxNDL(IK)
                Select Case lxEL2.GetAttribute("Style")
                    Case "TextBox"
                        colTXT = New DataGridViewTextBoxColumn
                        .Columns.Add(colTXT)
                End Select
                ' Columns(IK) pairs the IK-th field with the IK-th column. Each field must
                ' therefore add exactly one column (Style TextBox) for the two to line up.
                With .Columns(IK)
                    '列見出し
                    '普通でのソート機能を選択
                    .SortMode = DataGridViewColumnSortMode.Programmatic
                    ' Column 2 is the count. Making it read-only matches CellBeginEdit, which also
                    ' blocks it.
                    If 2 = IK Then
                        '参照
                        .ReadOnly = True
                    End If
                    For INT1 As Integer = 0 To lxNDL(IK).ChildNodes.Count - 1 Step 1
                        Select Case lxNDL(IK).ChildNodes(INT1).Name

                            Case "Digit"
                                ' Digit gives the width in characters, measured with the grid's
                                ' font. A Digit of 0 hides the column. Visible widths add up in
                                ' SINTWDTCOL to size the form below.
                                .Width = (PF_FORM_STRINGSIZE(Me, CType(Me.Controls(SDGV), CS_DATAGRIDVIEW).Font, CInt(lxNDL(IK).ChildNodes(INT1).InnerText), Nothing)).Width
                                If CInt(lxNDL(IK).ChildNodes(INT1).InnerText) = 0 Then
                                    '非表示
                                    .Visible = False
                                Else
                                    .Visible = True
                                    SINTWDTCOL = SINTWDTCOL + .Width
                                End If
                            Case "Name"
                                'フィールド名（項目名称）
                                .Name = lxNDL(IK).ChildNodes(INT1).InnerText
                            Case "Text"
                                .HeaderText = lxNDL(IK).ChildNodes(INT1).InnerText
                            Case "Mapping"
                                ' Mapping binds the column to a table column (ListNo, ListNam or
                                ' Cnt). Name is the key that RET_EDITRUN and RET_DELETE use to
                                ' read cells.
                                .DataPropertyName = lxNDL(IK).ChildNodes(INT1).InnerText
                            Case "ToolTip"
                                .ToolTipText = lxNDL(IK).ChildNodes(INT1).InnerText
                            Case "Alignment"
                                ' "右" aligns right, "中" aligns center, and any other value or none
                                ' aligns left.
                                Select Case lxNDL(IK).ChildNodes(INT1).InnerText
                                    Case "右"
                                        'DataGridViewの場宝
                                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                                    Case "中"
                                        'DataGridViewの場宝
                                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                                    Case Else
                                        'DataGridViewの場宝
                                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                                End Select
                        End Select
                    Next
                End With
            Next
        End With

        '-----------------------------------
        '初期表示メニュー消去
        '-----------------------------------
        FMMenu.Close()
        ' The menu form is closed while this screen is open. FormClosed shows it again.
        FMMenu.Dispose()

        '初画面表示
        Dim OBJtable As DataTable = New DataTable
        ' The columns are declared before Fill, which fixes their types as Int32, String and
        ' Int32. The same query is used as in EnabledChanged.
        OBJtable.Columns.Add("ListNo", Type.GetType("System.Int32"))
        OBJtable.Columns.Add("ListNam", Type.GetType("System.String"))
        OBJtable.Columns.Add("Cnt", Type.GetType("System.Int32"))
        PD_SQLWORK = "Select ListNo,ListNam,Sum(IIF((IsNull(DropNo) Or Not -999999999=DropNo),1,0)) As Cnt From SHFDropList Group By ListNo,ListNam"
        PDADAPTER_HOJYO = New OleDb.OleDbDataAdapter(PD_SQLWORK, PDCONNECTION_HOJYO)
        PDADAPTER_HOJYO.Fill(OBJtable)
        With DirectCast(Me.Controls(SDGV), CS_DATAGRIDVIEW)
            .DataSource = OBJtable
            AddHandler .CellValidating, _
                   New DataGridViewCellValidatingEventHandler(AddressOf Me.GridView_CellValidating)
            AddHandler .CellBeginEdit, _
                       New DataGridViewCellCancelEventHandler(AddressOf Me.GridView_CellBeginEdit)
            AddHandler .CellValueChanged, _
                New DataGridViewCellEventHandler(AddressOf Me.GridView_CellValueChanged)
            AddHandler .CellDoubleClick, _
            New DataGridViewCellEventHandler(AddressOf Me.GridView_CellDoubleClick)
            AddHandler .EditingControlShowing, _
               New DataGridViewEditingControlShowingEventHandler(AddressOf Me.GridView_EditingControlShowing)
            AddHandler .UserAddedRow, AddressOf PS_GRID_USERADDEDROW

            ' The form width is twice the row-header width, plus all visible column widths, plus
            ' the vertical scrollbar width. For example, a 40-pixel header and columns of 60, 200
            ' and 50 give 80 + 310 plus the scrollbar.
            Me.Width = CInt(.RowHeadersWidth * 2 + SINTWDTCOL + SystemInformation.VerticalScrollBarWidth)
        End With

        ' The height is 70% of FMMain's client height, so 800 gives 560. The form is placed at the
        ' top-left corner.
        Height = CInt(FMMain.ClientSize.Height * 0.7)
        Me.Location = New Point(0, 0)
        OBJtable.Dispose()
        PDADAPTER_HOJYO.Dispose()


        '--------------------
        '初期設定（Fix)
        '--------------------
        If PF_MENUSTRIPSET(PD_SYSTEM_SETTING.sRunMessageXML, Me.Name, "", FMMain.FncMenu, True) = False Then
            ' PF_MENUSTRIPSET loads this form's function menu into FMMain.FncMenu. A failure only
            ' shows this message, and the rest of Load still runs.
            MsgBox("Function Set Err")
        End If

        '-----------------------------------
        '初期設定（FncMenu）
        '-----------------------------------
        For TPMENU As Integer = 0 To FMMain.FncMenu.Items.Count - 1 Step 1
            ' Every top-level item and each of its drop-down items gets FncMenu_Click, and the
            ' item's Tag picks the command.
            AddHandler FMMain.FncMenu.Items(TPMENU).Click, _
                New EventHandler(AddressOf FncMenu_Click)
            For SBMENU As Integer = 0 To CType(FMMain.FncMenu.Items(TPMENU), ToolStripMenuItem).DropDownItems.Count - 1 Step 1
                AddHandler CType(FMMain.FncMenu.Items(TPMENU), ToolStripMenuItem).DropDownItems(SBMENU).Click, _
                    New EventHandler(AddressOf FncMenu_Click)
            Next
        Next
    End Sub
#End Region
End Class
