' Validates a dropped CSV, tab-separated TXT or Excel file by reading only its header row, and
' returns the field names joined by "|" along with the field count. Other routines test strings
' for single-byte or special characters, normalize postal codes, pick a text encoding from a
' byte-order mark and find a form's MdiClient. Two postal routines look up a code from an address
' by querying YBNO_ALL with ever-shorter address prefixes, using module-level OleDb objects.
' Prompts are read through PF_XMLMSGBOX and PF_GETXMLMSGBOX from files named in PD_SYSTEM_SETTING,
' and several rejection prompts end the whole process when the user answers No.
Imports System.Text

Module BasFunction

    '===============================================================================
    '   機能      : DROPされたファイルのチェック
    '   返り      : STRING
    '   機能説明  : EXCEL/CSV/TXT
    '-------------------------------------------------------------------------------
    Public Function PF_DROPFILECHECK(ByRef StrFile As String, ByRef IFldCt As Integer, Optional ByRef StrSheet As String = "") As String
        ' Returns the header names, each preceded by "|". For example, a CSV whose first line is
        ' 'Code,Name' gives "|Code|Name" and sets IFldCt to 2. For Excel it also returns the
        ' chosen sheet through StrSheet. Each rejection clears StrFile and jumps to PSEXIT, past
        ' the Return, so the function yields Nothing. Rejections are an unknown extension, more
        ' than 200 fields, an empty header name, an unopenable workbook or a cancelled sheet
        ' choice.
        Dim StrRet As String = Nothing
        Dim strDELIMITER As String
        Dim CharSet As Encoding
        Dim MyParser As Microsoft.VisualBasic.FileIO.TextFieldParser
        Dim asString() As String
        ' The extension is upper-cased before comparison, so '.csv' and '.CSV' take the same
        ' branch.
        Select Case System.IO.Path.GetExtension(StrFile).ToUpper
            Case ".CSV", ".TXT"
                ' The delimiter and encoding are fixed by the extension and not detected from the
                ' file: comma and Shift_JIS for CSV, tab and UTF-16 for TXT.
                If ".CSV" = System.IO.Path.GetExtension(StrFile).ToUpper Then
                    strDELIMITER = ","
                    CharSet = Encoding.GetEncoding("Shift_JIS")
                Else
                    strDELIMITER = vbTab
                    CharSet = Encoding.GetEncoding("utf-16")
                End If
                MyParser = New Microsoft.VisualBasic.FileIO.TextFieldParser(StrFile, CharSet) With {
                    .TextFieldType = FileIO.FieldType.Delimited,
                    .HasFieldsEnclosedInQuotes = True,
                    .TrimWhiteSpace = True
                }
                MyParser.SetDelimiters(strDELIMITER)
                ' Only the first record, the header row, is read. The Finally closes the parser
                ' even when reading throws, and that exception then reaches the caller because
                ' there is no Catch.
                Try
                    asString = MyParser.ReadFields
                Finally
                    MyParser.Close()
                End Try
                ' ReadFields returns Nothing when there is no data, so an empty file becomes one
                ' empty field. The empty-name check below then rejects it, instead of the code
                ' failing on asString.Length.
                If asString Is Nothing Then asString = New String() {""}
                ' More than 200 fields is refused. Answering No to the prompt calls
                ' Environment.Exit(0) and ends the process at once, while Yes only abandons this
                ' file.
                If 200 < asString.Length Then
                    If MsgBoxResult.No = PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "FMMain", "MsgBox" & PF_XMLSTRING_INDEX("DropFieldOver")) Then
                        System.Environment.Exit(0)
                    End If
                    StrFile = Nothing : StrRet = Nothing
                    GoTo PSEXIT
                Else
                    IFldCt = asString.Length
                    For P_i As Integer = 0 To asString.Length - 1
                        ' In Visual Basic, Nothing = "" is True, so this catches an empty header
                        ' cell; TrimWhiteSpace also turns a blank-only cell into one. For example,
                        ' 'A,,C' stops at the second field.
                        If Nothing = asString(P_i).ToString Then
                            If MsgBoxResult.No = PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "FMMain", "MsgBox" & PF_XMLSTRING_INDEX("DropHeaderOut")) Then
                                System.Environment.Exit(0)
                            End If
                            StrFile = Nothing : StrRet = Nothing
                            GoTo PSEXIT
                        Else
                            ' StrRet starts as Nothing, and concatenating Nothing acts as an empty
                            ' string, so the first accepted name yields "|A".
                            StrRet = StrRet & "|" & asString(P_i).ToString
                        End If
                    Next
                End If
            Case ".XLS", ".XLSX"
                Dim DseCONNECTION As System.Data.OleDb.OleDbConnection
                Dim dRDropSheet As dRDropExcelSheet
                ' This first connection is opened and closed only to prove that the ACE provider
                ' can open the file. Any failure here, including a missing provider, leads to the
                ' DropExcelOut prompt before the sheet dialog is shown.
                Try
                    If ".XLSX" = (System.IO.Path.GetExtension(StrFile).ToUpper) Then
                        ' .xlsx files use the 'Excel 12.0 Xml' properties, and .xls files use
                        ' 'Excel 8.0' with IMEX=1. HDR=Yes makes the provider treat the first
                        ' sheet row as column names, and those names become the returned header
                        ' list.
                        DseCONNECTION = New System.Data.OleDb.OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & StrFile & ";Extended Properties=""Excel 12.0 Xml;HDR=Yes""")
                    Else
                        DseCONNECTION = New System.Data.OleDb.OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & StrFile & ";Extended Properties=""Excel 8.0;HDR=Yes;IMEX=1""")
                    End If
                    DseCONNECTION.Open() : DseCONNECTION.Close() : DseCONNECTION.Dispose()
                Catch ex As Exception
                    If MsgBoxResult.No = PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "FMMain", "MsgBox" & PF_XMLSTRING_INDEX("DropExcelOut")) Then
                        System.Environment.Exit(0)
                    End If
                    StrFile = Nothing : StrRet = Nothing
                    GoTo PSEXIT
                End Try
                ''---- sheet取得
                dRDropSheet = New dRDropExcelSheet With {
                    .csDROPFILE = StrFile,
                    .StartPosition = FormStartPosition.CenterParent
                }
                ' The dialog receives the file path and supplies the sheet name through
                ' csDROPSHEET. Any result other than OK abandons the file.
                If DialogResult.OK = dRDropSheet.ShowDialog Then
                    StrSheet = dRDropSheet.csDROPSHEET
                    ' The ACE provider addresses worksheets with a trailing '$', so 'Sheet1'
                    ' becomes 'Sheet1$' for the bracketed table name in the SELECT. A name already
                    ' ending in '$' is left as is.
                    If "$" <> StrSheet.Substring(StrSheet.Length - 1, 1) Then
                        StrSheet = StrSheet & "$"
                    End If
                Else
                    StrFile = Nothing : StrRet = Nothing
                    GoTo PSEXIT
                End If
                ''---- sheet取得
                If ".XLSX" = (System.IO.Path.GetExtension(StrFile).ToUpper) Then
                    ' The connection is built again from the same string because the probe
                    ' connection was already disposed.
                    DseCONNECTION = New System.Data.OleDb.OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & StrFile & ";Extended Properties=""Excel 12.0 Xml;HDR=Yes""")
                Else
                    DseCONNECTION = New System.Data.OleDb.OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & StrFile & ";Extended Properties=""Excel 8.0;HDR=Yes;IMEX=1""")
                End If
                DseCONNECTION.Open()
                ' The whole sheet is filled into a DataTable only to learn its columns, so a large
                ' sheet is read in full here.
                Dim DseADAPTER As New System.Data.OleDb.OleDbDataAdapter("Select * From [" & StrSheet & "]", DseCONNECTION)
                Dim DseTABLE As New System.Data.DataTable : DseADAPTER.Fill(DseTABLE) : DseADAPTER.Dispose()
                DseCONNECTION.Close() : DseCONNECTION.Dispose()
                If 200 < DseTABLE.Columns.Count Then
                    If MsgBoxResult.No = PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "FMMain", "MsgBox" & PF_XMLSTRING_INDEX("DropFieldOver")) Then
                        System.Environment.Exit(0)
                    End If
                    StrFile = Nothing : StrRet = Nothing
                    GoTo PSEXIT
                Else
                    IFldCt = DseTABLE.Columns.Count
                    ' P_i is not declared in this scope. It is set to 0 so that the column walk
                    ' starts from the first column.
                    P_i = 0
                    While P_i <= DseTABLE.Columns.Count - 1
                        ' The same rules apply as in the text branch: an empty column name stops
                        ' with DropHeaderOut, and any other name is appended after "|".
                        If Nothing = DseTABLE.Columns.Item(P_i).ColumnName.ToString Then
                            If MsgBoxResult.No = PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "FMMain", "MsgBox" & PF_XMLSTRING_INDEX("DropHeaderOut")) Then
                                System.Environment.Exit(0)
                            End If
                            StrFile = Nothing : StrRet = Nothing
                            GoTo PSEXIT
                        Else
                            StrRet = StrRet & "|" & DseTABLE.Columns.Item(P_i).ColumnName.ToString
                        End If
                        P_i += 1
                    End While
                End If
            Case Else
                ' Any other extension, including none, shows DropFileOut and is rejected in the
                ' same way.
                If MsgBoxResult.No = PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "FMMain", "MsgBox" & PF_XMLSTRING_INDEX("DropFileOut")) Then
                    System.Environment.Exit(0)
                End If
                StrFile = Nothing : StrRet = Nothing
                GoTo PSEXIT
        End Select
        Return StrRet
