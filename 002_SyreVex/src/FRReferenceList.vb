''' <summary>
''' Shows the list numbers and names from SHFDataList in a grid, lets the user add new ones, and
''' saves them, deletes them or opens one in FRReferenceData. Load builds the grid's columns from
''' this form's XML field entries, fills the grid from a grouped query, wires the grid events and
''' attaches FncMenu_Click to the shared function menu, which hands each item's Tag to FUNCTION_RET
''' to run the save, edit-run, delete or close action. CellBeginEdit, the key filter and
''' CellValidating together keep column 0 a unique whole number from 1 to 999, typed only on rows
''' that have no number yet. While the editor form is open this form is minimized and disabled; when
''' it is enabled again, EnabledChanged may rebuild the menu and reload the grid. Each action writes
''' its SQL text into BasConst.PD_SQLWORK and replaces BasConst.PDADAPTER_HOJYO, overwriting what
''' was there before.
''' </summary>
Public Class FRReferenceList

    ''' <summary>
    ''' Name given to the grid at load; every handler finds the grid again through Controls(SDGV)
    ''' instead of keeping a field for it.
    ''' </summary>
    Private Const SDGV As String = "gridReferenceList"
    ''' <summary>
    ''' Row count of the table last bound to the grid, set again after each load, save, delete and
    ''' reload.
    ''' </summary>
    Private SINTSETROWS As Integer = 0

    ''' <summary>
    ''' Decides which cells may enter edit mode. On the new-row placeholder any column but 2 is
    ''' editable. On existing rows column 0 is editable only while it is blank, so a saved list
    ''' number can't be changed, column 1 is always editable, and every other column never is.
    ''' </summary>
    Private Sub GridView_CellBeginEdit(ByVal sender As Object, ByVal e As DataGridViewCellCancelEventArgs)

        Dim wk_Grid As DataGridView = CType(sender, DataGridView)

        ' NewRowIndex is the blank placeholder row that AllowUserToAddRows keeps at the bottom of
        ' the grid.
        If e.RowIndex = wk_Grid.NewRowIndex Then
            If e.ColumnIndex = 2 Then
                '最終行は表示の為、２列目は編集不可とする。
                e.Cancel = True
            Else
                e.Cancel = False
            End If
        Else
            Select Case e.ColumnIndex
                Case 0
                    '1列目但し値がNULL以外か
                    If "" = wk_Grid.Rows(e.RowIndex).Cells(e.ColumnIndex).FormattedValue Then
                        e.Cancel = False
                    Else
                        e.Cancel = True
                    End If
                Case 1
                    e.Cancel = False
                Case Else
                    e.Cancel = True
            End Select
        End If

        wk_Grid = Nothing

    End Sub

    ''' <summary>
    ''' The grid reuses one text editing control for all of its text columns. The handler is
    ''' therefore removed every time and added back only for column 0; otherwise, after a column-0
    ''' edit, the digit filter would stay on for column 1.
    ''' </summary>
    Private Sub GridView_EditingControlShowing(ByVal sender As Object, ByVal e As DataGridViewEditingControlShowingEventArgs)

        '表示されたコントロールがTextBoxの場合、イベントハンドラを追加する。
        If TypeOf e.Control Is DataGridViewTextBoxEditingControl Then

            Dim wk_Grid As DataGridView = CType(sender, DataGridView)
            Dim wk_Edit As DataGridViewTextBoxEditingControl = CType(e.Control, DataGridViewTextBoxEditingControl)

            'イベントハンドラを削除してから追加する
            '同じイベントハンドラを複数追加しないようにするため
            RemoveHandler wk_Edit.KeyPress, AddressOf GridViewTextBox_KeyPress

            '0列目のみ
            If wk_Grid.CurrentCell.OwningColumn.Index = 0 Then
                '数字0～9のみの条件関数設定
                AddHandler wk_Edit.KeyPress, AddressOf GridViewTextBox_KeyPress
            End If

        End If

    End Sub

    ''' <summary>
    ''' Lets through 0-9, the minus sign and backspace, and swallows every other key by setting
    ''' Handled. Pasted text raises no KeyPress, and a lone "-" or "-3" passes here, so
    ''' CellValidating still parses and range-checks the value.
    ''' </summary>
    Private Sub GridViewTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)

        Dim wk_KeyChar As Char = e.KeyChar

        ' AndAlso binds tighter than OrElse, so this reads as (a digit) or a minus sign or
        ' backspace.
        If "0"c <= wk_KeyChar AndAlso wk_KeyChar <= "9"c OrElse wk_KeyChar = "-"c OrElse wk_KeyChar = vbBack Then
            'すべて正常
        Else
            '入力キャンセル処理
            e.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' Checks a number typed into column 0 before the cell accepts it. Each rejection shows the XML
    ''' message for field 0 and sets Cancel, so focus stays in the cell.
    ''' </summary>
    Private Sub GridView_CellValidating(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs)
        If PF_GRID_REFUSEDAGAIN(sender, e) Then Exit Sub   ' Mono validates a refused cell again after its message (BasForm.MonoWorkarounds)

        '変更後処理
        Dim wk_MSGBOX As New PD_XML_MSGBOX_TYPE
        wk_MSGBOX = Nothing


        '表示されているDataGridViewコントロールを取得する
        Dim wk_Grid As CS_DATAGRIDVIEW = DirectCast(Controls(SDGV), CS_DATAGRIDVIEW)

        '最終行、またはListNo未入力行に値を入れた場合のみ処理を行う
        If wk_Grid.CurrentRow.Index = wk_Grid.NewRowIndex - 1 OrElse ("" = CStr(wk_Grid.Rows(e.RowIndex).Cells(0).FormattedValue) AndAlso "" <> e.FormattedValue.ToString) Then

            '1列目のみ
            If e.ColumnIndex = 0 Then
                '[ListNo]必須入力
                If "" = e.FormattedValue.ToString Then

                    Call PF_XMLMSGBOX(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, CS_MESSAGETYPE.DSPMESSAGE,
                                        Me.Name, CONTROLS_TYPE.DATAGRIDVIEW, "Field" & PF_XMLSTRING_INDEX(0), "MsgBox" & PF_XMLSTRING_INDEX("ListNoNull"))

                    e.Cancel = True

                ElseIf Not Integer.TryParse(e.FormattedValue.ToString, Nothing) Then

                    ' Text that isn't an Integer, such as "1-2" or a number past the Integer
                    ' range, gets the same Over message as an out-of-range number.
                    Call PF_XMLMSGBOX(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, CS_MESSAGETYPE.DSPMESSAGE,
                                        Me.Name, CONTROLS_TYPE.DATAGRIDVIEW, "Field" & PF_XMLSTRING_INDEX(0), "MsgBox" & PF_XMLSTRING_INDEX("Over"))

                    e.Cancel = True
                ElseIf 999 < CInt(e.FormattedValue.ToString) Then

                    ' The accepted range is 1 to 999. "1000" lands here, and "0" or "-3" lands in
                    ' the next branch.
                    Call PF_XMLMSGBOX(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, CS_MESSAGETYPE.DSPMESSAGE,
                                        Me.Name, CONTROLS_TYPE.DATAGRIDVIEW, "Field" & PF_XMLSTRING_INDEX(0), "MsgBox" & PF_XMLSTRING_INDEX("Over"))

                    e.Cancel = True
                ElseIf 1 > CInt(e.FormattedValue.ToString) Then

                    Call PF_XMLMSGBOX(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, CS_MESSAGETYPE.DSPMESSAGE,
                                        Me.Name, CONTROLS_TYPE.DATAGRIDVIEW, "Field" & PF_XMLSTRING_INDEX(0), "MsgBox" & PF_XMLSTRING_INDEX("Over"))

                    e.Cancel = True
                Else
                    'ListNo、重複チェック
                    Dim wk_New As Integer = CInt(e.FormattedValue)

                    ' Compares the new number with column 0 of every other row and skips blank
                    ' cells. Typing 7 while another row already holds 7 shows Overlap and stops at
                    ' the first match. Rows.Count includes the placeholder, whose blank cell is
                    ' skipped.
                    For i As Integer = 0 To wk_Grid.Rows.Count - 1

                        If Not (i = e.RowIndex) AndAlso "" <> CStr(wk_Grid.Rows(i).Cells(0).FormattedValue) Then
                            ' The other row's Value is converted rather than its text, so a bound
                            ' Int32 and a still-unsaved typed string both compare as numbers.
                            If wk_New = CInt(wk_Grid.Rows(i).Cells(0).Value) Then
                                Call PF_XMLMSGBOX(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, CS_MESSAGETYPE.DSPMESSAGE,
                                        Me.Name, CONTROLS_TYPE.DATAGRIDVIEW, "Field" & PF_XMLSTRING_INDEX(0), "MsgBox" & PF_XMLSTRING_INDEX("Overlap"))

                                e.Cancel = True
                                Exit For
                            End If
                        End If

                    Next

                End If
            End If

        End If

        wk_Grid = Nothing

    End Sub

    ''' <summary>
    ''' While a cell's editor is open and that same cell's value changes, copies the cell value back
    ''' into the editor text so the two agree. A Nothing value leaves the editor text as it is.
    ''' </summary>
    Private Sub GridView_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs)

        Dim wk_Grid As CS_DATAGRIDVIEW = DirectCast(Controls(SDGV), CS_DATAGRIDVIEW)

        '入力中の時
        If wk_Grid.IsCurrentCellInEditMode Then
            If e.RowIndex = wk_Grid.CurrentCell.RowIndex AndAlso e.ColumnIndex = wk_Grid.CurrentCell.ColumnIndex Then
                If Not (wk_Grid.EditingControl Is Nothing) Then
                    Dim wkEditingControl As IDataGridViewEditingControl = wk_Grid.EditingControl
                    If DirectCast(Controls(SDGV), CS_DATAGRIDVIEW).CurrentCell.Value IsNot Nothing Then
                        wkEditingControl.EditingControlFormattedValue = CStr(DirectCast(Controls(SDGV), CS_DATAGRIDVIEW).CurrentCell.Value)
                    End If
                    wkEditingControl = Nothing
                End If
            End If
        End If

        wk_Grid = Nothing

    End Sub

    ''' <summary>
    ''' Double-clicking runs the same check-and-open path as the EditRun menu item. That path uses
    ''' the grid's current row, not this event's arguments.
    ''' </summary>
    Private Sub GridView_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs)

        '起動処理
        Call RET_EDITRUN()

    End Sub

    ''' <summary>
    ''' Each function-menu item, top level or drop-down, carries its action name in Tag, which is
    ''' passed on as the action string.
    ''' </summary>
    Private Sub FncMenu_Click(ByVal Sender As System.Object, ByVal e As System.EventArgs)
        Call FUNCTION_RET(CType(Sender, ToolStripMenuItem).Tag)
    End Sub

    ''' <summary>
    ''' Dispatches an action name to its routine. An unknown name or Nothing matches no Case and
    ''' does nothing.
    ''' </summary>
    Private Sub FUNCTION_RET(Optional ByVal strRetSyori As String = Nothing)

        ' The error label shows the error, so any error in an action ends it with a message.
        On Error GoTo PF_ERROR

        Select Case strRetSyori
            Case "Save"
                Call RET_SAVE()
            Case "EditRun"
                Call RET_EDITRUN()
            Case "Delete"
                Call RET_DELETE()
            ' Close raises FormClosed, which resets the shared menu and shows FMMenu again.
            Case "Close"
                'フォームを閉じる
                Me.Close()
                Me.Dispose()
        End Select

        Exit Sub
PF_ERROR:
        MsgBox(Err.Description)
    End Sub

    ''' <summary>
    ''' Saves every numbered grid row into SHFDataList and then reloads the grid from the database.
    ''' After ending the edit and dropping blank rows, it refuses to save if any row above the
    ''' placeholder lacks a number or a name. Otherwise, once the user confirms, it inserts numbers
    ''' the table doesn't have yet and updates the name of numbers it already has.
    ''' </summary>
    Private Sub RET_SAVE()


        On Error GoTo PF_ERROR

        Dim wk_Grid As CS_DATAGRIDVIEW = DirectCast(Controls(SDGV), CS_DATAGRIDVIEW)
        Dim wk_CNT As String = ""

        '以下、ユーザーコントロール内

        wk_Grid.EndEdit() : PS_GRID_DROPBLANK(wk_Grid)


        ' Only rows above NewRowIndex are checked; the placeholder is always blank and would
        ' otherwise block every save.
        For i As Integer = 0 To wk_Grid.RowCount - 1
            If i < wk_Grid.NewRowIndex Then
                If wk_Grid.Rows(i).Cells(1).FormattedValue = "" OrElse wk_Grid.Rows(i).Cells(0).FormattedValue = "" Then
                    Call PF_XMLMSGBOX(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, CS_MESSAGETYPE.DSPMESSAGE,
                                            Me.Name, CONTROLS_TYPE.FUNCTION,
                                            CONTROLS_ITEM_TYPE.ITEM & PF_XMLSTRING_INDEX("Save"), CONTROLS_ITEM_TYPE.MSGBOX & PF_XMLSTRING_INDEX("Nothing"))
                    Exit Sub
                End If
            End If
        Next

        ' A No answer ends the routine with nothing written and the grid unchanged.
        If MsgBoxResult.Yes =
             PF_XMLMSGBOX(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, CS_MESSAGETYPE.DSPMESSAGE,
                                                           Me.Name, CONTROLS_TYPE.FUNCTION,
                                                           CONTROLS_ITEM_TYPE.ITEM & PF_XMLSTRING_INDEX("Save"), CONTROLS_ITEM_TYPE.MSGBOX & PF_XMLSTRING_INDEX("Run")) Then

            'Add [DSF_001]
            Dim wk_DSF_001 As String = "Dummy Data"


            'UPDATE & INSERT
            For i As Integer = 0 To wk_Grid.RowCount - 1

                ' Rows with a blank number are skipped; the check above already stopped the save
                ' for such rows, so in practice this passes over only the placeholder.
                If "" <> wk_Grid.Rows(i).Cells(0).FormattedValue Then

                    'Select
                    BasConst.PD_SQLWORK = "Select Count([ListNo]) as CT From SHFDataList Where ListNo = " & wk_Grid.Rows(i).Cells(0).FormattedValue

                    ' The count comes back as text. Only an exact "0" counts as a new number; any
                    ' other result leads to UPDATE.
                    wk_CNT = PF_EXECUTESCALAR(BasConst.PD_SQLWORK, 2, False)

                    ' New rows get the fixed marker text in DSF_001, which the grid query's Cnt
                    ' counts as 0. Single quotes in the name are doubled, so a'b is written as
                    ' a''b.
                    If "0" = wk_CNT Then
                        'INSERT
                        BasConst.PD_SQLWORK = "INSERT INTO SHFDataList ( " &
                                              "ListNo, " &
                                              "ListNam, " & "DSF_001 ) Values(" &
                                                wk_Grid.Rows(i).Cells(0).FormattedValue & "," & "'" &
                                                Replace(CStr(wk_Grid.Rows(i).Cells(1).FormattedValue), "'", "''") & "'," & "'" &
                                                "-Torbenor-DummyData-Torbenor-DummyData-" & "'" & ")"

                    Else
                        'UPDATE
                        BasConst.PD_SQLWORK = "Update SHFDataList " &
                                                  "Set ListNam='" & Replace(CStr(wk_Grid.Rows(i).Cells(1).FormattedValue), "'", "''") & "' Where ListNo = " & CStr(wk_Grid.Rows(i).Cells(0).FormattedValue)
                    End If

                    ' Each row runs its own statement. An error jumps to PF_ERROR and leaves the
                    ' rows already written in place.
                    PF_EXECUTENONQUERY(BasConst.PD_SQLWORK, 2, False)
                End If
            Next

            Call PF_XMLMSGBOX(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, CS_MESSAGETYPE.DSPMESSAGE,
                                    Me.Name, CONTROLS_TYPE.FUNCTION,
                                    CONTROLS_ITEM_TYPE.ITEM & PF_XMLSTRING_INDEX("Save"), CONTROLS_ITEM_TYPE.MSGBOX & PF_XMLSTRING_INDEX("Complete"))

            ' The columns are declared before the fill so that ListNo and Cnt land in Int32
            ' columns, matching the table built at load.
            Dim wk_DTB As DataTable = New DataTable()

            wk_DTB.Columns.Add("ListNo", Type.GetType("System.Int32"))
            wk_DTB.Columns.Add("ListNam", Type.GetType("System.String"))
            wk_DTB.Columns.Add("Cnt", Type.GetType("System.Int32"))

            ' Cnt for each list is the number of its rows whose DSF_001 isn't the marker. A list
            ' holding only the row inserted here shows 0; with two more rows it shows 2.
            BasConst.PD_SQLWORK = "Select ListNo, ListNam, Sum(IIF(DSF_001 = '-Torbenor-DummyData-Torbenor-DummyData-', 0, 1)) As Cnt " &
                                "From SHFDataList " &
                            "Group By ListNo,ListNam"

            ' The adapter goes into the shared BasConst field and is disposed right after this
            ' reload.
            BasConst.PDADAPTER_HOJYO = New OleDb.OleDbDataAdapter(BasConst.PD_SQLWORK, BasConst.PDCONNECTION_HOJYO)
            BasConst.PDADAPTER_HOJYO.Fill(wk_DTB)

            SINTSETROWS = wk_DTB.Rows.Count

            With DirectCast(Controls(SDGV), CS_DATAGRIDVIEW)
                ' Rebinding replaces every grid row with the freshly read ones. The columns keep
                ' the DataPropertyName mapping they got at load.
                .DataSource = wk_DTB
            End With

            wk_DTB.Dispose()
            BasConst.PDADAPTER_HOJYO.Dispose()

        End If

        Exit Sub
PF_ERROR:
        MsgBox(Err.Description)

    End Sub

    ''' <summary>
    ''' Deletes the current row's list number from SHFDataList after the user answers Yes. The
    ''' question shows the row's name in front of the XML message text. The matching row is then
    ''' removed from the bound table.
    ''' </summary>
    Private Sub RET_DELETE()

        On Error GoTo PF_ERROR
        Dim wk_MSGBOX As New PD_XML_MSGBOX_TYPE

        Dim wk_Grid As CS_DATAGRIDVIEW = DirectCast(Controls(SDGV), CS_DATAGRIDVIEW)

        ' The message parts are fetched rather than shown, so the row name can be put in front of
        ' the text for MsgBox.
        wk_MSGBOX = PF_GETXMLMSGBOX(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, CS_MESSAGETYPE.DSPMESSAGE,
                                                           Me.Name, CONTROLS_TYPE.FUNCTION,
                                                           CONTROLS_ITEM_TYPE.ITEM & PF_XMLSTRING_INDEX("Delete"), CONTROLS_ITEM_TYPE.MSGBOX & PF_XMLSTRING_INDEX("Run"))

        ' The row is taken before the question (Mono re-enables the form after it, which binds the grid again).
        Dim wk_Row As Integer = wk_Grid.CurrentRow.Index
        If MsgBoxResult.Yes =
            MsgBox(wk_Grid.Rows(wk_Row).Cells("ListNam").FormattedValue & wk_MSGBOX.sMSGTEXT, wk_MSGBOX.sMSGSTYLE, wk_MSGBOX.sMSGTITLE) Then

            '行を削除する
            Dim wk_Code As Integer = wk_Grid.Rows(wk_Row).Cells("ListNo").Value

            ' Removes every SHFDataList row with this number, whatever its DSF_001, so the list
            ' entry and all its data rows go together.
            BasConst.PD_SQLWORK = "Delete From SHFDataList Where ListNo = " & CStr(wk_Code)
            PF_EXECUTENONQUERY(BasConst.PD_SQLWORK, 2, False)
            ' The grid row is removed directly, without reloading from the database: its row goes from the table
            ' (Mono's Rows.RemoveAt drops only the grid row).
            wk_Grid.DataSource.Rows.Remove(CType(wk_Grid.Rows(wk_Row).DataBoundItem, DataRowView).Row)

            ' Counted from the grid after the removal, so this count includes the placeholder row,
            ' unlike the table counts set after a load or reload.
            SINTSETROWS = wk_Grid.Rows.Count

        End If

        Exit Sub
