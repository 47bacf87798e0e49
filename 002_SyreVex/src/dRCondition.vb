''' <summary>
''' Lists the saved search conditions for the current menu, which are the UserCondition rows whose
''' MenuRet equals PD_SYORI.sMenuRet. From this list the user can add, edit, delete or mark a
''' default condition, or apply one to the owner form. Menu items built from the XML message file
''' carry a Tag string, and S_FUNCTION_RET maps that string to one action. Add and Edit open
''' dRConditionNew for the number and title, copy the owner form's AND/OR combo and its ten
''' comboField/textWhere/comboWhere sets into one DataTable row, and write the table back through
''' the shared adapter. Applying a row copies those values the other way, keeps its Orderby in
''' customOrderby and closes the form, and every close re-enables customOwnerForm, so that property
''' must be set before the form is shown.
''' </summary>
Public Class dRCondition
    '他のオブジェクトから参照するプロパティの定義
    Public Property customOwnerForm As Form = Nothing
    ''' <summary>
    ''' The sort clause passes both ways. Add and Edit store it in the Orderby column when
    ''' PD_adapter_WORK exists and it is non-empty. Applying a row replaces it with that row's
    ''' Orderby text, and a DBNull cell becomes an empty string.
    ''' </summary>
    Public Property customOrderby As String = Nothing

    '定型文ボタン押下時処理
    Private Sub ctlButton_Click(ByVal Sender As System.Object, _
                                ByVal e As System.EventArgs)
        ' The Tag names the action. A button whose Tag is Nothing throws here, before
        ' S_FUNCTION_RET's Try is reached.
        S_FUNCTION_RET(DirectCast(Sender, Button).Tag.ToString)
    End Sub

    ''' <summary>
    ''' An unknown or Nothing action does nothing. Any exception from the chosen action is shown
    ''' here in a message box.
    ''' </summary>
    Private Sub S_FUNCTION_RET(Optional strRetSyori As String = Nothing)
        Try
            '呼び出し元のボタンにより処理を分岐
            Select Case strRetSyori
                Case "AddNew"
                    S_RET_ADDNEW()
                Case "Edit"
                    S_RET_EDIT()
                Case "Delete"
                    S_RET_DELETE()
                Case "Default"
                    S_RET_DEFAULT()
                Case "Close"
                    ' Close raises FormClosed, which enables the owner form again before this form
                    ' is disposed.
                    Me.Close()
                    MyBase.Dispose()
            End Select
        Catch ex As Exception
            ' VB fills Err from the caught exception, so Description carries the exception's
            ' message.
            MsgBox(Err.Description)
        End Try
    End Sub

    '処理ボタン処理
    Private Sub S_RET_ADDNEW()
        Dim f As New dRConditionNew
        '値を渡す
        f.customEdit = False
        f.Owner = Me
        If f.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Dim dgvQueryList As DataGridView
            Dim myrow As Integer = 0

            Try
                S_DATATABLE_CONDITION.Rows.Add()
            Catch ex As Exception
                MsgBox(Err.Description)
            End Try

            ' The new row is the last one: with three conditions already loaded, myrow becomes 3.
            myrow = S_DATATABLE_CONDITION.Rows.Count - 1

            Dim strWK_WHERE As String = Nothing
            Dim strWK_CONTROL As String = Nothing

            With S_DATATABLE_CONDITION
                .Rows(myrow).Item("MenuRet") = PD_SYORI.sMenuRet
                .Rows(myrow).Item("SelectNo") = f.customItemNo
                .Rows(myrow).Item("SelectTitle") = f.customItemName
                .Rows(myrow).Item("Conditions") = CType(customOwnerForm.Controls("comboANDOR"), System.Windows.Forms.ComboBox).Text
                ' When the table was empty before this add, myrow is 0 and the new condition
                ' becomes the default; every later addition starts unchecked.
                If myrow = 0 Then
                    .Rows(myrow).Item("DefaultCheck") = True
                Else
                    .Rows(myrow).Item("DefaultCheck") = False
                End If

                Try
                    ' Slot i pairs the owner controls comboFieldi, textWherei and comboWherei with
                    ' the columns ItemNoi, SelectWordi and Operatori; for i = 3 the keys are
                    ' comboField3 and ItemNo3.
                    For i As Integer = 1 To 10
                        strWK_WHERE = i.ToString
                        strWK_CONTROL = CType(customOwnerForm.Controls("comboField" + strWK_WHERE), ComboBox).Text

                        ' VB treats "" as equal to Nothing, so an empty field combo takes the Else
                        ' branch and all three columns of the slot are set to DBNull.
                        If strWK_CONTROL <> Nothing Then
                            ' The field is stored as its list index rather than its text, and
                            ' S_RET_REFLECTION restores it through SelectedIndex, so the owner's
                            ' field list order must stay the same between saving and applying.
                            .Rows(myrow).Item("ItemNo" + strWK_WHERE) = CType(customOwnerForm.Controls("comboField" + strWK_WHERE), ComboBox).SelectedIndex

                            strWK_CONTROL = CType(customOwnerForm.Controls("textWhere" + strWK_WHERE), TextBox).Text
                            If strWK_CONTROL <> Nothing Then
                                .Rows(myrow).Item("SelectWord" + strWK_WHERE) = strWK_CONTROL
                            Else
                                .Rows(myrow).Item("SelectWord" + strWK_WHERE) = DBNull.Value
                            End If

                            strWK_CONTROL = CType(customOwnerForm.Controls("comboWhere" + strWK_WHERE), ComboBox).Text
                            If strWK_CONTROL <> Nothing Then
                                .Rows(myrow).Item("Operator" + CType(i, String)) = strWK_CONTROL
                            Else
                                .Rows(myrow).Item("Operator" + CType(i, String)) = DBNull.Value
                            End If
                        Else
                            .Rows(myrow).Item("ItemNo" + CType(i, String)) = DBNull.Value
                            .Rows(myrow).Item("SelectWord" + CType(i, String)) = DBNull.Value
                            .Rows(myrow).Item("Operator" + CType(i, String)) = DBNull.Value
                        End If
                    Next i

                    ' Orderby is written only when both conditions hold; otherwise the column
                    ' keeps whatever Rows.Add gave it.
                    If Not PD_adapter_WORK Is Nothing Then
                        If customOrderby <> Nothing Then
                            .Rows(myrow).Item("Orderby") = customOrderby
                        End If
                    End If

                Catch ex As Exception
                    ' Any failure while copying the slots shows the configured add-error message,
                    ' and the row is still sent to the database below.
                    Call PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function", "Item" & PF_XMLSTRING_INDEX("AddNew"), _
                                      "MsgBox" & PF_XMLSTRING_INDEX("ErrAddNew"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                End Try
            End With

            'DBへのインサート
            Dim myAdapter As New OleDb.OleDbCommandBuilder(S_OLE_ADAPTER_CONDITION)
            ' The command builder attached to the adapter generates the INSERT for the Added row
            ' from the adapter's SELECT. It is disposed as soon as the update is done.
            S_OLE_ADAPTER_CONDITION.Update(S_DATATABLE_CONDITION)
            myAdapter.Dispose()

            ' The new row's ID is read back as the largest ID in the whole table, across all
            ' menus. This picks the inserted row only when IDs increase and no other insert comes
            ' in between.
            PD_SQLWORK = "Select Max(ID) As MD From UserCondition"
            Dim W_ID As Integer = CInt(PF_EXECUTESCALAR(PD_SQLWORK, 0, False))
            ' Edit and Default find table rows by this ID, so the local row needs it even though
            ' the database assigned it.
            S_DATATABLE_CONDITION.Rows(myrow).Item("ID") = W_ID
            S_DATATABLE_CONDITION.Rows(myrow).AcceptChanges()
            'DBへのインサート
            myAdapter = New OleDb.OleDbCommandBuilder(S_OLE_ADAPTER_CONDITION)
            ' The row was accepted after setting ID, so this Update has nothing left to send for
            ' it.
            S_OLE_ADAPTER_CONDITION.Update(S_DATATABLE_CONDITION)
            myAdapter.Dispose()

            'dgvリストへのインサート
            dgvQueryList = CType(Me.Controls("dgvCondition"), DataGridView)
            ' Sorting changes only the grid's order. The loop then makes the first grid row whose
            ' SelectNo equals the dialog's number the current one, so the new condition ends up
            ' selected.
            dgvQueryList.Sort(dgvQueryList.Columns("SelectNo"), System.ComponentModel.ListSortDirection.Ascending)

            For i As Integer = 0 To dgvQueryList.Rows.Count - 1
                If f.customItemNo = CType(dgvQueryList.Rows(i).Cells("SelectNo").Value.ToString, Integer) Then
                    dgvQueryList.CurrentCell = dgvQueryList("SelectNo", i)
                    Exit For
                End If
            Next
        End If
    End Sub

    Private Sub S_RET_DELETE()
        ' An empty grid has no current row, so nothing is asked or deleted.
        If CType(Me.Controls("dgvCondition"), DataGridView).Rows.Count = 0 Then Exit Sub

        Dim strMSG As PD_XML_MSGBOX_TYPE = PF_GETXMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function", "Item" & PF_XMLSTRING_INDEX("Delete"), _
                                                 "MsgBox" & PF_XMLSTRING_INDEX("RunDelete"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)


        Dim dgvQueryList As DataGridView = CType(Me.Controls("dgvCondition"), DataGridView)
        Dim intRowIndex As Integer = dgvQueryList.CurrentRow.Index
        ' Cells 2 and 3 hold the number and title, the same cells Edit reads. The prompt puts them
        ' on two lines before the configured text, for example "番号 = 5", then the title, then the
        ' message.
        Dim strItemName As String = dgvQueryList.Rows(intRowIndex).Cells(2).Value.ToString & vbCrLf & _
                   dgvQueryList.Rows(intRowIndex).Cells(3).Value.ToString
        strMSG.sMSGTEXT = "番号 = " & strItemName + strMSG.sMSGTEXT

        ' Only Yes deletes; any other answer leaves the table and the database untouched.
        If MsgBoxResult.Yes = MsgBox(strMSG.sMSGTEXT, strMSG.sMSGSTYLE, strMSG.sMSGTITLE) Then
            ' The current row's DataRow is deleted (Mono's grid ignores RemoveAt on a bound row). The
            ' following Update sends it as a DELETE.
            CType(dgvQueryList.CurrentRow.DataBoundItem, DataRowView).Delete()
            dgvQueryList.EndEdit()

            Dim myAdapter As New OleDb.OleDbCommandBuilder(S_OLE_ADAPTER_CONDITION)
            ' The Deleted row becomes a DELETE through the builder, and after a successful Update
            ' the row leaves the table and the grid.
            S_OLE_ADAPTER_CONDITION.Update(S_DATATABLE_CONDITION)
            myAdapter.Dispose()
        End If
        dgvQueryList = Nothing
    End Sub

    ''' <summary>
    ''' Opens the dialog in edit mode with the current row's number and title. On OK it overwrites
    ''' the matching table row from the dialog and the owner form's current controls, and sends it
    ''' as an UPDATE.
    ''' </summary>
    Private Sub S_RET_EDIT()
        If CType(Me.Controls("dgvCondition"), DataGridView).Rows.Count = 0 Then Exit Sub

        Dim f As New dRConditionNew
        '値を渡す
        f.customEdit = True
        Dim dgvQueryList As DataGridView = CType(Me.Controls("dgvCondition"), DataGridView)
        ' If these cells cannot be read, the error is shown and the dialog still opens without the
        ' preset values.
        Try
            f.customItemNo = CType(dgvQueryList.Rows(dgvQueryList.CurrentRow.Index).Cells(2).Value, Integer)
            f.customItemName = dgvQueryList.Rows(dgvQueryList.CurrentRow.Index).Cells(3).FormattedValue.ToString
        Catch ex As Exception
            MsgBox(Err.Description)
        End Try
        dgvQueryList = Nothing

        f.Owner = Me
        If f.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Dim dgvQueryList2 As DataGridView = CType(Me.Controls("dgvCondition"), DataGridView)
            Dim W_ID As Integer = CType(dgvQueryList2.Rows(dgvQueryList2.CurrentRow.Index).Cells("ID").Value.ToString, Integer)
            Dim myrow As Integer = 0

            ' Grid positions can differ from table positions once the grid is sorted, for example
            ' after S_RET_ADDNEW, so the table row is found by ID. If no ID matches, myrow keeps
            ' its start value 0.
            For i As Integer = 0 To S_DATATABLE_CONDITION.Rows.Count - 1
                If W_ID = CType(S_DATATABLE_CONDITION.Rows(i).Item("ID").ToString, Integer) Then
                    myrow = i
                    Exit For
                End If
            Next

            Dim strWK_WHERE As String = Nothing

            With S_DATATABLE_CONDITION
                .Rows(myrow).Item("MenuRet") = PD_SYORI.sMenuRet
                .Rows(myrow).Item("SelectNo") = f.customItemNo
                .Rows(myrow).Item("SelectTitle") = f.customItemName
                ' The Controls key lookup ignores case, so "ComboANDOR" finds the same combo that
                ' S_RET_ADDNEW reads as "comboANDOR".
                .Rows(myrow).Item("Conditions") = CType(customOwnerForm.Controls("ComboANDOR"), System.Windows.Forms.ComboBox).Text
                ' Editing leaves DefaultCheck as it is. Only the Default action changes it.

                Try
                    For i As Integer = 1 To 10
                        ' The slots are handled as in S_RET_ADDNEW, except that here strWK_WHERE
                        ' holds each control's text rather than the slot number.
                        strWK_WHERE = CType(customOwnerForm.Controls("comboField" + CType(i, String)), ComboBox).Text
                        If strWK_WHERE <> Nothing Then
                            .Rows(myrow).Item("ItemNo" + CType(i, String)) = CType(customOwnerForm.Controls("comboField" + CType(i, String)), ComboBox).SelectedIndex

                            strWK_WHERE = CType(customOwnerForm.Controls("textWhere" + CType(i, String)), TextBox).Text
                            If strWK_WHERE <> Nothing Then
                                .Rows(myrow).Item("SelectWord" + CType(i, String)) = strWK_WHERE
                            Else
                                .Rows(myrow).Item("SelectWord" + CType(i, String)) = DBNull.Value
                            End If

                            strWK_WHERE = CType(customOwnerForm.Controls("comboWhere" + CType(i, String)), ComboBox).Text
                            If strWK_WHERE <> Nothing Then
                                .Rows(myrow).Item("Operator" + CType(i, String)) = strWK_WHERE
                            Else
                                .Rows(myrow).Item("Operator" + CType(i, String)) = DBNull.Value
                            End If
                        Else
                            .Rows(myrow).Item("ItemNo" + CType(i, String)) = DBNull.Value
                            .Rows(myrow).Item("SelectWord" + CType(i, String)) = DBNull.Value
                            .Rows(myrow).Item("Operator" + CType(i, String)) = DBNull.Value
                        End If
                    Next i
                    ' Orderby is cleared first, so an edit made without a sort clause or without
                    ' PD_adapter_WORK stores DBNull instead of keeping the old clause.
                    .Rows(myrow).Item("Orderby") = DBNull.Value
                    If Not PD_adapter_WORK Is Nothing Then
                        If customOrderby <> Nothing Then
                            .Rows(myrow).Item("Orderby") = customOrderby
                        End If
                    End If

                Catch ex As Exception
                    MsgBox(Err.Description)
                End Try
                ' Ends any edit open on the row before the table is sent.
                .Rows(myrow).EndEdit()
            End With

            'DBへのインサート
            Dim myAdapter As New OleDb.OleDbCommandBuilder(S_OLE_ADAPTER_CONDITION)
            ' The changed row goes out as an UPDATE keyed by the adapter's SELECT columns.
            S_OLE_ADAPTER_CONDITION.Update(S_DATATABLE_CONDITION)
            myAdapter.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Toggles the current condition's default flag after confirmation. A row that is already the
    ''' default is cleared and leaves the menu with no default. Any other row becomes the default,
    ''' and every other loaded row is cleared, so exactly one row is default afterwards.
    ''' </summary>
    Private Sub S_RET_DEFAULT()
        Dim dgvQueryList As DataGridView = CType(Me.Controls("dgvCondition"), DataGridView)
        If dgvQueryList.Rows.Count = 0 Then Exit Sub

        ' This is a grid position and is used only to read grid cells; table rows are matched by
        ' W_ID.
        Dim myrow As Integer = dgvQueryList.CurrentRow.Index
        Dim W_ID As Integer = CType(dgvQueryList.Rows(dgvQueryList.CurrentRow.Index).Cells("ID").Value.ToString, Integer)

        Try
            ' The cell text is parsed as a Boolean. A DBNull flag gives "" here, which fails to
            ' convert and is reported by the Catch.
            If CType(dgvQueryList.Rows(myrow).Cells("DefaultCheck").Value.ToString, Boolean) = True Then
                If MsgBoxResult.Yes = PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function", "Item" & _
                                                PF_XMLSTRING_INDEX("Default"), "MsgBox" & PF_XMLSTRING_INDEX("CheckTrue"), _
                                                Nothing, Nothing, Nothing, Nothing, Nothing, Nothing) Then
                    For i As Integer = 0 To S_DATATABLE_CONDITION.Rows.Count - 1
                        If W_ID = CType(S_DATATABLE_CONDITION.Rows(i).Item("ID").ToString, Integer) Then
                            S_DATATABLE_CONDITION.Rows(i).Item("DefaultCheck") = False
                            S_DATATABLE_CONDITION.Rows(i).EndEdit()
                        End If
                    Next
                End If

            Else
                If MsgBoxResult.Yes = PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function", "Item" & _
                                                PF_XMLSTRING_INDEX("Default"), "MsgBox" & PF_XMLSTRING_INDEX("CheckFalse"), _
                                                Nothing, Nothing, Nothing, Nothing, Nothing, Nothing) Then
                    '対象行をDefault選択済とする
                    'ループし、他行をDefalt未選択とする
                    For i As Integer = 0 To S_DATATABLE_CONDITION.Rows.Count - 1
                        If W_ID = CType(S_DATATABLE_CONDITION.Rows(i).Item("ID").ToString, Integer) Then
                            S_DATATABLE_CONDITION.Rows(i).Item("DefaultCheck") = True
                            S_DATATABLE_CONDITION.Rows(i).EndEdit()
                        Else
                            S_DATATABLE_CONDITION.Rows(i).Item("DefaultCheck") = False
                            S_DATATABLE_CONDITION.Rows(i).EndEdit()
                        End If
                    Next
                End If
            End If

            'DBへのインサート
            Dim myAdapter As New OleDb.OleDbCommandBuilder(S_OLE_ADAPTER_CONDITION)
            ' Update runs whatever the answer was; after No it sends only changes that were
            ' already pending.
            S_OLE_ADAPTER_CONDITION.Update(S_DATATABLE_CONDITION)
            myAdapter.Dispose()
        Catch ex As Exception
            MsgBox(Err.Description)
        End Try
    End Sub

    Private Sub dgvCondition_CellToolTipTextNeeded(ByVal sender As System.Object, _
                                                   ByVal e As System.Windows.Forms.DataGridViewCellToolTipTextNeededEventArgs)
        Try
            If e.ColumnIndex >= 0 Then
                e.ToolTipText = PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "DataGridView", _
                                                     "Field[@Index='" + CType(e.ColumnIndex, String) + "']", "ToolTip", _
                                                     Nothing, Nothing, Nothing, Nothing, Nothing, Nothing).InnerText
            End If
        Catch ex As Exception
            MsgBox(Err.Description)
        End Try
    End Sub

    Private Sub dgvCondition_KeyDown(ByVal sender As Object, _
                           ByVal e As System.Windows.Forms.KeyEventArgs)
        ' Enter applies the current condition to the owner form and closes this form; Escape
        ' closes without applying.
        Select Case e.KeyCode
            Case Keys.Enter
                'キーが押された時の処理
                Call S_RET_REFLECTION()

            Case Keys.Escape
                Me.Close()
                MyBase.Dispose()
        End Select
    End Sub

    Private Sub dgvCondition_DoubleClick(sender As Object, e As EventArgs)
        ' After the grid's double-click is done: Mono's grid still reads its window once the handlers ran, and the
        ' reflection disposes this form.
        BeginInvoke(New MethodInvoker(AddressOf S_RET_REFLECTION))
    End Sub

    ''' <summary>
    ''' Copies the current condition onto the owner form, namely the AND/OR text, the ten slots and
    ''' the Orderby text, and then closes this form.
    ''' </summary>
    Private Sub S_RET_REFLECTION()
        Dim dgvQueryList As DataGridView = CType(Me.Controls("dgvCondition"), DataGridView)
        If dgvQueryList.Rows.Count = 0 Then Exit Sub

        Dim myrow As Integer = dgvQueryList.CurrentRow.Index
        Dim W_ID As Integer = CType(dgvQueryList.Rows(myrow).Cells("ID").Value.ToString, Integer)

        With customOwnerForm
            CType(.Controls("ComboANDOR"), System.Windows.Forms.ComboBox).Text = dgvQueryList.Rows(myrow).Cells("Conditions").Value.ToString
            For i As Integer = 1 To 10
                ' If a slot's controls or cells fail, that slot is skipped silently and the loop
                ' goes on to the next one.
                Try
                    ' A numeric ItemNo marks a slot in use. DBNull fails IsNumeric, so that slot's
                    ' three controls are cleared and disabled.
                    If IsNumeric(dgvQueryList.Rows(myrow).Cells("ItemNo" + CType(i, String)).Value) Then
                        'コンボボックスの設定
                        With CType(.Controls("comboField" + CType(i, String)), System.Windows.Forms.ComboBox)
                            .SelectedIndex = CType(dgvQueryList.Rows(myrow).Cells("ItemNo" + CType(i, String)).Value.ToString, Integer)
                            .Enabled = True
                        End With

                        ' ItemNo 0 keeps the field combo enabled but clears and disables the value
                        ' and operator. For example, ItemNo3 = 0 leaves textWhere3 and comboWhere3
                        ' empty and disabled.
                        If CType(dgvQueryList.Rows(myrow).Cells("ItemNo" + CType(i, String)).Value.ToString, Integer) = 0 Then
                            With CType(.Controls("textWhere" + CType(i, String)), System.Windows.Forms.TextBox)
                                .Text = ""
                                .Enabled = False
                            End With
                            With CType(.Controls("comboWhere" + CType(i, String)), System.Windows.Forms.ComboBox)
                                .Text = ""
                                .Enabled = False
                            End With
                        Else
                            With CType(.Controls("textWhere" + CType(i, String)), System.Windows.Forms.TextBox)
                                ' A DBNull SelectWord or Operator becomes "" through ToString.
                                .Text = dgvQueryList.Rows(myrow).Cells("SelectWord" + CType(i, String)).Value.ToString
                                .Enabled = True
                            End With
                            With CType(.Controls("comboWhere" + CType(i, String)), System.Windows.Forms.ComboBox)
                                .Text = dgvQueryList.Rows(myrow).Cells("Operator" + CType(i, String)).Value.ToString
                                .Enabled = True
                            End With
                        End If
                    Else
                        With CType(.Controls("comboField" + CType(i, String)), System.Windows.Forms.ComboBox)
                            .Text = ""
                            .Enabled = False
                        End With
                        With CType(.Controls("textWhere" + CType(i, String)), System.Windows.Forms.TextBox)
                            .Text = ""
                            .Enabled = False
                        End With
                        With CType(.Controls("comboWhere" + CType(i, String)), System.Windows.Forms.ComboBox)
                            .Text = ""
                            .Enabled = False
                        End With
                    End If

                Catch ex As Exception

                End Try
            Next
            ' A DBNull Orderby becomes "". S_RET_ADDNEW and S_RET_EDIT treat that the same as
            ' Nothing and do not write it.
            customOrderby = dgvQueryList.Rows(myrow).Cells("Orderby").Value.ToString
        End With
        dgvQueryList = Nothing

        Me.Close()
        MyBase.Dispose()
    End Sub

    Private Sub dRCondition_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Every way of closing passes through here, including Escape, Close and applying a row, so
        ' the owner form is always enabled again.
        customOwnerForm.Enabled = True
    End Sub

    ''' <summary>
    ''' KeyPreview is set at load, so Escape reaches this handler from whichever control has focus.
    ''' </summary>
    Private Sub dRCondition_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        'エスケープキーを認識
        Select Case e.KeyCode
            Case Keys.Escape
                Me.Close()
                MyBase.Dispose()
        End Select
    End Sub

    ''' <summary>
    ''' Built in Load from the MenuRet-filtered SELECT. Each saving action attaches a new command
    ''' builder before calling Update, so the INSERT, UPDATE and DELETE commands are derived from
    ''' that SELECT.
    ''' </summary>
    Private S_OLE_ADAPTER_CONDITION As OleDb.OleDbDataAdapter
    ''' <summary>
    ''' The grid's DataSource and the target of every action. Grid rows show these records, but
    ''' their positions differ from table positions once the grid is sorted.
    ''' </summary>
    Private S_DATATABLE_CONDITION As DataTable

    ''' <summary>
    ''' Sets the title and fonts, builds the menu from the XML and wires it to fncMenu_Click, and
    ''' creates the grid's columns from the XML Field nodes. It then fills the grid from the
    ''' database and sizes the form to the column widths.
    ''' </summary>
    Private Sub dRCondition_Load(sender As Object, e As EventArgs) Handles Me.Load
        '画面タイトルセット
        Me.Text = PF_GETXMLSTRING(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "Text", _
                                  Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
        Me.Font = PD_FONT_POPUP
        fncMenu.Font = PD_FONT_MENUSTRIP
        Dim myfield As Integer = 0

        '画面サイズ
        Me.ClientSize = New System.Drawing.Size(515, 270)

        Me.KeyPreview = True
        PF_MENUSTRIPSET(PD_SYSTEM_SETTING.sRunMessageXML, Me.Name, "", fncMenu, False)

        ' Top-level items and their first-level dropdown items share fncMenu_Click, which
        ' dispatches on each item's Tag.
        For i = 0 To fncMenu.Items.Count - 1
            AddHandler fncMenu.Items(i).Click, AddressOf fncMenu_Click
            For ii = 0 To CType(fncMenu.Items(i), ToolStripMenuItem).DropDownItems.Count - 1
                AddHandler CType(fncMenu.Items(i), ToolStripMenuItem).DropDownItems(ii).Click, AddressOf fncMenu_Click
            Next ii
        Next i

        Dim intFieldWidth As Integer = 0
        Dim dgvQueryList As New DataGridView
        With dgvQueryList
            .Name = "dgvCondition"
            .Font = PD_FONT_POPUP
            .Dock = DockStyle.Fill
            .TabStop = False
            .ReadOnly = True
            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
            ' Header height is 1.2 times the text height. For example, a 20 px text gives 24 px.
            .ColumnHeadersHeight = CType(PF_TEXTHEIGHT(.Font) * 1.2, Integer)
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect
            .ShowCellToolTips = True
        End With
        Me.Controls.Add(dgvQueryList)

        Dim xln As Xml.XmlNodeList = PF_GETXMLNODELIST(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "DataGridView", "Field", _
                                                       Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
        Dim xle As Xml.XmlElement

        With dgvQueryList
            ' Each Field node adds one column in document order. Its position is the column index
            ' used here and by the tooltip lookup.
            For intColumnIndex As Integer = 0 To xln.Count - 1
                xle = CType(xln(intColumnIndex), System.Xml.XmlElement)
                '列の作成
                Dim dgvTxtColumn As DataGridViewTextBoxColumn
                Dim dgvCkbColumn As DataGridViewCheckBoxColumn
                Select Case xle.GetAttribute("Style")
                    Case "TextBox"
                        dgvTxtColumn = New DataGridViewTextBoxColumn
                        .Columns.Add(dgvTxtColumn)
                    Case "CheckBox"
                        dgvCkbColumn = New DataGridViewCheckBoxColumn
                        .Columns.Add(dgvCkbColumn)
                End Select

                With .Columns(intColumnIndex)
                    .SortMode = DataGridViewColumnSortMode.Programmatic

                    For myfield = 0 To xln(intColumnIndex).ChildNodes.Count - 1
                        Select Case xln(intColumnIndex).ChildNodes(myfield).Name
                            Case "Digit"
                                ' Digit is a character count that PF_FORM_STRINGSIZE turns into a
                                ' pixel width. The widths add up in intFieldWidth to size the
                                ' grid, and Digit 0 hides the column.
                                .Width = PF_FORM_STRINGSIZE(Me, dgvQueryList.Font, CType(xln(intColumnIndex).ChildNodes(myfield).InnerText, Integer), Nothing).Width
                                intFieldWidth += .Width
                                If CType(xln(intColumnIndex).ChildNodes(myfield).InnerText, Integer) = 0 Then
                                    .Visible = False
                                Else
                                    .Visible = True
                                End If
                            Case "Name"
                                .Name = xln(intColumnIndex).ChildNodes(myfield).InnerText
                            Case "Text"
                                .HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                                .HeaderText = xln(intColumnIndex).ChildNodes(myfield).InnerText
                            Case "Mapping"
                                ' Binds the column to the table column of that name. Table columns
                                ' that no Field maps are generated by the grid after these when
                                ' DataSource is set.
                                .DataPropertyName = xln(intColumnIndex).ChildNodes(myfield).InnerText
                            Case "ToolTip"
                                .ToolTipText = xln(intColumnIndex).ChildNodes(myfield).InnerText
                            Case "Alignment"
                                Select Case xln(intColumnIndex).ChildNodes(myfield).InnerText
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
            Next intColumnIndex
        End With

        ' OleDb binds ? by position, so the parameter name added below is ignored. A Nothing
        ' MenuRet is sent as an empty string.
        PD_SQLWORK = "Select * From UserCondition Where MenuRet=? ORDER BY SelectNo"

        '追加ボタン対象項目取得
        S_OLE_ADAPTER_CONDITION = New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
        S_OLE_ADAPTER_CONDITION.SelectCommand.Parameters.AddWithValue("@MenuRet", If(PD_SYORI.sMenuRet, String.Empty))
        S_DATATABLE_CONDITION = New DataTable
        S_OLE_ADAPTER_CONDITION.Fill(S_DATATABLE_CONDITION)

        'dgvへデータをセット
        dgvQueryList.DataSource = S_DATATABLE_CONDITION

        'イベントの追加
        AddHandler dgvQueryList.DoubleClick, AddressOf dgvCondition_DoubleClick
        AddHandler dgvQueryList.CellToolTipTextNeeded, AddressOf dgvCondition_CellToolTipTextNeeded
        AddHandler dgvQueryList.KeyDown, AddressOf dgvCondition_KeyDown

        ' Docking handles the back-most control first, so sending the menu back lets it take its
        ' strip and leaves the rest to the Fill-docked grid.
        fncMenu.SendToBack()

        '使用しない列の非表示
        For i As Integer = 0 To dgvQueryList.ColumnCount - 1
            ' Only columns 2 to 4 stay visible, whatever Digit set. This also hides any columns
            ' the grid generated for unmapped table fields.
            Select Case i
                Case 2, 3, 4
                Case Else
                    dgvQueryList.Columns(i).Visible = False
            End Select
        Next i

        ' Digit widths of 60, 120 and 40 with 41 px of row headers give 261. With 17 px scroll
        ' bars the client width becomes 261 + 34 = 295, and the height is fixed at 300.
        dgvQueryList.Width = intFieldWidth + dgvQueryList.RowHeadersWidth
        '画面サイズ
        Me.ClientSize = New System.Drawing.Size(dgvQueryList.Width + System.Windows.Forms.SystemInformation.VerticalScrollBarWidth * 2, 300)
    End Sub

    Private Sub fncMenu_Click(ByVal Sender As System.Object, _
                           ByVal e As System.EventArgs)
        ' A menu item whose Tag is Nothing throws here, outside S_FUNCTION_RET's Try.
        Call S_FUNCTION_RET(DirectCast(Sender, ToolStripMenuItem).Tag.ToString)
    End Sub

    Private Sub dRCondition_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Me.Activate()
        ' Focus goes to the grid so that Enter and Escape reach dgvCondition_KeyDown straight
        ' away.
        CType(Me.Controls("dgvCondition"), DataGridView).Focus()
    End Sub

End Class