PSEXIT:
    End Function
    '===============================================================================
    '   機能      : 半角チェック
    '   返り      : True:半角 False:半角以外
    '-------------------------------------------------------------------------------
    Public Function PF_HANKAKUCHECK(ByVal StrIn As String) As Boolean
        ' Compares the character count with the byte count from P_SJis.GetByteCount; the two are
        ' equal only when every character encodes to one byte. For example, 'AB1' gives 3 and 3
        ' and returns True, while a single double-byte character makes the byte count larger and
        ' returns False. StrIn must not be Nothing.
        Return (StrIn.Length = P_SJis.GetByteCount(StrIn))
    End Function
    '===============================================================================
    '   機能      : 数値からカンマ.ピリオド除去
    '   返り      : NUMERIC
    '-------------------------------------------------------------------------------
    Public Function PF_NUMERICFRAMING(ByVal StrIn As String) As String

        ' Removes every period and comma without checking the rest of the text, so '1,234.50'
        ' becomes '123450'. The decimal point is dropped rather than rounded, and Nothing gives an
        ' empty string.
        If StrIn Is Nothing Then
            Return ""
        Else
            Dim StrRET As String = StrIn.Replace(".", "")
            StrRET = StrRET.Replace(",", "")
            Return StrRET
        End If
    End Function
    '===============================================================================
    '   機能      : 郵便番号整形ー全角数字を半角
    '   返り      : NNN-NNNN
    '-------------------------------------------------------------------------------
    Public Function PF_POSTALNORMAL(Optional StrPst As String = "") As String
        ' Both the default "" and Nothing take this branch, because Visual Basic compares Nothing
        ' as equal to the empty string.
        If "" = StrPst Then
            Return ""
        Else
            ' StrConv with Narrow turns full-width digits into half-width ones before the digit
            ' filter runs.
            Dim StrTMP1 As String = StrConv(StrPst, VbStrConv.Narrow, 0).Trim
            Dim StrTMP2 As String = ""
            ' Only digits are kept; input hyphens and other characters are skipped, and a '-' is
            ' added right after the third digit. For example, '１２３－４５６７' narrows to '123-4567',
            ' then builds '123' and '123-', and returns '123-4567' once the length reaches 8,
            ' ignoring any later characters. Shorter input returns what was built, so '12345'
            ' gives '123-45'.
            For iCal As Integer = 0 To StrTMP1.Length - 1
                Select Case StrTMP1.Substring(iCal, 1)
                    Case "0", "1", "2", "3", "4", "5", "6", "7", "8", "9"
                        StrTMP2 = StrTMP2 & StrTMP1.Substring(iCal, 1)
                        If 3 <> StrTMP2.Length Then
                            If 8 = StrTMP2.Length Then
                                Return StrTMP2
                            End If
                        Else
                            StrTMP2 = StrTMP2 & "-"
                        End If
                    Case "-"
                End Select
            Next iCal
            Return StrTMP2
        End If

    End Function
    '===============================================================================
    '   機能      : MDI中に含まれているクライアントを得る
    '   返り      : MdiClientNAME
    '   機能説明  : MDIザインの楽送で使用
    '-------------------------------------------------------------------------------
    Public Function PF_GETMDICLIENT(ByVal F As Form) As MdiClient
        ' Only the form's direct child controls are searched. A form with IsMdiContainer set holds
        ' its MdiClient there, and any other form returns Nothing.
        For Each TMPCON As Control In F.Controls
            If TypeOf TMPCON Is MdiClient Then
                Return CType(TMPCON, MdiClient)
            End If
        Next TMPCON
        Return Nothing
    End Function
    '===============================================================================
    '   機能      : 外字確認
    '   返り      : 0:なし 1:外字 2:環境依存文字
    '-------------------------------------------------------------------------------
    Public Function PF_isGaiji2(ByVal StrIn As String) As Integer
        ' On Error sends any runtime failure to PERR, which shows a message box and leaves the
        ' function with the value already set, which is 0.
        On Error GoTo PERR
        If "" = StrIn Then
            Return 0
        Else
            Dim PinCT As Integer = StrIn.Length - 1
            PF_isGaiji2 = 0
            For iCal As Integer = 0 To PinCT
                ' Asc gives the character's code in the current ANSI code page, and for a
                ' double-byte character that code is negative, so Hex yields eight digits starting
                ' with FFFF. The Case ranges compare these hex strings as text: the first range
                ' returns 1 and the next two return 2. Single-byte characters give short strings
                ' such as '41' and fall into none of the ranges.
                Select Case Hex(Asc(StrIn.Substring(iCal, 1)))
                    Case "FFFFF040" To "FFFFF9FC"
                        Return 1
                    Case "FFFF8740" To "FFFF879C"
                        Return 2
                    Case "FFFFFA40" To "FFFFFFEF"
                        Return 2
                    ' Asc also returns 3F for a character the code page cannot represent. A real
                    ' '?' is skipped, and any other such character is tested against the same AscW
                    ' ranges as PF_isGaiji, giving 1 on a match and 2 otherwise.
                    Case "3F"
                        If "?" = StrIn.Substring(iCal, 1) Then Continue For
                        If 57344 <= AscW(StrIn.Substring(iCal, 1)) And AscW(StrIn.Substring(iCal, 1)) <= 63743 Then
                            Return 1
                        End If
                        If 1048448 <= AscW(StrIn.Substring(iCal, 1)) And AscW(StrIn.Substring(iCal, 1)) <= 16777215 Then
                            Return 1
                        End If
                        If 1113984 <= AscW(StrIn.Substring(iCal, 1)) And AscW(StrIn.Substring(iCal, 1)) <= 1114111 Then
                            Return 1
                        End If
                        Return 2
                End Select
            Next iCal
        End If
        Exit Function
