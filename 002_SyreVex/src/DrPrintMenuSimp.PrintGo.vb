' Runs the print request chosen on this menu form: it resolves the entered form number to a row of
' PD_DATATABLE_PRINTMENU, checks that required columns of the print data are filled, checks the
' configured printer and paper settings, and copies the text boxes and menu row into shared S_
' fields. These S_ fields are all set before S_FILEOUT or S_PREPARETION is called. After each
' print pass it stamps a print date and raises a print count, both in the in-memory tables and in
' DMData, then optionally writes history. If the menu row names a next form, the same loop repeats
' for it. The form closes only when the loop ends.
Imports System.Data.OleDb
Imports SyreVex.basXML

Partial Public Class DrPrintMenuSimp
    Inherits Form

    ''' <summary>
    ''' bFile sends the run to S_FILEOUT instead of the printer. When customSyori is not "Single",
    ''' bPro picks the rows checked for required fields: 0 checks the whole print table, 1 the rows
    ''' from S_IDXSTART to S_IDXEND, and 2 the rows listed in S_ARRYID. Each early Return leaves
    ''' this form open.
    ''' </summary>
    Private Sub S_RET_PRINTGO(Optional ByVal bFile As Boolean = False, Optional ByVal bPro As Byte = 0)
        ' Holds the message text, style and title read from the run message XML, for prompts whose
        ' placeholder is replaced before display.
        Dim objXML As New PD_XML_MSGBOX_TYPE
        ' Decides whether the Do loop runs again for the chained next form.
        Dim bNext As Boolean = False
        ' Printer name read from PPPrinter. It is set only when OutputPrinter is on and a matching
        ' row exists.
        Dim strOutput As String
        ' DriverData bytes from PPPrinter, handed to F_PROPETYSIZE for the paper check.
        Dim bInput() As Byte
        Dim strLayoutName As String
        Dim strUpdateName As String
        Dim FORM_NO As Integer

        '改ページキーチェック
        If Me.textFormNo.Text = "" Then
            ' An empty number box falls back to the FormNo of the first menu row. CShort needs the
            ' value to fit in 16 bits.
            FORM_NO = CShort(PD_DATATABLE_PRINTMENU.Rows(0).Item("FormNo"))
        Else
            ' Integer.Parse throws on text such as "A1", because nothing checks the box first.
            FORM_NO = Integer.Parse(Me.textFormNo.Text)
        End If
        ' Stays -1 unless a menu row matches, and -1 is tested below as "no such form".
        Dim intIndex As Integer = -1
        Dim DE_ROW As DataRow

        For lIdxRow As Integer = 0 To PD_DATATABLE_PRINTMENU.Rows.Count - 1
            ' In VB, comparing a string to Nothing with = is true for an empty string, so rows
            ' with a blank or null FormNo are skipped before CShort could fail on them.
            If Nothing = PD_DATATABLE_PRINTMENU.Rows(lIdxRow).Item("FormNo").ToString Then
                Continue For
            End If
            ' The first matching row wins, and any later duplicate FormNo is never reached.
            If FORM_NO = CShort(PD_DATATABLE_PRINTMENU.Rows(lIdxRow).Item("FormNo")) Then
                intIndex = lIdxRow
                Exit For
            End If
        Next

        If intIndex = -1 Then
            ' An unknown number shows the message and returns with the form still open, so the
            ' user can retype it.
            MsgBox("番号の指定が正しくありません")
            Return
        End If

        ' The value comes from the table, not the typed text, so typing "007" still gives 7.
        S_FORMNO = CShort(PD_DATATABLE_PRINTMENU.Rows(intIndex).Item("FormNo"))
        ' Paired with S_FORMNO to pick the PPPrinter row below.
        S_SETTINGNO = Me.comboPrinter.Text

        '必須入力チェック
        If PD_DATATABLE_PRINTMENU.Rows(intIndex).Item("Required") IsNot System.DBNull.Value Then
            ' Required holds column names joined by semicolons, for example "F003;F010".
            If "" <> PD_DATATABLE_PRINTMENU.Rows(intIndex).Item("Required").ToString Then
                Dim strColumn() As String
                Dim iColumn As Integer = -1
                Dim sFIELD As String

                strColumn = PD_DATATABLE_PRINTMENU(intIndex).Item("Required").ToString.Split(";")

                ' In "Single" mode only the current row S_SETINDEX is checked, and the first
                ' listed column that is blank there is reported.
                If "Single" = customSyori Then
                    ' ＦＲカード用に追加
                    For intIdxCol As Integer = 0 To strColumn.Length - 1
                        If Nothing = PD_DATATABLE_PRINT.Rows(S_SETINDEX).Item(strColumn(intIdxCol)).ToString() Then
                            iColumn = intIdxCol
                            Exit For
                        End If
                    Next intIdxCol
                    If -1 < iColumn Then
                        ' The column name after its first character is read as a 1-based row
                        ' number in PD_DATATABLE_MASKALL. For example "F012" gives 12, so row 11
                        ' is read, and its F_Name is the name shown to the user. Integer.Parse
                        ' needs digits after that first character.
                        sFIELD = PD_DATATABLE_MASKALL.Rows.Item(Integer.Parse(strColumn(iColumn).Substring(1)) - 1).Item("F_Name").ToString
                        ' Fetches the "Required" message, whose _FIELD_ placeholder is replaced by
                        ' the field name.
                        objXML = PF_GETXMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "MsgBox" & PF_XMLSTRING_INDEX("Required"))
                        ' Only a No answer stops the run; any other answer prints despite the
                        ' blank field.
                        If MsgBoxResult.No = MsgBox(objXML.sMSGTEXT.Replace("_FIELD_", sFIELD), objXML.sMSGSTYLE, objXML.sMSGTITLE) Then
                            Return
                        End If
                    End If
                Else
                    Select Case bPro
                        Case 0
                            ' If Select throws, for example on a name the filter cannot parse, the
                            ' scan ends with iColumn as found so far and the run goes on.
                            Try
                                For intIdxCol As Integer = 0 To strColumn.Length - 1
                                    ' The filter "F003 Is Null Or F003 = ''" counts rows whose
                                    ' column is null or empty. Any count above zero marks that
                                    ' column and ends the scan.
                                    If 0 <> PD_DATATABLE_PRINT.Select(strColumn(intIdxCol) & " Is Null Or " & strColumn(intIdxCol) & " = ''").Length Then
                                        iColumn = intIdxCol
                                        Exit For
                                    End If
                                Next intIdxCol
                            Catch ex As Exception
                            End Try

                        Case 1
                            Dim nIdxEnd As Integer = PD_DATATABLE_PRINT.Rows.Count - 1
                            ' Clamps the range to the table. With 10 rows and S_IDXEND of 25, the
                            ' scan stops at row 9.
                            If nIdxEnd > S_IDXEND Then nIdxEnd = S_IDXEND

                            For intIdxCol As Integer = 0 To strColumn.Length - 1
                                For nIdxRow As Integer = S_IDXSTART To nIdxEnd
                                    If Nothing = PD_DATATABLE_PRINT.Rows(nIdxRow).Item(strColumn(intIdxCol)).ToString() Then
                                        iColumn = intIdxCol
                                        ' Exit For leaves only the row loop, so later columns are
                                        ' still scanned. iColumn therefore ends at the last listed
                                        ' column that has a blank in the range, and case 2 works
                                        ' the same way.
                                        Exit For
                                    End If
                                Next nIdxRow
                            Next intIdxCol

                        Case 2
                            For intIdxCol As Integer = 0 To strColumn.Length - 1
                                For intIdxRow As Integer = 0 To S_ARRYID.Length - 1
                                    ' S_ARRYID holds row indexes into PD_DATATABLE_PRINT, not key
                                    ' values.
                                    If Nothing = PD_DATATABLE_PRINT.Rows(S_ARRYID(intIdxRow)).Item(strColumn(intIdxCol)).ToString() Then
                                        iColumn = intIdxCol
                                        Exit For
                                    End If
                                Next intIdxRow
                            Next intIdxCol

                    End Select
                    ' Same prompt as the "Single" path, naming the column picked by the bPro scan.
                    If -1 < iColumn Then
                        sFIELD = PD_DATATABLE_MASKALL.Rows.Item(Integer.Parse(strColumn(iColumn).Substring(1)) - 1).Item("F_Name").ToString
                        objXML = PF_GETXMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "MsgBox" & PF_XMLSTRING_INDEX("Required"))
                        If MsgBoxResult.No = MsgBox(objXML.sMSGTEXT.Replace("_FIELD_", sFIELD), objXML.sMSGSTYLE, objXML.sMSGTITLE) Then
                            Return
                        End If
                    End If
                End If
            End If
        End If

        ' DE_ROW keeps the first form's menu row. Chained passes read their settings through
        ' intIndex instead.
        DE_ROW = PD_DATATABLE_PRINTMENU.Rows(intIndex)

        ' The OutputPrinter value is used directly as a Boolean condition.
        If PD_DATATABLE_PRINTMENU.Rows(intIndex).Item("OutputPrinter") Then
            Dim dtSetting As DataTable = New DataTable
            Dim dataAdapter As OleDb.OleDbDataAdapter
            ' OLE DB binds ? markers by position, so PFormNo must be added before SettingNo. The
            ' parameter names given to AddWithValue do not decide the binding.
            PD_SQLWORK = "SELECT * FROM PPPrinter Where PFormNo=? And SettingNo=?"

            dataAdapter = New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
            dataAdapter.SelectCommand.Parameters.AddWithValue("@PFormNo", S_FORMNO)
            dataAdapter.SelectCommand.Parameters.AddWithValue("@SettingNo", S_SETTINGNO)
            dataAdapter.Fill(dtSetting)

            ' With no row found, strOutput stays Nothing, and that is what PF_PRINTERCHECK
            ' receives.
            If dtSetting.Rows.Count > 0 Then
                strOutput = dtSetting.Rows(0).Item("PrinterName").ToString
                ' DriverData is copied only when its text form is not empty, so a null value
                ' leaves bInput as Nothing.
                If "" <> dtSetting.Rows(0).Item("DriverData").ToString Then
                    bInput = dtSetting.Rows(0).Item("DriverData")
                End If
            End If
            ' Both objects are disposed here because the needed values are already in locals.
            dtSetting.Dispose()
            dataAdapter.Dispose()

            'プリンターの存在確認
            If Not PF_PRINTERCHECK(strOutput) Then
                ' A missing printer shows the message and returns before anything is printed or
                ' any count is raised.
                PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "MsgBox" & PF_XMLSTRING_INDEX("PrinterNot"))
                Return
            End If

            'プリンターの用紙設定
            If Not F_PROPETYSIZE(bInput, strOutput) Then
                ' “用紙設定をしますか？”
                If MsgBoxResult.No = PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "MsgBox" & PF_XMLSTRING_INDEX("GoPropetySize")) Then
                    ' Only a No answer to the paper-setting prompt stops the run; any other answer
                    ' goes on to print.
                    Return
                End If
            End If
        End If

        'ヘッダーチェックのフラグOFF
        S_HEADERCHECK = False
        ' Resets the run markers before a fresh run, so nothing carries over from an earlier run.
        S_SECTION_SAVE = -1
        S_LISTEND = False
        S_CHKINDEX = -1

        ' A typed page count wins. With the box empty, "All" mode reads the count from row 0 of
        ' the print table in the configured pages field, and every other case uses 1.
        If "" = Me.textPages.Text Then
            If "All" = customSyori Then
                'PD_SYSTEM_SETTING.sPrintPagesField(PagesField) Added 2016.05.19
                If Nothing = PD_SYSTEM_SETTING.sPrintPagesField Then
                    S_PRINTPAGES = 1
                ElseIf Nothing = PD_DATATABLE_PRINT.Rows(0).Item(PD_SYSTEM_SETTING.sPrintPagesField).ToString() Then
                    S_PRINTPAGES = 1
                Else
                    ' The text is converted to the number type of S_PRINTPAGES on assignment, and
                    ' this throws if the text is not numeric.
                    S_PRINTPAGES = PD_DATATABLE_PRINT.Rows(0).Item(PD_SYSTEM_SETTING.sPrintPagesField).ToString()
                End If
            Else
                S_PRINTPAGES = 1
            End If
        Else
            ' Integer.Parse throws on text that is not numeric.
            S_PRINTPAGES = Integer.Parse(Me.textPages.Text)
        End If

        '連番が入力されているかチェック
        If "" = Me.textStart.Text Then
            S_PRNRENBAN = 0
        Else
            ' TryParse sets 0 when the text fails to parse, so "12a" gives a start of 0.
            Integer.TryParse(Me.textStart.Text, S_PRNRENBAN)
        End If

        '増分が入力されているかチェック
        If "" = Me.textStep.Text Then
            S_PRNSTEP = 0
        Else
            ' A step that fails to parse also becomes 0.
            Integer.TryParse(Me.textStep.Text, S_PRNSTEP)
        End If

        S_NNSCODE = Me.textNinusiNo.Text

        S_PAGEDATA = 0
        ' A blank Renban in the menu row defaults to "000".
        S_PRNRENSTR = DE_ROW.Item("Renban").ToString
        If S_PRNRENSTR = "" Then S_PRNRENSTR = "000"
        S_FORMNAME = DE_ROW.Item("FormName").ToString
        S_HISTORYCHK = Me.checkHistory.Checked
        strLayoutName = PD_SYSTEM_SETTING.sPrintLayoutName
        strUpdateName = DE_ROW.Item("UpdateName").ToString
        ' With no UpdateName set, the history record uses the form name.
        If "" = strUpdateName Then strUpdateName = S_FORMNAME


        If "" = DE_ROW.Item("NextPrintNo").ToString Then
            S_NEXTFORMNO = 0
        Else
            ' Any value other than 0 makes the loop look up and run a next form after this pass.
            S_NEXTFORMNO = DE_ROW.Item("NextPrintNo").ToString
        End If

        If "" = DE_ROW.Item("NextPrintCheck").ToString Then
            S_NEXTMSGCHK = False
        Else
            ' Boolean.Parse accepts only "True" or "False" in any letter case; other text throws.
            S_NEXTMSGCHK = Boolean.Parse(DE_ROW.Item("NextPrintCheck").ToString)
        End If

        ' File output returns here. It skips printing, the date and count updates, history and the
        ' form close.
        If bFile Then
            S_FILEOUT()
            Return
        End If

        ' Set only on the printing path, after all the S_ fields above are filled.
        S_PRINTCHECK = True

        ' Each pass prints one form. Continue Do starts another pass for a chained form once
        ' intIndex, S_FORMNO, S_SETTINGNO and the related fields have been switched; otherwise
        ' Exit Do ends the loop.
        Do  ''加工ごとの処理
            ' Read through intIndex, so each chained form decides for itself whether it prints.
            If PD_DATATABLE_PRINTMENU.Rows(intIndex).Item("OutputPrinter") Then
                ' The same title, "form name [app title]", is both the spooler document name and
                ' the text logged by PS_PRINTJOBUP with the current time.
                S_PRINTDOC.DocumentName = S_FORMNAME & " [" & PD_APPTITLE & "]"
                PS_PRINTJOBUP(strOutput, S_FORMNAME & " [" & PD_APPTITLE & "]", Now)
                S_PREPARETION(True)
            End If

            '連動システムのデータ送信
            If 0 < CInt(PD_DATATABLE_PRINTMENU.Rows(intIndex).Item("LinkageSetting")) Then
                ' A positive LinkageSetting is passed on to S_LINKAGEOUT. CInt needs a numeric
                ' value in that column.
                S_LINKAGEOUT(PD_DATATABLE_PRINTMENU.Rows(intIndex).Item("LinkageSetting"))
            End If

            'PrintDate,PrintTimes更新
            If PD_SYORI.sMenuRet <> "MS0301" Then
                ' Date and count updates run only outside MS0301 and only when at least one of the
                ' two field names is set.
                If PD_SYSTEM_SETTING.sPrintDateField <> "" OrElse PD_SYSTEM_SETTING.sPrintTimesField <> "" Then
                    Dim intPatten As Integer = 0
                    Dim strSQL As String = ""

                    ' sMenuRet picks the table that holds the tracked rows. MS0401 and MS0201 use
                    ' PD_DATATABLE_DATA; MS0101 uses PD_DATATABLE_WORK, or PD_DATATABLE_RESERVE
                    ' when that table exists. Other codes write nothing to the database.
                    Select Case PD_SYORI.sMenuRet
                        Case "MS0401"  '明細表
                            If PD_SYSTEM_SETTING.sPrintDateField <> "" Then
                                ' intPatten works as two bits: 1 marks the date field, 2 the count
                                ' field, and 3 both. The SQL cases below use it to choose their
                                ' columns.
                                intPatten = 1
                                For intIdxRow As Integer = customIndexStart To customIndexEnd
                                    ' Every row from customIndexStart to customIndexEnd gets the
                                    ' same Now value.
                                    PD_DATATABLE_DATA.Rows(intIdxRow).Item(PD_SYSTEM_SETTING.sPrintDateField) = Now
                                Next
                            End If

                            If PD_SYSTEM_SETTING.sPrintTimesField <> "" Then
                                intPatten = intPatten + 2
                                If "" <> strSQL Then strSQL = strSQL & ", "
                                strSQL = strSQL & PD_SYSTEM_SETTING.sPrintTimesField & " = IIF(IsNull([" & PD_SYSTEM_SETTING.sPrintTimesField & "]), 1, " & "[" & PD_SYSTEM_SETTING.sPrintTimesField & "]" & ") + 1"
                                For intIdxRow As Integer = customIndexStart To customIndexEnd
                                    If "" = PD_DATATABLE_DATA.Rows(intIdxRow).Item(PD_SYSTEM_SETTING.sPrintTimesField).ToString Then
                                        ' A blank count becomes 1, and any other count goes up by
                                        ' one, so 2 becomes 3.
                                        PD_DATATABLE_DATA.Rows(intIdxRow).Item(PD_SYSTEM_SETTING.sPrintTimesField) = 1
                                    Else
                                        PD_DATATABLE_DATA.Rows(intIdxRow).Item(PD_SYSTEM_SETTING.sPrintTimesField) = CDbl(PD_DATATABLE_DATA.Rows(intIdxRow).Item(PD_SYSTEM_SETTING.sPrintTimesField)) + 1
                                    End If
                                Next
                            End If
                            ' EndEdit here is called on row 0 only, before the adapter writes the
                            ' changed rows.
                            PD_DATATABLE_DATA.Rows(0).EndEdit()
                            ' The command builder derives the update commands from the adapter's
                            ' select command. It must exist before Update runs, and it is disposed
                            ' right after.
                            Dim lcb As New OleDb.OleDbCommandBuilder(PD_adapter_WORK)
                            ' For MS0401 this adapter update is the only database write; no
                            ' per-row SQL follows.
                            Dim xr As Integer = PD_adapter_WORK.Update(PD_DATATABLE_DATA)
                            lcb.Dispose()

                            '明細項目出力の連番は無し

                        Case "MS0201"  '積込一覧表
                            If PD_SYSTEM_SETTING.sPrintDateField <> "" Then
                                intPatten = intPatten + 1
                                For intIdxRow As Integer = customIndexStart To customIndexEnd
                                    PD_DATATABLE_DATA.Rows(intIdxRow).Item(PD_SYSTEM_SETTING.sPrintDateField) = Now
                                Next
                            End If

                            If PD_SYSTEM_SETTING.sPrintTimesField <> "" Then
                                intPatten = intPatten + 2
                                For intIdxRow As Integer = customIndexStart To customIndexEnd
                                    If "" = PD_DATATABLE_DATA.Rows(intIdxRow).Item(PD_SYSTEM_SETTING.sPrintTimesField).ToString Then
                                        PD_DATATABLE_DATA.Rows(intIdxRow).Item(PD_SYSTEM_SETTING.sPrintTimesField) = 1
                                    Else
                                        PD_DATATABLE_DATA.Rows(intIdxRow).Item(PD_SYSTEM_SETTING.sPrintTimesField) = CDbl(PD_DATATABLE_DATA.Rows(intIdxRow).Item(PD_SYSTEM_SETTING.sPrintTimesField)) + 1
                                    End If
                                Next
                            End If
                            PD_DATATABLE_DATA.Rows(0).EndEdit()
                            Dim lcb As New OleDb.OleDbCommandBuilder(PD_adapter_WORK)
                            Dim xr As Integer = PD_adapter_WORK.Update(PD_DATATABLE_DATA)
                            lcb.Dispose()
                            ' MS0201 also writes each row to DMData with its own SQL keyed on
                            ' D_No. The connection is opened only if it is closed, and closed
                            ' again afterwards.
                            If PD_connection_DATA.State = ConnectionState.Closed Then PD_connection_DATA.Open()
                            Select Case intPatten
                                Case 1 ''PrintData
                                    For intIdxRow As Integer = customIndexStart To customIndexEnd
                                        ' The date goes between # marks as an Access date literal,
                                        ' using the stored value's ToString in the current
                                        ' culture.
                                        PD_SQLWORK = "Update DMData Set " & PD_SYSTEM_SETTING.sPrintDateField & " = #" & PD_DATATABLE_DATA.Rows(intIdxRow).Item(PD_SYSTEM_SETTING.sPrintDateField).ToString & "# Where D_No = " & PD_DATATABLE_DATA.Rows(intIdxRow).Item("D_No").ToString
                                        PD_command_DATA.CommandText = PD_SQLWORK
                                        PD_command_DATA.ExecuteNonQuery()
                                    Next
                                Case 2 ''PrintTimes
                                    For intIdxRow As Integer = customIndexStart To customIndexEnd
                                        ' The count is written as plain numeric text taken from
                                        ' the updated row.
                                        PD_SQLWORK = "Update DMData Set " & PD_SYSTEM_SETTING.sPrintTimesField & " = " & PD_DATATABLE_DATA.Rows(intIdxRow).Item(PD_SYSTEM_SETTING.sPrintTimesField).ToString & " Where D_No = " & PD_DATATABLE_DATA.Rows(intIdxRow).Item("D_No").ToString
                                        PD_command_DATA.CommandText = PD_SQLWORK
                                        PD_command_DATA.ExecuteNonQuery()
                                    Next
                                Case 3 ''PrintDate,PrintTimes
                                    For intIdxRow As Integer = customIndexStart To customIndexEnd
                                        ' With intPatten 3, both columns are set in a single
                                        ' UPDATE for each row.
                                        PD_SQLWORK = "Update DMData Set " & PD_SYSTEM_SETTING.sPrintDateField & " = #" & PD_DATATABLE_DATA.Rows(intIdxRow).Item(PD_SYSTEM_SETTING.sPrintDateField).ToString & "#, " & PD_SYSTEM_SETTING.sPrintTimesField & " = " & PD_DATATABLE_DATA.Rows(intIdxRow).Item(PD_SYSTEM_SETTING.sPrintTimesField).ToString & " Where D_No = " & PD_DATATABLE_DATA.Rows(intIdxRow).Item("D_No").ToString
                                        PD_command_DATA.CommandText = PD_SQLWORK
                                        PD_command_DATA.ExecuteNonQuery()
                                    Next
                            End Select
                            If PD_connection_DATA.State = ConnectionState.Open Then PD_connection_DATA.Close()

                        Case "MS0101"  '荷札

                            ' With no reserve table, the work table and PD_adapter_WORK are used;
                            ' otherwise the reserve table is saved through PDADAPTER_RESERVE.
                            If PD_DATATABLE_RESERVE Is Nothing Then
                                If PD_SYSTEM_SETTING.sPrintDateField <> "" Then
                                    intPatten = intPatten + 1
                                    For intIdxRow As Integer = customIndexStart To customIndexEnd
                                        PD_DATATABLE_WORK.Rows(intIdxRow).Item(PD_SYSTEM_SETTING.sPrintDateField) = Now
                                    Next
                                End If

                                If PD_SYSTEM_SETTING.sPrintTimesField <> "" Then
                                    intPatten = intPatten + 2
                                    For intIdxRow As Integer = customIndexStart To customIndexEnd
                                        If "" = PD_DATATABLE_WORK.Rows(intIdxRow).Item(PD_SYSTEM_SETTING.sPrintTimesField).ToString Then
                                            PD_DATATABLE_WORK.Rows(intIdxRow).Item(PD_SYSTEM_SETTING.sPrintTimesField) = 1
                                        Else
                                            PD_DATATABLE_WORK.Rows(intIdxRow).Item(PD_SYSTEM_SETTING.sPrintTimesField) = CDbl(PD_DATATABLE_WORK.Rows(intIdxRow).Item(PD_SYSTEM_SETTING.sPrintTimesField)) + 1
                                        End If
                                    Next
                                End If
                                PD_DATATABLE_WORK.Rows(0).EndEdit()
                                Dim lcb As New OleDb.OleDbCommandBuilder(PD_adapter_WORK)
                                Dim xr As Integer = PD_adapter_WORK.Update(PD_DATATABLE_DATA)
                                lcb.Dispose()
                                ' As in MS0201, each row is then also written to DMData by D_No.
                                If PD_connection_DATA.State = ConnectionState.Closed Then PD_connection_DATA.Open()
                                Select Case intPatten
                                    Case 1 ''PrintData
                                        For intIdxRow As Integer = customIndexStart To customIndexEnd
                                            PD_SQLWORK = "Update DMData Set " & PD_SYSTEM_SETTING.sPrintDateField & " = #" & PD_DATATABLE_WORK.Rows(intIdxRow).Item(PD_SYSTEM_SETTING.sPrintDateField).ToString & "# Where D_No = " & PD_DATATABLE_WORK.Rows(intIdxRow).Item("D_No").ToString
                                            PD_command_DATA.CommandText = PD_SQLWORK
                                            PD_command_DATA.ExecuteNonQuery()
                                        Next
                                    Case 2 ''PrintTimes
                                        For intIdxRow As Integer = customIndexStart To customIndexEnd
                                            PD_SQLWORK = "Update DMData Set " & PD_SYSTEM_SETTING.sPrintTimesField & " = " & PD_DATATABLE_WORK.Rows(intIdxRow).Item(PD_SYSTEM_SETTING.sPrintTimesField).ToString & " Where D_No = " & PD_DATATABLE_WORK.Rows(intIdxRow).Item("D_No").ToString
                                            PD_command_DATA.CommandText = PD_SQLWORK
                                            PD_command_DATA.ExecuteNonQuery()
                                        Next
                                    Case 3 ''PrintDate,PrintTimes
                                        For intIdxRow As Integer = customIndexStart To customIndexEnd
                                            PD_SQLWORK = "Update DMData Set " & PD_SYSTEM_SETTING.sPrintDateField & " = #" & PD_DATATABLE_WORK.Rows(intIdxRow).Item(PD_SYSTEM_SETTING.sPrintDateField).ToString & "#, " & PD_SYSTEM_SETTING.sPrintTimesField & " = " & PD_DATATABLE_WORK.Rows(intIdxRow).Item(PD_SYSTEM_SETTING.sPrintTimesField).ToString & " Where D_No = " & PD_DATATABLE_WORK.Rows(intIdxRow).Item("D_No").ToString
                                            PD_command_DATA.CommandText = PD_SQLWORK
                                            PD_command_DATA.ExecuteNonQuery()
                                        Next
                                End Select
                                If PD_connection_DATA.State = ConnectionState.Open Then PD_connection_DATA.Close()
                            Else
                                If PD_SYSTEM_SETTING.sPrintDateField <> "" Then
                                    intPatten = intPatten + 1
                                    For intIdxRow As Integer = customIndexStart To customIndexEnd
                                        PD_DATATABLE_RESERVE.Rows(intIdxRow).Item(PD_SYSTEM_SETTING.sPrintDateField) = Now
                                    Next
                                End If

                                If PD_SYSTEM_SETTING.sPrintTimesField <> "" Then
                                    intPatten = intPatten + 2
                                    For intIdxRow As Integer = customIndexStart To customIndexEnd
                                        If "" = PD_DATATABLE_RESERVE.Rows(intIdxRow).Item(PD_SYSTEM_SETTING.sPrintTimesField).ToString Then
                                            PD_DATATABLE_RESERVE.Rows(intIdxRow).Item(PD_SYSTEM_SETTING.sPrintTimesField) = 1
                                        Else
                                            PD_DATATABLE_RESERVE.Rows(intIdxRow).Item(PD_SYSTEM_SETTING.sPrintTimesField) = CDbl(PD_DATATABLE_RESERVE.Rows(intIdxRow).Item(PD_SYSTEM_SETTING.sPrintTimesField)) + 1
                                        End If
                                    Next
                                End If
                                PD_DATATABLE_RESERVE.Rows(0).EndEdit()
                                ' The reserve table gets its own command builder, tied to
                                ' PDADAPTER_RESERVE.
                                Dim lcb As New OleDb.OleDbCommandBuilder(PDADAPTER_RESERVE)
                                Dim xr As Integer = PDADAPTER_RESERVE.Update(PD_DATATABLE_RESERVE)
                                lcb.Dispose()
                                If PD_connection_DATA.State = ConnectionState.Closed Then PD_connection_DATA.Open()
                                Select Case intPatten
                                    Case 1 ''PrintData
                                        For intIdxRow As Integer = customIndexStart To customIndexEnd
                                            PD_SQLWORK = "Update DMData Set " & PD_SYSTEM_SETTING.sPrintDateField & " = #" & PD_DATATABLE_RESERVE.Rows(intIdxRow).Item(PD_SYSTEM_SETTING.sPrintDateField).ToString & "# Where D_No = " & PD_DATATABLE_RESERVE.Rows(intIdxRow).Item("D_No").ToString
                                            PD_command_DATA.CommandText = PD_SQLWORK
                                            PD_command_DATA.ExecuteNonQuery()
                                        Next
                                    Case 2 ''PrintTimes
                                        For intIdxRow As Integer = customIndexStart To customIndexEnd
                                            PD_SQLWORK = "Update DMData Set " & PD_SYSTEM_SETTING.sPrintTimesField & " = " & PD_DATATABLE_RESERVE.Rows(intIdxRow).Item(PD_SYSTEM_SETTING.sPrintTimesField).ToString & " Where D_No = " & PD_DATATABLE_RESERVE.Rows(intIdxRow).Item("D_No").ToString
                                            PD_command_DATA.CommandText = PD_SQLWORK
                                            PD_command_DATA.ExecuteNonQuery()
                                        Next
                                    Case 3 ''PrintDate,PrintTimes
                                        For intIdxRow As Integer = customIndexStart To customIndexEnd
                                            PD_SQLWORK = "Update DMData Set " & PD_SYSTEM_SETTING.sPrintDateField & " = #" & PD_DATATABLE_RESERVE.Rows(intIdxRow).Item(PD_SYSTEM_SETTING.sPrintDateField).ToString & "#, " & PD_SYSTEM_SETTING.sPrintTimesField & " = " & PD_DATATABLE_RESERVE.Rows(intIdxRow).Item(PD_SYSTEM_SETTING.sPrintTimesField).ToString & " Where D_No = " & PD_DATATABLE_RESERVE.Rows(intIdxRow).Item("D_No").ToString
                                            PD_command_DATA.CommandText = PD_SQLWORK
                                            PD_command_DATA.ExecuteNonQuery()
                                        Next
                                End Select
                                If PD_connection_DATA.State = ConnectionState.Open Then PD_connection_DATA.Close()
                            End If
                        ' Other menu codes write nothing to the database, but the print table
                        ' below is still updated.
                        Case Else

                    End Select

                    '配列内のデータ更新
                    If PD_SYSTEM_SETTING.sPrintDateField <> "" Then
                        For intIdxRow As Integer = customIndexStart To customIndexEnd
                            ' Here the date is stored as text from Now.ToString, not as a Date
                            ' value as in the other tables.
                            PD_DATATABLE_PRINT.Rows(intIdxRow).Item(PD_SYSTEM_SETTING.sPrintDateField) = Now.ToString
                        Next
                    End If

                    If PD_SYSTEM_SETTING.sPrintTimesField <> "" Then
                        For intIdxRow As Integer = customIndexStart To customIndexEnd
                            If "" = PD_DATATABLE_PRINT.Rows(intIdxRow).Item(PD_SYSTEM_SETTING.sPrintTimesField).ToString Then
                                PD_DATATABLE_PRINT.Rows(intIdxRow).Item(PD_SYSTEM_SETTING.sPrintTimesField) = 1
                            Else
                                ' The same blank-to-1 or plus-one rule applies, so later passes
                                ' and screens read the new count.
                                PD_DATATABLE_PRINT.Rows(intIdxRow).Item(PD_SYSTEM_SETTING.sPrintTimesField) = CDbl(PD_DATATABLE_PRINT.Rows(intIdxRow).Item(PD_SYSTEM_SETTING.sPrintTimesField)) + 1
                            End If
                        Next
                    End If

                    '***ＦＲカード用 ADD BEGIN
                    If customOwnerName = "FRCard" Then
                        ' For the FRCard owner, text boxes on the owner form that show the print
                        ' date or count are refreshed from the current row.
                        For Each ctl As Control In customOwnerForm.Controls
                            If TypeOf ctl Is CS_MaxByteTextBox Then
                                Dim objCS_MaxByteTextBox As CS_MaxByteTextBox = ctl
                                ' Tag indexes PD_CARD_CONTROL, and sDATANO is formatted to three
                                ' digits. A value of 7 gives "F007", which is then compared with
                                ' the configured field names.
                                Dim FieldName As String = "F" & Format(PD_CARD_CONTROL(Integer.Parse(objCS_MaxByteTextBox.Tag.ToString)).sDATANO, "000")
                                ' Only the first matching Case runs, so if both settings name the
                                ' same field, the date branch fills the box.
                                Select Case FieldName
                                    Case PD_SYSTEM_SETTING.sPrintDateField
                                        objCS_MaxByteTextBox.Text = PD_DATATABLE_PRINT(PD_SYORI.sCurrentRow).Item(PD_SYSTEM_SETTING.sPrintDateField).ToString
                                    Case PD_SYSTEM_SETTING.sPrintTimesField
                                        objCS_MaxByteTextBox.Text = PD_DATATABLE_PRINT(PD_SYORI.sCurrentRow).Item(PD_SYSTEM_SETTING.sPrintTimesField).ToString
                                End Select
                                objCS_MaxByteTextBox = Nothing
                            End If
                        Next
                    End If
                    '***ＦＲカード用 ADD END
                End If
            End If

            '最終出荷日の更新
            If S_HISTORYCHK Then
                ' The history record is written on every pass where S_HISTORYCHK is set. For
                ' chained forms, that flag comes from FormUpdate.
                S_HISTORYREC(strUpdateName, strLayoutName)
            End If

            If S_ENDCHECK Then
                S_NAMECHECK()
            End If

            ' Looks up the next form's menu row with the same blank-skip and first-match rules as
            ' the first lookup.
            If S_NEXTFORMNO <> 0 Then
                intIndex = -1
                For lIdxRow As Integer = 0 To PD_DATATABLE_PRINTMENU.Rows.Count - 1
                    If Nothing = PD_DATATABLE_PRINTMENU.Rows(lIdxRow).Item("FormNo").ToString Then
                        Continue For
                    End If
                    ' CInt is used here rather than the CShort of the first lookup.
                    If S_NEXTFORMNO = CInt(PD_DATATABLE_PRINTMENU.Rows(lIdxRow).Item("FormNo")) Then
                        intIndex = lIdxRow
                        Exit For
                    End If
                Next

                If intIndex = -1 Then
                    ' An unknown next form shows the message. The loop then exits and the form
                    ' still closes.
                    PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function" & PF_XMLSTRING_INDEX("Form"), "Item" & PF_XMLSTRING_INDEX("PrintGo"), "MsgBox" & PF_XMLSTRING_INDEX("NextFormNothing"))
                Else
                    ' The number and name are switched before the prompt, so the message names the
                    ' next form.
                    S_FORMNO = S_NEXTFORMNO
                    S_FORMNAME = PD_DATATABLE_PRINTMENU.Rows(intIndex).Item("FormName").ToString

                    If S_NEXTMSGCHK Then
                        '処理を続けますか？
                        objXML = PF_GETXMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function" & PF_XMLSTRING_INDEX("Form"), "Item" & PF_XMLSTRING_INDEX("PrintGo"), "MsgBox" & PF_XMLSTRING_INDEX("NextFormRun"))
                        ' _NAME_ is replaced by the next form's name. Only No cancels the chain.
                        If MsgBoxResult.No = MsgBox(objXML.sMSGTEXT.Replace("_NAME_", S_FORMNAME), objXML.sMSGSTYLE, objXML.sMSGTITLE) Then
                            bNext = False
                        Else
                            bNext = True
                        End If
                    Else
                        bNext = True
                    End If

                    If bNext Then
                        Dim dAdapter As OleDbDataAdapter
                        Dim dT As New DataTable

                        If PD_connection_DATA.State = ConnectionState.Closed Then PD_connection_DATA.Open()

                        ' The next form's printer comes from its row marked DefaultCheck=True, not
                        ' from the combo box. The form number is put into the SQL as a plain
                        ' number.
                        PD_SQLWORK = "SELECT SettingNo,PrinterName FROM PPPrinter Where PFormNo=" & S_FORMNO.ToString & " And DefaultCheck=True"
                        dAdapter = New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
                        dAdapter.Fill(dT)

                        If PD_connection_DATA.State = ConnectionState.Open Then PD_connection_DATA.Close()

                        ' With no default printer row, the message is shown and the chain stops.
                        If dT.Rows.Count = 0 Then
                            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "MsgBox" & PF_XMLSTRING_INDEX("ErrPrinterSettingGet"))
                            bNext = False
                        Else
                            If Not PF_PRINTERCHECK(dT.Rows(0).Item("PrinterName").ToString) Then
                                PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "MsgBox" & PF_XMLSTRING_INDEX("PrinterNot"))
                                ' A missing printer stops the chain, yet S_SETTINGNO below is
                                ' still set from that row.
                                bNext = False
                            End If
                            S_SETTINGNO = dT.Rows(0).Item("SettingNo").ToString
                        End If
                        dT.Dispose()
                        dAdapter.Dispose()
                    End If

                    ' The sequence number restarts from the typed start value, or 0 if it does not
                    ' parse.
                    Integer.TryParse(Me.textStart.Text, S_PRNRENBAN)
                    S_PRNRENSTR = PD_DATATABLE_PRINTMENU.Rows(intIndex).Item("Renban").ToString
                    ' FormPcnt decides the page count. Blank gives 1. "0" reads the pages field of
                    ' row S_SETINDEX, using 1 if that is empty and keeping the old count if no
                    ' pages field is set. Any other value is used as is, so 3 prints 3 pages.
                    If "" = PD_DATATABLE_PRINTMENU.Rows(intIndex).Item("FormPcnt").ToString Then
                        S_PRINTPAGES = 1
                    ElseIf "0" = PD_DATATABLE_PRINTMENU.Rows(intIndex).Item("FormPcnt").ToString Then
                        'PD_SYSTEM_SETTING.sPrintPagesField(PagesField) Added 2016.05.19
                        If Nothing <> PD_SYSTEM_SETTING.sPrintPagesField Then
                            If Nothing = PD_DATATABLE_PRINT.Rows(S_SETINDEX).Item(PD_SYSTEM_SETTING.sPrintPagesField).ToString() Then
                                S_PRINTPAGES = 1
                            Else
                                S_PRINTPAGES = PD_DATATABLE_PRINT.Rows(S_SETINDEX).Item(PD_SYSTEM_SETTING.sPrintPagesField)
                            End If
                        End If
                    Else
                        S_PRINTPAGES = PD_DATATABLE_PRINTMENU.Rows(intIndex).Item("FormPcnt")
                    End If

                    ' FormUpdate is assigned straight to the Boolean flag.
                    S_HISTORYCHK = PD_DATATABLE_PRINTMENU.Rows(intIndex).Item("FormUpdate")

                    If "" = PD_DATATABLE_PRINTMENU.Rows(intIndex).Item("NextPrintNo").ToString Then
                        S_NEXTFORMNO = 0
                    Else
                        S_NEXTFORMNO = PD_DATATABLE_PRINTMENU.Rows(intIndex).Item("NextPrintNo")
                    End If

                    If "" = PD_DATATABLE_PRINTMENU.Rows(intIndex).Item("NextPrintCheck").ToString Then
                        S_NEXTMSGCHK = False
                    Else
                        ' The NextPrintNo and NextPrintCheck read here decide whether the pass
                        ' after this one chains again.
                        S_NEXTMSGCHK = PD_DATATABLE_PRINTMENU.Rows(intIndex).Item("NextPrintCheck")
                    End If

                    ' When bNext is false, the fields above are already switched, but the loop
                    ' falls through to Exit Do.
                    If bNext Then
                        Continue Do
                    End If

                End If
            End If

            ' Reached when there is no next form, it cannot be found, or the chain was declined or
            ' failed.
            Exit Do
        Loop

        ' Both branches close the form; the search checkbox only sets customSearch.
        If checkSearch.Checked Then
            customSearch = True
            Me.Close()
        Else
            customSearch = False
            Me.Close()
        End If

    End Sub

End Class
