' Loads a dropped text or Excel file into a work database, then reshapes the data database named
' by CustomMDBNAME to fit it. Column widths in SMMask and in the data tables are raised to the
' file's digit counts. The file's rows are copied into a rebuilt Save_DWData table, and the
' longest value seen per column is kept in the single DigitData row. When an address-split key is
' present, addresses are split using the YBNO_ALL postal table. The work connection must exist
' before the file is read, and SMMask widths must be set before DigitData is built; the form
' closes itself with OK or Cancel.
Imports System.Data.OleDb
Partial Public Class Drprogres
    Inherits System.Windows.Forms.Form

#Region "Sretdropfileadd ドロップファイル追加"
    ''' <summary>
    ''' Runs the whole drop import. It closes and disposes the form on every path, with DialogResult
    ''' Cancel when nothing was read and OK after the data database has been updated.
    ''' </summary>
    Private Sub Sretdropfileadd()
        'テーブル関連
        PS_KILLWORKMDB()
        ' The work mdb is removed and recreated before the work connection is built, so the reader
        ' below fills a fresh WInport table set.
        PF_ADDWORKMDB()
        '変数宣言
        PD_connection_WORK = New System.Data.OleDb.OleDbConnection("PROVIDER=Microsoft.ACE.OLEDB.12.0;Data Source=" + PD_SYSTEM_SETTING.sWorkFolder + "_work.mdb")
        PD_command_WORK = PD_connection_WORK.CreateCommand
        'File読込
        Dim iRecCnt As Integer
        ' In VB, comparing a String to Nothing with = also matches an empty string, so an empty
        ' sheet name takes the text path too. The Excel path reports its row count through Me.ICnt
        ' instead of a return value.
        If Nothing = CustomSetSheetName Then
            iRecCnt = Srecdroptext() '戻り値　SW選択Nobr
        Else
            Sretdropexcel()
            iRecCnt = Me.ICnt
        End If

        ' A zero count ends the import without touching the data database; Close and Dispose below
        ' still run.
        If iRecCnt = 0 Then
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Else
            '広域関連
            labelBackup.Text = PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("labelBackup"), _
                                                    "Text" & PF_XMLSTRING_INDEX("DropNewClose"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing).InnerText
            '変数宣言
            Dim FDigit As Integer
            Dim FKey As Integer
            Dim sSql As String
            Dim sLeng As String
            Dim TMPFDigit As Integer
            Dim sCollist As String
            Dim sDigitlist As String
            Dim i As Integer
            Dim j As Integer
            Dim dthido As DataTable
            ' Each dthido row describes one input column: Digit is its width and KeyNo its role (2
            ' = delivery number, 15/16 = address split into 2 or 3 parts).
            dthido = CustomDatatable

            Dim Fcon As OleDb.OleDbConnection
            ' Fcon is opened outside the Try, so an open failure skips the Finally and leaves Fcmd
            ' undisposed.
            Fcon = New OleDb.OleDbConnection("PROVIDER=Microsoft.ACE.OLEDB.12.0;Data Source=" & PD_SYSTEM_SETTING.sDataFolder & CustomMDBNAME & ".mdb")
            Fcon.Open()
            Dim Fcmd As OleDbCommand = Fcon.CreateCommand
            Try
            Dim inpDigit As String = ""
            Dim inpDigitInt As Integer = 1

            ' First pass: widen SMMask lengths to the bucketed width of each input column.
            ' inpDigitInt walks the target F_No numbers, which run ahead of the input index
            ' whenever a split column expands into several fields.
            For i = 0 To dthido.Rows.Count - 1
                FDigit = DirectCast(dthido.Rows(i)("Digit"), Integer)
                FKey = DirectCast(dthido.Rows(i)("KeyNo"), Integer)
                ' Rounds the width up to a fixed size: by tens up to 100, then 150, 200, and 250
                ' for anything larger. Example: Digit 23 gives 30, Digit 10 gives 10, Digit 120
                ' gives 150, Digit 300 gives 250.
                Select Case FDigit
                    Case Is < 11
                        TMPFDigit = 10
                    Case Is < 21
                        TMPFDigit = 20
                    Case Is < 31
                        TMPFDigit = 30
                    Case Is < 41
                        TMPFDigit = 40
                    Case Is < 51
                        TMPFDigit = 50
                    Case Is < 61
                        TMPFDigit = 60
                    Case Is < 71
                        TMPFDigit = 70
                    Case Is < 81
                        TMPFDigit = 80
                    Case Is < 91
                        TMPFDigit = 90
                    Case Is < 101
                        TMPFDigit = 100
                    Case Is < 151
                        TMPFDigit = 150
                    Case Is < 201
                        TMPFDigit = 200
                    Case Else
                        TMPFDigit = 250
                End Select
                ' A split column occupies KeyNo - 13 target fields: 2 for key 15, 3 for key 16.
                ' Their F_No values are collected in inpDigit as a comma list, for example "4,5",
                ' for the split-width pass at the end.
                If FKey = 15 OrElse FKey = 16 Then
                    iRecCnt = FKey - 13
                    For j = 1 To iRecCnt
                        ' inpDigit starts empty, so the comma is added only before the second and
                        ' later numbers.
                        If Not inpDigit = Nothing Then
                            inpDigit += ","
                        End If
                        inpDigit += inpDigitInt.ToString
                        ' The F_Leng < condition means this update only widens a field and never
                        ' shrinks it. The conversion-comment field is left at its own length.
                        sSql = String.Format("Update SMMask Set F_Leng = {0} " & _
                                                 " Where (F_No = {1})" & _
                                             " And (F_Leng < {0}) And (F_Name <> '変換コメント')", _
                                             TMPFDigit.ToString, inpDigitInt.ToString)
                        Fcmd.CommandText = sSql
                        Fcmd.ExecuteNonQuery()
                        inpDigitInt += 1
                    Next
                Else
                    sSql = String.Format("Update SMMask Set F_Leng = {0} " & _
                                             " Where (F_No = {1})" & _
                                         " And (F_Leng < {0}) And (F_Name <> '変換コメント')", _
                                         TMPFDigit.ToString, inpDigitInt.ToString)
                    Fcmd.CommandText = sSql
                    Fcmd.ExecuteNonQuery()
                    inpDigitInt += 1
                End If
            Next

            '変換コメントの桁数を変換
            sSql = "Select F_No From SMMask Where F_Name = '変換コメント'"
            Fcmd.CommandText = sSql
            ' Builds the column name of the conversion-comment field, for example F_No 7 becomes
            ' "F007". The address split writes its messages into that column.
            Dim HENKANCOMNAME As String = "F" & CInt(Fcmd.ExecuteScalar()).ToString("000")
            '桁数変更SMMask(実行マスク）
            sSql = "SELECT * FROM SMMask Where F_Dnp = False ORDER BY F_NO"
            Dim SMMask As OleDb.OleDbDataAdapter = New OleDb.OleDbDataAdapter(sSql, Fcon)
            Dim SMMaskDataTable As DataTable = New DataTable
            SMMask.Fill(SMMaskDataTable)
            iRecCnt = SMMaskDataTable.Rows.Count - 1

            ' Placeholders: {0} is the table, {1} the three-digit field number, {2} the SMMask
            ' length. DMData and DWData are always altered; the tables below are altered only if
            ' they exist.
            sSql = "Alter Table {0} Alter Column F{1} NVARCHAR({2}) "
            Dim HFF As String
            Dim HLEN As String
            For i = 0 To iRecCnt
                HFF = DirectCast(SMMaskDataTable.Rows(i)("F_No"), Integer).ToString("000")
                HLEN = SMMaskDataTable.Rows(i)("F_Leng").ToString
                '実行中マスク
                Fcmd.CommandText = String.Format(sSql, "DMData", HFF, HLEN)
                Fcmd.ExecuteNonQuery()

                '登録日マスク
                Fcmd.CommandText = String.Format(sSql, "DWData", HFF, HLEN)
                Fcmd.ExecuteNonQuery()
            Next

            '登録日印刷マスク
            If PF_TABLEEXISTS("DRData", 3, Fcon, True) Then
                ' PF_TABLEEXISTS may leave Fcon closed, so each branch reopens it before running
                ' commands.
                If Fcon.State = ConnectionState.Closed Then Fcon.Open()
                For i = 0 To iRecCnt
                    Fcmd.CommandText = String.Format(sSql, "DRData", DirectCast(SMMaskDataTable.Rows(i)("F_No"), Integer).ToString("000"), SMMaskDataTable.Rows(i)("F_Leng").ToString)
                    Fcmd.ExecuteNonQuery()
                Next
            End If

            '並び順マスク
            If PF_TABLEEXISTS("DHData", 3, Fcon, True) Then
                If Fcon.State = ConnectionState.Closed Then Fcon.Open()
                For i = 0 To iRecCnt
                    Fcmd.CommandText = String.Format(sSql, "DHData", DirectCast(SMMaskDataTable.Rows(i)("F_No"), Integer).ToString("000"), SMMaskDataTable.Rows(i)("F_Leng").ToString)
                    Fcmd.ExecuteNonQuery()
                Next
            End If

            '余白マスク
            If PF_TABLEEXISTS("DYData", 3, Fcon, True) Then
                If Fcon.State = ConnectionState.Closed Then Fcon.Open()
                For i = 0 To iRecCnt
                    Fcmd.CommandText = String.Format(sSql, "DYData", DirectCast(SMMaskDataTable.Rows(i)("F_No"), Integer).ToString("000"), SMMaskDataTable.Rows(i)("F_Leng").ToString)
                    Fcmd.ExecuteNonQuery()
                Next
            End If

            'Drop処理準備
            inpDigitInt = 1
            sCollist = ""
            sDigitlist = ""
            ' These hold target F_No positions found while mapping: iYubinNo for the delivery
            ' number, iYubinAdd for the first field of the split address. iAddressKey holds the
            ' split key (15 or 16), and 0 means no split is wanted.
            Dim iYubinNo As Integer = 0       '変換お届け番号
            Dim iYubinAdd As Integer = 0      '変換 お届け住所項番
            Dim iYubinNam As Integer = 0      '変換 氏名項番
            Dim iAddressKey As Integer = 0    '変換アドレス振分項番

            ' Builds two parallel column lists. sCollist names the work columns by input position,
            ' and sDigitlist names the matching Save_DWData columns by target F_No. Example: KeyNo
            ' values 1, 15, 2 give sCollist F001,F002,F003 and sDigitlist F001,F002,F004, with
            ' iYubinAdd = 2, iYubinNo = 4, and inpDigitInt ending at 5.
            For i = 0 To dthido.Rows.Count - 1
                sCollist += ",F" & (i + 1).ToString("000")
                sDigitlist += ",F" & inpDigitInt.ToString("000")

                Select Case dthido.Rows(i)("KeyNo").ToString
                    Case "2" '"お届け番号"
                        iYubinNo = inpDigitInt
                        inpDigitInt += 1
                    ' Only the first field of a split group is mapped from the input. The extra 1
                    ' or 2 fields stay empty until the address split fills them.
                    Case "15", "16" '"郵便アドレス分割" / "アドレス分割"
                        iYubinAdd = inpDigitInt '変換お届け住所項番
                        iAddressKey = DirectCast(dthido.Rows(i)("KeyNo"), Integer) '変換アドレス分割KEYNo
                        inpDigitInt += (iAddressKey - 13)
                    Case Else
                        inpDigitInt += 1
                End Select
            Next
            Dim sQuestion() As String = sCollist.Substring(1).Split(CChar(","))
            Dim sQuestion2() As String = sDigitlist.Substring(1).Split(CChar(","))
            System.Windows.Forms.Application.DoEvents()
            '==============================================
            'Save_DWData
            '保存のため一旦離脱処理開始 
            If PF_TABLEEXISTS("Save_DWData", 3, Fcon, False) Then
                If Fcon.State = ConnectionState.Closed Then Fcon.Open()
                sSql = "Drop Table Save_DWData"
                Fcmd.CommandText = sSql
                Fcmd.ExecuteNonQuery()
            Else
                If Fcon.State = ConnectionState.Closed Then Fcon.Open()
            End If
            ' Save_DWData is dropped and recreated from DWData's column layout through Select
            ' Into, with the AutoNo Is Null filter limiting which rows come along. The primary key
            ' on AutoNo is what lets the command builders below generate update statements for
            ' this table.
            sSql = "Select * Into Save_DWData From DWData Where AutoNo Is Null"
            Fcmd.CommandText = sSql
            Fcmd.ExecuteNonQuery()
            sSql = "ALTER TABLE Save_DWData ADD CONSTRAINT AutoNo PRIMARY KEY(AutoNo)"
            Fcmd.CommandText = sSql
            Fcmd.ExecuteNonQuery()

            '一旦離脱処理終了

            sCollist += ",F" & (dthido.Rows.Count + 1).ToString("000")
            sDigitlist += ",F" & inpDigitInt.ToString("000")
            ' The bracketed path in the From clause makes Jet read WInport straight from the work
            ' mdb, so the rows are copied without passing through a DataTable.
            sSql = "Insert Into Save_DWData(D_No" & sDigitlist & ") Select D_No" & sCollist & " From [" & PD_SYSTEM_SETTING.sWorkFolder & "_work.mdb].WInport Order By D_No"
            Fcmd.CommandText = sSql
            Fcmd.ExecuteNonQuery()


            'DigitData処理開始  これはSave_DWDataとセット
            'SMMaskのLenをセットしてから処理可能！！
            If PF_TABLEEXISTS("DigitData", 3, Fcon, False) = False Then
                If Fcon.State = ConnectionState.Closed Then Fcon.Open()
                Dim LenSET As String = Nothing
                For i = 0 To iRecCnt
                    LenSET += ", F" & DirectCast(SMMaskDataTable.Rows(i)("F_No"), Integer).ToString("000") & " NVARCHAR(255) NULL"
                Next
                sSql = "CREATE TABLE DigitData (AutoNo INTEGER IDENTITY(1,1) PRIMARY KEY,D_No INTEGER" & LenSET & ")"
                Fcmd.CommandText = sSql
                Fcmd.ExecuteNonQuery()
                '初期値をセット
                Fcmd.CommandText = "Insert Into DigitData(D_No) Values(1)"
                Fcmd.ExecuteNonQuery()
            Else
                If Fcon.State = ConnectionState.Closed Then Fcon.Open()
                sSql = "ALTER TABLE DigitData ALTER COLUMN F{0} NVARCHAR(255) NULL"
                For i = 0 To iRecCnt
                    Fcmd.CommandText = String.Format(sSql, DirectCast(SMMaskDataTable.Rows(i)("F_No"), Integer).ToString("000"))
                    Fcmd.ExecuteNonQuery()
                Next
            End If

            '先ずＤWORKとDDataのカウントを確認
            Dim SWKDA As OleDb.OleDbDataAdapter = New OleDb.OleDbDataAdapter("Select AutoNo" & sDigitlist & " From DigitData", Fcon)
            Dim SWKDT As DataTable = New DataTable
            SWKDA.Fill(SWKDT)
            ' If DigitData has no row, a blank one is added so the comparison has a target; Update
            ' then inserts it.
            If SWKDT.Rows.Count = 0 Then
                SWKDT.Rows.Add()
                SWKDT.Rows(0).EndEdit()
            End If

            Dim DGDT As DataTable = New DataTable
            Dim DGDA As OleDb.OleDbDataAdapter = New OleDb.OleDbDataAdapter("Select AutoNo" & sCollist & " From WInportMAXDIGIT", PD_connection_WORK)
            DGDA.Fill(DGDT) 'D件数
            If DGDT.Rows.Count > 0 Then
                '比較ロジック
                For i = 0 To (DGDT.Columns.Count - 1)
                    Select Case DGDT.Columns(i).ColumnName
                        Case "AutoNo", "D_No"
                        Case Else
                            ' The position equal to iYubinAdd is left untouched, because the split
                            ' fields are measured separately in the split-width pass.
                            If i = iYubinAdd Then Continue For '@郵便アドレス分割　アドレス分割元は一旦カット
                            If "" = SWKDT.Rows(0).Item(i).ToString Then
                                SWKDT.Rows(0).Item(i) = DGDT.Rows(0).Item(i)
                            Else
                                If P_SJis.GetByteCount(SWKDT.Rows(0).Item(i).ToString) < P_SJis.GetByteCount(DGDT.Rows(0).Item(i).ToString) Then '大きいほうへセット
                                    SWKDT.Rows(0).Item(i) = DGDT.Rows(0).Item(i)
                                End If
                            End If
                    End Select
                Next
                ' The command builder needs DigitData's AutoNo primary key to generate the UPDATE
                ' or INSERT that Update runs.
                Dim DGCMB As New OleDb.OleDbCommandBuilder(SWKDA)
                SWKDA.Update(SWKDT)
                DGCMB.Dispose()
            End If
            DGDT.Dispose()
            DGDA.Dispose()
            SWKDT.Dispose()
            SWKDA.Dispose()

            ' Stores IDNO, assigned outside this method, as the data-number counter in SSSetting.
            sSql = "Update SSSetting Set DATANO_COUNT = " & IDNO.ToString
            Fcmd.CommandText = sSql
            Fcmd.ExecuteNonQuery()

            'アドレス分割
            If iAddressKey <> 0 Then
                labelBackup.Text = PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("labelBackup"), _
                                                        "Text" & PF_XMLSTRING_INDEX("DropNewSplit"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing).InnerText
                Me.Refresh()
                System.Windows.Forms.Application.DoEvents()
                Dim sYubin As String
                Dim sAddress As String
                Dim sSplitMessage As String = PF_GETXMLSELECTNODESINNERTEXT(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Message" & PF_XMLSTRING_INDEX("AddressSplit"), _
                                                                            Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                ' The whole postal table is loaded once and filtered in memory for each row,
                ' through the separate PDCONNECTION_POST connection.
                Dim YBDA As OleDb.OleDbDataAdapter = New OleDb.OleDbDataAdapter("Select * From YBNO_ALL", PDCONNECTION_POST)
                Dim YBDT As DataTable = New DataTable
                YBDA.Fill(YBDT)
                SWKDA = New OleDb.OleDbDataAdapter("Select * From Save_DWData", Fcon)
                SWKDT = New DataTable
                SWKDA.Fill(SWKDT)
                iRecCnt = SWKDT.Rows.Count - 1
                Dim YBRows() As DataRow
                For i = 0 To iRecCnt
                    ' Fields are read by column index: the postal number at iYubinNo + 2, the full
                    ' address at iYubinAdd + 2, and the split parts at + 3 and + 4.
                    sYubin = SWKDT.Rows(i)(iYubinNo + 2).ToString
                    If "" <> sYubin Then
                        ' Hyphens are removed to match the stored YBNO format, and single quotes
                        ' are doubled so the DataTable filter expression stays valid.
                        YBRows = YBDT.Select("YBNO='" & sYubin.Replace("-", "").Replace("'", "''") & "'")
                        Select Case YBRows.Length
                            ' Rows whose postal number is empty, unknown, or whose address does
                            ' not contain Fadr get the split message in the conversion-comment
                            ' column instead of being split.
                            Case 0
                                SWKDT.Rows(i)(HENKANCOMNAME) = sSplitMessage
                            ' With exactly one match, the split only happens when the address
                            ' contains that entry's Fadr.
                            Case 1
                                sAddress = SWKDT.Rows(i)(iYubinAdd + 2).ToString
                                If sAddress.Contains(YBRows(0)("Fadr").ToString) Then
                                    ' Key 15 (two fields): the text after Fadr goes to the second
                                    ' field, and the first field keeps the rest. Example: address
                                    ' "XY-Z7" with Fadr "XY" puts "-Z7" in the second field and
                                    ' "XY" in the first. An empty tail keeps the whole address in
                                    ' the first field.
                                    If 15 = iAddressKey Then
                                        SWKDT.Rows(i)(iYubinAdd + 3) = sAddress.Substring(sAddress.IndexOf(YBRows(0)("Fadr").ToString) + YBRows(0)("Fadr").ToString.Length)
                                        If SWKDT.Rows(i)(iYubinAdd + 3).ToString = "" Then
                                            SWKDT.Rows(i)(iYubinAdd + 2) = sAddress
                                        Else
                                            ' Replace removes every occurrence of the tail, not
                                            ' only the one at the end.
                                            SWKDT.Rows(i)(iYubinAdd + 2) = sAddress.Replace(SWKDT.Rows(i)(iYubinAdd + 3).ToString, "")
                                        End If
                                    Else
                                        SWKDT.Rows(i)(iYubinAdd + 4) = sAddress.Substring(sAddress.IndexOf(YBRows(0)("Fadr").ToString) + YBRows(0)("Fadr").ToString.Length)
                                        SWKDT.Rows(i)(iYubinAdd + 3) = YBRows(0)("Fadr").ToString
                                        If sAddress.Contains(YBRows(0)("ADR1").ToString) Then
                                            SWKDT.Rows(i)(iYubinAdd + 2) = YBRows(0)("ADR1").ToString
                                        Else
                                            SWKDT.Rows(i)(iYubinAdd + 2) = DBNull.Value
                                        End If
                                    End If
                                Else
                                    SWKDT.Rows(i)(HENKANCOMNAME) = sSplitMessage
                                End If
                            ' With several postal entries, the first one whose Fadr occurs in the
                            ' address is used. Exit Select then leaves the Select, which skips the
                            ' message line below.
                            Case Else
                                sAddress = SWKDT.Rows(i)(iYubinAdd + 2).ToString
                                For j = 0 To YBRows.Length - 1
                                    If sAddress.Contains(YBRows(j)("Fadr").ToString) Then
                                        If 15 = iAddressKey Then
                                            SWKDT.Rows(i)(iYubinAdd + 3) = sAddress.Substring(sAddress.IndexOf(YBRows(j)("Fadr").ToString) + YBRows(j)("Fadr").ToString.Length)
                                            If SWKDT.Rows(i)(iYubinAdd + 3).ToString = "" Then
                                                SWKDT.Rows(i)(iYubinAdd + 2) = sAddress
                                            Else
                                                SWKDT.Rows(i)(iYubinAdd + 2) = sAddress.Replace(SWKDT.Rows(i)(iYubinAdd + 3).ToString, "")
                                            End If
                                        Else
                                            SWKDT.Rows(i)(iYubinAdd + 4) = sAddress.Substring(sAddress.IndexOf(YBRows(j)("Fadr").ToString) + YBRows(j)("Fadr").ToString.Length)
                                            SWKDT.Rows(i)(iYubinAdd + 3) = YBRows(j)("Fadr").ToString
                                            If sAddress.Contains(YBRows(j)("ADR1").ToString) Then
                                                SWKDT.Rows(i)(iYubinAdd + 2) = YBRows(j)("ADR1").ToString
                                            Else
                                                SWKDT.Rows(i)(iYubinAdd + 2) = DBNull.Value
                                            End If
                                        End If
                                        Exit Select
                                    End If
                                Next
                                ' Reached only when no candidate's Fadr was found in the address.
                                SWKDT.Rows(i)(HENKANCOMNAME) = sSplitMessage
                        End Select
                    Else
                        SWKDT.Rows(i)(HENKANCOMNAME) = sSplitMessage
                    End If
                Next
                ' Save_DWData's AutoNo primary key, added earlier, lets the command builder write
                ' the split values back.
                Dim YBCMB As New OleDb.OleDbCommandBuilder(SWKDA)
                SWKDA.Update(SWKDT)
                SWKDT.Dispose()
                YBCMB.Dispose()
                SWKDA.Dispose()
                YBDT.Dispose()
                YBDA.Dispose()
            End If

            '分割項目の桁数を変換
            If Nothing <> inpDigit Then
                labelBackup.Text = PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("labelBackup"), _
                                                        "Text" & PF_XMLSTRING_INDEX("DropNewDigit"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing).InnerText
                Me.Refresh()
                System.Windows.Forms.Application.DoEvents()
                Dim DigitDA As OleDb.OleDbDataAdapter = New OleDb.OleDbDataAdapter("Select * From DigitData", Fcon)
                Dim DigitDT As DataTable = New DataTable
                DigitDA.Fill(DigitDT)
                SWKDA = New OleDb.OleDbDataAdapter("Select * From Save_DWData", Fcon)
                SWKDT = New DataTable
                SWKDA.Fill(SWKDT)
                ' sDigitCol joins the names with no separator, for example "4,5" becomes
                ' "F004F005". Membership is then tested with IndexOf on a column name.
                Dim sDigitNo() As String = inpDigit.Split(CChar(","))
                Dim sDigitCol As String = Nothing
                For i = 0 To sDigitNo.Length - 1
                    sDigitCol += "F" & CInt(sDigitNo(i)).ToString("000")
                Next
                iRecCnt = SWKDT.Rows.Count - 1
                Dim iColCnt As Integer = SWKDT.Columns.Count - 1
                For i = 0 To iRecCnt
                    For j = 0 To iColCnt
                        ' Only the split fields are measured; every other column is skipped.
                        If -1 = sDigitCol.IndexOf(SWKDT.Columns(j).ColumnName) Then Continue For
                        ' The first data row overwrites DigitData's stored value. Later rows
                        ' replace it when it is empty or when they are longer in P_SJis bytes.
                        If i = 0 Then
                            DigitDT.Rows(0)(SWKDT.Columns(j).ColumnName) = SWKDT.Rows(i)(j)
                        Else
                            If DigitDT.Rows(0)(SWKDT.Columns(j).ColumnName).ToString <> "" Then
                                If P_SJis.GetByteCount(DigitDT.Rows(0)(SWKDT.Columns(j).ColumnName).ToString) < P_SJis.GetByteCount(SWKDT.Rows(i)(j).ToString) Then '大きいほうへセット
                                    DigitDT.Rows(0)(SWKDT.Columns(j).ColumnName) = SWKDT.Rows(i)(j)
                                End If
                            Else
                                DigitDT.Rows(0)(SWKDT.Columns(j).ColumnName) = SWKDT.Rows(i)(j)
                            End If
                        End If
                    Next
                Next
                ' DigitData is saved, then its row drives the new SMMask lengths.
                Dim DigitCMB As New OleDb.OleDbCommandBuilder(DigitDA)
                DigitDA.Update(DigitDT)

                ' DigitData's columns are AutoNo, D_No, then F001 onward, so column j maps to F_No
                ' j - 1. Example: a 33-byte value in column 5 sets F_No 4 to 40.
                iRecCnt = DigitDT.Columns.Count - 1
                sSql = "Update SMMask Set F_Leng = {0} Where F_No = {1}  And F_Name <> '変換コメント' And F_Name <> 'ｶｽﾀﾏｺｰﾄ' And F_Name <> 'メール便番号'"
                ' Unlike the first pass, this update sets F_Leng for every mapped field whatever
                ' its current length. The conversion comment and two other named fields are
                ' excluded.
                For j = 2 To iRecCnt
                    Select Case P_SJis.GetByteCount(DigitDT.Rows(0)(j).ToString)
                        Case Is < 11
                            sLeng = "10"
                        Case Is < 21
                            sLeng = "20"
                        Case Is < 31
                            sLeng = "30"
                        Case Is < 41
                            sLeng = "40"
                        Case Is < 51
                            sLeng = "50"
                        Case Is < 61
                            sLeng = "60"
                        Case Is < 71
                            sLeng = "70"
                        Case Is < 81
                            sLeng = "80"
                        Case Is < 91
                            sLeng = "90"
                        Case Is < 101
                            sLeng = "100"
                        Case Is < 151
                            sLeng = "150"
                        Case Is < 201
                            sLeng = "200"
                        Case Else
                            sLeng = "250"
                    End Select
                    If sLeng <> "" Then
                        Fcmd.CommandText = String.Format(sSql, sLeng, (j - 1).ToString)
                        Fcmd.ExecuteNonQuery()
                    End If
                Next

                SWKDA = New OleDb.OleDbDataAdapter("Select * From SMMask", Fcon)
                SWKDT = New DataTable
                SWKDA.Fill(SWKDT)
                iRecCnt = SWKDT.Rows.Count - 1
                sSql = "Alter Table {0} Alter Column F{1} NVARCHAR({2}) "
                ' The table checks run once before the loop. Only fields listed in inpDigit are
                ' altered, across DMData, DWData, Save_DWData and the optional DHData and DYData.
                Dim bDHData As Boolean = PF_TABLEEXISTS("DHData", 3, Fcon, True)
                Dim bDYData As Boolean = PF_TABLEEXISTS("DYData", 3, Fcon, True)
                For i = 0 To iRecCnt
                    If Not (0 > Array.IndexOf(sDigitNo, SWKDT.Rows(i)("F_No").ToString)) Then
                        HFF = DirectCast(SWKDT.Rows(i)("F_No"), Integer).ToString("000")
                        HLEN = SWKDT.Rows(i)("F_Leng").ToString
                        Fcmd.CommandText = String.Format(sSql, "DMData", HFF, HLEN)
                        Fcmd.ExecuteNonQuery()
                        If bDHData Then
                            Fcmd.CommandText = String.Format(sSql, "DHData", HFF, HLEN)
                            Fcmd.ExecuteNonQuery()
                        End If
                        Fcmd.CommandText = String.Format(sSql, "DWData", HFF, HLEN)
                        Fcmd.ExecuteNonQuery()
                        If bDYData Then
                            Fcmd.CommandText = String.Format(sSql, "DYData", HFF, HLEN)
                            Fcmd.ExecuteNonQuery()
                        End If
                        Fcmd.CommandText = String.Format(sSql, "Save_DWData", HFF, HLEN)
                        Fcmd.ExecuteNonQuery()
                    End If
                Next
            End If

            Finally
            ' Closes Fcon and disposes the command even if any step above throws; the exception
            ' still propagates afterward.
            Fcon.Close()
            Fcmd.Dispose()
            End Try

            ' The imported database becomes the current mdb only after all steps have succeeded.
            PD_SYSTEM_SETTING.sMdbName = CustomMDBNAME

            DialogResult = Windows.Forms.DialogResult.OK
        End If

        ' Runs on both the Cancel and the OK paths, so the form is never reused after a drop.
        Me.Close()
        Me.Dispose()

    End Sub


#End Region


End Class
