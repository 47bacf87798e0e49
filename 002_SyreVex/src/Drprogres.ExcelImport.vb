' Reads one worksheet of an Excel file through the ACE OLE DB provider and turns each sheet row
' into SQL insert statements for the work tables WInport (one header record per row) and
' WInportLines (one record per line slot). The layout rows in CustomDatatable drive the mapping.
' Cell values are checked by the layout's field type and length, and each problem is passed to
' Stextrec with a timestamped CSV check-file path. Each built statement is placed in
' PD_command_WORK and handed to SInsertRow. After all rows, duplicate keys inside the work table
' and against DMData are reported, the user may stop on type errors, and an Excel input run
' advances the number counters in SSSetting; the normal end and each early stop jump to PG_EXIT,
' which closes and disposes the form.
Imports System.IO
Imports System.IO.Compression

Partial Public Class Drprogres
    Inherits System.Windows.Forms.Form

#Region "部分　データ処理系"

    ''' <summary>
    ''' Runs the whole import in one pass: check the sheet against the layout, build and hand off
    ''' insert statements row by row, run the duplicate checks, then update counters. Per field, the
    ''' layout rows give FName, FType, FLeng, FDsp, FLine (0 for the header record, n for line slot
    ''' n) and OrderNo (1-based sheet column). The caller learns of a stop through CustomSet, which
    ''' several exits set to Stop_. The form closes itself at the normal end and at each GoTo exit.
    ''' </summary>
    Private Sub Sretgetexcel()

        ''エクセルファイル読込処理
        Dim iFCnt, iCnt, iROrder As Integer
        Dim iRowCnt, iColCnt, iFMAX, iFTBMAX As Integer
        Dim iAddcdno, iAddcdIX, iAddwkno As Integer
        Dim iFLine, iDataCols As Integer
        Dim iLength As Integer
        ' One values string per line slot, indexed by FLine - 1. It is sized from sLinesCount and
        ' rebuilt for every sheet row.
        Dim sTexts() As String
        ' Values string for the single WInport record of the current sheet row. It starts with the
        ' key and the optional work number.
        Dim sTextG As String
        ' Every cell of the current sheet row joined with commas. It is written to the check file
        ' once per failing row, so the original data can be seen next to its errors.
        Dim sTextL As String
        Dim sFL As String
        ' Both start as comma lists of target column names and become the "insert into ...
        ' (columns)" heads of the two statements. The values part is added per row.
        Dim sAddcdF As String
        Dim sAddcdB As String
        Dim sValue As String
        Dim sTxtValues As String
        Dim bInput As Boolean
        Dim bWNo As Boolean
        Dim bCell As Boolean = False
        Dim bNext As Boolean = False

        '2020/10/02 Excel取込内容チェック対応
        Dim iErrCnt As Integer
        ' iErrCnt keeps the index of the last sheet row whose raw line went to the check file, so
        ' a row with several bad fields logs its raw line only once. iFErrLine counts such rows
        ' and decides the type-error prompt at the end. Starting iErrCnt at -1 keeps it apart from
        ' any row index.
        Dim iFErrLine As Integer

        ' Holds one flag per line slot plus index 0, all False at the start; the array is passed
        ' to Sgetaddtbl and SGetAddRcd.
        Dim sFlgAryHn As Boolean()
        Dim sSQL As String
        ' Text handling mode taken from CustomSpaceCut and CustomDigitCut. 0 checks the byte
        ' length as is; 1 trims trailing spaces, then checks bytes; 2 cuts to FLeng characters
        ' without an error; 3 trims, then cuts.
        Dim iExt As Integer  '2020/10/02 Excel取込内容チェック対応
        ' rs and iFMatch end up holding the numbers of duplicate keys inside the file and of keys
        ' already in DMData. Either one being non-zero stops the import.
        Dim rs As Integer
        Dim iFMatch As Integer
        Dim bKOUSINCHECK As Boolean

        iCnt = 0
        iFCnt = 0
        iROrder = 0
        ' Counts of layout rows and line slots, minus one for 0-based loops. With sLinesCount 0,
        ' iFTBMAX is -1 and every per-line loop below runs zero times.
        iFMAX = CustomDatatable.Rows.Count - 1
        iFTBMAX = BasConst.PD_SYSTEM_SETTING.sLinesCount - 1
        sTexts = Nothing
        sAddcdF = ""
        sTextG = ""
        sAddcdB = ""

        Dim bCHK As Boolean = False
        ' bCHK becomes True as soon as any layout field goes to a line slot (FLine > 0). Only that
        ' fact is passed on to Sgetaddtbl.
        For iFCnt = 0 To iFMAX
            If CInt(CustomDatatable.Rows(iFCnt).Item("FLine")) > 0 Then
                bCHK = True
                Exit For
            End If
        Next

        Dim sErrDataName As String
        Dim sDataFolder As String
        Dim sExcelAllName As String
        Dim sExt As String
        Dim sConnect As String
        Dim sExcelshiteName As String
        Dim sHeader As String

        sErrDataName = CustomSetFileName

        sDataFolder = BasConst.PD_SYSTEM_SETTING.sDataFolder
        ' The check-file path is the data folder followed by "_ErrCheck", a timestamp to the
        ' second, and a leading part of the import file's name before its first dot. Because of
        ' the timestamp, each run writes a new file.
        sExcelAllName = sDataFolder & "_ErrCheck" & Now.ToString("yyyyMMddHHmmss") & System.IO.Path.GetFileName(sErrDataName).Substring(0, System.IO.Path.GetFileName(sErrDataName).IndexOf(".") - 1) & ".csv"

        sExt = ""
        ' The file extension picks the Excel dialect of the ACE provider: ".xlsx" uses "Excel 12.0
        ' Xml" and anything else uses "Excel 8.0". HDR=No makes the provider return the first
        ' sheet row as data, so a caption row is skipped later by CustomHeaderCheck and columns
        ' are reached by position only.
        If ".xlsx" = Microsoft.VisualBasic.Right(sErrDataName, 5) Then
            sExt = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source={0};Extended Properties=""Excel 12.0 Xml;HDR=No"""
        Else
            sExt = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source={0};Extended Properties=""Excel 8.0;HDR=No"""
        End If

        sConnect = ""
        sHeader = ""

        sExcelshiteName = CustomSetSheetName
        'エクセルの取り込み

        ' 最後に「$」マークが無い場合は追加する
        If "$" <> Microsoft.VisualBasic.Right(sExcelshiteName, 1) Then
            ' The provider names a worksheet table with a trailing "$", as in [Sheet1$]. A bare
            ' sheet name gets the "$" added so the Select below finds the sheet.
            sExcelshiteName &= "$"
        End If

        ' Using ties the Excel connection to this block. A GoTo PG_EXIT from inside still leaves
        ' through the Using, so the connection is disposed on those paths too.
        Using oConnectionE As New OleDb.OleDbConnection(String.Format(sExt, sErrDataName))

            ' The connection is opened before the adapter runs, so Fill uses it as it is and
            ' leaves it open until the Using ends.
            oConnectionE.Open()

            ' With HDR=No, "Select *" yields every used column of the sheet as a positional column
            ' of dsDataSet.
            Dim adapter As New System.Data.OleDb.OleDbDataAdapter("Select * From [" & sExcelshiteName & "]", oConnectionE)

            Dim dsDataSet As New DataTable()
            Try
                adapter.Fill(dsDataSet)
            Catch ex As Exception
                ' A read failure shows FileOpenErr and leaves at once. Unlike the empty-sheet and
                ' column-count exits, this path leaves CustomSet unchanged.
                Call basXML.PF_XMLMSGBOX(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "dRDataReadWrite", "MsgBox" & basXML.PF_XMLSTRING_INDEX("FileOpenErr"))
                GoTo PG_EXIT
            End Try

            'データテーブルにレコードがない場合
            If dsDataSet.Rows.Count = 0 Then
                ' An empty sheet stops the import: show a message, release the reader objects and
                ' set Stop_.
                Call basXML.PF_XMLMSGBOX(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "dRDataReadWrite", "MsgBox" & basXML.PF_XMLSTRING_INDEX("RecordNothing"))

                dsDataSet.Dispose()
                adapter.Dispose()
                oConnectionE.Dispose()
                CustomSet = clsdRProgres.CustomSet.Stop_
                GoTo PG_EXIT
            End If

            sFL = Nothing
            ' Column-count rule: outside "Siki" mode and with CustomFieldCut off, the layout must
            ' have exactly one row per sheet column. For example, 10 layout rows against 9 sheet
            ' columns is rejected with ColumnsErr. With CustomFieldCut on, fields past the last
            ' sheet column are skipped per row instead.
            If Customfieldset <> "Siki" Then
                If CustomFieldCut = False Then
                    If CustomDatatable.Rows.Count <> dsDataSet.Columns.Count Then
                        Call basXML.PF_XMLMSGBOX(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "dRDataReadWrite", "MsgBox" & basXML.PF_XMLSTRING_INDEX("ColumnsErr"))
                        dsDataSet.Dispose()
                        adapter.Dispose()
                        oConnectionE.Dispose()
                        CustomSet = clsdRProgres.CustomSet.Stop_
                        GoTo PG_EXIT
                    End If

                End If
            End If

            With CustomDatatable

                ' sLinesCheck switches on the line-table part of the import: building sTexts,
                ' inserting into WInportLines and reading that table's layout.
                bKOUSINCHECK = BasConst.PD_SYSTEM_SETTING.sLinesCheck
                ' sFlgAryHn always keeps at least one element so it can be passed on. With
                ' sLinesCount 3 it has slots 0..3, and sTexts gets 0..2, one per line slot.
                ReDim sFlgAryHn(0)
                If 0 < BasConst.PD_SYSTEM_SETTING.sLinesCount Then
                    ReDim sFlgAryHn(BasConst.PD_SYSTEM_SETTING.sLinesCount)
                    ReDim sTexts(iFTBMAX)
                    sFlgAryHn(0) = False
                    For iCnt = 1 To BasConst.PD_SYSTEM_SETTING.sLinesCount
                        sFlgAryHn(iCnt) = False
                    Next
                End If

                iExt = 0

                If CustomSpaceCut = True AndAlso CustomDigitCut = True Then
                    iExt = 3
                ElseIf CustomSpaceCut = True Then
                    iExt = 1
                ElseIf CustomDigitCut = True Then
                    iExt = 2
                End If

                ' Defaults before setup: no generated key (bWNo False), no key column (iAddcdIX
                ' -1) and no work number (bInput False).
                bWNo = False
                iAddcdno = 0
                iAddcdIX = -1

                bInput = False
                iAddwkno = 0
                iErrCnt = -1
                iFErrLine = 0
                rs = 0
                iFMatch = 0
                sTextL = Nothing
                ' The key and work-number settings used through the rest of the method are the
                ' values these variables hold after the Sgetaddtbl call that follows. That call
                ' also receives bCHK, the line flags and the line-check switch.
                iLength = 0

                '2024/01/29 制御コード取り込み連動
                Call Sgetaddtbl(bWNo, iAddcdno, iAddcdIX, iLength, bInput, iAddwkno, bCHK, sFlgAryHn, bKOUSINCHECK)

                ' Header column list: the third column of each layout row with FLine 0, in OrderNo
                ' order, skipping "Skip" entries. For example, fields A, B and C give "A,B,C" once
                ' the leading comma is removed.
                Dim row() As System.Data.DataRow = .Select("FLine = 0", "OrderNo")
                For Each row1 In row
                    '手入力のチェック
                    If "Skip" <> row1(2).ToString Then
                        sAddcdF = sAddcdF & "," & row1(2).ToString
                    End If
                Next

                ' Substring(1) drops the leading comma added by the join. When no header field
                ' exists, the list stays empty and no header insert head is built.
                If "" <> sAddcdF Then
                    sAddcdF = sAddcdF.Substring(1)
                End If

                ' Line column list: the same for fields with FLine <> 0, but each name is kept
                ' once, because every line slot is inserted with the same columns. Wrapping the
                ' list in commas makes IndexOf match whole names only. With ",a,b" so far, ",a,"
                ' is found and a second "a" is dropped, while "ab" would still be added.
                row = .Select("FLine <> 0", "OrderNo")
                For Each row1 In row
                    '手入力のチェック
                    If "Skip" <> row1(2).ToString Then
                        If -1 = (sAddcdB & ",").IndexOf("," & row1(2).ToString & ",") Then
                            sAddcdB = sAddcdB & "," & row1(2).ToString
                        End If
                    End If
                Next

                If "" <> sAddcdB Then
                    sAddcdB = sAddcdB.Substring(1)
                End If

                ' The header insert starts with D_No, plus W_No when work numbers are on. The
                ' values string later starts with the matching key and work number in the same
                ' order.
                If "" <> sAddcdF Then
                    If bInput = True Then
                        sAddcdF = "insert into WInport ( D_No, W_No, " & sAddcdF.Replace("D_No, ", "") & ") "
                    Else
                        sAddcdF = "insert into WInport ( D_No, " & sAddcdF.Replace("D_No, ", "") & ") "
                    End If
                End If

                ' Line inserts add L_No after the key (and W_No). This matches the "key, work
                ' number, line number" prefix put into each sTexts slot.
                If "" <> sAddcdB Then
                    If bInput = True Then
                        sAddcdB = "insert into WInportLines ( D_No, W_No, L_No, " & sAddcdB & " ) "
                    Else
                        sAddcdB = "insert into WInportLines ( D_No, L_No, " & sAddcdB & " ) "
                    End If
                End If

                'データーベースをオープン
                If BasConst.PD_connection_WORK.State = ConnectionState.Closed Then
                    BasConst.PD_connection_WORK.Open()
                End If
                If BasConst.PD_connection_DATA.State = ConnectionState.Closed Then
                    BasConst.PD_connection_DATA.Open()
                End If

                'ステータスバーに進捗状況を表示
                Me.progressBar1.Minimum = 1
                Me.progressBar1.Maximum = dsDataSet.Rows.Count
                Me.progressBar1.Value = 1
                Me.progressBar1.Visible = True

                Dim sErrLine As String
                Dim sErrBool As String
                Dim sErrDate As String
                Dim sErrNum As String
                Dim sErrElse As String
                Dim sErrIO As String
                Dim sErrDB As String

                ' The check-file messages are read once from the message XML before the loop, not
                ' once per error.
                sErrLine = basXML.PF_GETXMLSELECTNODES(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "dRDataReadWrite", "Function" & basXML.PF_XMLSTRING_INDEX("Input"), "Item" & basXML.PF_XMLSTRING_INDEX("Check"), "Message" & basXML.PF_XMLSTRING_INDEX("ErrLine")).InnerText
                sErrBool = basXML.PF_GETXMLSELECTNODES(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "dRDataReadWrite", "Function" & basXML.PF_XMLSTRING_INDEX("Input"), "Item" & basXML.PF_XMLSTRING_INDEX("Check"), "Message" & basXML.PF_XMLSTRING_INDEX("ErrBoolean")).InnerText
                sErrDate = basXML.PF_GETXMLSELECTNODES(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "dRDataReadWrite", "Function" & basXML.PF_XMLSTRING_INDEX("Input"), "Item" & basXML.PF_XMLSTRING_INDEX("Check"), "Message" & basXML.PF_XMLSTRING_INDEX("ErrDate")).InnerText
                sErrNum = basXML.PF_GETXMLSELECTNODES(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "dRDataReadWrite", "Function" & basXML.PF_XMLSTRING_INDEX("Input"), "Item" & basXML.PF_XMLSTRING_INDEX("Check"), "Message" & basXML.PF_XMLSTRING_INDEX("ErrNumeric")).InnerText
                sErrElse = basXML.PF_GETXMLSELECTNODES(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "dRDataReadWrite", "Function" & basXML.PF_XMLSTRING_INDEX("Input"), "Item" & basXML.PF_XMLSTRING_INDEX("Check"), "Message" & basXML.PF_XMLSTRING_INDEX("ErrElse")).InnerText
                sErrIO = basXML.PF_GETXMLSELECTNODES(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "dRDataReadWrite", "Function" & basXML.PF_XMLSTRING_INDEX("Input"), "Item" & basXML.PF_XMLSTRING_INDEX("Check"), "Message" & basXML.PF_XMLSTRING_INDEX("ErrInputOverlap")).InnerText  '入力データ重複
                sErrDB = basXML.PF_GETXMLSELECTNODES(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "dRDataReadWrite", "Function" & basXML.PF_XMLSTRING_INDEX("Input"), "Item" & basXML.PF_XMLSTRING_INDEX("Check"), "Message" & basXML.PF_XMLSTRING_INDEX("ErrMasterOverlap")).InnerText  'マスターから重複

                ' The counters are stepped back by one here because each row loop raises them
                ' before use. With iAddcdno 100 after setup, the first counted row gets 100.
                If bWNo = True Then
                    iAddcdno = iAddcdno - 1
                End If

                If bInput = True Then
                    iAddwkno = iAddwkno - 1
                End If

                '取込データ行数
                iFMAX = dsDataSet.Rows.Count - 1
                ' iFMAX is reused here for the sheet rows. iColCnt and iDataCols describe sheet
                ' columns, and iRowCnt describes the layout rows.
                iColCnt = dsDataSet.Columns.Count - 1
                'レイアウトテーブル行数
                iRowCnt = .Rows.Count - 1
                iDataCols = dsDataSet.Columns.Count

                ' Two row loops follow with the same per-field checks. In "Siki" mode a header
                ' field (FLine 0) takes its value from the expression in FDSP instead of the cell
                ' at OrderNo, and the column-count check above was not applied.
                If Customfieldset = "Siki" Then
                    For gCnt As Integer = 0 To iFMAX
                        'ヘッダー行無視の処理
                        If gCnt = 0 Then
                            ' With CustomHeaderCheck, the first sheet row is a caption row. It is
                            ' skipped before the counters move, so it uses no key or work number.
                            If CustomHeaderCheck = True Then
                                Continue For
                            End If
                        End If
                        sTextG = ""
                        ' sTexts is rebuilt for each row so line values never carry over from the
                        ' previous sheet row.
                        sTexts = New String(iFTBMAX) {}
                        ' DoEvents lets the form repaint and handle a cancel click. When S_CANCEL
                        ' is set, the method leaves through PG_EXIT without setting CustomSet.
                        Application.DoEvents()
                        If S_CANCEL Then
                            GoTo PG_EXIT
                        End If
                        Me.progressBar1.Value = gCnt + 1

                        ' The counters rise before the blank-line test, so a skipped blank row
                        ' still uses up a generated key and a work number.
                        If bWNo = True Then
                            iAddcdno = iAddcdno + 1
                        End If

                        If bInput = True Then
                            iAddwkno = iAddwkno + 1
                        End If

                        'レコードの空白行チェック
                        If CustomBlankLine = True Then
                            ' A row counts as blank when every cell's text is empty; comparing a
                            ' String with Nothing in VB is an empty-string compare. Blank rows are
                            ' dropped with Continue For, and other rows jump to PCheck. With
                            ' CustomBlankLine off, every row goes to PCheck.
                            For lno As Integer = 0 To iColCnt
                                If Nothing <> dsDataSet.Rows(gCnt)(lno).ToString Then GoTo PCheck
                            Next
                            Continue For
                        End If

PCheck:
                        'エラー行記録データ取得
                        sTextL = Nothing
                        For txtcnt As Integer = 0 To iColCnt
                            sTextL = sTextL & "," & dsDataSet.Rows(gCnt)(txtcnt).ToString
                        Next
                        ' Substring(1) drops the leading comma. For example, cells "x", "" and "y"
                        ' give "x,,y".
                        sTextL = sTextL.Substring(1)

                        ' Key value: "0" when the layout has no key column, the running counter
                        ' when keys are generated, and otherwise the key cell with single quotes
                        ' doubled for the SQL literal.
                        If -1 = iAddcdIX Then
                            '登録番号が格納されるフィールドがレイアウトテーブルに存在しない場合
                            sTextG = sTextG & "'0'"
                        Else
                            If True = bWNo Then

                                sTextG = sTextG & "'" & iAddcdno.ToString & "'"

                            Else

                                ' A key cell that cannot be read is logged with the raw row and
                                ' the error text, and the key is left out of sTextG.
                                Try
                                    sTextG = sTextG & "'" & dsDataSet.Rows(gCnt)(iAddcdIX).ToString.Replace("'", "''") & "'"
                                Catch ex As Exception

                                    If gCnt <> iErrCnt Then
                                        'チェック用ファイル作成 2021/04/28
                                        Stextrec(sExcelAllName, gCnt + 1 & sErrLine & "," & sTextL)
                                        ' Remembering the row index here keeps later field errors
                                        ' of the same row from writing the raw line again.
                                        iErrCnt = gCnt
                                        iFErrLine += 1
                                    End If

                                    Stextrec(sExcelAllName, gCnt + 1 & sErrLine & "," & "登録番号" & "," & Err.Description)

                                End Try
                            End If

                        End If

                        ' The work number follows the key, matching the W_No column placed after
                        ' D_No in the insert head.
                        If bInput = True Then
                            'レコードの登録番号修正モードか?("MS6701")
                            If BasConst.PD_SYORI.sMenuRet = "MS6701" Then
                                sTextG = sTextG & ", '" & iAddwkno.ToString & "'"
                            Else
                                sTextG = sTextG & ", '" & iAddwkno.ToString & "'"
                            End If
                        End If

                        If bKOUSINCHECK = True Then

                            ' When line records are on, every slot gets the same key and
                            ' work-number prefix plus its 1-based line number. With sLinesCount 2
                            ' and key 7, the slots start as "'7', '1'" and "'7', '2'". Because of
                            ' this prefix, every slot is later non-empty and inserted.
                            For lno As Integer = 0 To iFTBMAX
                                If -1 = iAddcdIX Then
                                    sTexts(lno) = "'0'"
                                Else

                                    If True = bWNo Then
                                        sTexts(lno) = "'" & iAddcdno.ToString & "'"

                                    Else
                                        sTexts(lno) = "'" & dsDataSet.Rows(gCnt)(iAddcdIX).ToString.Replace("'", "''") & "'"
                                    End If
                                End If

                                If bInput = True Then
                                    'レコードの登録番号修正モードか?("MS6701")
                                    If BasConst.PD_SYORI.sMenuRet = "MS6701" Then
                                        sTexts(lno) = sTexts(lno) & ", '" & iAddwkno.ToString & "'"
                                    Else
                                        sTexts(lno) = sTexts(lno) & ", '" & iAddwkno.ToString & "'"
                                    End If
                                End If
                                sTexts(lno) = sTexts(lno) & ", '" & (lno + 1).ToString & "'"
                            Next
                        End If

                        'レイアウトテーブルの項目ごとに処理
                        For iCnt = 0 To iRowCnt
                            ' A "Skip" layout row maps its sheet column to nothing.
                            If "Skip" = CStr(.Rows(iCnt)("FName")) Then
                                Continue For
                            End If

                            ' Both positions are zero-based. iFLine -1 marks a header field and 0
                            ' and up is the line slot; iROrder is the sheet column.
                            iFLine = CInt(.Rows(iCnt)("FLine")) - 1
                            iROrder = CInt(.Rows(iCnt)("OrderNo")) - 1

                            '試し取込追加 20200430
                            If CustomFieldCut = True Then
                                '列抜け取込の場合、編集項目の位置を取得列より後ろは飛ばす
                                If Not (iROrder < iDataCols) Then
                                    Continue For
                                End If
                            End If

                            Dim setname As String = .Rows(iCnt)("FName").ToString

                            ' D_No, L_No and W_No come from the prefix built above, so their
                            ' layout rows add nothing here.
                            Select Case setname
                                Case "D_No"
                                Case "L_No"
                                Case "W_No"
                                Case "Update_Date"
                                    sTxtValues = dsDataSet.Rows(gCnt)(iROrder).ToString
                                    ' Update_Date must parse as a date no earlier than one day
                                    ' from now. Any other value stops the whole import with a
                                    ' message naming the 1-based sheet row.
                                    If True = IsDate(sTxtValues) AndAlso CDate(sTxtValues) >= Now.AddDays(1) Then
                                        sTextG = sTextG & ", " & Fsqldate(sTxtValues)
                                    Else
                                        SMsg = basXML.PF_GETXMLMSGBOX(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "dRDataReadWrite", "MsgBox" & basXML.PF_XMLSTRING_INDEX("CheckErrUpdateSet"))
                                        MsgBox(SMsg.sMSGTEXT & vbNewLine & "※ " & gCnt + 1 & "行目の値をご確認ください。", SMsg.sMSGSTYLE, SMsg.sMSGTITLE)

                                        CustomSet = clsdRProgres.CustomSet.Stop_
                                        Try
                                        Catch ex As Exception

                                        End Try

                                        GoTo PG_EXIT
                                    End If

                                Case Else

                                    ' With FLine > 0 the value goes into the line slot string;
                                    ' otherwise it goes into the header string.
                                    If Not (0 > iFLine) Then

                                        sValue = dsDataSet.Rows(gCnt)(iROrder).ToString
                                        ' An empty cell becomes False for check fields and null
                                        ' for every other type, and no length or type check is
                                        ' run.
                                        If Nothing = sValue Then
                                            Select Case .Rows(iCnt)("FType").ToString
                                                Case "チェック"
                                                    sTexts(iFLine) = sTexts(iFLine) & ", False"
                                                Case Else
                                                    sTexts(iFLine) = sTexts(iFLine) & ", null"
                                            End Select
                                            Continue For
                                        End If

                                        ' Line breaks inside a cell are removed before any check,
                                        ' so they never count toward FLeng.
                                        sValue = sValue.Replace(vbCr, "").Replace(vbLf, "")

                                        Select Case .Rows(iCnt)("FType").ToString
                                            ' "チェック" fields go through Boolean.Parse, which
                                            ' accepts only True or False text in any case, with
                                            ' surrounding spaces allowed. Anything else is logged
                                            ' and stored as False.
                                            Case "チェック"
                                                '2019/02/15 ADD
                                                Try
                                                    sTexts(iFLine) = sTexts(iFLine) & ", " & Boolean.Parse(sValue).ToString
                                                Catch ex As Exception
                                                    If gCnt <> iErrCnt Then
                                                        Stextrec(sExcelAllName, gCnt + 1 & sErrLine & "," & sTextL)
                                                        iErrCnt = gCnt
                                                        iFErrLine += 1
                                                    End If
                                                    Stextrec(sExcelAllName, gCnt + 1 & sErrLine & "," & .Rows(iCnt)("FDsp").ToString & "," & sErrBool)
                                                    sTexts(iFLine) = sTexts(iFLine) & ", False"
                                                End Try

                                            ' Date and date-time fields are checked with IsDate
                                            ' under the current culture and written as a # literal
                                            ' by Fsqldate. A failing value is logged and stored as
                                            ' null.
                                            Case "日付", "日時"
                                                If True = IsDate(sValue) Then
                                                    sTexts(iFLine) = sTexts(iFLine) & ", " & Fsqldate(sValue)
                                                Else
                                                    If gCnt <> iErrCnt Then
                                                        Stextrec(sExcelAllName, gCnt + 1 & sErrLine & "," & sTextL)
                                                        iErrCnt = gCnt
                                                        iFErrLine += 1
                                                    End If
                                                    Stextrec(sExcelAllName, gCnt + 1 & sErrLine & "," & .Rows(iCnt)("FDsp").ToString & "," & sErrDate)
                                                    sTexts(iFLine) = sTexts(iFLine) & ", null"
                                                End If
                                            ' Numeric fields use IsNumeric and Fsqlnumber, so a
                                            ' current-culture number such as "1,234.5" with comma
                                            ' grouping is written as 1234.5. Values that are not
                                            ' numbers are logged and stored as null.
                                            Case "数値"
                                                If Microsoft.VisualBasic.IsNumeric(sValue) = True Then
                                                    sTexts(iFLine) = sTexts(iFLine) & ", " & Fsqlnumber(sValue)
                                                Else
                                                    If gCnt <> iErrCnt Then
                                                        Stextrec(sExcelAllName, gCnt + 1 & sErrLine & "," & sTextL)
                                                        iErrCnt = gCnt
                                                        iFErrLine += 1
                                                    End If
                                                    Stextrec(sExcelAllName, gCnt + 1 & sErrLine & "," & .Rows(iCnt)("FDsp").ToString & "," & sErrNum)
                                                    sTexts(iFLine) = sTexts(iFLine) & ", null"
                                                End If
                                            Case Else

                                                ' Every other type is text. Modes 0 and 1 measure
                                                ' the byte count from P_SJis against FLeng and store
                                                ' oversize values as null after logging them. Modes
                                                ' 2 and 3 cut to FLeng characters with Left and
                                                ' never log; with FLeng 4, "abcdef  " gives "abcd"
                                                ' in mode 3.
                                                Select Case iExt
                                                    Case Is = 0
                                                        If BasConst.P_SJis.GetByteCount(sValue) > CInt(.Rows(iCnt)("FLeng")) Then
                                                            If gCnt <> iErrCnt Then
                                                                Stextrec(sExcelAllName, gCnt + 1 & sErrLine & "," & sTextL)
                                                                iErrCnt = gCnt
                                                                iFErrLine += 1
                                                            End If
                                                            Stextrec(sExcelAllName, gCnt + 1 & sErrLine & "," & .Rows(iCnt)("FDsp").ToString & "," & sErrElse)
                                                            sTexts(iFLine) = sTexts(iFLine) & ", null"
                                                        Else
                                                            sTexts(iFLine) = sTexts(iFLine) & ", '" & sValue.Replace("'", "''") & "'"
                                                        End If
                                                    ' Mode 1 trims trailing spaces before both the byte
                                                    ' check and the stored text, so "ab  " fits FLeng 2.
                                                    Case Is = 1
                                                        If BasConst.P_SJis.GetByteCount(sValue.TrimEnd) > CInt(.Rows(iCnt)("FLeng")) Then
                                                            If gCnt <> iErrCnt Then
                                                                Stextrec(sExcelAllName, gCnt + 1 & sErrLine & "," & sTextL)
                                                                iErrCnt = gCnt
                                                                iFErrLine += 1
                                                            End If
                                                            Stextrec(sExcelAllName, gCnt + 1 & sErrLine & "," & .Rows(iCnt)("FDsp").ToString & "," & sErrElse)

                                                            sTexts(iFLine) = sTexts(iFLine) & ", null"
                                                        Else
                                                            sTexts(iFLine) = sTexts(iFLine) & ", '" & sValue.TrimEnd.Replace("'", "''") & "'"
                                                        End If
                                                    Case Is = 2
                                                        ' Left accepts a value shorter than FLeng: "ab" with
                                                        ' FLeng 5 stays "ab".
                                                        sTexts(iFLine) = sTexts(iFLine) & ", '" & Microsoft.VisualBasic.Left(sValue, CInt(.Rows(iCnt)("FLeng"))).Replace("'", "''") & "'"
                                                    Case Is = 3
                                                        sTexts(iFLine) = sTexts(iFLine) & ", '" & Microsoft.VisualBasic.Left(sValue.TrimEnd, CInt(.Rows(iCnt)("FLeng"))).Replace("'", "''") & "'"
                                                End Select
                                        End Select

                                    Else

                                        ' A "Siki" header field reads FDSP as an expression that
                                        ' joins sheet cells and quoted literals with "&". The text
                                        ' assembled in sValue is then checked like a cell value.
                                        sValue = ""
                                        Dim slFDSP As String = .Rows(iCnt)("FDSP").ToString
                                        Dim slLng As Integer = slFDSP.Length
                                        '2022/05/25
                                        '数式型の取込
                                        For i As Integer = 0 To slLng - 1
                                            If True = bNext Then
                                                'フラグがＯＮの場合は次のステップへ
                                                bNext = False
                                            Else
                                                '数式中の文字を随時取り出す
                                                Select Case slFDSP.Substring(i, 1)
                                                    ' "&" opens a literal only when a quote follows it
                                                    ' and a later "& closes it. Otherwise an "&" between
                                                    ' cell references is ignored, and inside a literal
                                                    ' it is copied.
                                                    Case "&"
                                                        'セルの選択が終っていない場合
                                                        If False = bCell Then
                                                            '次のステップがあるか?
                                                            If i + 2 < slLng Then
                                                                If "&""" = slFDSP.Substring(i, 2) Then
                                                                    'そのデータが文字列を表すかを検証する。
                                                                    If i + 1 < slFDSP.IndexOf("""&", i) Then
                                                                        'この場合同ループ内に文字列の終了がある。
                                                                        'セルの選択中をオンにする。
                                                                        bCell = True
                                                                        bNext = True
                                                                        Continue For
                                                                    End If
                                                                End If
                                                            End If
                                                        Else
                                                            'セルの選択中なら
                                                            sValue = sValue & slFDSP.Substring(i, 1)
                                                        End If
                                                    ' A quote outside a literal is ignored. Inside a
                                                    ' literal, "& ends the literal and any other quote
                                                    ' is copied as text.
                                                    Case """"
                                                        'まず現在セルの選択中の場合のみ処理を行なう
                                                        If True = bCell Then
                                                            If """&" = slFDSP.Substring(i, 2) Then
                                                                'これは文字列の終わりを指しているのでセルの選択をオフにする
                                                                bCell = False
                                                                'そして次のステップは飛ばす
                                                                bNext = True
                                                            Else
                                                                'セルの選択をしているならあらかじめ入力されている文を取り込む
                                                                sValue = sValue & slFDSP.Substring(i, 1)
                                                            End If
                                                        End If
                                                    Case Else
                                                        If True = bCell Then
                                                            'セルの選択中なら
                                                            sValue = sValue & slFDSP.Substring(i, 1)
                                                        Else
                                                            'セルの選択中でなければ列番号を読む
                                                            Select Case slFDSP.Substring(i, 1)
                                                                ' Outside a literal only [nnn] has meaning, and
                                                                ' other characters are ignored. The ']' test looks
                                                                ' four characters ahead, so exactly three digits are
                                                                ' required and [12] does not match.
                                                                Case "["
                                                                    If "]" = slFDSP.Substring(i + 4, 1) Then
                                                                        Dim iTbchst As Integer = CInt(slFDSP.Substring(i + 1, 3))
                                                                        ' iTbchst - 1 turns the 1-based number into a column
                                                                        ' index, so [012] reads index 11. The number must
                                                                        ' name an existing sheet column.
                                                                        sValue = sValue & dsDataSet.Rows(gCnt)(iTbchst - 1).ToString
                                                                    End If
                                                            End Select
                                                        End If
                                                End Select
                                            End If
                                        Next

                                        ' An expression that yields no text is treated like an
                                        ' empty cell.
                                        If Nothing = sValue Then
                                            Select Case .Rows(iCnt)("FType").ToString
                                                Case "チェック"
                                                    sTextG = sTextG & ", False"
                                                Case Else
                                                    sTextG = sTextG & ", null"
                                            End Select
                                            Continue For
                                        End If

                                        sValue = sValue.Replace(vbCr, "").Replace(vbLf, "")

                                        Select Case .Rows(iCnt)("FType").ToString
                                            Case "チェック"
                                                '2019/02/15 ADD
                                                Try
                                                    sTextG = sTextG & ", " & Boolean.Parse(sValue).ToString
                                                Catch ex As Exception
                                                    If gCnt <> iErrCnt Then
                                                        Stextrec(sExcelAllName, gCnt + 1 & sErrLine & "," & sTextL)
                                                        iErrCnt = gCnt
                                                        iFErrLine += 1
                                                    End If
                                                    Stextrec(sExcelAllName, gCnt + 1 & sErrLine & "," & .Rows(iCnt)("FDsp").ToString & "," & sErrBool)
                                                    sTextG = sTextG & ", False"
                                                End Try

                                            Case "日付", "日時"
                                                If True = IsDate(sValue) Then
                                                    sTextG = sTextG & ", " & Fsqldate(sValue)
                                                Else
                                                    If gCnt <> iErrCnt Then
                                                        Stextrec(sExcelAllName, gCnt + 1 & sErrLine & "," & sTextL)
                                                        iErrCnt = gCnt
                                                        iFErrLine += 1
                                                    End If

                                                    Stextrec(sExcelAllName, gCnt + 1 & sErrLine & "," & .Rows(iCnt)("FDsp").ToString & "," & sErrDate)

                                                    sTextG = sTextG & ", null"
                                                End If
                                            Case "数値"
                                                If Microsoft.VisualBasic.IsNumeric(sValue) = True Then
                                                    sTextG = sTextG & ", " & Fsqlnumber(sValue)
                                                Else

                                                    If gCnt <> iErrCnt Then
                                                        Stextrec(sExcelAllName, gCnt + 1 & sErrLine & "," & sTextL)
                                                        iErrCnt = gCnt
                                                        iFErrLine += 1
                                                    End If

                                                    Stextrec(sExcelAllName, gCnt + 1 & sErrLine & "," & .Rows(iCnt)("FDsp").ToString & "," & sErrNum)

                                                    sTextG = sTextG & ", null"
                                                End If
                                            Case Else
                                                Select Case iExt
                                                    Case Is = 0
                                                        If BasConst.P_SJis.GetByteCount(sValue) > CInt(.Rows(iCnt)("FLeng")) Then
                                                            If gCnt <> iErrCnt Then
                                                                Stextrec(sExcelAllName, gCnt + 1 & sErrLine & "," & sTextL)
                                                                iErrCnt = gCnt
                                                                iFErrLine += 1
                                                            End If

                                                            Stextrec(sExcelAllName, gCnt + 1 & sErrLine & "," & .Rows(iCnt)("FDsp").ToString & "," & sErrElse)

                                                            sTextG = sTextG & ", null"
                                                        Else
                                                            sTextG = sTextG & ", '" & sValue.Replace("'", "''") & "'"
                                                        End If
                                                    Case Is = 1
                                                        If BasConst.P_SJis.GetByteCount(sValue.TrimEnd) > CInt(.Rows(iCnt)("FLeng")) Then
                                                            If gCnt <> iErrCnt Then
                                                                Stextrec(sExcelAllName, gCnt + 1 & sErrLine & "," & sTextL)
                                                                iErrCnt = gCnt
                                                                iFErrLine += 1
                                                            End If
                                                            Stextrec(sExcelAllName, gCnt + 1 & sErrLine & "," & .Rows(iCnt)("FDsp").ToString & "," & sErrElse)

                                                            sTextG = sTextG & ", null"
                                                        Else
                                                            sTextG = sTextG & ", '" & sValue.TrimEnd.Replace("'", "''") & "'"
                                                        End If
                                                    Case Is = 2
                                                        sTextG = sTextG & ", '" & Microsoft.VisualBasic.Left(sValue, CInt(.Rows(iCnt)("FLeng"))).Replace("'", "''") & "'"
                                                    Case Is = 3
                                                        sTextG = sTextG & ", '" & Microsoft.VisualBasic.Left(sValue.TrimEnd, CInt(.Rows(iCnt)("FLeng"))).Replace("'", "''") & "'"
                                                End Select
                                        End Select
                                    End If
                            End Select
                        Next

                        ' The header record is placed in PD_command_WORK and handed to SInsertRow
                        ' along with the check-file path, the row index, the raw line and the
                        ' error counters.
                        If "" <> sTextG Then
                            BasConst.PD_command_WORK.CommandText = sAddcdF & " values ( " & sTextG & " )"
                            SInsertRow(sExcelAllName, gCnt, sErrLine, sTextL, iErrCnt, iFErrLine)
                        End If

                        ' Each line slot becomes its own WInportLines row. Since the prefix fills
                        ' every slot, all sLinesCount rows are inserted for each sheet row, even
                        ' when no field targets a slot.
                        If bKOUSINCHECK = True Then
                            For lno As Integer = 0 To iFTBMAX
                                If "" <> sTexts(lno) Then
                                    BasConst.PD_command_WORK.CommandText = sAddcdB & " values ( " & sTexts(lno) & " ) "
                                    SInsertRow(sExcelAllName, gCnt, sErrLine, sTextL, iErrCnt, iFErrLine)
                                End If
                            Next
                        End If
                    Next
                Else
                    ' This loop follows the same flow as the "Siki" loop, but header fields read
                    ' their own sheet column.
                    For gCnt As Integer = 0 To iFMAX
                        'ヘッダー行無視の処理
                        If gCnt = 0 Then
                            If CustomHeaderCheck = True Then
                                Continue For
                            End If
                        End If
                        sTextG = ""
                        sTexts = New String(iFTBMAX) {}
                        Application.DoEvents()
                        If S_CANCEL Then
                            GoTo PG_EXIT
                        End If
                        Me.progressBar1.Value = gCnt + 1

                        If bWNo = True Then
                            iAddcdno = iAddcdno + 1
                        End If

                        If bInput = True Then
                            iAddwkno = iAddwkno + 1
                        End If

                        'レコードの空白行チェック
                        If CustomBlankLine = True Then
                            For lno As Integer = 0 To iColCnt
                                ' A row whose cells are all empty strings is skipped, but a single
                                ' space in one cell is not empty, so that row is imported.
                                If Nothing <> dsDataSet.Rows(gCnt)(lno).ToString Then GoTo QQCheck
                            Next
                            Continue For
                        End If

QQCheck:
                        'エラー行記録データ取得
                        sTextL = Nothing
                        For txtcnt As Integer = 0 To iColCnt
                            sTextL = sTextL & "," & dsDataSet.Rows(gCnt)(txtcnt).ToString
                        Next
                        sTextL = sTextL.Substring(1)

                        If -1 = iAddcdIX Then
                            '登録番号が格納されるフィールドがレイアウトテーブルに存在しない場合
                            sTextG = sTextG & "'0'"
                        Else
                            If True = bWNo Then

                                sTextG = sTextG & "'" & iAddcdno.ToString & "'"

                            Else

                                Try
                                    ' Quote doubling keeps the literal intact: a key cell O'Neil
                                    ' becomes 'O''Neil' inside the values.
                                    sTextG = sTextG & "'" & dsDataSet.Rows(gCnt)(iAddcdIX).ToString.Replace("'", "''") & "'"
                                Catch ex As Exception

                                    If gCnt <> iErrCnt Then
                                        'チェック用ファイル作成 2021/04/28
                                        Stextrec(sExcelAllName, gCnt + 1 & sErrLine & "," & sTextL)
                                        iErrCnt = gCnt
                                        iFErrLine += 1
                                    End If

                                    Stextrec(sExcelAllName, gCnt + 1 & sErrLine & "," & "登録番号" & "," & Err.Description)

                                End Try
                            End If

                        End If

                        If bInput = True Then
                            'レコードの登録番号修正モードか?("MS6701")
                            If BasConst.PD_SYORI.sMenuRet = "MS6701" Then
                                sTextG = sTextG & ", '" & iAddwkno.ToString & "'"
                            Else
                                sTextG = sTextG & ", '" & iAddwkno.ToString & "'"
                            End If
                        End If

                        If bKOUSINCHECK = True Then

                            For lno As Integer = 0 To iFTBMAX
                                If -1 = iAddcdIX Then
                                    sTexts(lno) = "'0'"
                                Else

                                    If True = bWNo Then
                                        sTexts(lno) = "'" & iAddcdno.ToString & "'"

                                    Else
                                        sTexts(lno) = "'" & dsDataSet.Rows(gCnt)(iAddcdIX).ToString.Replace("'", "''") & "'"
                                    End If
                                End If

                                If bInput = True Then
                                    'レコードの登録番号修正モードか?("MS6701")
                                    If BasConst.PD_SYORI.sMenuRet = "MS6701" Then
                                        sTexts(lno) = sTexts(lno) & ", '" & iAddwkno.ToString & "'"
                                    Else
                                        sTexts(lno) = sTexts(lno) & ", '" & iAddwkno.ToString & "'"
                                    End If
                                End If
                                sTexts(lno) = sTexts(lno) & ", '" & (lno + 1).ToString & "'"
                            Next
                        End If

                        'レイアウトテーブルの項目ごとに処理
                        For iCnt = 0 To iRowCnt
                            If "Skip" = CStr(.Rows(iCnt)("FName")) Then
                                Continue For
                            End If

                            ' Example: FLine 2 and OrderNo 5 put sheet column index 4 into
                            ' sTexts(1).
                            iFLine = CInt(.Rows(iCnt)("FLine")) - 1
                            iROrder = CInt(.Rows(iCnt)("OrderNo")) - 1

                            '試し取込追加 20200430
                            If CustomFieldCut = True Then
                                '列抜け取込の場合、編集項目の位置を取得列より後ろは飛ばす
                                If Not (iROrder < iDataCols) Then
                                    Continue For
                                End If
                            End If

                            Dim setname As String = .Rows(iCnt)("FName").ToString

                            Select Case setname
                                Case "D_No"
                                Case "L_No"
                                Case "W_No"
                                Case "Update_Date"
                                    sTxtValues = dsDataSet.Rows(gCnt)(iROrder).ToString
                                    If True = IsDate(sTxtValues) AndAlso CDate(sTxtValues) >= Now.AddDays(1) Then
                                        sTextG = sTextG & ", " & Fsqldate(sTxtValues)
                                    Else
                                        SMsg = basXML.PF_GETXMLMSGBOX(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "dRDataReadWrite", "MsgBox" & basXML.PF_XMLSTRING_INDEX("CheckErrUpdateSet"))
                                        MsgBox(SMsg.sMSGTEXT & vbNewLine & "※ " & gCnt + 1 & "行目の値をご確認ください。", SMsg.sMSGSTYLE, SMsg.sMSGTITLE)

                                        CustomSet = clsdRProgres.CustomSet.Stop_
                                        Try
                                        Catch ex As Exception

                                        End Try

                                        GoTo PG_EXIT
                                    End If

                                Case Else

                                    If Not (0 > iFLine) Then

                                        sValue = dsDataSet.Rows(gCnt)(iROrder).ToString
                                        If Nothing = sValue Then
                                            Select Case .Rows(iCnt)("FType").ToString
                                                Case "チェック"
                                                    sTexts(iFLine) = sTexts(iFLine) & ", False"
                                                Case Else
                                                    sTexts(iFLine) = sTexts(iFLine) & ", null"
                                            End Select
                                            Continue For
                                        End If

                                        sValue = sValue.Replace(vbCr, "").Replace(vbLf, "")

                                        Select Case .Rows(iCnt)("FType").ToString
                                            Case "チェック"
                                                '2019/02/15 ADD
                                                Try
                                                    sTexts(iFLine) = sTexts(iFLine) & ", " & Boolean.Parse(sValue).ToString
                                                Catch ex As Exception
                                                    If gCnt <> iErrCnt Then
                                                        Stextrec(sExcelAllName, gCnt + 1 & sErrLine & "," & sTextL)
                                                        iErrCnt = gCnt
                                                        iFErrLine += 1
                                                    End If
                                                    Stextrec(sExcelAllName, gCnt + 1 & sErrLine & "," & .Rows(iCnt)("FDsp").ToString & "," & sErrBool)
                                                    sTexts(iFLine) = sTexts(iFLine) & ", False"
                                                End Try

                                            Case "日付", "日時"
                                                If True = IsDate(sValue) Then
                                                    sTexts(iFLine) = sTexts(iFLine) & ", " & Fsqldate(sValue)
                                                Else
                                                    If gCnt <> iErrCnt Then
                                                        Stextrec(sExcelAllName, gCnt + 1 & sErrLine & "," & sTextL)
                                                        iErrCnt = gCnt
                                                        iFErrLine += 1
                                                    End If
                                                    Stextrec(sExcelAllName, gCnt + 1 & sErrLine & "," & .Rows(iCnt)("FDsp").ToString & "," & sErrDate)
                                                    sTexts(iFLine) = sTexts(iFLine) & ", null"
                                                End If
                                            Case "数値"
                                                If Microsoft.VisualBasic.IsNumeric(sValue) = True Then
                                                    sTexts(iFLine) = sTexts(iFLine) & ", " & Fsqlnumber(sValue)
                                                Else
                                                    If gCnt <> iErrCnt Then
                                                        Stextrec(sExcelAllName, gCnt + 1 & sErrLine & "," & sTextL)
                                                        iErrCnt = gCnt
                                                        iFErrLine += 1
                                                    End If
                                                    Stextrec(sExcelAllName, gCnt + 1 & sErrLine & "," & .Rows(iCnt)("FDsp").ToString & "," & sErrNum)
                                                    sTexts(iFLine) = sTexts(iFLine) & ", null"
                                                End If
                                            Case Else

                                                Select Case iExt
                                                    Case Is = 0
                                                        ' Mode 0 example: with FLeng 3, the value "abcd" is
                                                        ' over the limit when P_SJis counts one byte per
                                                        ' letter, so it is logged with sErrElse and stored
                                                        ' as null.
                                                        If BasConst.P_SJis.GetByteCount(sValue) > CInt(.Rows(iCnt)("FLeng")) Then
                                                            If gCnt <> iErrCnt Then
                                                                Stextrec(sExcelAllName, gCnt + 1 & sErrLine & "," & sTextL)
                                                                iErrCnt = gCnt
                                                                iFErrLine += 1
                                                            End If
                                                            Stextrec(sExcelAllName, gCnt + 1 & sErrLine & "," & .Rows(iCnt)("FDsp").ToString & "," & sErrElse)
                                                            sTexts(iFLine) = sTexts(iFLine) & ", null"
                                                        Else
                                                            sTexts(iFLine) = sTexts(iFLine) & ", '" & sValue.Replace("'", "''") & "'"
                                                        End If
                                                    Case Is = 1
                                                        If BasConst.P_SJis.GetByteCount(sValue.TrimEnd) > CInt(.Rows(iCnt)("FLeng")) Then
                                                            If gCnt <> iErrCnt Then
                                                                Stextrec(sExcelAllName, gCnt + 1 & sErrLine & "," & sTextL)
                                                                iErrCnt = gCnt
                                                                iFErrLine += 1
                                                            End If
                                                            Stextrec(sExcelAllName, gCnt + 1 & sErrLine & "," & .Rows(iCnt)("FDsp").ToString & "," & sErrElse)

                                                            sTexts(iFLine) = sTexts(iFLine) & ", null"
                                                        Else
                                                            sTexts(iFLine) = sTexts(iFLine) & ", '" & sValue.TrimEnd.Replace("'", "''") & "'"
                                                        End If
                                                    Case Is = 2
                                                        ' Mode 2 cuts without trimming, so trailing spaces
                                                        ' within FLeng are kept.
                                                        sTexts(iFLine) = sTexts(iFLine) & ", '" & Microsoft.VisualBasic.Left(sValue, CInt(.Rows(iCnt)("FLeng"))).Replace("'", "''") & "'"
                                                    Case Is = 3
                                                        sTexts(iFLine) = sTexts(iFLine) & ", '" & Microsoft.VisualBasic.Left(sValue.TrimEnd, CInt(.Rows(iCnt)("FLeng"))).Replace("'", "''") & "'"
                                                End Select
                                        End Select

                                    Else

                                        'レコードの項目型によってSQLの文字列作成
                                        sValue = dsDataSet.Rows(gCnt)(iROrder).ToString
                                        ' Here a header field reads its own sheet column just as a
                                        ' line field does, and empty cells become False or null
                                        ' the same way.
                                        If Nothing = sValue Then
                                            Select Case .Rows(iCnt)("FType").ToString
                                                Case "チェック"
                                                    sTextG = sTextG & ", False"
                                                Case Else
                                                    sTextG = sTextG & ", null"
                                            End Select
                                            Continue For
                                        End If

                                        sValue = sValue.Replace(vbCr, "").Replace(vbLf, "")

                                        Select Case .Rows(iCnt)("FType").ToString
                                            Case "チェック"
                                                '2019/02/15 ADD
                                                Try
                                                    sTextG = sTextG & ", " & Boolean.Parse(sValue).ToString
                                                Catch ex As Exception
                                                    If gCnt <> iErrCnt Then
                                                        Stextrec(sExcelAllName, gCnt + 1 & sErrLine & "," & sTextL)
                                                        iErrCnt = gCnt
                                                        iFErrLine += 1
                                                    End If
                                                    Stextrec(sExcelAllName, gCnt + 1 & sErrLine & "," & .Rows(iCnt)("FDsp").ToString & "," & sErrBool)
                                                    sTextG = sTextG & ", False"
                                                End Try

                                            Case "日付", "日時"
                                                If True = IsDate(sValue) Then
                                                    sTextG = sTextG & ", " & Fsqldate(sValue)
                                                Else
                                                    If gCnt <> iErrCnt Then
                                                        Stextrec(sExcelAllName, gCnt + 1 & sErrLine & "," & sTextL)
                                                        iErrCnt = gCnt
                                                        iFErrLine += 1
                                                    End If

                                                    Stextrec(sExcelAllName, gCnt + 1 & sErrLine & "," & .Rows(iCnt)("FDsp").ToString & "," & sErrDate)

                                                    sTextG = sTextG & ", null"
                                                End If
                                            Case "数値"
                                                If Microsoft.VisualBasic.IsNumeric(sValue) = True Then
                                                    sTextG = sTextG & ", " & Fsqlnumber(sValue)
                                                Else

                                                    If gCnt <> iErrCnt Then
                                                        Stextrec(sExcelAllName, gCnt + 1 & sErrLine & "," & sTextL)
                                                        iErrCnt = gCnt
                                                        iFErrLine += 1
                                                    End If

                                                    Stextrec(sExcelAllName, gCnt + 1 & sErrLine & "," & .Rows(iCnt)("FDsp").ToString & "," & sErrNum)

                                                    sTextG = sTextG & ", null"
                                                End If
                                            Case Else
                                                Select Case iExt
                                                    Case Is = 0
                                                        If BasConst.P_SJis.GetByteCount(sValue) > CInt(.Rows(iCnt)("FLeng")) Then
                                                            If gCnt <> iErrCnt Then
                                                                Stextrec(sExcelAllName, gCnt + 1 & sErrLine & "," & sTextL)
                                                                iErrCnt = gCnt
                                                                iFErrLine += 1
                                                            End If

                                                            Stextrec(sExcelAllName, gCnt + 1 & sErrLine & "," & .Rows(iCnt)("FDsp").ToString & "," & sErrElse)

                                                            sTextG = sTextG & ", null"
                                                        Else
                                                            sTextG = sTextG & ", '" & sValue.Replace("'", "''") & "'"
                                                        End If
                                                    Case Is = 1
                                                        If BasConst.P_SJis.GetByteCount(sValue.TrimEnd) > CInt(.Rows(iCnt)("FLeng")) Then
                                                            If gCnt <> iErrCnt Then
                                                                Stextrec(sExcelAllName, gCnt + 1 & sErrLine & "," & sTextL)
                                                                iErrCnt = gCnt
                                                                iFErrLine += 1
                                                            End If
                                                            Stextrec(sExcelAllName, gCnt + 1 & sErrLine & "," & .Rows(iCnt)("FDsp").ToString & "," & sErrElse)

                                                            sTextG = sTextG & ", null"
                                                        Else
                                                            sTextG = sTextG & ", '" & sValue.TrimEnd.Replace("'", "''") & "'"
                                                        End If
                                                    Case Is = 2
                                                        sTextG = sTextG & ", '" & Microsoft.VisualBasic.Left(sValue, CInt(.Rows(iCnt)("FLeng"))).Replace("'", "''") & "'"
                                                    Case Is = 3
                                                        sTextG = sTextG & ", '" & Microsoft.VisualBasic.Left(sValue.TrimEnd, CInt(.Rows(iCnt)("FLeng"))).Replace("'", "''") & "'"
                                                End Select
                                        End Select
                                    End If
                            End Select
                        Next

                        ' The header record and the line records of this row are handed off before
                        ' the next sheet row is read.
                        If "" <> sTextG Then
                            BasConst.PD_command_WORK.CommandText = sAddcdF & " values ( " & sTextG & " )"
                            SInsertRow(sExcelAllName, gCnt, sErrLine, sTextL, iErrCnt, iFErrLine)
                        End If

                        If bKOUSINCHECK = True Then
                            For lno As Integer = 0 To iFTBMAX
                                If "" <> sTexts(lno) Then
                                    BasConst.PD_command_WORK.CommandText = sAddcdB & " values ( " & sTexts(lno) & " ) "
                                    SInsertRow(sExcelAllName, gCnt, sErrLine, sTextL, iErrCnt, iFErrLine)
                                End If
                            Next
                        End If
                    Next

                End If

                'トランザクション用情報
                Dim oDTWInport As System.Data.DataTable
                Dim oDTWInportLines As System.Data.DataTable
                oDTWInport = New System.Data.DataTable
                oDTWInportLines = New System.Data.DataTable
                Dim oDbReadCommand As Data.OleDb.OleDbDataAdapter
                Dim oDbReadCommandL As Data.OleDb.OleDbDataAdapter
                ' Two empty tables are filled with the "AutoNo is null" queries. The column layout
                ' of WInport builds sSQL, and the WInportLines adapter and table are handed to
                ' SGetAddRcd.
                BasConst.PD_SQLWORK = "select * from WInport where AutoNo is null"

                oDbReadCommand = New Data.OleDb.OleDbDataAdapter(BasConst.PD_SQLWORK, BasConst.PD_connection_WORK)
                oDbReadCommand.Fill(oDTWInport)

                oDbReadCommandL = New Data.OleDb.OleDbDataAdapter
                ' The WInportLines adapter is read only when line records are on. Otherwise an
                ' adapter without a command is passed on.
                If bKOUSINCHECK = True Then
                    BasConst.PD_SQLWORK = "Select * From WInportLines where AutoNo is null"
                    oDbReadCommandL = New System.Data.OleDb.OleDbDataAdapter(BasConst.PD_SQLWORK, BasConst.PD_connection_WORK)
                    oDbReadCommandL.Fill(oDTWInportLines)
                End If

                sSQL = ""
                ' sSQL lists every WInport column except AutoNo. For columns AutoNo, D_No, W_No
                ' and Name it becomes "D_No,W_No,Name".
                For iCnt = 0 To oDTWInport.Columns.Count - 1
                    If "AutoNo" <> oDTWInport.Columns(iCnt).ColumnName Then
                        sSQL = sSQL & "," & oDTWInport.Columns(iCnt).ColumnName
                    End If
                Next

                If "" <> sSQL Then
                    sSQL = sSQL.Substring(1)
                End If

                ' The key duplicate checks are skipped for menu MS0101, when CustomMatchField is
                ' D_No, and when the layout has no key column.
                Select Case BasConst.PD_SYORI.sMenuRet
                    Case "MS0101"
                    Case Else
                        If CustomMatchField = "D_No" Then
                            Exit Select
                        End If

                        If -1 <> iAddcdIX Then
                            oDTWInport = New DataTable

                            ' Each key that occurs more than once in WInport is written once to
                            ' the check file with the input-overlap message.
                            BasConst.PD_SQLWORK = "SELECT D_No From WInport GROUP BY D_No HAVING Count(D_No)>1"

                            oDbReadCommand = New Data.OleDb.OleDbDataAdapter(BasConst.PD_SQLWORK, BasConst.PD_connection_WORK)
                            oDbReadCommand.Fill(oDTWInport)

                            rs = oDTWInport.Rows.Count
                            If 0 < rs Then
                                ' rs becomes the last index for the loop and then returns to the
                                ' count afterwards; with 3 duplicate keys it goes 3, 2, then 3.
                                rs = rs - 1
                                For iCnt = 0 To rs
                                    Stextrec(sExcelAllName, sErrIO & "," & oDTWInport.Rows(iCnt)(0).ToString)
                                Next
                                rs = rs + 1
                            End If

                            oDTWInport = New DataTable
                            'マスターとの重複参照
                            BasConst.PD_SQLWORK = "SELECT DMData.D_No FROM DMData INNER JOIN [" & BasConst.PD_SYSTEM_SETTING.sWorkFolder & "\_work.mdb].[WInport] ON DMData.D_No = WInport.D_No"

                            ' The join runs on the data connection and reaches WInport in the work
                            ' database through the bracketed path [folder\_work.mdb].[WInport], so
                            ' both tables are compared in one query. Each key already in DMData is
                            ' logged with the master-overlap message.
                            oDbReadCommand = New Data.OleDb.OleDbDataAdapter(BasConst.PD_SQLWORK, BasConst.PD_connection_DATA)
                            oDbReadCommand.Fill(oDTWInport)

                            iFMatch = oDTWInport.Rows.Count
                            If 0 < iFMatch Then
                                iFMatch = iFMatch - 1
                                For iCnt = 0 To iFMatch
                                    Stextrec(sExcelAllName, sErrDB & "," & oDTWInport.Rows(iCnt)(0).ToString)
                                Next

                                iFMatch = iFMatch + 1
                            End If

                        End If
                End Select

                ' Any duplicate stops the import and shows the check-file path. The disposals are
                ' wrapped so that a failure there does not prevent the exit.
                If rs <> 0 OrElse iFMatch <> 0 Then
                    SMsg = basXML.PF_GETXMLMSGBOX(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "dRDataReadWrite", "MsgBox" & basXML.PF_XMLSTRING_INDEX("CheckErrOverlap"))
                    ' The message text ends with the check-file path so the user can find the
                    ' logged keys.
                    MsgBox(SMsg.sMSGTEXT & sExcelAllName, SMsg.sMSGSTYLE, SMsg.sMSGTITLE)

                    CustomSet = clsdRProgres.CustomSet.Stop_

                    Try
                        oDTWInport.Dispose()
                        oDbReadCommand.Dispose()

                        oDTWInportLines.Dispose()
                        oDbReadCommandL.Dispose()
                    Catch ex As Exception

                    End Try
                    GoTo PG_EXIT
                End If

                ' Type or length errors only prompt the user. Yes stops the import; any other
                ' answer goes on with the rows as built, where bad values were stored as null or
                ' False.
                If iFErrLine <> 0 Then
                    SMsg = basXML.PF_GETXMLMSGBOX(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "dRDataReadWrite", "MsgBox" & basXML.PF_XMLSTRING_INDEX("CheckErrType"))
                    If MsgBoxResult.Yes = MsgBox(SMsg.sMSGTEXT & sExcelAllName, SMsg.sMSGSTYLE, SMsg.sMSGTITLE) Then

                        CustomSet = clsdRProgres.CustomSet.Stop_

                        Try
                            oDTWInport.Dispose()
                            oDbReadCommand.Dispose()

                            oDTWInportLines.Dispose()
                            oDbReadCommandL.Dispose()
                        Catch ex As Exception

                        End Try
                        GoTo PG_EXIT
                    End If
                End If
                ' Only an "ExcelInput" run calls SGetAddRcd with the column list, line flags and
                ' line table, and then moves the counters in SSSetting.
                If "ExcelInput" = CustomSyori Then
                    SGetAddRcd(CustomDatatable, sSQL, bKOUSINCHECK, sFlgAryHn, oDbReadCommandL, oDTWInportLines)

                    ' Any exception in this block ends it without a message, and the later counter
                    ' updates are skipped. For example, CInt throws when Max(D_No) has no value.
                    Try
                        With BasConst.PD_command_DATA
                            ' With generated keys, the next key number stored is the last one used
                            ' plus one, so last key 120 stores 121. Otherwise iAddcdno + 1 is
                            ' stored when iAddcdno exceeds Max(D_No) + 1, and Max(D_No) + 1 is
                            ' stored in every other case. With Max 50, iAddcdno 40 stores 51 and
                            ' iAddcdno 60 stores 61.
                            If True = bWNo Then
                                .CommandText = "Update SSSetting Set DATANO_COUNT = " & (iAddcdno + 1).ToString
                            Else
                                .CommandText = "Select Max(D_No) As DMX From DMData"
                                Dim imax As Integer = CInt(.ExecuteScalar())
                                If iAddcdno > imax + 1 Then  'キーが最後の場合
                                    .CommandText = "Update SSSetting Set DATANO_COUNT = " & (iAddcdno + 1).ToString
                                Else
                                    .CommandText = "Update SSSetting Set DATANO_COUNT = " & (imax + 1).ToString
                                End If
                            End If
                            .ExecuteNonQuery()
                            ' The work-number counter is stored as the last work number used plus
                            ' one.
                            If True = bInput Then
                                .CommandText = "Update SSSetting Set WORKNO_COUNT = " & (iAddwkno + 1).ToString
                                .ExecuteNonQuery()
                            End If
                        End With

                    Catch ex As Exception

                    End Try

                End If

                Try
                    oDTWInport.Dispose()
                    oDbReadCommand.Dispose()

                    oDTWInportLines.Dispose()
                    oDbReadCommandL.Dispose()
                Catch ex As Exception

                End Try

                ' The sheet table and its adapter are released here, and the Using releases the
                ' Excel connection.
                dsDataSet.Dispose()
                adapter.Dispose()

                'ファイル削除処理 2021/12/07
                If "ExcelInput" = CustomSyori Then
                    If CustomFileDelete = True Then
                        Call BasFile.PF_FILEDELETE(sErrDataName, False)
                    End If
                End If
            End With
        End Using
' This label is the common end for success, cancel and each GoTo stop. Closing and disposing here
' ends the form's life together with this method.
PG_EXIT:
        Call Close()
        Call MyBase.Dispose()
    End Sub

    ''' <summary>
    ''' Turns date text that CDate accepts under the current culture into a # date literal in the
    ''' invariant form yyyy-MM-dd HH:mm:ss, so the SQL text does not depend on the user's date
    ''' format. Callers check IsDate first because CDate throws on text it cannot read.
    ''' </summary>
    Private Shared Function Fsqldate(ByVal sValue As String) As String
        Return "#" & CDate(sValue).ToString("yyyy-MM-dd HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & "#"
    End Function

    ''' <summary>
    ''' Parses with CDbl under the current culture and writes with the round-trip "R" format in the
    ''' invariant culture, so the decimal mark is always ".". Under a comma-decimal culture, "12,5"
    ''' becomes 12.5. Callers check IsNumeric first.
    ''' </summary>
    Private Shared Function Fsqlnumber(ByVal sValue As String) As String
        Return CDbl(sValue).ToString("R", System.Globalization.CultureInfo.InvariantCulture)
    End Function

#End Region
End Class
