' Imports a dropped text file or Excel sheet into a custom Access database. After the input is
' loaded into a work database, SMMask field lengths and the matching NVARCHAR columns are widened,
' the work rows are copied into the staging table DWData, DigitData keeps the longest sample value
' per field, and address fields may be split against the YBNO_ALL postal table. Fields map by
' position: each DiaTable row takes the next F### slot, and KeyNo 15 and 16 reserve 2 and 3 slots.
' DWData is then appended to DMData and emptied, and the form closes with OK, or with Cancel when
' nothing was read.
Partial Public Class Drprogres
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the whole import in one pass, and the order of steps matters because each step reads
    ''' what the previous one wrote. SMMask lengths are set before the ALTER TABLE statements, slot
    ''' numbers are fixed before the INSERT, DigitData is filled before the length recalculation,
    ''' and DWData is filled before its transfer to DMData.
    ''' </summary>
    Private Sub Sretdropfileaddto()

        PS_KILLWORKMDB()
        PF_ADDWORKMDB()

        ' The work connection is not opened here; the data adapter that reads WInportMAXDIGIT
        ' later opens and closes it by itself.
        PD_connection_WORK = New OleDb.OleDbConnection("PROVIDER=Microsoft.ACE.OLEDB.12.0;Data Source=" & PD_SYSTEM_SETTING.sWorkFolder & "_work.mdb")
        PD_command_WORK = PD_connection_WORK.CreateCommand()

        Dim iRow As Integer
        Dim iCol As Integer
        Dim ICol2 As Integer
        Dim DataCnt As Integer

        ' With no sheet name the input is read as text; otherwise the Excel path runs and the row
        ' count comes from ICnt. DataCnt is only checked for zero here and is then reused below as
        ' a width step.
        If CustomSetSheetName = Nothing Then
            '設定を項目内容から行う。
            DataCnt = Srecdroptext()
        Else
            Sretdropexcel()
            DataCnt = ICnt
        End If
        ' Nothing was read, so the dialog returns Cancel and jumps past all database work straight
        ' to closing the form.
        If DataCnt = 0 Then
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
            GoTo SkipEnd
        End If

        labelBackup.Text = PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sRunMessageXML, _
         "DspMessage", Me.Name, _
         "Control", "Item" & PF_XMLSTRING_INDEX("labelBackup"), _
         "Text" & PF_XMLSTRING_INDEX("DropNewClose"), _
         Nothing, Nothing, Nothing, Nothing, Nothing, Nothing).InnerText

        Dim DiaTable As DataTable
        Dim CustomSetToMDB As String

        ' DiaTable supplies Digit (length) and KeyNo per input column, and its row order fixes the
        ' F### slot order used throughout.
        DiaTable = CustomDatatable
        CustomSetToMDB = "PROVIDER=Microsoft.ACE.OLEDB.12.0;Data Source=" & PD_SYSTEM_SETTING.sDataFolder & CustomMDBNAME & ".mdb"

        Dim FiledLength As Integer
        Dim iKeyNo As Integer

        '属性テーブルに更新転送
        Dim ICommand As OleDb.OleDbCommand
        Dim IDbConnection As OleDb.OleDbConnection
        Dim CommandText As String

        IDbConnection = New OleDb.OleDbConnection(CustomSetToMDB)
        IDbConnection.Open()
        ICommand = IDbConnection.CreateCommand()
        ' All database work below runs on the open IDbConnection. The Finally only closes it, so
        ' an exception propagates out, skips setting DialogResult OK and never reaches Me.Close.
        Try
        ' ISpACS collects, as an unpadded comma list, the F_No of every slot reserved by a KeyNo
        ' 15/16 row, e.g. "2,3". ISpAC is the next free F_No, starting at 1.
        Dim ISpACS As String = Nothing
        Dim ISpAC As Integer = 1

        Dim iFieldSpan As Integer
        iCol = DiaTable.Rows.Count - 1
        ' This statement only ever widens a field: rows already at or above the new length are
        ' skipped, and so is the 変換コメント field.
        Dim UpdateSQL1 As String = "Update SMMask Set F_Leng = {0} Where (F_No = {1}) And (F_Leng < {0}) And (F_Name<>'変換コメント')"
        For iRow = 0 To iCol
            FiledLength = DirectCast(DiaTable.Rows(iRow)("Digit"), Integer)
            iKeyNo = DirectCast(DiaTable.Rows(iRow)("KeyNo"), Integer)

            ' Rounds the input length up to a width step: the next multiple of 10 up to 100, then
            ' 150 or 200, and 250 for anything over 200. E.g. Digit 37 gives 40, 101 gives 150 and
            ' 300 gives 250.
            Select Case FiledLength
                Case Is < 11
                    DataCnt = 10
                Case Is < 21
                    DataCnt = 20
                Case Is < 31
                    DataCnt = 30
                Case Is < 41
                    DataCnt = 40
                Case Is < 51
                    DataCnt = 50
                Case Is < 61
                    DataCnt = 60
                Case Is < 71
                    DataCnt = 70
                Case Is < 81
                    DataCnt = 80
                Case Is < 91
                    DataCnt = 90
                Case Is < 101
                    DataCnt = 100
                Case Is < 151
                    DataCnt = 150
                Case Is < 201
                    DataCnt = 200
                Case Else
                    DataCnt = 250
            End Select
            ' KeyNo 15 spans 2 slots and 16 spans 3 (KeyNo - 13), each widened to the same step.
            ' E.g. rows with KeyNo 1, 15, 3 take F_No 1, then 2–3, then 4, and ISpACS becomes
            ' "2,3".
            Select Case iKeyNo
                Case 15, 16
                    iFieldSpan = iKeyNo - 13
                    For IC As Integer = 1 To iFieldSpan
                        If ISpACS <> Nothing Then
                            ISpACS &= ","
                        End If
                        ISpACS &= ISpAC.ToString
                        ICommand.CommandText = String.Format(UpdateSQL1, DataCnt.ToString, ISpAC.ToString)
                        ICommand.ExecuteNonQuery()
                        ISpAC = ISpAC + 1
                    Next
                Case Else
                    ICommand.CommandText = String.Format(UpdateSQL1, DataCnt.ToString, ISpAC.ToString)
                    ICommand.ExecuteNonQuery()
                    ISpAC = ISpAC + 1
            End Select

        Next

        ' The comment field's F_No becomes a column name, e.g. 12 gives "F012". Rows that fail the
        ' address split write their message into this column.
        CommandText = "Select F_No From SMMask Where F_Name = '変換コメント'"
        ICommand.CommandText = CommandText
        Dim PICOMNO As String = "F" & DirectCast(ICommand.ExecuteScalar(), Integer).ToString("000")

        '項目紐付けをする場合には、空き項目より大きい文字長で設定.
        CommandText = "SELECT * FROM SMMask Where F_Dnp = False ORDER BY F_NO"
        Dim iDataAdapter1 As New OleDb.OleDbDataAdapter(CommandText, IDbConnection)
        Dim IMaskDatat As New DataTable
        iDataAdapter1.Fill(IMaskDatat)
        Dim DF_No As String
        Dim DF_Len As String
        ' Re-applies every displayed (F_Dnp = False) SMMask length to DMData and DWData so the
        ' tables can hold the widths just raised. E.g. F_No 4 with F_Leng 40 gives "Alter Table
        ' DMData Alter Column F004 NVARCHAR(40)".
        UpdateSQL1 = "Alter Table {0} Alter Column F{1} NVARCHAR({2}) "
        iCol = IMaskDatat.Rows.Count - 1
        ' Fill leaves an already-open connection as it found it, so this reopen only matters if
        ' the connection was closed.
        If IDbConnection.State = ConnectionState.Closed Then
            IDbConnection.Open()
        End If
        For iRow = 0 To iCol
            DF_No = DirectCast(IMaskDatat.Rows(iRow)("F_No"), Integer).ToString("000")
            DF_Len = IMaskDatat.Rows(iRow)("F_Leng").ToString
            ICommand.CommandText = String.Format(UpdateSQL1, "DMData", DF_No, DF_Len)
            ICommand.ExecuteNonQuery()
            ICommand.CommandText = String.Format(UpdateSQL1, "DWData", DF_No, DF_Len)
            ICommand.ExecuteNonQuery()
        Next
        ' The optional tables DRData, DHData and DYData get the same widths only when
        ' PF_TABLEEXISTS reports them present.
        If PF_TABLEEXISTS("DRData", 3, IDbConnection, True) = True Then
            If IDbConnection.State = ConnectionState.Closed Then IDbConnection.Open()
            For iRow = 0 To iCol
                ICommand.CommandText = String.Format(UpdateSQL1, "DRData", DirectCast(IMaskDatat.Rows(iRow)("F_No"), Integer).ToString("000"), IMaskDatat.Rows(iRow)("F_Leng").ToString)
                ICommand.ExecuteNonQuery()
            Next
        End If
        If PF_TABLEEXISTS("DHData", 3, IDbConnection, True) = True Then
            If IDbConnection.State = ConnectionState.Closed Then IDbConnection.Open()
            For iRow = 0 To iCol
                ICommand.CommandText = String.Format(UpdateSQL1, "DHData", DirectCast(IMaskDatat.Rows(iRow)("F_No"), Integer).ToString("000"), IMaskDatat.Rows(iRow)("F_Leng").ToString)
                ICommand.ExecuteNonQuery()
            Next
        End If
        If PF_TABLEEXISTS("DYData", 3, IDbConnection, True) = True Then
            If IDbConnection.State = ConnectionState.Closed Then IDbConnection.Open()
            For iRow = 0 To iCol
                ICommand.CommandText = String.Format(UpdateSQL1, "DYData", DirectCast(IMaskDatat.Rows(iRow)("F_No"), Integer).ToString("000"), IMaskDatat.Rows(iRow)("F_Leng").ToString)
                ICommand.ExecuteNonQuery()
            Next
        End If

        '転送処理のための項目名Select文作成
        ISpAC = 1
        ' Sql_Wf lists WInport source columns by input position (F001, F002, ...), and SQL_Df
        ' lists the matching DWData slots. With KeyNo 1, 15, 3 they become ",F001,F002,F003" and
        ' ",F001,F002,F004", so a span row only receives data in its first slot.
        Dim Sql_Wf As String = ""
        Dim SQL_Df As String = ""

        Dim SSenmeiNo As Integer = 0
        Dim SBushoNo As Integer = 0
        Dim FBushoNo As Integer = 0

        Dim DiaCol As Integer = DiaTable.Rows.Count - 1
        For iRow = 0 To DiaCol

            Sql_Wf = Sql_Wf & ",F" & (iRow + 1).ToString("000")
            SQL_Df = SQL_Df & ",F" & ISpAC.ToString("000")

            ' SSenmeiNo remembers the slot of the KeyNo 2 row, and SBushoNo/FBushoNo remember the
            ' first slot and the KeyNo of the span row. If several rows share these KeyNo values,
            ' the last one wins, and FBushoNo staying 0 means no address split later.
            Select Case DiaTable.Rows(iRow)("KeyNo").ToString
                Case "2"
                    SSenmeiNo = ISpAC
                    ISpAC = ISpAC + 1
                Case "15", "16"
                    SBushoNo = ISpAC
                    FBushoNo = DirectCast(DiaTable.Rows(iRow)("KeyNo"), Integer)
                    ISpAC = ISpAC + (FBushoNo - 13)
                Case Else
                    ISpAC = ISpAC + 1
            End Select
        Next
        Dim SFNAME() As String = Sql_Wf.Substring(1).Split(","c)
        Dim SSNAME() As String = SQL_Df.Substring(1).Split(","c)

        '画面にフリーズが起きたのを防ぐ。
        Application.DoEvents()

        '連番と処理区分を追加
        Sql_Wf = Sql_Wf & ",F" & ((DiaCol + 2).ToString("000"))
        ' The extra source column follows the last input column, so 3 inputs give F004, and it
        ' lands in the next free slot, F005 in the example above.
        SQL_Df = SQL_Df & ",F" & ISpAC.ToString("000")

        ' Reads straight from the work database by naming its file path in brackets. DWData
        ' receives one row per WInport row, in D_No order.
        CommandText = "Insert Into DWData(D_No" & SQL_Df & ") Select D_No" & Sql_Wf & " From [" & PD_SYSTEM_SETTING.sWorkFolder & "_work.mdb].WInport Order By D_No"
        ICommand.CommandText = CommandText
        ICommand.ExecuteNonQuery()

        iCol = IMaskDatat.Rows.Count - 1
        ' DigitData holds a single record of sample values per F### field, with every field at
        ' NVARCHAR(255). A newly created table is seeded with one row whose D_No is 1.
        If PF_TABLEEXISTS("DigitData", 3, IDbConnection, True) = False Then
            If IDbConnection.State = ConnectionState.Closed Then IDbConnection.Open()

            Dim iMDatas As String = Nothing
            For iRow = 0 To iCol
                iMDatas = iMDatas & ",F" & DirectCast(IMaskDatat.Rows(iRow)("F_No"), Integer).ToString("000") & " NVARCHAR(255) NULL"
            Next
            ICommand.CommandText = "CREATE TABLE DigitData (AutoNo INTEGER IDENTITY(1,1) PRIMARY KEY,D_No INTEGER" & iMDatas & ")"
            ICommand.ExecuteNonQuery()
            ICommand.CommandText = "Insert Into DigitData(D_No) Values(1)"
            ICommand.ExecuteNonQuery()
        Else
            If IDbConnection.State = ConnectionState.Closed Then IDbConnection.Open()
            For iRow = 0 To iCol
                ICommand.CommandText = "ALTER TABLE DigitData ALTER COLUMN F" & DirectCast(IMaskDatat.Rows(iRow)("F_No"), Integer).ToString("000") & " NVARCHAR(255) NULL"
                ICommand.ExecuteNonQuery()
            Next
        End If

        ' Selects AutoNo plus the DWData slot columns. Column i here pairs by position with column
        ' i of the WInportMAXDIGIT select below, which lists AutoNo plus the source columns.
        Dim iDataAdapter2 As New OleDb.OleDbDataAdapter("Select AutoNo" & SQL_Df & " From DigitData", IDbConnection)
        Dim DWDatatable As New DataTable
        iDataAdapter2.Fill(DWDatatable)
        ' An empty table gets a new row here, and the later Update inserts it instead of updating.
        If DWDatatable.Rows.Count = 0 Then
            DWDatatable.Rows.Add()
            DWDatatable.Rows(0).EndEdit()
        End If

        Dim iDataAdapter1_w As New OleDb.OleDbDataAdapter("Select AutoNo" & Sql_Wf & " From WInportMAXDIGIT", PD_connection_WORK)
        Dim WDMAXDIGITTABLE As New DataTable
        iDataAdapter1_w.Fill(WDMAXDIGITTABLE)

        If WDMAXDIGITTABLE.Rows.Count > 0 Then
            Dim KoukotName As String
            Dim ICcommandBiulder As OleDb.OleDbCommandBuilder

            ICol2 = WDMAXDIGITTABLE.Columns.Count - 1
            For iRow = 0 To ICol2
                KoukotName = WDMAXDIGITTABLE.Columns(iRow).ColumnName
                If KoukotName = "AutoNo" OrElse KoukotName = "D_No" Then
                    Continue For
                End If
                ' Skips the column at position SBushoNo, with positions counted in this select
                ' list where AutoNo is 0.
                If iRow = SBushoNo Then
                    Continue For
                End If
                '幅を記録するマスターに格納。
                If DWDatatable.Rows(0).Item(iRow).ToString = "" Then
                    DWDatatable.Rows(0).Item(iRow) = WDMAXDIGITTABLE.Rows(0).Item(iRow)
                End If
                ' Keeps whichever value has more bytes under P_SJis, so a stored 3-byte value is
                ' replaced by a 4-byte one. With equal lengths the stored value stays.
                If P_SJis.GetByteCount(DWDatatable.Rows(0).Item(iRow).ToString) < P_SJis.GetByteCount(WDMAXDIGITTABLE.Rows(0).Item(iRow).ToString) Then
                    DWDatatable.Rows(0).Item(iRow) = WDMAXDIGITTABLE.Rows(0).Item(iRow)
                End If
            Next
            ' The command builder derives the INSERT and UPDATE statements from the select, which
            ' needs the key column AutoNo to be in it.
            ICcommandBiulder = New OleDb.OleDbCommandBuilder(iDataAdapter2)

            iDataAdapter2.Update(DWDatatable)
            ICcommandBiulder.Dispose()

        End If
        WDMAXDIGITTABLE.Dispose()
        iDataAdapter1_w.Dispose()
        DWDatatable.Dispose()
        iDataAdapter2.Dispose()

        CommandText = "Update SSSetting Set DATANO_COUNT = " & IDNO.ToString
        ICommand.CommandText = CommandText
        ICommand.ExecuteNonQuery()

        ' Runs only when a KeyNo 15/16 row exists. Each DWData row's KeyNo 2 value is looked up in
        ' YBNO_ALL, and the span slots are rewritten from the address. Rows with no value, no
        ' match or no matching Fadr get sSplitMessage in the comment column instead.
        If FBushoNo <> 0 Then
            labelBackup.Text = PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sRunMessageXML, _
             "DspMessage", Me.Name, _
             "Control", "Item" & PF_XMLSTRING_INDEX("labelBackup"), _
             "Text" & PF_XMLSTRING_INDEX("DropNewSplit"), _
             Nothing, Nothing, Nothing, Nothing, Nothing, Nothing).InnerText

            Me.Refresh()
            Application.DoEvents()
            '氏名、住所１、住所２を転送
            Dim IAddr1 As String
            Dim IAddr2 As String
            Dim DRows() As DataRow

            Dim sSplitMessage As String = PF_GETXMLSELECTNODESINNERTEXT(PD_SYSTEM_SETTING.sRunMessageXML, _
             "DspMessage", Me.Name, _
             "Message" & PF_XMLSTRING_INDEX("AddressSplit"), _
             Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            Dim FiddataAdapter1 As New OleDb.OleDbDataAdapter("Select * From YBNO_ALL", PDCONNECTION_POST)
            Dim YBALL As New DataTable
            FiddataAdapter1.Fill(YBALL)
            Dim FiddataAdapter2 As New OleDb.OleDbDataAdapter("Select * From DWData", IDbConnection)
            Dim DWDataT As New DataTable
            FiddataAdapter2.Fill(DWDataT)
            Dim FIcommandBiulder As OleDb.OleDbCommandBuilder

            iCol = DWDataT.Rows.Count - 1
            For iRow = 0 To iCol
                ' Reads by position slot F_No + 2, so this position math assumes two columns
                ' precede F001 in DWData.
                IAddr1 = DWDataT.Rows(iRow)(SSenmeiNo + 2).ToString
                If "" <> IAddr1 Then
                    ' Hyphens are stripped so the value compares with YBNO, and single quotes are
                    ' doubled so the value cannot break the filter string.
                    DRows = YBALL.Select("YBNO = '" & IAddr1.Replace("-", "").Replace("'", "''") & "'")
                    Select Case DRows.Length
                        Case 0
                            DWDataT.Rows(iRow)(PICOMNO) = sSplitMessage
                        Case 1
                            IAddr2 = DWDataT.Rows(iRow)(SBushoNo + 2).ToString
                            If IAddr2.Contains(DRows(0)("Fadr").ToString) = True Then
                                ' KeyNo 15 (two slots): the text after Fadr goes to the second
                                ' slot and the first slot keeps the rest. E.g. IAddr2 "AB12" with
                                ' Fadr "AB" gives second "12" and first "AB". If nothing follows
                                ' Fadr, the first slot keeps the whole address; note that Replace
                                ' removes every occurrence of the remainder.
                                If 15 = FBushoNo Then
                                    DWDataT.Rows(iRow)(SBushoNo + 3) = IAddr2.Substring(IAddr2.IndexOf(DRows(0)("Fadr").ToString) + DRows(0)("Fadr").ToString.Length)
                                    If DWDataT.Rows(iRow)(SBushoNo + 3).ToString = "" Then
                                        DWDataT.Rows(iRow)(SBushoNo + 2) = IAddr2
                                    Else
                                        DWDataT.Rows(iRow)(SBushoNo + 2) = IAddr2.Replace(DWDataT.Rows(iRow)(SBushoNo + 3).ToString, "")
                                    End If
                                Else
                                    ' KeyNo 16 (three slots): the remainder goes to the third slot
                                    ' and Fadr itself to the second. The first slot gets ADR1 only
                                    ' when the address contains it, and is set to null otherwise.
                                    DWDataT.Rows(iRow)(SBushoNo + 4) = IAddr2.Substring(IAddr2.IndexOf(DRows(0)("Fadr").ToString) + DRows(0)("Fadr").ToString.Length)
                                    DWDataT.Rows(iRow)(SBushoNo + 3) = DRows(0)("Fadr").ToString
                                    If IAddr2.Contains(DRows(0)("ADR1").ToString) = True Then
                                        DWDataT.Rows(iRow)(SBushoNo + 2) = DRows(0)("ADR1").ToString
                                    Else
                                        DWDataT.Rows(iRow)(SBushoNo + 2) = DBNull.Value
                                    End If
                                End If
                            Else
                                DWDataT.Rows(iRow)(PICOMNO) = sSplitMessage
                            End If
                        Case Else
                            ' With several postal rows, the first whose Fadr occurs in the address
                            ' is used under the same rules; if none matches, the message is
                            ' written.
                            IAddr2 = DWDataT.Rows(iRow)(SBushoNo + 2).ToString
                            Dim AddrFound As Boolean = False
                            For II As Integer = 0 To DRows.Length - 1
                                If IAddr2.Contains(DRows(II)("Fadr").ToString) = True Then
                                    If 15 = FBushoNo Then
                                        DWDataT.Rows(iRow)(SBushoNo + 3) = IAddr2.Substring(IAddr2.IndexOf(DRows(II)("Fadr").ToString) + DRows(II)("Fadr").ToString.Length)
                                        If DWDataT.Rows(iRow)(SBushoNo + 3).ToString = "" Then
                                            DWDataT.Rows(iRow)(SBushoNo + 2) = IAddr2
                                        Else
                                            DWDataT.Rows(iRow)(SBushoNo + 2) = IAddr2.Replace(DWDataT.Rows(iRow)(SBushoNo + 3).ToString, "")
                                        End If
                                    Else
                                        DWDataT.Rows(iRow)(SBushoNo + 4) = IAddr2.Substring(IAddr2.IndexOf(DRows(II)("Fadr").ToString) + DRows(II)("Fadr").ToString.Length)
                                        DWDataT.Rows(iRow)(SBushoNo + 3) = DRows(II)("Fadr").ToString
                                        If IAddr2.Contains(DRows(II)("ADR1").ToString) = True Then
                                            DWDataT.Rows(iRow)(SBushoNo + 2) = DRows(II)("ADR1").ToString
                                        Else
                                            DWDataT.Rows(iRow)(SBushoNo + 2) = DBNull.Value
                                        End If
                                    End If
                                    AddrFound = True
                                    Exit For
                                End If
                            Next
                            If AddrFound = False Then
                                DWDataT.Rows(iRow)(PICOMNO) = sSplitMessage
                            End If
                    End Select
                Else
                    DWDataT.Rows(iRow)(PICOMNO) = sSplitMessage
                End If
            Next

            ' Writes the split results back to DWData through the statements the command builder
            ' generates.
            FIcommandBiulder = New OleDb.OleDbCommandBuilder(FiddataAdapter2)
            FiddataAdapter2.Update(DWDataT)
            DWDataT.Dispose()
            FIcommandBiulder.Dispose()
            FiddataAdapter2.Dispose()
            YBALL.Dispose()
            FiddataAdapter1.Dispose()

        End If

        ' Recalculates widths for the span slots, and runs only when ISpACS was filled.
        If Nothing <> ISpACS Then
            labelBackup.Text = PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sRunMessageXML, _
             "DspMessage", Me.Name, _
             "Control", "Item" & PF_XMLSTRING_INDEX("labelBackup"), _
             "Text" & PF_XMLSTRING_INDEX("DropNewDigit"), _
             Nothing, Nothing, Nothing, Nothing, Nothing, Nothing).InnerText
            Me.Refresh()
            Application.DoEvents()

            Dim iDataAdapter1_Digit As New OleDb.OleDbDataAdapter("Select * From DigitData", IDbConnection)
            Dim DigitData As New DataTable
            iDataAdapter1_Digit.Fill(DigitData)

            Dim iDataAdapter1_w2 As New OleDb.OleDbDataAdapter("Select * From DWData", IDbConnection)
            Dim DWDatatable2 As New DataTable
            iDataAdapter1_w2.Fill(DWDatatable2)

            Dim IDcommandBuilder As OleDb.OleDbCommandBuilder

            Dim Digit() As String = ISpACS.Split(","c)
            Dim DigitsNames As String = Nothing
            ICol2 = Digit.Length - 1
            For iRow = 0 To ICol2
                ' DigitsNames joins the names with no separator, e.g. "F002F003", and a column
                ' qualifies when its name occurs in that string.
                DigitsNames = DigitsNames & "F" & Integer.Parse(Digit(iRow)).ToString("000")
            Next

            iCol = DWDatatable2.Rows.Count - 1
            ICol2 = DWDatatable2.Columns.Count - 1
            ' For each span column, DigitData row 0 ends up holding the value with the most P_SJis
            ' bytes across all DWData rows. The first DWData row overwrites unconditionally.
            For iRow = 0 To iCol
                For iColumn As Integer = 0 To ICol2
                    If DigitsNames.IndexOf(DWDatatable2.Columns(iColumn).ColumnName) = -1 Then
                        Continue For
                    End If
                    If iRow = 0 Then
                        DigitData.Rows(0).Item(DWDatatable2.Columns(iColumn).ColumnName) = DWDatatable2.Rows(iRow).Item(iColumn)
                    Else
                        If DigitData.Rows(0).Item(iColumn).ToString <> "" Then
                            If P_SJis.GetByteCount(DigitData.Rows(0).Item(DWDatatable2.Columns(iColumn).ColumnName).ToString) < P_SJis.GetByteCount(DWDatatable2.Rows(iRow).Item(iColumn).ToString) Then
                                DigitData.Rows(0).Item(DWDatatable2.Columns(iColumn).ColumnName) = DWDatatable2.Rows(iRow).Item(iColumn)
                            End If
                        Else
                            DigitData.Rows(0).Item(DWDatatable2.Columns(iColumn).ColumnName) = DWDatatable2.Rows(iRow).Item(iColumn)
                        End If
                    End If
                Next
            Next

            IDcommandBuilder = New OleDb.OleDbCommandBuilder(iDataAdapter1_Digit)
            iDataAdapter1_Digit.Update(DigitData)

            ' Unlike the first pass, this sets F_Leng outright, so a length can also shrink. It
            ' also skips ｶｽﾀﾏｺｰﾄ and メール便番号.
            UpdateSQL1 = "Update SMMask Set F_Leng = {0} Where F_No = {1}  And F_Name <> '変換コメント' And F_Name <> 'ｶｽﾀﾏｺｰﾄ' And F_Name <> 'メール便番号'"
            Dim SetMojiSo As Integer
            iCol = DigitData.Columns.Count - 1
            ' Starts at position 2 and treats DigitData position n as F_No n - 1, so position 2 is
            ' F001. It covers every DigitData column, not only the span ones. E.g. a 45-byte
            ' sample sets F_Leng to 50.
            For iRow = 2 To iCol
                SetMojiSo = P_SJis.GetByteCount(DigitData.Rows(0).Item(iRow).ToString)
                Select Case SetMojiSo
                    Case Is < 11
                        CommandText = "10"
                    Case Is < 21
                        CommandText = "20"
                    Case Is < 31
                        CommandText = "30"
                    Case Is < 41
                        CommandText = "40"
                    Case Is < 51
                        CommandText = "50"
                    Case Is < 61
                        CommandText = "60"
                    Case Is < 71
                        CommandText = "70"
                    Case Is < 81
                        CommandText = "80"
                    Case Is < 91
                        CommandText = "90"
                    Case Is < 101
                        CommandText = "100"
                    Case Is < 151
                        CommandText = "150"
                    Case Is < 201
                        CommandText = "200"
                    Case Else
                        CommandText = "250"
                End Select
                'Updateする必要あり
                If CommandText <> "" Then
                    ICommand.CommandText = String.Format(UpdateSQL1, CommandText, (iRow - 1).ToString)
                    ICommand.ExecuteNonQuery()
                End If
            Next

            Dim iDataAdapter1_mask As New OleDb.OleDbDataAdapter("Select * From SMMask", IDbConnection)
            Dim iMaskDatat2 As New DataTable
            iDataAdapter1_mask.Fill(iMaskDatat2)
            ' Sql_Wf is rebuilt as the list of every SMMask field, and the final INSERT uses it in
            ' place of the source list.
            Sql_Wf = ""
            iCol = iMaskDatat2.Rows.Count - 1
            UpdateSQL1 = "Alter Table {0} Alter Column F{1} NVARCHAR({2}) "
            Dim bDHData As Boolean = PF_TABLEEXISTS("DHData", 3, IDbConnection, True)
            Dim bDYData As Boolean = PF_TABLEEXISTS("DYData", 3, IDbConnection, True)
            For iRow = 0 To iCol
                DF_No = DirectCast(iMaskDatat2.Rows(iRow)("F_No"), Integer).ToString("000")
                DF_Len = iMaskDatat2.Rows(iRow)("F_Leng").ToString
                Sql_Wf = Sql_Wf & ", F" & DF_No
                ' Digit holds unpadded numbers such as "2", which compare equal to F_No.ToString.
                ' Only those fields have their columns altered in DMData and DWData, and in DHData
                ' and DYData when they exist.
                If System.Array.IndexOf(Digit, iMaskDatat2.Rows(iRow)("F_No").ToString) < 0 Then
                Else
                    ICommand.CommandText = String.Format(UpdateSQL1, "DMData", DF_No, DF_Len)
                    ICommand.ExecuteNonQuery()
                    If bDHData Then
                        ICommand.CommandText = String.Format(UpdateSQL1, "DHData", DF_No, DF_Len)
                        ICommand.ExecuteNonQuery()
                    End If
                    ICommand.CommandText = String.Format(UpdateSQL1, "DWData", DF_No, DF_Len)
                    ICommand.ExecuteNonQuery()
                    If bDYData Then
                        ICommand.CommandText = String.Format(UpdateSQL1, "DYData", DF_No, DF_Len)
                        ICommand.ExecuteNonQuery()
                    End If
                End If
            Next
        End If

        ' Sql_Wf is either the full SMMask list from the span branch or, with no span rows, the
        ' source list. In that case it equals the DWData slot list, because every row advanced the
        ' slot by one. DWData is then emptied, so it serves only as staging.
        ICommand.CommandText = "Insert Into DMData(D_No" & Sql_Wf & ") Select D_No" & Sql_Wf & " From DWData Order By D_No"
        ICommand.ExecuteNonQuery()

        ICommand.CommandText = "Delete * From DWData"
        ICommand.ExecuteNonQuery()

        Finally
        ' The connection closes even on failure, but ICommand is disposed only on the normal path.
        IDbConnection.Close()
        End Try
        ICommand.Dispose()

        ' The target database name is recorded only after a successful import.
        PD_SYSTEM_SETTING.sMdbName = CustomMDBNAME

        Me.DialogResult = Windows.Forms.DialogResult.OK

' Both the success path and the Cancel path end here, and the form disposes itself after closing.
SkipEnd:
        Me.Close()
        Me.Dispose()
    End Sub

End Class
