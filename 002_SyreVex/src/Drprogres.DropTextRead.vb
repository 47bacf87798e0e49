' Reads one or more delimited text files into rows, maps their columns onto the field layout held
' in CustomDatatable, and inserts every data row into a WInport work table with a running D_No.
' While it walks the rows it checks postal codes and addresses, collecting the resulting messages
' in an extra last column. It can also widen or narrow address text, add a barcode value, and
' append an honorific suffix to the most specific name field. It also tracks the longest Shift_JIS
' value per column, saving it as a D_No 0 row in WInportMAXDIGIT and in each mapping row's Digit
' field. The form's progress bar and the S_CANCEL flag are used while the rows are processed.
Partial Public Class Drprogres
    Inherits System.Windows.Forms.Form

    '-- セットファイル取込 ----------------------------------------------------------------------------
    Private Function Srecdroptext() As Integer


        ' Returns the largest Shift_JIS byte length over all mapping columns, or 0 after a cancel,
        ' an overlong value or an empty file.
        Dim DataNoIndex As Integer = 1

        ' In the DropAdd and DropAddTo modes, numbering continues from the DATANO_COUNT stored in
        ' the target database's SSSetting table instead of starting at 1.
        If CustomSyori = "DropAdd" OrElse CustomSyori = "DropAddTo" Then
            Dim connection As New System.Data.OleDb.OleDbConnection(
                    "PROVIDER=Microsoft.ACE.OLEDB.12.0;Data Source=" & PD_SYSTEM_SETTING.sDataFolder & CustomMDBNAME & ".mdb")
            connection.Open()
            '最大データNo（SSSettingテーブル -> DATANO_COUNT）
            Dim command As New System.Data.OleDb.OleDbCommand("Select DATANO_COUNT from SSSetting", connection)
            ' ExecuteScalar returns the first column of the first row, so only one DATANO_COUNT
            ' value is used even if SSSetting holds more rows.
            DataNoIndex = DirectCast(command.ExecuteScalar(), Integer)
            connection.Close()
            connection.Dispose()
        End If

        'セットファイル読込
        Dim sArrayList As New ArrayList
        Dim sSetpath As String = CustomSetFileName

        Dim sExt As String
        Dim sSeparater As String
        Dim encFileName As System.Text.Encoding
        Dim reader As Microsoft.VisualBasic.FileIO.TextFieldParser
        Dim Idx As Integer

        ' The separator and encoding are chosen once from the first path's extension and then
        ' reused for every file in CsDropFiles.
        sExt = System.IO.Path.GetExtension(sSetpath).ToUpper
        If sExt = ".CSV" Then
            sSeparater = ","
            encFileName = System.Text.Encoding.GetEncoding("Shift_JIS")
        Else
            sSeparater = vbTab
            encFileName = System.Text.Encoding.GetEncoding("utf-16")
        End If

        ' The first pass reads CustomSetFileName, then each pass reads the next path in
        ' CsDropFiles. All rows from all files go into the one sArrayList in order, so only the
        ' first file's first row is treated as the header later.
        Do
            'CSVファイルの列挙対象の初期化
            reader = New Microsoft.VisualBasic.FileIO.TextFieldParser(
                         sSetpath, encFileName) With {.TextFieldType = FileIO.FieldType.Delimited,
                                                       .HasFieldsEnclosedInQuotes = True,
                                                       .TrimWhiteSpace = False}
            reader.SetDelimiters(New String() {sSeparater})

            'フィールドを読み込み
            While Not reader.EndOfData
                ' A line that ReadFields cannot parse raises an exception; the message is shown
                ' and the loop goes on with the next line, so the bad line is left out of
                ' sArrayList.
                Try
                    Dim fields As String() = reader.ReadFields
                    sArrayList.Add(fields)
                Catch ex As Exception
                    PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name,
                                 "MsgBox" & PF_XMLSTRING_INDEX("ErrTextFileOpen"),
                                 Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                End Try
            End While
            'ストリームを閉じる
            reader.Close()

            ' Idx starts at 0, so once the first file has been read, CsDropFiles(0) is the next
            ' path; the loop ends when CsDropFiles is Nothing or all of its paths have been read.
            If CsDropFiles Is Nothing Then Exit Do
            If Idx >= CsDropFiles.Length Then Exit Do
            sSetpath = CsDropFiles(Idx)
            Idx += 1
        Loop


        ' データセットからテーブルを取得
        Dim dt As DataTable
        dt = CustomDatatable

        Dim bValueOver As Boolean = False 'データ長超過
        ' The PostalNormal, barcode, KeisyoSet, KeisyoString and AddressWide options are all read
        ' from the first mapping row only.
        Dim bPostalNormal As Boolean = DirectCast(dt.Rows(0).Item("PostalNormal"), Boolean) '郵便番号正規化有無
        Dim sPostalCol As String

        If bPostalNormal Then
            sPostalCol = "F" & dt.Rows.Count.ToString("000")
        End If

        ' The column list has D_No plus one F column per mapping row, and one more F column for
        ' the check messages. With 3 mapping rows it is "D_No INTEGER,F001 Nvarchar(255) NULL,F002
        ' ...,F003 ...,F004 Nvarchar(255) NULL", and F004 holds the messages.
        Dim sSQL_YBMa As String = "D_No INTEGER"

        Dim jj As Integer
        Dim jj_max As Integer
        jj_max = dt.Rows.Count
        For jj = 1 To jj_max
            If "" <> sSQL_YBMa Then sSQL_YBMa = sSQL_YBMa & ","
            sSQL_YBMa = sSQL_YBMa & "F" & jj.ToString("000") & " Nvarchar(255) NULL"
        Next
        sSQL_YBMa = sSQL_YBMa & ",F" & (jj_max + 1).ToString("000") & " Nvarchar(255) NULL"

        Dim sSQL_Create As String = "CREATE TABLE {0} (AutoNo INTEGER IDENTITY(1,1) PRIMARY KEY, " & sSQL_YBMa & ")"

        ' Both tables get the same layout, so the MAXDIGIT row can be matched with WInport column
        ' by column.
        PF_EXECUTENONQUERY(String.Format(sSQL_Create, "WInport"), giGR, False)
        PF_EXECUTENONQUERY(String.Format(sSQL_Create, "WInportMAXDIGIT"), giGR, False)

        ' The tables are created before this check, so an empty input still leaves both tables in
        ' place, with no rows.
        If sArrayList.Count = 0 Then Return 0
        progressBar1.Minimum = 1
        progressBar1.Maximum = sArrayList.Count
        progressBar1.Value = 1
        progressBar1.Visible = True

        Dim b_bar As Boolean = DirectCast(dt.Rows(0).Item("barcode"), Boolean)

        ' Every role index is reset to -1 ("not mapped") so a role missing from this layout cannot
        ' keep a position from an earlier run. The Case labels in the row loop compare against
        ' these values.
        IPst = -1
        IAdr1 = -1
        IAdr2 = -1
        IAdr3 = -1
        IHnm1 = -1
        IHnm2 = -1
        IHnm3 = -1
        IHnm4 = -1
        IKnm1 = -1
        IKnm2 = -1
        IBar = -1

        Dim sMsgPostalNo As String '郵便番号が取得できなかった場合の追加エラーコメント
        Dim sMsgPostalHyphen As String '郵便番号にハイフンが含まれていない場合の追加エラーコメント
        Dim sMsgPostalDigit As String '郵便番号フォーマットエラー
        Dim sMsgPostalChar As String '郵便番号が数字以外のエラー
        Dim sMsgAddrNo As String '住所が出力できなかった場合の追加エラーコメント

        ' The message texts are looked up once here, not for each row, and are later joined into
        ' the per-row message column.
        sMsgPostalNo = PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "dRDropFieldSet", "Control",
                                            "Item" & PF_XMLSTRING_INDEX("buttonOK"),
                                            "Message" & PF_XMLSTRING_INDEX("PostalNull"),
                                            Nothing, Nothing, Nothing, Nothing, Nothing, Nothing).InnerText
        sMsgPostalHyphen = PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "dRDropFieldSet", "Control",
                                                "Item" & PF_XMLSTRING_INDEX("buttonOK"),
                                                "Message" & PF_XMLSTRING_INDEX("PostalHyphen"),
                                                Nothing, Nothing, Nothing, Nothing, Nothing, Nothing).InnerText
        sMsgPostalDigit = PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "dRDropFieldSet", "Control",
                                               "Item" & PF_XMLSTRING_INDEX("buttonOK"),
                                               "Message" & PF_XMLSTRING_INDEX("PostalDigit"),
                                               Nothing, Nothing, Nothing, Nothing, Nothing, Nothing).InnerText
        sMsgPostalChar = PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "dRDropFieldSet", "Control",
                                              "Item" & PF_XMLSTRING_INDEX("buttonOK"),
                                              "Message" & PF_XMLSTRING_INDEX("PostalChar"),
                                              Nothing, Nothing, Nothing, Nothing, Nothing, Nothing).InnerText

        sMsgAddrNo = PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "dRDropFieldSet", "Control",
                                          "Item" & PF_XMLSTRING_INDEX("buttonOK"),
                                          "Message" & PF_XMLSTRING_INDEX("AddressNull"),
                                          Nothing, Nothing, Nothing, Nothing, Nothing, Nothing).InnerText

        Dim bKeisyoSet As Boolean = DirectCast(dt.Rows(0).Item("KeisyoSet"), Boolean)
        Dim sKeisyo As String
        Dim sKeisyoDefault As String

        sKeisyo = PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "dRDropFieldSet", "Control",
                                       "Item" & PF_XMLSTRING_INDEX("textKeisyo"),
                                       "Default" & PF_XMLSTRING_INDEX("Hojin"),
                                       Nothing, Nothing, Nothing, Nothing, Nothing, Nothing).InnerText
        ' Two suffixes are used: sKeisyoDefault (from the layout) for the title, department and
        ' Hnm4 fields, and sKeisyo (from the XML) for the Hnm1 to Hnm3 fields.
        sKeisyoDefault = dt.Rows(0).Item("KeisyoString").ToString()

        Dim lngKEISYO As Integer = 0
        Dim lngKEISYO_Default As Integer = 0

        ' Comparing a String with Nothing in VB treats Nothing as "", so the length stays 0 unless
        ' the text is non-empty.
        If sKeisyo <> Nothing Then lngKEISYO = sKeisyo.Length
        If sKeisyoDefault <> Nothing Then lngKEISYO_Default = sKeisyoDefault.Length

        Dim i_Wide As Integer
        ' 1 converts address text to wide characters, 2 converts it to narrow characters, and any
        ' other AddressWide value leaves it unchanged.
        Select Case dt.Rows(0).Item("AddressWide").ToString()
            Case "Wide"
                i_Wide = 1
            Case "Narrow"
                i_Wide = 2
            Case Else
                i_Wide = 0
        End Select

        '-- SQL文作成
        Dim sInst As String = ""
        Dim sTmp As String
        Dim AA As Integer

        AA = dt.Rows.Count - 1
        Dim AA2 As Integer = AA + 1

        ' sArrDigit is indexed like the F columns, from 0 to AA2, and keeps the longest value seen
        ' for each column; the extra slot AA2 is the message column.
        Dim sArrDigit(AA2) As String

        For i As Integer = 0 To AA
            If "" <> sInst Then sInst = sInst & ", "
            sInst = sInst & "F" & (i + 1).ToString("000")
            sArrDigit(i) = ""
            ' Column 1 of each mapping row holds a role code, and the row's position becomes that
            ' role's field index. If two rows carry the same code, the later one wins.
            Select Case DirectCast(dt.Rows(i).Item(1), Integer)
                Case 2
                    IPst = i
                Case 3
                    IAdr1 = i
                Case 4
                    IAdr2 = i
                Case 5
                    IAdr3 = i
                Case 6
                    IHnm1 = i
                Case 7
                    IHnm2 = i
                Case 8
                    IHnm3 = i
                Case 9
                    IHnm4 = i
                Case 10
                    IKnm1 = i
                Case 11
                    IKnm2 = i
                Case 13
                    IBar = i
                Case 15, 16
                    IAdrB = i
                Case Else

            End Select
        Next
        ' sInst lists every F column, the message column included, in the same order that the
        ' Values loop later writes sDigit.
        sInst = sInst & ", F" & (AA2 + 1).ToString("000")
        sArrDigit(AA2) = ""

        '-- INSERTテキスト設定
        If "" <> sInst Then sInst = "insert into WInport ( D_No, " & sInst & " ) "

        Application.DoEvents()

        Dim cmp As System.Globalization.CompareInfo = System.Globalization.CultureInfo.CurrentCulture.CompareInfo
        Dim iCount As Integer
        iCount = 0

        Dim sPst = "F" & (IBar + 1).ToString("000")
        Dim sAdr1 = "F" & (IKnm1 + 1).ToString("000")
        Dim sAdr2 = "F" & (IKnm2 + 1).ToString("000")
        Dim sHnm1 = "F" & (IHnm1 + 1).ToString("000")
        Dim sHnm2 = "F" & (IHnm2 + 1).ToString("000")
        Dim sHnm3 = "F" & (IHnm3 + 1).ToString("000")
        Dim sHnm4 = "F" & (IHnm4 + 1).ToString("000")
        Dim sValueNO = "F" & (dt.Rows.Count + 1).ToString("000")
        Dim BB As Integer
        BB = sArrayList.Count - 1

        '【SET】一行目コラム数取得
        Dim arr_Jyusyo() As String
        arr_Jyusyo = DirectCast(sArrayList(0), String())
        Dim CC As Integer
        ' The header row's field count sets how many fields are read from a data row; a shorter
        ' row's missing fields are stored empty. A field index is used directly as the mapping row
        ' index, so header columns must line up by position with the CustomDatatable rows.
        CC = arr_Jyusyo.Length - 1
        ' The work connection is opened here and left open afterward. The postal connection is
        ' opened only if it is closed and is closed again after the loop.
        If PD_connection_WORK.State = ConnectionState.Closed Then
            PD_connection_WORK.Open()
        End If

        If PDCONNECTION_POST.State = ConnectionState.Closed Then
            PDCONNECTION_POST.Open()
        End If

        ' Row 0 is the header, so D_No values are given only to data rows, and skipped blank rows
        ' do not use up a number.
        For i As Integer = 0 To BB

            ' sDigit is a new array for each row, so a column that is not set stays Nothing, which
            ' the Values loop writes as null.
            Dim sDigit(AA2) As String
            '【SET】１行目の項目行には行ナンバー入力無し
            '--  一行目は項目名なのでSKIP 20170322
            If 0 = i Then
                Continue For
            End If


            ' Every 50 rows, DoEvents lets queued UI messages run, so the progress bar repaints;
            ' S_CANCEL is checked on every row.
            iCount = iCount + 1
            If 50 = iCount Then
                Application.DoEvents()
                iCount = 0
            End If

            If S_CANCEL Then Return 0

            Dim iFlG As Integer = i - 1
            ' Row i moves the bar to i + 1, so the last row (i = Count - 1) brings it to exactly
            ' Maximum = Count.
            progressBar1.Value = i + 1

            arr_Jyusyo = DirectCast(sArrayList(i), String())

            ' When the blank-line option is on, a row whose fields up to the header width are all
            ' empty is skipped; in VB, Nothing and "" compare equal here.
            If PD_SYSTEM_SETTING.sBlankLine = True Then

                ''すべて空（ヌル）の場合は次へ
                Dim bNull As Boolean = True
                For ia As Integer = 0 To Math.Min(CC, arr_Jyusyo.Length - 1)
                    If Nothing <> arr_Jyusyo(ia).ToString Then
                        bNull = False
                        Exit For
                    End If
                Next
                If bNull Then Continue For
            End If

            Dim sBarCode As String = ""
            Dim sAddress As String = ""
            Dim sAddress2 As String = ""
            Dim sHonsya1 As String = ""
            Dim sHonsya2 As String = ""
            Dim sHonsya3 As String = ""
            Dim sHonsya4 As String = ""
            Dim sBusyo As String = ""
            Dim sYaku As String = ""

            ' The loop stops at whichever is shorter, the header width or the row. A 5-field
            ' header with a 3-field row reads only fields 0 to 2.
            For ia As Integer = 0 To Math.Min(CC, arr_Jyusyo.Length - 1)
                Select Case ia
                    Case IPst ''郵便番号
                        '--郵便番号入力チェック
                        '--郵便番号  空チェック
                        sBarCode = arr_Jyusyo(ia).ToString
                        ' Each check that fails adds its message to sAddress2, with "/" between
                        ' messages. For example, "1234567" has no hyphen and is not 8 characters
                        ' long, so it gets the hyphen and digit messages as "hyphenMsg/digitMsg".
                        If Nothing = sBarCode Then
                            If Nothing <> sAddress2 Then sAddress2 = sAddress2 & "/"
                            sAddress2 = sAddress2 & sMsgPostalNo
                        Else

                            ' When normalization is on, the checks and the stored value both use
                            ' the normalized code. IgnoreWidth lets a full-width hyphen also
                            ' satisfy the hyphen check, but only the ASCII "-" is removed before
                            ' the IsNumeric test.
                            If bPostalNormal = True Then sBarCode = PF_POSTALNORMAL(sBarCode)
                            '-- 郵便番号形式チェック（------含む）
                            If -1 = cmp.IndexOf(sBarCode, "-"c, System.Globalization.CompareOptions.IgnoreWidth) Then
                                If Nothing <> sAddress2 Then sAddress2 = sAddress2 & "/"
                                sAddress2 = sAddress2 & sMsgPostalHyphen
                            End If
                            '-- 郵便番号形式チェック（8文字系）
                            If 8 <> sBarCode.Length Then
                                If Nothing <> sAddress2 Then sAddress2 = sAddress2 & "/"
                                sAddress2 = sAddress2 & sMsgPostalDigit
                            End If
                            '-- 郵便番号形式チェック（数宇以外）
                            If Not (IsNumeric(sBarCode.Replace("-", Nothing))) Then
                                If Nothing <> sAddress2 Then sAddress2 = sAddress2 & "/"
                                sAddress2 = sAddress2 & sMsgPostalChar
                            End If
                        End If

                        ' The postal column's maximum is tracked from the normalized code, not
                        ' from the raw text.
                        If P_SJis.GetByteCount(sArrDigit(ia)) < P_SJis.GetByteCount(sBarCode) Then
                            sArrDigit(ia) = sBarCode
                        End If

                    ' The width conversion is written back into arr_Jyusyo, so the converted text
                    ' is both stored in the column and added to sAddress. The three address parts
                    ' are joined in column order.
                    Case IAdr1, IAdr2, IAdr3
                        Select Case i_Wide
                            Case 1
                                arr_Jyusyo(ia) = StrConv(arr_Jyusyo(ia), VbStrConv.Wide)
                            Case 2
                                arr_Jyusyo(ia) = StrConv(arr_Jyusyo(ia), VbStrConv.Narrow)
                            Case Else

                        End Select
                        sAddress = sAddress & arr_Jyusyo(ia).ToString
                    Case IHnm1
                        sHonsya1 = arr_Jyusyo(ia).ToString
                    Case IHnm2
                        sHonsya2 = arr_Jyusyo(ia).ToString
                    Case IHnm3
                        sHonsya3 = arr_Jyusyo(ia).ToString
                    Case IHnm4
                        sHonsya4 = arr_Jyusyo(ia).ToString
                    Case IKnm1
                        sBusyo = arr_Jyusyo(ia).ToString
                    Case IKnm2
                        sYaku = arr_Jyusyo(ia).ToString
                    ' Codes 15 and 16 replace sAddress with this single field rather than
                    ' appending to it.
                    Case IAdrB
                        Select Case i_Wide
                            Case 1
                                arr_Jyusyo(ia) = StrConv(arr_Jyusyo(ia), VbStrConv.Wide)
                            Case 2
                                arr_Jyusyo(ia) = StrConv(arr_Jyusyo(ia), VbStrConv.Narrow)
                            Case Else
                        End Select
                        sAddress = arr_Jyusyo(ia).ToString
                    Case Else

                End Select
                ' This storage step runs for every field, whether or not it has a role. An empty
                ' field becomes the "null" marker, which the Values loop writes as SQL null.
                If Nothing = arr_Jyusyo(ia).ToString Then
                    sDigit(ia) = "null"
                Else
                    ' A value over 250 Shift_JIS bytes stops the whole import. The current row is
                    ' not inserted, rows already inserted stay, and the max-length row is still
                    ' written before the user is asked.
                    If 250 < P_SJis.GetByteCount(arr_Jyusyo(ia).ToString) Then
                        bValueOver = True
                        Exit For
                    Else
                        If ia = IPst Then
                            '-- 郵便番号設定
                            sDigit(ia) = sBarCode
                        Else
                            sDigit(ia) = arr_Jyusyo(ia).ToString
                        End If
                        If P_SJis.GetByteCount(sArrDigit(ia)) < P_SJis.GetByteCount(arr_Jyusyo(ia)) Then
                            sArrDigit(ia) = arr_Jyusyo(ia).ToString
                        End If
                    End If
                End If
            Next

            If bValueOver = True Then
                Exit For
            End If
            ' The barcode column is filled only when barcodes are enabled, a barcode column is
            ' mapped and the postal code is non-empty. The value comes from the postal code and
            ' the assembled address and replaces any text read from that column.
            If b_bar = True Then
                If -1 = IBar Then
                Else
                    If "" <> sBarCode Then
                        sDigit(IBar) = PF_YBCODERET(sBarCode, sAddress)
                        '-- Bar ListNumber
                        If Not sDigit(IBar) Is Nothing Then
                            If sArrDigit(IBar).ToString.Length < sDigit(IBar).ToString.Length Then
                                sArrDigit(IBar) = sDigit(IBar)
                            End If
                        End If
                    End If
                End If
            End If
            ' Each index is at least -1, so the sum is -3 only when none of the three address
            ' parts is mapped. Only then is the empty-address message skipped.
            If IAdr1 + IAdr2 + IAdr3 = -3 Then
                ''　該当無し
            Else
                '-- 住所１
                If "" = sAddress Then
                    ''-- 住所空チェック
                    ''    " * 住所が取得できませんでした"
                    If "" <> sAddress2 Then sAddress2 = sAddress2 & "/"
                    sAddress2 = sAddress2 & sMsgAddrNo
                End If
            End If

            ''--場合によっては、"課"を後ろに追加、
            ''--"係"は後ろにくっついてしまう場合は、追加しない0.   "
            If bKeisyoSet = True Then
                ' Only one field gets the suffix, the first non-blank one in this order: title,
                ' department, Hnm4, Hnm3, Hnm2, Hnm1. A field that already ends with the suffix is
                ' left as it is. Otherwise two spaces and the suffix are added, so "Sales" with
                ' suffix "Dept" becomes "Sales  Dept".
                If "" <> Trim(sYaku) Then
                    If sYaku.Length >= lngKEISYO_Default AndAlso sKeisyoDefault = sYaku.Substring(sYaku.Length - lngKEISYO_Default) Then

                    Else
                        sYaku = sYaku & "  " & sKeisyoDefault
                        sDigit(IKnm2) = sYaku  '"役職（課など）"

                        If P_SJis.GetByteCount(sArrDigit(IKnm2)) < P_SJis.GetByteCount(sYaku.ToString) Then
                            sArrDigit(IKnm2) = sYaku
                        End If
                    End If
                Else
                    If "" <> Trim(sBusyo) Then
                        If sBusyo.Length >= lngKEISYO_Default AndAlso sKeisyoDefault = sBusyo.Substring(sBusyo.Length - lngKEISYO_Default) Then

                        Else
                            sBusyo = sBusyo & "  " & sKeisyoDefault
                            sDigit(IKnm1) = sBusyo

                            If P_SJis.GetByteCount(sArrDigit(IKnm1)) < P_SJis.GetByteCount(sBusyo.ToString) Then
                                sArrDigit(IKnm1) = sBusyo
                            End If
                        End If
                    Else
                        If "" <> Trim(sHonsya4) Then
                            If sHonsya4.Length >= lngKEISYO_Default AndAlso sKeisyoDefault = sHonsya4.Substring(sHonsya4.Length - lngKEISYO_Default) Then

                            Else
                                sHonsya4 = sHonsya4 & "  " & sKeisyoDefault
                                sDigit(IHnm4) = sHonsya4

                                If P_SJis.GetByteCount(sArrDigit(IHnm4)) < P_SJis.GetByteCount(sHonsya4.ToString) Then
                                    sArrDigit(IHnm4) = sHonsya4
                                End If
                            End If
                        Else
                            ' From this level down, the XML suffix sKeisyo and its length are used
                            ' in place of the layout's default.
                            If "" <> Trim(sHonsya3) Then
                                If sHonsya3.Length >= lngKEISYO AndAlso sKeisyo = sHonsya3.Substring(sHonsya3.Length - lngKEISYO) Then

                                Else
                                    sHonsya3 = sHonsya3 & "  " & sKeisyo
                                    sDigit(IHnm3) = sHonsya3

                                    If P_SJis.GetByteCount(sArrDigit(IHnm3).ToString) < P_SJis.GetByteCount(sHonsya3.ToString) Then
                                        sArrDigit(IHnm3) = sHonsya3
                                    End If
                                End If
                            Else
                                If "" <> Trim(sHonsya2) Then
                                    If sHonsya2.Length >= lngKEISYO AndAlso sKeisyo = sHonsya2.Substring(sHonsya2.Length - lngKEISYO) Then

                                    Else
                                        sHonsya2 = sHonsya2 & "  " & sKeisyo
                                        sDigit(IHnm2) = sHonsya2
                                        If P_SJis.GetByteCount(sArrDigit(IHnm2).ToString) < P_SJis.GetByteCount(sHonsya2.ToString) Then
                                            sArrDigit(IHnm2) = sHonsya2
                                        End If
                                    End If
                                Else
                                    If "" <> Trim(sHonsya1) Then
                                        If sHonsya1.Length >= lngKEISYO AndAlso sKeisyo = sHonsya1.Substring(sHonsya1.Length - lngKEISYO) Then

                                        Else
                                            sHonsya1 = sHonsya1 & "  " & sKeisyo
                                            sDigit(IHnm1) = sHonsya1
                                            If P_SJis.GetByteCount(sArrDigit(IHnm1).ToString) < P_SJis.GetByteCount(sHonsya1.ToString) Then
                                                sArrDigit(IHnm1) = sHonsya1
                                            End If
                                        End If

                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If

            ''-- コメント追加項目
            If "" <> sAddress2 Then sDigit(AA2) = sAddress2

            ' DataNoIndex goes up only when a row actually reaches the insert, so D_No values are
            ' consecutive for the rows stored.
            Dim sValue = " Values ( " & DataNoIndex.ToString
            DataNoIndex += 1
            Dim j As Integer
            ' The loop runs through AA2, so the message column is written too. A single quote is
            ' doubled for the SQL literal, so O'Neil becomes 'O''Neil'. A field whose text is
            ' exactly "null" is also stored as SQL null.
            For j = 0 To AA2
                If "" = sDigit(j) OrElse "null" = sDigit(j) Then
                    sValue = sValue & ", null"
                Else
                    sValue = sValue & ", '" & sDigit(j).Replace("'", "''") & "'"
                End If

            Next


            'クエリを作成する
            PD_command_WORK.CommandText = sInst & sValue & " )"
            PD_command_WORK.ExecuteScalar()

        Next

        If PDCONNECTION_POST.State = ConnectionState.Open Then
            PDCONNECTION_POST.Close()
        End If

        ' IDNO gets the next unused number, one past the last D_No inserted.
        IDNO = DataNoIndex

        '-- WinpoerMaxDigit INSERT 20170320
        sInst = "insert into WInportMAXDIGIT ( D_No"
        sTmp = " Values ( 0"
        ' The loop stops at AA2 - 1, so the message column is not included in the max-length row
        ' or in the returned maximum.
        For i As Integer = 0 To AA2 - 1
            sInst = sInst & ", F" & (i + 1).ToString("000")
            If "" = sArrDigit(i) Then
                sTmp = sTmp & ", null"
            Else
                sTmp = sTmp & ", " & "'" & sArrDigit(i).Replace("'", "''") & "'"
            End If
            Dim j As Integer = P_SJis.GetByteCount(sArrDigit(i))
            ' Each mapping row's Digit gets the Shift_JIS byte count of that column's longest
            ' value, and the function's return variable keeps the largest of these.
            CustomDatatable.Rows(i)("Digit") = j
            If Srecdroptext < j Then Srecdroptext = j
        Next

        PD_command_WORK.CommandText = sInst & " ) " & sTmp & " )"
        PD_command_WORK.ExecuteScalar()

        '--  出力データ検証　20170330
        If bValueOver = True Then
            ' Answering No ends the whole process at once; any other answer returns 0 and leaves
            ' the inserted rows in place.
            If MsgBoxResult.No = PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "FMMain",
                                              "MsgBox" & PF_XMLSTRING_INDEX("DropValueOver"),
                                              Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing) Then
                Environment.Exit(0)
            End If
            Return 0
        End If

        ' The function name used as a variable holds the maximum built up in the MAXDIGIT loop and
        ' starts at 0 when no column has a value.
        Return Srecdroptext


    End Function

End Class
