' Keeps a list of saved import/export settings in the SWInOut table, with their per-field detail
' rows in SWInOutList, and lets the user add, edit, delete or mark one as default, or load one
' back into the owner form. Load fills STbl from SWInOut through SAdp, adds a display-only DspMenu
' column and binds STbl to a grid it builds in code; menu item Tags are routed through
' fncMenu_Click to S_FUNCTION_RET. Add and edit take their values from the Custom* properties,
' which the caller sets before showing the form, and ask for number and name through
' dRInOutSettingNew. They write the STbl row, rewrite the detail rows from CustomDataTbl through
' S_INSERT_INOUTLIST, and then push STbl back with a command builder. S_RET_REFLECTION copies the
' chosen setting into the owner form's named controls and its gridOutput, then closes this form,
' and closing re-enables the owner.
Partial Public Class dRInOutSetting

    ''' <summary>
    ''' The form whose controls (gridOutput, textFileSet, the check boxes and combos) are read and
    ''' written by name; FormClosed sets it Enabled, so it must be assigned before this form is
    ''' shown.
    ''' </summary>
    Public Property CustomOwnerForm As Form = Nothing               'オーナーフォーム
    ''' <summary>
    ''' The Custom* values are copied as they stand into the new or edited SWInOut row by
    ''' S_RET_ADDNEW and S_RET_EDIT; an empty file or sheet name is stored as DBNull rather than "".
    ''' </summary>
    Public Property CustomFileName As String = ""                   'ファイル名
    Public Property CustomSheetName As String = ""                  'シート名
    Public Property CustomFileType As String = ""                   'ファイルタイプ
    Public Property CustomHeader As Boolean = False                 'ヘッダー
    Public Property CustomDNoAdd As Boolean = False                 'DNO付加
    Public Property CustomFileDelete As Boolean = False             '入力ファイル削除
    Public Property CustomBlankLine As Boolean = False              '空白行無視
    ''' <summary>
    ''' Stored in InOutMatch; when a setting is loaded back, a non-empty stored value is written
    ''' here and ticks checkMatch, while an empty one leaves this property unchanged.
    ''' </summary>
    Public Property CustomMatchField As String = ""                 '該当フィールドの有無
    Public Property CustomSpaceCut As Boolean = False               'スペース削除
    Public Property CustomDigitCut As Boolean = False               '１バイト目が数字の場合排除
    Public Property CustomFieldCut As Boolean = False               'フィールドカット
    Public Property CustomNotQuotation As Boolean = False           '項目の引用符有無
    ''' <summary>
    ''' Each row becomes one SWInOutList row through S_INSERT_INOUTLIST, which reads the columns by
    ''' position, so their order must match InOutOrder, InOutDsp, InOutName, InOutType, InOutLines,
    ''' InOutLeng.
    ''' </summary>
    Public Property CustomDataTbl As New DataTable                  'データ項目テーブル
    ''' <summary>
    ''' When False, S_RET_REFLECTION refuses any setting whose detail rows include a field named
    ''' KuwakeNo or PrintNo.
    ''' </summary>
    Public Property CustomKuwake As Boolean = False                 'クワケナンバー指定
    Public Property CustomPrintNoZeroPad As String = ""             '印刷№0パディング(追加)
    ''' <summary>
    ''' "Tab" makes InOutType TextTab instead of TextCsv; on loading back, ",", ";" and "Tab" select
    ''' combo entries 0, 1 and 2.
    ''' </summary>
    Public Property CustomKugiriMoji As String = ""                 '区切り文字
    Public Property CustomQuotation As String = ""                  '引用符
    Public Property CustomEncode As String = ""                     'エンコード

    ''' <summary>
    ''' Holds the text, style and title of the delete confirmation; S_RET_DELETE puts the row's
    ''' number and name in front of the text before showing it.
    ''' </summary>
    Private SMsg As New basXML.PD_XML_MSGBOX_TYPE
    ''' <summary>
    ''' Replaced in Load by an adapter over "Select * From SWInOut"; each save creates a command
    ''' builder on it so Update gets generated insert, update and delete commands.
    ''' </summary>
    Private SAdp As New OleDb.OleDbDataAdapter
    ''' <summary>
    ''' Bound as the grid's DataSource; the methods use the grid's current row index directly as an
    ''' index into STbl, relying on the grid showing STbl rows in the same order.
    ''' </summary>
    Private STbl As DataTable = Nothing

    ''' <summary>
    ''' Name given to the grid created in Load; every method finds the grid through Me.Controls by
    ''' this name.
    ''' </summary>
    Private Const C_DGV As String = "dgvInOutSetting"       'データーグリッドビュー

    ' ****************************************************************************************
    ' * Name     : S_FUNCTION_RET                                                            *
    ' * Function : 指定された処理を行う                                                      *
    ' *     Ret  : strRetSyori 処理内容                                                      *
    ' *         　　　   ※ 処理タイミングは下記の通り                                        * 
    ' *            　　　　"AddNew"  追加                                                     *  
    ' *            　　 　"Edit"     修正                                                     *
    ' *            　　　　"Delete"  削除                                                     *
    ' *            　　　　"Default" 初期表示                                                 *
    ' *            　　　　"Close"   一覧を閉じる                                             *
    ' ****************************************************************************************
    Private Sub S_FUNCTION_RET(Optional ByVal strRetSyori As String = Nothing)

        ' The argument is a menu item's Tag; a value not listed here, including Nothing, does
        ' nothing.
        Select Case strRetSyori
            Case "AddNew"
                Call S_RET_ADDNEW()
            Case "Edit"
                Call S_RET_EDIT()
            Case "Delete"
                Call S_RET_DELETE()
            Case "Default"
                Call S_RET_DEFAULT()
            Case "Close"
                ' Close raises FormClosed, which re-enables the owner form and disposes STbl and
                ' SAdp before Dispose runs.
                Me.Close()
                Me.Dispose()
        End Select

    End Sub

    ' ****************************************************************************************
    ' * Name     : S_RET_ADDNEW                                                              *
    ' * Function : 新規追加処理を行う                                                        *
    ' ****************************************************************************************
    Private Sub S_RET_ADDNEW()

        With CustomOwnerForm

            ' When the owner form's gridOutput has no rows, a message is shown and the method ends
            ' before the number/name dialog is opened.
            If (CType(.Controls("gridOutput"), DataGridView)).RowCount = 0 Then
                Call basXML.PF_XMLMSGBOX(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function", "Item" & basXML.PF_XMLSTRING_INDEX("AddNew"), "MsgBox" & basXML.PF_XMLSTRING_INDEX("SettingNothing"))
                Exit Sub
            End If

        End With


        ' 新規採番位置・設定ファイル名の入力を行う

        Dim customSw As New dRInOutSettingNew
        ' False opens the dialog for a new entry; after OK its customItemNo and customItemName
        ' become InOutNo and InOutName.
        customSw.customEdit = False             '新規
        customSw.Owner = Me                     '親フォームの指定

        ' Only an OK result continues; cancelling leaves STbl and the database untouched.
        If vbOK = customSw.ShowDialog Then

            ' 処理モード及び分類コードを設定する

            Me.Cursor = Cursors.WaitCursor      'セルカーソルの表示

            ' The new row is appended, so its index is the last one, Count - 1.
            STbl.Rows.Add()                     'レコードの追加
            Dim Row As Integer = STbl.Rows.Count - 1

            ' MenuRet is the current menu code; together with InOutNo it is the key that ties this
            ' row to its detail rows in SWInOutList.
            STbl.Rows(Row).Item("MenuRet") = BasConst.PD_SYORI.sMenuRet
            STbl.Rows(Row).Item("InOutNo") = customSw.customItemNo
            STbl.Rows(Row).Item("InOutName") = customSw.customItemName

            '表示用メニュー名の取得
            If BasConst.PD_SYORI.sMenuRet = "MS6701" Then
                ' The section of the menu list XML is chosen by menu code: MS6701 reads
                ' Menu_Support, MS0601 reads LabelMenu_Main and all others read Menu_Main, the
                ' same choice Load makes.
                STbl.Rows(Row).Item("DspMenu") = basXML.PF_GETXMLSELECTNODES(BasConst.PD_SYSTEM_SETTING.sMenuListXML, "DspMessage", "Menu_Support", "Item", "Text" & basXML.PF_XMLSTRING_INDEX(BasConst.PD_SYORI.sMenuRet)).InnerText
            ElseIf BasConst.PD_SYORI.sMenuRet = "MS0601" Then
                STbl.Rows(Row).Item("DspMenu") = basXML.PF_GETXMLSELECTNODES(BasConst.PD_SYSTEM_SETTING.sMenuListXML, "DspMessage", "LabelMenu_Main", "Item", "Text" & basXML.PF_XMLSTRING_INDEX(BasConst.PD_SYORI.sMenuRet)).InnerText
            Else
                STbl.Rows(Row).Item("DspMenu") = basXML.PF_GETXMLSELECTNODES(BasConst.PD_SYSTEM_SETTING.sMenuListXML, "DspMessage", "Menu_Main", "Item", "Text" & basXML.PF_XMLSTRING_INDEX(BasConst.PD_SYORI.sMenuRet)).InnerText
            End If

            ' An empty name is saved as NULL, which S_RET_REFLECTION turns back into "" through
            ' ToString.
            If CustomFileName = "" Then
                STbl.Rows(Row).Item("InOutFile") = System.DBNull.Value
            Else
                STbl.Rows(Row).Item("InOutFile") = CustomFileName
            End If

            If CustomSheetName = "" Then
                STbl.Rows(Row).Item("InOutSheet") = System.DBNull.Value
            Else
                STbl.Rows(Row).Item("InOutSheet") = CustomSheetName
            End If

            STbl.Rows(Row).Item("InOutHeader") = CustomHeader
            STbl.Rows(Row).Item("InOutDNoAdd") = CustomDNoAdd
            STbl.Rows(Row).Item("InOutFileDelete") = CustomFileDelete
            STbl.Rows(Row).Item("InOutBlankLine") = CustomBlankLine
            ' The grid is bound to STbl, so its count already includes the row just added; a count
            ' of 1 means this is the only setting, and it becomes the default automatically.
            If CType(Me.Controls(C_DGV), DataGridView).RowCount = 1 Then
                STbl.Rows(Row).Item("DefaultCheck") = True
            Else
                STbl.Rows(Row).Item("DefaultCheck") = False
            End If

            STbl.Rows(Row).Item("InOutMatch") = Me.CustomMatchField
            STbl.Rows(Row).Item("InOutSpaceCut") = Me.CustomSpaceCut
            STbl.Rows(Row).Item("InOutDigitCut") = Me.CustomDigitCut
            STbl.Rows(Row).Item("InOutFieldCut") = Me.CustomFieldCut
            STbl.Rows(Row).Item("InOutNotQuotation") = Me.CustomNotQuotation
            STbl.Rows(Row).Item("InOutPrintNoZeroPad") = Me.CustomPrintNoZeroPad
            STbl.Rows(Row).Item("InOutFileType") = Me.CustomFileType
            ' The kind is also kept as InOutType, which the automatic imports read (FRList, FRFind, FRSelectBox).
            STbl.Rows(Row).Item("InOutType") = If(Me.CustomFileType = "Excel", "Excel", If(Me.CustomKugiriMoji = "Tab", "TextTab", "TextCsv"))
            STbl.Rows(Row).Item("InOutKugiriMoji") = Me.CustomKugiriMoji
            STbl.Rows(Row).Item("InOutQuotation") = Me.CustomQuotation
            STbl.Rows(Row).Item("InOutEncode") = Me.CustomEncode

            ' 詳細ファイルの取り込み

            Try

                ' The shared connection is opened only when closed, because S_INSERT_INOUTLIST
                ' runs its commands on it without opening it itself.
                If PD_connection_DATA.State = ConnectionState.Closed Then
                    PD_connection_DATA.Open()
                End If

                With CustomDataTbl
                    ' One SWInOutList row is inserted per CustomDataTbl row under the new item
                    ' number; an empty CustomDataTbl inserts no detail rows.
                    For Row2 As Integer = 0 To .Rows.Count - 1
                        Call S_INSERT_INOUTLIST(customSw.customItemNo, .Rows(Row2))
                    Next
                End With

                If PD_connection_DATA.State = ConnectionState.Open Then
                    PD_connection_DATA.Close()
                End If

            Catch ex As Exception
                ' On failure the unsaved new row is removed from STbl, and so from the grid, and
                ' the method ends before anything is written to SWInOut.
                STbl.Rows.RemoveAt(Row)
                Me.Cursor = Cursors.Default         'セルカーソルの表示
                Call basXML.PF_XMLMSGBOX(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function", "Item" & basXML.PF_XMLSTRING_INDEX("AddNew"), "MsgBox" & basXML.PF_XMLSTRING_INDEX("ErrAddNew"))
                Exit Sub
            End Try

            ' The builder derives commands from SAdp's select and must exist while Update runs; it
            ' is disposed once both updates are done.
            Dim cBld As New OleDb.OleDbCommandBuilder(SAdp)

            ' Writes the added row, and any other pending changes in STbl, to SWInOut.
            SAdp.Update(STbl)

            ' The database assigns ID on insert. The highest ID is taken to be this row's and
            ' copied back and accepted, since the database row already holds that ID.
            STbl.Rows(Row).Item("ID") = PF_EXECUTESCALAR("Select Max(ID) As mm From SWInOut", 0, False)
            STbl.Rows(Row).AcceptChanges()
            ' After AcceptChanges the new row has no pending change, so this Update writes only
            ' other rows still marked as modified.
            SAdp.Update(STbl)

            cBld.Dispose()

            Me.Cursor = Cursors.Default                     'セルカーソルの表示

            ' Completion message, shown only after the detail rows and the SWInOut row have both
            ' been written.
            Call basXML.PF_XMLMSGBOX(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function", "Item" & basXML.PF_XMLSTRING_INDEX("AddNew"), "MsgBox" & basXML.PF_XMLSTRING_INDEX("Complet"))

        End If

    End Sub

    ' ****************************************************************************************
    ' * Name     : S_INSERT_INOUTLIST                                                        *
    ' * Function : 詳細ファイルの1行を登録する                                               *
    ' ****************************************************************************************
    Private Sub S_INSERT_INOUTLIST(ByVal ItemNo As Object, ByVal DataRow As DataRow)

        ' OleDb binds "?" placeholders by position and ignores the "@" names, so MenuRet and
        ' InOutNo come first and the row's columns follow in order; one parameter is added per
        ' column, so the row's table is expected to have exactly these six.
        Using Cmd As New OleDb.OleDbCommand("Insert Into SWInOutList (MenuRet,InOutNo,InOutOrder,InOutDsp,InOutName,InOutType,InOutLines,InOutLeng) Values(?,?,?,?,?,?,?,?)", PD_connection_DATA)
            Cmd.Parameters.AddWithValue("@MenuRet", BasConst.PD_SYORI.sMenuRet)
            Cmd.Parameters.AddWithValue("@InOutNo", ItemNo)
            For Col As Integer = 0 To DataRow.Table.Columns.Count - 1
                Select Case Col
                    ' Columns 0 and 5 (order and length) keep their own type; column 4 (lines)
                    ' becomes 0 when its text is empty, so a blank or DBNull cell is saved as 0
                    ' while "3" passes unchanged; every other column is passed as its text.
                    Case 0, 5
                        Cmd.Parameters.AddWithValue("@P" & Col.ToString, DataRow(Col))
                    Case 4
                        If DataRow(Col).ToString = "" Then
                            Cmd.Parameters.AddWithValue("@P" & Col.ToString, 0)
                        Else
                            Cmd.Parameters.AddWithValue("@P" & Col.ToString, DataRow(Col))
                        End If
                    Case Else
                        Cmd.Parameters.AddWithValue("@P" & Col.ToString, DataRow(Col).ToString)
                End Select
            Next
            ' The command is disposed by Using; the caller opens and closes PD_connection_DATA
            ' around the calls.
            Cmd.ExecuteNonQuery()
        End Using

    End Sub

    ' ****************************************************************************************
    ' * Name     : S_RET_DELETE                                                              *
    ' * Function : 削除処理を行う                                                            *
    ' ****************************************************************************************
    Private Sub S_RET_DELETE()

        ' The confirmation text is read from the message XML each time, so prefixing it below does
        ' not build up across deletes.
        SMsg = basXML.PF_GETXMLMSGBOX(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function", "Item" & basXML.PF_XMLSTRING_INDEX("Delete"), "MsgBox" & basXML.PF_XMLSTRING_INDEX("RunDelete"))

        Dim ItemRow As Integer = 0

        With CType(Me.Controls(C_DGV), DataGridView)
            ' データテーブルの該当行を削除する

            .EndEdit()

            If .CurrentRow Is Nothing Then Exit Sub
            ItemRow = .CurrentRow.Index

            ' Cells 2 and 3 hold the item number and name, the same cells S_RET_EDIT passes to the
            ' dialog; for number 5 the text starts "番号 = 5", then a line break and the name.
            SMsg.sMSGTEXT = "番号 = " & .Rows(ItemRow).Cells(2).Value.ToString & vbCrLf & .Rows(ItemRow).Cells(3).Value.ToString & SMsg.sMSGTEXT

            If vbYes = MsgBox(SMsg.sMSGTEXT, SMsg.sMSGSTYLE, SMsg.sMSGTITLE) Then

                Try

                    Debug.Print(.Rows(ItemRow).Cells("InOutNo").Value.ToString)
                    Debug.Print(.Rows(ItemRow).Cells("MenuRet").Value.ToString)

                    ' Detail rows are deleted before the SWInOut row; both are matched on the
                    ' selected row's InOutNo, written unquoted as a number, and MenuRet, written
                    ' as quoted text.
                    PD_SQLWORK = "Delete From SWInOutList Where InOutNo = " & .Rows(ItemRow).Cells("InOutNo").Value.ToString & " And MenuRet = '" & .Rows(ItemRow).Cells("MenuRet").Value.ToString & "'"
                    PF_EXECUTENONQUERY(PD_SQLWORK, 0, False)

                    PD_SQLWORK = "Delete From SWInOut Where InOutNo = " & .Rows(ItemRow).Cells("InOutNo").Value.ToString & " And MenuRet = '" & .Rows(ItemRow).Cells("MenuRet").Value.ToString & "'"
                    PF_EXECUTENONQUERY(PD_SQLWORK, 0, False)

                    ' The database rows were deleted directly above, so the STbl row is removed
                    ' from the collection rather than marked Deleted, and no later SAdp.Update
                    ' tries to delete it again.
                    STbl.Rows(ItemRow).EndEdit()
                    STbl.Rows.RemoveAt(ItemRow)

                Catch ex As Exception
                    ' Any error shows Err.Description; when it happens before RemoveAt, the row
                    ' stays in STbl and on screen.
                    MsgBox(Err.Description)
                End Try

                ' Prints the grid's bound column names to the debug output only.
                For col As Integer = 0 To .ColumnCount - 1
                    Debug.Print(.Columns(col).DataPropertyName)
                Next

            End If
        End With



    End Sub

    ' ****************************************************************************************
    ' * Name     : S_RET_EDIT                                                                *
    ' * Function : 条件項目の正式名の変更を行う                                              *
    ' ****************************************************************************************
    Private Sub S_RET_EDIT()

        ' 新規採番位置・設定ファイル名の修正を行う

        Dim customSw As New dRInOutSettingNew
        ' True opens the dialog in edit mode, pre-filled with the selected row's number and name
        ' set below.
        customSw.customEdit = True              '修正

        Dim ItemRow As Integer = 0

        With CType(Me.Controls(C_DGV), DataGridView)
            ' データテーブルの該当行を取得する
            If .CurrentRow Is Nothing Then Exit Sub
            ItemRow = .CurrentRow.Index

            ' Cell 2 text is converted with CInt, so the dialog receives the number as an Integer.
            customSw.customItemNo = CInt(.Rows(ItemRow).Cells(2).Value.ToString)
            customSw.customItemName = .Rows(ItemRow).Cells(3).Value.ToString
        End With

        customSw.Owner = Me                     '親フォームの指定

        If vbOK = customSw.ShowDialog Then
            ' Commits any pending cell edit before the row is rewritten.
            CType(Me.Controls(C_DGV), DataGridView).EndEdit()

            Dim Id As Integer = CInt(CType(Me.Controls(C_DGV), DataGridView).Rows(ItemRow).Cells("ID").Value.ToString)
            Dim OldMenuRet As String = STbl.Rows(ItemRow).Item("MenuRet").ToString
            Dim OldInOutNo As String = STbl.Rows(ItemRow).Item("InOutNo").ToString

            STbl.Rows(ItemRow).Item("MenuRet") = BasConst.PD_SYORI.sMenuRet
            STbl.Rows(ItemRow).Item("InOutNo") = customSw.customItemNo
            STbl.Rows(ItemRow).Item("InOutName") = customSw.customItemName

            If CustomFileName = "" Then
                STbl.Rows(ItemRow).Item("InOutFile") = System.DBNull.Value
            Else
                STbl.Rows(ItemRow).Item("InOutFile") = CustomFileName
            End If

            If CustomSheetName = "" Then
                STbl.Rows(ItemRow).Item("InOutSheet") = System.DBNull.Value
            Else
                STbl.Rows(ItemRow).Item("InOutSheet") = CustomSheetName
            End If

            STbl.Rows(ItemRow).Item("InOutHeader") = CustomHeader
            STbl.Rows(ItemRow).Item("InOutDNoAdd") = CustomDNoAdd
            STbl.Rows(ItemRow).Item("InOutFileDelete") = CustomFileDelete
            STbl.Rows(ItemRow).Item("InOutBlankLine") = CustomBlankLine

            ' Unlike the add path there is no Else, so editing can make the only row the default
            ' but never clears an existing default flag.
            If CType(Me.Controls(C_DGV), DataGridView).RowCount = 1 Then
                STbl.Rows(ItemRow).Item("DefaultCheck") = True
            End If

            STbl.Rows(ItemRow).Item("InOutMatch") = Me.CustomMatchField
            STbl.Rows(ItemRow).Item("InOutSpaceCut") = Me.CustomSpaceCut
            STbl.Rows(ItemRow).Item("InOutDigitCut") = Me.CustomDigitCut
            STbl.Rows(ItemRow).Item("InOutFieldCut") = Me.CustomFieldCut
            STbl.Rows(ItemRow).Item("InOutNotQuotation") = Me.CustomNotQuotation
            STbl.Rows(ItemRow).Item("InOutPrintNoZeroPad") = Me.CustomPrintNoZeroPad
            STbl.Rows(ItemRow).Item("InOutFileType") = Me.CustomFileType
            STbl.Rows(ItemRow).Item("InOutType") = If(Me.CustomFileType = "Excel", "Excel", If(Me.CustomKugiriMoji = "Tab", "TextTab", "TextCsv"))
            STbl.Rows(ItemRow).Item("InOutKugiriMoji") = Me.CustomKugiriMoji
            STbl.Rows(ItemRow).Item("InOutQuotation") = Me.CustomQuotation
            STbl.Rows(ItemRow).Item("InOutEncode") = Me.CustomEncode
            ' Ends the row's edit so its changes are pending when SAdp.Update runs below.
            STbl.Rows(ItemRow).EndEdit()

            ' 詳細ファイルの取り込み

            Try

                If PD_connection_DATA.State = ConnectionState.Closed Then
                    PD_connection_DATA.Open()
                End If

                With CType(Me.Controls(C_DGV), DataGridView)
                    ' The key was saved before the STbl row was overwritten. Every detail row under
                    ' that key is deleted and then rebuilt from CustomDataTbl.
                    PD_SQLWORK = "Delete From SWInOutList Where MenuRet = '" & OldMenuRet & "' And InOutNo = " & OldInOutNo
                End With
                ' Runs after the connection is opened above, within the same Try, so a failure
                ' here skips the inserts and the SWInOut update.
                PF_EXECUTENONQUERY(PD_SQLWORK, 0, True)

                With CustomDataTbl
                    For Row As Integer = 0 To .Rows.Count - 1
                        ' Detail rows are rebuilt under the new number and the current menu code,
                        ' so changing number 3 to 4 deletes the rows under 3 and inserts them
                        ' under 4.
                        Call S_INSERT_INOUTLIST(customSw.customItemNo, .Rows(Row))
                    Next
                End With

                If PD_connection_DATA.State = ConnectionState.Open Then
                    PD_connection_DATA.Close()
                End If

            Catch ex As Exception
                ' On failure the STbl row keeps its edited values but is not written to SWInOut;
                ' the message reuses the add path's keys.
                Me.Cursor = Cursors.Default         'セルカーソルの表示
                Call basXML.PF_XMLMSGBOX(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function", "Item" & basXML.PF_XMLSTRING_INDEX("AddNew"), "MsgBox" & basXML.PF_XMLSTRING_INDEX("ErrAddNew"))
                Exit Sub
            End Try

            Dim cBld As New OleDb.OleDbCommandBuilder(SAdp)
            ' Writes the edited row to SWInOut through commands generated by the builder.
            SAdp.Update(STbl)
            cBld.Dispose()

            Me.Cursor = Cursors.Default                     'セルカーソルの表示

            Call basXML.PF_XMLMSGBOX(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function", "Item" & basXML.PF_XMLSTRING_INDEX("AddNew"), "MsgBox" & basXML.PF_XMLSTRING_INDEX("Complet"))

        End If


    End Sub

    ' ****************************************************************************************
    ' * Name     : S_RET_DEFAULT                                                             *
    ' * Function : 標準コードの設定・解除を行う                                              *
    ' ****************************************************************************************
    Private Sub S_RET_DEFAULT()

        Dim ItemRow As Integer = 0
        Dim ItemId As Integer = 0

        With CType(Me.Controls(C_DGV), DataGridView)

            ' データテーブルの該当行を取得する
            If .CurrentRow Is Nothing Then Exit Sub
            ItemRow = .CurrentRow.Index
            ' ItemId is read from the ID column but only ItemRow is used to pick the row below.
            ItemId = CInt(.Rows(.CurrentRow.Index).Cells("ID").Value.ToString)

            ' The flag is read from the cell text, "True" or "False", and converted with CBool to
            ' choose between clearing and setting.
            If CBool(.Rows(ItemRow).Cells("DefaultCheck").Value.ToString) = True Then
                ' 標準の解除を行う
                If vbYes = basXML.PF_XMLMSGBOX(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function", "Item" & basXML.PF_XMLSTRING_INDEX("Default"), "MsgBox" & basXML.PF_XMLSTRING_INDEX("CheckTrue")) Then

                    ' Clearing changes only the selected row, so afterwards no setting is the
                    ' default.
                    For Row As Integer = 0 To STbl.Rows.Count - 1
                        If Row = ItemRow Then
                            STbl.Rows(Row).Item("DefaultCheck") = False
                        End If
                    Next
                    Dim cBld As New OleDb.OleDbCommandBuilder(SAdp)
                    SAdp.Update(STbl)

                    cBld.Dispose()

                End If
            Else
                If vbYes = basXML.PF_XMLMSGBOX(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function", "Item" & basXML.PF_XMLSTRING_INDEX("Default"), "MsgBox" & basXML.PF_XMLSTRING_INDEX("CheckFalse")) Then

                    ' Setting makes the selected row the only default: with row 0 as default and
                    ' row 2 chosen, rows 0 and 1 become False and row 2 True before Update writes
                    ' them to SWInOut.
                    For Row As Integer = 0 To STbl.Rows.Count - 1
                        If Row = ItemRow Then
                            STbl.Rows(Row).Item("DefaultCheck") = True
                        Else
                            STbl.Rows(Row).Item("DefaultCheck") = False
                        End If
                    Next
                    Dim cBld As New OleDb.OleDbCommandBuilder(SAdp)
                    SAdp.Update(STbl)

                    cBld.Dispose()

                End If
            End If
        End With

    End Sub

    ''' <summary>
    ''' Row header cells report ColumnIndex -1 and get no tooltip; other cells read the column's
    ''' tooltip from the message XML under Field plus the column index, and any lookup error leaves
    ''' no tooltip.
    ''' </summary>
    Private Sub dgvCondition_CellToolTipTextNeeded(sender As Object, e As DataGridViewCellToolTipTextNeededEventArgs)

        Try
            If 0 <= e.ColumnIndex Then
                e.ToolTipText = basXML.PF_GETXMLSELECTNODES(BasConst.PD_SYSTEM_SETTING.sRunMessageXML,
                                                            "DspMessage",
                                                            Me.Name,
                                                            "DataGridView",
                                                            "Field" & basXML.PF_XMLSTRING_INDEX(e.ColumnIndex.ToString),
                                                            "ToolTip").InnerText
            End If
        Catch ex As Exception

            Exit Sub
        End Try


    End Sub


    Private Sub dgvCondition_KeyDown(sender As Object, e As KeyEventArgs)

        '値が返らない事がある為
        Select Case e.KeyCode
            ' Enter loads the selected setting into the owner form; Escape closes this form
            ' without doing so.
            Case Keys.Enter
                Call S_RET_REFLECTION()
            Case Keys.Escape

                Me.Close()
                Me.Dispose()

        End Select

    End Sub

    Private Sub dgvInOutSetting_DoubleClick(sender As Object, e As EventArgs)
        Call S_RET_REFLECTION()
    End Sub

    ''' <summary>
    ''' Copies the selected setting into the owner form's controls, replaces the owner's gridOutput
    ''' with its detail rows, and then closes this form.
    ''' </summary>
    Private Sub S_RET_REFLECTION()

        ' An empty grid has no current row to read, so nothing is done.
        If 1 > CType(Me.Controls(C_DGV), DataGridView).Rows.Count Then
            Exit Sub
        End If

        Dim intItemRow As Integer = CType(Me.Controls(C_DGV), DataGridView).CurrentRow.Index

        If Not CustomKuwake Then
            PD_SQLWORK = "Select Count(*) From SWInOutList Where MenuRet = '" & STbl.Rows(intItemRow).Item("MenuRet").ToString & "' And InOutNo = " & STbl.Rows(intItemRow).Item("InOutNo").ToString & " And (InOutName='KuwakeNo' Or InOutName='PrintNo')"
            ' The count comes back as text and is compared with "0"; any matching detail row shows
            ' the NotKuwake message and stops before the owner form is changed.
            If basOledb.PF_EXECUTESCALAR(PD_SQLWORK, 0, False) <> "0" Then
                basXML.PF_XMLMSGBOX(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "MsgBox" & basXML.PF_XMLSTRING_INDEX("NotKuwake"))
                Exit Sub
            End If
        End If
        Dim RowCnt As Integer = 0
        With Me.CustomOwnerForm
            ' ToString turns a NULL file or sheet name into "", which clears the owner's text.
            CType(.Controls("textFileSet"), TextBox).Text = STbl.Rows(intItemRow).Item("InOutFile").ToString
            CType(.Controls("comboSheetName"), ComboBox).Text = STbl.Rows(intItemRow).Item("InOutSheet").ToString

            ' DirectCast needs the stored values to be Boolean, as filled from the bit-type
            ' columns of SWInOut.
            CType(.Controls("checkHeader"), CheckBox).Checked = DirectCast(STbl.Rows(intItemRow).Item("InOutHeader"), Boolean)
            CType(.Controls("checkDNoAdd"), CheckBox).Checked = DirectCast(STbl.Rows(intItemRow).Item("InOutDNoAdd"), Boolean)
            CType(.Controls("checkFileDelete"), CheckBox).Checked = DirectCast(STbl.Rows(intItemRow).Item("InOutFileDelete"), Boolean)
            CType(.Controls("checkBlankLine"), CheckBox).Checked = DirectCast(STbl.Rows(intItemRow).Item("InOutBlankLine"), Boolean)

            '該当フィールド
            Try
                Dim vMatch As String = STbl.Rows(intItemRow).Item("InOutMatch").ToString
                ' In Visual Basic a String compared with Nothing is compared with "", so an empty
                ' or NULL InOutMatch unticks checkMatch.
                If Nothing = vMatch Then
                    CType(.Controls("checkMatch"), CheckBox).Checked = False
                Else
                    CType(.Controls("checkMatch"), CheckBox).Checked = True
                    Me.CustomMatchField = vMatch
                End If
            Catch ex As Exception
            End Try

            CType(.Controls("CheckBoxSpaceCut"), CheckBox).Checked = DirectCast(STbl.Rows(intItemRow).Item("InOutSpaceCut"), Boolean)
            CType(.Controls("CheckBoxDigitCut"), CheckBox).Checked = DirectCast(STbl.Rows(intItemRow).Item("InOutDigitCut"), Boolean)
            CType(.Controls("CheckBoxFieldCut"), CheckBox).Checked = DirectCast(STbl.Rows(intItemRow).Item("InOutFieldCut"), Boolean)

            ' DataTable column lookup falls back to a case-insensitive match, so
            ' "InoutPrintNoZeroPad" finds InOutPrintNoZeroPad.
            .Controls("ComboZeroPad").Text = STbl.Rows(intItemRow).Item("InoutPrintNoZeroPad").ToString

            ' Stored text maps to a fixed combo position; an unknown value gives -1, which clears
            ' the selection.
            Select Case STbl.Rows(intItemRow).Item("InoutFileType").ToString
                Case "Text"
                    CType(.Controls("ComboFileType"), ComboBox).SelectedIndex = 0
                Case "Excel"
                    CType(.Controls("ComboFileType"), ComboBox).SelectedIndex = 1
                Case Else
                    CType(.Controls("ComboFileType"), ComboBox).SelectedIndex = -1
            End Select

            Select Case STbl.Rows(intItemRow).Item("InoutKugiriMoji").ToString
                Case ","
                    CType(.Controls("ComboKugiriMoji"), ComboBox).SelectedIndex = 0
                Case ";"
                    CType(.Controls("ComboKugiriMoji"), ComboBox).SelectedIndex = 1
                Case "Tab"
                    CType(.Controls("ComboKugiriMoji"), ComboBox).SelectedIndex = 2
                Case Else
                    CType(.Controls("ComboKugiriMoji"), ComboBox).SelectedIndex = -1
            End Select

            Select Case STbl.Rows(intItemRow).Item("InoutQuotation").ToString
                ' """" is a single double-quote character; the stored word "Nothing" selects entry
                ' 2.
                Case """"
                    CType(.Controls("ComboQuotation"), ComboBox).SelectedIndex = 0
                Case "'"
                    CType(.Controls("ComboQuotation"), ComboBox).SelectedIndex = 1
                Case "Nothing"
                    CType(.Controls("ComboQuotation"), ComboBox).SelectedIndex = 2
                Case Else
                    CType(.Controls("ComboQuotation"), ComboBox).SelectedIndex = -1
            End Select

            Select Case STbl.Rows(intItemRow).Item("InoutEncode").ToString
                Case "Shift-JIS"
                    CType(.Controls("ComboEncode"), ComboBox).SelectedIndex = 0
                Case "Unicode"
                    CType(.Controls("ComboEncode"), ComboBox).SelectedIndex = 1
                Case Else
                    CType(.Controls("ComboEncode"), ComboBox).SelectedIndex = -1
            End Select

            ' 詳細ファイルの取り込み
            PD_SQLWORK = "Select * From SWInOutList Where MenuRet = '" & STbl.Rows(intItemRow).Item("MenuRet").ToString & "' And InOutNo = " & STbl.Rows(intItemRow).Item("InOutNo").ToString & " Order By InOutOrder"
            Dim Adp As New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
            Dim Tbl As New DataTable

            Adp.Fill(Tbl)

            ' With no detail rows the owner's gridOutput is left as it was, old rows included.
            If 0 < Tbl.Rows.Count Then
                With CType(.Controls("gridOutput"), DataGridView)

                    If 0 < .Rows.Count Then
                        ' Existing rows are cleared so the loaded rows replace them rather than
                        ' append.
                        .Rows.Clear()
                    End If

                    For i As Integer = 0 To Tbl.Rows.Count - 1
                        .Rows.Add()
                        RowCnt = .Rows.Count - 1

                        ' Cell 0 gets a running number from 1, the row count just after the add,
                        ' rather than the stored InOutOrder; the third row shows 3.
                        .Rows(RowCnt).Cells(0).Value = .Rows.Count
                        .Rows(RowCnt).Cells(1).Value = Tbl.Rows(i).Item("InOutDsp").ToString
                        .Rows(RowCnt).Cells(2).Value = Tbl.Rows(i).Item("InOutName").ToString
                        .Rows(RowCnt).Cells(3).Value = Tbl.Rows(i).Item("InOutType").ToString
                        .Rows(RowCnt).Cells(4).Value = Tbl.Rows(i).Item("InOutLines").ToString
                        .Rows(RowCnt).Cells(5).Value = Tbl.Rows(i).Item("InOutLeng").ToString

                        'スキップの場合色の指定をする
                        If "Skip" = Tbl.Rows(i).Item("InOutName").ToString Then
                            .Rows(RowCnt).Cells(0).Style.BackColor = Color.LightGray
                            .Rows(RowCnt).Cells(1).Style.BackColor = Color.LightGray
                        End If

                    Next

                End With

            End If

            ' The local table and adapter are used only for this load and are released here.
            Tbl.Clear()
            Tbl.Dispose()

            Adp.Dispose()

        End With

        ' Closing after a load returns control to the owner form; FormClosed re-enables it.
        Me.Close()
        Me.Dispose()

    End Sub

    Private Sub dRCondition_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed

        ' Re-enables the owner and disposes STbl and SAdp, so nothing may use them after the form
        ' has closed.
        CustomOwnerForm.Enabled = True
        STbl.Dispose()
        SAdp.Dispose()

    End Sub

    Private Sub dRCondition_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            ' KeyPreview is set in Load, so the form sees Escape even while the grid has focus.
            Case Keys.Escape
                Me.Close()
                Me.Dispose()
        End Select
    End Sub

    Private Sub dRInOutSetting_Load(sender As Object, e As EventArgs) Handles Me.Load

        ' The name is set explicitly because it is the key into the message XML for the title,
        ' menu, grid layout, tooltips and messages.
        Me.Name = "dRInOutSetting"
        Me.Text = basXML.PF_GETXMLSTRING(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "Text")
        Font = BasConst.PD_FONT_POPUP

        Dim Row As Integer = 0

        ' プロパティの設定
        KeyPreview = True
        fncMenu.Font = BasConst.PD_FONT_MENUSTRIP

        ' The menu is built from the message XML; each top item and each drop-down item is wired
        ' to fncMenu_Click, whose Tag names the command.
        Call basForm.PF_MENUSTRIPSET(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, Me.Name, "", fncMenu, False)

        With fncMenu
            For i As Integer = 0 To .Items.Count - 1
                AddHandler .Items(i).Click, AddressOf fncMenu_Click

                With CType(.Items(i), ToolStripMenuItem)
                    For j As Integer = 0 To .DropDownItems.Count - 1
                        AddHandler .DropDownItems(j).Click, AddressOf fncMenu_Click
                    Next
                End With

            Next
        End With

        ' The grid is created in code and found later only by its name, C_DGV.
        Dim DGV As New CS_DATAGRIDVIEW
        With DGV
            .Name = C_DGV
            .Font = BasConst.PD_FONT_POPUP          'フォントの指定
            .Dock = DockStyle.Fill                  'データーグリッドを埋める設定
            .TabStop = False                        'DGVにフォーカスを移動させない
            .ReadOnly = True                        '編集禁止モード
            .AllowUserToAddRows = False             '行追加表示の禁止
            .AllowUserToDeleteRows = False          '行削除の禁止
            .ColumnHeadersHeight = CInt(PF_TEXTHEIGHT(.Font) * 1.2)   '列ヘッダーの高さの設定
            .RowHeadersWidth = PF_STRINGWIDTH(.Font, "", 3) '選択行幅の設定
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect    '行選択モード
            .ShowCellToolTips = True                '選択行のツールチップ表示
            ' With automatic columns off, only the columns set up by PS_FORM_GRIDSET are shown.
            .AutoGenerateColumns = False            'データテーブルのフィールドでDGVのカラムエディットを行う場合は必須
        End With
        Controls.Add(DGV)
        basForm.PS_FORM_GRIDSET(DGV, Me.Name, Nothing, BasConst.PD_SYSTEM_SETTING.sRunMessageXML)

        PD_SQLWORK = "Select * From SWInOut ORDER BY MenuRet,InOutNo"
        SAdp = New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
        STbl = New DataTable
        SAdp.Fill(STbl)

        ' If the InOutMatch column is missing, the table is altered to add it, and the adapter and
        ' table are discarded and filled again, so STbl always has that column.
        If Not PF_DATATABLE_FIELDCHECK("InOutMatch", STbl) Then
            STbl.Dispose()
            SAdp.Dispose()

            PD_SQLWORK = "Alter Table SWInOut Add Column InOutMatch NVARCHAR(50) NULL"
            PF_EXECUTENONQUERY(PD_SQLWORK, 0, False)

            PD_SQLWORK = "Select * From SWInOut ORDER BY MenuRet,InOutNo"
            SAdp = New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
            STbl = New DataTable
            SAdp.Fill(STbl)
        End If

        ' DspMenu exists only in memory; the command builder takes its commands from the select's
        ' schema, so this column is not written back.
        STbl.Columns.Add("DspMenu", System.Type.GetType("System.String"))
        For i As Integer = 0 To STbl.Rows.Count - 1
            If STbl.Rows(i).Item("MenuRet").ToString = "MS6701" Then
                STbl.Rows(i).Item("DspMenu") = basXML.PF_GETXMLSELECTNODES(BasConst.PD_SYSTEM_SETTING.sMenuListXML, "DspMessage", "Menu_Support", "Item", "Text" & basXML.PF_XMLSTRING_INDEX(STbl.Rows(i).Item("MenuRet").ToString)).InnerText
            ElseIf STbl.Rows(i).Item("MenuRet").ToString = "MS0601" Then
                STbl.Rows(i).Item("DspMenu") = basXML.PF_GETXMLSELECTNODES(BasConst.PD_SYSTEM_SETTING.sMenuListXML, "DspMessage", "LabelMenu_Main", "Item", "Text" & basXML.PF_XMLSTRING_INDEX(STbl.Rows(i).Item("MenuRet").ToString)).InnerText
            Else
                STbl.Rows(i).Item("DspMenu") = basXML.PF_GETXMLSELECTNODES(BasConst.PD_SYSTEM_SETTING.sMenuListXML, "DspMessage", "Menu_Main", "Item", "Text" & basXML.PF_XMLSTRING_INDEX(STbl.Rows(i).Item("MenuRet").ToString)).InnerText
            End If
        Next

        DGV.DataSource = STbl
        AddHandler DGV.DoubleClick, AddressOf dgvInOutSetting_DoubleClick
        AddHandler DGV.CellToolTipTextNeeded, AddressOf dgvCondition_CellToolTipTextNeeded
        AddHandler DGV.KeyDown, AddressOf dgvCondition_KeyDown

        ' For example, two visible columns 100 and 80 wide give 184; the client width adds the row
        ' header width and two scroll-bar widths, with a fixed height of 300.
        Dim GridWidth As Integer = 0
        With DGV
            For j As Integer = 0 To .ColumnCount - 1
                If .Columns(j).Visible Then
                    GridWidth = GridWidth + (.Columns(j).Width + 2)
                End If
            Next
        End With

        ' Docked controls lay out in reverse z-order, so sending the menu to the back docks it
        ' first and leaves the rest of the form to the filled grid.
        fncMenu.SendToBack()

        ClientSize = New Size(GridWidth + DGV.RowHeadersWidth + SystemInformation.VerticalScrollBarWidth * 2, 300)

    End Sub

    ''' <summary>
    ''' The Tag must be one of the strings S_FUNCTION_RET matches; any other value does nothing.
    ''' </summary>
    Private Sub fncMenu_Click(Sender As Object, e As EventArgs)
        ' 処理モード及び分類コードを設定する

        S_FUNCTION_RET(CType(Sender, ToolStripMenuItem).Tag.ToString)
    End Sub

    Private Sub dRCondition_Shown(sender As Object, e As EventArgs) Handles Me.Shown

        ' Focusing the grid on show makes Enter and Escape reach its KeyDown handler at once.
        Call Me.Activate()
        CType(Me.Controls(C_DGV), DataGridView).Focus()
    End Sub

End Class
