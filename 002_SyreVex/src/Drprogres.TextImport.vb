Option Explicit On

Imports System.Data.OleDb
Imports System.IO
Imports System.Text

Partial Public Class Drprogres
    Inherits System.Windows.Forms.Form

#Region "取込・出力処理"

#Region "インポート"

    'CSV/TSV取込(SRET：メニュー)
    Private Sub SRET_GETTEXT()
        ' Comma-separated list of the WInport column names without AutoNo. It is filled only after
        ' all records are staged and is handed to SGetAddRcd.
        Dim strColumnNames As String

        'テキスト区切り解析用
        Dim blnQuote As Boolean
        ' State for the display-expression scanner in the Siki loop. blnQuote is True between an
        ' opening &" and the closing "&. blnSkip makes the scanner pass over the second character
        ' of a two-character marker just recognised. Both are declared once for the whole method
        ' and are not reset between expressions.
        Dim blnSkip As Boolean

        'CSV取込用
        Dim objRData As New System.Collections.ArrayList
        ' Holds the current record's fields re-joined with commas, whatever the file's delimiter,
        ' so a failing record can be copied whole into the error log.
        Dim lineDataCSV As String = Nothing

        ' Full path of the text file being imported. It is read here, used for the error log name
        ' and deleted at the end when CustomFileDelete is set.
        Dim strGETFile As String = CustomSetFileName

        Dim FilePath As String '出力パス
        ' Error log path: the data folder, "_ErrCheck", a 14-digit timestamp, then the source file
        ' name cut at its first dot, plus ".csv". For orders.tsv the name ends in "orders.csv".
        ' The name must contain a dot, because IndexOf returns -1 otherwise and Substring(0, -1)
        ' throws.
        FilePath = PD_SYSTEM_SETTING.sDataFolder & "_ErrCheck" & Now().ToString("yyyyMMddHHmmss") & Path.GetFileName(strGETFile).Substring(0, Path.GetFileName(strGETFile).IndexOf(".")) & ".csv"

        Dim delimiter_Moji As String = "" '区切り文字
        Dim Quotation As String = "" 'テキスト区切り

        '文字エンコード
        Dim strEncode As System.Text.Encoding

        'ループカウンタ
        Dim sCnt As Integer = 0

        ' Index into objRData of the first record to import: 0, or 1 when the first record is a
        ' header.
        Dim intDLine As Integer = 0 '書込カウンタ
        ' Replaced by objRData.Count - 1 once the file is read. Both record loops run up to this
        ' index.
        Dim TDatacount As Integer = CustomDatatable.Rows.Count - 1
        Dim cntDatatable As Integer = 0
        ' Highest detail-slot index. kStrDataA gets one entry per detail line, indexed 0 to
        ' sLinesCount - 1.
        Dim intDLineId As Integer = PD_SYSTEM_SETTING.sLinesCount - 1 'データ数表示用
        ' Collects ", name, name ..." for the header fields (FLine = 0). It is then turned into
        ' the INSERT INTO WInport prefix.
        Dim strImpHead As String = "" '外部データ登録
        ' Values clause for one record's WInport insert. It is rebuilt for each record, key values
        ' first, then one value per header field.
        Dim StrData As String = ""
        ' Same as strImpHead but for detail fields. It becomes the INSERT INTO WInportLines prefix
        ' shared by every detail slot.
        Dim strImpLines As String = "" '外部データ明細登録

        ' intColumns is the field count of the current record, used with CustomFieldCut. sColumns
        ' is the loop index reused for the blank-record test and for re-joining the record.
        Dim intColumns As Integer
        Dim sColumns As Integer
        ' Added to the zero-based record index to give 1-based log line numbers. It is set to 1 in
        ' both header settings.
        Dim lines As Integer

        'レコード検証用
        Dim StrGetMaster As String

        ' Message texts are loaded once from the message XML before the loops. StrLine follows the
        ' record number in every log line, and the others end the per-field lines.
        Dim StrLine As String
        Dim StrErrorNumeric As String '検証エラー
        Dim StrErrorBoolean As String
        Dim StrErrorDate As String
        Dim StrErrorElse As String
        Dim StrErrOverlap As String
        Dim StrErrMasterOverlap As String
        Dim StrErrMatchData As String

        '配列
        Dim lineData() As String
        ' One values clause per detail line. Slot i holds the key values, L_No = i + 1, and then
        ' every field whose FLine is i + 1.
        Dim kStrDataA() As String

        ' A saved definition keeps a tab as the word Tab (dRDataReadWrite's setting save).
        delimiter_Moji = If(CustomKugiriMoji = "Tab", vbTab, CustomKugiriMoji) '区切り文字
        ' The quotation character is used only to strip quotes from records the parser rejects.
        ' The parser itself handles standard double-quoted fields.
        Quotation = CustomQuotation 'テキスト区切り

        '文字エンコード設定
        If CustomEncode = "Unicode" Then strEncode = System.Text.Encoding.Unicode Else strEncode = System.Text.Encoding.GetEncoding(CustomEncode)

        ' Opens the file with the encoding chosen above. "Unicode" means Encoding.Unicode (UTF-16
        ' little-endian), and any other name goes to Encoding.GetEncoding, which throws for a name
        ' it does not know. The parser is closed on every way out of the read loop.
        Dim OBJCSVReader As New Microsoft.VisualBasic.FileIO.TextFieldParser(strGETFile, strEncode)
        OBJCSVReader.TextFieldType = Microsoft.VisualBasic.FileIO.FieldType.Delimited 'フィールドタイプをDelimitedに区切りに設定
        ' Fields in double quotes may contain the delimiter and line breaks. The breaks are
        ' removed later for detail values and for plain header values.
        OBJCSVReader.HasFieldsEnclosedInQuotes = True
        ' Spaces are kept, so the space-trimming option alone decides whether trailing spaces are
        ' removed.
        OBJCSVReader.TrimWhiteSpace = False 'データトリムはオフに設定
        ' The delimiter is a tab when the saved setting is the word Tab; otherwise it is the
        ' setting's text as is.
        OBJCSVReader.SetDelimiters(delimiter_Moji) 'デリミタを設定

        ' The whole file is read into objRData first, one String array per record. This way the
        ' record count is known for the progress bar and the empty-file checks before any insert.
        Do While OBJCSVReader.EndOfData = False
            Try
                ' ReadFields raises an exception for a record it cannot split, such as one with an
                ' unbalanced quote. ErrorLine then holds that record's raw text.
                lineData = OBJCSVReader.ReadFields() '読み込みフィールド区切り
                objRData.Add(lineData)
            Catch ex As Exception
                ' The Catch fills the VB Err object from the exception. Error number 5 is handled
                ' by the plain split below, and any other number stops the import.
                Select Case Err.Number()
                    Case 5 '読み込みエラーの場合
                        ' Fallback split on the first character of the delimiter, with no quote
                        ' handling. A delimiter inside quotes still splits the field here.
                        lineData = OBJCSVReader.ErrorLine.Split(CChar(delimiter_Moji)) '読み込みフィールド区切り

                        ' In VB, comparing a String with Nothing treats Nothing as "", so empty
                        ' fields are skipped as well as missing ones.
                        For intColumns = 0 To lineData.Length - 1
                            'テキスト区切りで始まる・終わる場合はテキスト区切りを削除
                            If lineData(intColumns) <> Nothing Then
                                ' Removes one leading and one trailing quotation character. With a
                                ' double quote as Quotation, "abc" becomes abc, while a"b is left
                                ' alone.
                                If Quotation = Mid(lineData(intColumns), 1, 1) Then lineData(intColumns) = Mid(lineData(intColumns), 2)
                                If Quotation = Mid(lineData(intColumns), lineData(intColumns).Length, 1) Then lineData(intColumns) = Mid(lineData(intColumns), 1, lineData(intColumns).Length - 1)
                            End If
                        Next

                        ' The repaired record is kept and imported like any record the parser
                        ' read.
                        objRData.Add(lineData)

                    Case Else
                        ' Any other read failure shows the file-open error, closes the parser,
                        ' marks the run stopped and leaves through SRET_END.
                        Call PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "dRDataReadWrite", "MsgBox" & PF_XMLSTRING_INDEX("FileOpenErr"))
                        OBJCSVReader.Close()
                        CustomSet = clsdRProgres.CustomSet.Stop_

                        GoTo SRET_END

                End Select
            End Try

            ' The column count is checked on the first record only. Later records with a different
            ' count are read without complaint.
            If objRData.Count = 1 Then '１行目
                'シキリ付きは項目数チェックなし
                If Customfieldset <> "Siki" Then
                    ' The field count must equal the number of definition rows in CustomDatatable,
                    ' one row per file column. The check is skipped for the Siki layout and when
                    ' CustomFieldCut accepts short records. For example, a definition with 8 rows
                    ' rejects a first record of 7 fields.
                    If CustomFieldCut = False Then
                        'データテーブル項目数
                        If lineData.Length <> CustomDatatable.Rows.Count Then
                            Call PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "dRDataReadWrite", "MsgBox" & PF_XMLSTRING_INDEX("ColumnsErr"))
                            CustomSet = clsdRProgres.CustomSet.Stop_
                            OBJCSVReader.Close()
                            GoTo SRET_END
                        End If
                    End If
                End If
            End If
        Loop

        ' Normal end of reading; the early exits above close the parser themselves.
        OBJCSVReader.Close()

        ' With a header, at least two records are needed: the header and one data record. Without
        ' a header, one record is enough.
        If CustomHeaderCheck = True Then
            lines = 1
            If objRData.Count < 2 Then
                Call PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "dRDataReadWrite", "MsgBox" & PF_XMLSTRING_INDEX("RecordNothing"))
                CustomSet = clsdRProgres.CustomSet.Stop_
                GoTo SRET_END
            End If
        Else
            lines = 1
            If objRData.Count < 1 Then
                Call PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "dRDataReadWrite", "MsgBox" & PF_XMLSTRING_INDEX("RecordNothing"))
                CustomSet = clsdRProgres.CustomSet.Stop_
                GoTo SRET_END
            End If
        End If

        '最初の行をlineDataに設定
        lineData = objRData(0)

        'シキリ付きは項目数チェックなし
        If Customfieldset <> "Siki" Then
            ' Repeats the first-record column-count check against objRData(0), now after the
            ' parser is closed.
            If CustomFieldCut = False Then
                'データテーブル項目数
                If lineData.Length <> CustomDatatable.Rows.Count Then
                    Call PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "dRDataReadWrite", "MsgBox" & PF_XMLSTRING_INDEX("ColumnsErr"))
                    CustomSet = clsdRProgres.CustomSet.Stop_
                    GoTo SRET_END
                End If
            End If
        End If

        ' datatableRec is the same definition table as CustomDatatable. Each row describes one
        ' import field through FName, FLine, OrderNo, FType, FLeng and FDsp.
        Dim datatableRec As DataTable = CustomDatatable
        Dim datarow() As DataRow
        cntDatatable = datatableRec.Rows.Count - 1
        strColumnNames = ""
        ' When sLinesCheck is set, detail lines are built for each record and written to
        ' WInportLines.
        Dim blnInput As Boolean = PD_SYSTEM_SETTING.sLinesCheck
        Dim blnInputAdd As Boolean()
        ' blnInputAdd holds sLinesCount + 1 flags, index 0 up to sLinesCount, all cleared here.
        ' Sgetaddtbl and SGetAddRcd receive it. With sLinesCount 0 it stays a single False
        ' element.
        ReDim blnInputAdd(0)

        If PD_SYSTEM_SETTING.sLinesCount > 0 Then
            ReDim blnInputAdd(PD_SYSTEM_SETTING.sLinesCount)
            ReDim kStrDataA(intDLineId)
            blnInputAdd(0) = False
            For i = 1 To PD_SYSTEM_SETTING.sLinesCount
                blnInputAdd(i) = False
            Next
        End If

        'キーフィード書込するかを調査
        Dim Number_Write As Integer = 0
        ' Text-field mode. 0 rejects values longer than FLeng bytes. 1 trims trailing spaces
        ' first, then rejects. 2 cuts to FLeng characters. 3 trims, then cuts. For "ABC   " with
        ' FLeng 4: mode 0 writes null, mode 1 writes ABC, mode 2 writes "ABC " and mode 3 writes
        ' ABC.
        If CustomSpaceCut = True And CustomDigitCut = True Then
            Number_Write = 3
        ElseIf CustomSpaceCut = True Then
            Number_Write = 1
        ElseIf CustomDigitCut = True Then
            Number_Write = 2
        End If

        Dim blnErrMode As Boolean = False 'エラーモード
        Dim IntNo As Boolean = False '登録番号採番
        Dim strNo As Integer = 0 '登録番号

        Dim strFld As Integer = -1
        Dim strOrd As Integer = -1
        Dim strStc As Boolean = False
        Dim strLNo As Integer = 0 '行インポート用
        ' Index of the last record already copied whole into the error log. Each failing record is
        ' written and counted once, however many of its fields fail.
        Dim intBeforeGyo As Integer = -1 'エラー前回行数
        ' Counts failing records, not failing fields.
        Dim StrErrCount As Integer = 0 'エラー件数
        ' strOverCheck counts D_No values repeated inside WInport. strWriteLineCount counts D_No
        ' values already present in DMData. Either being non-zero stops registration.
        Dim strOverCheck As Integer = 0 '重複チェック件数
        Dim strWriteLineCount As Integer = 0 'マスタ重複件数

        ' The loops read these values as they stand after this call. IntNo means D_No comes from
        ' counter strNo. strFld is the file column holding D_No, or -1 to write '0'. strOrd is a
        ' file column that must not be empty. strStc adds W_No from counter strLNo.
        Call Sgetaddtbl(IntNo, strNo, strFld, strOrd, strStc, strLNo, blnErrMode, blnInputAdd, blnInput)

        '登録項目の取得
        datarow = datatableRec.Select("FLine = 0", "OrderNo")
        ' Header field names in OrderNo order. Column index 2 of the definition row supplies the
        ' name, and "Skip" rows are left out.
        For Each drRow As DataRow In datarow
            If "Skip" = drRow(2).ToString Then Continue For
            strImpHead = strImpHead & ", " & drRow(2).ToString
        Next
        ' Drops the leading comma but keeps the space after it, so ", D_No, Name" becomes " D_No,
        ' Name".
        strImpHead = strImpHead.Substring(1)

        '明細項目の取得
        datarow = datatableRec.Select("FLine <> 0", "OrderNo")
        ' Detail field names are each taken once, since the same name can be defined for several
        ' lines. Searching for ", name," in the list plus a trailing comma finds a name already
        ' present. For example, with ", Qty" collected, ", Qty," is found and Qty is not added
        ' again.
        For Each drRow As DataRow In datarow
            If "Skip" = drRow(2).ToString Then Continue For
            If -1 = (strImpLines & ",").IndexOf(", " & drRow(2).ToString & ",") Then strImpLines = strImpLines & ", " & drRow(2).ToString
        Next
        If "" <> strImpLines Then strImpLines = strImpLines.Substring(1)

        If "" <> strImpHead Then
            If strStc Then
                ' D_No is placed first and removed from the collected list by Replace. " D_No,
                ' Name, Price" gives INSERT INTO WInport ( D_No, Name, Price). StrData values
                ' follow the definition table's row order, so they line up with this list when the
                ' table rows are in OrderNo order.
                strImpHead = "INSERT INTO WInport ( D_No, W_No, " & strImpHead.Replace("D_No, ", "") & ") "
            Else
                strImpHead = "INSERT INTO WInport ( D_No, " & strImpHead.Replace("D_No, ", "") & ") "
            End If
        End If

        If "" <> strImpLines Then
            If strStc Then
                ' Detail keys come first: D_No, optional W_No, then L_No. This matches the prefix
                ' each kStrDataA slot receives.
                strImpLines = "INSERT INTO WInportLines ( D_No, W_No, L_No, " & strImpLines & " ) "
            Else
                strImpLines = "INSERT INTO WInportLines ( D_No, L_No, " & strImpLines & " ) "
            End If
        End If

        ' Both connections are opened if closed. WORK holds the staging tables WInport and
        ' WInportLines; DATA holds DMData and SSSetting.
        If PD_connection_DATA.State = ConnectionState.Closed Then PD_connection_DATA.Open()
        If PD_connection_WORK.State = ConnectionState.Closed Then PD_connection_WORK.Open()

        ' The progress bar spans 1 to the record count. Each record sets it to its index + 1, so
        ' the last record fills it.
        Me.progressBar1.Minimum = 1
        Me.progressBar1.Maximum = objRData.Count
        Me.progressBar1.Value = 1
        Me.progressBar1.Visible = True

        ' Same value as intDLineId: the last detail slot index.
        Dim TDataColumnsId As Integer = PD_SYSTEM_SETTING.sLinesCount - 1 'データ数表示用
        Dim strDataField As Integer = 0 '明細行
        Dim impOrder As Integer = 0 '取込列

        ' Fetching each message once here keeps XML lookups out of the per-field checks.
        StrLine = basXML.PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "dRDataReadWrite", "Function" & basXML.PF_XMLSTRING_INDEX("Input"), "Item" & basXML.PF_XMLSTRING_INDEX("Check"), "Message" & basXML.PF_XMLSTRING_INDEX("ErrLine")
                                                     ).InnerText

        StrErrorBoolean = basXML.PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "dRDataReadWrite", "Function" & basXML.PF_XMLSTRING_INDEX("Input"), "Item" & basXML.PF_XMLSTRING_INDEX("Check"), "Message" & basXML.PF_XMLSTRING_INDEX("ErrBoolean")
                                                     ).InnerText

        StrErrorDate = basXML.PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "dRDataReadWrite", "Function" & basXML.PF_XMLSTRING_INDEX("Input"), "Item" & basXML.PF_XMLSTRING_INDEX("Check"), "Message" & basXML.PF_XMLSTRING_INDEX("ErrDate")
                                                     ).InnerText

        StrErrorNumeric = basXML.PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "dRDataReadWrite", "Function" & basXML.PF_XMLSTRING_INDEX("Input"), "Item" & basXML.PF_XMLSTRING_INDEX("Check"), "Message" & basXML.PF_XMLSTRING_INDEX("ErrNumeric")
                                                     ).InnerText

        StrErrorElse = basXML.PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "dRDataReadWrite", "Function" & basXML.PF_XMLSTRING_INDEX("Input"), "Item" & basXML.PF_XMLSTRING_INDEX("Check"), "Message" & basXML.PF_XMLSTRING_INDEX("ErrElse")
                                                     ).InnerText

        StrErrOverlap = basXML.PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "dRDataReadWrite", "Function" & basXML.PF_XMLSTRING_INDEX("Input"), "Item" & basXML.PF_XMLSTRING_INDEX("Check"), "Message" & basXML.PF_XMLSTRING_INDEX("ErrInputOverlap")
                                                     ).InnerText

        StrErrMasterOverlap = basXML.PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "dRDataReadWrite", "Function" & basXML.PF_XMLSTRING_INDEX("Input"), "Item" & basXML.PF_XMLSTRING_INDEX("Check"), "Message" & basXML.PF_XMLSTRING_INDEX("ErrMasterOverlap")
                                                     ).InnerText

        StrErrMatchData = basXML.PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "dRDataReadWrite", "Function" & basXML.PF_XMLSTRING_INDEX("Input"), "Item" & basXML.PF_XMLSTRING_INDEX("Check"), "Message" & basXML.PF_XMLSTRING_INDEX("ErrMatchData")
                                                     ).InnerText

        Dim lCount As Integer = 0
        Dim lineCount As Integer = 0
        ' Skipping the header record: both loops then start at index 1.
        If CustomHeaderCheck = True Then intDLine = 1
        TDatacount = objRData.Count - 1

        If CustomHeaderCheck = True Then
            intDLine = 1
        End If

        ' The counters are stepped back once because each loop increments them before use. The
        ' first record gets the value that was current before the loop: strNo 100 becomes 99 here,
        ' and the first record is numbered 100.
        If IntNo Then
            strNo -= 1
        End If

        If strStc Then
            strLNo -= 1
        End If

        'プログレス値処理
        Application.DoEvents()
        ' The two record loops differ only in how header values are obtained. The Siki layout
        ' builds each header value from the field's FDsp expression. The other reads it straight
        ' from its file column with line breaks removed. Detail values are handled the same way in
        ' both.
        If Customfieldset = "Siki" Then
            For sCnt = intDLine To TDatacount
                StrData = ""
                ' A fresh set of empty detail slots for each record, sLinesCount entries.
                kStrDataA = New String(intDLineId) {} 'チェックデータクリア

                lCount += 1
                lineCount += 1

                ' Counters advance for every record from intDLine on, including blank records
                ' skipped below. A skipped record still uses up a number.
                If IntNo Then
                    strNo += 1
                End If

                If strStc Then
                    strLNo += 1
                End If

                ' Every 100th record lets pending window messages run, keeping the form responsive
                ' and letting S_CANCEL change while the loop runs.
                If lCount = 100 Then
                    lCount = 0

                    'プログレス値処理
                    Application.DoEvents()
                End If

                ' Cancelling leaves at once through SRET_END. Records already inserted into the
                ' work tables stay there, and CustomSet is not changed here.
                If S_CANCEL = True Then GoTo SRET_END

                Me.progressBar1.Value = sCnt + 1

                lineData = objRData(sCnt)
                intColumns = lineData.Length

                ' Blank-record skip. The inner loop stops at the first non-empty field; if it runs
                ' to the end, VB leaves sColumns equal to Length. Three empty fields end with
                ' sColumns 3 = Length, so the record is skipped.
                If CustomBlankLine = True Then
                    For sColumns = 0 To lineData.Length - 1
                        If lineData(sColumns).ToString <> Nothing Then Exit For
                    Next
                    If sColumns = lineData.Length Then Continue For
                End If

                ' Rebuilds the record as comma-separated text for the error log, starting from
                ' Nothing and dropping the first comma afterwards.
                lineDataCSV = Nothing
                For sColumns = 0 To lineData.Length - 1
                    lineDataCSV = lineDataCSV & "," & lineData(sColumns).ToString
                Next
                lineDataCSV = lineDataCSV.Substring(1)

                ' The first value is D_No. It is '0' when there is no D_No column, the counter
                ' when numbering is on, and otherwise file column strFld with single quotes
                ' doubled.
                If strFld = -1 Then
                    StrData = StrData & "'0'"
                Else
                    If IntNo = True Then
                        StrData = StrData & "'" & strNo.ToString & "'"
                    Else
                        Try
                            StrData = StrData & "'" & lineData(strFld).ToString.Replace("'", "''") & "'"
                        Catch exError As Exception
                            ' This pattern is used by every check. The first failure in a record
                            ' writes its 1-based number, StrLine and the whole record, marks it in
                            ' intBeforeGyo and counts it. Each failure then adds its own line.
                            If sCnt <> intBeforeGyo Then
                                Stextrec(FilePath, (sCnt + 1).ToString & StrLine & "," & lineDataCSV)
                                intBeforeGyo = sCnt
                                StrErrCount += 1
                            End If
                            Stextrec(FilePath, (sCnt + 1).ToString & StrLine & ",登録番号," & Err.Description)
                        End Try

                    End If
                End If
                ' W_No from the work-number counter follows D_No when strStc is set.
                If strStc = True Then
                    StrData = StrData & ", '" & strLNo.ToString & "'"
                End If

                '明細登録が必要な場合の処理
                If blnInput = True Then
                    ' Each detail slot starts with the same key values as the header, plus L_No =
                    ' slot + 1. Slot 0 gets L_No '1', slot 2 gets '3'.
                    For i As Integer = 0 To TDataColumnsId
                        If strFld = -1 Then
                            kStrDataA(i) = "'0'"
                        Else
                            If IntNo = True Then
                                kStrDataA(i) = "'" & strNo.ToString & "'"
                            Else
                                kStrDataA(i) = "'" & lineData(strFld).Replace("'", "''") & "'"
                            End If
                        End If
                        If strStc = True Then
                            kStrDataA(i) &= ", '" & strLNo.ToString & "'"
                        End If
                        kStrDataA(i) &= ", '" & (i + 1).ToString & "'"
                    Next
                End If

                ' Fields are visited in definition-table row order. FLine 0 fields append to
                ' StrData, and FLine n fields append to slot n - 1.
                StrGetMaster = Nothing
                For iCnt = 0 To cntDatatable
                    '行項目設定
                    With datatableRec
                        If "Skip" = CStr(.Rows(iCnt)("FName")) Then Continue For
                        ' FLine - 1 gives the detail slot, or -1 for a header field. OrderNo - 1
                        ' gives the zero-based file column. FLine 2 with OrderNo 5 writes
                        ' lineData(4) into kStrDataA(1).
                        strDataField = CInt(.Rows(iCnt)("FLine")) - 1
                        impOrder = CInt(.Rows(iCnt)("OrderNo")) - 1
                        ' With CustomFieldCut, definitions past this record's last column are
                        ' skipped, so short records are accepted.
                        If CustomFieldCut = True Then
                            If impOrder >= intColumns Then Continue For
                        End If

                        'エラーモードの場合
                        If strOrd = impOrder Then
                            ' The field in file column strOrd must not be empty. An empty value is
                            ' logged with StrErrMatchData, but the record is still built and
                            ' inserted.
                            If lineData(impOrder).ToString = Nothing Then
                                If sCnt <> intBeforeGyo Then
                                    Stextrec(FilePath, (sCnt + 1).ToString & StrLine & "," & lineDataCSV)
                                    intBeforeGyo = sCnt
                                    StrErrCount = StrErrCount + 1
                                End If

                                Stextrec(FilePath, (sCnt + 1).ToString & StrLine & "," & .Rows(iCnt)("FDsp").ToString & "," & StrErrMatchData)
                            End If
                        End If

                        Select Case datatableRec.Rows(iCnt)("FName").ToString
                            ' Key columns come from the counters or strFld above, not from their
                            ' definition rows.
                            Case "D_No", "L_No", "W_No"
                                Exit Select
                            Case "Update_Date"
                                '年月日なチェック
                                StrGetMaster = lineData(impOrder).ToString
                                ' Update_Date must parse as a date and be at or after this moment
                                ' tomorrow. When valid it goes into StrData whatever its FLine.
                                ' Run at 10:00, a date-only value for tomorrow means midnight,
                                ' which is earlier than 10:00 tomorrow, so it is rejected; the day
                                ' after tomorrow passes.
                                If IsDate(StrGetMaster) AndAlso Date.Compare(CDate(StrGetMaster), Now().AddDays(1)) >= 0 Then
                                    StrData = StrData & ", #" & StrGetMaster & "#"
                                Else
                                    SMsg = basXML.PF_GETXMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "dRDataReadWrite", "MsgBox" & PF_XMLSTRING_INDEX("CheckErrUpdateSet"))
                                    ' Unlike the other checks, a bad Update_Date stops the whole
                                    ' import, with a message naming the record's 1-based position.
                                    MsgBox(SMsg.sMSGTEXT & vbCrLf & "※ " & (sCnt + 1).ToString & "行目の値をご確認ください。", SMsg.sMSGSTYLE, SMsg.sMSGTITLE)

                                    CustomSet = clsdRProgres.CustomSet.Stop_
                                    GoTo SRET_END
                                End If
                                Exit Select

                            Case Else
                                ' Detail field: the value is appended to the slot for its line.
                                If strDataField >= 0 Then
                                    '明細項目
                                    If lineData(impOrder) = Nothing Then
                                        '空白の場合、nullを設定
                                        Select Case .Rows(iCnt)("FType").ToString
                                            ' An empty check field becomes False; any other empty
                                            ' field becomes null.
                                            Case "チェック"
                                                kStrDataA(strDataField) = kStrDataA(strDataField) & ", False"
                                            Case Else
                                                kStrDataA(strDataField) = kStrDataA(strDataField) & ", null"
                                        End Select
                                    Else
                                        ' Line breaks inside a quoted field are removed before
                                        ' checking.
                                        StrGetMaster = lineData(impOrder).Replace(vbCr, Nothing).Replace(vbLf, Nothing)
                                        Select Case .Rows(iCnt)("FType").ToString
                                            Case "チェック"
                                                Try
                                                    ' Boolean.Parse accepts True or False in any letter
                                                    ' case, with surrounding white space. The original
                                                    ' text is inserted. Anything else, such as 1, is
                                                    ' logged and written as False.
                                                    Boolean.Parse(StrGetMaster)
                                                    kStrDataA(strDataField) = kStrDataA(strDataField) & ", " & StrGetMaster
                                                Catch ex As Exception
                                                    If sCnt <> intBeforeGyo Then
                                                        Stextrec(FilePath, (sCnt + 1).ToString & StrLine & "," & lineDataCSV)
                                                        intBeforeGyo = sCnt
                                                        StrErrCount = StrErrCount + 1
                                                    End If
                                                    ' sCnt + lines gives the same number as the sCnt + 1
                                                    ' used for the record line, because lines is 1.
                                                    Stextrec(FilePath, (sCnt + lines).ToString & StrLine & "," & .Rows(iCnt)("FDsp").ToString & "," & StrErrorBoolean)
                                                    kStrDataA(strDataField) = kStrDataA(strDataField) & ", False"
                                                End Try

                                            Case "日付", "日時"
                                                '年月日なチェック
                                                If IsDate(StrGetMaster) Then
                                                    ' Text passing IsDate, judged by the current
                                                    ' culture, is written between # signs as a date
                                                    ' literal. A failed date is logged and written as
                                                    ' null.
                                                    kStrDataA(strDataField) = kStrDataA(strDataField) & ", #" & StrGetMaster & "#"
                                                Else
                                                    If sCnt <> intBeforeGyo Then
                                                        Stextrec(FilePath, (sCnt + lines).ToString & StrLine & "," & lineDataCSV)
                                                        intBeforeGyo = sCnt
                                                        StrErrCount = StrErrCount + 1
                                                    End If
                                                    Stextrec(FilePath, (sCnt + lines).ToString & StrLine & "," & .Rows(iCnt)("FDsp").ToString & "," & StrErrorDate)
                                                    kStrDataA(strDataField) = kStrDataA(strDataField) & ", null"
                                                End If
                                                Exit Select

                                            Case "数値"
                                                '数値なチェック
                                                If IsNumeric(StrGetMaster) = True Then
                                                    ' Grouping commas are stripped after IsNumeric
                                                    ' accepts the text, so 1,234 is written as 1234. A
                                                    ' failure is logged and written as null.
                                                    kStrDataA(strDataField) = kStrDataA(strDataField) & ", " & StrGetMaster.Replace(",", "")
                                                Else
                                                    If sCnt <> intBeforeGyo Then
                                                        Stextrec(FilePath, (sCnt + lines).ToString & StrLine & "," & lineDataCSV)
                                                        intBeforeGyo = sCnt
                                                        StrErrCount = StrErrCount + 1
                                                    End If
                                                    Stextrec(FilePath, (sCnt + lines).ToString & StrLine & "," & .Rows(iCnt)("FDsp").ToString & "," & StrErrorNumeric)

                                                    kStrDataA(strDataField) = kStrDataA(strDataField) & ", null"
                                                End If
                                                Exit Select
                                            Case Else
                                                Select Case Number_Write
                                                    Case 0
                                                        ' Length is counted in bytes of the BasConst.P_SJis
                                                        ' encoding, so a character encoded in two bytes
                                                        ' counts twice against FLeng. A value that is too
                                                        ' long is logged and written as null.
                                                        If BasConst.P_SJis.GetByteCount(StrGetMaster) > CInt(.Rows(iCnt)("FLeng")) Then
                                                            If sCnt <> intBeforeGyo Then
                                                                Stextrec(FilePath, (sCnt + lines).ToString & StrLine & "," & lineDataCSV)
                                                                intBeforeGyo = sCnt
                                                                StrErrCount = StrErrCount + 1
                                                            End If
                                                            Stextrec(FilePath, (sCnt + lines).ToString & StrLine & "," & .Rows(iCnt)("FDsp").ToString & "," & StrErrorElse)
                                                            kStrDataA(strDataField) = kStrDataA(strDataField) & ", null"
                                                        Else
                                                            ' Single quotes are doubled so the text stays one
                                                            ' SQL string literal.
                                                            kStrDataA(strDataField) = kStrDataA(strDataField) & ", '" & StrGetMaster.Replace("'", "''") & "'"
                                                        End If
                                                    Case 1
                                                        ' Trailing spaces are removed before measuring, and
                                                        ' the trimmed text is what gets written.
                                                        If BasConst.P_SJis.GetByteCount(StrGetMaster.TrimEnd) > CInt(.Rows(iCnt)("FLeng")) Then
                                                            If sCnt <> intBeforeGyo Then
                                                                Stextrec(FilePath, (sCnt + lines).ToString & StrLine & "," & lineDataCSV)
                                                                intBeforeGyo = sCnt
                                                                StrErrCount = StrErrCount + 1
                                                            End If
                                                            Stextrec(FilePath, (sCnt + lines).ToString & StrLine & "," & .Rows(iCnt)("FDsp").ToString & "," & StrErrorElse)
                                                            kStrDataA(strDataField) = kStrDataA(strDataField) & ", null"
                                                        Else
                                                            kStrDataA(strDataField) = kStrDataA(strDataField) & ", '" & StrGetMaster.TrimEnd.Replace("'", "''") & "'"
                                                        End If
                                                    ' Strings.Left cuts by characters, not bytes, and
                                                    ' modes 2 and 3 log nothing. The written text can
                                                    ' therefore exceed FLeng bytes.
                                                    Case 2
                                                        '文字数が指定文字数より多い場合、指定文字数までの文字列を取得
                                                        kStrDataA(strDataField) = kStrDataA(strDataField) & ", '" & Strings.Left(StrGetMaster, CInt(.Rows(iCnt)("FLeng"))).Replace("'", "''") & "'"
                                                    Case 3
                                                        '文字数が指定文字数より多い場合、指定文字数までの文字列を取得
                                                        kStrDataA(strDataField) = kStrDataA(strDataField) & ", '" & Strings.Left(StrGetMaster.TrimEnd, CInt(.Rows(iCnt)("FLeng"))).Replace("'", "''") & "'"
                                                End Select
                                        End Select
                                    End If
                                Else
                                    '見出し項目
                                    If lineData(impOrder) = Nothing Then
                                        '空白の場合、nullを設定
                                        Select Case .Rows(iCnt)("FType").ToString
                                            ' Empty header fields follow the same False or null
                                            ' rule as detail fields.
                                            Case "チェック"
                                                StrData = StrData & ", False"
                                            Case Else
                                                StrData = StrData & ", null"
                                        End Select
                                    Else
                                        '表示式から値を組み立て
                                        StrGetMaster = ""
                                        ' The FDSP expression joins literal text, written between
                                        ' &" and "&, with column references [nnn]: a three-digit,
                                        ' 1-based column number. Other characters outside literals
                                        ' are ignored. [001]&"-"&[002] on the record A,B gives
                                        ' A-B.
                                        Dim strFDsp As String = .Rows(iCnt)("FDSP").ToString
                                        Dim intFDspLen As Integer = strFDsp.Length
                                        Dim intColNo As Integer
                                        ' Scans one character at a time. blnSkip drops the second
                                        ' character of a marker just recognised.
                                        For intPos = 0 To intFDspLen - 1
                                            If blnSkip Then
                                                blnSkip = False
                                            Else
                                                Select Case strFDsp.Substring(intPos, 1)
                                                    Case "&"
                                                        If Not blnQuote Then
                                                            'テキスト区切りの開始
                                                            If intPos + 2 < intFDspLen Then
                                                                ' An & starts a literal only when followed by " and
                                                                ' when a "& appears beyond the next character,
                                                                ' searching from here. Without such a closing
                                                                ' marker, IndexOf gives -1 and the & is ignored.
                                                                If "&""" = strFDsp.Substring(intPos, 2) Then
                                                                    If intPos + 1 < strFDsp.IndexOf("""&", intPos) Then
                                                                        blnQuote = True
                                                                        blnSkip = True
                                                                    End If
                                                                End If
                                                            End If
                                                        Else
                                                            ' Inside a literal, & is ordinary text.
                                                            StrGetMaster &= strFDsp.Substring(intPos, 1)
                                                        End If
                                                    Case """"
                                                        ' A " outside a literal is ignored. Inside one, it
                                                        ' closes the literal only when followed by &;
                                                        ' otherwise it is kept as text.
                                                        If blnQuote Then
                                                            'テキスト区切りの終了
                                                            If """&" = strFDsp.Substring(intPos, 2) Then
                                                                blnQuote = False
                                                                blnSkip = True
                                                            Else
                                                                StrGetMaster &= strFDsp.Substring(intPos, 1)
                                                            End If
                                                        End If
                                                    Case Else
                                                        If blnQuote Then
                                                            StrGetMaster &= strFDsp.Substring(intPos, 1)
                                                        Else
                                                            '[nnn] 列番号の値を設定
                                                            If "[" = strFDsp.Substring(intPos, 1) Then
                                                                ' A reference needs ] four characters after [, so
                                                                ' exactly three digits. [012] reads lineData(11).
                                                                If "]" = strFDsp.Substring(intPos + 4, 1) Then
                                                                    intColNo = CInt(strFDsp.Substring(intPos + 1, 3))
                                                                    StrGetMaster &= lineData(intColNo - 1)
                                                                End If
                                                            End If
                                                        End If
                                                End Select
                                            End If
                                        Next

                                        ' The assembled value goes through the same type and
                                        ' length checks as a detail value, without line-break
                                        ' removal.
                                        Select Case .Rows(iCnt)("FType").ToString
                                            Case "チェック"
                                                Try
                                                    Boolean.Parse(StrGetMaster)
                                                    StrData = StrData & ", " & StrGetMaster
                                                Catch ex As Exception
                                                    If sCnt <> intBeforeGyo Then
                                                        Stextrec(FilePath, (sCnt + lines).ToString & StrLine & "," & lineDataCSV)
                                                        intBeforeGyo = sCnt
                                                        StrErrCount = StrErrCount + 1
                                                    End If
                                                    Stextrec(FilePath, (sCnt + lines).ToString & StrLine & "," & .Rows(iCnt)("FDsp").ToString & "," & StrErrorBoolean)
                                                    StrData = StrData & ", False"
                                                End Try

                                            Case "日付", "日時"
                                                '年月日なチェック
                                                If IsDate(StrGetMaster) Then
                                                    StrData = StrData & ", #" & StrGetMaster & "#"
                                                Else
                                                    If sCnt <> intBeforeGyo Then
                                                        Stextrec(FilePath, (sCnt + lines).ToString & StrLine & "," & lineDataCSV)
                                                        intBeforeGyo = sCnt
                                                        StrErrCount = StrErrCount + 1
                                                    End If
                                                    Stextrec(FilePath, (sCnt + lines).ToString & StrLine & "," & .Rows(iCnt)("FDsp").ToString & "," & StrErrorDate)
                                                    StrData = StrData & ", null"
                                                End If

                                            Case "数値"
                                                '数値なチェック
                                                If IsNumeric(StrGetMaster) Then
                                                    StrData = StrData & ", " & StrGetMaster.Replace(",", "")
                                                Else
                                                    If sCnt <> intBeforeGyo Then
                                                        Stextrec(FilePath, (sCnt + lines).ToString & StrLine & "," & lineDataCSV)
                                                        intBeforeGyo = sCnt
                                                        StrErrCount = StrErrCount + 1
                                                    End If
                                                    Stextrec(FilePath, (sCnt + lines).ToString & StrLine & "," & .Rows(iCnt)("FDsp").ToString & "," & StrErrorNumeric)
                                                    StrData = StrData & ", null"
                                                End If

                                            Case Else
                                                Select Case Number_Write
                                                    Case 0
                                                        If BasConst.P_SJis.GetByteCount(StrGetMaster) > CInt(.Rows(iCnt)("FLeng")) Then
                                                            If sCnt <> intBeforeGyo Then
                                                                Stextrec(FilePath, (sCnt + lines).ToString & StrLine & "," & lineDataCSV)
                                                                intBeforeGyo = sCnt
                                                                StrErrCount = StrErrCount + 1
                                                            End If
                                                            Stextrec(FilePath, (sCnt + lines).ToString & StrLine & "," & .Rows(iCnt)("FDsp").ToString & "," & StrErrorElse)
                                                            StrData = StrData & ", null"
                                                        Else
                                                            StrData = StrData & ", '" & StrGetMaster.Replace("'", "''") & "'"
                                                        End If
                                                    Case 1
                                                        If BasConst.P_SJis.GetByteCount(StrGetMaster.TrimEnd) > CInt(.Rows(iCnt)("FLeng")) Then
                                                            If sCnt <> intBeforeGyo Then
                                                                Stextrec(FilePath, (sCnt + lines).ToString & StrLine & "," & lineDataCSV)
                                                                intBeforeGyo = sCnt
                                                                StrErrCount = StrErrCount + 1
                                                            End If
                                                            Stextrec(FilePath, (sCnt + lines).ToString & StrLine & "," & .Rows(iCnt)("FDsp").ToString & "," & StrErrorElse)
                                                            StrData = StrData & ", null"
                                                        Else
                                                            StrData = StrData & ", '" & StrGetMaster.TrimEnd.Replace("'", "''") & "'"
                                                        End If
                                                    Case 2
                                                        '文字数が指定文字数より多い場合、指定文字数までの文字列を取得
                                                        StrData = StrData & ", '" & Strings.Left(StrGetMaster, CInt(.Rows(iCnt)("FLeng"))).Replace("'", "''") & "'"
                                                    Case 3
                                                        '文字数が指定文字数より多い場合、指定文字数までの文字列を取得
                                                        StrData = StrData & ", '" & Strings.Left(StrGetMaster.TrimEnd, CInt(.Rows(iCnt)("FLeng"))).Replace("'", "''") & "'"
                                                End Select
                                        End Select
                                    End If
                                End If
                        End Select
                    End With
                Next

                ' The header insert pairs strImpHead with this record's values. SInsertRow
                ' receives the record position and log state together with the command text set
                ' just above.
                If "" <> StrData Then
                    PD_command_WORK.CommandText = strImpHead & " values ( " & StrData & " ) "
                    SInsertRow(FilePath, sCnt, StrLine, lineDataCSV, intBeforeGyo, StrErrCount)
                End If

                'データ数分の行書込処理
                If blnInput = True Then
                    For i = 0 To TDataColumnsId
                        ' With blnInput set, each slot already holds its key prefix. Every slot
                        ' from 0 to sLinesCount - 1 therefore gives a WInportLines insert for each
                        ' record.
                        If "" <> kStrDataA(i) Then
                            PD_command_WORK.CommandText = strImpLines & " values ( " & kStrDataA(i) & " ) "
                            SInsertRow(FilePath, sCnt, StrLine, lineDataCSV, intBeforeGyo, StrErrCount)
                        End If
                    Next
                End If
            Next
        Else
            ' Same per-record steps as the Siki loop; only the source of header values differs.
            For sCnt = intDLine To TDatacount
                StrData = ""
                kStrDataA = New String(intDLineId) {} 'チェックデータクリア

                lCount += 1
                lineCount += 1

                If IntNo Then
                    strNo += 1
                End If

                If strStc Then
                    strLNo += 1
                End If

                If lCount = 100 Then
                    lCount = 0

                    'プログレス値処理
                    Application.DoEvents()
                End If

                If S_CANCEL = True Then GoTo SRET_END

                Me.progressBar1.Value = sCnt + 1

                ' The record is taken by index, which is its position in the file counting from 0.
                lineData = objRData(sCnt)
                intColumns = lineData.Length

                If CustomBlankLine = True Then
                    For sColumns = 0 To lineData.Length - 1
                        If lineData(sColumns).ToString <> Nothing Then Exit For
                    Next
                    If sColumns = lineData.Length Then Continue For
                End If

                lineDataCSV = Nothing
                For sColumns = 0 To lineData.Length - 1
                    lineDataCSV = lineDataCSV & "," & lineData(sColumns).ToString
                Next
                lineDataCSV = lineDataCSV.Substring(1)

                If strFld = -1 Then
                    StrData = StrData & "'0'"
                Else
                    If IntNo = True Then
                        StrData = StrData & "'" & strNo.ToString & "'"
                    Else
                        Try
                            StrData = StrData & "'" & lineData(strFld).ToString.Replace("'", "''") & "'"
                        Catch exError As Exception
                            If sCnt <> intBeforeGyo Then
                                Stextrec(FilePath, (sCnt + 1).ToString & StrLine & "," & lineDataCSV)
                                intBeforeGyo = sCnt
                                StrErrCount += 1
                            End If
                            Stextrec(FilePath, (sCnt + 1).ToString & StrLine & ",登録番号," & Err.Description)
                        End Try

                    End If
                End If
                If strStc = True Then
                    StrData = StrData & ", '" & strLNo.ToString & "'"
                End If

                '明細登録が必要な場合の処理
                If blnInput = True Then
                    For i As Integer = 0 To TDataColumnsId
                        If strFld = -1 Then
                            kStrDataA(i) = "'0'"
                        Else
                            If IntNo = True Then
                                kStrDataA(i) = "'" & strNo.ToString & "'"
                            Else
                                kStrDataA(i) = "'" & lineData(strFld).Replace("'", "''") & "'"
                            End If
                        End If
                        If strStc = True Then
                            kStrDataA(i) &= ", '" & strLNo.ToString & "'"
                        End If
                        kStrDataA(i) &= ", '" & (i + 1).ToString & "'"
                    Next
                End If

                ' Definitions are applied as in the Siki loop. Counters, key values and detail
                ' slots are already set for this record.
                StrGetMaster = Nothing
                For iCnt = 0 To cntDatatable
                    '行項目設定
                    With datatableRec
                        If "Skip" = CStr(.Rows(iCnt)("FName")) Then Continue For
                        strDataField = CInt(.Rows(iCnt)("FLine")) - 1
                        impOrder = CInt(.Rows(iCnt)("OrderNo")) - 1
                        If CustomFieldCut = True Then
                            If impOrder >= intColumns Then Continue For
                        End If

                        'エラーモードの場合
                        If strOrd = impOrder Then
                            ' An empty value in the required column strOrd is logged with the
                            ' record's 1-based position.
                            If lineData(impOrder).ToString = Nothing Then
                                If sCnt <> intBeforeGyo Then
                                    Stextrec(FilePath, (sCnt + 1).ToString & StrLine & "," & lineDataCSV)
                                    intBeforeGyo = sCnt
                                    StrErrCount = StrErrCount + 1
                                End If

                                Stextrec(FilePath, (sCnt + 1).ToString & StrLine & "," & .Rows(iCnt)("FDsp").ToString & "," & StrErrMatchData)
                            End If
                        End If

                        Select Case datatableRec.Rows(iCnt)("FName").ToString
                            Case "D_No", "L_No", "W_No"
                                Exit Select
                            Case "Update_Date"
                                '年月日なチェック
                                StrGetMaster = lineData(impOrder).ToString
                                ' Same Update_Date rule: the value must be at or after this moment
                                ' tomorrow, or the import stops.
                                If IsDate(StrGetMaster) AndAlso Date.Compare(CDate(StrGetMaster), Now().AddDays(1)) >= 0 Then
                                    StrData = StrData & ", #" & StrGetMaster & "#"
                                Else
                                    SMsg = basXML.PF_GETXMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "dRDataReadWrite", "MsgBox" & PF_XMLSTRING_INDEX("CheckErrUpdateSet"))
                                    MsgBox(SMsg.sMSGTEXT & vbCrLf & "※ " & (sCnt + 1).ToString & "行目の値をご確認ください。", SMsg.sMSGSTYLE, SMsg.sMSGTITLE)

                                    CustomSet = clsdRProgres.CustomSet.Stop_
                                    GoTo SRET_END
                                End If
                                Exit Select

                            Case Else
                                If strDataField >= 0 Then
                                    '明細項目
                                    If lineData(impOrder) = Nothing Then
                                        '空白の場合、nullを設定
                                        Select Case .Rows(iCnt)("FType").ToString
                                            Case "チェック"
                                                kStrDataA(strDataField) = kStrDataA(strDataField) & ", False"
                                            Case Else
                                                kStrDataA(strDataField) = kStrDataA(strDataField) & ", null"
                                        End Select
                                    Else
                                        StrGetMaster = lineData(impOrder).Replace(vbCr, Nothing).Replace(vbLf, Nothing)
                                        Select Case .Rows(iCnt)("FType").ToString
                                            Case "チェック"
                                                Try
                                                    Boolean.Parse(StrGetMaster)
                                                    kStrDataA(strDataField) = kStrDataA(strDataField) & ", " & StrGetMaster
                                                Catch ex As Exception
                                                    If sCnt <> intBeforeGyo Then
                                                        Stextrec(FilePath, (sCnt + 1).ToString & StrLine & "," & lineDataCSV)
                                                        intBeforeGyo = sCnt
                                                        StrErrCount = StrErrCount + 1
                                                    End If
                                                    Stextrec(FilePath, (sCnt + lines).ToString & StrLine & "," & .Rows(iCnt)("FDsp").ToString & "," & StrErrorBoolean)
                                                    kStrDataA(strDataField) = kStrDataA(strDataField) & ", False"
                                                End Try

                                            Case "日付", "日時"
                                                '年月日なチェック
                                                If IsDate(StrGetMaster) Then
                                                    kStrDataA(strDataField) = kStrDataA(strDataField) & ", #" & StrGetMaster & "#"
                                                Else
                                                    If sCnt <> intBeforeGyo Then
                                                        Stextrec(FilePath, (sCnt + lines).ToString & StrLine & "," & lineDataCSV)
                                                        intBeforeGyo = sCnt
                                                        StrErrCount = StrErrCount + 1
                                                    End If
                                                    Stextrec(FilePath, (sCnt + lines).ToString & StrLine & "," & .Rows(iCnt)("FDsp").ToString & "," & StrErrorDate)
                                                    kStrDataA(strDataField) = kStrDataA(strDataField) & ", null"
                                                End If
                                                Exit Select

                                            Case "数値"
                                                '数値なチェック
                                                If IsNumeric(StrGetMaster) = True Then
                                                    kStrDataA(strDataField) = kStrDataA(strDataField) & ", " & StrGetMaster.Replace(",", "")
                                                Else
                                                    If sCnt <> intBeforeGyo Then
                                                        Stextrec(FilePath, (sCnt + lines).ToString & StrLine & "," & lineDataCSV)
                                                        intBeforeGyo = sCnt
                                                        StrErrCount = StrErrCount + 1
                                                    End If
                                                    Stextrec(FilePath, (sCnt + lines).ToString & StrLine & "," & .Rows(iCnt)("FDsp").ToString & "," & StrErrorNumeric)

                                                    kStrDataA(strDataField) = kStrDataA(strDataField) & ", null"
                                                End If
                                                Exit Select
                                            Case Else
                                                Select Case Number_Write
                                                    Case 0
                                                        If BasConst.P_SJis.GetByteCount(StrGetMaster) > CInt(.Rows(iCnt)("FLeng")) Then
                                                            If sCnt <> intBeforeGyo Then
                                                                Stextrec(FilePath, (sCnt + lines).ToString & StrLine & "," & lineDataCSV)
                                                                intBeforeGyo = sCnt
                                                                StrErrCount = StrErrCount + 1
                                                            End If
                                                            Stextrec(FilePath, (sCnt + lines).ToString & StrLine & "," & .Rows(iCnt)("FDsp").ToString & "," & StrErrorElse)
                                                            kStrDataA(strDataField) = kStrDataA(strDataField) & ", null"
                                                        Else
                                                            kStrDataA(strDataField) = kStrDataA(strDataField) & ", '" & StrGetMaster.Replace("'", "''") & "'"
                                                        End If
                                                    Case 1
                                                        If BasConst.P_SJis.GetByteCount(StrGetMaster.TrimEnd) > CInt(.Rows(iCnt)("FLeng")) Then
                                                            If sCnt <> intBeforeGyo Then
                                                                Stextrec(FilePath, (sCnt + lines).ToString & StrLine & "," & lineDataCSV)
                                                                intBeforeGyo = sCnt
                                                                StrErrCount = StrErrCount + 1
                                                            End If
                                                            Stextrec(FilePath, (sCnt + lines).ToString & StrLine & "," & .Rows(iCnt)("FDsp").ToString & "," & StrErrorElse)
                                                            kStrDataA(strDataField) = kStrDataA(strDataField) & ", null"
                                                        Else
                                                            kStrDataA(strDataField) = kStrDataA(strDataField) & ", '" & StrGetMaster.TrimEnd.Replace("'", "''") & "'"
                                                        End If
                                                    Case 2
                                                        '文字数が指定文字数より多い場合、指定文字数までの文字列を取得
                                                        kStrDataA(strDataField) = kStrDataA(strDataField) & ", '" & Strings.Left(StrGetMaster, CInt(.Rows(iCnt)("FLeng"))).Replace("'", "''") & "'"
                                                    Case 3
                                                        '文字数が指定文字数より多い場合、指定文字数までの文字列を取得
                                                        kStrDataA(strDataField) = kStrDataA(strDataField) & ", '" & Strings.Left(StrGetMaster.TrimEnd, CInt(.Rows(iCnt)("FLeng"))).Replace("'", "''") & "'"
                                                End Select
                                        End Select
                                    End If
                                Else
                                    '見出し項目
                                    If lineData(impOrder) = Nothing Then
                                        '空白の場合、nullを設定
                                        Select Case .Rows(iCnt)("FType").ToString
                                            Case "チェック"
                                                StrData = StrData & ", False"
                                            Case Else
                                                StrData = StrData & ", null"
                                        End Select
                                    Else
                                        ' The header value comes straight from its file column,
                                        ' with line breaks removed as for detail values.
                                        StrGetMaster = lineData(impOrder).Replace(vbCr, Nothing).Replace(vbLf, Nothing)
                                        Select Case .Rows(iCnt)("FType").ToString
                                            Case "チェック"
                                                Try
                                                    Boolean.Parse(StrGetMaster)
                                                    StrData = StrData & ", " & StrGetMaster
                                                Catch ex As Exception
                                                    If sCnt <> intBeforeGyo Then
                                                        Stextrec(FilePath, (sCnt + lines).ToString & StrLine & "," & lineDataCSV)
                                                        intBeforeGyo = sCnt
                                                        StrErrCount = StrErrCount + 1
                                                    End If
                                                    Stextrec(FilePath, (sCnt + lines).ToString & StrLine & "," & .Rows(iCnt)("FDsp").ToString & "," & StrErrorBoolean)
                                                    StrData = StrData & ", False"
                                                End Try

                                            Case "日付", "日時"
                                                '年月日なチェック
                                                If IsDate(StrGetMaster) Then
                                                    StrData = StrData & ", #" & StrGetMaster & "#"
                                                Else
                                                    If sCnt <> intBeforeGyo Then
                                                        Stextrec(FilePath, (sCnt + lines).ToString & StrLine & "," & lineDataCSV)
                                                        intBeforeGyo = sCnt
                                                        StrErrCount = StrErrCount + 1
                                                    End If
                                                    Stextrec(FilePath, (sCnt + lines).ToString & StrLine & "," & .Rows(iCnt)("FDsp").ToString & "," & StrErrorDate)
                                                    StrData = StrData & ", null"
                                                End If

                                            Case "数値"
                                                '数値なチェック
                                                If IsNumeric(StrGetMaster) Then
                                                    StrData = StrData & ", " & StrGetMaster.Replace(",", "")
                                                Else
                                                    If sCnt <> intBeforeGyo Then
                                                        Stextrec(FilePath, (sCnt + lines).ToString & StrLine & "," & lineDataCSV)
                                                        intBeforeGyo = sCnt
                                                        StrErrCount = StrErrCount + 1
                                                    End If
                                                    Stextrec(FilePath, (sCnt + lines).ToString & StrLine & "," & .Rows(iCnt)("FDsp").ToString & "," & StrErrorNumeric)
                                                    StrData = StrData & ", null"
                                                End If

                                            Case Else
                                                Select Case Number_Write
                                                    Case 0
                                                        ' Same byte-length limit against FLeng as for detail
                                                        ' text.
                                                        If BasConst.P_SJis.GetByteCount(StrGetMaster) > CInt(.Rows(iCnt)("FLeng")) Then
                                                            If sCnt <> intBeforeGyo Then
                                                                Stextrec(FilePath, (sCnt + lines).ToString & StrLine & "," & lineDataCSV)
                                                                intBeforeGyo = sCnt
                                                                StrErrCount = StrErrCount + 1
                                                            End If
                                                            Stextrec(FilePath, (sCnt + lines).ToString & StrLine & "," & .Rows(iCnt)("FDsp").ToString & "," & StrErrorElse)
                                                            StrData = StrData & ", null"
                                                        Else
                                                            StrData = StrData & ", '" & StrGetMaster.Replace("'", "''") & "'"
                                                        End If
                                                    Case 1
                                                        If BasConst.P_SJis.GetByteCount(StrGetMaster.TrimEnd) > CInt(.Rows(iCnt)("FLeng")) Then
                                                            If sCnt <> intBeforeGyo Then
                                                                Stextrec(FilePath, (sCnt + lines).ToString & StrLine & "," & lineDataCSV)
                                                                intBeforeGyo = sCnt
                                                                StrErrCount = StrErrCount + 1
                                                            End If
                                                            Stextrec(FilePath, (sCnt + lines).ToString & StrLine & "," & .Rows(iCnt)("FDsp").ToString & "," & StrErrorElse)
                                                            StrData = StrData & ", null"
                                                        Else
                                                            StrData = StrData & ", '" & StrGetMaster.TrimEnd.Replace("'", "''") & "'"
                                                        End If
                                                    Case 2
                                                        '文字数が指定文字数より多い場合、指定文字数までの文字列を取得
                                                        StrData = StrData & ", '" & Strings.Left(StrGetMaster, CInt(.Rows(iCnt)("FLeng"))).Replace("'", "''") & "'"
                                                    Case 3
                                                        '文字数が指定文字数より多い場合、指定文字数までの文字列を取得
                                                        StrData = StrData & ", '" & Strings.Left(StrGetMaster.TrimEnd, CInt(.Rows(iCnt)("FLeng"))).Replace("'", "''") & "'"
                                                End Select
                                        End Select
                                    End If
                                End If
                        End Select
                    End With
                Next

                ' One WInport insert for this record.
                If "" <> StrData Then
                    PD_command_WORK.CommandText = strImpHead & " values ( " & StrData & " ) "
                    SInsertRow(FilePath, sCnt, StrLine, lineDataCSV, intBeforeGyo, StrErrCount)
                End If

                'データ数分の行書込処理
                If blnInput = True Then
                    ' One WInportLines insert per detail slot.
                    For i = 0 To TDataColumnsId
                        If "" <> kStrDataA(i) Then
                            PD_command_WORK.CommandText = strImpLines & " values ( " & kStrDataA(i) & " ) "
                            SInsertRow(FilePath, sCnt, StrLine, lineDataCSV, intBeforeGyo, StrErrCount)
                        End If
                    Next
                End If
            Next

        End If

        ' After the loops, the WInport rows whose AutoNo is null are loaded, and WInportLines rows
        ' too when details are on. DtbW supplies the column list, while AdpL and DtbL go to
        ' SGetAddRcd.
        Dim DtbW As DataTable = New DataTable
        Dim DtbL As DataTable = New DataTable
        Dim Adp As OleDbDataAdapter
        Dim AdpL As OleDbDataAdapter
        Dim intMaxNo As Integer 'D_No最大値

        PD_SQLWORK = "Select * From WInport where AutoNo is null"
        Adp = New OleDbDataAdapter(PD_SQLWORK, PD_connection_WORK)
        Adp.Fill(DtbW)
        ' AdpL gets an empty adapter first, so the Dispose calls below have an object when details
        ' are off.
        AdpL = New OleDbDataAdapter()

        If blnInput = True Then
            PD_SQLWORK = "Select * From WInportLines where AutoNo is null"
            AdpL = New OleDbDataAdapter(PD_SQLWORK, PD_connection_WORK)
            AdpL.Fill(DtbL)
        End If

        strColumnNames = ""

        ' Builds strColumnNames from WInport's columns without AutoNo. The comma is added before
        ' the name test, so columns AutoNo, D_No, Name give D_No,Name.
        For sCnt = 0 To DtbW.Columns.Count - 1
            If strColumnNames <> "" Then strColumnNames = strColumnNames & ","
            If DtbW.Columns(sCnt).ColumnName <> "AutoNo" Then strColumnNames = strColumnNames & DtbW.Columns(sCnt).ColumnName
        Next

        '重複チェック
        Select Case PD_SYORI.sMenuRet
            Case "MS0101"
            Case Else
                If CustomMatchField <> "D_No" Then
                    If -1 <> strFld Then
                        '登録データの重複チェック
                        DtbW = New DataTable
                        ' Finds each D_No that appears more than once in the whole WInport table
                        ' and logs one line per value with StrErrOverlap.
                        PD_SQLWORK = "SELECT " & "D_No" & " From " & "WInport GROUP BY " & "D_No" & " HAVING Count(" & "D_No" & ")>1"
                        Adp = New OleDbDataAdapter(PD_SQLWORK, PD_connection_WORK)
                        Adp.Fill(DtbW)

                        strOverCheck = DtbW.Rows.Count

                        If strOverCheck > 0 Then
                            For sCnt = 0 To strOverCheck - 1
                                Stextrec(FilePath, StrErrOverlap & "," & DtbW.Rows(sCnt).Item(0).ToString)
                            Next
                        End If

                        'マスタデータとの重複チェック
                        DtbW = New DataTable
                        ' Joins DMData on the DATA connection with WInport in the work database,
                        ' named as [folder\_work.mdb].[WInport]. Each match is a D_No already
                        ' registered and is logged with StrErrMasterOverlap.
                        PD_SQLWORK = "SELECT " & "DMData.D_No FROM DMData INNER JOIN [" & PD_SYSTEM_SETTING.sWorkFolder & "\_work.mdb].[WInport]" & " ON " & "DMData.D_No = WInport.D_No"
                        Adp = New OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
                        Adp.Fill(DtbW)

                        strWriteLineCount = DtbW.Rows.Count

                        If strWriteLineCount > 0 Then
                            For sCnt = 0 To strWriteLineCount - 1
                                Stextrec(FilePath, StrErrMasterOverlap & "," & DtbW.Rows(sCnt).Item(0).ToString)
                            Next
                        End If

                    End If
                End If
        End Select

        ' Any duplicate stops the import after showing the log path. Nothing is registered, and
        ' control falls through to SRET_END.
        If strOverCheck <> 0 OrElse strWriteLineCount <> 0 Then
            SMsg = basXML.PF_GETXMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "dRDataReadWrite", "MsgBox" & PF_XMLSTRING_INDEX("CheckErrOverlap"))
            MsgBox(SMsg.sMSGTEXT & FilePath, SMsg.sMSGSTYLE, SMsg.sMSGTITLE)

            CustomSet = clsdRProgres.CustomSet.Stop_

            Try
                ' Disposal errors are ignored.
                DtbW.Dispose()
                Adp.Dispose()
                DtbL.Dispose()
                AdpL.Dispose()
            Catch ex As Exception

            End Try
        Else
            ' Field errors leave the choice to the user. Yes stops the import. Any other answer
            ' registers the records, with failed fields held as null or False.
            If StrErrCount <> 0 Then
                SMsg = basXML.PF_GETXMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "dRDataReadWrite", "MsgBox" & PF_XMLSTRING_INDEX("CheckErrType"))

                If MsgBoxResult.Yes = MsgBox(SMsg.sMSGTEXT & FilePath, SMsg.sMSGSTYLE, SMsg.sMSGTITLE) Then
                    CustomSet = clsdRProgres.CustomSet.Stop_
                    Try
                        DtbW.Dispose()
                        Adp.Dispose()
                        DtbL.Dispose()
                        AdpL.Dispose()
                    Catch ex As Exception

                    End Try

                    GoTo SRET_END
                End If
            End If

            'DMに新しいデータを登録します。
            If CustomSyori = "TextInput" Then
                ' Only the TextInput process registers the staged rows through SGetAddRcd and then
                ' moves the numbering counters in SSSetting.
                Call SGetAddRcd(datatableRec, strColumnNames, blnInput, blnInputAdd, AdpL, DtbL)

                Try
                    With PD_command_DATA
                        If IntNo Then
                            ' With numbering on, strNo holds the last number issued, so the
                            ' counter becomes strNo + 1.
                            .CommandText = "Update SSSetting Set DATANO_COUNT = " & (strNo + 1).ToString
                        Else
                            ' Otherwise the counter becomes strNo + 1 when strNo is above the
                            ' maximum D_No + 1, and the maximum + 1 when it is not. With a maximum
                            ' of 50, strNo 0 gives 51 and strNo 60 gives 61.
                            .CommandText = "Select Max(D_No) As DMX From DMData"
                            ' On an empty DMData, Max returns null and CInt fails. The empty Catch
                            ' below then skips both counter updates, and the import still
                            ' finishes.
                            intMaxNo = CInt(PD_command_DATA.ExecuteScalar())

                            If strNo > intMaxNo + 1 Then
                                .CommandText = "Update SSSetting Set DATANO_COUNT = " & (strNo + 1).ToString
                            Else
                                .CommandText = "Update SSSetting Set DATANO_COUNT = " & (intMaxNo + 1).ToString
                            End If
                        End If

                        ' Writes whichever DATANO_COUNT value was chosen above.
                        .ExecuteNonQuery()

                        If strStc Then
                            ' The work-number counter moves to one past the last W_No used.
                            .CommandText = "Update SSSetting Set WORKNO_COUNT = " & (strLNo + 1).ToString

                            .ExecuteNonQuery()
                        End If

                    End With
                Catch ex As Exception

                End Try
            End If

            Try
                DtbW.Dispose()
                Adp.Dispose()
                DtbL.Dispose()
                AdpL.Dispose()
            Catch ex As Exception

            End Try

            '書込終了後ファイル削除
            If CustomSyori = "TextInput" Then
                ' The source file is deleted only when a TextInput run gets past the checks and
                ' CustomFileDelete is set. A stopped or cancelled run keeps it.
                If CustomFileDelete = True Then
                    Call PF_FILEDELETE(strGETFile, False)
                End If
            End If

        End If

' Every exit, whether finished, stopped or cancelled, ends here and closes and disposes this form.
SRET_END:
        Me.Close()
        Me.Dispose()
    End Sub

#End Region

#End Region

End Class