PERR:   MsgBox("環境依存文字を含む外字確認処理エラー(PF_isGaiji2)" & vbCrLf & Err.Number & ":" & Err.Description, 0, "楽送")
    End Function

    '===============================================================================
    '   機能      : 外字確認
    '   返り      : TRUE 外字
    '-------------------------------------------------------------------------------
    Public Function PF_isGaiji(ByVal StrIn As String) As Boolean
        ' Returns True at the first character whose AscW value falls in one of the listed ranges,
        ' and False otherwise. An empty or Nothing string returns False at once. For example,
        ' 'ABC' gives 65, 66 and 67, none of them in range, so the result is False.
        On Error GoTo PERR
        If "" = StrIn Then
            Return False
        Else
            Dim PinCT As Integer = StrIn.Length - 1
            PF_isGaiji = False
            For iCal As Integer = 0 To PinCT
                Select Case AscW(StrIn.Substring(iCal, 1))
                    Case 57344 To 63743
                        Return True
                    Case 1048448 To 16777215
                        Return True
                    Case 1113984 To 1114111
                        Return True
                End Select
            Next iCal
        End If
        Exit Function
' An error shows this message and returns False, the value set before the loop.
PERR:   MsgBox("外字確認処理エラー(PF_isGaiji)" & vbCrLf & Err.Number & ":" & Err.Description, 0, "楽送")
    End Function
    '===============================================================================
    '   機能      : 文字コードの判定
    '   返り      : Encoding
    '   機能説明  : BOMを調べ、UTF-8,UTF-16LE,UTF-16BE,UTF-32LE,UTF-32BEのみ判定 
    '   備考      : BOMがない場合はわからない。
    '   入り      : bytes  バイト型配列
    '-------------------------------------------------------------------------------
    Public Function DetectEncodingFromBOM(ByVal bytes() As Byte) As Encoding
        ' Fewer than two bytes cannot hold any BOM. The later checks need 3 bytes for UTF-8 and 4
        ' for UTF-32BE, so a short array returns Nothing without being read past its end. The
        ' array itself must not be Nothing.
        If bytes.Length < 2 Then
            Return Nothing
        End If
        'UTF-16BE (BOMあり)
        If bytes(0) = &HFE AndAlso bytes(1) = &HFF Then
            Return New System.Text.UnicodeEncoding(True, True)
        End If
        'UTF-16LEか、UTF-32LE
        If bytes(0) = &HFF AndAlso bytes(1) = &HFE Then
            ' FF FE is the start of the UTF-32LE mark FF FE 00 00, so the longer mark is tested
            ' first. A two- or three-byte array starting with FF FE is treated as UTF-16LE.
            If 4 <= bytes.Length AndAlso bytes(2) = &H0 AndAlso bytes(3) = &H0 Then
                'UTF-32LE (BOMあり)
                Return New System.Text.UTF32Encoding(False, True)
            End If
            'UTF-16LE (BOMあり)
            Return New System.Text.UnicodeEncoding(False, True)
        End If
        If bytes.Length < 3 Then
            Return Nothing
        End If
        'UTF-8
        If bytes(0) = &HEF AndAlso bytes(1) = &HBB AndAlso bytes(2) = &HBF Then
            ' Each returned encoding is constructed to emit its BOM when used for writing. A
            ' result of Nothing leaves the caller to choose an encoding some other way.
            Return New System.Text.UTF8Encoding(True, True)
        End If
        If bytes.Length < 4 Then
            Return Nothing
        End If
        'UTF-32BE (BOMあり)
        If bytes(0) = &H0 AndAlso bytes(1) = &H0 _
        AndAlso bytes(2) = &HFE AndAlso bytes(3) = &HFF Then
            Return New System.Text.UTF32Encoding(True, True)
        End If
        Return Nothing
    End Function
    '===============================================================================
    '   機能      : 郵便番号未入力時支援
    '   返り      : YBNO
    '   機能説明  : 入力された住所から郵便番号を探す（複数該当時は選択）
    '-------------------------------------------------------------------------------
    Public Function PF_POSTALSUPPOTYBNO(ByVal getText As String,
                                        Optional ByVal getOpt As Integer = 0, Optional ByVal SetSelect As Boolean = True) As String

        ' Relies on shared module state: each call wraps a new adapter around PDCOMMAND_POST and
        ' replaces PD_DATATABLE_POST. The command's connection must therefore be set before the
        ' call, and afterwards the table holds the last query's rows. Returns 'NNN-NNNN', or an
        ' empty string when the input is empty, nothing matches or a query fails.
        Dim YBINDEX As Integer
        Dim ShiCT As Integer
        Dim xmlBOXTYPE As PD_XML_MSGBOX_TYPE

        Dim StrADDRESS1 As String
        Dim StrADDRESSs1 As String
        Dim OptCommand As String
        PDADAPTER_POST = New System.Data.OleDb.OleDbDataAdapter(PDCOMMAND_POST)
        PD_DATATABLE_POST = New DataTable
        StrADDRESS1 = getText
        If "" = StrADDRESS1 Then
            Return ""
        Else
            ' A leading prefecture name is recognised by its first three characters, or by four
            ' for the three four-character names. Otherwise StrADDRESSs1 stays Nothing and the
            ' search covers all prefectures.
            Select Case Left(StrADDRESS1, 3)
                Case "北海道", "青森県", "岩手県", "宮城県", "秋田県", "山形県", "福島県", "茨城県", "栃木県",
                     "群馬県", "埼玉県", "千葉県", "東京都", "新潟県", "富山県", "石川県", "福井県",
                     "山梨県", "長野県", "岐阜県", "静岡県", "愛知県", "三重県", "滋賀県", "京都府", "大阪府",
                     "兵庫県", "奈良県", "鳥取県", "島根県", "岡山県", "広島県", "山口県", "徳島県",
                     "香川県", "愛媛県", "高知県", "福岡県", "佐賀県", "長崎県", "熊本県", "大分県", "宮崎県",
                     "沖縄県"
                    StrADDRESSs1 = StrADDRESS1.Substring(0, 3)
                Case Else
                    Select Case Left(StrADDRESS1, 4)
                        Case "和歌山県", "神奈川県", "鹿児島県"
                            StrADDRESSs1 = StrADDRESS1.Substring(0, 4)
                        Case Else
                            StrADDRESSs1 = Nothing
                    End Select
            End Select

            ' The prefecture is cut from the search text only when something follows it, so input
            ' that is only a prefecture name is searched as it stands.
            If Nothing <> StrADDRESSs1 Then
                If StrADDRESS1.Length > StrADDRESSs1.Length Then
                    StrADDRESS1 = StrADDRESS1.Substring(StrADDRESSs1.Length)
                End If
                ' When sYBDICNEW is set, rows that have a SYANM value are excluded by requiring
                ' SYANM Is Null. The query text ends with an open quote, and each attempt appends
                ' the address prefix and the closing quote.
                If PD_SYSTEM_SETTING.sYBDICNEW Then
                    OptCommand = "SELECT * FROM YBNO_ALL WHERE SYANM Is Null And ADR1 = '" & StrADDRESSs1 & "' AND Replace(Replace(Fadr,'大字',''),'字','') = '"
                Else
                    OptCommand = "SELECT * FROM YBNO_ALL WHERE ADR1 = '" & StrADDRESSs1 & "' AND Replace(Replace(Fadr,'大字',''),'字','') = '"
                End If
            Else
                If PD_SYSTEM_SETTING.sYBDICNEW Then
                    OptCommand = "SELECT * FROM YBNO_ALL WHERE SYANM Is Null And Replace(Replace(Fadr,'大字',''),'字','') = '"
                Else
                    OptCommand = "SELECT * FROM YBNO_ALL WHERE Replace(Replace(Fadr,'大字',''),'字','') = '"
                End If
            End If

            ' The input loses 大字 and 字 in the same way the SQL strips them from Fadr, so both
            ' sides compare alike. 大字 must be removed first, because removing 字 first would leave
            ' a stray 大.
            StrADDRESS1 = StrADDRESS1.Replace("大字", "").Replace("字", "")

            Try

                ShiCT = StrADDRESS1.Length
                ' Tries the longest prefix first and drops one trailing character per attempt
                ' until some Fadr equals it, so the most specific match wins. For example, '丸の内1'
                ' is tried as '丸の内1', then '丸の内', then '丸の'. Single quotes are doubled so the SQL
                ' literal stays intact.
                For YBINDEX = ShiCT To 1 Step -1
                    PDCOMMAND_POST.CommandText = OptCommand & StrADDRESS1.Substring(0, YBINDEX).Replace("'", "''") & "'"
                    PD_DATATABLE_POST.Clear()
                    PDADAPTER_POST.Fill(PD_DATATABLE_POST)
                    If 0 < PD_DATATABLE_POST.Rows.Count Then
                        ' With exactly one row, or with getOpt = 1, the first row is used. YBNO is
                        ' split after its third character, so '1000005' becomes '100-0005'.
                        If 1 = PD_DATATABLE_POST.Rows.Count Or 1 = getOpt Then
                            Return (PD_DATATABLE_POST.Rows(0).Item("YBNO").ToString.Substring(0, 3) & "-" & PD_DATATABLE_POST.Rows(0).Item("YBNO").ToString.Substring(3))
                        Else
                            ' SetSelect = False also takes the first row instead of asking the
                            ' user.
                            If Not SetSelect Then
                                Return (PD_DATATABLE_POST.Rows(0).Item("YBNO").ToString.Substring(0, 3) & "-" & PD_DATATABLE_POST.Rows(0).Item("YBNO").ToString.Substring(3))
                            End If
                            ' The dialog gets a copy of the rows, and the CS_SELECT_ROWINDEX it
                            ' returns indexes the shared table, which is unchanged while the
                            ' dialog is open. Any answer other than Yes lets the loop continue, so
                            ' shorter prefixes are tried next and may return a different code.
                            Using FPostalAddressSelect As New dRPostalAddressSelect With {
                                .CS_TBL = PD_DATATABLE_POST.Copy(),
                                .StartPosition = FormStartPosition.CenterParent,
                                .CS_OPT = "ADRPOST"
                            }
                            If DialogResult.Yes = FPostalAddressSelect.ShowDialog Then
                                YBINDEX = FPostalAddressSelect.CS_SELECT_ROWINDEX
                                Return (PD_DATATABLE_POST.Rows(YBINDEX).Item("YBNO").ToString.Substring(0, 3) & "-" & PD_DATATABLE_POST.Rows(YBINDEX).Item("YBNO").ToString.Substring(3))
                            End If
                            End Using
                        End If
                    End If
                Next YBINDEX
                Return ""
            Catch ex As Exception
                ' Any failure, including a missing YBNO column or a code shorter than three
                ' characters, shows the PostalSupportErrAddress message with the error description
                ' and returns an empty string.
                xmlBOXTYPE = PF_GETXMLMSGBOX(PD_SYSTEM_SETTING.sErrMessageXML, "ErrMessage", "MsgBox" & PF_XMLSTRING_INDEX("PostalSupportErrAddress"))
                MsgBox(xmlBOXTYPE.sMSGTEXT & Err.Description, xmlBOXTYPE.sMSGSTYLE, xmlBOXTYPE.sMSGTITLE)
                Return ""
            End Try
        End If
    End Function
    '===============================================================================
    '   機能      : 郵便番号未入力時支援
    '   返り      : YBNO
    '   機能説明  : 都道府県名が入力された場合configに定義された郵便番号データで
    '             : 入力された住所を検索し、該当する郵便番号を返す。
    '             : 該当が複数ある場合、複数の郵便番号を返す
    '   備考      : BnAza-- True -- 字シーク
    '-------------------------------------------------------------------------------
    Public Function PfCleanPOSTAL(ByVal getText As String, Optional ByVal BnAza As Boolean = False) As String
        ' Uses the same prefecture split and prefix search as PF_POSTALSUPPOTYBNO, with three
        ' differences: Fadr must equal the prefix exactly without 大字/字 stripping, no dialog is
        ' shown, and several matches come back as one '/'-separated string. Queries run on
        ' PDCONNECTION_POST, which must already be open, because ExecuteScalar does not open a
        ' connection.
        Dim iiCT As Integer
        Dim icnt As Integer
        Dim StrADDRESS1 As String
        Dim StrADDRESSs1 As String
        Dim StrADDRESS4 As String
        Dim LstP_CT As Integer
        Dim YBNO As String
        Dim RESULTYBNOtble As IDataReader


        Dim xmlBOXTYPE As PD_XML_MSGBOX_TYPE
        StrADDRESS1 = getText
        If "" = StrADDRESS1 Then
            Return ""
        Else
            Select Case Left(StrADDRESS1, 3)
                Case "北海道", "青森県", "岩手県", "宮城県", "秋田県", "山形県", "福島県", "茨城県", "栃木県",
                     "群馬県", "埼玉県", "千葉県", "東京都", "新潟県", "富山県", "石川県", "福井県",
                     "山梨県", "長野県", "岐阜県", "静岡県", "愛知県", "三重県", "滋賀県", "京都府", "大阪府",
                     "兵庫県", "奈良県", "鳥取県", "島根県", "岡山県", "広島県", "山口県", "徳島県",
                     "香川県", "愛媛県", "高知県", "福岡県", "佐賀県", "長崎県", "熊本県", "大分県", "宮崎県",
                     "沖縄県"
                    StrADDRESSs1 = StrADDRESS1.Substring(0, 3)
                Case Else
                    Select Case Left(StrADDRESS1, 4)
                        Case "和歌山県", "神奈川県", "鹿児島県"
                            StrADDRESSs1 = StrADDRESS1.Substring(0, 4)
                        Case Else
                            StrADDRESSs1 = Nothing
                    End Select
            End Select

            ' StrADDRESS4 holds the WHERE condition up to the opening quote of the Fadr literal.
            ' Each attempt below appends the prefix and the closing quote.
            If Nothing <> StrADDRESSs1 Then
                If StrADDRESS1.Length > StrADDRESSs1.Length Then
                    StrADDRESS1 = StrADDRESS1.Substring(StrADDRESSs1.Length)
                End If
                If Not BnAza Then
                    If PD_SYSTEM_SETTING.sYBDICNEW Then
                        StrADDRESS4 = "SYANM Is Null And ADR1 = '" & StrADDRESSs1 & "' AND Fadr = '"
                    Else
                        StrADDRESS4 = "ADR1 = '" & StrADDRESSs1 & "' AND Fadr = '"
                    End If
                Else
                    If PD_SYSTEM_SETTING.sYBDICNEW Then
                        StrADDRESS4 = "SYANM Is Null And ADR1 = '" & StrADDRESSs1 & "' AND Fadr = '"
                    Else
                        StrADDRESS4 = "ADR1 = '" & StrADDRESSs1 & "' AND Fadr = '"
                    End If
                End If
            Else
                If Not BnAza Then
                    If PD_SYSTEM_SETTING.sYBDICNEW Then
                        StrADDRESS4 = "SYANM Is Null And Fadr = '"
                    Else
                        StrADDRESS4 = "Fadr = '"
                    End If
                Else
                    If PD_SYSTEM_SETTING.sYBDICNEW Then
                        StrADDRESS4 = "SYANM Is Null And Fadr = '"
                    Else
                        StrADDRESS4 = "Fadr = '"
                    End If
                End If

            End If

            Try

                LstP_CT = StrADDRESS1.Length
                ' Each attempt builds a new command and first counts the matches, so that one code
                ' can be read with ExecuteScalar and several with a reader.
                For iiCT = LstP_CT To 1 Step -1
                    Dim dbLSTDepartment As New System.Data.OleDb.OleDbCommand
                    dbLSTDepartment.Connection = PDCONNECTION_POST
                    dbLSTDepartment.CommandText = "select count(*) as cnt from YBNO_ALL WHERE " & StrADDRESS4 & StrADDRESS1.Substring(0, iiCT).Replace("'", "''") & "'"
                    icnt = CInt(dbLSTDepartment.ExecuteScalar().ToString())
                    If 0 < icnt Then
                        ' The same condition is reused with ORDER BY YBNO, so the listed codes
                        ' come out in ascending order.
                        dbLSTDepartment.CommandText = "select YBNO from YBNO_ALL WHERE " & StrADDRESS4 & StrADDRESS1.Substring(0, iiCT).Replace("'", "''") & "' order by YBNO "
                        If 1 = icnt Then
                            YBNO = dbLSTDepartment.ExecuteScalar().ToString()
                            ' Assigning to the function name sets the return value, and the Exit
                            ' Function below returns it. For example, '1000005' becomes
                            ' '100-0005'.
                            PfCleanPOSTAL = YBNO.ToString.Substring(0, 3) & "-" & YBNO.ToString.Substring(3)
                        Else
                            RESULTYBNOtble = dbLSTDepartment.ExecuteReader()
                            YBNO = ""
                            Do While RESULTYBNOtble.Read()
                                ' Each code is preceded by '/': codes 1000001 and 1000002 build
                                ' '/100-0001/100-0002'. The Substring(1) below removes the leading
                                ' slash.
                                YBNO = YBNO & "/" & RESULTYBNOtble.GetString(0).Substring(0, 3) & "-" & RESULTYBNOtble.GetString(0).Substring(3)
                                ' Each entry "/NNN-NNNN" adds nine characters, so the fifth entry
                                ' makes 45 and the list stops at five codes, followed by 他 if more remain.
                                If 40 < YBNO.Length Then
                                    If RESULTYBNOtble.Read() Then YBNO = YBNO & "他"
                                    Exit Do
                                End If
                            Loop
                            RESULTYBNOtble.Close()
                            PfCleanPOSTAL = YBNO.Substring(1)
                        End If

                        Exit Function
                    End If
                Next iiCT
                Return ""
            Catch ex As Exception
                ' Errors, such as a closed connection or a YBNO shorter than three characters,
                ' show the PostalSupportErrAddress message and return an empty string.
                xmlBOXTYPE = PF_GETXMLMSGBOX(PD_SYSTEM_SETTING.sErrMessageXML, "ErrMessage", "MsgBox" & PF_XMLSTRING_INDEX("PostalSupportErrAddress"))
                MsgBox(xmlBOXTYPE.sMSGTEXT & Err.Description, xmlBOXTYPE.sMSGSTYLE, xmlBOXTYPE.sMSGTITLE)
                Return ""
            End Try
        End If
    End Function

End Module
