Partial Public Class Drprogres
    Inherits System.Windows.Forms.Form


#Region "ImportExcel処理"
#Region "汎用"
#Region "Excel取り込み"
    ''' <summary>
    ''' Reads one or more Excel sheets row by row into WInport through per-row INSERT statements,
    ''' which it builds as text. It validates postal codes and addresses, builds barcodes and
    ''' appends honorifics as it goes. It also stores the widest value of each column in
    ''' WInportMAXDIGIT and writes each width into the Digit column of CustomDatatable. It returns
    ''' the largest width, or 0 on cancel, on a sheet that cannot be read, or on a value over the
    ''' byte limit.
    ''' </summary>
    Private Function Sretdropexcel() As Integer
        Dim mstrFilePathName As String = CustomSetFileName
        Dim mstrErrCsv = PD_SYSTEM_SETTING.sDataFolder & "_ErrCheck" & DateTime.Now.ToString("yyyyMMddhhmmss") & System.IO.Path.GetFileName(mstrFilePathName).Substring(0, System.IO.Path.GetFileName(mstrFilePathName).IndexOf(".") - 1) & ".csv"
        Dim strCon As String
        ' Files ending in ".xlsx" use the Excel 12.0 Xml driver and any other extension uses Excel
        ' 8.0. With HDR=No the first sheet row is returned as data, and IMEX=1 makes the driver
        ' read mixed-type columns as text.
        If ".xlsx" = Strings.Right(mstrFilePathName, 5) Then
            strCon = "Provider=Microsoft.ACE.OLEDB.12.0;" &
                "Data Source={0};" &
                "Extended Properties=""Excel 12.0 Xml;HDR=No;IMEX=1;"""
        Else
            strCon = "Provider=Microsoft.ACE.OLEDB.12.0;" &
               "Data Source={0};" &
               "Extended Properties=""Excel 8.0;HDR=No;IMEX=1;"""
        End If
        Dim mstrSheetName As String = CustomSetSheetName
        ' An OLE DB sheet name must end in "$", so "Sheet1" becomes "Sheet1$". This applies only
        ' to the first sheet, because names taken later from CsDropSheets are used as they are.
        If "$" <> Strings.Right(mstrSheetName, 1) Then
            mstrSheetName = mstrSheetName & "$"
        End If
        '参照WORKTABLE作成
        Dim iColCnt, cnt, iExcelColCnt, D_No As Integer
        Dim S_I, InSql As String
        Dim sGetExcelData() As String
        Dim S_Value() As String
        Dim blnErrMsg As Boolean = False
        With CustomDatatable
            ' PostalNormal, barcode, KeisyoSet, KeisyoString and AddressWide are read from row 0
            ' of CustomDatatable and apply to the whole import, while every row gives one sheet
            ' column.
            Dim BlnPost As Boolean = CBool(.Rows(0)("PostalNormal"))
            Dim PostalFormat As String
            If BlnPost = True Then
                PostalFormat = "F" & .Rows.Count.ToString("000")
            End If
            ' Numbering starts at 1 unless the DropAdd modes below continue from a stored count.
            D_No = 1

            ' Each settings row gives one Nvarchar(255) column, and one extra column is added
            ' after them for validation messages. For example, 12 settings rows give F001 to F012
            ' plus F013.
            S_I = "D_No INTEGER"
            iColCnt = .Rows.Count
            For i As Integer = 1 To .Rows.Count
                If "" <> S_I Then
                    S_I = S_I & ","
                End If
                S_I = S_I & "F" & i.ToString("000") & " Nvarchar(255) NULL"
            Next i
            S_I = S_I & ",F" & (.Rows.Count + 1).ToString("000") & " Nvarchar(255) NULL"

            PD_SQLWORK = "CREATE TABLE WInport (AutoNo INTEGER IDENTITY(1,1) PRIMARY KEY," & S_I & ")"
            PF_EXECUTENONQUERY(PD_SQLWORK, giGR, False)

            PD_SQLWORK = "CREATE TABLE WInportMAXDIGIT (AutoNo INTEGER IDENTITY(1,1) PRIMARY KEY," & S_I & ")"
            PF_EXECUTENONQUERY(PD_SQLWORK, giGR, False)

            'MDB取込時のNO採番
            If CustomSyori = "DropAdd" OrElse CustomSyori = "DropAddTo" Then
                ' In both DropAdd modes, D_No continues from DATANO_COUNT in the custom database.
                ' DirectCast needs that value to come back as a boxed Integer.
                Dim c_POSTAL As New OleDb.OleDbConnection("PROVIDER=Microsoft.ACE.OLEDB.12.0;Data Source=" & PD_SYSTEM_SETTING.sDataFolder & CustomMDBNAME & ".mdb")
                c_POSTAL.Open()
                Dim comPOSTAL As New OleDb.OleDbCommand("Select DATANO_COUNT from SSSetting", c_POSTAL)
                D_No = DirectCast(comPOSTAL.ExecuteScalar, Integer)
                c_POSTAL.Close()
                c_POSTAL.Dispose()
            End If

            ' S_I is reused from here on to collect the column list for the INSERT statement.
            S_I = ""
            Dim BlnBar As Boolean = CBool(.Rows(0)("barcode"))
            ' The value -1 marks a field type with no mapped column. The address check and the
            ' barcode step below depend on that value.
            IPst = -1 : IAdr1 = -1 : IAdr2 = -1 : IAdr3 = -1
            IHnm1 = -1 : IHnm2 = -1 : IHnm3 = -1 : IHnm4 = -1
            IKnm1 = -1 : IKnm2 = -1 : IBar = -1
            '変数定義
            Dim S_PO_RUNMSG_NULL As String = PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "dRDropFieldSet", "Control", "Item" & PF_XMLSTRING_INDEX("buttonOK"), "Message" & PF_XMLSTRING_INDEX("PostalNull"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing).InnerText
            Dim S_PO_RUNMSG_HYPHEN As String = PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "dRDropFieldSet", "Control", "Item" & PF_XMLSTRING_INDEX("buttonOK"), "Message" & PF_XMLSTRING_INDEX("PostalHyphen"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing).InnerText
            Dim S_PO_RUNMSG_DIGIT As String = PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "dRDropFieldSet", "Control", "Item" & PF_XMLSTRING_INDEX("buttonOK"), "Message" & PF_XMLSTRING_INDEX("PostalDigit"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing).InnerText
            Dim S_PO_RUNMSG_CHAR As String = PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "dRDropFieldSet", "Control", "Item" & PF_XMLSTRING_INDEX("buttonOK"), "Message" & PF_XMLSTRING_INDEX("PostalChar"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing).InnerText
            Dim S_AD_RUNMSG_NULL As String = PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "dRDropFieldSet", "Control", "Item" & PF_XMLSTRING_INDEX("buttonOK"), "Message" & PF_XMLSTRING_INDEX("AddressNull"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing).InnerText
            ' DirectCast here needs a real Boolean in KeisyoSet, unlike the CBool used for the
            ' other flags.
            Dim bKeisyoSet As Boolean = DirectCast(.Rows(0)("KeisyoSet"), Boolean)
            Dim S_KEI As String = PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "dRDropFieldSet", "Control", "Item" & PF_XMLSTRING_INDEX("textKeisyo"), "Default" & PF_XMLSTRING_INDEX("Hojin"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing).InnerText
            Dim S_KEISTRING As String = .Rows(0)("KeisyoString").ToString
            ' iMaeLen is the length of the default honorific, and iAtoLen is the length of the
            ' honorific from the settings. VB compares Nothing as equal to "", so an empty
            ' honorific leaves its length at 0.
            Dim iMaeLen As Integer = 0
            If Nothing <> S_KEI Then
                iMaeLen = S_KEI.Length
            End If
            Dim iAtoLen As Integer = 0
            If Nothing <> S_KEISTRING Then
                iAtoLen = S_KEISTRING.Length
            End If
            Dim iAd1Wide As Integer
            ' "Wide" converts address text to full-width and "Narrow" converts it to half-width.
            ' Any other setting leaves the text as it is.
            Select Case .Rows(0)("AddressWide").ToString
                Case "Wide"
                    iAd1Wide = 1
                Case "Narrow"
                    iAd1Wide = 2
                Case Else
                    iAd1Wide = 0
            End Select
            iColCnt = .Rows.Count
            cnt = iColCnt - 1
            '項目読み込み
            ReDim sGetExcelData(.Rows.Count)
            For i As Integer = 0 To cnt
                If "" <> S_I Then
                    S_I = S_I & ", "
                End If
                S_I = S_I & "F" & (i + 1).ToString("000")
                sGetExcelData(i) = ""
                ' Item 1 is the field-type code, and DirectCast needs it stored as Integer. Codes
                ' 3, 15 and 16 all map to address 1, and when a code repeats, the later settings
                ' row wins.
                Select Case DirectCast(.Rows(i)(1), Integer)
                    Case 2
                        IPst = i
                    Case 3, 15, 16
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
                End Select
            Next
            ' The message column goes last, so the column list always ends with F(n+1).
            S_I = S_I & ", F" & (.Rows.Count + 1).ToString("000")
            sGetExcelData(iColCnt) = ""

            If "" <> S_I Then
                S_I = "insert into WInport ( D_No, " & S_I & " ) "
            End If
            Dim mintCurRow As Integer
            Dim iFileCnt As Integer = 0 'ファイルリスト用
            ' Both connections are opened before the file loop and stay open while every file is
            ' imported.
            If PD_connection_WORK.State = ConnectionState.Closed Then
                PD_connection_WORK.Open()
            End If
            If PDCONNECTION_POST.State = ConnectionState.Closed Then
                PDCONNECTION_POST.Open()
            End If
            '全てのファイルをループしてインポート
            Do
                'Excel取り込み
                Using c_connection_WORK As New OleDb.OleDbConnection(String.Format(strCon, mstrFilePathName))
                    c_connection_WORK.Open()
                    Dim c_dataadpter_WORK As New OleDb.OleDbDataAdapter("Select * From [" & mstrSheetName & "]", c_connection_WORK)
                    Dim c_datatable_WORK As New DataTable
                    ' When the sheet cannot be read, a message is shown and Exit Function returns
                    ' the default 0. Any rows from earlier files are already inserted by then.
                    Try
                        c_dataadpter_WORK.Fill(c_datatable_WORK)
                    Catch ex As Exception
                        PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Name, "MsgBox" & PF_XMLSTRING_INDEX("ErrExcelFileOpen"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                        ICnt = 0
                        Exit Function
                    End Try
                    '件数取得
                    IDNO = c_datatable_WORK.Rows.Count
                    labelFileName.Text = System.IO.Path.GetFileName(mstrFilePathName) & "(" & mstrSheetName & ")"
                    '件数・エリア設定
                    progressBar1.Minimum = 1
                    progressBar1.Maximum = c_datatable_WORK.Rows.Count
                    progressBar1.Value = 1
                    progressBar1.Visible = True
                    Dim iAdrWide As Integer = 0
                    '各行ループ
                    Dim intCnt, PhCnt, KmCnt As Integer
                    Dim strValue As String
                    Dim Ci As System.Globalization.CompareInfo = System.Globalization.CultureInfo.CurrentCulture.CompareInfo
                    Dim intForm, All_cnt As Integer
                    intForm = 0 : All_cnt = 0
                    ' The row loop starts at 1, so the first row the driver returns is never
                    ' imported. A sheet of 101 rows gives rows 1 to 100.
                    cnt = c_datatable_WORK.Rows.Count - 1
                    iExcelColCnt = c_datatable_WORK.Columns.Count - 1
                    For mintCurRow = 1 To cnt
                        ' Sheet column n fills slot n and so column F(n+1), which means the
                        ' sheet's column order must match the settings rows.
                        ReDim S_Value(0 To .Rows.Count) '行ごとに値配列を初期化
                        intForm = intForm + 1 : All_cnt = All_cnt + 1
                        ' Every 100 rows, DoEvents lets the form repaint and handle a cancel click
                        ' that sets S_CANCEL.
                        If 100 = intForm Then
                            intForm = 0
                            Application.DoEvents()
                        End If
                        ' Each row is inserted as soon as it is processed, so rows inserted before
                        ' a cancel stay in WInport.
                        If S_CANCEL = True Then
                            Return 0 'キャンセル時終了
                        End If
                        progressBar1.Value = mintCurRow + 1 '表示
                        '空行スキップ
                        If PD_SYSTEM_SETTING.sBlankLine = True Then
                            For iBlank As Integer = 0 To iExcelColCnt
                                If Nothing <> c_datatable_WORK.Rows(mintCurRow)(iBlank).ToString Then
                                    GoTo L_BLANKLINEOFF
                                End If
                            Next
                            Continue For
                        End If
L_BLANKLINEOFF:
                        Dim S_PostalNo As String = ""
                        Dim sAddress, S_TX As String
                        sAddress = "" : S_TX = ""
                        Dim S_GW1, S_GW2, S_GW3, S_GW4, S_JG1, S_ZF1 As String
                        S_GW1 = "" : S_GW2 = "" : S_GW3 = "" : S_GW4 = "" : S_JG1 = "" : S_ZF1 = ""
                        '行のカラム数分(Excel読込件数)ループ
                        For mintCurCol As Integer = 0 To iExcelColCnt
                            strValue = c_datatable_WORK.Rows(mintCurRow)(mintCurCol).ToString
                            ' Line breaks are removed before validation and before the byte check,
                            ' so they never count toward the limit.
                            strValue = strValue.Replace(vbCr, Nothing).Replace(vbLf, Nothing)
                            Select Case mintCurCol
                                Case IPst
                                    S_PostalNo = strValue
                                    ' An empty postal cell also reaches this check, so it gets the
                                    ' missing-postal message too.
                                    If Nothing = S_PostalNo Then
                                        If Nothing <> S_TX Then
                                            S_TX = S_TX & "/"
                                        End If
                                        S_TX = S_TX & S_PO_RUNMSG_NULL  '郵便番号NULLエラー
                                    Else
                                        ' With PostalNormal on, the raw code's width is tracked
                                        ' and the code is then normalized. The slot is overwritten
                                        ' below with the normalized code, which is the value
                                        ' checked and stored.
                                        If True = BlnPost Then
                                            S_Value(IPst) = strValue
                                            If P_SJis.GetByteCount(sGetExcelData(IPst)) < P_SJis.GetByteCount(S_PostalNo) Then
                                                sGetExcelData(IPst) = S_PostalNo
                                            End If
                                            S_PostalNo = PF_POSTALNORMAL(S_PostalNo)
                                        End If
                                        ' IgnoreWidth lets a full-width hyphen pass this check.
                                        If -1 = Ci.IndexOf(S_PostalNo, "-"c, Globalization.CompareOptions.IgnoreWidth) Then
                                            '無ければエラー
                                            If Nothing <> S_TX Then
                                                S_TX = S_TX & "/"
                                            End If
                                            S_TX = S_TX & S_PO_RUNMSG_HYPHEN '郵便番号ハイフンエラー
                                        End If
                                        ' "123-4567" is 8 characters. A code with no hyphen, or
                                        ' with extra characters, adds the digit message.
                                        If 8 <> S_PostalNo.Length Then       '郵便番号桁数エラー
                                            If Nothing <> S_TX Then
                                                S_TX = S_TX & "/"
                                            End If
                                            S_TX = S_TX & S_PO_RUNMSG_DIGIT
                                        End If
                                        ' Only the half-width "-" is removed before IsNumeric, so
                                        ' a code with a full-width hyphen gets the digit message
                                        ' here. Both digit checks can add the same message twice.
                                        If False = IsNumeric(S_PostalNo.Replace("-", Nothing)) Then  '数値判定
                                            If Nothing <> S_TX Then
                                                S_TX = S_TX & "/"
                                            End If
                                            S_TX = S_TX & S_PO_RUNMSG_DIGIT
                                        End If
                                    End If
                                Case IAdr1, IAdr2, IAdr3 '住所1・住所2・住所3
                                    ' Address parts are width-converted and then joined in column
                                    ' order with no separator. The converted text is what gets
                                    ' stored and measured.
                                    Select Case iAd1Wide
                                        Case 1 '全角
                                            strValue = StrConv(strValue, VbStrConv.Wide)
                                        Case 2 '半角
                                            strValue = StrConv(strValue, VbStrConv.Narrow)
                                    End Select
                                    sAddress = sAddress & strValue
                                Case IHnm1
                                    S_GW1 = strValue
                                Case IHnm2
                                    S_GW2 = strValue
                                Case IHnm3
                                    S_GW3 = strValue
                                Case IHnm4
                                    S_GW4 = strValue
                                Case IKnm1
                                    S_JG1 = strValue
                                Case IKnm2
                                    S_ZF1 = strValue
                                ' A column matching IAdrB replaces the joined address instead of
                                ' appending to it. Select Case takes only the first matching case,
                                ' so a column already matched above never reaches this one.
                                Case IAdrB
                                    Select Case iAd1Wide
                                        Case 1 '全角
                                            strValue = StrConv(strValue, VbStrConv.Wide)
                                        Case 2 '半角
                                            strValue = StrConv(strValue, VbStrConv.Narrow)
                                    End Select
                                    sAddress = strValue
                            End Select
                            ' The test is on the original cell. An empty cell becomes the "null"
                            ' marker and is neither measured nor checked against the limit.
                            If Nothing = c_datatable_WORK.Rows(mintCurRow)(mintCurCol).ToString Then
                                '空文字列(Nothing)
                                S_Value(mintCurCol) = "null"
                            Else
                                ' The limit is 250 Shift-JIS bytes, not characters. Exiting here
                                ' leaves the row uninserted and, through blnErrMsg, ends the row
                                ' loop as well.
                                If 250 < P_SJis.GetByteCount(strValue) Then  '文字チェック
                                    blnErrMsg = True
                                    Exit For
                                Else
                                    ' The postal column stores the normalized code when
                                    ' PostalNormal is on, and otherwise stores the cell text.
                                    If mintCurCol = IPst Then
                                        S_Value(mintCurCol) = S_PostalNo
                                    Else
                                        S_Value(mintCurCol) = strValue
                                    End If
                                End If
                                ' The widest string itself is kept per column and compared in
                                ' Shift-JIS bytes. It is turned into a number only after all files
                                ' are read.
                                If P_SJis.GetByteCount(sGetExcelData(mintCurCol)) < P_SJis.GetByteCount(strValue) Then '文字チェック
                                    '文字数比較①
                                    sGetExcelData(mintCurCol) = strValue
                                End If
                            End If
                        Next
                        If blnErrMsg = True Then
                            Exit For
                        End If
                        ' The barcode is built after every column is read, so the address passed
                        ' in is complete. It replaces whatever the sheet held in the barcode
                        ' column, and its width is compared in characters rather than bytes.
                        If True = BlnBar Then
                            If IBar <> -1 Then
                                If S_PostalNo <> Nothing Then
                                    S_Value(IBar) = basKeisan.PF_YBCODERET(S_PostalNo, sAddress)
                                    If S_Value(IBar) IsNot Nothing Then
                                        If sGetExcelData(IBar).Length < S_Value(IBar).Length Then
                                            sGetExcelData(IBar) = S_Value(IBar)
                                        End If
                                    End If
                                End If
                            End If
                        End If
                        '住所エラーチェック
                        If -3 <> IAdr1 + IAdr2 + IAdr3 Then
                            If Nothing = sAddress Then
                                If Nothing <> S_TX Then
                                    S_TX = S_TX & "/"
                                End If
                                S_TX = S_TX & S_AD_RUNMSG_NULL
                            End If
                        End If
                        '敬称の有無 
                        If True = bKeisyoSet Then
                            If "" <> Trim(S_ZF1) Then
                                '敬称連結化
                                If S_ZF1.Length < iAtoLen Then
                                    S_ZF1 = S_ZF1 & "  " & S_KEISTRING
                                    S_Value(IKnm2) = S_ZF1
                                    If P_SJis.GetByteCount(S_ZF1.ToString) > P_SJis.GetByteCount(sGetExcelData(IKnm2)) Then
                                        sGetExcelData(IKnm2) = S_ZF1
                                    End If
                                Else
                                    ' Appends only when the value does not already end with the
                                    ' honorific. With "Sama", "Tanaka" becomes "Tanaka  Sama"
                                    ' while "TanakaSama" stays as it is. With an empty honorific,
                                    ' Substring returns "" and nothing is appended.
                                    If S_KEISTRING <> S_ZF1.Substring(S_ZF1.Length - iAtoLen) Then
                                        S_ZF1 = S_ZF1 & "  " & S_KEISTRING
                                        S_Value(IKnm2) = S_ZF1
                                        If P_SJis.GetByteCount(S_ZF1.ToString) > P_SJis.GetByteCount(sGetExcelData(IKnm2)) Then
                                            sGetExcelData(IKnm2) = S_ZF1
                                        End If
                                    End If
                                End If
                            Else
                                '敬称なし処理(前方敬称)
                                If "" <> Trim(S_JG1) Then
                                    '敬称連結化
                                    If S_JG1.Length < iAtoLen Then
                                        S_JG1 = S_JG1 & "  " & S_KEISTRING
                                        S_Value(IKnm1) = S_JG1
                                        If P_SJis.GetByteCount(S_JG1.ToString) > P_SJis.GetByteCount(sGetExcelData(IKnm1).ToString) Then
                                            sGetExcelData(IKnm1) = S_JG1
                                        End If
                                    Else
                                        ' Reached only when the Knm2 value is blank. The same
                                        ' suffix test and two-space join apply to Knm1.
                                        If S_KEISTRING <> S_JG1.Substring(S_JG1.Length - iAtoLen) Then
                                            S_JG1 = S_JG1 & "  " & S_KEISTRING
                                            S_Value(IKnm1) = S_JG1
                                            If P_SJis.GetByteCount(S_JG1.ToString) > P_SJis.GetByteCount(sGetExcelData(IKnm1).ToString) Then
                                                sGetExcelData(IKnm1) = S_JG1
                                            End If
                                        End If
                                    End If

                                ElseIf "" <> Trim(S_GW4) Then
                                    '敬称連結化
                                    If S_GW4.Length < iAtoLen Then
                                        S_GW4 = S_GW4 & "  " & S_KEISTRING
                                        S_Value(IHnm4) = S_GW4
                                        If P_SJis.GetByteCount(S_GW4.ToString) > P_SJis.GetByteCount(sGetExcelData(IHnm4).ToString) Then
                                            sGetExcelData(IHnm4) = S_GW4
                                        End If
                                    Else
                                        ' Reached when both Knm values are blank. Hnm4 still uses
                                        ' the honorific from the settings, not the default one.
                                        If S_KEISTRING <> S_GW4.Substring(S_GW4.Length - iAtoLen) Then
                                            S_GW4 = S_GW4 & "  " & S_KEISTRING
                                            S_Value(IHnm4) = S_GW4
                                            If P_SJis.GetByteCount(S_GW4.ToString) > P_SJis.GetByteCount(sGetExcelData(IHnm4).ToString) Then
                                                sGetExcelData(IHnm4) = S_GW4
                                            End If
                                        End If
                                    End If

                                ElseIf "" <> Trim(S_GW3) Then
                                    '敬称連結化
                                    If S_GW3.Length < iMaeLen Then
                                        S_GW3 = S_GW3 & "  " & S_KEI
                                        S_Value(IHnm3) = S_GW3
                                        If P_SJis.GetByteCount(S_GW3.ToString) > P_SJis.GetByteCount(sGetExcelData(IHnm3).ToString) Then
                                            sGetExcelData(IHnm3) = S_GW3
                                        End If
                                    Else
                                        ' From Hnm3 down, the default honorific and its length
                                        ' iMaeLen replace the settings honorific.
                                        If S_KEI <> S_GW3.Substring(S_GW3.Length - iMaeLen) Then
                                            S_GW3 = S_GW3 & "  " & S_KEI
                                            S_Value(IHnm3) = S_GW3
                                            If P_SJis.GetByteCount(S_GW3.ToString) > P_SJis.GetByteCount(sGetExcelData(IHnm3).ToString) Then
                                                sGetExcelData(IHnm3) = S_GW3
                                            End If
                                        End If
                                    End If

                                ElseIf "" <> Trim(S_GW2) Then
                                    '敬称連結化
                                    If S_GW2.Length < iMaeLen Then
                                        S_GW2 = S_GW2 & "  " & S_KEI
                                        S_Value(IHnm2) = S_GW2
                                        If P_SJis.GetByteCount(S_GW2.ToString) > P_SJis.GetByteCount(sGetExcelData(IHnm2).ToString) Then
                                            sGetExcelData(IHnm2) = S_GW2
                                        End If
                                    Else
                                        If S_KEI <> S_GW2.Substring(S_GW2.Length - iMaeLen) Then
                                            S_GW2 = S_GW2 & "  " & S_KEI
                                            S_Value(IHnm2) = S_GW2
                                            If P_SJis.GetByteCount(S_GW2.ToString) > P_SJis.GetByteCount(sGetExcelData(IHnm2).ToString) Then
                                                sGetExcelData(IHnm2) = S_GW2
                                            End If
                                        End If
                                    End If

                                ElseIf "" <> Trim(S_GW1) Then
                                    '敬称連結化
                                    If S_GW1.Length < iMaeLen Then
                                        S_GW1 = S_GW1 & "  " & S_KEI
                                        S_Value(IHnm1) = S_GW1
                                        If P_SJis.GetByteCount(S_GW1.ToString) > P_SJis.GetByteCount(sGetExcelData(IHnm1).ToString) Then
                                            sGetExcelData(IHnm1) = S_GW1
                                        End If
                                    Else
                                        ' Hnm1 is the last choice and is reached only when every
                                        ' other name field is blank.
                                        If S_KEI <> S_GW1.Substring(S_GW1.Length - iMaeLen) Then
                                            S_GW1 = S_GW1 & "  " & S_KEI
                                            S_Value(IHnm1) = S_GW1
                                            If P_SJis.GetByteCount(S_GW1.ToString) > P_SJis.GetByteCount(sGetExcelData(IHnm1).ToString) Then
                                                sGetExcelData(IHnm1) = S_GW1
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                        ' Each INSERT starts with the row's D_No, which is then increased, so
                        ' numbers stay consecutive across all files.
                        InSql = " Values ( " & D_No.ToString
                        ' Validation messages, joined by "/", go into the last slot, which is the
                        ' extra message column.
                        If Nothing <> S_TX Then
                            S_Value(iColCnt) = S_TX
                        End If
                        D_No = D_No + 1
                        For b As Integer = 0 To iColCnt
                            ' VB compares Nothing as equal to "", so unset, empty and "null" slots
                            ' all become SQL null. Other values are quoted with single quotes
                            ' doubled, so O'Neil becomes 'O''Neil'.
                            If "" = S_Value(b) OrElse "null" = S_Value(b) Then
                                InSql = InSql & ", null"
                            Else
                                InSql = InSql & ", '" & S_Value(b).Replace("'", "''") & "'"
                            End If
                        Next
                        ' One statement runs per row through PD_command_WORK, with the column list
                        ' built before the loop.
                        PD_command_WORK.CommandText = S_I & InSql & " )"
                        PD_command_WORK.ExecuteScalar()
                    Next 'For Cur Row
                End Using

                'インポートファイルが存在しない/全てのファイルのインポートが終了したら抜ける
                If CsDropFiles Is Nothing Then Exit Do
                If Not (CsDropFiles.Length > iFileCnt) Then Exit Do

                mstrFilePathName = CsDropFiles(iFileCnt)
                mstrSheetName = CsDropSheets(iFileCnt)
                iFileCnt += 1
            Loop
            ' The width row gets D_No 0 and covers F001 to F(n). The message column is left out.
            Dim Xi, Mx As Integer
            Mx = 0
            S_I = "Insert into WInportMAXDIGIT ( D_No"
            InSql = " Values ( 0"
            For Xi = 0 To iColCnt - 1
                S_I = S_I & ", F" & (Xi + 1).ToString("000")
                If "" = sGetExcelData(Xi) Then
                    InSql = InSql & ", null"
                Else
                    InSql = InSql & ", '" & sGetExcelData(Xi).Replace("'", "''") & "'"
                End If
                ' Every width written to Digit here is a Shift-JIS byte count, even for the
                ' barcode column, whose widest value was chosen by character count.
                Dim it As Integer = P_SJis.GetByteCount(sGetExcelData(Xi))
                CustomDatatable.Rows(Xi).Item("Digit") = it
                ' Mx ends as the largest width. For example, widths 6, 31 and 12 give 31.
                If Mx < it Then
                    Mx = it
                End If
            Next
            'MaxDigit格納用Excel作成
            PD_command_WORK.CommandText = S_I & " ) " & InSql & " )"
            PD_command_WORK.ExecuteScalar()

            If PDCONNECTION_POST.State = ConnectionState.Open Then
                PDCONNECTION_POST.Close()
            End If
            ' IDNO becomes the next unused number. Starting at 1 with three inserted rows gives 4.
            IDNO = D_No 'ワーク追加用
            ' After an over-long value, answering No ends the whole application, and any other
            ' answer returns 0.
            If True = blnErrMsg Then
                'エラー
                If PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "FMMain", "MsgBox" & PF_XMLSTRING_INDEX("DropValueOver"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing) = MsgBoxResult.No Then
                    'キャンセル=取込終了
                    System.Environment.Exit(0)
                End If

                Return 0
            End If
            ' On success the function returns the widest column in bytes.
            Return Mx
        End With
    End Function
#End Region
#End Region
#End Region

End Class
