Imports System.Data.OleDb

Partial Public Class Drprogres
    Inherits System.Windows.Forms.Form

#Region "フィールドー"
    '1:キャンセル  0:キャンセル以外
#End Region
    ''' <summary>
    ''' Reads the chosen records and writes one row per record into a newly built DWDataDATACLEAN
    ''' table. Each row gets a duplicate-match key, postal and address flags, character flags and
    ''' messages. It then marks the longest value per digit field and can convert the cleaned
    ''' fields. The outcome goes into CustomSet: Stop_ on cancel or error, Complete otherwise.
    ''' </summary>
    Private Sub Sretdataclean()
        ' Any exception in the body shows its message, sets CustomSet to Stop_ and still falls
        ' through to the OK result at the end. The caller must read CustomSet, not DialogResult,
        ' to tell a failure from a success.
        Try
        Dim IsingUpDate As String = ""
        Dim IsingUpDateW As String = ""
        Dim StrMassfieldNO(1) As String

        Dim iMassfieldNO As Integer = -1
        ' The scan stops at the first mask row that either has an F_Setting starting with 郵便番号 or
        ' has the F_Name held in MassField, so at most one of the two names is set. F_No 7 becomes
        ' F007.
        For i As Integer = 0 To PD_DATATABLE_MASKBAS.Rows.Count - 1
            If PD_DATATABLE_MASKBAS.Rows(i).Item("F_Setting").ToString Like "郵便番号*" Then
                IsingUpDateW = "F" & Format(CInt(PD_DATATABLE_MASKBAS.Rows(i).Item("F_No").ToString), "000")
                Exit For
            End If
            If MassField = PD_DATATABLE_MASKBAS.Rows(i).Item("F_Name").ToString Then
                IsingUpDate = "F" & Format(CInt(PD_DATATABLE_MASKBAS.Rows(i).Item("F_No").ToString), "000")
                Exit For
            End If
        Next
        Dim PD_DATATABLE_WORK As New DataTable
        ' The menu code picks the source. MS0201 reads all of DWData, and MS0401 reads DMData from
        ' the .mdb named by the data folder and file name settings, narrowed by sSelectString when
        ' one is set. Any other code leaves PD_SQLWORK as it was.
        Select Case PD_SYORI.sMenuRet
            Case "MS0201"
                PD_SQLWORK = "SELECT * FROM DWData"
            Case "MS0401"
                PD_SQLWORK = "SELECT * FROM [" & PD_SYSTEM_SETTING.sDataFolder & PD_SYSTEM_SETTING.sMdbName & ".mdb].[DMData]"
                If "" <> PD_SYORI.sSelectString Then
                    '                ＳＱＬ文の作成
                    PD_SQLWORK &= " WHERE " & PD_SYORI.sSelectString
                End If
        End Select
        Dim PD_dataadapter_WORK As OleDbDataAdapter = New OleDbDataAdapter(PD_SQLWORK, PD_connection_WORK)
        '        ﾃﾞｰﾀｱﾀﾞﾌﾟﾀｰｺﾏﾝﾄﾞ生成
        Dim PD_commandbuilder_WORK As OleDbCommandBuilder = New OleDbCommandBuilder(PD_dataadapter_WORK)
        ' All selected records are loaded at once. Their count sizes the progress bar, which moves
        ' on by one after each record's INSERT.
        PD_dataadapter_WORK.Fill(PD_DATATABLE_WORK)
        '初期処理
        With progressBar1
            .Minimum = 0
            .Maximum = PD_DATATABLE_WORK.Rows.Count
            .Value = 0
            .Visible = True
        End With
        Refresh()
        If PD_connection_WORK.State = ConnectionState.Closed Then PD_connection_WORK.Open()

        ' The result table is rebuilt on every run, so output from an earlier run is discarded.
        If PF_TABLEEXISTS("DWDataDATACLEAN", giGR, Nothing, True) Then
            PD_SQLWORK = "Drop Table DWDataDATACLEAN"
            PF_EXECUTENONQUERY(PD_SQLWORK, giGR, True)
        End If
        ' The W_No = 0 filter gives the new table DWData's columns and copies only rows whose W_No
        ' is 0, whichever menu code chose the source.
        PD_SQLWORK = "SELECT * INTO DWDataDATACLEAN FROM DWData WHERE 0 = W_No"
        PF_EXECUTENONQUERY(PD_SQLWORK, giGR, True)
        ' The added columns hold the results: StrAll the duplicate-match key, COM the messages,
        ' RAKUSOPOST the PfCleanPOSTAL result and RAKUSOFADR the Fadr reported by a failed address
        ' match. POST, GAIJI and DIGIT are flags that default to 0 and are set to 1 only when a
        ' check fails.
        PD_SQLWORK = "ALTER TABLE DWDataDATACLEAN ADD StrAll VARCHAR(255) NULL"
        PF_EXECUTENONQUERY(PD_SQLWORK, giGR, True)
        PD_SQLWORK = "ALTER TABLE DWDataDATACLEAN ADD COM NTEXT NULL"
        PF_EXECUTENONQUERY(PD_SQLWORK, giGR, True)
        PD_SQLWORK = "ALTER TABLE DWDataDATACLEAN ADD RAKUSOPOST VARCHAR(50) NULL"
        PF_EXECUTENONQUERY(PD_SQLWORK, giGR, True)
        PD_SQLWORK = "ALTER TABLE DWDataDATACLEAN ADD RAKUSOFADR VARCHAR(255) NULL"
        PF_EXECUTENONQUERY(PD_SQLWORK, giGR, True)
        PD_SQLWORK = "ALTER TABLE DWDataDATACLEAN ADD POST INTEGER DEFAULT 0"
        PF_EXECUTENONQUERY(PD_SQLWORK, giGR, True)
            PD_SQLWORK = "ALTER TABLE DWDataDATACLEAN ADD GAIJI INTEGER DEFAULT 0"
        PF_EXECUTENONQUERY(PD_SQLWORK, giGR, True)
            PD_SQLWORK = "ALTER TABLE DWDataDATACLEAN ADD DIGIT INTEGER DEFAULT 0"
        PF_EXECUTENONQUERY(PD_SQLWORK, giGR, True)
        If PD_connection_WORK.State = ConnectionState.Closed Then PD_connection_WORK.Open()

        Dim WKVal As String = ""
        Dim WKAddr As String = ""
        Dim ComS As String = ""
        Dim StrNG As String = ""
        Dim comWStr As String
        Dim iCmd As Integer = 0
            ' Each setting is a bracketed, comma-separated field list, so "[F001],[F003]" becomes
            ' {"F001","F003"}. An empty setting yields one empty element, which is why the checks
            ' below test element 0 against "".
            Dim DataCleanFields() As String = CustomDataCleanFields.Replace("[", "").Replace("]", "").Split(",")
            Dim DataCleanFieldsGaiji() As String = CustomDataCleanFieldsGaiji.Replace("[", "").Replace("]", "").Split(",")
            Dim DataCleanFieldsMailFile() As String = CustomDataCleanFieldsMailFile.Replace("[", "").Replace("]", "").Split(",")
            Dim DataCleanFieldsDigits() As String = CustomDataCleanFieldsDigits.Replace("[", "").Replace("]", "").Split(",")

            Dim DataCleanFields_w As String = CustomDataCleanFields.Replace("[", "").Replace("]", "")
            Dim DataCleanFieldsGaiji_w As String = CustomDataCleanFieldsGaiji.Replace("[", "").Replace("]", "")
            Dim DataCleanFieldsDigits_w1 As String = CustomDataCleanFieldsMailFile.Replace("[", "").Replace("]", "")
            Dim DataCleanFieldsDigits_w As String = CustomDataCleanFieldsDigits.Replace("[", "").Replace("]", "")

            Dim IsingInsert As String = ""
            Dim IsingInsertW As String = ""
            Dim IsingInsertW2 As String = ""
            Dim IsingInsertW3 As String = ""
            ' For each digit field, iaryAZ holds the key of the record with the longest value so
            ' far and iaryAZMaxCol holds its Shift-JIS byte count. A key of 0 means the slot is
            ' not filled yet.
            Dim iaryAZ(DataCleanFieldsDigits.Length - 1) As Integer
            Dim iaryAZMaxCol(DataCleanFieldsDigits.Length - 1) As Integer
            Dim comWDigits As String = Nothing
            Dim comW As String = ""
            Dim iCntPrgrs As Integer = 0
            Dim iEnd As Integer = PD_DATATABLE_WORK.Rows.Count
            ' These three messages are looked up once and added to a record's COM text in three
            ' cases: the postal code is unknown, the address matches no postal entry, or the text
            ' before the match differs from the entry's ADR1.
            Dim gErrPostno As String = PF_GETXMLSELECTNODESINNERTEXT(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "DrDataCleanResult", "Form", "Text" & PF_XMLSTRING_INDEX("ERRPOST"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            Dim gErrAddr As String = PF_GETXMLSELECTNODESINNERTEXT(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "DrDataCleanResult", "Form", "Text" & PF_XMLSTRING_INDEX("ERRADR"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            Dim gChkAddr As String = PF_GETXMLSELECTNODESINNERTEXT(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "DrDataCleanResult", "Form", "Text" & PF_XMLSTRING_INDEX("ERRADR1"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)

            ' The postal connection stays open for the whole loop, and each record runs its
            ' lookups on PDCOMMAND_POST.
            If PDCONNECTION_POST.State = ConnectionState.Closed Then PDCONNECTION_POST.Open()
            ' With no records, P_iEnd_i is -1 and the loop body never runs, which leaves the
            ' result table empty.
            P_iEnd_i = iEnd - 1
            For iCnt_i As Integer = 0 To P_iEnd_i
            iCntPrgrs = iCntPrgrs + 1
            ' Shows the 1-based position, for example "3 / 120".
            labelFileName.Text = iCntPrgrs.ToString & " / " & iEnd.ToString
            ' Pumping messages here lets the cancel button set S_CANCEL before the next record is
            ' processed.
            Application.DoEvents()
            '中断ボタンチェック
                If S_CANCEL = True Then
                    ' On cancel, rows already inserted stay in DWDataDATACLEAN. Exit Sub leaves
                    ' before the OK at the end, so Cancel is the dialog result only on this path.
                    CustomSet = clsdRProgres.CustomSet.Stop_
                    PD_DATATABLE_WORK.Dispose()
                    If PD_connection_WORK.State = ConnectionState.Open Then PD_connection_WORK.Close()
                    DialogResult = System.Windows.Forms.DialogResult.Cancel
                    Close()
                    Exit Sub
                End If

                ' Both are cleared for each record. comW is the same variable as ComW below,
                ' because Visual Basic names are not case-sensitive.
                comW = ""
                comWStr = ""
            ' IsingInsert collects column names and IsingInsertW the matching literal values,
            ' starting with the record key. Every later addition appends to both, so the two lists
            ' stay in step.
            Select Case PD_SYORI.sMenuRet
                Case "MS0201"
                    IsingInsert = "W_No"
                    IsingInsertW = PD_DATATABLE_WORK.Rows(iCnt_i).Item("W_No").ToString
                Case "MS0401"
                    IsingInsert = "D_No"
                    IsingInsertW = PD_DATATABLE_WORK.Rows(iCnt_i).Item("D_No").ToString
            End Select

            ' From here on, IsingUpDate holds the postal address matched for this record, so the
            ' mask lookup result is cleared.
            IsingUpDate = ""
                Dim wLeftAdr As String = ""

                ' Each digit field except AutoNo is checked. The first record always fills the
                ' slot. Later records replace it only for string columns, and only when strictly
                ' longer in Shift-JIS bytes, so with lengths 5, 8, 8 the first 8-byte record is
                ' kept.
                If CustomDataCleanDigit = True AndAlso "" <> DataCleanFieldsDigits(0).ToString Then
                    For i_col As Integer = 0 To DataCleanFieldsDigits.Length - 1
                        WKVal = PD_DATATABLE_WORK.Rows(iCnt_i).Item(DataCleanFieldsDigits(i_col).ToString).ToString
                        Dim ilen As Integer = P_SJis.GetByteCount(WKVal)
                        Select Case DataCleanFieldsDigits(i_col).ToString()
                            Case "AutoNo"
                            Case Else
                                If 0 = iaryAZ(i_col) Then
                                    iaryAZMaxCol(i_col) = ilen
                                    Select Case PD_SYORI.sMenuRet
                                        Case "MS0201"
                                            ' DirectCast needs the key to be stored as Integer;
                                            ' any other type throws and ends the run through the
                                            ' Catch.
                                            iaryAZ(i_col) = DirectCast(PD_DATATABLE_WORK.Rows(iCnt_i).Item("W_No"), Integer)
                                        Case "MS0401"
                                            iaryAZ(i_col) = DirectCast(PD_DATATABLE_WORK.Rows(iCnt_i).Item("D_No"), Integer)
                                    End Select
                                Else
                                    Select Case PD_DATATABLE_WORK.Columns(DataCleanFieldsDigits(i_col).ToString).DataType.ToString()
                                        Case "System.String"
                                            If iaryAZMaxCol(i_col) < ilen Then
                                                iaryAZMaxCol(i_col) = ilen
                                                Select Case PD_SYORI.sMenuRet
                                                    Case "MS0201"
                                                        iaryAZ(i_col) = DirectCast(PD_DATATABLE_WORK.Rows(iCnt_i).Item("W_No"), Integer)
                                                    Case "MS0401"
                                                        iaryAZ(i_col) = DirectCast(PD_DATATABLE_WORK.Rows(iCnt_i).Item("D_No"), Integer)
                                                End Select
                                            End If
                                    End Select
                                End If
                        End Select
                    Next 'データクリーニングフィールド数ループ のinyrow=iaryAZ(i_col)
                End If

            ' The duplicate key joins the cleaned fields' values and cuts off the leading part
            ' that matches a postal entry's Fadr. The rest is normalized and stored in StrAll, so
            ' records that differ only in spacing or block-number notation get the same key.
            If CustomDataCleanDuplication Then '重複削除
                    Dim iCntdsp As Integer
                If "" <> DataCleanFields(0).ToString Then
                    ComS = ""
                    P_iEnd_ii = DataCleanFields.Length - 1
                    For i_col As Integer = 0 To P_iEnd_ii
                        ' When the first cleaned field is the postal code field, it is left out
                        ' here and put in front, unchanged, at the end.
                        If i_col = 0 AndAlso DataCleanFields(0).ToString = DataCleanFieldsMailFile(0).ToString Then
                            Continue For
                        End If
                        WKVal = PD_DATATABLE_WORK.Rows(iCnt_i).Item(DataCleanFields(i_col).ToString).ToString
                        ComS = ComS & WKVal
                    Next

                    ' iCntdsp holds the length of the Fadr matched so far; 0 means no match yet.
                    iCntdsp = 0

                    If CustomDataCleanMailFile Then

                        ' The postal code is looked up with hyphens removed and quotes doubled, so
                        ' "123-4567" is searched as "1234567".
                        PDCOMMAND_POST.CommandText = "Select count(*) as cnt From YBNO_ALL where YBNO='" & PD_DATATABLE_WORK.Rows(iCnt_i).Item(DataCleanFieldsMailFile(0).ToString).ToString.Replace("-", "").Replace("'", "''") & "'"
                        Dim PST_Cnt As Integer = CInt(PDCOMMAND_POST.ExecuteScalar().ToString)
                        PDCOMMAND_POST.CommandText = "Select * From YBNO_ALL where YBNO='" & PD_DATATABLE_WORK.Rows(iCnt_i).Item(DataCleanFieldsMailFile(0).ToString).ToString.Replace("-", "").Replace("'", "''") & "'"

                        Dim iRst As IDataReader = PDCOMMAND_POST.ExecuteReader

                        If 0 = PST_Cnt Then
                            iMassfieldNO = -1
                        Else
                            ' Rows are searched in reader order, and the first row whose Fadr
                            ' occurs in the key ends the loop. A match cuts the key to the text
                            ' after it: with Fadr "港区芝", the key "港区芝1丁目2番" becomes "1丁目2番". Rows
                            ' with an empty Fadr are not searched.
                            While iRst.Read()
                            IsingUpDate = iRst.Item("Fadr").ToString
                            If iCntdsp < IsingUpDate.Length Then
                                iMassfieldNO = ComS.IndexOf(IsingUpDate)
                                If iMassfieldNO <> -1 Then
                                    iCntdsp = IsingUpDate.Length
                                    ComS = ComS.Substring(iMassfieldNO + iCntdsp)
                                Else
                                    ' When the option is set, the search is retried first with 大字
                                    ' removed from both sides, then with both 大字 and 字 removed. On
                                    ' a hit, the key is cut from the stripped text, so the
                                    ' remainder no longer contains those characters.
                                    If CustomDataCleanAzaRemove Then
                                        If iMassfieldNO = -1 Then
                                            If ComS.IndexOf("大字") <> -1 Or IsingUpDate.IndexOf("大字") <> -1 Then
                                                IsingUpDate = IsingUpDate.Replace("大字", "")
                                                iMassfieldNO = ComS.Replace("大字", "").IndexOf(IsingUpDate)
                                                If iMassfieldNO <> -1 Then
                                                    iCntdsp = IsingUpDate.Length
                                                    ComS = ComS.Replace("大字", "").Substring(iMassfieldNO + iCntdsp)
                                                End If
                                            End If
                                        End If
                                        If iMassfieldNO = -1 Then
                                            If ComS.Replace("大字", "").IndexOf("字") <> -1 Or IsingUpDate.Replace("大字", "").IndexOf("字") <> -1 Then
                                                IsingUpDate = IsingUpDate.Replace("大字", "").Replace("字", "")
                                                iMassfieldNO = ComS.Replace("大字", "").Replace("字", "").IndexOf(IsingUpDate)
                                                If iMassfieldNO <> -1 Then
                                                    iCntdsp = IsingUpDate.Length
                                                    ComS = ComS.Replace("大字", "").Replace("字", "").Substring(iMassfieldNO + iCntdsp)
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If

                            ' Without a hit, the row's Fadr is discarded. With a hit, ADR1 is kept
                            ' and the search stops.
                            If iMassfieldNO = -1 Then
                                IsingUpDate = ""
                                wLeftAdr = ""
                            Else
                                wLeftAdr = iRst.Item("Adr1").ToString
                                Exit While
                            End If
                        End While
                        End If
                        ' The reader is closed before PDCOMMAND_POST is used again for the address
                        ' check.
                        iRst.Close()
                    Else
                        iMassfieldNO = -1
                    End If
                        ' The remainder is normalized. 丁目, 番地, 番 and ー become hyphens, 号 is
                        ' removed, and StrConv makes the text full-width, so "1丁目2番3号" becomes
                        ' "１－２－３". 番地 is replaced before 番 so that it does not leave a stray 地.
                        ComS = StrConv(ComS.Replace("丁目", "-").Replace("番地", "-").Replace("番", "-").Replace("号", "").Replace("ー", "-"), vbWide)
                        ' A trailing full-width hyphen is dropped, so "２番" ends as "２".
                        If "－" = Strings.Right(ComS, 1) Then
                            ComS = Strings.Left(ComS, Len(ComS) - 1)
                        End If

                        If CustomDataCleanSpace Then
                            ComS = ComS.Replace(" ", "").Replace("　", "")
                        End If

                        If CustomDataCleanSuji = True Then
                            ComS = PF_NUMERICTOASC(ComS)
                        End If
                        ' After a hit, the matched Fadr goes back in front exactly as the postal
                        ' table holds it, so only the part after it is normalized.
                        If -1 <> iMassfieldNO Then
                            ComS = IsingUpDate & ComS
                        End If

                    If CustomDataCleanAzaRemove Then
                        ComS = ComS.Replace("大字", "").Replace("字", "")
                    End If

                    ' The raw postal code goes first, so two records share a key only when their
                    ' postal codes are identical as well.
                    If DataCleanFields(0).ToString = DataCleanFieldsMailFile(0).ToString Then
                        ComS = PD_DATATABLE_WORK.Rows(iCnt_i).Item(DataCleanFields(0).ToString).ToString & ComS
                    End If

                        IsingInsert = IsingInsert & ",StrAll"
                        IsingInsertW = IsingInsertW & ",'" & ComS.Replace("'", "''") & "'"
                    End If 'If "" <> DataCleanFields(i_col).ToString Then 重複削除
                    End If '重複削除

                        '郵便番号と住所の照合
                    If CustomDataCleanMailFile AndAlso 1 < DataCleanFieldsMailFile.Length Then
                        ' This check runs only when the mail-file list names address fields after
                        ' the postal code field. It compares their joined text with the postal
                        ' entries for the code.
                        PDCOMMAND_POST.CommandText = "Select count(*) as cnt From YBNO_ALL where YBNO='" & PD_DATATABLE_WORK.Rows(iCnt_i).Item(DataCleanFieldsMailFile(0).ToString).ToString.Replace("-", "").Replace("'", "''") & "'"
                        Dim PST_Cnt As Integer = CInt(PDCOMMAND_POST.ExecuteScalar().ToString)
                        ' Column 9 is Fadr under the alias Chk and is the text searched for.
                        ' Columns 6 and 2 supply the Fadr and ADR1 that are reported.
                        PDCOMMAND_POST.CommandText = "Select YBID, YBNO, ADR1, ADR2, ADR3, ADR4, Fadr, JISCD, SYANM, FAdr as Chk From YBNO_ALL where YBNO='" & PD_DATATABLE_WORK.Rows(iCnt_i).Item(DataCleanFieldsMailFile(0).ToString).ToString.Replace("-", "").Replace("'", "''") & "'"

                        Dim iRst As IDataReader = PDCOMMAND_POST.ExecuteReader

                        Dim iCnt1 As Integer

            ComW = ""
                        For i_col As Integer = 1 To DataCleanFieldsMailFile.Length - 1
                            WKVal = PD_DATATABLE_WORK.Rows(iCnt_i).Item(DataCleanFieldsMailFile(i_col).ToString).ToString
                            ComW = ComW & WKVal
                        Next
                        ' Spaces of both widths are removed from the address text, and 大字 and 字
                        ' are removed too when the option is set.
                        ComW = ComW.Replace(" ", "").Replace("　", "")
                        If CustomDataCleanAzaRemove Then
                            ComW = ComW.Replace("大字", "").Replace("字", "")
                        End If

                        ' An unknown postal code sets POST to 1 and adds the postal error message.
                        ' With YBNO support, RAKUSOPOST receives what PfCleanPOSTAL returns for
                        ' the address text.
                        If 0 = PST_Cnt Then
                            '郵便データには無し
                IsingInsert = IsingInsert & ",POST"
                IsingInsertW = IsingInsertW & ",1"
                            comWStr = comWStr & gErrPostno
                If CustomDataCleanYBNOSUPPORT Then
                    Console.WriteLine(iCnt_i.ToString & ":郵便エラー")
                    IsingInsert = IsingInsert & ",RAKUSOPOST"
                    IsingInsertW = IsingInsertW & ",'" & Replace(PfCleanPOSTAL(ComW, CustomDataCleanAzaRemove), "'", "''") & "'"
                End If
                        Else
                            ' iCnt1 holds the Fadr length of the last row examined, so only rows
                            ' whose stripped Fadr is longer than that are searched.
                            iCnt1 = 0
                            While iRst.Read()
                                ComS = iRst.GetString(9)
                                ' 大字 and 字 are always stripped from the entry here, even when the
                                ' option is off.
                                ComS = ComS.Replace("大字", "").Replace("字", "")
                                If iCnt1 < ComS.Length Then
                                    iMassfieldNO = ComW.IndexOf(ComS)
                                    ' When IPst is 0, every examined row overwrites IsingUpDate
                                    ' and wLeftAdr even without a hit, so a failed match reports
                                    ' the last row examined.
                                    If 0 = IPst OrElse iMassfieldNO <> -1 Then
                                        IsingUpDate = iRst.GetString(6).ToString
                                        wLeftAdr = iRst.GetString(2).ToString
                                    End If
                                    iCnt1 = iRst.GetString(6).ToString.Length
                                End If
                                If iMassfieldNO <> -1 Then
                                    Exit While
                                End If
                            End While

                            ' No hit sets POST to 1 and adds the address error message. RAKUSOFADR
                            ' receives IsingUpDate, which stays empty unless IPst let a row fill
                            ' it.
                            If iMassfieldNO = -1 Then
                                '一致なし
                IsingInsert = IsingInsert & ",POST"
                IsingInsertW = IsingInsertW & ",1"
                                comWStr = comWStr & gErrAddr
                    If CustomDataCleanYBNOSUPPORT Then
                        Console.WriteLine(iCnt_i.ToString & ":住所エラー")
                        IsingInsert = IsingInsert & ",RAKUSOPOST"
                        IsingInsertW = IsingInsertW & ",'" & Replace(PfCleanPOSTAL(ComW, CustomDataCleanAzaRemove), "'", "''") & "'"
                    End If
                        '戻り住所
                        IsingInsert = IsingInsert & ",RAKUSOFADR"
                                IsingInsertW = IsingInsertW & ",'" & IsingUpDate.Replace("'", "''") & "'"
                Else
                            ' A hit at position 0 passes. A hit further in compares the trimmed
                            ' text before it with the entry's ADR1: finding "港区芝" at 3 in
                            ' "東京都港区芝１" compares "東京都" with ADR1, and a difference sets POST and
                            ' adds the check message.
                            If 0 <> iMassfieldNO Then
                                    If wLeftAdr <> Trim(ComW.Substring(0, iMassfieldNO)) Then
                            IsingInsert = IsingInsert & ",POST"
                            IsingInsertW = IsingInsertW & ",1"
                                        comWStr = comWStr & gChkAddr
                        End If
                    End If
                End If

            End If

            iRst.Close()
            End If

            '外字チェック
            Dim iChkGaijiid As Boolean = False
            ' Only one of the two checks runs for each field, and the gaiji check wins when both
            ' options are set.
            If (CustomDataCleanGaiji Or CustomDataCleanIzonMoji) AndAlso "" <> DataCleanFieldsGaiji(0).ToString Then
                For i_col As Integer = 0 To DataCleanFieldsGaiji.Length - 1
                    WKVal = PD_DATATABLE_WORK.Rows(iCnt_i).Item(DataCleanFieldsGaiji(i_col).ToString).ToString
                    If CustomDataCleanGaiji Then
                        If PF_isGaiji(WKVal) Then
                            ' The GAIJI flag and the heading message are added once per record.
                            ' Every flagged field still adds its name in brackets followed by its
                            ' value.
                            If False = iChkGaijiid Then
                                IsingInsert = IsingInsert & ",GAIJI"
                                IsingInsertW = IsingInsertW & ",1"
                                iChkGaijiid = True
                                comWStr = comWStr & PF_GETXMLSELECTNODESINNERTEXT(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "DrDataCleanResult", "Form", "Text" & PF_XMLSTRING_INDEX("CHKGAIJI"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                            End If
                            ' A field code such as "F012" maps to mask row 11 ("012" becomes 12,
                            ' minus 1), so the code expects the mask rows to be in F_No order
                            ' starting from 1.
                            comWStr = comWStr & "[" & PD_DATATABLE_MASKBAS.Rows(CInt(Mid(DataCleanFieldsGaiji(i_col).ToString, 2)) - 1).Item("F_Name").ToString & "]" & WKVal.ToString
                        End If
                    ElseIf CustomDataCleanIzonMoji Then
                        ' PF_isGaiji2 returns 0 when nothing is found. A result of 1 adds the
                        ' gaiji heading and 2 adds the other heading; any other nonzero value sets
                        ' the flag and adds the field with no heading.
                        Dim iRtn As Integer = PF_isGaiji2(WKVal)
                        If 0 <> iRtn Then
                            If False = iChkGaijiid Then
                                IsingInsert = IsingInsert & ",GAIJI"
                                IsingInsertW = IsingInsertW & ",1"
                                iChkGaijiid = True
                            End If
                            If 1 = iRtn Then
                                comWStr = comWStr & PF_GETXMLSELECTNODESINNERTEXT(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "DrDataCleanResult", "Form", "Text" & PF_XMLSTRING_INDEX("CHKGAIJI"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                            ElseIf 2 = iRtn Then
                                comWStr = comWStr & PF_GETXMLSELECTNODESINNERTEXT(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "DrDataCleanResult", "Form", "Text" & PF_XMLSTRING_INDEX("CHKIZON"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                            End If
                            comWStr = comWStr & "[" & PD_DATATABLE_MASKBAS.Rows(CInt(Mid(DataCleanFieldsGaiji(i_col).ToString, 2)) - 1).Item("F_Name").ToString & "]" & WKVal.ToString
                        End If
                    End If
                Next
            End If
            ' Records with no message leave COM null.
            If "" <> comWStr Then
                IsingInsert = IsingInsert & ",Com"
                IsingInsertW = IsingInsertW & ",'" & comWStr.Replace("'", "''") & "'"
            End If
            ' Values are written in as literals with quotes doubled, and the key goes in unquoted,
            ' as in "INSERT INTO DWDataDATACLEAN ( W_No,StrAll,POST) Values(12,'...',1)".
            PD_command_WORK.CommandText = "INSERT INTO DWDataDATACLEAN ( " & IsingInsert & ") Values(" & IsingInsertW & ")"
            PD_command_WORK.ExecuteNonQuery()
            progressBar1.Value += 1
        Next 'P-iEnd_i のループ

        ' After the loop, each digit field's longest-value record gets DIGIT set to 1. Its COM is
        ' extended with text such as "Max12byte[name]" followed by that record's field value, and
        ' the WHERE clause finds the row by the key stored during the loop.
        If True = CustomDataCleanDigit Then
            For m As Integer = 0 To iaryAZ.Length - 1
                PD_command_WORK.CommandText = "UPDATE DWDataDATACLEAN SET DIGIT=1 , COM=COM &'Max" & iaryAZMaxCol(m) & "byte[" & PD_DATATABLE_MASKBAS.Rows(CInt(Mid(DataCleanFieldsDigits(m).ToString, 2)) - 1).Item("F_Name").ToString & "]'&" & DataCleanFieldsDigits(m)
                '読込テーブルに書込む
                Select Case PD_SYORI.sMenuRet
                    Case "MS0201"
                        PD_command_WORK.CommandText = PD_command_WORK.CommandText & " WHERE W_No=" & iaryAZ(m).ToString
                    Case "MS0401"
                        PD_command_WORK.CommandText = PD_command_WORK.CommandText & " WHERE D_No=" & iaryAZ(m).ToString
                End Select
                PD_command_WORK.ExecuteNonQuery() '送り状読込みテーブルの更新
            Next
        End If

        ' A single UPDATE converts every cleaned field in all result rows. The list is built with
        ' a leading comma that Substring(1) removes, giving "F001 = STRCONV([F001], 64),F002 =
        ' ...".
        If CustomDataCleanKana = True Then
            Dim SqlIn As String = ""
            Dim ColW As String = ""
            For i As Integer = 0 To DataCleanFields.Length - 1
                ColW = DataCleanFields(i) & " = STRCONV([" & DataCleanFields(i) & "], 64)"
                SqlIn = SqlIn & "," & ColW
            Next
            SqlIn = SqlIn.Substring(1)
            PD_command_WORK.CommandText = "UPDATE DWDataDATACLEAN SET " & SqlIn
            PD_command_WORK.ExecuteNonQuery() '送り状読込みテーブルの更新
        End If
            ' Reached only when there was no cancel and no error, so Complete marks a full run.
            If PD_connection_WORK.State = ConnectionState.Open Then PD_connection_WORK.Close()
            CustomSet = clsdRProgres.CustomSet.Complete
        Catch e As Exception
            MsgBox(e.Message)
            CustomSet = clsdRProgres.CustomSet.Stop_
        End Try
        DialogResult = System.Windows.Forms.DialogResult.OK
        Close()
    End Sub
End Class
