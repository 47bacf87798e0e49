Imports System.Data.OleDb
Partial Public Class Drprogres
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Saves the field layout edited in the owner form's grid. It first checks every row against
    ''' the stored data and stops before anything is written if a check fails. It then writes
    ''' SSSetting, rebuilds SMMask and the data, history, work and Lines tables, and renumbers field
    ''' references in formulas, print and list layouts, card forms and import settings. The return
    ''' value stays False on every path.
    ''' </summary>
    Private Function Sretfieldsave() As Boolean
        Sretfieldsave = False
        Dim WsXMLTitle As String
        ' The lookup walks the DspMessage, fSFset, DataGridView and Name nodes of the message XML
        ' held in sDspMessageXML. The text it finds is used only as a key into the owner form's
        ' Controls collection, so the grid is reached by a configurable name and not by a field of
        ' this class.
        WsXMLTitle = basXML.PF_GETXMLSTRING(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", "fSFset", "DataGridView", "Name", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
        ' The grid's control name is read from the message XML, so renaming the control needs a
        ' matching XML entry.
        Dim grd As CS_DATAGRIDVIEW = CType(Me.CustomOwnerForm.Controls(WsXMLTitle), CS_DATAGRIDVIEW)
        ' WiRecCNT is reused as the loop index for the check loop, the SMMask insert loop and the
        ' field-list loops. It carries no value from one loop into the next.
        Dim WiRecCNT As Integer
        Dim WiColCNT As Integer
        ' WiXCNT counts the rows actually inserted into SMMask during the rebuild and becomes each
        ' row's new F_No, so the third inserted row gets F_No 3 however many empty grid rows came
        ' before it.
        Dim WiXCNT As Integer = 0
        ' WiNewFNo counts named rows in the check loop in grid order. The column names recorded
        ' for SSSetting therefore follow the same 1, 2, 3 sequence that the insert loop later
        ' gives F_No when it counts rows whose second cell is not empty.
        Dim WiNewFNo As Integer = 0
        ' WsKeyFData1 holds the row's F_Setting text, which is searched for role markers.
        ' WsKeyFData2 holds the column name the row will get, such as "F004". WsKeyFData3 holds
        ' the evaluated default value during the default check.
        Dim WsKeyFData1 As String
        Dim WsKeyFData2 As String
        Dim WsKeyFData3 As String
        ' WiKeyDataNO receives every count returned during the checks, and later the number of
        ' detail fields before the Lines tables are rebuilt.
        Dim WiKeyDataNO As Integer
        ' WsKeyDataNO is the old field number as three digits. Prefixing "F" gives the column that
        ' holds this field's stored values before the rebuild.
        Dim WsKeyDataNO As String
        ' The field name is kept in a variable outside the individual checks so that each message
        ' label at the end can put the failing row's name in front of its text.
        Dim WsKeyFieldName As String
        ' WiDMDSU and WiDHDSU hold the row counts of DMData and DHData. A zero count skips the
        ' value type check for that table, because an empty table cannot hold a value that fails.
        Dim WiDMDSU As Integer
        Dim WiDHDSU As Integer
        ' WiDMDLine and WiDHDLine start at 0 and are filled only when the matching Lines table
        ' exists. A zero therefore means either no table or no rows, and both cases skip every
        ' later query against that table.
        Dim WiDMDLine As Integer = 0
        Dim WiDHDLine As Integer = 0
        Dim msgBoxData As basXML.PD_XML_MSGBOX_TYPE
        ' The six role variables start empty. Each ends up holding a quoted column name such as
        ' 'F003' when some row's F_Setting contains its marker. An empty value is turned into the
        ' word Null before it is written to SSSetting.
        Dim WsSetPrintField As String = ""
        Dim WsSetPrintCountField As String = ""
        Dim WsSetSCDandoField As String = ""
        Dim WsSetSCCdField As String = ""
        Dim WsSetPrintDateField As String = ""
        Dim WsSetPrintCountField2 As String = ""
        ' WiBackField is the numerator in the progress label. Each stage increments it before the
        ' label is rewritten, so the label always shows the stage that is starting.
        Dim WiBackField As Integer = 0
        ' dTestDouble, dtTestDate and bTestBool only receive TryParse output; only the success
        ' flag of each parse is used.
        Dim dTestDouble As Double = 0
        Dim dtTestDate As DateTime = Nothing
        Dim bTestBool As Boolean = False
        ' WsCreateSql and WsIndexSql hold the CREATE TABLE and CREATE INDEX text and are
        ' reassigned for every table that is rebuilt.
        Dim WsCreateSql As String
        Dim WsIndexSql As String

        Me.Text = "項目設定保存"
        ' Progress is shown only through labelBackup and labelFileName, so the progress bar stays
        ' hidden for the whole save.
        Me.progressBar1.Visible = False
        ' The connection is closed again at the common end.
        If PD_connection_DATA.State = ConnectionState.Closed Then PD_connection_DATA.Open()

        ' tBackAllField stays fixed for the run while WiBackField climbs, which gives labels such
        ' as "(3/15)".
        Dim tBackAllField As Integer
        ' The step counter reaches 9 when no detail fields exist and 15 when they do.
        ' CsFieldSaveStep is shown as the total.
        tBackAllField = CsFieldSaveStep
        WiBackField += 1
        ' The first stage label reads "(1/n)", where n is CsFieldSaveStep.
        Me.labelBackup.Text = "項目設定保存処理中  (" & WiBackField & "/" & tBackAllField & ")"
        Me.labelFileName.Text = "設定内容の検証"
        ' Refresh repaints the labels at once, and DoEvents lets queued window messages run before
        ' the count queries block the thread.
        Me.Refresh()
        System.Windows.Forms.Application.DoEvents()

        ' 設定内容をチェックする

        PD_command_DATA.CommandText = "SELECT Count(AutoNo) as Rcd FROM DMData"
        ' These row counts decide whether stored values are type-checked. The Lines counts stay 0
        ' when those tables are absent.
        WiDMDSU = DirectCast(PD_command_DATA.ExecuteScalar, Integer)

        PD_command_DATA.CommandText = "SELECT count(AutoNo) as Rcd FROM DHData"
        ' DHData is counted the same way as DMData. Both main tables are queried without an
        ' existence test, unlike the Lines tables just below.
        WiDHDSU = DirectCast(PD_command_DATA.ExecuteScalar, Integer)
        ' The existence test guards the count query, so an absent Lines table leaves its count at
        ' 0 and is never queried again.
        If PF_TABLEEXISTS("DMDataLines", giNM, Nothing, True) = True Then
            PD_command_DATA.CommandText = "SELECT count(AutoNo) as Rcd FROM DMDataLines"
            WiDMDLine = DirectCast(PD_command_DATA.ExecuteScalar, Integer)
        End If
        If PF_TABLEEXISTS("DHDataLines", giNM, Nothing, True) = True Then
            PD_command_DATA.CommandText = "SELECT count(AutoNo) FROM DHDataLines"
            WiDHDLine = DirectCast(PD_command_DATA.ExecuteScalar, Integer)
        End If

        ' PS_SETSTATUS writes the current stage to the status area. The common end clears it with
        ' an empty text.
        PS_SETSTATUS(0, "変更内容の確認中")

        ' Every check in this loop runs before anything is written. Each jump to a message label
        ' therefore leaves the database unchanged.
        For WiRecCNT = 0 To grd.Rows.Count - 1
            ' VB compares Nothing equal to "", so rows with an empty name are skipped.
            If grd.Rows(WiRecCNT).Cells("F_Name").FormattedValue.ToString = Nothing Then
                Continue For
            End If

            ' Lets the form repaint and respond once per named row while the checks run.
            Application.DoEvents()

            ' フィールド名取得
            WsKeyFieldName = grd.Rows(WiRecCNT).Cells("F_Name").FormattedValue.ToString

            ' 項目設定取得
            WsKeyFData1 = grd.Rows(WiRecCNT).Cells("F_Setting").FormattedValue.ToString
            ' The new column name follows the count of named rows: the fifth named row gives "F005".
            WiNewFNo += 1
            WsKeyFData2 = "F" & WiNewFNo.ToString("000")
            ' A row whose setting text is empty claims no role, but it still counted toward
            ' WiNewFNo, so later rows keep their numbering.
            If Nothing <> WsKeyFData1 Then
                ' 印刷ＰＦ設定?
                If -1 < WsKeyFData1.IndexOf("印刷ＰＦ") Then WsSetPrintField = "'" & WsKeyFData2 & "'"
                ' The "印刷枚数" marker feeds PRINT_FIELD and the "荷主番号" marker feeds DA_NO_FIELD,
                ' both as the bare quoted column name.
                If -1 < WsKeyFData1.IndexOf("印刷枚数") Then WsSetPrintCountField = "'" & WsKeyFData2 & "'"
                If -1 < WsKeyFData1.IndexOf("荷主番号") Then WsSetSCDandoField = "'" & WsKeyFData2 & "'"
                ' The column name gets a type digit in front: 1 for numeric, 2 for date, 0
                ' otherwise. A numeric field as the third named row stores '1F003'.
                If -1 < WsKeyFData1.IndexOf("荷主ＣＤ") Then
                    ' The type is taken from the displayed text, so it must match the exact type
                    ' names compared throughout this method.
                    Select Case grd.Rows(WiRecCNT).Cells("F_Type").FormattedValue.ToString
                        Case "数値"
                            WsSetSCCdField = "'1" & WsKeyFData2 & "'"
                        Case "日付"
                            WsSetSCCdField = "'2" & WsKeyFData2 & "'"
                        Case Else
                            WsSetSCCdField = "'0" & WsKeyFData2 & "'"
                    End Select
                End If
                ' The "印刷日時" marker feeds PrintDateField and the "印刷回数" marker feeds
                ' PrintCountField.
                If -1 < WsKeyFData1.IndexOf("印刷日時") Then WsSetPrintDateField = "'" & WsKeyFData2 & "'"
                If -1 < WsKeyFData1.IndexOf("印刷回数") Then WsSetPrintCountField2 = "'" & WsKeyFData2 & "'"
            End If


            ' Type, length and input mode are required for every named row. The form is closed
            ' here, and the jump then goes to the common end.
            If grd.Rows(WiRecCNT).Cells("F_Type").FormattedValue.ToString = Nothing Then
                ' The message is chosen by its TypeNull index in the message XML. The three
                ' missing-value checks differ only in that index.
                basXML.PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", "fSFset", "Function", "Item" & basXML.PF_XMLSTRING_INDEX("Save"), "MsgBox" & basXML.PF_XMLSTRING_INDEX("TypeNull"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)

                ' No is set before the form closes, so the common end does not replace it with OK
                ' and the owner form sees the save as refused.
                Me.DialogResult = System.Windows.Forms.DialogResult.No
                Me.Close()
                Me.Dispose()
                GoTo Goto_FieldSaveEnd
            End If
            ' A missing length reports DigitNull. The test applies to every type, although only
            ' the string type uses F_Leng when the main table columns are built.
            If grd.Rows(WiRecCNT).Cells("F_Leng").FormattedValue.ToString = Nothing Then
                basXML.PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", "fSFset", "Function", "Item" & basXML.PF_XMLSTRING_INDEX("Save"), "MsgBox" & basXML.PF_XMLSTRING_INDEX("DigitNull"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)

                Me.DialogResult = System.Windows.Forms.DialogResult.No
                Me.Close()
                Me.Dispose()
                GoTo Goto_FieldSaveEnd
            End If

            ' A missing input mode in F_Ime reports InputNull, the last of the three required
            ' values.
            If grd.Rows(WiRecCNT).Cells("F_Ime").FormattedValue.ToString = Nothing Then
                basXML.PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", "fSFset", "Function", "Item" & basXML.PF_XMLSTRING_INDEX("Save"), "MsgBox" & basXML.PF_XMLSTRING_INDEX("InputNull"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)

                Me.DialogResult = System.Windows.Forms.DialogResult.No
                Me.Close()
                Me.Dispose()
                GoTo Goto_FieldSaveEnd
            End If

            ' A row without F_OldNo is a new field with no stored data. The length, default and
            ' type checks below are all skipped for it.
            If grd.Rows(WiRecCNT).Cells("F_OldNo").FormattedValue.ToString = Nothing Then
                Continue For
            End If

            ' フィールドデータの有無を判定
            If grd.Rows(WiRecCNT).Cells("F_Dnp").Value.ToString <> grd.Rows(WiRecCNT).Cells("F_OldDnp").Value.ToString Then
                Continue For
            End If
            ' The old column name comes from F_OldNo: 7 gives "007" and the column F007.
            ' DirectCast needs the cell to hold a boxed Integer.
            WsKeyDataNO = DirectCast(grd.Rows(WiRecCNT).Cells("F_OldNo").Value, Integer).ToString("000")

            ' Only rows whose new type is the string type get the length check. Memo and the other
            ' types are never length-checked here.
            If "文字列" = grd.Rows(WiRecCNT).Cells("F_Type").FormattedValue.ToString Then
                ' Any stored value longer than the new length stops the save. CInt throws when
                ' F_Leng is not numeric. Fields with F_Dnp False are checked in DMData and DHData;
                ' the others in the Lines tables, only when those exist and have rows.
                Dim WiFieldLen As Integer = CInt(grd.Rows(WiRecCNT).Cells("F_Leng").FormattedValue.ToString)
                If Not DirectCast(grd.Rows(WiRecCNT).Cells("F_Dnp").Value, Boolean) Then
                    ' For old number 7 and new length 20 this reads: SELECT Count(AutoNo) FROM
                    ' DMData Where Len(F007)>20. Both numbers are placed directly into the SQL
                    ' text.
                    PD_SQLWORK = "SELECT Count(AutoNo)  FROM DMData Where Len(F" & WsKeyDataNO & ")>" & WiFieldLen
                    ' The count goes into WiKeyDataNO. Any value above 0 jumps to the DigitOut
                    ' message with this row's field name.
                    WiKeyDataNO = PF_EXECUTESCALAR(PD_SQLWORK, giNM, True)

                    If WiKeyDataNO > 0 Then GoTo Goto_FDataMsgOUT
                    ' DHData is checked only when DMData held no over-long value, because the
                    ' first hit has already left the loop.
                    PD_SQLWORK = "SELECT Count(AutoNo)  FROM DHData Where Len(F" & WsKeyDataNO & ")>" & WiFieldLen
                    WiKeyDataNO = PF_EXECUTESCALAR(PD_SQLWORK, giNM, True)

                    If WiKeyDataNO > 0 Then GoTo Goto_FDataMsgOUT
                Else
                    ' WiDMDLine stays 0 when DMDataLines does not exist, which keeps this query
                    ' away from a missing table.
                    If WiDMDLine > 0 Then
                        PD_SQLWORK = "SELECT Count(AutoNo)  FROM DMDataLines Where Len(F" & WsKeyDataNO & ")>" & WiFieldLen
                        WiKeyDataNO = PF_EXECUTESCALAR(PD_SQLWORK, giNM, True)

                        If WiKeyDataNO > 0 Then GoTo Goto_FDataMsgOUT
                    End If

                    ' DHDataLines is guarded the same way through WiDHDLine.
                    If WiDHDLine > 0 Then
                        PD_SQLWORK = "SELECT Count(AutoNo)  FROM DHDataLines Where Len(F" & WsKeyDataNO & ")>" & WiFieldLen
                        WiKeyDataNO = PF_EXECUTESCALAR(PD_SQLWORK, giNM, True)

                        If WiKeyDataNO > 0 Then GoTo Goto_FDataMsgOUT
                    End If

                End If
            End If

            ' フィールドデフォルト設定の有無を判定
            If "" <> grd.Rows(WiRecCNT).Cells("F_Def").FormattedValue.ToString Then
                ' WiDefType starts at 0, so types not listed here, such as string or memo, pass 0
                ' to the evaluator.
                Dim WiDefType As Byte = 0
                Select Case grd.Rows(WiRecCNT).Cells("F_Type").FormattedValue.ToString
                    Case "数値"
                        WiDefType = 1
                    Case "日付", "日時"
                        WiDefType = 2
                    Case "チェック"
                        WiDefType = 3
                End Select
                ' The work is done on a copy. The grid cell keeps its original text, and the
                ' evaluated form is used only to test the default.
                Dim WsDefValue As String = grd.Rows(WiRecCNT).Cells("F_Def").FormattedValue.ToString
                ' "=" is removed, and DAY(), MONTH(), YEAR() and DATE() are replaced without
                ' regard to case by today's values before evaluation. DATE() becomes a
                ' #yyyy/MM/dd# literal.
                WsDefValue = WsDefValue.Replace("=", "")
                ' On the 7th of a month, "=DAY()+1" becomes "DAY()+1" once "=" is removed and then
                ' "7+1". MONTH() and YEAR() are handled the same way, with unpadded digits.
                WsDefValue = Replace(WsDefValue, "DAY()", DateTime.Today.Day.ToString, 1, -1, CompareMethod.Text)
                WsDefValue = Replace(WsDefValue, "MONTH()", DateTime.Today.Month.ToString, 1, -1, CompareMethod.Text)
                WsDefValue = Replace(WsDefValue, "YEAR()", DateTime.Today.Year.ToString, 1, -1, CompareMethod.Text)
                ' None of DAY(), MONTH() and YEAR() occurs inside the text DATE(), so that token
                ' is still whole at this step. A default of "=DATE()" reaches the evaluator as a
                ' hash-delimited literal of today's date.
                WsDefValue = Replace(WsDefValue, "DATE()", "#" & DateTime.Today.Date.ToString("yyyy/MM/dd") & "#", 1, -1, CompareMethod.Text)
                ' Type code passed: 1 for numeric, 2 for date or date-time, 3 for check, 0
                ' otherwise.
                WsKeyFData3 = basKeisan.PF_ORIGINALKANSU(WsDefValue, WiDefType)
                ' The evaluated result is tested by the rules of the field's type. A type not
                ' listed, such as string or memo, accepts any result.
                Select Case grd.Rows(WiRecCNT).Cells("F_Type").FormattedValue.ToString
                    Case "数値"
                        ' The evaluated default must parse as the field's type, or the save stops
                        ' with the default message.
                        If Double.TryParse(WsKeyFData3, dTestDouble) = False Then GoTo Goto_FDataDefMsgOUT
                    Case "日付"
                        ' Date and date-time results pass through the evaluator once more with a
                        ' Format expression before being parsed.
                        If IsDate(WsKeyFData3) = True Then WsKeyFData3 = basKeisan.PF_ORIGINALKANSU("Format('" & WsKeyFData3 & "', 'yyyy/MM/dd')", 1)
                        If DateTime.TryParse(WsKeyFData3, dtTestDate) = False Then GoTo Goto_FDataDefMsgOUT
                    ' Date-time defaults are reformatted with hours, minutes and seconds and then
                    ' face the same parse test as dates.
                    Case "日時"
                        If IsDate(WsKeyFData3) = True Then WsKeyFData3 = basKeisan.PF_ORIGINALKANSU("Format('" & WsKeyFData3 & "', 'yyyy/MM/dd HH:mm:ss')", 1)
                        If DateTime.TryParse(WsKeyFData3, dtTestDate) = False Then GoTo Goto_FDataDefMsgOUT
                    ' Boolean.TryParse accepts only "True" or "False", ignoring case and
                    ' surrounding spaces. A default that evaluates to "1" or "-1" stops the save.
                    Case "チェック"
                        If Boolean.TryParse(WsKeyFData3, bTestBool) = False Then GoTo Goto_FDataDefMsgOUT
                    Case Else
                End Select
            End If

            ' An unchanged type needs no conversion check. This compares Value, not the displayed
            ' text.
            If grd.Rows(WiRecCNT).Cells("F_Type").Value.ToString = grd.Rows(WiRecCNT).Cells("F_OldType").Value.ToString Then
                GoTo Goto_FDataContinue
            End If
            ' Only changes to numeric, date, date-time or check are checked against stored values.
            ' Other target types skip the check.
            Select Case grd.Rows(WiRecCNT).Cells("F_Type").FormattedValue.ToString
                Case "数値"
                Case "日付"
                Case "日時"
                Case "チェック"
                Case Else
                    GoTo Goto_FDataContinue
            End Select

            ' F_Dnp False sends the value check to DMData and DHData, and True sends it to the
            ' Lines tables, matching the tables where the field's data is stored.
            If Not DirectCast(grd.Rows(WiRecCNT).Cells("F_Dnp").Value, Boolean) Then
                ' DMData
                If WiDMDSU > 0 Then
                    ' Every stored non-empty value is tested against the new type.
                    If Not SretFieldValuesOK("DMData", "F" & WsKeyDataNO, grd.Rows(WiRecCNT).Cells("F_Type").FormattedValue.ToString) Then GoTo Goto_FDataTypeMsgOUT
                End If
                ' DHData is checked after DMData. The first table with a failing value jumps to
                ' the TypeOut message.
                If WiDHDSU > 0 Then
                    If Not SretFieldValuesOK("DHData", "F" & WsKeyDataNO, grd.Rows(WiRecCNT).Cells("F_Type").FormattedValue.ToString) Then GoTo Goto_FDataTypeMsgOUT
                End If
            Else
                ' Detail fields are checked in DMDataLines and DHDataLines, each only when it
                ' exists and has rows.
                If WiDMDLine > 0 Then
                    If Not SretFieldValuesOK("DMDataLines", "F" & WsKeyDataNO, grd.Rows(WiRecCNT).Cells("F_Type").FormattedValue.ToString) Then GoTo Goto_FDataTypeMsgOUT
                End If
                If WiDHDLine > 0 Then
                    If Not SretFieldValuesOK("DHDataLines", "F" & WsKeyDataNO, grd.Rows(WiRecCNT).Cells("F_Type").FormattedValue.ToString) Then GoTo Goto_FDataTypeMsgOUT
                End If

            End If

' Rows whose type is unchanged, or whose new type needs no value test, jump straight here.
Goto_FDataContinue:
            ' 項目データの存在が無い場合はＯＫ
        Next

        ' The grid's DataSource must be a DataTable, since DirectCast throws otherwise. The
        ' overlap test filters that bound table rather than the grid rows.
        Dim dtsSec As DataTable = DirectCast(grd.DataSource, DataTable)
        ' Fields flagged F_Overlap must be unique together in DMData. F_No 2 and 5 give "GROUP BY
        ' F002,F005", and any group with more than one row stops the save. The query returns
        ' nothing when all combinations are unique.
        Dim drSecCheck() As DataRow = dtsSec.Select("F_No Not Is Null And F_Overlap='True'")
        ' When no row is flagged F_Overlap, the uniqueness query is skipped entirely.
        If 0 <> drSecCheck.Length Then
            Dim wsSecKomoku As String = Nothing
            For i As Integer = 0 To drSecCheck.Length - 1
                ' Two flagged rows with F_No 2 and 5 build ",F002,F005" here, before the leading
                ' comma is removed.
                wsSecKomoku &= ",F" & DirectCast(drSecCheck(i)("F_No"), Integer).ToString("000")
            Next
            ' Drops the leading comma.
            wsSecKomoku = wsSecKomoku.Substring(1)
            ' HAVING keeps only the groups that repeat, so any returned row means at least two
            ' DMData records share the same values in every flagged column. Only DMData is tested.
            PD_SQLWORK = "Select Count(AutoNo) As Cnt From DMData Group By " & wsSecKomoku & " HAVING Count(AutoNo)>1;"
            ' The count of the first duplicate group comes back as the scalar. A missing result
            ' compares equal to Nothing, and the save continues.
            If Nothing <> PF_EXECUTESCALAR(PD_SQLWORK, giNM, True) Then GoTo Goto_OverlapMsgOUT
        End If

        ' From here the database is changed one statement at a time.
        WiBackField += 1
        Me.labelBackup.Text = "項目設定保存処理中  (" & WiBackField & "/" & tBackAllField & ")"
        Me.labelFileName.Text = "項目設定テーブル更新"
        Me.Refresh()

        PS_SETSTATUS(0, "項目設定テーブル更新")
        Application.DoEvents()

        ' LAYOUT_FIELD 設定
        If "" = WsSetPrintField Then WsSetPrintField = "Null"
        ' "Null" clears a setting that no row carries any more.
        PD_SQLWORK = "Update SSSetting Set LAYOUT_FIELD = " & WsSetPrintField
        ' These UPDATE statements have no WHERE clause, so every row of SSSetting receives the
        ' value. The quoted name, such as 'F005', or the word Null is pasted directly into the
        ' SQL.
        PF_EXECUTENONQUERY(PD_SQLWORK, giNM, True)

        ' PRINT_FIELD 設定
        If "" = WsSetPrintCountField Then WsSetPrintCountField = "Null"
        ' PRINT_FIELD takes the column of the row with the "印刷枚数" marker, or Null.
        PD_SQLWORK = "Update SSSetting Set PRINT_FIELD = " & WsSetPrintCountField
        PF_EXECUTENONQUERY(PD_SQLWORK, giNM, True)

        ' DA_NO_FIELD 設定
        If "" = WsSetSCDandoField Then WsSetSCDandoField = "Null"
        ' DA_NO_FIELD takes the column of the row with the "荷主番号" marker, or Null.
        PD_SQLWORK = "Update SSSetting Set DA_NO_FIELD = " & WsSetSCDandoField
        PF_EXECUTENONQUERY(PD_SQLWORK, giNM, True)

        'DA_CD_FIELD 設定
        If "" = WsSetSCCdField Then WsSetSCCdField = "Null"
        ' DA_CD_FIELD is the only setting with a type digit in front, such as '2F004' for a date
        ' field that becomes column 4.
        PD_SQLWORK = "Update SSSetting Set DA_CD_FIELD = " & WsSetSCCdField
        PF_EXECUTENONQUERY(PD_SQLWORK, giNM, True)

        'PrintDateField 設定
        If "" = WsSetPrintDateField Then WsSetPrintDateField = "Null"
        ' PrintDateField takes the column of the row with the "印刷日時" marker, or Null.
        PD_SQLWORK = "Update SSSetting Set PrintDateField = " & WsSetPrintDateField
        PF_EXECUTENONQUERY(PD_SQLWORK, giNM, True)

        'PrintCountField 設定
        If "" = WsSetPrintCountField2 Then WsSetPrintCountField2 = "Null"
        ' PrintCountField takes the column of the row with the "印刷回数" marker, or Null.
        PD_SQLWORK = "Update SSSetting Set PrintCountField = " & WsSetPrintCountField2
        PF_EXECUTENONQUERY(PD_SQLWORK, giNM, True)

        ' An empty box stores 0. CByte throws for text that is not a number from 0 to 255, after
        ' the earlier settings are written and before this one is.
        If "" = CType(CustomOwnerForm.Controls("txt_Line"), TextBox).Text Then
            ' The table value and the in-memory PD_SYSTEM_SETTING copy are set together, so the
            ' running program matches the stored setting without reloading it.
            PD_SQLWORK = "Update SSSetting Set DBLTABLE_LINE = 0"
            PD_SYSTEM_SETTING.sLinesCount = 0
        Else
            ' The box text goes into the SQL as typed, so "3" stores DBLTABLE_LINE = 3 and sets
            ' sLinesCount to 3.
            PD_SQLWORK = "Update SSSetting Set DBLTABLE_LINE = " & CType(CustomOwnerForm.Controls("txt_Line"), TextBox).Text
            PD_SYSTEM_SETTING.sLinesCount = CByte(CType(CustomOwnerForm.Controls("txt_Line"), TextBox).Text)
        End If
        ' A single statement runs, whichever branch built it.
        PF_EXECUTENONQUERY(PD_SQLWORK, giNM, True)

        ' DBL_DSPY 設定
        If "" = CType(CustomOwnerForm.Controls("txt_Top"), TextBox).Text Then
            ' An empty top box stores 0 both in the table and in sLinesLocationY.
            PD_SQLWORK = "Update SSSetting Set DBL_DSPY = 0"
            PD_SYSTEM_SETTING.sLinesLocationY = 0
        Else
            ' Ten times the entered value is stored: "12" in the box stores 120, both in SSSetting
            ' and in PD_SYSTEM_SETTING.
            PD_SQLWORK = "Update SSSetting Set DBL_DSPY = " & CStr(CInt(CType(CustomOwnerForm.Controls("txt_Top"), TextBox).Text) * 10)
            PD_SYSTEM_SETTING.sLinesLocationY = CInt(CType(CustomOwnerForm.Controls("txt_Top"), TextBox).Text) * 10
        End If
        PF_EXECUTENONQUERY(PD_SQLWORK, giNM, True)

        ' DBL_DSPX 設定
        If "" = CType(CustomOwnerForm.Controls("txt_Left"), TextBox).Text Then
            ' The left position follows the same rule as the top one: an empty box stores 0, and
            ' "5" stores 50 in DBL_DSPX and in sLinesLocationX.
            PD_SQLWORK = "Update SSSetting Set DBL_DSPX = 0"
            PD_SYSTEM_SETTING.sLinesLocationX = 0
        Else
            PD_SQLWORK = "Update SSSetting Set DBL_DSPX = " & CStr(CInt(CType(CustomOwnerForm.Controls("txt_Left"), TextBox).Text) * 10)
            PD_SYSTEM_SETTING.sLinesLocationX = CInt(CType(CustomOwnerForm.Controls("txt_Left"), TextBox).Text) * 10
        End If
        PF_EXECUTENONQUERY(PD_SQLWORK, giNM, True)
        ' FIND_SET 設定
        PD_SQLWORK = "Update SSSetting Set FIND_SET = " & CsFieldFindMethod
        PD_SYSTEM_SETTING.sFindMethod = CsFieldFindMethod
        PF_EXECUTENONQUERY(PD_SQLWORK, giNM, True)

        ' 旧項目マスターテーブルのコピー
        If PF_TABLEEXISTS("Old_SMMask", giNM, Nothing, True) = True Then
            ' The previous save's backup is dropped so that Select Into can create Old_SMMask
            ' again under the same name.
            PD_SQLWORK = "Drop Table Old_SMMask"
            PF_EXECUTENONQUERY(PD_SQLWORK, giNM, True)
        End If

        ' Old_SMMask keeps every field definition from before this save. Once SMMask is dropped
        ' below, it is the only copy of them.
        PD_SQLWORK = "Select * Into Old_SMMask From SMMask"
        PF_EXECUTENONQUERY(PD_SQLWORK, giNM, True)

        ' Until the inserts below finish, no SMMask table exists at all, and then an empty one.
        PD_SQLWORK = "Drop Table SMMask"
        PF_EXECUTENONQUERY(PD_SQLWORK, giNM, True)

        ' Copies the table structure with no rows, provided no field is numbered 0.
        PD_SQLWORK = "SELECT * INTO SMMask FROM Old_SMMask Where F_NO=0 ORDER BY F_No"
        ' Select Into creates SMMask with exactly the columns of Old_SMMask. This is why the
        ' grid's column names must match them for the inserts to succeed.
        PF_EXECUTENONQUERY(PD_SQLWORK, giNM, True)

        Application.DoEvents()

        ' Named rows are inserted with F_No renumbered 1, 2, 3 in grid order. The grid's F_OldNo
        ' column is written as it stands, and the rebuild and remapping below read it back to map
        ' old numbers to new. Grid column names must match SMMask column names.
        For WiRecCNT = 0 To grd.Rows.Count - 1
            ' The second grid cell decides whether a row is saved. A row with it empty gets no
            ' SMMask row, and its field drops out of every rebuilt table.
            If grd.Rows(WiRecCNT).Cells(1).FormattedValue.ToString <> Nothing Then
                ' The count advances only for saved rows, so gaps in the grid never leave gaps in
                ' F_No.
                WiXCNT += 1
                Dim Col_Name As String = ""
                Dim Col_Data As String = ""
                ' Every grid column becomes an SMMask column, including the old-value columns such
                ' as F_OldNo and F_OldDnp that the remapping steps later read back.
                For WiColCNT = 0 To grd.Columns.Count - 1
                    If Col_Name <> "" Then Col_Name &= ","
                    If Col_Data <> "" Then Col_Data &= ","
                    ' Whatever grid column 0 holds, its value is replaced by the running count and
                    ' written under the name F_No.
                    If WiColCNT = 0 Then
                        Col_Name &= "F_No"
                        Col_Data &= WiXCNT.ToString
                    Else
                        Col_Name &= grd.Columns(WiColCNT).Name
                        ' DBNull renders as an empty string, so empty and Null cells both become
                        ' Null.
                        If grd.Rows(WiRecCNT).Cells(WiColCNT).Value.ToString = "" Then
                            Col_Data &= "Null"
                        Else
                            ' Boolean and Int32 values go in unquoted ("True", "False", digits).
                            ' Everything else is double-quoted with embedded quotes doubled: ab"c
                            ' becomes "ab""c".
                            Select Case grd.Columns(WiColCNT).ValueType.ToString
                                Case "System.Boolean"
                                    Col_Data &= grd.Rows(WiRecCNT).Cells(WiColCNT).Value.ToString
                                Case "System.Int32"
                                    Col_Data &= grd.Rows(WiRecCNT).Cells(WiColCNT).Value.ToString
                                Case Else
                                    Col_Data &= Chr(34) & grd.Rows(WiRecCNT).Cells(WiColCNT).Value.ToString.Replace(Chr(34), Chr(34) & Chr(34)) & Chr(34)
                            End Select
                        End If
                    End If
                Next
                ' A row numbered 3 produces a statement of the form INSERT INTO SMMask (F_No,...)
                ' VALUES(3,...). One statement is run per saved row.
                Col_Name = "INSERT INTO SMMask (" & Col_Name & ") "
                Col_Data = "VALUES(" & Col_Data & ")"
                PF_EXECUTENONQUERY(Col_Name & Col_Data, giNM, True)
            End If
        Next
        ' WsNewFields collects the typed column definitions, and WsSelectFields the all-text
        ' definitions for DigitData. WsOldFields and WsSelectOldFields collect the paired target
        ' and source columns used when rows are copied.
        Dim WsNewFields As String = ""
        Dim WsOldFields As String = ""
        Dim WsSelectFields As String = ""
        Dim WsSelectOldFields As String = ""

        PS_SETSTATUS(0, "新項目設定内容の再取得")
        WiBackField += 1
        ' The third stage reads back the definitions that were just inserted.
        Me.labelBackup.Text = "項目設定保存処理中  (" & WiBackField.ToString & "/" & tBackAllField.ToString & ")"
        Me.labelFileName.Text = "新項目設定内容の再取得"
        Me.Refresh()

        ' 項目マスターデータ再取得
        PD_SQLWORK = "SELECT * FROM SMMask Where F_Dnp = False ORDER BY F_NO"
        ' The columns are built from SMMask rather than from the grid, so they follow the stored
        ' F_No order. Fill leaves the already open connection open.
        Dim daSMMask As New System.Data.OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
        Dim dsSMMask As New System.Data.DataTable
        daSMMask.Fill(dsSMMask)
        ' Only main fields with F_Dnp False are listed, so detail fields get no column in DMData,
        ' DWData, DHData, DRData, DSData, DYData or DigitData.
        For WiRecCNT = 0 To dsSMMask.Rows.Count - 1

            ' Column definitions for the main tables. F_No 3 of numeric type gives ",F003 FLOAT
            ' NULL", and a string of length 20 gives ",F003 NVARCHAR(20) NULL".
            WsNewFields &= ",F" & DirectCast(dsSMMask.Rows(WiRecCNT)("F_No"), Integer).ToString("000") & " "
            ' DigitData gets the same column names, all as NVARCHAR(255).
            WsSelectFields &= ",F" & DirectCast(dsSMMask.Rows(WiRecCNT)("F_No"), Integer).ToString("000") & " NVARCHAR(255) NULL"

            ' The type is compared as stored text. Anything other than the four named types,
            ' including the string type, falls to NVARCHAR sized by F_Leng.
            Select Case dsSMMask.Rows(WiRecCNT)("F_Type").ToString
                Case "数値"
                    WsNewFields &= "FLOAT NULL"
                Case "チェック"
                    WsNewFields &= "BIT DEFAULT 0"
                Case "日付", "日時"
                    WsNewFields &= "DATETIME NULL"
                Case "メモ"
                    WsNewFields &= "NTEXT NULL"
                Case Else
                    ' F_Leng is pasted in as stored, so a length of 20 gives NVARCHAR(20).
                    WsNewFields &= "NVARCHAR(" & dsSMMask.Rows(WiRecCNT)("F_Leng").ToString & ") NULL"
            End Select

            ' WsOldFields and WsSelectOldFields stay paired by position: a field moved from 5 to 2
            ' adds F002 to the first and F005 to the second. New fields, and fields whose F_Dnp
            ' changed, are left out, so their new columns start empty.
            If "" <> dsSMMask.Rows(WiRecCNT)("F_OldNo").ToString Then
                ' Both values are compared as text. The pair is kept only when the field stays on
                ' the same side, main or detail.
                If dsSMMask.Rows(WiRecCNT)("F_Dnp").ToString = dsSMMask.Rows(WiRecCNT)("F_OldDnp").ToString Then
                    WsOldFields &= ",F" & DirectCast(dsSMMask.Rows(WiRecCNT)("F_No"), Integer).ToString("000")
                    WsSelectOldFields &= ",F" & DirectCast(dsSMMask.Rows(WiRecCNT)("F_OldNo"), Integer).ToString("000")
                End If
            End If
        Next

        '==============================================================================
        ' DMDataの再作成
        '==============================================================================
        PS_SETSTATUS(0, "テーブル作成(DMData)")
        WiBackField += 1
        Me.labelBackup.Text = "項目設定保存処理中  (" & WiBackField.ToString & "/" & tBackAllField.ToString & ")"
        ' Fourth stage: the main data table.
        Me.labelFileName.Text = "テーブル作成(DMData)"
        Me.Refresh()
        System.Windows.Forms.Application.DoEvents()

        ' Any Old_DMData left by the previous save is removed first, so the backup name is free.
        If PF_TABLEEXISTS("Old_DMData", giNM, Nothing, True) = True Then
            PD_SQLWORK = "Drop Table Old_DMData"
            PF_EXECUTENONQUERY(PD_SQLWORK, giNM, True)
        End If

        ' The old table is kept as Old_DMData as the source of the copy below, and remains until
        ' the next save drops it.
        PD_SQLWORK = "Select * Into Old_DMData From DMData"
        ' Select Into copies every row and column of the current DMData into the backup.
        PF_EXECUTENONQUERY(PD_SQLWORK, giNM, True)

        ' After this drop, and until the INSERT below completes, the records exist only in
        ' Old_DMData.
        PD_SQLWORK = "Drop Table DMData"
        PF_EXECUTENONQUERY(PD_SQLWORK, giNM, True)

        ' AutoNo is not copied, so rows are renumbered from 1 in D_No order.
        WsCreateSql = "CREATE TABLE DMData (AutoNo INTEGER IDENTITY(1,1) PRIMARY KEY,D_No INTEGER" & WsNewFields & ")"
        ' The new table holds AutoNo, D_No and one column per main field, in F_No order, as
        ' defined by WsNewFields.
        PF_EXECUTENONQUERY(WsCreateSql, giNM, True)

        ' D_No is indexed in every rebuilt table that carries it.
        WsIndexSql = "CREATE INDEX D_No ON DMData (D_No)"
        PF_EXECUTENONQUERY(WsIndexSql, giNM, True)

        ' With old fields 3 and 5 kept as new 1 and 2, this becomes INSERT INTO DMData
        ' (D_No,F001,F002) Select D_No,F003,F005 From Old_DMData ORDER BY D_No. When no field is
        ' kept, only D_No is copied.
        PD_SQLWORK = "INSERT INTO DMData (D_No" & WsOldFields & ") Select D_No" & WsSelectOldFields & " From Old_DMData ORDER BY D_No"
        PF_EXECUTENONQUERY(PD_SQLWORK, giNM, True)
        '==============================================================================
        ' DMDataテーブルを再作成する
        '==============================================================================

        '==============================================================================
        ' DWDataの再作成(カスタマイズ登録後は完全再作成)
        '==============================================================================
        PS_SETSTATUS(0, "テーブル作成(DWData)")
        ' Fifth stage: the work table.
        WiBackField += 1
        Me.labelBackup.Text = "項目設定保存処理中  (" & WiBackField.ToString & "/" & tBackAllField.ToString & ")"
        Me.labelFileName.Text = "テーブル作成(DWData)"
        Me.Refresh()

        ' DWData is recreated empty; its rows are not carried over, and the same holds for DRData
        ' and DSData.
        If PF_TABLEEXISTS("DWData", giNM, Nothing, True) = True Then
            ' No backup is taken before this drop, so any DWData rows are lost.
            PD_SQLWORK = "Drop Table DWData"
            PF_EXECUTENONQUERY(PD_SQLWORK, giNM, True)
        End If

        ' DWData carries W_No ahead of D_No and otherwise the same field columns as DMData.
        WsCreateSql = "CREATE TABLE DWData (AutoNo INTEGER IDENTITY(1,1) PRIMARY KEY,W_No INTEGER,D_No INTEGER" & WsNewFields & ")"
        PF_EXECUTENONQUERY(WsCreateSql, giNM, True)

        ' W_No and D_No each get their own index.
        WsIndexSql = "CREATE INDEX W_No ON DWData (W_No)"
        PF_EXECUTENONQUERY(WsIndexSql, giNM, True)

        WsIndexSql = "CREATE INDEX D_No ON DWData (D_No)"
        PF_EXECUTENONQUERY(WsIndexSql, giNM, True)
        '==============================================================================
        ' DWDataの再作成(カスタマイズ登録後は完全再作成)
        '==============================================================================

        '==============================================================================
        ' DHData(履歴データ)の再作成
        '==============================================================================
        PS_SETSTATUS(0, "テーブル作成(DHData)")
        ' Sixth stage: the history table. The labels are updated here without a Refresh call.
        WiBackField += 1
        Me.labelBackup.Text = "項目設定保存処理中  (" & WiBackField.ToString & "/" & tBackAllField.ToString & ")"
        Me.labelFileName.Text = "テーブル作成(DHData)"

        If PF_TABLEEXISTS("Old_DHData", giNM, Nothing, True) = True Then
            ' The earlier history backup is dropped so that the name can be reused.
            PD_SQLWORK = "Drop Table Old_DHData"
            PF_EXECUTENONQUERY(PD_SQLWORK, giNM, True)
        End If

        ' The current history rows are copied in full into Old_DHData before DHData is dropped.
        PD_SQLWORK = "Select * Into Old_DHData From DHData"
        PF_EXECUTENONQUERY(PD_SQLWORK, giNM, True)

        PD_SQLWORK = "Drop Table DHData"
        PF_EXECUTENONQUERY(PD_SQLWORK, giNM, True)

        ' Print_Date defaults to Now(), so rows inserted later without a date get the time of
        ' insertion. Copied rows keep their original Print_Date.
        WsCreateSql = "CREATE TABLE DHData (AutoNo INTEGER IDENTITY(1,1) PRIMARY KEY,Print_Date DATETIME Null DEFAULT Now(),W_No INTEGER,D_No INTEGER" & WsNewFields & ")"
        PF_EXECUTENONQUERY(WsCreateSql, giNM, True)

        ' Print_Date, W_No and D_No are each indexed separately.
        WsIndexSql = "CREATE INDEX Print_Date ON DHData (Print_Date)"
        PF_EXECUTENONQUERY(WsIndexSql, giNM, True)

        WsIndexSql = "CREATE INDEX W_No ON DHData (W_No)"
        PF_EXECUTENONQUERY(WsIndexSql, giNM, True)

        WsIndexSql = "CREATE INDEX D_No ON DHData (D_No)"
        PF_EXECUTENONQUERY(WsIndexSql, giNM, True)

        ' History rows are copied in W_No order with the same column pairing.
        PD_SQLWORK = "INSERT INTO DHData (Print_Date,W_No,D_No" & WsOldFields & ") Select Print_Date,W_No,D_No" & WsSelectOldFields & " From Old_DHData ORDER BY W_No"
        ' Print_Date, W_No and D_No are copied as stored. Only the field columns are renamed
        ' through the paired lists.
        PF_EXECUTENONQUERY(PD_SQLWORK, giNM, True)
        '==============================================================================
        ' DHData(履歴データ)の再作成
        '==============================================================================

        '==============================================================================
        ' テンポラリーテーブル(再発行)を作成する
        '==============================================================================
        PS_SETSTATUS(0, "テーブル作成(DRData)")
        ' Seventh stage: DRData.
        WiBackField += 1
        Me.labelBackup.Text = "項目設定保存処理中  (" & WiBackField.ToString & "/" & tBackAllField.ToString & ")"
        Me.labelFileName.Text = "テーブル作成(DRData)"
        If PF_TABLEEXISTS("DRData", giNM, Nothing, True) = True Then
            PD_SQLWORK = "Drop Table DRData"
            ' DRData is dropped without a backup, so its rows are not kept.
            PF_EXECUTENONQUERY(PD_SQLWORK, giNM, True)
        End If
        ' DRData has the same shape as DWData.
        WsCreateSql = "CREATE TABLE DRData (AutoNo INTEGER IDENTITY(1,1) PRIMARY KEY,W_No INTEGER,D_No INTEGER" & WsNewFields & ")"
        PF_EXECUTENONQUERY(WsCreateSql, giNM, True)

        WsIndexSql = "CREATE INDEX W_No ON DRData (W_No)"
        PF_EXECUTENONQUERY(WsIndexSql, giNM, True)

        WsIndexSql = "CREATE INDEX D_No ON DRData (D_No)"
        PF_EXECUTENONQUERY(WsIndexSql, giNM, True)
        '==============================================================================
        ' テンポラリーテーブル(再発行)を作成する
        '==============================================================================

        '==============================================================================
        ' テンポラリー(詳細データ)テーブルの作成
        '==============================================================================
        PS_SETSTATUS(0, "テーブル作成(DSData)")
        ' Eighth stage: DSData.
        WiBackField += 1
        Me.labelBackup.Text = "項目設定保存処理中  (" & WiBackField.ToString & "/" & tBackAllField.ToString & ")"
        Me.labelFileName.Text = "テーブル作成(DSData)"
        If PF_TABLEEXISTS("DSData", giNM, Nothing, True) = True Then
            ' DSData is dropped without a backup, so its rows are not kept.
            PD_SQLWORK = "Drop Table DSData"
            PF_EXECUTENONQUERY(PD_SQLWORK, giNM, True)
        End If

        WsCreateSql = "CREATE TABLE DSData (AutoNo INTEGER IDENTITY(1,1) PRIMARY KEY,W_No INTEGER,D_No INTEGER" & WsNewFields & ")"
        ' The table is created with the field columns first, and PrintCheck is appended after them
        ' below.
        PF_EXECUTENONQUERY(WsCreateSql, giNM, True)

        ' Only DSData gets PrintCheck.
        PD_SQLWORK = "ALTER TABLE DSData ADD COLUMN PrintCheck NVARCHAR(10) NULL"
        PF_EXECUTENONQUERY(PD_SQLWORK, giNM, True)

        WsIndexSql = "CREATE INDEX W_No ON DSData (W_No)"
        PF_EXECUTENONQUERY(WsIndexSql, giNM, True)

        WsIndexSql = "CREATE INDEX D_No ON DSData (D_No)"
        PF_EXECUTENONQUERY(WsIndexSql, giNM, True)
        '==============================================================================
        ' テンポラリー(詳細データ)テーブルの作成
        '==============================================================================


        '==============================================================================
        ' DYData(更新データ)
        '==============================================================================
        PS_SETSTATUS(0, "テーブル作成(DYData)")
        ' Ninth stage: the update table.
        WiBackField += 1
        Me.labelBackup.Text = "項目設定保存処理中  (" & WiBackField.ToString & "/" & tBackAllField.ToString & ")"
        Me.labelFileName.Text = "テーブル作成(DYData)"
        Me.Refresh()

        If PF_TABLEEXISTS("Old_DYData", giNM, Nothing, True) = True Then
            ' The prior DYData backup is removed so that it can be recreated.
            PD_SQLWORK = "Drop Table Old_DYData"
            PF_EXECUTENONQUERY(PD_SQLWORK, giNM, True)
        End If

        ' When DYData is absent, it is created empty.
        If PF_TABLEEXISTS("DYData", giNM, Nothing, True) = True Then
            ' A backup is taken only when DYData exists.
            PD_SQLWORK = "Select * Into Old_DYData From DYData"
            PF_EXECUTENONQUERY(PD_SQLWORK, giNM, True)
            PD_SQLWORK = "Drop Table DYData"
            PF_EXECUTENONQUERY(PD_SQLWORK, giNM, True)
        End If

        ' The update columns follow the field columns.
        WsCreateSql = "CREATE TABLE DYData (AutoNo INTEGER IDENTITY(1,1) PRIMARY KEY,D_No INTEGER" & WsNewFields & ",Update_No Integer default 0,Update_Date DATETIME NULL,Update_Text NVARCHAR(100) NULL,Set_Date DATETIME NULL,Update_Check BIT DEFAULT 0)"
        ' Update_No and Update_Check default to 0 for rows inserted without them.
        PF_EXECUTENONQUERY(WsCreateSql, giNM, True)

        WsIndexSql = "CREATE INDEX D_No ON DYData (D_No)"
        PF_EXECUTENONQUERY(WsIndexSql, giNM, True)

        WsIndexSql = "CREATE INDEX Update_No ON DYData (Update_No)"
        PF_EXECUTENONQUERY(WsIndexSql, giNM, True)

        ' At this point Old_DYData exists only when DYData existed before this save, since any
        ' older backup was dropped above.
        If PF_TABLEEXISTS("Old_DYData", giNM, Nothing, True) = True Then
            ' An empty backup skips the copy and leaves the new DYData empty.
            If CInt(PF_EXECUTESCALAR("Select Count(AutoNo) As Cnt From Old_DYData", giNM, True)) > 0 Then
                ' Older DYData tables without Update_No get each row numbered by its new AutoNo, 1
                ' to n in D_No order. Otherwise Update_No is copied as stored.
                If PF_TABLE_FIELDCHECK("Old_DYData", "Update_No", 0, Nothing) = False Then
                    ' Rows are inserted in D_No order, so the new AutoNo values run from 1 upward
                    ' in that order.
                    PD_SQLWORK = "INSERT INTO DYData (D_No" & WsOldFields & ",Update_Date,Update_Text,Set_Date,Update_Check) Select D_No" _
                        & WsSelectOldFields & ",Update_Date,Update_Text,Set_Date,Update_Check From Old_DYData ORDER BY D_No"
                    PF_EXECUTENONQUERY(PD_SQLWORK, giNM, True)

                    ' With no WHERE clause, every row gets Update_No equal to its own AutoNo.
                    PD_SQLWORK = "UPDATE DYData SET DYData.Update_No = [DYData].[AutoNo];"
                    PF_EXECUTENONQUERY(PD_SQLWORK, giNM, True)
                Else
                    ' Backups that already carry Update_No keep those numbers, together with the
                    ' other update columns.
                    PD_SQLWORK = "INSERT INTO DYData (D_No" & WsOldFields & ",Update_No,Update_Date,Update_Text,Set_Date,Update_Check) Select D_No" _
                        & WsSelectOldFields & ",Update_No,Update_Date,Update_Text,Set_Date,Update_Check From Old_DYData ORDER BY D_No"
                    PF_EXECUTENONQUERY(PD_SQLWORK, giNM, True)
                End If
            End If
        End If
        '==============================================================================
        ' DYData(更新データ)
        '==============================================================================

        '==============================================================================
        ' DigitData(項目チェックデータ)
        '==============================================================================
        If PF_TABLEEXISTS("Old_DigitData", giNM, Nothing, True) = True Then
            PD_SQLWORK = "Drop Table Old_DigitData"
            PF_EXECUTENONQUERY(PD_SQLWORK, giNM, True)
        End If

        ' DigitData follows the DYData pattern: it is backed up only when present, and created
        ' empty when absent.
        If PF_TABLEEXISTS("DigitData", giNM, Nothing, True) = True Then
            PD_SQLWORK = "Select * Into Old_DigitData From DigitData"
            PF_EXECUTENONQUERY(PD_SQLWORK, giNM, True)
            PD_SQLWORK = "Drop Table DigitData"
            PF_EXECUTENONQUERY(PD_SQLWORK, giNM, True)
        End If

        ' DigitData keeps every field as NVARCHAR(255) text.
        WsCreateSql = "CREATE TABLE DigitData (AutoNo INTEGER IDENTITY(1,1) PRIMARY KEY,D_No INTEGER" & WsSelectFields & ")"
        ' Every main field gets an NVARCHAR(255) column here, whatever type it has in the other
        ' tables.
        PF_EXECUTENONQUERY(WsCreateSql, giNM, True)

        WsIndexSql = "CREATE INDEX D_No ON DigitData (D_No)"
        PF_EXECUTENONQUERY(WsIndexSql, giNM, True)

        If PF_TABLEEXISTS("Old_DigitData", giNM, Nothing, True) = True Then
            If CInt(PF_EXECUTESCALAR("Select Count(AutoNo) As Cnt From Old_DigitData", giNM, True)) > 0 Then
                ' The copy reuses the main-table pairs, so a moved field's text lands under its
                ' new column name.
                PD_SQLWORK = "INSERT INTO DigitData (D_No" & WsOldFields & ") Select D_No" _
                    & WsSelectOldFields & " From Old_DigitData ORDER BY D_No"
                PF_EXECUTENONQUERY(PD_SQLWORK, giNM, True)
            End If
        End If
        '==============================================================================
        ' DigitData(項目チェックデータ)
        '==============================================================================

        Application.DoEvents()

        ' Ｆ項目明細テーブルの再作成
        WsNewFields = ""
        ' Both definition lists are emptied for the detail fields. The paired lists are emptied
        ' only inside the block below.
        WsSelectFields = ""
        ' The count of detail fields decides whether any Lines table is touched.
        PD_SQLWORK = "SELECT Count(*) FROM SMMask Where F_Dnp = True"
        WiKeyDataNO = PF_EXECUTESCALAR(PD_SQLWORK, giNM, True)
        ' With no detail fields the whole Lines block is skipped, and existing Lines tables are
        ' neither rebuilt nor dropped.
        If WiKeyDataNO > 0 Then
            PD_SQLWORK = "SELECT * FROM SMMask Where F_Dnp = True ORDER BY F_NO"
            daSMMask = New System.Data.OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
            dsSMMask = New System.Data.DataTable
            ' The table is refilled with detail-field rows only, in F_No order.
            daSMMask.Fill(dsSMMask)
            ' The paired lists are reset here so the main-table pairs are not reused for the Lines
            ' tables.
            WsOldFields = ""
            WsSelectOldFields = ""
            ' The detail definitions are built the same way as the main ones.
            For WiRecCNT = 0 To dsSMMask.Rows.Count - 1
                WsNewFields &= ",F" & DirectCast(dsSMMask.Rows(WiRecCNT)("F_No"), Integer).ToString("000") & " "
                WsSelectFields &= ",F" & DirectCast(dsSMMask.Rows(WiRecCNT)("F_No"), Integer).ToString("000") & " NVARCHAR(255) Null"
                Select Case dsSMMask.Rows(WiRecCNT)("F_Type").ToString
                    Case "数値"
                        WsNewFields &= "FLOAT NULL"
                    Case "チェック"
                        WsNewFields &= "BIT DEFAULT 0"
                    Case "日付", "日時"
                        WsNewFields &= "DATETIME NULL"
                    Case "メモ"
                        ' Memo detail fields are declared as Text here, while the main tables use
                        ' NTEXT.
                        WsNewFields &= "Text NULL"
                    Case Else
                        ' Other detail types are sized by F_Leng, as in the main tables.
                        WsNewFields &= "Nvarchar(" & dsSMMask.Rows(WiRecCNT)("F_Leng").ToString & ") NULL"
                End Select
                If "" <> dsSMMask.Rows(WiRecCNT)("F_OldNo").ToString Then
                    If dsSMMask.Rows(WiRecCNT)("F_Dnp").ToString = dsSMMask.Rows(WiRecCNT)("F_OldDnp").ToString Then
                        WsOldFields &= ",F" & DirectCast(dsSMMask.Rows(WiRecCNT)("F_No"), Integer).ToString("000")
                        ' Pairs are built only for fields that were already detail fields. A field
                        ' that moved in from the main tables starts empty in the Lines tables.
                        WsSelectOldFields &= ",F" & DirectCast(dsSMMask.Rows(WiRecCNT)("F_OldNo"), Integer).ToString("000")
                    End If
                End If
            Next

            '==============================================================================
            ' DMDataLinesテーブルを再作成する
            '==============================================================================

            PS_SETSTATUS(0, "テーブル作成(DMDataLines)")
            WiBackField += 1
            Me.labelBackup.Text = "項目設定保存処理中  (" & WiBackField.ToString & "/" & tBackAllField.ToString & ")"
            ' Tenth stage: the detail data table.
            Me.labelFileName.Text = "テーブル作成(DMDataLines)"
            Me.Refresh()

            If PF_TABLEEXISTS("Old_DMDataLines", giNM, Nothing, True) = True Then
                ' The prior detail backup is dropped so that the name can be reused.
                PD_SQLWORK = "Drop Table Old_DMDataLines"
                PF_EXECUTENONQUERY(PD_SQLWORK, giNM, True)
            End If

            ' The current detail rows are kept in Old_DMDataLines as the source of the copy below.
            PD_SQLWORK = "Select * Into Old_DMDataLines From DMDataLines"
            PF_EXECUTENONQUERY(PD_SQLWORK, giNM, True)

            PD_SQLWORK = "Drop Table DMDataLines"
            PF_EXECUTENONQUERY(PD_SQLWORK, giNM, True)

            ' Same column rules as the main tables, with L_No added after D_No.
            WsCreateSql = "CREATE TABLE DMDataLines (AutoNo INTEGER IDENTITY(1,1) PRIMARY KEY,D_No INTEGER,L_No INTEGER" & WsNewFields & ")"
            ' Each detail row carries D_No and L_No ahead of the detail field columns.
            PF_EXECUTENONQUERY(WsCreateSql, giNM, True)

            WsIndexSql = "CREATE INDEX D_No ON DMDataLines (D_No)"
            PF_EXECUTENONQUERY(WsIndexSql, giNM, True)

            ' L_No gets its own index next to D_No.
            WsIndexSql = "CREATE INDEX L_No ON DMDataLines (L_No)"
            PF_EXECUTENONQUERY(WsIndexSql, giNM, True)

            ' Rows are copied in D_No, then L_No order, so AutoNo follows that order. With old
            ' detail field 4 now numbered 2, F004 flows into F002.
            PD_SQLWORK = "INSERT INTO DMDataLines (D_No,L_No" & WsOldFields & ") Select D_No,L_No" & WsSelectOldFields & " From Old_DMDataLines ORDER BY D_No,L_No"
            PF_EXECUTENONQUERY(PD_SQLWORK, giNM, True)

            '==============================================================================
            ' DMDataLinesテーブルを再作成する
            '==============================================================================

            '==============================================================================
            ' テンポラリーテーブル(再発行)を作成する
            '==============================================================================
            PS_SETSTATUS(0, "テーブル作成(DWDataLines)")
            WiBackField += 1
            Me.labelBackup.Text = "項目設定保存処理中  (" & WiBackField.ToString & "/" & tBackAllField.ToString & ")"
            ' Eleventh stage: the detail work table.
            Me.labelFileName.Text = "テーブル作成(DWDataLines)"
            Me.Refresh()

            If PF_TABLEEXISTS("DWDataLines", giNM, Nothing, True) = True Then
                ' Dropped without a backup, so its rows are not kept.
                PD_SQLWORK = "Drop Table DWDataLines"
                PF_EXECUTENONQUERY(PD_SQLWORK, giNM, True)
            End If
            ' DWDataLines is like DWData with L_No added.
            WsCreateSql = "CREATE TABLE DWDataLines (AutoNo INTEGER IDENTITY(1,1) PRIMARY KEY,W_No INTEGER,D_No INTEGER,L_No INTEGER" & WsNewFields & ")"
            PF_EXECUTENONQUERY(WsCreateSql, giNM, True)

            WsIndexSql = "CREATE INDEX W_No ON DWDataLines (W_No)"
            PF_EXECUTENONQUERY(WsIndexSql, giNM, True)

            WsIndexSql = "CREATE INDEX D_No ON DWDataLines (D_No)"
            PF_EXECUTENONQUERY(WsIndexSql, giNM, True)

            WsIndexSql = "CREATE INDEX L_No ON DWDataLines (L_No)"
            PF_EXECUTENONQUERY(WsIndexSql, giNM, True)
            '==============================================================================
            ' テンポラリーテーブル(再発行)を作成する
            '==============================================================================

            '==============================================================================
            ' DHDataLinesテーブルを再作成する
            '==============================================================================
            PS_SETSTATUS(0, "テーブル作成(DHDataLines)")
            ' Twelfth stage: detail history. Only the labels change here.
            WiBackField += 1
            Me.labelBackup.Text = "項目設定保存処理中  (" & WiBackField.ToString & "/" & tBackAllField.ToString & ")"
            Me.labelFileName.Text = "テーブル作成(DHDataLines)"

            If PF_TABLEEXISTS("Old_DHDataLines", giNM, Nothing, True) = True Then
                PD_SQLWORK = "Drop Table Old_DHDataLines"
                PF_EXECUTENONQUERY(PD_SQLWORK, giNM, True)
            End If

            ' The current detail history rows are kept as the copy source.
            PD_SQLWORK = "Select * Into Old_DHDataLines From DHDataLines"
            PF_EXECUTENONQUERY(PD_SQLWORK, giNM, True)

            PD_SQLWORK = "Drop Table DHDataLines"
            PF_EXECUTENONQUERY(PD_SQLWORK, giNM, True)

            ' Unlike DHData, DHDataLines has no Print_Date column.
            WsCreateSql = "CREATE TABLE DHDataLines (AutoNo INTEGER IDENTITY(1,1) PRIMARY KEY,W_No INTEGER,D_No INTEGER,L_No INTEGER" & WsNewFields & ")"
            PF_EXECUTENONQUERY(WsCreateSql, giNM, True)

            WsIndexSql = "CREATE INDEX W_No ON DHDataLines (W_No)"
            PF_EXECUTENONQUERY(WsIndexSql, giNM, True)

            WsIndexSql = "CREATE INDEX D_No ON DHDataLines (D_No)"
            PF_EXECUTENONQUERY(WsIndexSql, giNM, True)

            WsIndexSql = "CREATE INDEX L_No ON DHDataLines (L_No)"
            PF_EXECUTENONQUERY(WsIndexSql, giNM, True)

            ' Rows are ordered by W_No, then L_No, matching the W_No order used for DHData.
            PD_SQLWORK = "INSERT INTO DHDataLines (W_No,D_No,L_No" & WsOldFields & ") Select W_No,D_No,L_No" & WsSelectOldFields & " From Old_DHDataLines ORDER BY W_No,L_No"
            PF_EXECUTENONQUERY(PD_SQLWORK, giNM, True)
            '==============================================================================
            ' DHDataLinesテーブルを再作成する
            '==============================================================================

            '==============================================================================
            ' テンポラリーテーブル(再発行)を作成する
            '==============================================================================
            PS_SETSTATUS(0, "テーブル作成(DRDataLines)")
            ' Thirteenth stage: DRDataLines.
            WiBackField += 1
            Me.labelBackup.Text = "項目設定保存処理中  (" & WiBackField.ToString & "/" & tBackAllField.ToString & ")"
            Me.labelFileName.Text = "テーブル作成(DRDataLines)"
            Me.Refresh()
            If PF_TABLEEXISTS("DRDataLines", giNM, Nothing, True) = True Then
                ' Dropped without a backup, so its rows are not kept.
                PD_SQLWORK = "Drop Table DRDataLines"
                PF_EXECUTENONQUERY(PD_SQLWORK, giNM, True)
            End If

            WsCreateSql = "CREATE TABLE DRDataLines (AutoNo INTEGER IDENTITY(1,1) PRIMARY KEY,W_No INTEGER,D_No INTEGER,L_No INTEGER" & WsNewFields & ")"
            PF_EXECUTENONQUERY(WsCreateSql, giNM, True)

            WsIndexSql = "CREATE INDEX W_No ON DRDataLines (W_No)"
            PF_EXECUTENONQUERY(WsIndexSql, giNM, True)

            WsIndexSql = "CREATE INDEX D_No ON DRDataLines (D_No)"
            PF_EXECUTENONQUERY(WsIndexSql, giNM, True)

            WsIndexSql = "CREATE INDEX L_No ON DRDataLines (L_No)"
            PF_EXECUTENONQUERY(WsIndexSql, giNM, True)
            '==============================================================================
            ' テンポラリーテーブル(再発行)を作成する
            '==============================================================================

            '==============================================================================
            ' テンポラリー(詳細データ)テーブルの作成
            '==============================================================================
            PS_SETSTATUS(0, "テーブル作成(DSDataLines)")
            ' Fourteenth stage: DSDataLines.
            WiBackField += 1
            Me.labelBackup.Text = "項目設定保存処理中  (" & WiBackField.ToString & "/" & tBackAllField.ToString & ")"
            Me.labelFileName.Text = "テーブル作成(DSDataLines)"
            Me.Refresh()
            If PF_TABLEEXISTS("DSDataLines", giNM, Nothing, True) = True Then
                PD_SQLWORK = "Drop Table DSDataLines"
                PF_EXECUTENONQUERY(PD_SQLWORK, giNM, True)
            End If
            ' Unlike DSData, DSDataLines gets no PrintCheck column.
            WsCreateSql = "CREATE TABLE DSDataLines (AutoNo INTEGER IDENTITY(1,1) PRIMARY KEY,W_No INTEGER,D_No INTEGER,L_No INTEGER" & WsNewFields & ")"
            PF_EXECUTENONQUERY(WsCreateSql, giNM, True)

            WsIndexSql = "CREATE INDEX W_No ON DSDataLines (W_No)"
            PF_EXECUTENONQUERY(WsIndexSql, giNM, True)

            WsIndexSql = "CREATE INDEX D_No ON DSDataLines (D_No)"
            PF_EXECUTENONQUERY(WsIndexSql, giNM, True)

            WsIndexSql = "CREATE INDEX L_No ON DSDataLines (L_No)"
            PF_EXECUTENONQUERY(WsIndexSql, giNM, True)
            '==============================================================================
            ' テンポラリー(詳細データ)テーブルの作成
            '==============================================================================

            '==============================================================================
            ' DYDataLines(更新明細データ)テーブルの新規作成
            '==============================================================================
            PS_SETSTATUS(0, "テーブル作成(DYDataLines)")
            ' Fifteenth stage, the last one counted.
            WiBackField += 1
            Me.labelBackup.Text = "項目設定保存処理中  (" & WiBackField.ToString & "/" & tBackAllField.ToString & ")"
            Me.labelFileName.Text = "テーブル作成(DYDataLines)"
            Me.Refresh()
            If PF_TABLEEXISTS("Old_DYDataLines", giNM, Nothing, True) = True Then
                PD_SQLWORK = "Drop Table Old_DYDataLines"
                PF_EXECUTENONQUERY(PD_SQLWORK, giNM, True)
            End If

            ' A backup is taken only when the table exists, as for DYData.
            If PF_TABLEEXISTS("DYDataLines", giNM, Nothing, True) = True Then
                PD_SQLWORK = "Select * Into Old_DYDataLines From DYDataLines"
                PF_EXECUTENONQUERY(PD_SQLWORK, giNM, True)

                PD_SQLWORK = "Drop Table DYDataLines"
                PF_EXECUTENONQUERY(PD_SQLWORK, giNM, True)
            End If
            ' After the fields, DYDataLines carries only Update_No. The date, text and check
            ' columns of DYData are absent here.
            WsCreateSql = "CREATE TABLE DYDataLines (AutoNo INTEGER IDENTITY(1,1) PRIMARY KEY,D_No INTEGER,L_No INTEGER" & WsNewFields & ",Update_No Integer Default 0)"
            PF_EXECUTENONQUERY(WsCreateSql, giNM, True)
            WsIndexSql = "CREATE INDEX D_No ON DYDataLines (D_No)"
            PF_EXECUTENONQUERY(WsIndexSql, giNM, True)
            WsIndexSql = "CREATE INDEX L_No ON DYDataLines (L_No)"
            PF_EXECUTENONQUERY(WsIndexSql, giNM, True)
            WsIndexSql = "CREATE INDEX Update_No ON DYDataLines (Update_No)"
            PF_EXECUTENONQUERY(WsIndexSql, giNM, True)

            If PF_TABLEEXISTS("Old_DYDataLines", giNM, Nothing, True) = True Then
                ' An empty backup leaves DYDataLines empty.
                If CInt(PF_EXECUTESCALAR("Select Count(AutoNo) As Cnt From Old_DYDataLines", giNM, True)) > 0 Then
                    ' Update_No is copied as stored for detail update rows.
                    PD_SQLWORK = "INSERT INTO DYDataLines (D_No,L_No" & WsOldFields & ",Update_No) Select D_No,L_No" & WsSelectOldFields & ",Update_No From Old_DYDataLines ORDER BY D_No,L_No"
                    PF_EXECUTENONQUERY(PD_SQLWORK, giNM, True)
                End If
            End If
            '==============================================================================
            ' DYDataLines(更新明細データ)テーブルの新規作成
            '==============================================================================

            '==============================================================================
            ' DigitDataLines(項目チェックデータ)
            '==============================================================================
            If PF_TABLEEXISTS("Old_DigitDataLines", giNM, Nothing, True) = True Then
                PD_SQLWORK = "Drop Table Old_DigitDataLines"
                PF_EXECUTENONQUERY(PD_SQLWORK, giNM, True)
            End If

            ' DigitDataLines follows the DigitData pattern, with L_No added.
            If PF_TABLEEXISTS("DigitDataLines", giNM, Nothing, True) = True Then
                PD_SQLWORK = "Select * Into Old_DigitDataLines From DigitDataLines"
                PF_EXECUTENONQUERY(PD_SQLWORK, giNM, True)
                PD_SQLWORK = "Drop Table DigitDataLines"
                PF_EXECUTENONQUERY(PD_SQLWORK, giNM, True)
            End If

            ' The table uses the all-text definitions built for the detail fields.
            WsCreateSql = "CREATE TABLE DigitDataLines (AutoNo INTEGER IDENTITY(1,1) PRIMARY KEY,D_No INTEGER,L_No INTEGER" & WsSelectFields & ")"
            PF_EXECUTENONQUERY(WsCreateSql, giNM, True)

            WsIndexSql = "CREATE INDEX D_No ON DigitDataLines (D_No)"
            PF_EXECUTENONQUERY(WsIndexSql, giNM, True)

            WsIndexSql = "CREATE INDEX L_No ON DigitDataLines (L_No)"
            PF_EXECUTENONQUERY(WsIndexSql, giNM, True)

            If PF_TABLEEXISTS("Old_DigitDataLines", giNM, Nothing, True) = True Then
                If CInt(PF_EXECUTESCALAR("Select Count(AutoNo) As Cnt From Old_DigitDataLines", giNM, True)) > 0 Then
                    ' The copy reuses the detail pairs, so a moved detail field keeps its text
                    ' under its new name.
                    PD_SQLWORK = "INSERT INTO DigitDataLines (D_No,L_No" & WsOldFields & ") Select D_No,L_No" _
                        & WsSelectOldFields & " From Old_DigitDataLines ORDER BY D_No,L_No"
                    PF_EXECUTENONQUERY(PD_SQLWORK, giNM, True)
                End If
            End If
        End If

        PS_SETSTATUS(0, "項目変更後処理(一覧表リセット)")
        Me.labelBackup.Text = "項目設定後処理中"
        Me.labelFileName.Text = "一覧表リセット"

        ' Saved list layouts are deleted only when sGridLayout is set.
        If PD_SYSTEM_SETTING.sGridLayout = True Then
            ' Delete * removes every row, and the table itself remains.
            PD_SQLWORK = "Delete * From SMGridLayout"
            PF_EXECUTENONQUERY(PD_SQLWORK, giNM, True)
        End If

        Application.DoEvents()

        ' Every remapping below goes through dvWork, a view over this full SMMask snapshot
        ' covering both main and detail fields. Filtering on F_OldNo finds where an old field
        ' number has moved. dsSMMask is reassigned for the layout tables further down, but dvWork
        ' keeps pointing at this table, so the lookups stay valid.
        PD_SQLWORK = "SELECT * FROM SMMask"
        daSMMask = New System.Data.OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
        dsSMMask = New System.Data.DataTable
        ' Only fields kept in this save have rows here. A removed field's old number matches no
        ' row, and each remapping below treats that as a deletion.
        daSMMask.Fill(dsSMMask)

        Dim WiNumStart As Integer
        Dim WiNumEnd As Integer
        Dim WiImgType As Integer
        Dim tbWork As String
        Dim tCntFs As String
        Dim tCntF As String
        Dim daSMKeisan As OleDbDataAdapter
        Dim tbSMKeisan As New DataTable
        ' DefaultView works over the same table. Setting RowFilter narrows dvWork to rows with one
        ' old number, and dvWork(0) is the first of them.
        Dim dvWork As DataView = dsSMMask.DefaultView()

        Dim Cb As OleDbCommandBuilder

        PS_SETSTATUS(0, "項目変更後処理(計算式更新)")
        Me.labelBackup.Text = "項目設定後処理中"
        Me.labelFileName.Text = "計算式更新"

        PD_SQLWORK = "Select * From SMKeisan"
        ' AddWithKey loads the table's primary key into the DataTable schema, which the PrimaryKey
        ' test below relies on.
        daSMKeisan = New OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
        daSMKeisan.MissingSchemaAction = MissingSchemaAction.AddWithKey
        daSMKeisan.Fill(tbSMKeisan)
        ' OleDbCommandBuilder can only generate update commands when the table has a primary key.
        ' A missing key is added on SumID, and the table is reloaded with AddWithKey so the key is
        ' picked up.
        If 0 = tbSMKeisan.PrimaryKey.Length Then
            tbSMKeisan.Dispose()
            daSMKeisan.Dispose()
            ' The key constraint is named SumID and placed on the SumID column.
            PD_SQLWORK = "ALTER TABLE SMKeisan ADD CONSTRAINT SumID PRIMARY KEY(SumID)"
            PF_EXECUTENONQUERY(PD_SQLWORK, giNM, True)
            PD_SQLWORK = "Select * From SMKeisan"
            daSMKeisan = New OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
            daSMKeisan.MissingSchemaAction = MissingSchemaAction.AddWithKey
            tbSMKeisan = New DataTable
            ' Reloading with AddWithKey picks up the new key.
            daSMKeisan.Fill(tbSMKeisan)
        End If

        ' An empty SMKeisan skips both the rewrite and the update.
        If 0 < tbSMKeisan.Rows.Count Then
            For WiKeyXCNT As Integer = 0 To tbSMKeisan.Rows.Count - 1
                ' Siki and Keka are each rewritten in place. A cleared one becomes DBNull.
                Dim tSikiWork As String = tbSMKeisan.Rows(WiKeyXCNT)("Siki").ToString
                ' A Null formula reads as an empty string, which equals Nothing, so such rows are
                ' skipped and stay Null.
                If Nothing <> tSikiWork Then
                    ' tbWork collects the rewritten formula. Nothing at the end means the formula
                    ' is dropped.
                    tbWork = Nothing
                    ' Rewrites each "[n]" from an old field number to the new one, padded to three
                    ' digits. With old field 5 now 3, "[5]*2" becomes "[003]*2". Any of the
                    ' following clears the whole formula to Null instead of leaving a stale
                    ' reference: an unclosed bracket, empty or non-numeric bracket text, a number
                    ' outside 1 to 200, or a field that no longer exists.
                    For WiKeyYCNT As Integer = 0 To tSikiWork.Length - 1
                        ' The formula is scanned one character at a time, and only "[" starts a
                        ' reference.
                        Select Case tSikiWork.Substring(WiKeyYCNT, 1)
                            Case "["
                                ' WiNumEnd is the length of the text between the brackets. When no
                                ' "]" follows, IndexOf returns -1 and the result is negative.
                                WiNumEnd = tSikiWork.IndexOf("]"c, WiKeyYCNT + 1) - WiKeyYCNT - 1
                                ' A formula ending in "[5" has no closing bracket and is cleared.
                                If WiNumEnd < 0 Then
                                    tbWork = Nothing
                                    Exit For
                                Else
                                    ' IsNumeric also accepts text such as "5.5". CInt rounds that
                                    ' to the even neighbour, 6, and field 6 is looked up.
                                    If IsNumeric(tSikiWork.Substring(WiKeyYCNT + 1, WiNumEnd)) Then
                                        WiNumStart = CInt(tSikiWork.Substring(WiKeyYCNT + 1, WiNumEnd))
                                        ' A zero, a negative number, or an old number above 200
                                        ' clears the formula.
                                        If WiNumStart < 1 Or 200 < WiNumStart Then
                                            tbWork = Nothing
                                            Exit For
                                        Else
                                            ' The filter matches on the field's old number.
                                            dvWork.RowFilter = "F_OldNo=" & CStr(WiNumStart)
                                            If dvWork.Count > 0 Then
                                                ' The replacement is always three digits, so "[5]"
                                                ' and "[005]" both become the same padded new
                                                ' number.
                                                tbWork &= "[" & DirectCast(dvWork(0)("F_NO"), Integer).ToString("000") & "]"
                                            Else
                                                tbWork = Nothing
                                                Exit For
                                            End If
                                        End If
                                    Else
                                        tbWork = Nothing
                                        Exit For
                                    End If
                                    ' Moves the cursor onto the closing bracket so the loop's own
                                    ' step lands just after it. For "[12]" at position 0, WiNumEnd
                                    ' is 2, the cursor goes to 3, and the next pass starts at 4.
                                    WiKeyYCNT += WiNumEnd + 1
                                End If
                            Case Else
                                ' Characters outside brackets, including a stray "]", are copied
                                ' unchanged.
                                tbWork &= tSikiWork.Substring(WiKeyYCNT, 1)
                        End Select
                    Next
                    If Nothing = tbWork Then
                        ' A cleared formula is stored as DBNull and not as an empty string.
                        tbSMKeisan.Rows(WiKeyXCNT)("Siki") = System.DBNull.Value
                    Else
                        tbSMKeisan.Rows(WiKeyXCNT)("Siki") = tbWork
                    End If
                End If
                ' Keka is loaded into the same working string and goes through an identical scan.
                tSikiWork = tbSMKeisan.Rows(WiKeyXCNT)("Keka").ToString
                If Nothing <> tbSMKeisan.Rows(WiKeyXCNT)("Keka").ToString Then
                    tbWork = Nothing
                    ' Same rewrite rules as for Siki, applied to Keka.
                    For WiKeyYCNT As Integer = 0 To tSikiWork.Length - 1
                        Select Case tSikiWork.Substring(WiKeyYCNT, 1)
                            Case "["
                                WiNumEnd = tSikiWork.IndexOf("]"c, WiKeyYCNT + 1) - WiKeyYCNT - 1
                                If WiNumEnd < 0 Then
                                    tbWork = Nothing
                                    Exit For
                                Else
                                    If IsNumeric(tSikiWork.Substring(WiKeyYCNT + 1, WiNumEnd)) Then
                                        WiNumStart = CInt(tSikiWork.Substring(WiKeyYCNT + 1, WiNumEnd))
                                        If WiNumStart < 1 Or 200 < WiNumStart Then
                                            tbWork = Nothing
                                            Exit For
                                        Else
                                            dvWork.RowFilter = "F_OldNo=" & CStr(WiNumStart)
                                            If dvWork.Count > 0 Then
                                                tbWork &= "[" & DirectCast(dvWork(0)("F_NO"), Integer).ToString("000") & "]"
                                            Else
                                                tbWork = Nothing
                                                Exit For
                                            End If
                                        End If
                                    Else
                                        tbWork = Nothing
                                        Exit For
                                    End If
                                    WiKeyYCNT += WiNumEnd + 1
                                End If
                            Case Else
                                tbWork &= tSikiWork.Substring(WiKeyYCNT, 1)
                        End Select
                    Next
                    ' Keka is written back with the same rule as Siki.
                    If Nothing = tbWork Then
                        tbSMKeisan.Rows(WiKeyXCNT)("Keka") = System.DBNull.Value
                    Else
                        tbSMKeisan.Rows(WiKeyXCNT)("Keka") = tbWork
                    End If
                End If
            Next
            ' EndEdit on the last row closes any edit still open there. Values set through the row
            ' indexer already mark their rows Modified for Update.
            tbSMKeisan.Rows(tbSMKeisan.Rows.Count - 1).EndEdit()
            ' The command builder derives UPDATE statements from the Select text and the primary
            ' key found or added above.
            Cb = New OleDbCommandBuilder(daSMKeisan)
            ' Update writes only the rows changed in the loop.
            daSMKeisan.Update(tbSMKeisan)
            Cb.Dispose()
        End If


        '==============================================================================
        ' SMKeisan(更新データ)
        '==============================================================================
        PD_DATATABLE_CALCU = New DataTable
        ' PD_DATATABLE_CALCU is replaced with a fresh load in SumID order, so the in-memory
        ' formulas carry the new field numbers.
        PD_SQLWORK = "Select * From SMKeisan Order By SumID"
        daSMKeisan = New OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
        daSMKeisan.Fill(PD_DATATABLE_CALCU)
        '==============================================================================
        ' SMKeisan(更新データ)
        '==============================================================================


        PS_SETSTATUS(0, "項目変更後処理(印刷レイアウト更新)")
        Me.labelBackup.Text = "項目設定後処理中"
        Me.labelFileName.Text = "印刷レイアウト更新"

        ' tbSMKeisan and daSMKeisan are reused for the list of print forms, since the SMKeisan
        ' data is no longer needed.
        PD_SQLWORK = "Select * From PPTable Order By FormNo"
        daSMKeisan = New OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
        daSMKeisan.MissingSchemaAction = MissingSchemaAction.AddWithKey
        tbSMKeisan = New DataTable
        daSMKeisan.Fill(tbSMKeisan)
        ' With no print forms, no PPImg table is read or cleaned.
        If 0 < tbSMKeisan.Rows.Count Then
            For WiKeyXCNT As Integer = 0 To tbSMKeisan.Rows.Count - 1
                ' Each print form keeps its items in a table named after FormNo padded to five
                ' digits: FormNo 12 reads PPImg00012. The cast requires FormNo to come back as
                ' Short.
                PD_SQLWORK = "Select * From PPImg" & DirectCast(tbSMKeisan.Rows(WiKeyXCNT)("FormNo"), Short).ToString("00000")
                daSMKeisan = New OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
                daSMKeisan.MissingSchemaAction = MissingSchemaAction.AddWithKey
                dsSMMask = New DataTable
                ' dsSMMask now holds one form's items, while dvWork still filters the SMMask
                ' snapshot.
                daSMKeisan.Fill(dsSMMask)
                ' Without a primary key the command builder cannot write changes back. An identity
                ' AutoNo is added when missing, made the key, and the table is reloaded.
                If 0 = dsSMMask.PrimaryKey.Length Then
                    ' blCell records whether an AutoNo column already exists.
                    Dim blCell As Boolean = False
                    For WiKeyYCNT As Integer = 0 To dsSMMask.Columns.Count - 1
                        If "AutoNo" = dsSMMask.Columns(WiKeyYCNT).ColumnName Then
                            blCell = True
                            Exit For
                        End If
                    Next
                    ' The table and the adapter are released before the ALTER statements change
                    ' the table.
                    dsSMMask.Dispose()
                    daSMKeisan.Dispose()
                    ' AutoNo is added only when the column is absent; the key constraint is added
                    ' either way.
                    If False = blCell Then
                        ' For FormNo 12 this alters PPImg00012.
                        PD_SQLWORK = "ALTER TABLE PPImg" & DirectCast(tbSMKeisan.Rows(WiKeyXCNT)("FormNo"), Short).ToString("00000") & " ADD COLUMN AutoNo INTEGER IDENTITY(1,1)"
                        PF_EXECUTENONQUERY(PD_SQLWORK, giNM, True)
                    End If
                    ' The key constraint is named AutoNo.
                    PD_SQLWORK = "ALTER TABLE PPImg" & DirectCast(tbSMKeisan.Rows(WiKeyXCNT)("FormNo"), Short).ToString("00000") & " ADD CONSTRAINT AutoNo PRIMARY KEY(AutoNo)"
                    PF_EXECUTENONQUERY(PD_SQLWORK, giNM, True)

                    PD_SQLWORK = "Select * From PPImg" & DirectCast(tbSMKeisan.Rows(WiKeyXCNT)("FormNo"), Short).ToString("00000")
                    daSMKeisan = New OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
                    daSMKeisan.MissingSchemaAction = MissingSchemaAction.AddWithKey
                    dsSMMask = New DataTable
                    ' The reload picks up the key, so the command builder can generate updates.
                    daSMKeisan.Fill(dsSMMask)
                End If
                ' A form with no items skips the rewrite but still reaches the delete below.
                If 0 < dsSMMask.Rows.Count Then
                    Dim WsWork As String
                    For WiKeyYCNT As Integer = 0 To dsSMMask.Rows.Count - 1
                        ' ImgType is read as text so that an empty value can be caught before
                        ' CInt.
                        WsWork = dsSMMask.Rows(WiKeyYCNT)("ImgType").ToString
                        ' ImgType -1 marks a row for deletion after the update. Empty types and
                        ' references to removed fields end up here.
                        If Nothing = WsWork Then
                            dsSMMask.Rows(WiKeyYCNT)("ImgType") = -1
                        Else
                            ' Non-empty ImgType text is converted with CInt, which needs a number.
                            WiImgType = CInt(WsWork)
                            Select Case WiImgType
                                ' These item types hold no field reference and are kept unchanged.
                                Case 0, 4, 5, 7, 11, 12
                                Case Else
                                    ' An item type that needs a field but has an empty ImgDataNo
                                    ' is marked for deletion.
                                    WsWork = dsSMMask.Rows(WiKeyYCNT)("ImgDataNo").ToString
                                    If Nothing = WsWork Then
                                        dsSMMask.Rows(WiKeyYCNT)("ImgType") = -1
                                    Else
                                        ' ImgDataNo from 1 to 200 is a plain field number and
                                        ' takes the new number and name. Values from 201 to 999
                                        ' and below 1 fall through unchanged.
                                        Select Case CInt(WsWork)
                                            Case 1 To 200
                                                WiNumStart = CInt(WsWork)
                                                dvWork.RowFilter = "F_OldNo=" & CStr(WiNumStart)
                                                If dvWork.Count > 0 Then
                                                    ' The item takes the field's new number and current
                                                    ' name, so a rename also shows in the layout.
                                                    dsSMMask.Rows(WiKeyYCNT)("ImgDataNo") = dvWork(0)("F_No")
                                                    dsSMMask.Rows(WiKeyYCNT)("ImgText") = dvWork(0)("F_Name")
                                                Else
                                                    dsSMMask.Rows(WiKeyYCNT)("ImgType") = -1
                                                    ' A removed field drops the item, and its ImgSiki is
                                                    ' not processed.
                                                    Continue For
                                                End If

                                                ' ImgSiki is examined only for items with a plain
                                                ' field number whose field still exists.
                                                tCntF = dsSMMask.Rows(WiKeyYCNT)("ImgSiki").ToString
                                                ' An empty ImgSiki is left as it is.
                                                If Nothing <> tCntF Then
                                                    ' Only the text after the "特殊" marker holds
                                                    ' references; the marker and everything before it
                                                    ' are kept. Inside, 0 and numbers above 499 are kept
                                                    ' but re-padded, 1 to 499 are remapped, and
                                                    ' non-numeric bracket text is copied verbatim. With
                                                    ' old field 7 now 4, "特殊[7]+[0]" becomes
                                                    ' "特殊[004]+[000]". A removed field or an unclosed
                                                    ' bracket clears ImgSiki but keeps the item.
                                                    If tCntF.Contains("特殊") Then
                                                        ' The +2 skips the two-character marker.
                                                        tCntFs = tCntF.Substring(tCntF.IndexOf("特殊") + 2)
                                                        ' tbWork here collects only the text after the
                                                        ' marker.
                                                        tbWork = Nothing
                                                        For WiKeyYCNT2 As Integer = 0 To tCntFs.Length - 1
                                                            If "[" = tCntFs.Substring(WiKeyYCNT2, 1) Then
                                                                ' The length between the brackets is worked out as
                                                                ' in the formula scan.
                                                                WiNumEnd = tCntFs.IndexOf("]"c, WiKeyYCNT2 + 1) - WiKeyYCNT2 - 1
                                                                If WiNumEnd < 0 Then
                                                                    tbWork = Nothing
                                                                    Exit For
                                                                Else
                                                                    If IsNumeric(tCntFs.Substring(WiKeyYCNT2 + 1, WiNumEnd)) Then
                                                                        WiNumStart = CInt(tCntFs.Substring(WiKeyYCNT2 + 1, WiNumEnd))
                                                                        Select Case WiNumStart
                                                                            Case 0, Is > 499
                                                                                ' "[0]" becomes "[000]", and "[512]" stays "[512]".
                                                                                tbWork &= "[" & WiNumStart.ToString("000") & "]"
                                                                            Case Else
                                                                                ' Numbers from 1 to 499 are looked up by old number.
                                                                                dvWork.RowFilter = "F_OldNo=" & CStr(WiNumStart)
                                                                                If dvWork.Count > 0 Then
                                                                                    tbWork &= "[" & DirectCast(dvWork(0)("F_No"), Integer).ToString("000") & "]"
                                                                                Else
                                                                                    ' The scan stops here, and ImgSiki is cleared below.
                                                                                    tbWork = Nothing
                                                                                    Exit For
                                                                                End If
                                                                        End Select
                                                                    Else
                                                                        ' Non-numeric bracket text is kept here, whereas in
                                                                        ' SMKeisan formulas it clears the formula.
                                                                        tbWork &= "[" & tCntFs.Substring(WiKeyYCNT2 + 1, WiNumEnd) & "]"
                                                                    End If
                                                                    WiKeyYCNT2 += WiNumEnd + 1
                                                                End If
                                                            Else
                                                                ' Characters outside brackets after the marker are
                                                                ' copied unchanged.
                                                                tbWork &= tCntFs.Substring(WiKeyYCNT2, 1)
                                                            End If
                                                        Next
                                                        If Nothing = tbWork Then
                                                            dsSMMask.Rows(WiKeyYCNT)("ImgSiki") = System.DBNull.Value
                                                        Else
                                                            ' With ImgSiki "A特殊[7]" and field 7 now numbered 4,
                                                            ' this writes "A特殊[004]".
                                                            dsSMMask.Rows(WiKeyYCNT)("ImgSiki") = tCntF.Substring(0, tCntF.IndexOf("特殊") + 2) & tbWork
                                                        End If
                                                    End If
                                                End If
                                            ' Values above 999 hold a field number in the
                                            ' thousands and a remainder below 1000: 7003 is field
                                            ' 7 with remainder 3. The item survives only if that
                                            ' field's F_Setting contains "外部" and ImgType Mod 10
                                            ' does not exceed the number of comma-separated
                                            ' entries in F_Setting. It is then renumbered, so with
                                            ' field 7 now 4, 7003 becomes 4003.
                                            Case Is > 999
                                                ' Integer division drops the remainder, so 7003 \
                                                ' 1000 is 7.
                                                WiNumStart = CInt(WsWork) \ 1000
                                                dvWork.RowFilter = "F_OldNo=" & CStr(WiNumStart)
                                                If dvWork.Count > 0 Then
                                                    ' The field's current F_Setting decides whether the
                                                    ' item survives.
                                                    tbWork = dvWork(0)("F_Setting").ToString
                                                    If Nothing = tbWork Then
                                                        dsSMMask.Rows(WiKeyYCNT)("ImgType") = -1
                                                    Else
                                                        ' Without the "外部" marker, the item is deleted.
                                                        If -1 = tbWork.IndexOf("外部") Then
                                                            dsSMMask.Rows(WiKeyYCNT)("ImgType") = -1
                                                        Else
                                                            ' ImgType 23 gives 3. An F_Setting split into three
                                                            ' comma-separated entries keeps the item, while one
                                                            ' with two entries deletes it.
                                                            WiImgType = WiImgType Mod 10
                                                            If WiImgType > tbWork.Split(","c).Length Then
                                                                dsSMMask.Rows(WiKeyYCNT)("ImgType") = -1
                                                            Else
                                                                ' The remainder below 1000 is carried over exactly.
                                                                dsSMMask.Rows(WiKeyYCNT)("ImgDataNo") = DirectCast(dvWork(0)("F_No"), Integer) * 1000 + CInt(WsWork) Mod 1000
                                                            End If
                                                        End If
                                                    End If
                                                Else
                                                    ' An old field number with no match deletes the
                                                    ' item.
                                                    dsSMMask.Rows(WiKeyYCNT)("ImgType") = -1
                                                End If
                                        End Select
                                    End If
                            End Select
                        End If
                    Next
                    ' The -1 marks must reach the table before the delete below can find them, so
                    ' the update runs first.
                    dsSMMask.Rows(dsSMMask.Rows.Count - 1).EndEdit()
                    ' The builder is tied to this form's adapter and its Select.
                    Cb = New OleDbCommandBuilder(daSMKeisan)
                    daSMKeisan.Update(dsSMMask)
                    Cb.Dispose()
                End If
                ' Runs for every form, including one with no items.
                PD_SQLWORK = "Delete * From PPImg" & DirectCast(tbSMKeisan.Rows(WiKeyXCNT)("FormNo"), Short).ToString("00000") & " Where ImgType=-1"
                ' Deletes every item marked -1 from this form's table.
                PF_EXECUTENONQUERY(PD_SQLWORK, giNM, True)
            Next
        End If

        PS_SETSTATUS(0, "項目変更後処理(リストレイアウト更新)")
        Me.labelBackup.Text = "項目設定後処理中"
        Me.labelFileName.Text = "リストレイアウト更新"

        ' List layouts follow the same rules as print layouts, with tables named PLImg plus the
        ' five-digit FormNo.
        PD_SQLWORK = "Select * From PLTable Order By FormNo"
        ' PLTable lists the list forms in FormNo order.
        daSMKeisan = New OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
        daSMKeisan.MissingSchemaAction = MissingSchemaAction.AddWithKey
        tbSMKeisan = New DataTable
        daSMKeisan.Fill(tbSMKeisan)
        If 0 < tbSMKeisan.Rows.Count Then
            For WiKeyXCNT As Integer = 0 To tbSMKeisan.Rows.Count - 1
                ' FormNo 3 reads PLImg00003.
                PD_SQLWORK = "Select * From PLImg" & DirectCast(tbSMKeisan.Rows(WiKeyXCNT)("FormNo"), Short).ToString("00000")
                daSMKeisan = New OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
                daSMKeisan.MissingSchemaAction = MissingSchemaAction.AddWithKey
                dsSMMask = New DataTable
                daSMKeisan.Fill(dsSMMask)
                ' The key is repaired the same way as for the print forms.
                If 0 = dsSMMask.PrimaryKey.Length Then
                    Dim blCell As Boolean = False
                    For WiKeyYCNT As Integer = 0 To dsSMMask.Columns.Count - 1
                        If "AutoNo" = dsSMMask.Columns(WiKeyYCNT).ColumnName Then
                            blCell = True
                            Exit For
                        End If
                    Next
                    dsSMMask.Dispose()
                    daSMKeisan.Dispose()
                    If False = blCell Then
                        PD_SQLWORK = "ALTER TABLE PLImg" & DirectCast(tbSMKeisan.Rows(WiKeyXCNT)("FormNo"), Short).ToString("00000") & " ADD COLUMN AutoNo INTEGER IDENTITY(1,1)"
                        PF_EXECUTENONQUERY(PD_SQLWORK, giNM, True)
                    End If
                    PD_SQLWORK = "ALTER TABLE PLImg" & DirectCast(tbSMKeisan.Rows(WiKeyXCNT)("FormNo"), Short).ToString("00000") & " ADD CONSTRAINT AutoNo PRIMARY KEY(AutoNo)"
                    PF_EXECUTENONQUERY(PD_SQLWORK, giNM, True)

                    PD_SQLWORK = "Select * From PLImg" & DirectCast(tbSMKeisan.Rows(WiKeyXCNT)("FormNo"), Short).ToString("00000")
                    daSMKeisan = New OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
                    daSMKeisan.MissingSchemaAction = MissingSchemaAction.AddWithKey
                    dsSMMask = New DataTable
                    daSMKeisan.Fill(dsSMMask)
                End If
                If 0 < dsSMMask.Rows.Count Then
                    Dim WsWork As String
                    For WiKeyYCNT As Integer = 0 To dsSMMask.Rows.Count - 1
                        ' Each item goes through the same type and number rules as a print item.
                        WsWork = dsSMMask.Rows(WiKeyYCNT)("ImgType").ToString
                        If Nothing = WsWork Then
                            dsSMMask.Rows(WiKeyYCNT)("ImgType") = -1
                        Else
                            WiImgType = CInt(WsWork)
                            Select Case WiImgType
                                Case 0, 4, 5, 7, 11, 12
                                Case Else
                                    WsWork = dsSMMask.Rows(WiKeyYCNT)("ImgDataNo").ToString
                                    If Nothing = WsWork Then
                                        dsSMMask.Rows(WiKeyYCNT)("ImgType") = -1
                                    Else
                                        Select Case CInt(WsWork)
                                            Case 1 To 200
                                                WiNumStart = CInt(WsWork)
                                                dvWork.RowFilter = "F_OldNo=" & CStr(WiNumStart)
                                                If dvWork.Count > 0 Then
                                                    ' ImgDataNo and ImgText take the field's new number
                                                    ' and name.
                                                    dsSMMask.Rows(WiKeyYCNT)("ImgDataNo") = dvWork(0)("F_No")
                                                    dsSMMask.Rows(WiKeyYCNT)("ImgText") = dvWork(0)("F_Name")
                                                Else
                                                    dsSMMask.Rows(WiKeyYCNT)("ImgType") = -1
                                                    Continue For
                                                End If

                                                tCntF = dsSMMask.Rows(WiKeyYCNT)("ImgSiki").ToString
                                                If Nothing <> tCntF Then
                                                    If tCntF.Contains("特殊") Then
                                                        ' Only the text after the marker is rewritten.
                                                        tCntFs = tCntF.Substring(tCntF.IndexOf("特殊") + 2)
                                                        tbWork = Nothing
                                                        For WiKeyYCNT2 As Integer = 0 To tCntFs.Length - 1
                                                            If "[" = tCntFs.Substring(WiKeyYCNT2, 1) Then
                                                                WiNumEnd = tCntFs.IndexOf("]"c, WiKeyYCNT2 + 1) - WiKeyYCNT2 - 1
                                                                If WiNumEnd < 0 Then
                                                                    tbWork = Nothing
                                                                    Exit For
                                                                Else
                                                                    If IsNumeric(tCntFs.Substring(WiKeyYCNT2 + 1, WiNumEnd)) Then
                                                                        WiNumStart = CInt(tCntFs.Substring(WiKeyYCNT2 + 1, WiNumEnd))
                                                                        Select Case WiNumStart
                                                                            Case 0, Is > 499
                                                                                tbWork &= "[" & WiNumStart.ToString("000") & "]"
                                                                            Case Else
                                                                                dvWork.RowFilter = "F_OldNo=" & CStr(WiNumStart)
                                                                                If dvWork.Count > 0 Then
                                                                                    tbWork &= "[" & DirectCast(dvWork(0)("F_No"), Integer).ToString("000") & "]"
                                                                                Else
                                                                                    tbWork = Nothing
                                                                                    Exit For
                                                                                End If
                                                                        End Select
                                                                    Else
                                                                        tbWork &= "[" & tCntFs.Substring(WiKeyYCNT2 + 1, WiNumEnd) & "]"
                                                                    End If
                                                                    WiKeyYCNT2 += WiNumEnd + 1
                                                                End If
                                                            Else
                                                                tbWork &= tCntFs.Substring(WiKeyYCNT2, 1)
                                                            End If
                                                        Next
                                                        If Nothing = tbWork Then
                                                            dsSMMask.Rows(WiKeyYCNT)("ImgSiki") = System.DBNull.Value
                                                        Else
                                                            dsSMMask.Rows(WiKeyYCNT)("ImgSiki") = tCntF.Substring(0, tCntF.IndexOf("特殊") + 2) & tbWork
                                                        End If
                                                    End If
                                                End If
                                            Case Is > 999
                                                ' The field number sits in the thousands, as for
                                                ' print items.
                                                WiNumStart = CInt(WsWork) \ 1000
                                                dvWork.RowFilter = "F_OldNo=" & CStr(WiNumStart)
                                                If dvWork.Count > 0 Then
                                                    tbWork = dvWork(0)("F_Setting").ToString
                                                    If Nothing = tbWork Then
                                                        dsSMMask.Rows(WiKeyYCNT)("ImgType") = -1
                                                    Else
                                                        If -1 = tbWork.IndexOf("外部") Then
                                                            dsSMMask.Rows(WiKeyYCNT)("ImgType") = -1
                                                        Else
                                                            WiImgType = WiImgType Mod 10
                                                            ' The Mod 10 value is compared with the number of
                                                            ' comma-separated entries in F_Setting.
                                                            If WiImgType > tbWork.Split(","c).Length Then
                                                                dsSMMask.Rows(WiKeyYCNT)("ImgType") = -1
                                                            Else
                                                                dsSMMask.Rows(WiKeyYCNT)("ImgDataNo") = DirectCast(dvWork(0)("F_No"), Integer) * 1000 + CInt(WsWork) Mod 1000
                                                            End If
                                                        End If
                                                    End If
                                                Else
                                                    dsSMMask.Rows(WiKeyYCNT)("ImgType") = -1
                                                End If
                                        End Select
                                    End If
                            End Select
                        End If
                    Next
                    dsSMMask.Rows(dsSMMask.Rows.Count - 1).EndEdit()
                    Cb = New OleDbCommandBuilder(daSMKeisan)
                    ' The -1 marks are saved first so that the delete below can find them.
                    daSMKeisan.Update(dsSMMask)
                    Cb.Dispose()
                End If
                PD_SQLWORK = "Delete * From PLImg" & DirectCast(tbSMKeisan.Rows(WiKeyXCNT)("FormNo"), Short).ToString("00000") & " Where ImgType=-1"
                ' Marked items are deleted from each list form's table.
                PF_EXECUTENONQUERY(PD_SQLWORK, giNM, True)
            Next
        End If
        ' SMCARDFORM is optional.
        If True = PF_TABLEEXISTS("SMCARDFORM", giNM, Nothing, True) Then
            PS_SETSTATUS(0, "項目変更後処理(カードフォーム設定更新)")
            Me.labelBackup.Text = "項目設定後処理中"
            Me.labelFileName.Text = "カードフォーム設定更新"

            ' Card form controls are read in CtlDataNo, then CtlType order.
            PD_SQLWORK = "Select * From SMCARDFORM Order By CtlDataNo,CtlType"
            daSMKeisan = New OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
            daSMKeisan.MissingSchemaAction = MissingSchemaAction.AddWithKey
            dsSMMask = New DataTable
            daSMKeisan.Fill(dsSMMask)
            ' Same key repair as for the layout tables.
            If 0 = dsSMMask.PrimaryKey.Length Then
                Dim blCell As Boolean = False
                For WiKeyYCNT As Integer = 0 To dsSMMask.Columns.Count - 1
                    If "AutoNo" = dsSMMask.Columns(WiKeyYCNT).ColumnName Then
                        blCell = True
                        Exit For
                    End If
                Next
                dsSMMask.Dispose()
                daSMKeisan.Dispose()
                If False = blCell Then
                    PD_SQLWORK = "ALTER TABLE SMCARDFORM ADD COLUMN AutoNo INTEGER IDENTITY(1,1)"
                    PF_EXECUTENONQUERY(PD_SQLWORK, giNM, True)
                End If
                PD_SQLWORK = "ALTER TABLE SMCARDFORM ADD CONSTRAINT AutoNo PRIMARY KEY(AutoNo)"
                PF_EXECUTENONQUERY(PD_SQLWORK, giNM, True)

                PD_SQLWORK = "Select * From SMCARDFORM Order By CtlDataNo,CtlType"
                daSMKeisan = New OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
                daSMKeisan.MissingSchemaAction = MissingSchemaAction.AddWithKey
                dsSMMask = New DataTable
                daSMKeisan.Fill(dsSMMask)
            End If
            ' With no controls there is nothing to update.
            If 0 < dsSMMask.Rows.Count Then
                For WiKeyXCNT As Integer = 0 To dsSMMask.Rows.Count - 1
                    ' An empty CtlDataNo is left untouched.
                    If Nothing = dsSMMask.Rows(WiKeyXCNT)("CtlDataNo").ToString Then
                    Else
                        ' A non-numeric CtlDataNo is left untouched.
                        If IsNumeric(dsSMMask.Rows(WiKeyXCNT)("CtlDataNo").ToString) Then
                            WiNumStart = CInt(dsSMMask.Rows(WiKeyXCNT)("CtlDataNo").ToString)
                            Select Case WiNumStart
                                ' Controls referring to fields 1 to 500 take the new number, name
                                ' and length from SMMask. A control whose field was removed keeps
                                ' its old number, and other values are left as they are.
                                Case 1 To 500
                                    ' CtlDataNo is converted again here, with the same result as
                                    ' above.
                                    WiNumStart = CInt(dsSMMask.Rows(WiKeyXCNT)("CtlDataNo").ToString)
                                    dvWork.RowFilter = "F_OldNo=" & CStr(WiNumStart)
                                    If dvWork.Count > 0 Then
                                        dsSMMask.Rows(WiKeyXCNT)("CtlDataNo") = dvWork(0)("F_No")
                                        dsSMMask.Rows(WiKeyXCNT)("CtlText") = dvWork(0)("F_Name")
                                        ' CtlMaxDigit takes F_Leng, so a length change also
                                        ' reaches the card form.
                                        dsSMMask.Rows(WiKeyXCNT)("CtlMaxDigit") = dvWork(0)("F_Leng")
                                    End If
                                ' Numbers outside 1 to 500 are kept as they are.
                                Case Else
                            End Select
                        End If
                    End If
                Next
                dsSMMask.Rows(dsSMMask.Rows.Count - 1).EndEdit()
                Cb = New OleDbCommandBuilder(daSMKeisan)
                ' All changed controls are written in one Update.
                daSMKeisan.Update(dsSMMask)
                Cb.Dispose()
            End If
        End If

        '(項目変更後処理(読込設定更新))

        PS_SETSTATUS(0, "項目変更後処理(読込設定更新)")
        Me.labelBackup.Text = "項目設定後処理中"
        Me.labelFileName.Text = "読込設定更新"

        ' Settings marked Skip are excluded, both the parent settings here and their column lists
        ' below.
        PD_SQLWORK = "Select * From SWInOut Where Not InOutName = 'Skip' Order By ID"
        Dim daSWInOut As New OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
        daSWInOut.MissingSchemaAction = MissingSchemaAction.AddWithKey
        Dim dsSWInOut As New DataTable
        daSWInOut.Fill(dsSWInOut)
        ' With no import settings, the list step is skipped.
        If 0 < dsSWInOut.Rows.Count Then
            Dim daKeep As OleDbDataAdapter
            ' An exception while loading or saving any list ends this step for the remaining lists
            ' without a message.
            Try

                Dim dtKeep As DataTable
                ' Each parent setting gets its own adapter and table in turn.
                For WiKeyXCNT As Integer = 0 To dsSWInOut.Rows.Count - 1
                    ' Each import setting's column list is read by its InOutNo, and Skip entries
                    ' are excluded here too.
                    PD_SQLWORK = "Select * From SWInOutList Where InOutNo =" & dsSWInOut.Rows(WiKeyXCNT)("InOutNo").ToString & " And Not InOutName = 'Skip' Order By ID"
                    daKeep = New OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
                    daKeep.MissingSchemaAction = MissingSchemaAction.AddWithKey
                    dtKeep = New DataTable
                    ' Only entries not already marked Skip are filled.
                    daKeep.Fill(dtKeep)
                    If 0 < dtKeep.Rows.Count Then
                        Try
                            ' The inner Try ends only this list's row loop when an exception
                            ' occurs.
                            For wiKeyXYCNT As Integer = 0 To dtKeep.Rows.Count - 1
                                ' InOutName holds a name such as "F012"; dropping the first
                                ' character gives the old number 12. Names that are not numeric
                                ' after the first character are left alone.
                                If IsNumeric(dtKeep.Rows(wiKeyXYCNT)("InOutName").ToString.Substring(1)) Then
                                    ' Integer.Parse is stricter than IsNumeric: "F12.5" passes the
                                    ' test above but throws here, and the inner Catch takes it. An
                                    ' empty InOutName makes Substring(1) throw as well.
                                    dvWork.RowFilter = "F_OldNo=" & CStr(Integer.Parse(dtKeep.Rows(wiKeyXYCNT)("InOutName").ToString.Substring(1)))
                                    If dvWork.Count > 0 Then
                                        ' The display text is kept when the parent setting's
                                        ' InOutFieldset is "Siki".
                                        If dsSWInOut.Rows(WiKeyXCNT)("InOutFieldset").ToString <> "Siki" Then
                                            ' Otherwise the display text takes the field's new
                                            ' name.
                                            dtKeep.Rows(wiKeyXYCNT)("InOutDsp") = dvWork(0)("F_Name")
                                        End If
                                        ' With old field 12 now 4, the name becomes "F004"; type
                                        ' and length follow the new SMMask row.
                                        dtKeep.Rows(wiKeyXYCNT)("InOutName") = "F" & Format(Int32.Parse(dvWork(0)("F_No").ToString), "000")
                                        ' InOutType takes the new F_Type text.
                                        dtKeep.Rows(wiKeyXYCNT)("InOutType") = dvWork(0)("F_Type")
                                        dtKeep.Rows(wiKeyXYCNT)("InOutLeng") = dvWork(0)("F_Leng")
                                    Else
                                        ' A removed field turns the entry into a Skip entry with
                                        ' display "×" and zero lines and length. Later saves then
                                        ' exclude it through the Skip filter.
                                        dtKeep.Rows(wiKeyXYCNT)("InOutDsp") = "×"
                                        dtKeep.Rows(wiKeyXYCNT)("InOutName") = "Skip"
                                        dtKeep.Rows(wiKeyXYCNT)("InOutType") = "Skip"
                                        dtKeep.Rows(wiKeyXYCNT)("InOutLines") = 0
                                        dtKeep.Rows(wiKeyXYCNT)("InOutLeng") = 0
                                    End If
                                End If
                            Next
                        Catch ex As Exception

                        End Try
                        ' An exception in the row loop ends that loop for this list only. Rows
                        ' changed before it are still saved here.
                        dtKeep.Rows(dtKeep.Rows.Count - 1).EndEdit()
                        ' The builder is tied to this list's adapter.
                        Cb = New OleDbCommandBuilder(daKeep)
                        ' Rows changed before any exception are written here.
                        daKeep.Update(dtKeep)
                        Cb.Dispose()
                    End If
                Next
            Catch ex As Exception

            End Try
        End If
        ' The InOutMatch column is optional. When present, its field name is remapped the same
        ' way.
        If True = basOledb.PF_TABLE_FIELDCHECK("SWInOut", "InOutMatch", 0, Nothing) Then
            ' Only settings with a non-empty InOutMatch are read.
            PD_SQLWORK = "Select * From SWInOut Where Not IsNull(InOutMatch) And Not InOutMatch = '' Order By ID"
            daSWInOut = New OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
            daSWInOut.MissingSchemaAction = MissingSchemaAction.AddWithKey
            dsSWInOut = New DataTable
            daSWInOut.Fill(dsSWInOut)
            If 0 < dsSWInOut.Rows.Count Then
                Try

                    For WiKeyXCNT As Integer = 0 To dsSWInOut.Rows.Count - 1
                        ' InOutMatch uses the same "F" plus number form as InOutName.
                        If IsNumeric(dsSWInOut.Rows(WiKeyXCNT)("InOutMatch").ToString.Substring(1)) Then
                            dvWork.RowFilter = "F_OldNo=" & CStr(Integer.Parse(dsSWInOut.Rows(WiKeyXCNT)("InOutMatch").ToString.Substring(1)))
                            If dvWork.Count > 0 Then
                                ' Old field 12, now numbered 4, gives "F004".
                                dsSWInOut.Rows(WiKeyXCNT)("InOutMatch") = "F" & Format(Int32.Parse(dvWork(0)("F_No").ToString), "000")
                            Else
                                ' A removed field clears InOutMatch.
                                dsSWInOut.Rows(WiKeyXCNT)("InOutMatch") = System.DBNull.Value
                            End If
                        End If
                    Next
                Catch ex As Exception

                End Try
                ' The update runs even after an exception ends the loop, writing the rows already
                ' changed.
                dsSWInOut.Rows(dsSWInOut.Rows.Count - 1).EndEdit()
                Cb = New OleDbCommandBuilder(daSWInOut)
                daSWInOut.Update(dsSWInOut)
                Cb.Dispose()
            End If
        End If

        ' MDBChangeの作成
        Call basMask.PF_SETMDBCHANGE(PD_SYSTEM_SETTING.sMdbName)

        ' The status text is cleared before the success message.
        PS_SETSTATUS(0, "")
        ' The Hit message is shown only after every write above.
        basXML.PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", "fSFset", "Function", "Item" & basXML.PF_XMLSTRING_INDEX("Save"), "MsgBox" & basXML.PF_XMLSTRING_INDEX("Hit"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)

        ' Jumps past the message labels.
        GoTo Goto_FieldSaveEnd

' Target of the string-length check.
Goto_FDataMsgOUT:
        ' Reached only from the checks before any write. The field's name is put in front of the
        ' message text.
        msgBoxData = basXML.PF_GETXMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", "fSFset", "Function", "Item" & basXML.PF_XMLSTRING_INDEX("Save"), "MsgBox" & basXML.PF_XMLSTRING_INDEX("DigitOut"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
        ' The message style and title come from the XML entry.
        MsgBox(WsKeyFieldName & msgBoxData.sMSGTEXT, msgBoxData.sMSGSTYLE, msgBoxData.sMSGTITLE)

        GoTo Goto_FieldSaveEnd

' The value check reports TypeOut with the field name.
Goto_FDataTypeMsgOUT:
        msgBoxData = basXML.PF_GETXMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", "fSFset", "Function", "Item" & basXML.PF_XMLSTRING_INDEX("Save"), "MsgBox" & basXML.PF_XMLSTRING_INDEX("TypeOut"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
        MsgBox(WsKeyFieldName & msgBoxData.sMSGTEXT, msgBoxData.sMSGSTYLE, msgBoxData.sMSGTITLE)

        GoTo Goto_FieldSaveEnd
' A default that fails its type test reports DefOut.
Goto_FDataDefMsgOUT:
        msgBoxData = basXML.PF_GETXMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", "fSFset", "Function", "Item" & basXML.PF_XMLSTRING_INDEX("Save"), "MsgBox" & basXML.PF_XMLSTRING_INDEX("DefOut"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
        MsgBox(WsKeyFieldName & msgBoxData.sMSGTEXT, msgBoxData.sMSGSTYLE, msgBoxData.sMSGTITLE)

        GoTo Goto_FieldSaveEnd

' The overlap message carries no field name.
Goto_OverlapMsgOUT:
        ' No GoTo follows, so control runs straight into the common end.
        basXML.PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", "fSFset", "Function", "Item" & basXML.PF_XMLSTRING_INDEX("Save"), "MsgBox" & basXML.PF_XMLSTRING_INDEX("Overlap"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
' Every path ends here, both after success and after each stopped check. The connection and the
' form are closed; a check that answered No keeps it, so that the field screen stays open.
Goto_FieldSaveEnd:
        ' Any exception during cleanup is swallowed, so the close cannot raise from here.
        Try
            PS_SETSTATUS(0, "")

            ' The connection is closed only when it is open.
            If PD_connection_DATA.State = ConnectionState.Open Then PD_connection_DATA.Close()

            ' Nothing in this method sets No on the length, type, default or overlap paths. Those
            ' paths and a full save end with OK, and only the three missing-value checks end with
            ' No.
            If Me.DialogResult <> System.Windows.Forms.DialogResult.No Then Me.DialogResult = System.Windows.Forms.DialogResult.OK
            ' This runs even when a missing-value check has already closed the form.
            Me.Close()
            Me.Dispose()
        Catch
            ' エラー時は何もせず終了
        End Try

    End Function

    ''' <summary>
    ''' Reads every non-null value of one column and tests each one, as text, against the target
    ''' type. Returns False at the first failing value. Returns True when every value passes, when
    ''' the column holds no non-empty value, or when sType is not one of the four tested types.
    ''' Table and column names are placed into the SQL as given.
    ''' </summary>
    Private Function SretFieldValuesOK(ByVal sTable As String, ByVal sField As String, ByVal sType As String) As Boolean
        Dim dTest As Double
        Dim dtTest As DateTime
        Dim bTest As Boolean
        ' dtValues holds only the selected column.
        Dim dtValues As New DataTable
        ' Using disposes the adapter. Fill leaves the shared connection in the state it found it.
        Using daValues As New OleDbDataAdapter("SELECT " & sField & " FROM " & sTable & " WHERE " & sField & " Is Not Null", PD_connection_DATA)
            daValues.Fill(dtValues)
        End Using
        For Each drValue As DataRow In dtValues.Rows
            ' A stored date comes back as a DateTime, and its ToString text is what TryParse reads
            ' back.
            Dim sValue As String = drValue(0).ToString
            ' Empty text values pass without a test.
            If sValue = "" Then Continue For
            Select Case sType
                Case "数値"
                    ' Double.TryParse uses the current culture, so "12.5" passes and "abc" stops
                    ' the check.
                    If Not Double.TryParse(sValue, dTest) Then Return False
                Case "日付", "日時"
                    ' Dates and date-times share one test.
                    If Not DateTime.TryParse(sValue, dtTest) Then Return False
                Case "チェック"
                    ' Stored text must read as "True" or "False", so a text value "1" fails.
                    If Not Boolean.TryParse(sValue, bTest) Then Return False
            End Select
        Next
        ' Reached only when no value failed.
        Return True
    End Function
End Class
