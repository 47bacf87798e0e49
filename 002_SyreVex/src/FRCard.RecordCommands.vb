' FRCard carries out the card form's record commands: it routes a command name to its handler and
' refreshes the menu strip, closes the card after clearing work data, shows one record in the
' card's controls, pages between records, and adds blank or copied records. The handlers share
' state through PD_SYORI: sMenuRet holds the mode code, sGridRow the data-table row and
' sCurrentRow the work-table row shown. PD_DATATABLE_DATA holds the listed rows and
' PD_DATATABLE_WORK holds the editable rows. SRecodeDsp is the one place that fills the controls
' from a work row. Paging, adding and copying first set the row indexes and then call it.
Partial Friend Class FRCard
    Inherits System.Windows.Forms.Form

    '2009/06/22 stringをString型に変更
    Private Sub SFunctionRet(Optional ByVal strRetSyori As String = Nothing)
        ' Applies any pending IME mode once to the focused TextBox or ComboBox, then resets
        ' SImeMode to NoControl so later calls leave the IME alone; with any other control focused
        ' the mode stays pending.
        Try
            'ImeModeが設定されている時
            If Windows.Forms.ImeMode.NoControl <> SImeMode Then

                If TypeOf Me.ActiveControl Is TextBox Then
                    '現在のコントロールが、TextBoxならば

                    With CType(Me.ActiveControl, TextBox)

                        .ImeMode = SImeMode 'ImeModeを設定

                        SImeMode = Windows.Forms.ImeMode.NoControl        'Modeの解除

                    End With
                ElseIf TypeOf Me.ActiveControl Is ComboBox Then
                    '現在のコントロールが、ComboBoxならば

                    With CType(Me.ActiveControl, ComboBox)
                        .ImeMode = SImeMode 'ImeModeを設定

                        SImeMode = Windows.Forms.ImeMode.NoControl        'Modeの解除

                    End With
                End If
            End If

            ' Commands ending in Exit Sub leave the menu strip as it is. AddNew, Save, MasterSave,
            ' PageUp, PageDown, CopyAddNew, PrintCopy, SaveAddNew, SaveReserve, HistorySearch,
            ' HistorySave, FormChange and DataLinkage fall through to the menu rebuild below. So
            ' does any unmatched name, including the default Nothing.
            Select Case strRetSyori
                Case "AddNew"
                    Call SRetAddNew()               '###MSG(
                Case "Reserve"
                    Call SRetReserve()
                    Exit Sub
                Case "PrintMenu"

                    ' After the print menu, mode MS0101 runs a search and any other mode runs a
                    ' selection, but only when SRetPrintMenu returns True.
                    If SRetPrintMenu() = True Then

                        Select Case PD_SYORI.sMenuRet

                            Case "MS0101"

                                Call SRetSearch()           '###MSG(

                            Case Else
                                Call SRetSelect()           '###MSG(

                        End Select

                    End If
                    Exit Sub
                Case "Grid"
                    Call SRetGrid()
                    Exit Sub
                Case "Select"
                    Call SRetSelect()               '###MSG(
                    Exit Sub
                Case "Save", "MasterSave"
                    Call SRetSave()                 '###MSG(
                Case "Lines"
                    Call SRetLines()                '###MSG(
                    Exit Sub
                Case "Search"
                    Call SRetSearch()
                    Exit Sub
                Case "Close"
                    Call SRetClose()
                    Exit Sub
                Case "PageUp"
                    Call SRetRecodeMove(False)      '###MSG(
                Case "PageDown"
                    Call SRetRecodeMove(True)       '###MSG(
                Case "CopyAddNew"
                    Call SRetCopyAddNew()
                Case "PrintCopy"
                    Call SRetPrintCopy()
                Case "SaveAddNew"
                    Call SRetSaveAddNew()
                Case "SaveReserve"                  '###MSG(2009/01/20)###
                    Call SRetSaveRESERVE()          '###MSG(2009/01/20)###
                Case "HistorySearch"
                    Call SRetHistoryCearch()
                Case "HistorySave"
                    Call SRetHistorySave()
                Case "FormChange"
                    Call SRetFormChange()
                Case "DataLinkage"
                    Call SRetDataLinkage()
                Case "Other"
                    Exit Sub
            End Select

            ' The menu strip set is chosen from the mode code as it stands after the command ran.
            ' A code other than the four listed leaves the strip unchanged.
            Select Case PD_SYORI.sMenuRet

                Case "MS0101"

                    Call SGetMenuStrip("SearchStandard")

                Case "MS0201"

                    Call SGetMenuStrip("Select")

                Case "MS0401"

                    Call SGetMenuStrip("Master")

                Case "MS0301"

                    Call SGetMenuStrip("History")

            End Select

        Catch ex As Exception

            ' An exception from the IME step, the command or the menu rebuild is reported with its
            ' description and not rethrown.
            MsgBox(Err.Description)

        End Try
    End Sub
    ''' <summary>
    ''' In mode MS0101 this first removes the search work data. In MS0201 it saves section data, and
    ''' the user may cancel there. Every path that reaches the end resets the mode to MM0101, then
    ''' closes and disposes the form.
    ''' </summary>
    Private Sub SRetClose()
        Select Case PD_SYORI.sMenuRet

            Case "MS0101"

                ' Releases the in-memory search results and empties DWData, plus DWDataLines when
                ' PF_TABLEEXISTS reports it. Any error here is swallowed, so the close still goes
                ' ahead.
                Try

                    If PD_DATATABLE_DATA IsNot Nothing Then
                        PD_DATATABLE_DATA.Clear()
                        PD_DATATABLE_DATA.Dispose()
                        PD_DATATABLE_DATA = Nothing
                    End If

                    If PD_adapter_WORK IsNot Nothing Then
                        ' The adapter is disposed, but the variable keeps its reference.
                        PD_adapter_WORK.Dispose()
                    End If

                    Call PF_EXECUTENONQUERY("Delete From DWData", 1, False)

                    If PF_TABLEEXISTS("DWDataLines", 1, Nothing, False) = True Then

                        Call PF_EXECUTENONQUERY("Delete From DWDataLines", 1, False)
                    End If

                Catch ex As Exception

                End Try

                ' The work connection is opened here if needed and closed below, whether or not
                ' the DRData check succeeds.
                If PD_connection_WORK.State = ConnectionState.Closed Then PD_connection_WORK.Open()

                Try

                    PD_command_WORK.CommandText = "Select Count(AutoNo) As 件数 From DRData"
                    ' Rows left in DRData trigger the confirmation read from the message XML. Only
                    ' Yes deletes them, and DRDataLines is also cleared when lines are enabled.
                    ' No, or an error, keeps the data and the close continues.
                    If 0 < DirectCast(PD_command_WORK.ExecuteScalar, Integer) Then

                        If MsgBoxResult.Yes = PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function" & PF_XMLSTRING_INDEX("SearchStandard"), "Item" & PF_XMLSTRING_INDEX("Close"), "MsgBox" & PF_XMLSTRING_INDEX("Reserve"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing) Then

                            PD_command_WORK.CommandText = "Delete * From DRData"
                            PD_command_WORK.ExecuteNonQuery()

                            If PD_SYSTEM_SETTING.sLinesCheck Then

                                PD_command_WORK.CommandText = "Delete * From DRDataLines"
                                PD_command_WORK.ExecuteNonQuery()
                            End If
                        End If
                    End If

                Catch ex As Exception

                End Try

                If PD_connection_WORK.State = ConnectionState.Open Then

                    PD_connection_WORK.Close()
                End If
            Case "MS0201"

                Call PS_SECTIONDATASAVE()
                ' No to 「作業中のデータがあります。閉じますか？」 keeps the menu code: the card stays open, as the
                ' selection's own F12 does.
                If PD_SYORI.sMenuRet <> "MM0101" Then Exit Sub

        End Select

        ' SBolMove is set and the mode reset to MM0101 before Close runs.
        SBolMove = True

        PD_SYORI.sMenuRet = "MM0101"

        Me.Close()
        Me.Dispose()

    End Sub

    ''' <summary>
    ''' When bNew is True, intRow is a work-table index. Otherwise it is a row of PD_DATATABLE_DATA,
    ''' mapped to the work row with the same W_No in mode MS0301 or the same D_No in other modes. If
    ''' no work row matches, one is created from a data row.
    ''' </summary>
    Private Sub SRecodeDsp(ByVal intRow As Integer, Optional ByVal bNew As Boolean = False)
        Dim sField As String
        Dim cControl As Control

        Dim iDATANO As Integer = -1
        Dim iWORKNO As Integer = -1

        ' SBolMove stays True while the controls are refilled and is set back to False at the end.
        SBolMove = True

        If bNew = True Then
            iWORKNO = intRow
        Else


            If PD_SYORI.sMenuRet = "MS0301" Then

                ' Linear search: the first work row whose W_No equals the data row's W_No wins. No
                ' match leaves iWORKNO at -1.
                iDATANO = DirectCast(PD_DATATABLE_DATA.Rows(intRow)("W_No"), Integer)

                IEnd_i = PD_DATATABLE_WORK.Rows.Count - 1

                For I = 0 To IEnd_i

                    If iDATANO = DirectCast(PD_DATATABLE_WORK.Rows(I)("W_No"), Integer) Then
                        iWORKNO = I
                        Exit For
                    End If
                Next
            Else

                ' With no data table, or an index past its last row, intRow is used directly as a
                ' work index. Example: a 3-row data table with intRow 5 shows work row 5.
                If PD_DATATABLE_DATA Is Nothing Then
                    iDATANO = 0
                    iWORKNO = intRow
                Else
                    If intRow > PD_DATATABLE_DATA.Rows.Count - 1 Then
                        iDATANO = 0
                        iWORKNO = intRow
                    Else
                        iDATANO = DirectCast(PD_DATATABLE_DATA.Rows(intRow)("D_No"), Integer)

                        IEnd_i = PD_DATATABLE_WORK.Rows.Count - 1

                        For I = 0 To IEnd_i

                            If iDATANO = DirectCast(PD_DATATABLE_WORK.Rows(I)("D_No"), Integer) Then
                                iWORKNO = I
                                Exit For
                            End If
                        Next
                    End If
                End If
            End If
        End If

        ' No matching work row: one is appended and every data column except AutoNo is copied into
        ' it. The source row is PD_SYORI.sGridRow, not intRow, and each column name must also
        ' exist in the work table. Modes MS0101 and MS0201 then apply PS_DATADEFAULT to the new
        ' row.
        If iWORKNO = -1 Then

            PD_DATATABLE_WORK.Rows.Add()

            iWORKNO = PD_DATATABLE_WORK.Rows.Count - 1

            With PD_DATATABLE_DATA

                IEnd_i = .Columns.Count - 1

                For I = 0 To IEnd_i
                    If "AutoNo" <> .Columns(I).ColumnName Then

                        PD_DATATABLE_WORK.Rows(iWORKNO)(.Columns(I).ColumnName) = .Rows(PD_SYORI.sGridRow)(I)

                    End If
                Next
            End With

            Select Case PD_SYORI.sMenuRet

                Case "MS0101", "MS0201"
                    Call PS_DATADEFAULT(PD_DATATABLE_WORK.Rows(iWORKNO), Nothing)

            End Select
        End If

        ' Each control's Tag keys into PD_CARD_CONTROL to get its data number, which names the
        ' work column. 0 is D_No, 501 is W_No, and any other number becomes F plus three digits: 7
        ' gives F007, 123 gives F123.
        For Each cControl In Me.Controls

            If TypeOf cControl Is CS_MaxByteTextBox Then

                With CType(cControl, CS_MaxByteTextBox)

                    ' Comparing a string with Nothing is True for an empty string, so text boxes
                    ' with an empty name are skipped.
                    If Nothing = .Name.ToString Then
                        Continue For
                    End If

                    iDATANO = PD_CARD_CONTROL(.Tag).sDATANO

                    Select Case iDATANO
                        Case 0
                            sField = "D_No"

                            '2009/02/14 文字チェックdefault設定(start)
                        Case 501
                            sField = "W_No"
                            '2009/02/14 文字チェックdefault設定(end)

                        Case Else

                            sField = "F" + iDATANO.ToString("000")
                    End Select


                    ' PadRight(5) lets names shorter than five characters be tested without
                    ' Substring failing. Names starting with "check" show a tick when the field's
                    ' text is "True" and are blank otherwise.
                    If "check" = .Name.PadRight(5).Substring(0, 5) Then
                        If PD_DATATABLE_WORK.Rows(iWORKNO)(sField).ToString = "True" Then
                            .Text = "✔"
                        Else
                            .Text = ""
                        End If
                    Else
                        ' W_No is shown only when PF_DATATABLE_FIELDCHECK confirms the column in
                        ' the work table, and it is never formatted.
                        If 501 = iDATANO Then
                            'WORK TABLE にフィールドが存在する

                            If PF_DATATABLE_FIELDCHECK(sField, PD_DATATABLE_WORK) = True Then

                                .Text = PD_DATATABLE_WORK.Rows(iWORKNO)(sField).ToString

                            End If
                        Else

                            ' An empty Format shows the raw text; otherwise DataType picks the
                            ' formatter. A format error is shown in a message box and leaves that
                            ' control's text unassigned.
                            If "" = .Format Then
                                .Text = PD_DATATABLE_WORK.Rows(iWORKNO)(sField).ToString
                            Else

                                Try

                                    Select Case .DataType

                                        Case "数値"

                                            ' A value that does not parse as a number or a date
                                            ' leaves .Text unassigned. Numbers are converted with
                                            ' CDbl; DirectCast needs a date to be a boxed Date, any
                                            ' other type goes to the Catch.
                                            If IsNumeric(PD_DATATABLE_WORK.Rows(iWORKNO)(sField).ToString) Then

                                                .Text = CDbl(PD_DATATABLE_WORK.Rows(iWORKNO)(sField)).ToString(.Format)
                                            End If
                                        Case "日付", "日時"

                                            If IsDate(PD_DATATABLE_WORK.Rows(iWORKNO)(sField).ToString) Then

                                                .Text = DirectCast(PD_DATATABLE_WORK.Rows(iWORKNO)(sField), Date).ToString(.Format)
                                            End If

                                        Case Else

                                            ' For any other type, the value's string goes to VB
                                            ' Format with the control's format string.
                                            .Text = Format(PD_DATATABLE_WORK.Rows(iWORKNO)(sField).ToString, .Format)

                                    End Select

                                Catch ex As System.Exception

                                    MsgBox("データ表示FormatErr" + Err.Description)

                                End Try
                            End If
                        End If
                    End If
                End With

            ElseIf TypeOf cControl Is ComboBox Then

                With CType(cControl, ComboBox)

                    ' Combo boxes use the same column mapping and show the raw text with no
                    ' formatting.
                    iDATANO = PD_CARD_CONTROL(.Tag).sDATANO

                    Select Case iDATANO
                        Case 0
                            sField = "D_No"

                            '2009/02/14 文字チェックdefault設定(start)
                        Case 501
                            sField = "W_No"
                            '2009/02/14 文字チェックdefault設定(end)

                        Case Else

                            sField = "F" + iDATANO.ToString("000")
                    End Select

                    .Text = PD_DATATABLE_WORK.Rows(iWORKNO)(sField).ToString
                End With
            End If
        Next

        ' sCurrentRow records which work row is shown; paging and copying read it.
        PD_SYORI.sCurrentRow = iWORKNO
        ' The lines grid of a custom layout shows the lines of the shown record, loaded as at Load.
        If Controls.IndexOfKey(CN_CARDGRID) <> -1 Then
            SRetLinesDataup()
            CType(Controls(CN_CARDGRID), CS_DATAGRIDVIEW).DataSource = PD_DATATABLE_LINES
        End If

        ' A "0" in textD_No marks an unsaved record. The form then takes the NewData colour from
        ' the settings XML, and the status bar shows DATANO_COUNT from the first system row.
        ' Otherwise both go back to normal.
        If "0" = CType(Me.Controls("textD_No"), TextBox).Text Then

            Me.BackColor = System.Drawing.Color.FromArgb(CInt(PF_GETXMLSTRING(PD_SYSTEM_SETTING.sSettingXML, "System_Setting", "MenuColor", "NewData", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)))

            PS_SETSTATUS(0, "マスタ登録時のＤＡＮｏ: " & PD_DATATABLE_SYSTEM.Rows(0)("DATANO_COUNT").ToString)
        Else
            Me.BackColor = SystemColors.Control
            PS_SETSTATUS(0, "")
        End If

        SBolMove = False


    End Sub

    ''' <summary>
    ''' bolUpDown True moves to the next record and False to the previous one. With sGridRow
    ''' negative the card walks the work table through sCurrentRow; otherwise it walks the data
    ''' table through sGridRow.
    ''' </summary>
    Private Sub SRetRecodeMove(ByVal bolUpDown As Boolean)
        Dim iRow As Integer


        ' A value of -1 means no record is shown, so there is nothing to move from.
        If PD_SYORI.sCurrentRow = -1 Then
            Exit Sub
        End If


        'レコードをプラス、マイナスする場合テーブルの更新を行う

        Call SDataTableUpdate(False)

        ' SDataTableUpdate above has already stored the shown record's edits, so they are kept
        ' even when the move below is refused at the first or last row.
        iRow = PD_SYORI.sGridRow

        If bolUpDown = True Then
            ' Example: sGridRow -1, sCurrentRow 3 and five work rows give iRow 4. At sCurrentRow 4
            ' the test 5 < 5 fails and the PageDown message is shown instead.
            If 0 > iRow Then

                'Grid表示の最後か、確認
                If PD_SYORI.sCurrentRow + 1 < PD_DATATABLE_WORK.Rows.Count Then
                    iRow = PD_SYORI.sCurrentRow + 1
                    PD_SYORI.sCurrentRow = iRow
                Else
                    Call PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function" & PF_XMLSTRING_INDEX("SearchStandard"), "Item" & PF_XMLSTRING_INDEX("PageDown"), "MsgBox" & PF_XMLSTRING_INDEX("Nothing"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)

                    Exit Sub
                End If
            Else

                ' Grid paging stops at the data table's last row. The advanced sGridRow is passed
                ' on, so SRecodeDsp maps it to its work row by number.
                If PD_SYORI.sGridRow + 1 < PD_DATATABLE_DATA.Rows.Count Then
                    iRow = iRow + 1
                    PD_SYORI.sGridRow = iRow
                Else
                    Call PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function" & PF_XMLSTRING_INDEX("SearchStandard"), "Item" & PF_XMLSTRING_INDEX("PageDown"), "MsgBox" & PF_XMLSTRING_INDEX("Nothing"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)

                    Exit Sub
                End If

            End If
        Else

            ' Moving back stops at index 0 of whichever table is being walked and shows the PageUp
            ' message.
            If 0 > iRow Then
                '一行目表示か確認
                If PD_SYORI.sCurrentRow = 0 Then
                    Call PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function" & PF_XMLSTRING_INDEX("SearchStandard"), "Item" & PF_XMLSTRING_INDEX("PageUp"), "MsgBox" & PF_XMLSTRING_INDEX("Nothing"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)

                    Exit Sub
                Else
                    iRow = PD_SYORI.sCurrentRow - 1
                    PD_SYORI.sCurrentRow = iRow
                End If
            Else

                If PD_SYORI.sGridRow = 0 Then
                    Call PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function" & PF_XMLSTRING_INDEX("SearchStandard"), "Item" & PF_XMLSTRING_INDEX("PageUp"), "MsgBox" & PF_XMLSTRING_INDEX("Nothing"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)

                    Exit Sub
                Else
                    iRow = iRow - 1
                    PD_SYORI.sGridRow = iRow

                End If

            End If
        End If



        ' Passing sGridRow < 0 as bNew makes SRecodeDsp use iRow directly as a work index when no
        ' grid row applies.
        Call SRecodeDsp(iRow, PD_SYORI.sGridRow < 0)

    End Sub
    ''' <summary>
    ''' Appends a work row with D_No 0, which marks it unsaved, and fills its defaults. It then
    ''' shows the row by its index, with no lookup, and focuses textField1.
    ''' </summary>
    Private Sub SRetAddNew()
        '新規データ追加

        Dim iRow As DataRow

        iRow = PD_DATATABLE_WORK.NewRow
        iRow("D_No") = 0

        PD_DATATABLE_WORK.Rows.Add(iRow)

        PD_SYORI.sCurrentRow = PD_DATATABLE_WORK.Rows.Count - 1
        Call PS_DATADEFAULT(PD_DATATABLE_WORK.Rows(PD_SYORI.sCurrentRow), Nothing)
        Call SRecodeDsp(PD_SYORI.sCurrentRow, True)
        Me.BackColor = System.Drawing.Color.FromArgb(CInt(PF_GETXMLSTRING(PD_SYSTEM_SETTING.sSettingXML, "System_Setting", "MenuColor", "NewData", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)))
        PS_SETSTATUS(0, "マスタ登録時のＤＡＮｏ: " & PD_DATATABLE_SYSTEM.Rows(0)("DATANO_COUNT").ToString)

        Me.Controls("textField1").Focus()
    End Sub

    ''' <summary>
    ''' Duplicates the shown work row as a new unsaved record with a fresh work number, and copies
    ''' its lines when lines are enabled. This runs only in mode MS0101 with a record shown.
    ''' </summary>
    Private Sub SRetCopyAddNew()
        Dim objTABLWORK As DataTable
        Dim iWorkNo As Integer
        Dim iDataNo As Integer
        Dim iNewWorkNo As Integer

        If PD_SYORI.sMenuRet <> "MS0101" Then
            Exit Sub
        End If

        If PD_SYORI.sCurrentRow = -1 Then
            Exit Sub
        End If

        ' When both number boxes exist and both D_No and W_No are blank or 0, the command does
        ' nothing.
        If Me.Controls.ContainsKey("textW_No") = True Then

            If Me.Controls.ContainsKey("textD_No") = True Then

                If CType(Me.Controls("textD_No"), CS_MaxByteTextBox).Text = "0" OrElse CType(Me.Controls("textD_No"), CS_MaxByteTextBox).Text = "" Then

                    If CType(Me.Controls("textW_No"), CS_MaxByteTextBox).Text = "" Then
                        Exit Sub
                    End If

                    If CType(Me.Controls("textW_No"), CS_MaxByteTextBox).Text = "0" Then
                        Exit Sub
                    End If
                End If
            End If
        End If


        iWorkNo = 0
        iDataNo = 0


        Dim objRow As DataRow

        With PD_DATATABLE_WORK
            objRow = .Rows(PD_SYORI.sCurrentRow)
            ' The source numbers are read from a copy of the table taken before the import.
            ' DirectCast needs each value to be a boxed Integer, otherwise the Catch reports it. A
            ' blank value leaves the number at 0.
            objTABLWORK = .Copy
            Try
                If objTABLWORK.Rows(PD_SYORI.sCurrentRow)("D_No").ToString <> "" Then
                    iDataNo = DirectCast(objTABLWORK.Rows(PD_SYORI.sCurrentRow)("D_No"), Integer)
                End If

                If objTABLWORK.Rows(PD_SYORI.sCurrentRow)("W_No").ToString <> "" Then
                    iWorkNo = DirectCast(objTABLWORK.Rows(PD_SYORI.sCurrentRow)("W_No"), Integer)
                End If

                ' ImportRow appends a copy of the current row, which becomes the shown row with
                ' D_No reset to 0.
                .ImportRow(objRow)

                PD_SYORI.sCurrentRow = .Rows.Count - 1
                .Rows(PD_SYORI.sCurrentRow)("D_No") = 0
                If PD_connection_DATA.State = ConnectionState.Closed Then
                    PD_connection_DATA.Open()
                End If

                If PD_connection_WORK.State = ConnectionState.Closed Then
                    PD_connection_WORK.Open()
                End If


                ' The next work number is read from SSSetting and the counter is written back plus
                ' one; the value read goes to the new row. Example: WorkNo_Count 41 gives the row
                ' W_No 41 and stores 42.
                PD_command_DATA.CommandText = "Select WorkNo_Count From SSSetting"


                iNewWorkNo = DirectCast(PD_command_DATA.ExecuteScalar, Integer)

                PD_command_DATA.CommandText = "Update SSSetting Set WorkNo_Count = " & (iNewWorkNo + 1).ToString

                PD_command_DATA.ExecuteNonQuery()

                .Rows(PD_SYORI.sCurrentRow)("W_No") = iNewWorkNo

                If PD_SYSTEM_SETTING.sLinesCheck = True Then

                    ' In the template, {0} is an optional IN clause naming the target database,
                    ' {1} is the source lines table, and {2} and {3} are the key column and its
                    ' value. Copied lines keep L_No and the PD_MASKLIST_LINE columns, with D_No 0
                    ' and the new W_No.
                    PD_SQLWORK = "INSERT INTO DWDataLines (D_No,L_No,W_NO," & PD_MASKLIST_LINE & ") {0} SELECT 0 As D_No, L_No, " & iNewWorkNo.ToString & " AS W_NO, " & _
                        PD_MASKLIST_LINE & " FROM {1} WHERE {2} = {3}  Order By L_No"

                    ' With a work number, lines are copied within the work file from DWDataLines
                    ' by W_No. Otherwise, with a D_No, they come from DMDataLines by D_No through
                    ' the data connection, inserted into the _work.mdb file built from
                    ' sWorkFolder. With both numbers 0 no lines are copied.
                    If iWorkNo <> 0 Then

                        PD_command_WORK.CommandText = String.Format(PD_SQLWORK, "", "DWDataLines", "W_No", iWorkNo.ToString)

                        PD_command_WORK.ExecuteNonQuery()

                    ElseIf iDataNo <> 0 Then

                        PD_command_DATA.CommandText = String.Format(PD_SQLWORK, " In '" & PD_SYSTEM_SETTING.sWorkFolder & "_work.mdb' ", "DMDataLines", "D_No", iDataNo.ToString)

                        PD_command_DATA.ExecuteNonQuery()
                    End If
                End If

                If PD_connection_DATA.State = ConnectionState.Open Then
                    PD_connection_DATA.Close()
                End If

                If PD_connection_WORK.State = ConnectionState.Open Then
                    PD_connection_WORK.Close()
                End If

            Catch _Exception As Exception
                ' Errors are shown with the method name as title, and any row already imported
                ' stays in the work table.
                MsgBox(Err.Description, , "fRCord_SRetCopyAddNew")
            End Try
        End With

        ' The copy is shown by its index; textD_No is then forced to "0" and the new-record colour
        ' and status are applied.
        Call SRecodeDsp(PD_SYORI.sCurrentRow, True)

        CType(Me.Controls("textD_No"), TextBox).Text = "0"


        Me.BackColor = System.Drawing.Color.FromArgb(CInt(PF_GETXMLSTRING(PD_SYSTEM_SETTING.sSettingXML, "System_Setting", "MenuColor", "NewData", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)))
        PS_SETSTATUS(0, "マスタ登録時のＤＡＮｏ: " & PD_DATATABLE_SYSTEM.Rows(0)("DATANO_COUNT").ToString)

        Me.Controls("textField1").Focus()

    End Sub

End Class
