Imports System.Runtime.InteropServices
Imports System.Data.OleDb


Partial Friend Class FRCard

    ''' <summary> 返信データの保存 </summary>
    Private Sub SRetSave()
        '■初期設定==========================================================================================
        Dim bAddMode As Boolean
        Dim iDataNo As Integer = 0
        Dim iLineNo As Integer = 0
        Dim strItemName As String
        Dim adapterd As OleDbDataAdapter
        Dim commandBuilderd As OleDbCommandBuilder
        Dim dataSetd As DataTable
        Dim strInsertColumns As String, strInsertValue As String
        Dim iLCount As Integer, iRCount As Integer
        Dim CTBDataNo As TextBox, iOverLapCount As Integer

        ' The record-number box decides the mode: "0" means a new record that is inserted, and any
        ' other number is the D_No of an existing DMData row that is updated.
        CTBDataNo = CType(Me.Controls("textD_No"), TextBox)

        '仮データはnull
        If CTBDataNo.Text = "" Then
            ' An empty box is set to "0", so a card that has never been saved goes down the add
            ' path below.
            CTBDataNo.Text = "0"
        End If

        '現在行にデータがなかったら追加
        If PD_SYORI.sCurrentRow = -1 Then
            ' When sCurrentRow is -1 there is no work row yet, so one is added. Otherwise the
            ' current row is refreshed from the form. Either way, the work table is synced before
            ' the duplicate count is taken.
            SDataTableAdd(False)
        Else
            '現在行にデータがあったら更新
            SDataTableUpdate(False)
        End If

        ' A count above zero stops the save. The rows of PD_ROWOVERLAP supply the names of the
        ' fields that clashed.
        iOverLapCount = PF_OVERLAP_CARD(True, Me, Nothing)

        If iOverLapCount > 0 Then
            ' Looks up the "Overlap" message for this form from the message XML. Its text carries
            ' _NO_ and _FIELD_ placeholders that are filled in below.
            SMsg = PF_GETXMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, _
                                   "DspMessage", _
                                   Me.Name, _
                                   "Form", _
                                   "MsgBox" & PF_XMLSTRING_INDEX("Overlap"), _
                                   Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)

            ' Starts as Nothing, and each pass prepends a comma.
            Dim sField As String = Nothing
            ' Walks every row in PD_ROWOVERLAP and appends its F_Name. Two rows named A and B
            ' build ",A,B".
            IEnd_i = PD_ROWOVERLAP.Length - 1
            For I = 0 To IEnd_i
                sField = sField & "," & PD_ROWOVERLAP(I).Item("F_Name").ToString
            Next
            ' Drops the leading comma and wraps the list, so ",A,B" becomes "(A,B)".
            sField = "(" & sField.Substring(1) & ")"
            ' Replaces _NO_ with the duplicate count and _FIELD_ with the bracketed list, then
            ' shows the message with the configured style and title. The method leaves without
            ' saving.
            MsgBox(SMsg.sMSGTEXT.Replace("_NO_", iOverLapCount.ToString).Replace("_FIELD_", sField), SMsg.sMSGSTYLE, SMsg.sMSGTITLE)
            Exit Sub
        Else
            '編集の時入力ﾁｪｯｸ
            If CTBDataNo.Text = "0" Then
                '追加の時
                bAddMode = True
                ' Add mode asks for confirmation with the AddNew message, and edit mode with
                ' EditUpdate. Answering No leaves before anything is written.
                If vbNo = PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, _
                                       "DspMessage", _
                                       Me.Name, _
                                       "Function" & PF_XMLSTRING_INDEX("SearchStandard"), _
                                       "Item" & PF_XMLSTRING_INDEX("Save"), _
                                       "MsgBox" & PF_XMLSTRING_INDEX("AddNew"), _
                                       Nothing, Nothing, Nothing, Nothing, Nothing, Nothing) Then Exit Sub
            Else
                '更新の時

                If vbNo = PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, _
                                       "DspMessage", _
                                       Me.Name, _
                                       "Function" & PF_XMLSTRING_INDEX("SearchStandard"), _
                                       "Item" & PF_XMLSTRING_INDEX("Save"), _
                                       "MsgBox" & PF_XMLSTRING_INDEX("EditUpdate"), _
                                       Nothing, Nothing, Nothing, Nothing, Nothing, Nothing) Then Exit Sub
            End If
        End If

        ' Only the local reference is dropped. Later steps reach the same control again through
        ' Me.Controls as a CS_MaxByteTextBox.
        CTBDataNo = Nothing

        '編集中なら計算入力する

        PF_FORM_CALCUl(Me, -1, True, Nothing)

        '現在行にデータがなかったら追加
        If PD_SYORI.sCurrentRow = -1 Then
            ' The work row is synced a second time, after PF_FORM_CALCUl has run, so values it
            ' produced are in the work row when the SQL is built from it.
            SDataTableAdd(False)
        Else
            '現在行にデータがあったら更新
            SDataTableUpdate(False)
        End If
        ' The lines grid of a custom layout writes its lines table back before the lines are read
        ' below, as the print menu does.
        If Controls.IndexOfKey(CN_CARDGRID) <> -1 Then SCardGridUpdate()


        ' Connection state carries over from other methods, so the data connection is opened only
        ' if it is closed. It is left open afterwards.
        strItemName = Nothing
        If PD_connection_DATA.State = ConnectionState.Closed Then PD_connection_DATA.Open()

        ' The column and value lists start empty because each entry is appended with a leading ",
        ' ", and Substring(1) later strips the first comma.
        strInsertColumns = "" : strInsertValue = ""
        ' iRCount fixes the work-row index used for every read of PD_DATATABLE_WORK from here on.
        iLCount = 0 : iRCount = PD_SYORI.sCurrentRow
        PD_SQLWORK = ""

        ' Everything in this block reads the current row of the work table. Update or insert
        ' DMData first, then fold the row into the DigitData high-water row.
        With PD_DATATABLE_WORK
            If bAddMode = False Then
                '新規モード以外の時処理
                iDataNo = CInt(CType(Me.Controls("textD_No"), CS_MaxByteTextBox).Text)
                ' Builds one "Update DMData Set col = value, ..." statement from every work column
                ' except the skipped ones. The grid row at sGridRow, when one is set, is kept in
                ' step value by value.
                Try

                    IEnd_i = .Columns.Count - 1
                    For I = 0 To IEnd_i
                        strItemName = .Columns(I).ColumnName
                        Select Case strItemName
                            ' These columns are never written by the update.
                            Case "AutoNo", "W_No", "Print_Date"
                                Continue For
                            ' These columns are also left out of the update, though the insert
                            ' path below does write them.
                            Case "PrintNo", "KuwakeNo", "KuwakeKubun", "YamatoCode", "Kugiri"
                                Continue For
                        End Select

                        '項目名作成
                        PD_SQLWORK = PD_SQLWORK & ", " & strItemName & " = "
                        ' DBNull and empty strings both give "" from ToString. Boolean columns
                        ' become False and all other types become SQL null, and the grid cell gets
                        ' the same value.
                        If "" = .Rows(iRCount).Item(I).ToString Then
                            Select Case .Columns(I).DataType.Name
                                Case "Boolean"
                                    PD_SQLWORK = PD_SQLWORK & "False"
                                    If -1 < PD_SYORI.sGridRow Then
                                        PD_DATATABLE_DATA.Rows(PD_SYORI.sGridRow).Item(.Columns(I).ColumnName) = False
                                    End If

                                Case Else
                                    PD_SQLWORK = PD_SQLWORK & "null"
                                    If -1 < PD_SYORI.sGridRow Then
                                        PD_DATATABLE_DATA.Rows(PD_SYORI.sGridRow).Item(.Columns(I).ColumnName) = DBNull.Value
                                    End If
                            End Select

                        Else

                            Select Case .Columns(I).DataType.Name
                                Case "String"
                                    ' Single quotes are doubled for the SQL literal, so it's is
                                    ' sent as 'it''s'.
                                    PD_SQLWORK = PD_SQLWORK & "'" & .Rows(iRCount).Item(I).ToString.Replace("'", "''") & "'"
                                Case "DateTime", "Date"
                                    ' Dates are enclosed in # as Jet/Access literals. The text
                                    ' comes from the value's ToString, so it follows the current
                                    ' culture's date format.
                                    PD_SQLWORK = PD_SQLWORK & "#" & .Rows(iRCount).Item(I).ToString & "#"
                                Case Else
                                    ' Numbers and all other types are written as their ToString
                                    ' text with no quoting.
                                    PD_SQLWORK = PD_SQLWORK & .Rows(iRCount).Item(I).ToString
                            End Select

                            If -1 < PD_SYORI.sGridRow Then
                                ' The grid row keeps the typed value, not its SQL text.
                                PD_DATATABLE_DATA.Rows(PD_SYORI.sGridRow).Item(.Columns(I).ColumnName) = .Rows(iRCount).Item(I)
                            End If
                        End If
                    Next
                    ' Substring(1) removes the first comma of ", A = 1, B = 'x'". The row is
                    ' matched only by D_No.
                    PD_command_DATA.CommandText = "Update DMData Set " & PD_SQLWORK.Substring(1) & " Where D_No = " & iDataNo.ToString

                    PD_command_DATA.ExecuteNonQuery()

                Catch ex As Exception
                    ' Err.Description carries the message of the caught exception. Leaving here
                    ' skips the DigitData, lines, completion message and status reset.
                    MsgBox("更新エラー" & Err.Description)
                    Exit Sub
                End Try
            Else
                '新規保存の時処理
                Try

                    '  新規モードの時
                    PD_command_DATA.CommandText = "Select DataNo_Count From SSSetting"
                    ' The next record number comes from the DataNo_Count counter in SSSetting.
                    iDataNo = CInt(PD_command_DATA.ExecuteScalar)
                    ' Checks whether that number is already taken in DMData.
                    PD_command_DATA.CommandText = "Select Count(AutoNo) As Ct From DMData Where D_No = " & iDataNo.ToString
                    '  既存クリックの時
                    If CInt(PD_command_DATA.ExecuteScalar) > 0 Then
                        ' When the number is taken, the new number is one past the current
                        ' maximum. With the counter at 15, 15 in use and Max(D_No) of 20, iDataNo
                        ' becomes 21.
                        PD_command_DATA.CommandText = "Select Max(D_No) as Ct From DMData"
                        iDataNo = CInt(PD_command_DATA.ExecuteScalar) + 1
                    End If
                    '  作成したデータﾅﾝﾊﾞｰの反映処理
                    CType(Me.Controls("textD_No"), CS_MaxByteTextBox).Text = iDataNo.ToString
                    ' The chosen number is written into the work row so that the insert, the
                    ' DigitData pass and the line copies all use it.
                    PD_DATATABLE_WORK.Rows(iRCount).Item("D_No") = iDataNo
                    '  データナンバー更新
                    PD_command_DATA.CommandText = "Update SSSetting Set dataNo_Count = " & (iDataNo + 1).ToString
                    PD_command_DATA.ExecuteNonQuery()
                    '  SSSetting　の再取得
                    PD_DATATABLE_SYSTEM.Rows(0)("DATANO_COUNT") = (iDataNo + 1).ToString

                    ' Builds parallel column and value lists for the insert, in the same order.
                    IEnd_i = .Columns.Count - 1
                    For I = 0 To IEnd_i
                        strItemName = .Columns(I).ColumnName
                        Select Case strItemName
                            ' These three columns are never inserted.
                            Case "AutoNo", "W_No", "Print_Date"
                                Continue For
                        End Select

                        ' Empty or null values are left out of the column list, so the database
                        ' fills those columns itself.
                        If "" = .Rows(iRCount).Item(I).ToString Then Continue For

                        '項目名作成
                        strInsertColumns = strInsertColumns & ", " & strItemName

                        '項目値作成
                        Select Case .Columns(I).DataType.Name
                            Case "String"
                                ' Same quoting as the update path: quotes are doubled, dates use
                                ' #, and other types are written as plain text.
                                strInsertValue = strInsertValue & ", '" & .Rows(iRCount).Item(I).ToString.Replace("'", "''") & "'"
                            Case "DateTime", "Date"
                                strInsertValue = strInsertValue & ", #" & .Rows(iRCount).Item(I).ToString & "#"
                            Case Else
                                strInsertValue = strInsertValue & ", " & .Rows(iRCount).Item(I).ToString
                        End Select
                    Next
                    ' Both lists drop their first comma. The statement fails if every column was
                    ' skipped or empty, and that lands in the Catch.
                    PD_command_DATA.CommandText = "Insert Into  DMData (" & strInsertColumns.Substring(1) & ")" & _
                                        " Values(" & strInsertValue.Substring(1) & ")"
                    PD_command_DATA.ExecuteNonQuery()
                Catch ex As Exception
                    ' The add failed after the counter may already have been advanced.
                    MsgBox("追加エラー" & Err.Description)
                    ' Resetting the box to "0" makes the next save try an add again.
                    CType(Me.Controls("textD_No"), CS_MaxByteTextBox).Text = "0"
                    Exit Sub
                End Try
            End If
            ' DigitData holds one row of running extremes across all saved records. If the table
            ' is missing, it is created from DMData's column layout.
            If PF_TABLEEXISTS("DigitData", 0, Nothing, True) = False Then
                ' SELECT INTO creates DigitData with DMData's columns, copying only DMData rows
                ' whose AutoNo is null.
                PD_command_DATA.CommandText = "Select * Into DigitData From DMData Where AutoNo Is Null"
                PD_command_DATA.ExecuteNonQuery()
                ' Seeds the row that the comparisons below update, with D_No starting at 1.
                PD_command_DATA.CommandText = "insert Into DigitData ( D_No ) values ( 1 ) "
                PD_command_DATA.ExecuteNonQuery()
            Else
                ' An existing but empty DigitData gets the same seed row, so Rows(0) below is
                ' present.
                PD_command_DATA.CommandText = "Select count(*) As CountDIGITCHECK From DigitData"
                If CInt(PD_command_DATA.ExecuteScalar) = 0 Then
                    PD_command_DATA.CommandText = "insert Into DigitData ( D_No ) values ( 1 ) "
                    PD_command_DATA.ExecuteNonQuery()
                End If
            End If

            ' Loads DigitData through an adapter and command builder, so that edited cells can be
            ' written back with adapterd.Update.
            PD_SQLWORK = "Select * From DigitData"
            adapterd = New OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
            commandBuilderd = New OleDbCommandBuilder(adapterd)
            dataSetd = New DataTable
            adapterd.Fill(dataSetd)
            ' OverwriteChanges makes the generated UPDATE match on the key only, not on the
            ' original values. SetAllValues False limits the SET clause to the columns that
            ' changed.
            commandBuilderd.ConflictOption = ConflictOption.OverwriteChanges
            commandBuilderd.SetAllValues = False

            ' Compares each column of the work row with the first DigitData row and keeps the
            ' larger of the two.
            IEnd_ii = .Columns.Count - 1
            For II = 0 To IEnd_ii
                ' Null work values never change the running row.
                If .Rows(iRCount).Item(II) Is DBNull.Value Then Continue For

                strItemName = .Columns(II).ColumnName
                Select Case strItemName
                    ' These columns are excluded from tracking. The empty case falls through to
                    ' the next column.
                    Case "AutoNo", "W_No", "PrintNo", "KuwakeNo", _
                        "KuwakeKubun", "YamatoCode", "Kugiri"
                    Case "D_No"
                        ' D_No keeps the highest record number saved so far. Saving record 21 over
                        ' a stored 20 raises it to 21.
                        If CInt(dataSetd.Rows(0).Item(strItemName)) < CInt(.Rows(iRCount).Item(II)) Then
                            dataSetd.Rows(0).Item(strItemName) = .Rows(iRCount).Item(II)
                        End If
                        Continue For
                    Case Else
                        ' A null stored cell takes the first value it meets.
                        If (dataSetd.Rows(0).Item(strItemName) Is DBNull.Value) Then
                            dataSetd.Rows(0).Item(strItemName) = .Rows(iRCount).Item(II)
                            Continue For
                        End If

                        Select Case .Columns(II).DataType.Name
                            Case "String"
                                ' Strings keep whichever value has more bytes under P_SJis, not
                                ' more characters. The new side reads through
                                ' PD_SYORI.sCurrentRow, which iRCount was copied from.
                                If P_SJis.GetByteCount(dataSetd.Rows(0).Item(strItemName).ToString) < P_SJis.GetByteCount(.Rows(PD_SYORI.sCurrentRow).Item(II).ToString) Then
                                    dataSetd.Rows(0).Item(strItemName) = .Rows(iRCount).Item(II)
                                End If
                            Case "DateTime"
                                ' Dates keep the later one.
                                If CDate(dataSetd.Rows(0).Item(strItemName)) < CDate(.Rows(iRCount).Item(II)) Then
                                    dataSetd.Rows(0).Item(strItemName) = .Rows(iRCount).Item(II)
                                End If
                            ' Boolean values are never tracked.
                            Case "Boolean"
                            Case "Int32"
                                ' Conversion failures are ignored, and the stored value stays as
                                ' it was.
                                Try
                                    Dim itemp As Integer = dataSetd.Rows(0).Item(strItemName)
                                    If itemp < CInt(.Rows(iRCount).Item(II)) Then
                                        dataSetd.Rows(0).Item(strItemName) = .Rows(iRCount).Item(II)
                                    End If
                                Catch ex As Exception

                                End Try

                            ' In this pass only Double is compared among the remaining types.
                            ' Decimal and other types fall out of the Select unchanged.
                            Case "Double"
                                Try
                                    Dim dtemp As Double = dataSetd.Rows(0).Item(strItemName)
                                    If dtemp < CDbl(.Rows(iRCount).Item(II)) Then
                                        dataSetd.Rows(0).Item(strItemName) = .Rows(iRCount).Item(II)
                                    End If
                                Catch ex As Exception

                                End Try
                        End Select
                End Select

            Next
            dataSetd.Rows(0).EndEdit()
            ' Writes only the changed cells of the running row back to DigitData.
            adapterd.Update(dataSetd)

        End With


        ' Detail lines are handled only when sLinesCheck is set. DataL collects the lines copied
        ' in this save and feeds the DigitDataLines pass further down.
        If PD_SYSTEM_SETTING.sLinesCheck Then
            Dim DataL As New DataTable
            Dim iDataLRow As Integer = 0
            ' For the MS0401 return menu no lines are copied, but DigitDataLines is still created
            ' or seeded below.
            If "MS0401" = PD_SYORI.sMenuRet Then

            Else
                ' Edit mode merges the lines of the work record, found by W_No, into DMDataLines
                ' for this D_No.
                If bAddMode = False Then
                    With PD_DATATABLE_WORK

                        ' A work row without W_No copies no lines.
                        If Not .Rows(iRCount).Item("W_No").ToString = "" Then
                            iDataLRow = .Rows(iRCount).Item("W_No")
                            ' Lines are read from the work connection in L_No order.
                            PD_SQLWORK = "SELECT * FROM DWDataLines WHERE W_No = " & iDataLRow.ToString & " ORDER BY L_No"
                            Try

                                PD_adapter_WORK = New OleDbDataAdapter(PD_SQLWORK, PD_connection_WORK)
                                PD_adapter_WORK.Fill(DataL)
                            Catch ex As Exception
                                MsgBox("読込エラー" & Err.Description)
                                ' A read failure leaves after DMData and DigitData have already
                                ' been saved.
                                Exit Sub

                            End Try

                            If DataL.Rows.Count > 0 Then
                                ' {0} is a placeholder that String.Format fills with each line's
                                ' L_No, so one statement text serves every line.
                                PD_SQLWORK = "SELECT Count(*) as CNT FROM DMDataLines WHERE (D_No = " & iDataNo.ToString & ") and (L_No = {0})"
                                IEnd_i = DataL.Rows.Count - 1
                                IEnd_ii = DataL.Columns.Count - 1
                                For I = 0 To IEnd_i
                                    ' The lists are cleared per line because each line becomes its
                                    ' own statement.
                                    strInsertColumns = "" : strInsertValue = ""
                                    iLineNo = DataL.Rows(I).Item("L_No")
                                    PD_command_DATA.CommandText = String.Format(PD_SQLWORK, iLineNo.ToString)
                                    ' A count above zero means the line exists and is updated in
                                    ' place. Otherwise it is inserted.
                                    If CInt(PD_command_DATA.ExecuteScalar) > 0 Then
                                        '更新の時処理
                                        For II = 0 To IEnd_ii
                                            strItemName = DataL.Columns(II).ColumnName
                                            Select Case strItemName
                                                ' Key columns are used only in the WHERE clause and
                                                ' never in SET.
                                                Case "D_No", "W_No", "L_No", "AutoNo"
                                                    Continue For
                                            End Select

                                            '項目名作成
                                            If "" = DataL.Rows(I).Item(II).ToString Then
                                                ' Empty Boolean cells are set to false, and all
                                                ' other empty cells to null.
                                                Select Case DataL.Columns(II).DataType.Name
                                                    Case "Boolean"
                                                        strInsertValue = strInsertValue & ", " & strItemName & " = false"
                                                    Case Else
                                                        strInsertValue = strInsertValue & ", " & strItemName & " = null"
                                                End Select
                                            Else
                                                Select Case DataL.Columns(II).DataType.Name
                                                    Case "String"
                                                        strInsertValue = strInsertValue & ", " & strItemName & " = '" & DataL.Rows(I).Item(II).ToString.Replace("'", "''") & "'"
                                                    Case "DateTime", "Date"
                                                        strInsertValue = strInsertValue & ", " & strItemName & " = #" & DataL.Rows(I).Item(II).ToString & "#"
                                                    Case Else
                                                        strInsertValue = strInsertValue & ", " & strItemName & " = " & DataL.Rows(I).Item(II).ToString
                                                End Select
                                            End If
                                        Next
                                        ' The statement matches the line by both D_No and L_No.
                                        PD_command_DATA.CommandText = "update DMDataLines set " & strInsertValue.Substring(1) & " where (D_No = " & iDataNo.ToString & ") and (L_No = " & iLineNo.ToString & ")"
                                        PD_command_DATA.ExecuteNonQuery()
                                    Else
                                        '新規追加処理

                                        For II = 0 To IEnd_ii
                                            strItemName = DataL.Columns(II).ColumnName
                                            Select Case strItemName
                                                ' In the insert, W_No and AutoNo are left out. D_No
                                                ' and L_No come from iDataNo and iLineNo, not from
                                                ' the work row.
                                                Case "W_No", "AutoNo"
                                                Case "D_No"
                                                    strInsertColumns = strInsertColumns & ", " & strItemName
                                                    strInsertValue = strInsertValue & ", " & iDataNo.ToString
                                                Case "L_No"
                                                    strInsertColumns = strInsertColumns & ", " & strItemName
                                                    strInsertValue = strInsertValue & ", " & iLineNo.ToString
                                                Case Else
                                                    '項目名作成
                                                    If "" = DataL.Rows(I).Item(II).ToString Then
                                                        ' Empty values are inserted only for Boolean
                                                        ' columns, as false. Other empty columns are left
                                                        ' out.
                                                        If "Boolean" = DataL.Columns(II).DataType.Name Then
                                                            strInsertColumns = strInsertColumns & ", " & strItemName
                                                            strInsertValue = strInsertValue & ", false"
                                                        End If

                                                    Else
                                                        strInsertColumns = strInsertColumns & ", " & strItemName
                                                        Select Case DataL.Columns(II).DataType.Name
                                                            Case "String"
                                                                strInsertValue = strInsertValue & ", '" & DataL.Rows(I).Item(II).ToString.Replace("'", "''") & "'"
                                                            Case "DateTime", "Date"
                                                                strInsertValue = strInsertValue & ", #" & DataL.Rows(I).Item(II).ToString & "#"
                                                            Case Else
                                                                strInsertValue = strInsertValue & ", " & DataL.Rows(I).Item(II).ToString
                                                        End Select
                                                    End If
                                            End Select
                                        Next
                                        ' The column and value lists stay in step, and each drops
                                        ' its first comma.
                                        PD_command_DATA.CommandText = "insert into DMDataLines ( " & strInsertColumns.Substring(1) & " ) values ( " & strInsertValue.Substring(1) & " ) "
                                        PD_command_DATA.ExecuteNonQuery()
                                    End If
                                Next
                            End If
                        End If
                    End With
                Else
                    With PD_DATATABLE_WORK

                        ' A new record with no work lines gets sLinesCount blank lines numbered
                        ' from 1. With sLinesCount 5 that gives L_No 1 to 5, and DataL stays
                        ' empty.
                        If "" = .Rows(PD_SYORI.sCurrentRow).Item("W_No").ToString Then
                            PD_SQLWORK = "INSERT INTO DMDataLines ( D_No, L_No ) Values(" & iDataNo.ToString & ", {0} )"
                            For I = 1 To PD_SYSTEM_SETTING.sLinesCount
                                PD_command_DATA.CommandText = String.Format(PD_SQLWORK, I.ToString)
                                PD_command_DATA.ExecuteNonQuery()
                            Next
                        Else
                            ' A new record with a W_No copies every work line, including its L_No,
                            ' under the new D_No.
                            PD_SQLWORK = "SELECT * FROM DWDataLines WHERE W_No=" & _
                                        PD_DATATABLE_WORK.Rows(PD_SYORI.sCurrentRow).Item("W_No").ToString & _
                                        " ORDER BY L_No"

                            PD_adapter_WORK = New OleDbDataAdapter(PD_SQLWORK, PD_connection_WORK)
                            PD_adapter_WORK.Fill(DataL)

                            If DataL.Rows.Count > 0 Then

                                IEnd_i = DataL.Rows.Count - 1
                                IEnd_ii = DataL.Columns.Count - 1
                                For I = 0 To IEnd_i
                                    strInsertColumns = "" : strInsertValue = ""
                                    For II = 0 To IEnd_ii
                                        strItemName = DataL.Columns(II).ColumnName
                                        Select Case strItemName
                                            ' AutoNo and W_No are never inserted, and D_No is
                                            ' replaced by the new record number.
                                            Case "AutoNo", "W_No"
                                            Case "D_No"
                                                strInsertColumns = strInsertColumns & ", " & strItemName
                                                strInsertValue = strInsertValue & ", " & iDataNo.ToString
                                            Case Else
                                                ' Same rule as the edit-mode insert: empty Boolean
                                                ' columns become False, and other empty columns are
                                                ' left out.
                                                If "" = DataL.Rows(I).Item(II).ToString Then
                                                    If "Boolean" = DataL.Columns(II).DataType.Name Then
                                                        strInsertColumns = strInsertColumns & ", " & strItemName
                                                        strInsertValue = strInsertValue & ", False"
                                                    End If
                                                Else
                                                    strInsertColumns = strInsertColumns & ", " & strItemName
                                                    Select Case DataL.Columns(II).DataType.Name
                                                        Case "String"
                                                            strInsertValue = strInsertValue & ", '" & DataL.Rows(I).Item(II).ToString.Replace("'", "''") & "'"
                                                        Case "DateTime", "Date"
                                                            strInsertValue = strInsertValue & ", #" & DataL.Rows(I).Item(II).ToString & "#"
                                                        Case Else
                                                            strInsertValue = strInsertValue & ", " & DataL.Rows(I).Item(II).ToString
                                                    End Select
                                                End If
                                        End Select
                                    Next
                                    PD_command_DATA.CommandText = "INSERT INTO DMDataLines ( " & strInsertColumns.Substring(1) & " ) Values( " & strInsertValue.Substring(1) & " ) "
                                    PD_command_DATA.ExecuteNonQuery()
                                Next
                            End If
                        End If
                    End With

                End If
            End If

            ' Creates DigitDataLines from DMDataLines' columns when it is missing, and seeds a (1,
            ' 1) row when it is empty, so that Rows(0) exists below.
            If PF_TABLEEXISTS("DigitDataLines", 0, Nothing, True) = False Then
                PD_command_DATA.CommandText = "Select * Into DigitDataLines From DMDataLines Where AutoNo Is Null"
                PD_command_DATA.ExecuteNonQuery()
                PD_command_DATA.CommandText = "insert into DigitDataLines ( D_No, L_No ) values ( 1, 1 ) "
                PD_command_DATA.ExecuteNonQuery()
            Else
                PD_command_DATA.CommandText = "Select count(*) As CountDIGITCHECKLINES From DigitDataLines"
                If CInt(PD_command_DATA.ExecuteScalar) = 0 Then
                    PD_command_DATA.CommandText = "insert into DigitDataLines ( D_No, L_No ) values ( 1, 1 ) "
                    PD_command_DATA.ExecuteNonQuery()
                End If
            End If

            If Not (DataL Is Nothing) Then
                ' The running row is updated only when lines were read into DataL. The blank-line
                ' path leaves it unchanged.
                If DataL.Rows.Count > 0 Then
                    ' Same adapter setup as for DigitData: key-only matching, and only changed
                    ' columns are written.
                    PD_SQLWORK = "Select * From DigitDataLines"
                    adapterd = New OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
                    commandBuilderd = New OleDbCommandBuilder(adapterd)
                    dataSetd = New DataTable
                    adapterd.Fill(dataSetd)
                    commandBuilderd.ConflictOption = ConflictOption.OverwriteChanges
                    commandBuilderd.SetAllValues = False
                    With DataL
                        IEnd_i = .Rows.Count - 1
                        IEnd_ii = .Columns.Count - 1
                        ' Every copied line is folded into the single running row in turn, so each
                        ' column ends at its maximum over all the lines.
                        For I = 0 To IEnd_i
                            For II = 0 To IEnd_ii
                                If .Rows(I).Item(II) Is DBNull.Value Then Continue For
                                strItemName = .Columns(II).ColumnName
                                Select Case strItemName
                                    ' These columns are never tracked. L_No is excluded even
                                    ' though it is a number.
                                    Case "AutoNo", "W_No", "L_No"
                                    Case "D_No"
                                        ' D_No keeps the highest record number seen among the
                                        ' lines.
                                        If CInt(dataSetd.Rows(0).Item(strItemName)) < CInt(.Rows(I).Item(II)) Then
                                            dataSetd.Rows(0).Item(strItemName) = .Rows(I).Item(II)
                                        End If
                                        Continue For
                                    Case Else
                                        If (dataSetd.Rows(0).Item(strItemName) Is DBNull.Value) Then
                                            dataSetd.Rows(0).Item(strItemName) = .Rows(I).Item(II)
                                            Continue For
                                        End If

                                        Select Case .Columns(II).DataType.Name
                                            Case "String"
                                                ' Strings keep the value with the greater byte count
                                                ' under P_SJis.
                                                If P_SJis.GetByteCount(dataSetd.Rows(0).Item(strItemName).ToString) < P_SJis.GetByteCount(.Rows(I).Item(II).ToString) Then
                                                    dataSetd.Rows(0).Item(strItemName) = .Rows(I).Item(II)
                                                End If
                                            ' Unlike the DigitData pass, this one compares columns
                                            ' typed Date as well as DateTime.
                                            Case "DateTime", "Date"
                                                If CDate(dataSetd.Rows(0).Item(strItemName)) < CDate(.Rows(I).Item(II)) Then
                                                    dataSetd.Rows(0).Item(strItemName) = .Rows(I).Item(II)
                                                End If
                                            Case "Boolean"
                                            Case "Int32"
                                                Try
                                                    Dim itemp As Integer = dataSetd.Rows(0).Item(strItemName)
                                                    If itemp < CInt(.Rows(I).Item(II)) Then
                                                        dataSetd.Rows(0).Item(strItemName) = .Rows(I).Item(II)
                                                    End If
                                                Catch ex As Exception

                                                End Try
                                            ' Every remaining type is compared as Double. A value
                                            ' that cannot convert is skipped through the empty
                                            ' Catch.
                                            Case Else
                                                Try
                                                    Dim dtemp As Double = dataSetd.Rows(0).Item(strItemName)
                                                    If dtemp < CDbl(.Rows(I).Item(II)) Then
                                                        dataSetd.Rows(0).Item(strItemName) = .Rows(I).Item(II)
                                                    End If
                                                Catch ex As Exception

                                                End Try
                                        End Select
                                End Select
                            Next
                        Next
                        dataSetd.Rows(0).EndEdit()
                        ' Writes the changed cells of the running line row back to DigitDataLines.
                        adapterd.Update(dataSetd)
                    End With
                End If
            End If
        End If

        ' A completion message appears only when sSaveComplet is set: EditEnd after an update,
        ' AddEnd after an insert.
        If bAddMode = False Then
            If PD_SYSTEM_SETTING.sSaveComplet Then _
                PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, _
                             "DspMessage", _
                             Me.Name, _
                             "Function" & PF_XMLSTRING_INDEX("SearchStandard"), _
                             "Item" & PF_XMLSTRING_INDEX("Save"), _
                             "MsgBox" & PF_XMLSTRING_INDEX("EditEnd"), _
                             Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
        Else
            If PD_SYSTEM_SETTING.sSaveComplet Then _
                PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, _
                             "DspMessage", _
                             Me.Name, _
                             "Function" & PF_XMLSTRING_INDEX("SearchStandard"), _
                             "Item" & PF_XMLSTRING_INDEX("Save"), _
                             "MsgBox" & PF_XMLSTRING_INDEX("AddEnd"), _
                             Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
        End If


        ' Runs only when every step completed, because each early Exit Sub above bypasses it.
        PS_SETSTATUS(0, Nothing)
        ' The form's background returns to the standard control colour after a completed save.
        Me.BackColor = System.Drawing.SystemColors.Control


    End Sub

End Class