PF_ERROR:
        MsgBox(Err.Description)

    End Sub

    ''' <summary>
    ''' Opens FRReferenceData for the current row after ending the edit. A row with no number does
    ''' nothing, and a row with no name shows ListNameNull. If the number is stored under a
    ''' different name, ListNameChange is shown, so a renamed row must be saved before it can be
    ''' opened.
    ''' </summary>
    Private Sub RET_EDITRUN()

        Dim wk_Grid As CS_DATAGRIDVIEW = DirectCast(Controls(SDGV), CS_DATAGRIDVIEW)
        Dim wkCD As Integer = 0
        Dim wkNM As String = ""
        Dim wk_DRC As Integer = 0

        wk_Grid.EndEdit()

        ' This branch is empty on purpose: a blank number is silently ignored.
        If wk_Grid.Rows(wk_Grid.CurrentRow.Index).Cells("ListNo").FormattedValue = "" Then

        ElseIf wk_Grid.Rows(wk_Grid.CurrentRow.Index).Cells("ListNam").FormattedValue = "" Then
            Call PF_XMLMSGBOX(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, CS_MESSAGETYPE.DSPMESSAGE,
                                            Me.Name, CONTROLS_TYPE.FUNCTION,
                                            CONTROLS_ITEM_TYPE.ITEM & PF_XMLSTRING_INDEX("EditRun"), CONTROLS_ITEM_TYPE.MSGBOX & PF_XMLSTRING_INDEX("ListNameNull"))
        Else
            ' The text is converted to Integer by the assignment; validation has already kept
            ' typed numbers to 1-999.
            wkCD = wk_Grid.Rows(wk_Grid.CurrentRow.Index).Cells("ListNo").FormattedValue
            wkNM = wk_Grid.Rows(wk_Grid.CurrentRow.Index).Cells("ListNam").FormattedValue

            wk_Grid = Nothing

            ' Any stored row with this number but another name means the grid's name isn't saved
            ' yet. For example, grid 3/Sales against stored 3/Stock returns rows. A number not
            ' stored at all returns none, and the editor still opens.
            BasConst.PD_SQLWORK = "Select * From SHFDataList Where ListNo = " & wkCD & " And ListNam <> '" & Replace(wkNM, "'", "''") & "'"

            Dim wk_ADP As OleDb.OleDbDataAdapter = New OleDb.OleDbDataAdapter(BasConst.PD_SQLWORK, BasConst.PDCONNECTION_HOJYO)
            Dim wk_DTB As DataTable = New DataTable

            wk_ADP.Fill(wk_DTB)
            wk_DRC = wk_DTB.Rows.Count

            wk_DTB.Dispose()
            wk_ADP.Dispose()

            If 0 < wk_DRC Then
                Call PF_XMLMSGBOX(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, CS_MESSAGETYPE.DSPMESSAGE,
                                                Me.Name, CONTROLS_TYPE.FUNCTION,
                                                CONTROLS_ITEM_TYPE.ITEM & PF_XMLSTRING_INDEX("EditRun"), CONTROLS_ITEM_TYPE.MSGBOX & PF_XMLSTRING_INDEX("ListNameChange"))
            Else
                'RunForm
                Dim wkFRReferenceData As FRReferenceData = New FRReferenceData
                ' The editor gets the number, the name and this form as its owner before it is
                ' shown.
                wkFRReferenceData.CustomListNo = wkCD
                wkFRReferenceData.CustomListName = wkNM
                wkFRReferenceData.CustomOwnerForm = Me
                ' The parent set before Show, as for FRList in FMMenu.SMenuRet.
                wkFRReferenceData.MdiParent = FMMain
                wkFRReferenceData.Show()

                ' While disabled, this form takes no input; EnabledChanged reacts once it is
                ' enabled again.
                Me.WindowState = FormWindowState.Minimized
                Me.Enabled = False

            End If

        End If

    End Sub

    ''' <summary>
    ''' Runs on every change of Enabled, but acts only when the form becomes enabled and either the
    ''' menu has no EditRun item or the bound table has no pending changes. It then rebuilds the
    ''' function menu from this form's XML entry, attaches FncMenu_Click to every top-level and
    ''' drop-down item, and reloads the grid with the grouped query.
    ''' </summary>
    Private Sub FRRefernceList_EnabledChanged(sender As Object, e As EventArgs) Handles Me.EnabledChanged

        ' Mono also disables and enables the form around every message box: rows not saved yet are kept then (the strip is
        ' still this screen's). After the editor (its strip still shown) the rows are read again in any case: Mono's grid
        ' marks a row changed that its editor leaves unchanged.
        If Me.Enabled = True AndAlso (FMMain.FncMenu.Items("EditRun") Is Nothing OrElse DirectCast(Controls(SDGV), CS_DATAGRIDVIEW).DataSource.GetChanges() Is Nothing) Then

            'Defaultメニュー表示
            If Not (BasForm.PF_MENUSTRIPSET(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, Me.Name, "", FMMain.FncMenu, True)) Then
                MsgBox("Function Set Err")
            End If

            With FMMain.FncMenu
                For i As Integer = 0 To .Items.Count - 1
                    'イベントを設定
                    AddHandler .Items(i).Click, AddressOf FncMenu_Click
                    'DddownMenu
                    For ii As Integer = 0 To CType(.Items(i), ToolStripMenuItem).DropDownItems.Count - 1
                        'イベントを設定
                        AddHandler CType(.Items(i), ToolStripMenuItem).DropDownItems(ii).Click, AddressOf FncMenu_Click
                    Next
                Next
            End With


            ' Unlike at load and after a save, no columns are declared here, so the column types
            ' come from the query result.
            Dim wk_DTB As DataTable = New DataTable

            BasConst.PD_SQLWORK = "Select ListNo,ListNam,Sum(IIF(DSF_001 = '-Torbenor-DummyData-Torbenor-DummyData-', 0, 1)) As Cnt " &
                           "From SHFDataList " &
                            "Group By ListNo,ListNam"

            BasConst.PDADAPTER_HOJYO = New OleDb.OleDbDataAdapter(BasConst.PD_SQLWORK, BasConst.PDCONNECTION_HOJYO)
            BasConst.PDADAPTER_HOJYO.Fill(wk_DTB)

            SINTSETROWS = wk_DTB.Rows.Count


            With DirectCast(Controls(SDGV), CS_DATAGRIDVIEW)

                .DataSource = wk_DTB

            End With

        End If

    End Sub

    ''' <summary>
    ''' Undoes the shared state this screen changed. It restores the normal window state, enables
    ''' every top-level function-menu item, clears the shared print image, resets the function
    ''' buttons, and shows FMMenu, which load had closed.
    ''' </summary>
    Private Sub FRRefernceList_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed

        Me.WindowState = FormWindowState.Normal

        For Each wk_Item As ToolStripMenuItem In FMMain.FncMenu.Items
            wk_Item.Enabled = True
        Next


        'Static DOCStack & PrintImage Init
        BasConst.PD_PRINTIMAGE_COPY = Nothing

        'ファンクションボタンの画像をDefaultに
        Call BasForm.PS_FORM_FUNCTIONSET()

        'FMMenuを表示
        FMMenu.Show()

    End Sub

    ''' <summary>
    ''' Builds the whole screen in code. It names the form, makes it a child of FMMain, creates the
    ''' grid and adds one text column for each XML field styled TextBox, set up from that field's
    ''' child elements. Then it binds the first query result, wires the grid events, sizes the form,
    ''' installs the function menu and finally closes FMMenu. The grid must already be in Controls
    ''' when the column loop runs, because Digit widths look it up by SDGV.
    ''' </summary>
    Private Sub FRRefernceList_Load(sender As Object, e As EventArgs) Handles Me.Load

        Dim MaxCol As Integer = 0
        Dim SzCol As Integer = 0

        ' Set first because every XML lookup below, and in the handlers, passes Me.Name as the
        ' form key.
        Me.Name = "FRReferenceList"


        '親フォームに属する。
        Me.MdiParent = FMMain

        Me.Font = BasConst.PD_FONT_POPUP

        '画面タイトルを表示
        Me.Text = PF_GETXMLSTRING(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, CS_MESSAGETYPE.DSPMESSAGE,
                                  Me.Name, CONTROLS_TYPE.FORM, "Text", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)

        '以下、ユーザーコントロール内

        Dim wk_DataGridViewTextBoxColumn As DataGridViewTextBoxColumn
        Dim wk_XmlSub As Xml.XmlElement

        'DataGridViewコントロールの生成
        Dim wk_Grid As New CS_DATAGRIDVIEW With {
            .Dock = DockStyle.Fill,
            .EditMode = DataGridViewEditMode.EditOnEnter,
            .Name = SDGV
            }
        Me.Controls.Add(wk_Grid)

        '自動スクロール許可
        With wk_Grid
            .ScrollBars = ScrollBars.Both
            '列ヘッダ高さ調節
            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
            ' The header is 1.2 times the text height of the grid font; a text height of 15 gives
            ' 18.
            .ColumnHeadersHeight = PF_TEXTHEIGHT(.Font) * 1.2
            '行追加許可
            .AllowUserToAddRows = True
            '行削除許可
            .AllowUserToDeleteRows = False
            '１行ずつ網掛け CellStyle.Color = Color.LightGray
            .AlternatingRowsDefaultCellStyle.BackColor = Color.LightGray
            '新規行を挿入し、行 ヘッダの幅を変更ができるように autosizerowsmodeをnoneに
            .AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.None
            .RowHeadersWidth = PF_FORM_STRINGSIZE(Me, .Font, 4).Width
            .EditMode = DataGridViewEditMode.EditOnEnter
            'D&Dを許可する？
            .AllowDrop = False
            '複数選択禁止
            .MultiSelect = False
            '行全体選択モードに
            .SelectionMode = DataGridViewSelectionMode.RowHeaderSelect


            Dim wk_XmlList As Xml.XmlNodeList = PF_GETXMLNODELIST(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, CS_MESSAGETYPE.DSPMESSAGE,
                                  Me.Name, CONTROLS_TYPE.DATAGRIDVIEW, CONTROLS_ITEM_TYPE.FIELD, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)

            ' Columns(wk_Col) pairs each XML field with the column in the same position, so each
            ' field needs its own column for the pairing to line up.
            For wk_Col As Integer = 0 To wk_XmlList.Count - 1

                wk_XmlSub = CType(wk_XmlList(wk_Col), Xml.XmlElement)

                Select Case wk_XmlSub.GetAttribute(XML_ATTRTYPE.sSTYLE)
                    Case "TextBox"
                        wk_DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn
                        .Columns.Add(wk_DataGridViewTextBoxColumn)
                End Select

                With .Columns(wk_Col)

                    .SortMode = DataGridViewColumnSortMode.Programmatic

                    ' Index 2 is read-only, and CellBeginEdit never lets it into edit mode either.
                    If wk_Col = 2 Then
                        .ReadOnly = True
                    End If

                    For i As Integer = 0 To wk_XmlSub.ChildNodes.Count - 1
                        Select Case wk_XmlSub.ChildNodes(i).Name
                            Case "Digit"

                                ' Digit is passed to PF_FORM_STRINGSIZE with the grid font to get
                                ' the column width. A Digit of 0 hides the column and keeps its
                                ' width out of MaxCol.
                                .Width = PF_FORM_STRINGSIZE(Me, DirectCast(Controls(SDGV), CS_DATAGRIDVIEW).Font,
                                                                wk_XmlSub.ChildNodes(i).InnerText).Width
                                If CInt(wk_XmlSub.ChildNodes(i).InnerText) = 0 Then
                                    .Visible = False
                                Else
                                    .Visible = True
                                    MaxCol += .Width
                                End If

                            Case "Name"
                                .Name = wk_XmlSub.ChildNodes(i).InnerText
                            Case "Text"
                                .HeaderText = wk_XmlSub.ChildNodes(i).InnerText
                            Case "Mapping"
                                ' Mapping becomes DataPropertyName, the table column the binding
                                ' fills. Name is the key that Cells("ListNo") and Cells("ListNam")
                                ' look up.
                                .DataPropertyName = wk_XmlSub.ChildNodes(i).InnerText
                            Case "ToolTip"
                                .ToolTipText = wk_XmlSub.ChildNodes(i).InnerText
                            Case "Alignment"
                                Select Case wk_XmlSub.ChildNodes(i).InnerText
                                    ' The values are the Japanese words for right and center;
                                    ' anything else aligns left.
                                    Case "右"
                                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                                    Case "中"
                                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                                    Case Else
                                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                                End Select
                        End Select
                    Next
                End With

            Next

        End With

        'Gridデータ表示
        Dim wk_DTB As DataTable = New DataTable

        ' The columns are declared before the fill so that ListNo and Cnt are Int32 columns.
        wk_DTB.Columns.Add("ListNo", Type.GetType("System.Int32"))
        wk_DTB.Columns.Add("ListNam", Type.GetType("System.String"))
        wk_DTB.Columns.Add("Cnt", Type.GetType("System.Int32"))

        BasConst.PD_SQLWORK = "Select ListNo,ListNam,Sum(IIF(DSF_001 = '-Torbenor-DummyData-Torbenor-DummyData-', 0, 1)) As Cnt " &
                        "From SHFDataList " &
                          "Group By ListNo,ListNam"

        BasConst.PDADAPTER_HOJYO = New OleDb.OleDbDataAdapter(BasConst.PD_SQLWORK, BasConst.PDCONNECTION_HOJYO)
        BasConst.PDADAPTER_HOJYO.Fill(wk_DTB)

        SINTSETROWS = wk_DTB.Rows.Count

        With DirectCast(Controls(SDGV), CS_DATAGRIDVIEW)

            .DataSource = wk_DTB

            'イベントの設定
            AddHandler .CellValidating, AddressOf GridView_CellValidating
            AddHandler .CellValueChanged, AddressOf GridView_CellValueChanged
            AddHandler .CellBeginEdit, AddressOf GridView_CellBeginEdit
            AddHandler .CellDoubleClick, AddressOf GridView_CellDoubleClick
            AddHandler .EditingControlShowing, AddressOf GridView_EditingControlShowing
            AddHandler .UserAddedRow, AddressOf PS_GRID_USERADDEDROW

            ' The width is twice the row-header width, plus the visible column widths, plus a
            ' vertical scroll bar. Headers of 40, columns of 300 and a bar of 17 give 397.
            Me.Width = .RowHeadersWidth * 2 + MaxCol + SystemInformation.VerticalScrollBarWidth

        End With

        wk_DTB.Dispose()
        BasConst.PDADAPTER_HOJYO.Dispose()

        ' The height is 70% of FMMain's client height; 800 gives 560.
        Me.Height = FMMain.ClientSize.Height * 0.7
        Me.Location = New Point(0, 0)

        'Defaultメニュー表示
        If Not (BasForm.PF_MENUSTRIPSET(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, Me.Name, "", FMMain.FncMenu, True)) Then
            MsgBox("Function Set Err")
        End If

        With FMMain.FncMenu
            For i As Integer = 0 To .Items.Count - 1
                'イベントを設定
                AddHandler .Items(i).Click, AddressOf FncMenu_Click
                'DddownMenu
                For ii As Integer = 0 To CType(.Items(i), ToolStripMenuItem).DropDownItems.Count - 1
                    'イベントを設定
                    AddHandler CType(.Items(i), ToolStripMenuItem).DropDownItems(ii).Click, AddressOf FncMenu_Click
                Next
            Next
        End With

        'FMMenuを終了させる
        FMMenu.Close()
        ' FMMenu is closed only at the end of setup; FormClosed shows it again when this form
        ' closes.
        FMMenu.Dispose()

    End Sub

End Class
