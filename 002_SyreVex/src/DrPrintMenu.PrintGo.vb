' Runs one print request from the print menu. It turns the typed or default form number into a row
' of the print-menu table and checks the required fields over the rows to be printed. For printer
' output it loads the saved printer settings, then resets the shared paging and numbering fields
' that the output routines read. After that it writes a file, or prints in a loop that can chain
' to follow-on forms. After each printed form it can add printed copies to quantities, stamp print
' date and count into the data tables and DMData, and record history. The file-output path skips
' all of these steps.
Imports System.Data.OleDb
Imports System.Drawing.Printing
Imports System.Windows.Forms
Imports System.Data.SqlClient
Imports VB = Microsoft.VisualBasic

Partial Public Class DrPrintMenu
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' ByPro picks which rows the required-field check scans, and in collated multi-record mode how
    ''' SPageEnd is worked out. BoFile sends the run to SFileOut, which skips the print loop, the
    ''' post-print updates and the return to the owner form. The prepared values reach the output
    ''' routines only through class and module fields, so these fields must all be set before
    ''' SFileOut or Preparetion runs.
    ''' </summary>
    Private Sub RetPrintGo(Optional BoFile As Boolean = False, Optional ByPro As Byte = 0)
        '印刷実行（印刷設定の出力区分と出力先で切り替える
        '0：この帳票の全レコード出力　
        '1：ページブレークから終了まで
        '2：選択(複数選択）分のレコード
        '
        ''印刷／プレビューなし
        If PD_SYSTEM_SETTING.sPreviewMenu = 0 Then If SPreview = True Then Return
        '
        Dim RetMsgBOXTYPE As PD_XML_MSGBOX_TYPE = New PD_XML_MSGBOX_TYPE
        ' Cleared on every run, so the quantity addition further down happens only if this run
        ' sets PD_PRINTAdd1 again.
        PD_PRINTAdd1 = ""
        Dim SFormstart As Boolean = False
        Dim PrinterName As String = Nothing
        Dim DriverData() As Byte = Nothing
        Dim SFormHistoryName As String = Nothing
        Dim FormLayoutFile As String = Nothing
        ' Assigning Nothing to an Integer gives 0. The real value is copied from SPrintPages once
        ' the copy count is known.
        Dim IntPPage As Integer = Nothing
        '戻り時チェック案件
        Dim IFNo As Integer = 0
        '番号指定の場合
        If TextFormNo.Text = "" Then
            ' An empty number box falls back to the first menu row's form number. CShort throws if
            ' the stored value is outside the Int16 range.
            IFNo = CShort(PD_DATATABLE_PRINTMENU.Rows(0)("FormNo"))
        Else
            ' Integer.Parse throws on text that is not numeric, so the box must hold digits only.
            IFNo = Integer.Parse(TextFormNo.Text)
        End If
        ' Stays -1 unless the loop below finds the number. The -1 later means "not found".
        Dim IRowIndex As Integer = -1
        ' IEnd_i is a shared loop bound reused all through this method, so it is reset before each
        ' loop that uses it.
        IEnd_i = PD_DATATABLE_PRINTMENU.Rows.Count - 1
        Dim DrWork As DataRow
        For I = 0 To IEnd_i
            ' A linear scan in which the first matching row wins. If two menu rows share a FormNo,
            ' the later one can never be reached by number.
            If IFNo = CShort(PD_DATATABLE_PRINTMENU.Rows(I)("FormNo")) Then
                IRowIndex = I
                Exit For
            End If
        Next
        ' An unknown number only shows a message; no fields change and nothing prints.
        If IRowIndex = -1 Then
            MsgBox("番号の指定が正しくありません", MsgBoxStyle.OkOnly)
        Else
            ' Moves the grid's current row to the matched form, so the grid and the number box
            ' show the same form. The cell is assigned only when the row differs.
            If IRowIndex <> GridFormList.CurrentRow.Index Then GridFormList.CurrentCell = GridFormList.Rows(IRowIndex).Cells(0)
            SFormNo = CShort(PD_DATATABLE_PRINTMENU.Rows(IRowIndex)("FormNo"))
            ' The printer setting number is the combo's text. Non-numeric text makes CInt throw.
            SSettingNo = CInt(ComboPrinter.Text)

            ' Applies only in collated mode over several records. Here SPageEnd must count whole
            ' collated groups plus a partial tail.
            If "Single" <> CS_Syori AndAlso SKushizashi Then
                Select Case ByPro
                    Case 0
                        ' Groups of SKumisu times SImpositionV times SImpositionH rows fill
                        ' SKumisu pages each. With SKumisu 3, V 1, H 2 and 14 rows: a group is 6
                        ' rows, floor(14/6) gives 2, so SPageEnd becomes 6 and 12 rows are
                        ' covered.
                        SPageEnd = CInt(SKumisu * Math.Floor(PD_DATATABLE_PRINT.Rows.Count / (SKumisu * SImpositionV * SImpositionH)))
                        '最終行をもう１頁-所要数分追加する
                        '区指定で枚数が半端の時、prurowsgroup.countで例えば3だった場合　PD_DATATABLE_PRINTが２行ならば
                        If SKumisu < PD_DATATABLE_PRINT.Rows.Count - CInt(SKumisu * Math.Floor(PD_DATATABLE_PRINT.Rows.Count / (SKumisu * SImpositionV * SImpositionH))) * SImpositionV * SImpositionH Then
                            ' Tail rows beyond the full groups (14 minus 12 gives 2 in the
                            ' example) add at most SKumisu pages. With 17 rows the tail is 5,
                            ' which is more than 3, so 3 pages are added and SPageEnd becomes 9.
                            SPageEnd += SKumisu
                        Else
                            ' A tail no larger than SKumisu adds one page per leftover row. In the
                            ' 14-row example 2 is added, so SPageEnd becomes 8.
                            SPageEnd += (PD_DATATABLE_PRINT.Rows.Count - CInt(SKumisu * Math.Floor(PD_DATATABLE_PRINT.Rows.Count / (SKumisu * SImpositionV * SImpositionH))) * SImpositionV * SImpositionH)
                        End If
                    Case 1
                        ' Order matters here. SPageEnd takes the old SIndexEnd plus one before
                        ' SIndexEnd is moved out to the last row of the print table.
                        SPageEnd = SIndexEnd + 1
                        SIndexEnd = PD_DATATABLE_PRINT.Rows.Count - 1
                    ' Selected-rows output leaves SPageEnd at whatever it already holds.
                    Case 2
                        'この帳票の選択行分のみ
                End Select
            End If
            '必須チェック
            If SListCheck = False Then
                ' The required check runs only outside list mode, and only when the form's
                ' Required column is neither DBNull nor empty.
                If Not System.DBNull.Value Is PD_DATATABLE_PRINTMENU.Rows(IRowIndex)("Required") Then
                    If "" <> PD_DATATABLE_PRINTMENU.Rows(IRowIndex)("Required").ToString Then
                        ' Required holds field names separated by semicolons. Each name must be a
                        ' column of the print table.
                        Dim StrArrayRequired() As String = PD_DATATABLE_PRINTMENU(IRowIndex)("Required").ToString.Split(";")
                        Dim RequiredCheck As Integer = -1
                        If "Single" = CS_Syori Then
                            IEnd_i = StrArrayRequired.Length - 1
                            For I = 0 To IEnd_i
                                ' Single mode checks only the row at SSetIndex. In VB, comparing a
                                ' string with Nothing treats Nothing as "", so both DBNull and
                                ' empty values count as missing.
                                If Nothing = PD_DATATABLE_PRINT.Rows(SSetIndex)(StrArrayRequired(I)).ToString Then
                                    RequiredCheck = I
                                    Exit For
                                End If
                            Next

                            ' Only the first missing field is reported, because the loop above
                            ' stops at the first hit.
                            If RequiredCheck > -1 Then
                                Dim RequiredName As String
                                ' The field name is turned into a row of PD_DATATABLE_MASKALL by
                                ' dropping its first character and subtracting one. For example,
                                ' "F012" gives 12, which gives row 11, and that row's F_Name is
                                ' shown to the user.
                                RequiredName = PD_DATATABLE_MASKALL.Rows(Integer.Parse(StrArrayRequired(RequiredCheck).Substring(1)) - 1)("F_Name").ToString
                                RetMsgBOXTYPE = PF_GETXMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "MsgBox" & PF_XMLSTRING_INDEX("Required"))
                                ' The message text comes from the XML message file, with _FIELD_
                                ' replaced by the field's display name. Answering No stops the
                                ' run; any other answer goes on printing with the value missing.
                                If MsgBoxResult.No = MsgBox(RetMsgBOXTYPE.sMSGTEXT.Replace("_FIELD_", RequiredName), RetMsgBOXTYPE.sMSGSTYLE, RetMsgBOXTYPE.sMSGTITLE) Then
                                    Exit Sub
                                End If
                            End If
                        Else
                            Select Case ByPro
                                Case 0
                                    ' If building or running the filter throws, the scan ends
                                    ' silently. RequiredCheck then keeps whatever index it held,
                                    ' -1 if nothing was found.
                                    Try
                                        IEnd_i = StrArrayRequired.Length - 1
                                        For I = 0 To IEnd_i
                                            ' DataTable.Select with a filter such as "F012 Is Null
                                            ' Or F012 = ''" returns the rows where the field is
                                            ' missing. Any row returned flags the field.
                                            If 0 <> PD_DATATABLE_PRINT.Select(StrArrayRequired(I) & " Is Null Or " & StrArrayRequired(I) & " = ''").Length Then
                                                RequiredCheck = I
                                                Exit For
                                            End If
                                        Next
                                    Catch ex As Exception

                                    End Try

                                Case 1
                                    ' The scan covers SIndexStart up to the smaller of the last
                                    ' row and SIndexEnd, so an SIndexEnd past the table cannot
                                    ' index out of range.
                                    Dim iPrintRowIndex As Integer = PD_DATATABLE_PRINT.Rows.Count - 1
                                    If SKushizashi = False Then
                                        If iPrintRowIndex > SIndexEnd Then
                                            iPrintRowIndex = SIndexEnd
                                        End If
                                        IEnd_i = StrArrayRequired.Length - 1
                                        For I = 0 To IEnd_i
                                            For II = SIndexStart To iPrintRowIndex
                                                ' Exit For leaves only the inner row loop, and the
                                                ' outer loop goes on to the next field.
                                                ' RequiredCheck therefore ends up holding the last
                                                ' required field found empty, not the first.
                                                If Nothing = PD_DATATABLE_PRINT.Rows(II)(StrArrayRequired(I)).ToString Then
                                                    RequiredCheck = I
                                                    Exit For
                                                End If
                                            Next
                                        Next
                                    Else
                                        ' Collated mode does no required check here; it recomputes
                                        ' the page end instead. With SKumisu 3, V 1, H 2 and 14
                                        ' rows, ceil(14/6) gives 3, so the result is 9.
                                        Dim KohusuRowIndex As Integer = CInt(SKumisu * Math.Ceiling(PD_DATATABLE_PRINT.Rows.Count / (SKumisu * SImpositionV * SImpositionH)))
                                        ' On this path the collated step earlier has already set
                                        ' SIndexEnd to the last row, so this test holds and the
                                        ' rounded-up value replaces the earlier SIndexEnd plus
                                        ' one.
                                        If SIndexEnd + 1 = PD_DATATABLE_PRINT.Rows.Count Then
                                            SPageEnd = KohusuRowIndex
                                        Else
                                            SPageEnd = SIndexEnd
                                        End If
                                    End If

                                Case 2
                                    IEnd_i = StrArrayRequired.Length - 1
                                    For I = 0 To IEnd_i
                                        ' SArrayID holds the print-table row indexes of the
                                        ' selected records, and only those rows are checked.
                                        IEnd_ii = SArrayID.Length - 1
                                        For II = 0 To IEnd_ii
                                            ' As in the range case, Exit For leaves only the row
                                            ' loop, so the last field found missing is the one
                                            ' reported.
                                            If Nothing = PD_DATATABLE_PRINT.Rows(SArrayID(II))(StrArrayRequired(I)).ToString Then
                                                RequiredCheck = I
                                                Exit For
                                            End If
                                        Next
                                    Next
                            End Select
                            If RequiredCheck > -1 Then
                                Dim RequiredName As String
                                ' Same lookup as in single mode: the field number after the first
                                ' character, minus one, indexes PD_DATATABLE_MASKALL for the
                                ' display name.
                                RequiredName = PD_DATATABLE_MASKALL.Rows(Integer.Parse(StrArrayRequired(RequiredCheck).Substring(1)) - 1)("F_Name").ToString
                                RetMsgBOXTYPE = PF_GETXMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "MsgBox" & PF_XMLSTRING_INDEX("Required"))
                                ' Answering No stops the run. Any other answer goes on without
                                ' filling the missing field.
                                If MsgBoxResult.No = MsgBox(RetMsgBOXTYPE.sMSGTEXT.Replace("_FIELD_", RequiredName), RetMsgBOXTYPE.sMSGSTYLE, RetMsgBOXTYPE.sMSGTITLE) Then
                                    Exit Sub
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            ' The menu row is kept in DrWork so the numbering, history and next-form settings
            ' below come from the same row.
            DrWork = PD_DATATABLE_PRINTMENU.Rows(IRowIndex)
            '出力先判定　True:プリンター等出力　False:コントロールバー等の指定場所
            If CBool(PD_DATATABLE_PRINTMENU.Rows(IRowIndex)("OutputPrinter")) Then
                '設定取得　SFormNo, SSettingNo
                Dim dtPrinterData As New DataTable
                If SListCheck Then
                    ' List mode reads its settings from PLPrinter and record mode from PPPrinter.
                    ' Both are keyed by form number and setting number.
                    PD_SQLWORK = "SELECT * FROM PLPrinter Where PFormNo=" & SFormNo.ToString & " And SettingNo=" & SSettingNo.ToString
                Else
                    PD_SQLWORK = "SELECT * FROM PPPrinter Where PFormNo=" & SFormNo.ToString & " And SettingNo=" & SSettingNo.ToString
                End If
                ' OleDbDataAdapter.Fill opens a closed connection itself and closes it again
                ' afterwards, so no explicit Open is needed here.
                Dim adpPrinter As New OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
                adpPrinter.Fill(dtPrinterData)
                If dtPrinterData.Rows.Count > 0 Then
                    ' An empty Kushizashi value is taken as "not collated" and skips the CBool
                    ' conversion, which would fail on DBNull.
                    If "" <> dtPrinterData.Rows(0)("Kushizashi").ToString Then
                        If CBool(dtPrinterData.Rows(0)("Kushizashi")) Then

                            ' A collated printer setting is allowed only when CS_Syori is "All".
                            ' Any other mode shows an error and stops after freeing the query
                            ' objects.
                            If "All" <> CS_Syori Then
                                PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function", "Item" & PF_XMLSTRING_INDEX("PrintGo"), "MsgBox" & PF_XMLSTRING_INDEX("ErrKushizashi"))
                                dtPrinterData.Dispose()
                                adpPrinter.Dispose()
                                Exit Sub
                            End If

                        End If
                    End If
                    ' Without a settings row, PrinterName stays Nothing, and the printer check
                    ' below receives that.
                    PrinterName = dtPrinterData.Rows(0)("PrinterName").ToString
                    ' DBNull gives an empty string from ToString, so the stored driver bytes are
                    ' copied only when the column has a value.
                    If dtPrinterData.Rows(0)("DriverData").ToString <> "" Then
                        DriverData = dtPrinterData.Rows(0)("DriverData")
                    End If
                End If
                '解放
                dtPrinterData.Dispose()
                adpPrinter.Dispose()
                'エラーチェック
                If False = PF_PRINTERCHECK(PrinterName) Then       'プリンタ名取得できない
                    PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "MsgBox" & PF_XMLSTRING_INDEX("PrinterNot"))
                    Exit Sub
                Else
                    ' When FPropetySize returns False, the user is asked whether to go on. No
                    ' stops the run; any other answer prints anyway.
                    If False = FPropetySize(DriverData, PrinterName) Then
                        ' Answering No here ends the run before any paging state is reset.
                        If MsgBoxResult.No = PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "MsgBox" & PF_XMLSTRING_INDEX("GoPropetySize")) Then
                            Exit Sub
                        End If
                    End If
                End If
            End If
            ' From here on, paging state is reset so that nothing from a previous print carries
            ' over into this one.
            SHeaderCheck = False
            SSectionSave = -1
            SListEndCheck = False
            ' Snapshots the rows whose AutoNo compares greater than '0', ordered by SListSort. The
            ' output routines walk this array.
            SRowsGroup = PD_DATATABLE_PRINT.Select("AutoNo>'0'", SListSort)
            ' All five group counters start at zero for a fresh run.
            SRowIndexGroup(0) = 0
            SRowIndexGroup(1) = 0
            SRowIndexGroup(2) = 0
            SRowIndexGroup(3) = 0
            SRowIndexGroup(4) = 0
            ' -1 means no row has been checked yet.
            SCheckIndex = -1
            '印刷枚数取得 
            If Nothing = TextPages.Text Then
                If "All" = CS_Syori Then
                    If Nothing = PD_SYSTEM_SETTING.sPrintPagesField Then
                        SPrintPages = 1
                    Else
                        ' A missing page-count value on the first row counts as one copy.
                        If Nothing = PD_DATATABLE_PRINT.Rows(0)(PD_SYSTEM_SETTING.sPrintPagesField).ToString Then
                            SPrintPages = 1
                        Else
                            ' CInt accepts numeric text and throws on anything else.
                            SPrintPages = CInt(PD_DATATABLE_PRINT.Rows(0)(PD_SYSTEM_SETTING.sPrintPagesField).ToString)
                        End If
                    End If
                Else
                    SPrintPages = 1
                End If
            Else
                ' Integer.Parse throws if the copies box holds non-numeric text.
                SPrintPages = Integer.Parse(TextPages.Text)
            End If
            ' The first form's copy count is kept here because SPrintPages can be reassigned when
            ' chaining. The MS0101 quantity addition uses this saved value.
            IntPPage = SPrintPages
            '連番開始ナンバー
            If Nothing = TextStart.Text Then
                ' An empty start box means numbering starts at 0.
                SPrintRenban = 0
            Else
                ' Integer.TryParse stores 0 when parsing fails, so bad text also starts numbering
                ' at 0.
                Integer.TryParse(TextStart.Text, SPrintRenban)
            End If
            '連番増分値
            If Nothing = TextStep.Text Then
                ' An empty step box gives a step of 0.
                SRenbanStep = 0
            Else
                ' As with the start value, text that does not parse gives a step of 0.
                Integer.TryParse(TextStep.Text, SRenbanStep)
            End If
            '仁寿コード設定
            SNnsCode = TextNinusiNo.Text
            '印刷進行管理緑注意  
            SPageData = 0
            ' The form's Renban column sets the starting number. An empty value becomes "000".
            SRenbanStart = DrWork("Renban").ToString
            If SRenbanStart = "" Then SRenbanStart = "000"
            ' The form name is used below for the document name, history fallback and messages.
            SFormName = DrWork("FormName").ToString
            ' List mode turns off history, chaining and the end check, so the loop below runs only
            ' once.
            If SListCheck Then
                '帳票連番
                SHistoryCheck = False
                ' A next-form number of 0 means no chaining, so the print loop ends after one
                ' pass.
                SNextFormNo = 0
                SNextMessage = False
                SEndCheck = False
            Else
                '帳票更新
                SHistoryCheck = CheckHistory.Checked
                'レイアウト
                'ひとまず共通を選択　３行目・・
                FormLayoutFile = PD_SYSTEM_SETTING.sPrintLayoutName
                ' The history is recorded under the form's UpdateName, or under the form name when
                ' UpdateName is empty.
                SFormHistoryName = DrWork("UpdateName").ToString
                If "" = SFormHistoryName Then
                    SFormHistoryName = SFormName
                End If
                '次画面
                If Nothing = DrWork("NextPrintNo").ToString Then
                    SNextFormNo = 0
                Else
                    ' CInt throws if NextPrintNo holds text that is not numeric.
                    SNextFormNo = CInt(DrWork("NextPrintNo"))                           '帳票番号設定
                End If
                ' A missing NextPrintCheck means the next form starts without asking the user.
                If Nothing = DrWork("NextPrintCheck").ToString Then
                    SNextMessage = False
                Else
                    SNextMessage = CBool(DrWork("NextPrintCheck"))                      '次実行メッセージ
                End If
            End If
            '
            If BoFile = True Then
                ' File output uses the state set above. The print loop, the stamping and the
                ' return-to-owner handling below are all skipped, so the menu stays open.
                SFileOut()
            Else
                '印刷
                SPrintOrPreview = True
                '
                Dim IPageCount As Long
                ' IPageCount is used only to decide whether a print job entry is logged. In "All"
                ' mode it is estimated from the data.
                If "All" = CS_Syori Then
                    If Nothing = PD_SYSTEM_SETTING.sPrintPagesField Then
                        ' Without a page-count field, each record counts as one page.
                        IPageCount = PD_DATATABLE_PRINT.Rows.Count
                    Else
                        IEnd_i = PD_DATATABLE_PRINT.Rows.Count - 1
                        For I = 0 To IEnd_i
                            ' An empty page count on a row counts as one page.
                            If Nothing = PD_DATATABLE_PRINT.Rows(I)(PD_SYSTEM_SETTING.sPrintPagesField).ToString Then
                                IPageCount += 1
                            Else
                                ' Long.Parse throws on a non-numeric page count.
                                IPageCount += Long.Parse(PD_DATATABLE_PRINT.Rows(I)(PD_SYSTEM_SETTING.sPrintPagesField).ToString)
                            End If
                            ' Only the first four rows are added up, because the only question is
                            ' whether the total goes past 3. For example, counts 1, 1, 1 and 2
                            ' give 5 by the fourth row.
                            If 3 = I Then
                                Exit For
                            End If
                        Next
                    End If
                Else
                    ' Outside "All" mode the copy count stands in as the page count.
                    IPageCount = SPrintPages
                End If
                ' Each pass prints one form. A chained next form re-enters through Continue Do,
                ' and otherwise the Exit Do at the bottom ends the loop.
                Do
                    '帳票連番
                    If CBool(PD_DATATABLE_PRINTMENU.Rows(IRowIndex)("OutputPrinter")) Then           '＞帳票情報ファイル　OutputPrinter = TRUE   
                        ' The print job is named with the form name and the application title.
                        SPrintDoc.DocumentName = SFormName & " [" & PD_APPTITLE & "]"
                        ' PS_PRINTJOBUP is called only for jobs of more than three pages, using
                        ' the estimate made above.
                        If 3 < IPageCount Then
                            PS_PRINTJOBUP(PrinterName, SFormName & " [" & PD_APPTITLE & "]", Now)
                        End If
                        ' Called only when the form's output goes to a printer. Other outputs skip
                        ' straight to the linked-form step.
                        Preparetion(True)
                    End If
                    '
                    '連結先
                    '連結先設定がある場合は画面最高の連結先として画面終了時に出力
                    If 0 < CInt(PD_DATATABLE_PRINTMENU.Rows(IRowIndex)("LinkageSetting")) Then                  '＞連結先設定値　ＯＫなら
                        ' CInt throws if LinkageSetting is DBNull, so the column must hold a
                        ' number.
                        SLinkageOut(CInt(PD_DATATABLE_PRINTMENU.Rows(IRowIndex)("LinkageSetting")))            '帳票連結先印刷５＞
                    End If
                    '
                    '（印刷系）ファンクションリターンに戻り値があれば・・
                    'frCardを引数としてもたせ＾＾；その関数内でセットする
                    'ワークテーブルのカレント行をもたせれば・数量加算（足算）
                    'のみ
                    '・・・とりあえずMS0101（ファンクションリターンに計算した件数が数量に）
                    ''書式設定と同時に行う
                    If "" <> PD_PRINTAdd1 Then
                        ' The quantity addition applies only when the caller's return code is
                        ' MS0101 and PD_PRINTAdd1 is not empty.
                        If PD_SYORI.sMenuRet = "MS0101" Then
                            ' The first character of PD_PRINTAdd1 is dropped before splitting on
                            ' commas. For example, ",F005,F007" gives the fields "F005" and
                            ' "F007".
                            Dim StrArrayField() As String = PD_PRINTAdd1.Substring(1).Split(",")
                            For I = 0 To StrArrayField.Length - 1
                                For II = CS_IndexStart To CS_IndexEnd
                                    ' Each work row from CS_IndexStart to CS_IndexEnd has the
                                    ' saved copy count added. For example, a quantity of 10 with 3
                                    ' copies becomes 13.
                                    PD_DATATABLE_WORK.Rows(II)(StrArrayField(I)) = CDbl(PD_DATATABLE_WORK.Rows(II)(StrArrayField(I))) + IntPPage
                                    Try
                                        If CS_OwnerName.ToString = "FRCard" Then
                                            ' The owner card's text box is found through
                                            ' PD_CARD_CONTROL, indexed by the number after the
                                            ' field's first character; "F005" gives entry 5. A
                                            ' missing control or a cast failure is caught, so the
                                            ' table update still stands.
                                            DirectCast(CS_OwnerForm.Controls(PD_CARD_CONTROL(CInt(StrArrayField(I).Substring(1))).sCONTROLNAME), TextBox).Text = PD_DATATABLE_WORK.Rows(II)(StrArrayField(I)).ToString
                                        Else
                                            ' For any owner other than FRCard, the owner is cast
                                            ' to FRLines and the text box is looked up on its
                                            ' CustomOwnerForm.
                                            DirectCast(DirectCast(CS_OwnerForm, FRLines).CustomOwnerForm.Controls(PD_CARD_CONTROL(CInt(StrArrayField(I).Substring(1))).sCONTROLNAME), TextBox).Text = PD_DATATABLE_WORK.Rows(II)(StrArrayField(I)).ToString
                                        End If
                                    Catch ex As Exception 'カンマで区切られる複数項目の項目に該当しない
                                        'ポストフィールドがカードにない場合!
                                    End Try
                                Next
                            Next
                            ' EndEdit on row 0 commits that row's pending edit before Update runs.
                            PD_DATATABLE_WORK.Rows(0).EndEdit()
                            ' The command builder generates the update commands that the adapter
                            ' uses in Update. It is disposed only after the update has run.
                            Dim dbc As New System.Data.OleDb.OleDbCommandBuilder(PD_adapter_WORK)
                            PD_adapter_WORK.Update(PD_DATATABLE_WORK)
                            dbc.Dispose()
                        End If
                    End If
                    '
                    '印刷日時フィールド
                    If PD_SYORI.sMenuRet <> "MS0301" Then
                        ' Stamping happens only if a print date field or a print count field is
                        ' configured.
                        If PD_SYSTEM_SETTING.sPrintDateField <> "" OrElse PD_SYSTEM_SETTING.sPrintTimesField <> "" Then                          '仕様管理台帳を使用して印刷　
                            '印刷日時・回数更新
                            Dim intPNo As Integer = 0               '印刷日時　更新なし
                            Dim strPTField As String = ""           '印刷回数　更新なし
                            Select Case PD_SYORI.sMenuRet                                                                       '＞印刷処理戻り値（PF_PRINT）
                                Case "MS0401"                                                                                   '＞仕様管理台帳
                                    If PD_SYSTEM_SETTING.sPrintDateField <> "" Then                                                 '＞印刷日時あり
                                        '印刷日時・回数アップデート
                                        intPNo = 1                                                                              '印刷日時　更新
                                        For I = CS_IndexStart To CS_IndexEnd                                        '＞（印刷した）現ワークテーブル全行
                                            ' Every row in the printed range gets the current time
                                            ' as its print date.
                                            PD_DATATABLE_DATA.Rows(I)(PD_SYSTEM_SETTING.sPrintDateField) = Now              '＜
                                        Next
                                    End If
                                    If PD_SYSTEM_SETTING.sPrintTimesField <> "" Then                                                '＞印刷回数あり
                                        ' Adding 2 gives 2 when only the count is stamped, or 3
                                        ' when the date was stamped too.
                                        intPNo = intPNo + 2                                                                     '印刷回数　更新
                                        strPTField = strPTField & PD_SYSTEM_SETTING.sPrintTimesField & " = IIF(IsNull([" & PD_SYSTEM_SETTING.sPrintTimesField & "]), 1, [" & PD_SYSTEM_SETTING.sPrintTimesField & "]) + 1"
                                        '
                                        For I = CS_IndexStart To CS_IndexEnd                                        '＞（印刷した）現ワークテーブル全行
                                            ' An empty print count starts at 1; otherwise it goes
                                            ' up by one, so 2 becomes 3.
                                            If "" = PD_DATATABLE_DATA.Rows(I)(PD_SYSTEM_SETTING.sPrintTimesField).ToString Then
                                                PD_DATATABLE_DATA.Rows(I)(PD_SYSTEM_SETTING.sPrintTimesField) = 1
                                            Else
                                                PD_DATATABLE_DATA.Rows(I)(PD_SYSTEM_SETTING.sPrintTimesField) = CDbl(PD_DATATABLE_DATA.Rows(I)(PD_SYSTEM_SETTING.sPrintTimesField)) + 1
                                            End If
                                        Next
                                    End If
                                    ' Row 0's pending edit is committed before the adapter writes
                                    ' all changed rows.
                                    PD_DATATABLE_DATA.Rows(0).EndEdit()
                                    ' The changes to PD_DATATABLE_DATA are written through
                                    ' PD_adapter_WORK, with commands built from that adapter.
                                    Dim ocd As New System.Data.OleDb.OleDbCommandBuilder(PD_adapter_WORK)
                                    PD_adapter_WORK.Update(PD_DATATABLE_DATA)
                                    ocd.Dispose()
                                ' Stamps the same way as MS0401, then also writes the new values
                                ' straight into DMData, one statement per row, keyed on D_No.
                                Case "MS0201"                                                                                   '＞発注書
                                    If PD_SYSTEM_SETTING.sPrintDateField <> "" Then                                                 '＞印刷日時あり
                                        '印刷日時・回数アップデート
                                        intPNo = intPNo + 1                                                                     '印刷日時　更新
                                        For I = CS_IndexStart To CS_IndexEnd                                        '＞（印刷した）現ワークテーブル全行
                                            PD_DATATABLE_DATA.Rows(I)(PD_SYSTEM_SETTING.sPrintDateField) = Now
                                        Next
                                    End If
                                    If PD_SYSTEM_SETTING.sPrintTimesField <> "" Then                                                '＞印刷回数あり
                                        intPNo = intPNo + 2                                                                     '印刷回数　更新
                                        For I = CS_IndexStart To CS_IndexEnd                                        '＞（印刷した）現ワークテーブル全行
                                            If "" = PD_DATATABLE_DATA.Rows(I)(PD_SYSTEM_SETTING.sPrintTimesField).ToString Then
                                                PD_DATATABLE_DATA.Rows(I)(PD_SYSTEM_SETTING.sPrintTimesField) = 1
                                            Else
                                                PD_DATATABLE_DATA.Rows(I)(PD_SYSTEM_SETTING.sPrintTimesField) = CDbl(PD_DATATABLE_DATA.Rows(I)(PD_SYSTEM_SETTING.sPrintTimesField)) + 1
                                            End If
                                        Next
                                    End If
                                    PD_DATATABLE_DATA.Rows(0).EndEdit()
                                    Dim ocd As New System.Data.OleDb.OleDbCommandBuilder(PD_adapter_WORK)
                                    PD_adapter_WORK.Update(PD_DATATABLE_DATA)
                                    ocd.Dispose()
                                    ' ExecuteNonQuery needs an open connection, so the connection
                                    ' is opened only if it is closed, and closed again afterwards
                                    ' only if it is open.
                                    If PD_connection_DATA.State = ConnectionState.Closed Then
                                        PD_connection_DATA.Open()
                                    End If
                                    Select Case intPNo
                                        Case 1
                                            For I = CS_IndexStart To CS_IndexEnd
                                                ' The date is written between # signs, which is the
                                                ' Access SQL date literal, using the DateTime's
                                                ' ToString in the current culture.
                                                PD_SQLWORK = "Update DMData Set " & PD_SYSTEM_SETTING.sPrintDateField & " = #" & PD_DATATABLE_DATA.Rows(I)(PD_SYSTEM_SETTING.sPrintDateField).ToString & "# Where D_No = " & PD_DATATABLE_DATA.Rows(I)("D_No").ToString
                                                PD_command_DATA.CommandText = PD_SQLWORK
                                                PD_command_DATA.ExecuteNonQuery()
                                            Next
                                        Case 2
                                            For I = CS_IndexStart To CS_IndexEnd
                                                ' The count is written as its plain text value,
                                                ' taken from the row that was just incremented.
                                                PD_SQLWORK = "Update DMData Set " & PD_SYSTEM_SETTING.sPrintTimesField & " = " & PD_DATATABLE_DATA.Rows(I)(PD_SYSTEM_SETTING.sPrintTimesField).ToString & " Where D_No = " & PD_DATATABLE_DATA.Rows(I)("D_No").ToString
                                                PD_command_DATA.CommandText = PD_SQLWORK
                                                PD_command_DATA.ExecuteNonQuery()
                                            Next
                                        Case 3
                                            For I = CS_IndexStart To CS_IndexEnd
                                                ' Both values are set in one statement when intPNo
                                                ' is 3.
                                                PD_SQLWORK = "Update DMData Set " & PD_SYSTEM_SETTING.sPrintDateField & " = #" & PD_DATATABLE_DATA.Rows(I)(PD_SYSTEM_SETTING.sPrintDateField).ToString & "#, " & PD_SYSTEM_SETTING.sPrintTimesField & " = " & PD_DATATABLE_DATA.Rows(I)(PD_SYSTEM_SETTING.sPrintTimesField).ToString & " Where D_No = " & PD_DATATABLE_DATA.Rows(I)("D_No").ToString
                                                PD_command_DATA.CommandText = PD_SQLWORK
                                                PD_command_DATA.ExecuteNonQuery()
                                            Next
                                    End Select
                                    If PD_connection_DATA.State = ConnectionState.Open Then
                                        PD_connection_DATA.Close()
                                    End If
                                ' For MS0101, the stamps go to PD_DATATABLE_WORK when there is no
                                ' reserve table. Otherwise they go to PD_DATATABLE_RESERVE through
                                ' its own adapter. In both cases DMData is then updated row by
                                ' row.
                                Case "MS0101"                                                                                       '＞見積書
                                    ''個数・入り数なら印刷件数をプラス
                                    If PD_DATATABLE_RESERVE Is Nothing Then                                                  '＞印刷日時・回数（処理後予定反映 ON　OFF）
                                        If PD_SYSTEM_SETTING.sPrintDateField <> "" Then                                                 '＞登録時見積印刷日時（ワークテーブル）
                                            intPNo = intPNo + 1
                                            For I = CS_IndexStart To CS_IndexEnd
                                                PD_DATATABLE_WORK.Rows(I)(PD_SYSTEM_SETTING.sPrintDateField) = Now               '発注日 '/発注済 A=1 
                                            Next
                                        End If                                                                                          '
                                        If PD_SYSTEM_SETTING.sPrintTimesField <> "" Then
                                            intPNo = intPNo + 2
                                            For I = CS_IndexStart To CS_IndexEnd                                        '＞（印刷した）現ワークテーブル全行
                                                ' An empty count starts at 1; otherwise the count
                                                ' goes up by one.
                                                If "" = PD_DATATABLE_WORK.Rows(I)(PD_SYSTEM_SETTING.sPrintTimesField).ToString Then
                                                    PD_DATATABLE_WORK.Rows(I)(PD_SYSTEM_SETTING.sPrintTimesField) = 1
                                                Else
                                                    PD_DATATABLE_WORK.Rows(I)(PD_SYSTEM_SETTING.sPrintTimesField) = CDbl(PD_DATATABLE_WORK.Rows(I)(PD_SYSTEM_SETTING.sPrintTimesField)) + 1
                                                End If
                                            Next
                                        End If
                                        ' The work table is written back through PD_adapter_WORK
                                        ' before DMData is updated.
                                        PD_DATATABLE_WORK.Rows(0).EndEdit()
                                        Dim ocd As New System.Data.OleDb.OleDbCommandBuilder(PD_adapter_WORK)
                                        PD_adapter_WORK.Update(PD_DATATABLE_WORK)
                                        ocd.Dispose()
                                        ' The connection is opened only for the row-by-row DMData
                                        ' updates below.
                                        If PD_connection_DATA.State = ConnectionState.Closed Then
                                            PD_connection_DATA.Open()
                                        End If
                                        Select Case intPNo
                                            Case 1
                                                For I = CS_IndexStart To CS_IndexEnd
                                                    ' Values come from the work table, so DMData gets
                                                    ' exactly what was just stamped there.
                                                    PD_SQLWORK = "Update DMData Set " & PD_SYSTEM_SETTING.sPrintDateField & " = #" & PD_DATATABLE_WORK.Rows(I)(PD_SYSTEM_SETTING.sPrintDateField).ToString & "# Where D_No = " & PD_DATATABLE_WORK.Rows(I)("D_No").ToString
                                                    PD_command_DATA.CommandText = PD_SQLWORK
                                                    PD_command_DATA.ExecuteNonQuery()
                                                Next
                                            Case 2
                                                For I = CS_IndexStart To CS_IndexEnd
                                                    PD_SQLWORK = "Update DMData Set " & PD_SYSTEM_SETTING.sPrintTimesField & " = " & PD_DATATABLE_WORK.Rows(I)(PD_SYSTEM_SETTING.sPrintTimesField).ToString & " Where D_No = " & PD_DATATABLE_WORK.Rows(I)("D_No").ToString
                                                    PD_command_DATA.CommandText = PD_SQLWORK
                                                    PD_command_DATA.ExecuteNonQuery()
                                                Next
                                            Case 3
                                                For I = CS_IndexStart To CS_IndexEnd
                                                    PD_SQLWORK = "Update DMData Set " & PD_SYSTEM_SETTING.sPrintDateField & " = #" & PD_DATATABLE_WORK.Rows(I)(PD_SYSTEM_SETTING.sPrintDateField).ToString & "#, " & PD_SYSTEM_SETTING.sPrintTimesField & " = " & PD_DATATABLE_WORK.Rows(I)(PD_SYSTEM_SETTING.sPrintTimesField).ToString & " Where D_No = " & PD_DATATABLE_WORK.Rows(I)("D_No").ToString
                                                    PD_command_DATA.CommandText = PD_SQLWORK
                                                    PD_command_DATA.ExecuteNonQuery()
                                                Next
                                        End Select
                                        ' The connection is closed only if it was left open.
                                        If PD_connection_DATA.State = ConnectionState.Open Then
                                            PD_connection_DATA.Close()
                                        End If
                                    Else
                                        ' The reserve branch mirrors the work branch, but it
                                        ' writes to PD_DATATABLE_RESERVE.
                                        If PD_SYSTEM_SETTING.sPrintDateField <> "" Then                                                 '＞登録時見積印刷日時（ワークテーブル）
                                            intPNo = intPNo + 1
                                            For I = CS_IndexStart To CS_IndexEnd
                                                PD_DATATABLE_RESERVE.Rows(I)(PD_SYSTEM_SETTING.sPrintDateField) = Now               '発注日 '/発注済 A=1 
                                            Next
                                        End If                                                                                          '
                                        If PD_SYSTEM_SETTING.sPrintTimesField <> "" Then
                                            intPNo = intPNo + 2
                                            For I = CS_IndexStart To CS_IndexEnd                                        '＞（印刷した）現ワークテーブル全行
                                                ' An empty count starts at 1; otherwise the count
                                                ' goes up by one.
                                                If "" = PD_DATATABLE_RESERVE.Rows(I)(PD_SYSTEM_SETTING.sPrintTimesField).ToString Then
                                                    PD_DATATABLE_RESERVE.Rows(I)(PD_SYSTEM_SETTING.sPrintTimesField) = 1
                                                Else
                                                    PD_DATATABLE_RESERVE.Rows(I)(PD_SYSTEM_SETTING.sPrintTimesField) = CDbl(PD_DATATABLE_RESERVE.Rows(I)(PD_SYSTEM_SETTING.sPrintTimesField)) + 1
                                                End If
                                            Next
                                        End If
                                        ' Row 0's pending edit is committed before
                                        ' PDADAPTER_RESERVE writes the changes.
                                        PD_DATATABLE_RESERVE.Rows(0).EndEdit()
                                        ' The builder is made on the reserve adapter, so its
                                        ' generated commands target the reserve table's source.
                                        Dim ocd As New System.Data.OleDb.OleDbCommandBuilder(PDADAPTER_RESERVE)
                                        PDADAPTER_RESERVE.Update(PD_DATATABLE_RESERVE)
                                        ocd.Dispose()
                                        If PD_connection_DATA.State = ConnectionState.Closed Then
                                            PD_connection_DATA.Open()
                                        End If
                                        Select Case intPNo
                                            Case 1
                                                For I = CS_IndexStart To CS_IndexEnd
                                                    ' DMData receives the reserve table's values for
                                                    ' each row in the printed range, keyed on D_No.
                                                    PD_SQLWORK = "Update DMData Set " & PD_SYSTEM_SETTING.sPrintDateField & " = #" & PD_DATATABLE_RESERVE.Rows(I)(PD_SYSTEM_SETTING.sPrintDateField).ToString & "# Where D_No = " & PD_DATATABLE_RESERVE.Rows(I)("D_No").ToString
                                                    PD_command_DATA.CommandText = PD_SQLWORK
                                                    PD_command_DATA.ExecuteNonQuery()
                                                Next
                                            Case 2
                                                For I = CS_IndexStart To CS_IndexEnd
                                                    PD_SQLWORK = "Update DMData Set " & PD_SYSTEM_SETTING.sPrintTimesField & " = " & PD_DATATABLE_RESERVE.Rows(I)(PD_SYSTEM_SETTING.sPrintTimesField).ToString & " Where D_No = " & PD_DATATABLE_RESERVE.Rows(I)("D_No").ToString
                                                    PD_command_DATA.CommandText = PD_SQLWORK
                                                    PD_command_DATA.ExecuteNonQuery()
                                                Next
                                            Case 3
                                                For I = CS_IndexStart To CS_IndexEnd
                                                    PD_SQLWORK = "Update DMData Set " & PD_SYSTEM_SETTING.sPrintDateField & " = #" & PD_DATATABLE_RESERVE.Rows(I)(PD_SYSTEM_SETTING.sPrintDateField).ToString & "#, " & PD_SYSTEM_SETTING.sPrintTimesField & " = " & PD_DATATABLE_RESERVE.Rows(I)(PD_SYSTEM_SETTING.sPrintTimesField).ToString & " Where D_No = " & PD_DATATABLE_RESERVE.Rows(I)("D_No").ToString
                                                    PD_command_DATA.CommandText = PD_SQLWORK
                                                    PD_command_DATA.ExecuteNonQuery()
                                                Next
                                        End Select
                                        ' The connection is closed again after the reserve-side
                                        ' DMData updates.
                                        If PD_connection_DATA.State = ConnectionState.Open Then
                                            PD_connection_DATA.Close()
                                        End If
                                    End If
                                ' Other return codes change no data table here. The print table
                                ' below is still stamped.
                                Case Else
                            End Select
                            '
                            If PD_SYSTEM_SETTING.sPrintDateField <> "" Then                                                             '実印刷日・送信日　登録時も
                                ' Here the print date is stored as Now.ToString text, while the
                                ' data tables above received a DateTime value.
                                For I = CS_IndexStart To CS_IndexEnd
                                    PD_DATATABLE_PRINT.Rows(I)(PD_SYSTEM_SETTING.sPrintDateField) = Now.ToString                                 '＞印刷日時更新（画面値　戻り後　登録書き込み）
                                Next
                            End If
                            If PD_SYSTEM_SETTING.sPrintTimesField <> "" Then
                                ' The print table's count is incremented separately, in the same
                                ' way: an empty value becomes 1, otherwise the count goes up by
                                ' one.
                                For I = CS_IndexStart To CS_IndexEnd
                                    If "" = PD_DATATABLE_PRINT.Rows(I)(PD_SYSTEM_SETTING.sPrintTimesField).ToString Then
                                        PD_DATATABLE_PRINT.Rows(I)(PD_SYSTEM_SETTING.sPrintTimesField) = 1
                                    Else
                                        PD_DATATABLE_PRINT.Rows(I)(PD_SYSTEM_SETTING.sPrintTimesField) = CDbl(PD_DATATABLE_PRINT.Rows(I)(PD_SYSTEM_SETTING.sPrintTimesField)) + 1
                                    End If
                                Next
                            End If
                            ' Only an FRCard owner has its on-screen date and count boxes
                            ' refreshed from the current row.
                            If "FRCard" = CS_OwnerName Then
                                For Each NewControl As Control In CS_OwnerForm.Controls               '＞プロパティーコントロールDirectCst(ctl,プロパティーコントロール）
                                    Dim cb As CS_MaxByteTextBox
                                    If TypeOf NewControl Is CS_MaxByteTextBox Then
                                        cb = DirectCast(NewControl, CS_MaxByteTextBox)
                                        ' The control's Tag indexes PD_CARD_CONTROL, and the data
                                        ' number is formatted as "F" plus three digits. For
                                        ' example, 7 becomes "F007", which is then compared with
                                        ' the configured field names.
                                        Dim Fnnn As String = "F" & Format(PD_CARD_CONTROL(Integer.Parse(cb.Tag.ToString)).sDATANO, "000")                     '＞データ№取得
                                        With cb
                                            Select Case Fnnn
                                                Case PD_SYSTEM_SETTING.sPrintDateField
                                                    ' The text comes from the print-table row at
                                                    ' PD_SYORI.sCurrentRow, not from the whole printed
                                                    ' range.
                                                    .Text = PD_DATATABLE_PRINT(PD_SYORI.sCurrentRow)(PD_SYSTEM_SETTING.sPrintDateField).ToString                       '＞初期値セット
                                                Case PD_SYSTEM_SETTING.sPrintTimesField
                                                    .Text = PD_DATATABLE_PRINT(PD_SYORI.sCurrentRow)(PD_SYSTEM_SETTING.sPrintTimesField).ToString
                                                Case Else

                                            End Select
                                        End With
                                    End If
                                Next
                            End If
                        End If
                    End If
                    '履歴更新
                    If SHistoryCheck Then SHistoryRec(SFormHistoryName, FormLayoutFile)             '＞帳票印刷履歴　（引数　スクリプト　Dcmd＆レイアウトファイル名
                    '帳票名次画面帳票名書き換え
                    If SEndCheck Then SNameCheck()                                                  '終わり？　はい：印刷連番　構造体へ
                    ' A non-zero next-form number starts the lookup of the chained form in the
                    ' menu table.
                    If SNextFormNo <> 0 Then        '＞Nextチェックなしなら次の帳票へ
                        '次の帳票番号のレコードを、番号選択　指定にして実行
                        IRowIndex = -1               '＞    帳票情報ファイル（DmForms)　キー（ATRNO）をデータ№＝次帳票№　で選択
                        For I = 0 To PD_DATATABLE_PRINTMENU.Rows.Count - 1
                            ' Rows with an empty FormNo are skipped, so the conversions below
                            ' never see DBNull.
                            If Nothing = PD_DATATABLE_PRINTMENU.Rows(I)("FormNo").ToString Then
                                Continue For
                            Else
                                Try
                                    ' CShort is tried first. For a value outside the Int16 range,
                                    ' such as 40000, it throws, and the Catch retries with CInt.
                                    If (SNextFormNo = CShort(PD_DATATABLE_PRINTMENU.Rows(I)("FormNo"))) Then                              '＞顧客番号一致なら
                                        'オートナンバーを保存し終了
                                        IRowIndex = I
                                        Exit For
                                    End If                  '＜
                                Catch ex As Exception
                                    If (SNextFormNo = CInt(PD_DATATABLE_PRINTMENU.Rows(I)("FormNo"))) Then                              '＞顧客番号一致なら
                                        'オートナンバーを保存し終了
                                        IRowIndex = I
                                        Exit For
                                    End If                  '＜

                                End Try
                            End If
                        Next
                        ' If the next form is not found, a message is shown and the loop then ends
                        ' through the Exit Do below.
                        If IRowIndex = -1 Then  ''見つからなければ
                            '取得失敗
                            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function", "Item" & PF_XMLSTRING_INDEX("PrintGo"), "MsgBox" & PF_XMLSTRING_INDEX("NextFormNothing"))
                        Else
                            ' The form number and name switch to the next form before the prompt,
                            ' so _NAME_ in the message shows the next form's name.
                            SFormNo = SNextFormNo
                            SFormName = PD_DATATABLE_PRINTMENU.Rows(IRowIndex)("FormName").ToString
                            If SNextMessage Then                                                    '＞メッセージあり
                                RetMsgBOXTYPE = PF_GETXMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function", "Item" & PF_XMLSTRING_INDEX("PrintGo"), "MsgBox" & PF_XMLSTRING_INDEX("NextFormRun"))
                                ' Answering No means SFormstart stays False, so the loop ends
                                ' after the values below are set.
                                If MsgBoxResult.No = MsgBox(RetMsgBOXTYPE.sMSGTEXT.Replace("_NAME_", SFormName), RetMsgBOXTYPE.sMSGSTYLE, RetMsgBOXTYPE.sMSGTITLE) Then
                                    SFormstart = False
                                Else
                                    SFormstart = True
                                End If
                            Else                                                                    '＞メッセージなしなら
                                SFormstart = True
                            End If
                            '
                            If SFormstart Then
                                '
                                '設定取得　SFormNo, SSettingNo
                                '
                                If PD_connection_DATA.State = ConnectionState.Closed Then PD_connection_DATA.Open()
                                '
                                If SListCheck Then
                                    ' The next form uses its default printer setting
                                    ' (DefaultCheck=True). When several rows match, only the first
                                    ' is used.
                                    PD_SQLWORK = "SELECT SettingNo,PrinterName FROM PLPrinter Where PFormNo=" & SFormNo.ToString & " And DefaultCheck=True"
                                Else
                                    PD_SQLWORK = "SELECT SettingNo,PrinterName FROM PPPrinter Where PFormNo=" & SFormNo.ToString & " And DefaultCheck=True"
                                End If
                                Dim adpPrinter As New OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
                                Dim dtPrinterData As New DataTable
                                adpPrinter.Fill(dtPrinterData)
                                If PD_connection_DATA.State = ConnectionState.Open Then PD_connection_DATA.Close()
                                '
                                If dtPrinterData.Rows.Count = 0 Then
                                    PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "MsgBox" & PF_XMLSTRING_INDEX("ErrPrinterSettingGet"))
                                    SFormstart = False
                                Else
                                    'エラーチェック                             'プリンタ名取得できない
                                    If False = PF_PRINTERCHECK(dtPrinterData.Rows(0)("PrinterName").ToString) Then
                                        PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "MsgBox" & PF_XMLSTRING_INDEX("PrinterNot"))
                                        SFormstart = False
                                    End If
                                    ' CInt throws if SettingNo is empty.
                                    SSettingNo = CInt(dtPrinterData.Rows(0)("SettingNo").ToString)
                                End If
                                '解放
                                dtPrinterData.Dispose()
                                adpPrinter.Dispose()
                            End If
                            ' Numbering restarts from the start box for every chained form; text
                            ' that does not parse gives 0.
                            Integer.TryParse(TextStart.Text, SPrintRenban)
                            ' Unlike the first form, an empty Renban here is not replaced with
                            ' "000".
                            SRenbanStart = PD_DATATABLE_PRINTMENU.Rows(IRowIndex)("Renban").ToString
                            ' An empty FormPcnt means one copy.
                            If Nothing = PD_DATATABLE_PRINTMENU.Rows(IRowIndex)("FormPcnt").ToString Then
                                SPrintPages = 1										'印刷者数
                            ElseIf "0" = PD_DATATABLE_PRINTMENU.Rows(IRowIndex)("FormPcnt").ToString Then
                                If Nothing = PD_SYSTEM_SETTING.sPrintPagesField Then
                                    'systempanel・・
                                Else
                                    If Nothing = PD_DATATABLE_PRINT.Rows(SSetIndex)(PD_SYSTEM_SETTING.sPrintPagesField).ToString Then
                                        SPrintPages = 1
                                    Else
                                        ' CInt throws on a non-numeric page count.
                                        SPrintPages = CInt(PD_DATATABLE_PRINT.Rows(SSetIndex)(PD_SYSTEM_SETTING.sPrintPagesField))
                                    End If
                                End If
                            Else
                                ' Any other FormPcnt value is used directly as the copy count.
                                SPrintPages = CInt(PD_DATATABLE_PRINTMENU.Rows(IRowIndex)("FormPcnt"))
                            End If
                            ' For chained forms, the FormUpdate column decides history recording,
                            ' not the check box.
                            SHistoryCheck = CBool(PD_DATATABLE_PRINTMENU.Rows(IRowIndex)("FormUpdate"))
                            ' The next form's own chain settings are loaded, so the chain
                            ' continues until it reaches a form with no NextPrintNo.
                            If Nothing = PD_DATATABLE_PRINTMENU.Rows(IRowIndex)("NextPrintNo").ToString Then
                                SNextFormNo = 0 '＞    帳票情報ファイル（DmForms)　キー（ATRNO）をデータ№を次の帳票№にセット
                            Else
                                SNextFormNo = CInt(PD_DATATABLE_PRINTMENU.Rows(IRowIndex)("NextPrintNo"))                           '帳票番号設定
                            End If
                            If Nothing = PD_DATATABLE_PRINTMENU.Rows(IRowIndex)("NextPrintCheck").ToString Then
                                SNextMessage = False
                            Else
                                SNextMessage = CBool(PD_DATATABLE_PRINTMENU.Rows(IRowIndex)("NextPrintCheck"))                      '次実行メッセージ
                            End If
                            ' Continue Do prints the next form with the updated fields.
                            ' PrinterName, DriverData and IPageCount keep the values worked out
                            ' for the first form.
                            If SFormstart Then Continue Do
                        End If
                    End If
                    ' The loop ends here when there is no next form, the lookup failed, the user
                    ' declined, or the printer settings could not be loaded.
                    Exit Do
                Loop
                '
                'データ戻し
                If CheckSearch.Checked Then
                    ' Tells the owner form to show the chosen data, according to its form type.
                    ' Owners other than these two only get CS_Search set.
                    Select Case CS_OwnerName                                                            '2017/10/2 START フォーム間移動実装
                        Case "FRCard"
                            DirectCast(CS_OwnerForm, FRCard).CustomSearch = True                        '選択したデータを表示
                        Case "FRLines"
                            DirectCast(CS_OwnerForm, FRLines).CustomSearch = True                       '選択したデータを表示
                    End Select                                                                          '2017/10/2 END
                    ' CS_Search is set before the menu closes, so the owner can read it after this
                    ' form has gone.
                    CS_Search = True
                    Me.Close()
                Else
                    ' Without a return to the owner, the menu stays open with the number box
                    ' selected, ready for the next form number.
                    TextFormNo.Focus()
                    TextFormNo.SelectAll()
                End If
            End If
        End If
    End Sub

End Class
