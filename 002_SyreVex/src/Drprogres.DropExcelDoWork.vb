' Copies spreadsheet rows, already read into sDataExcel, into a new work table WInport, using
' sDatatable as a column map in which row i describes spreadsheet column i. A companion table
' WInportMAXDIGIT gets a single row that keeps, for each column, the longest value seen. For each
' kept row the code numbers it, strips line breaks from its cells, checks the postal code and
' address, can add a barcode value and an honorific, and writes any check messages to an extra
' last column. Rows are saved through OleDb adapters every 5000 source rows and once more at the
' end. Per-column widths then go into CustomDatatable, and the widest one is returned.
Imports System.Data.OleDb
Imports System.Globalization

Partial Public Class Drprogres
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Returns the widest column width, or 0 when cancelled or when a value overflows. Progress is
    ''' reported as a 1-based source row number, and cancellation is checked before each row.
    ''' </summary>
    Private Function Sdropexceldowork(ByVal progress As IProgress(Of Integer), ByVal ct As System.Threading.CancellationToken, ByVal n1 As Integer, ByVal sDataExcel As DataTable, ByRef sDatatable As DataTable) As Integer


        ' Set when any cell exceeds 250 bytes; it stops both loops and selects the overflow exit
        ' at the end.
        Dim IERR As Boolean = False
        Dim SQL_WORK As String = "D_No INTEGER"
        ' Each map row i becomes column F(i+1), zero-padded to three digits, so spreadsheet column
        ' n lands in DataRow index n+2, after AutoNo and D_No.
        For i = 1 To sDatatable.Rows.Count
            If ("" <> SQL_WORK) Then SQL_WORK &= ","
            SQL_WORK &= "F" & i.ToString("000") & " Nvarchar(255) NULL"
        Next
        ' One column beyond the mapped ones holds the "/"-joined check messages for the row. With
        ' 3 map rows it is F004.
        SQL_WORK &= ",F" & (sDatatable.Rows.Count + 1).ToString("000") & " Nvarchar(255) NULL"
        PD_SQLWORK = "CREATE TABLE WInport (AutoNo INTEGER IDENTITY(1,1) PRIMARY KEY," & SQL_WORK & ")"

        Call PF_EXECUTENONQUERY(PD_SQLWORK, giGR, False)
        ' The same column list is used, so both tables share the same index layout.
        PD_SQLWORK = "CREATE TABLE WInportMAXDIGIT (AutoNo INTEGER IDENTITY(1,1) PRIMARY KEY," & SQL_WORK & ")"
        Call PF_EXECUTENONQUERY(PD_SQLWORK, giGR, False)
        Dim cnt As Integer
        cnt = 1
        ' In "DropAdd" mode, numbering continues from DATANO_COUNT in the custom database's
        ' SSSetting table instead of starting at 1. Only the first row is read, so that table must
        ' have at least one row.
        If CustomSyori = "DropAdd" Then
            Dim CustomConnection = New System.Data.OleDb.OleDbConnection("PROVIDER=Microsoft.ACE.OLEDB.12.0;Data Source=" & PD_SYSTEM_SETTING.sDataFolder & CustomMDBNAME & ".mdb")
            Dim Customdap As New OleDb.OleDbDataAdapter("Select DATANO_COUNT from SSSetting", CustomConnection)
            Dim Customdtable As New DataTable
            Customdap.Fill(Customdtable)
            cnt = CInt(Customdtable.Rows(0)("DATANO_COUNT").ToString)
            Customdtable.Dispose()
            Customdap.Dispose()
            CustomConnection.Dispose()
        End If

        '伝票データテーブル
        Dim OleDbDataAdapter1 As System.Data.OleDb.OleDbDataAdapter
        Dim TF_DENNO As New DataTable
        Dim TF_DENNODisplay As New DataTable

        '見出しインデックス
        PD_SQLWORK = "Select * From WInport"
        OleDbDataAdapter1 = New System.Data.OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_WORK)
        ' The schema of WInport is loaded here, so new rows added to TF_DENNO get the columns
        ' created above.
        OleDbDataAdapter1.Fill(TF_DENNO)
        ' The command builder gives the adapter the insert command that its Updates below need.
        Dim sCB1 As OleDb.OleDbCommandBuilder = New OleDb.OleDbCommandBuilder(OleDbDataAdapter1)

        Dim TF_DENNODigit As New DataTable

        PD_SQLWORK = "Select * From WInportMAXDIGIT"
        Dim OleDbDataAdapterDigit As New System.Data.OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_WORK)
        OleDbDataAdapterDigit.Fill(TF_DENNODigit)
        ' The single row that will hold the longest value per column. Its cells start as DBNull,
        ' whose text is empty and counts as 0 bytes, so the first non-empty value in a column
        ' always replaces it.
        TF_DENNODigit.Rows.Add()


        Dim bMANGAEAN13 As Boolean

        ' All per-drop settings (barcode, KeisyoSet, KeisyoString) are read from the first map
        ' row, so sDatatable must have at least one row.
        bMANGAEAN13 = CBool(sDatatable.Rows(0).Item("barcode"))

        ' -1 marks a role that no column has. It never equals a column index, so the Select Case
        ' below ignores that role.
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

        ' Message texts are looked up once here and appended to a row's message column as its
        ' checks fail.
        Dim sMsg As String = PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sRunMessageXML, _
              "DspMessage", _
              "dRDropFieldSet", _
              "Control", "Item" & PF_XMLSTRING_INDEX("buttonOK"), "Message" & PF_XMLSTRING_INDEX("PostalNull"), _
              Nothing, Nothing, Nothing, Nothing, Nothing, Nothing).InnerText
        Dim sMsg1 As String = PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sRunMessageXML, _
          "DspMessage", _
          "dRDropFieldSet", _
          "Control", "Item" & PF_XMLSTRING_INDEX("buttonOK"), "Message" & PF_XMLSTRING_INDEX("PostalHyphen"), _
          Nothing, Nothing, Nothing, Nothing, Nothing, Nothing).InnerText
        Dim sMsg2 As String = PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sRunMessageXML, _
         "DspMessage", _
         "dRDropFieldSet", _
         "Control", "Item" & PF_XMLSTRING_INDEX("buttonOK"), "Message" & PF_XMLSTRING_INDEX("PostalDigit"), _
         Nothing, Nothing, Nothing, Nothing, Nothing, Nothing).InnerText
        Dim sMsg3 As String = PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sRunMessageXML, _
         "DspMessage", _
         "dRDropFieldSet", _
         "Control", "Item" & PF_XMLSTRING_INDEX("buttonOK"), "Message" & PF_XMLSTRING_INDEX("PostalChar"), _
         Nothing, Nothing, Nothing, Nothing, Nothing, Nothing).InnerText
        Dim sMsg4 As String = PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sRunMessageXML, _
          "DspMessage", _
          "dRDropFieldSet", _
          "Control", "Item" & PF_XMLSTRING_INDEX("buttonOK"), "Message" & PF_XMLSTRING_INDEX("AddressNull"), _
          Nothing, Nothing, Nothing, Nothing, Nothing, Nothing).InnerText

        Dim bKeisyoSet As Boolean
        Dim sKeisyo As String
        Dim sKeisyoString As String
        Dim iKeisyo As Integer
        Dim iKeisyoString As Integer
        bKeisyoSet = CBool(sDatatable.Rows(0).Item("KeisyoSet"))
        ' sKeisyo is the default honorific, used for the Hnm1 to Hnm3 fields. sKeisyoString, from
        ' the map, is used for Knm1, Knm2 and Hnm4.
        sKeisyo = PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sRunMessageXML, _
          "DspMessage", _
          "dRDropFieldSet", _
          "Control", "Item" & PF_XMLSTRING_INDEX("textKeisyo"), "Default" & PF_XMLSTRING_INDEX("Hojin"), _
          Nothing, Nothing, Nothing, Nothing, Nothing, Nothing).InnerText

        sKeisyoString = sDatatable.Rows(0).Item("KeisyoString").ToString
        iKeisyo = 0
        ' Comparing with Nothing treats an empty string as equal, so an empty honorific leaves its
        ' length at 0.
        If Nothing <> sKeisyo Then
            iKeisyo = sKeisyo.Length
        End If
        iKeisyoString = 0
        If Nothing <> sKeisyoString Then
            iKeisyoString = sKeisyoString.Length
        End If

        For i = 0 To sDatatable.Rows.Count - 1
            ' Column 1 of each map row holds a numeric role code. If two map rows share a role,
            ' the later row wins.
            Select Case CInt(sDatatable.Rows(i).Item(1).ToString)
                Case 2
                    IPst = i
                ' Three codes share the first address role, so whichever of them appears last sets
                ' IAdr1.
                Case 3, 15, 16
                    IAdr1 = i
                Case 4     '2017/10 番地追加
                    IAdr2 = i
                Case 5    '2017/10 番地追加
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
        ' IDNO receives the full source row count, including blank rows that are skipped later.
        IDNO = sDataExcel.Rows.Count

        ' This CompareInfo is used with IgnoreWidth, so the hyphen test also accepts the
        ' full-width form of the hyphen.
        Dim excelCompare As CompareInfo = System.Globalization.CultureInfo.CurrentCulture.CompareInfo

        If PDCONNECTION_POST.State = ConnectionState.Closed Then
            Call PDCONNECTION_POST.Open()
        End If

        For m = 0 To sDataExcel.Rows.Count - 1
            ' Reports at m = 0, 100, 200 and so on, sending the 1-based values 1, 101, 201.
            If (m Mod 100) = 0 Then
                progress.Report(m + 1)
            End If
            ' キャンセルされていないかチェックする
            If ct.IsCancellationRequested Then
                ' Returns at once. The rows added since the last batch Update are not saved, and
                ' the width step below does not run.
                Return 0
            End If
            If PD_SYSTEM_SETTING.sBlankLine Then
                'ブランクロウのとき
                Dim bBLANKLINE As Boolean = True
                ' DBNull and empty cells both give empty text, so a row is blank only when every
                ' cell is empty. Skipped rows use up no number from cnt.
                For j As Integer = 0 To sDataExcel.Columns.Count - 1
                    If ((Nothing <> sDataExcel.Rows(m).Item(j).ToString)) Then
                        bBLANKLINE = False
                        Exit For
                    End If
                Next
                If (bBLANKLINE) Then
                    Continue For
                End If
            End If
            ' The row is kept, since skipped blank rows leave the table's rows behind m.
            Dim TF_DENNORow As DataRow = TF_DENNO.Rows.Add()
            ' Item 1 is D_No. Item 0 is the identity AutoNo, which is left to the database.
            TF_DENNORow.Item(1) = cnt
            cnt += 1
            Dim sPost As String
            Dim sAdr1 As String
            Dim sAdr2 As String
            Dim sHnm1 As String
            Dim sHnm2 As String
            Dim sHnm3 As String
            Dim sHnm4 As String
            Dim sKnm1 As String
            Dim sKnm2 As String
            Dim sWORK As String
            sPost = ""
            sAdr1 = ""
            sAdr2 = ""
            sHnm1 = ""
            sHnm2 = ""
            sHnm3 = ""
            sHnm4 = ""
            sKnm1 = ""
            sKnm2 = ""

            For n = 0 To sDataExcel.Columns.Count - 1
                sWORK = sDataExcel.Rows(m).Item(n).ToString
                ' Empty cells are never stored, never checked for size and never counted toward
                ' column width.
                If (Nothing = sWORK) Then Continue For
                ' A cell that held only CR/LF is empty after this step, and that case reaches the
                ' postal "null" message below.
                sWORK = sWORK.Replace(vbCr, Nothing).Replace(vbLf, Nothing)
                Select Case n
                    Case IPst                                                       '郵便
                        sPost = sWORK
                        ' Example: "1234567" has no hyphen, adding the PostalHyphen text, and it
                        ' is 7 long, adding PostalDigit. The result is those two texts joined by
                        ' "/".
                        If (Nothing = sPost) Then
                            If ("" <> sAdr2) Then sAdr2 &= "/"
                            sAdr2 &= sMsg
                        Else
                            If (excelCompare.IndexOf(sPost, "-"c, System.Globalization.CompareOptions.IgnoreWidth) = -1) Then
                                If ("" <> sAdr2) Then sAdr2 &= "/"
                                sAdr2 &= sMsg1
                            End If
                            ' The expected form is 3 digits, a hyphen and 4 digits, which is 8
                            ' characters.
                            If (8 <> sPost.Length) Then
                                If ("" <> sAdr2) Then sAdr2 &= "/"
                                sAdr2 &= sMsg2
                            End If
                            ' A non-numeric code reuses the same PostalDigit text as the length
                            ' check.
                            If (False = IsNumeric(sPost.Replace("-", Nothing))) Then
                                If ("" <> sAdr2) Then sAdr2 &= "/"
                                sAdr2 &= sMsg2
                            End If
                        End If
                    ' The three address parts are joined in column order, with no separator, into
                    ' sAdr1. sAdr1 feeds the barcode and the empty-address check.
                    Case IAdr1, IAdr2, IAdr3                                        '2017/10 住所1,2,3
                        sAdr1 &= sWORK
                    Case IHnm1                                                      '氏名1
                        sHnm1 = sWORK
                    Case IHnm2                                                      '氏名2
                        sHnm2 = sWORK
                    Case IHnm3
                        sHnm3 = sWORK
                    Case IHnm4
                        sHnm4 = sWORK
                    Case IKnm1
                        sKnm1 = sWORK
                    Case IKnm2
                        sKnm2 = sWORK
                    ' IAdrB replaces rather than appends to sAdr1. Only the first matching Case
                    ' runs, so it has no effect if its index equals an earlier role's.
                    Case IAdrB
                        sAdr1 = sWORK
                End Select

                ' The limit stays under the 255-character columns. The byte count is taken before
                ' storing, so an oversized cell is left out, but the row is still added and saved
                ' with the cells filled so far.
                If 250 < P_SJis.GetByteCount(sWORK) Then
                    IERR = True
                    Exit For
                End If
                TF_DENNORow.Item(n + 2) = sWORK
                ' The width row is compared by P_SJis byte count, not by character count.
                If (P_SJis.GetByteCount(TF_DENNODigit.Rows(0).Item(n + 2).ToString) < P_SJis.GetByteCount(sWORK)) Then
                    TF_DENNODigit.Rows(0).Item(n + 2) = sWORK
                End If
            Next
            If (True = IERR) Then
                Exit For
            End If
            If (True = bMANGAEAN13) Then
                If (-1 <> IBar) Then
                    If (sPost <> Nothing) Then
                        ' The barcode is built from the postal code and joined address. With no
                        ' postal code, the barcode column keeps whatever the spreadsheet cell
                        ' held.
                        TF_DENNORow.Item("F" & (IBar + 1).ToString("000")) = PF_YBCODERET(sPost, sAdr1)
                    End If
                    ' Unlike the other columns, the barcode width is compared by character length.
                    If (TF_DENNORow.Item("F" & (IBar + 1).ToString("000")).ToString.Length > TF_DENNODigit.Rows(0).Item("F" & (IBar + 1).ToString("000")).ToString.Length) Then
                        TF_DENNODigit.Rows(0).Item("F" & (IBar + 1).ToString("000")) = TF_DENNORow.Item("F" & (IBar + 1).ToString("000"))
                    End If
                End If
            End If
            ' The three indexes add up to -3 only when all are unmapped. So the AddressNull
            ' message is added only when some address column exists and the joined address is
            ' empty.
            If -3 <> IAdr1 + IAdr2 + IAdr3 Then
                If ("" = sAdr1) Then
                    If ("" <> sAdr2) Then sAdr2 &= "/"
                    sAdr2 &= sMsg4
                End If
            End If

            ' Only the first non-blank field gets the honorific, tried in the order Knm2, Knm1,
            ' Hnm4, Hnm3, Hnm2, Hnm1. A field is non-blank only if its role was mapped, so the
            ' F-column built from its index always exists.
            If (True = bKeisyoSet) Then
                '敬称付き
                If ("" <> Trim(sKnm2)) Then
                    '　　敬称２置き換え
                    If (sKnm2.Length < iKeisyoString) Then
                        'sKeisyoString文字数未満のとき
                        sKnm2 &= "  " & sKeisyoString
                        ' With honorific "ABC", "XY" is shorter than the honorific and becomes "XY
                        ' ABC". The value is written back, and the width row is updated if it
                        ' grew.
                        TF_DENNORow.Item("F" & (IKnm2 + 1).ToString("000")) = sKnm2
                        If (P_SJis.GetByteCount(sKnm2.ToString) > P_SJis.GetByteCount(TF_DENNODigit.Rows(0).Item("F" & (IKnm2 + 1).ToString("000")).ToString)) Then
                            TF_DENNODigit.Rows(0).Item("F" & (IKnm2 + 1).ToString("000")) = sKnm2
                        End If
                    Else
                        ' A value already ending in the honorific is left unchanged. With an empty
                        ' honorific, Substring(Length) is "", which matches, so nothing is ever
                        ' appended.
                        If (sKeisyoString <> sKnm2.Substring(sKnm2.Length - iKeisyoString)) Then
                            '敬称が付加されていないとき
                            sKnm2 &= "  " & sKeisyoString
                            TF_DENNORow.Item("F" & (IKnm2 + 1).ToString("000")) = sKnm2
                            If (P_SJis.GetByteCount(sKnm2.ToString) > P_SJis.GetByteCount(TF_DENNODigit.Rows(0).Item("F" & (IKnm2 + 1).ToString("000")).ToString)) Then
                                TF_DENNODigit.Rows(0).Item("F" & (IKnm2 + 1).ToString("000")) = sKnm2
                            End If
                        End If
                    End If
                ElseIf ("" <> Trim(sKnm1)) Then
                    '　　敬称１置き換え
                    If (sKnm1.Length < iKeisyoString) Then
                        'sKeisyoString文字数未満のとき
                        sKnm1 &= "  " & sKeisyoString
                        TF_DENNORow.Item("F" & (IKnm1 + 1).ToString("000")) = sKnm1
                        If (P_SJis.GetByteCount(sKnm1.ToString) > P_SJis.GetByteCount(TF_DENNODigit.Rows(0).Item("F" & (IKnm1 + 1).ToString("000")).ToString)) Then
                            TF_DENNODigit.Rows(0).Item("F" & (IKnm1 + 1).ToString("000")) = sKnm1
                        End If
                    Else
                        If (sKeisyoString <> sKnm1.Substring(sKnm1.Length - iKeisyoString)) Then
                            '敬称が付加されていないとき
                            sKnm1 &= "  " & sKeisyoString
                            TF_DENNORow.Item("F" & (IKnm1 + 1).ToString("000")) = sKnm1
                            If (P_SJis.GetByteCount(sKnm1.ToString) > P_SJis.GetByteCount(TF_DENNODigit.Rows(0).Item("F" & (IKnm1 + 1).ToString("000")).ToString)) Then
                                TF_DENNODigit.Rows(0).Item("F" & (IKnm1 + 1).ToString("000")) = sKnm1
                            End If
                        End If
                    End If
                ElseIf ("" <> Trim(sHnm4)) Then
                    '　　宛名４置き換え
                    If (sHnm4.Length < iKeisyoString) Then
                        'sKeisyoString文字数未満のとき
                        sHnm4 &= "  " & sKeisyoString
                        TF_DENNORow("F" & (IHnm4 + 1).ToString("000")) = sHnm4
                        If (P_SJis.GetByteCount(sHnm4.ToString) > P_SJis.GetByteCount(TF_DENNODigit.Rows(0).Item("F" & (IHnm4 + 1).ToString("000")).ToString)) Then
                            TF_DENNODigit.Rows(0).Item("F" & (IHnm4 + 1).ToString("000")) = sHnm4
                        End If
                    Else
                        If (sKeisyoString <> sHnm4.Substring(sHnm4.Length - iKeisyoString)) Then
                            '敬称が付加されていないとき
                            sHnm4 &= "  " & sKeisyoString
                            TF_DENNORow("F" & (IHnm4 + 1).ToString("000")) = sHnm4
                            If (P_SJis.GetByteCount(sHnm4.ToString) > P_SJis.GetByteCount(TF_DENNODigit.Rows(0).Item("F" & (IHnm4 + 1).ToString("000")).ToString)) Then
                                TF_DENNODigit.Rows(0).Item("F" & (IHnm4 + 1).ToString("000")) = sHnm4
                            End If
                        End If
                    End If
                ElseIf ("" <> Trim(sHnm3)) Then
                    '　　宛名３置き換え
                    If (sHnm3.Length < iKeisyo) Then
                        'iKeisyo文字数未満のとき
                        sHnm3 &= "  " & sKeisyo
                        TF_DENNORow.Item("F" & (IHnm3 + 1).ToString("000")) = sHnm3
                        If (P_SJis.GetByteCount(sHnm3.ToString) > P_SJis.GetByteCount(TF_DENNODigit.Rows(0).Item("F" & (IHnm3 + 1).ToString("000")).ToString)) Then
                            TF_DENNODigit.Rows(0).Item("F" & (IHnm3 + 1).ToString("000")) = sHnm3
                        End If
                    Else
                        ' Same rule as above, but using the default honorific sKeisyo and its
                        ' length iKeisyo.
                        If (sKeisyo <> sHnm3.Substring(sHnm3.Length - iKeisyo)) Then
                            '敬称が付加されていないとき
                            sHnm3 &= "  " & sKeisyo
                            TF_DENNORow.Item("F" & (IHnm3 + 1).ToString("000")) = sHnm3
                            If (P_SJis.GetByteCount(sHnm3.ToString) > P_SJis.GetByteCount(TF_DENNODigit.Rows(0).Item("F" & (IHnm3 + 1).ToString("000")).ToString)) Then
                                TF_DENNODigit.Rows(0).Item("F" & (IHnm3 + 1).ToString("000")) = sHnm3
                            End If
                        End If
                    End If
                ElseIf ("" <> Trim(sHnm2)) Then
                    '　　宛名２置き換え
                    If (sHnm2.Length < iKeisyo) Then
                        'iKeisyo文字数未満のとき
                        sHnm2 &= "  " & sKeisyo
                        TF_DENNORow.Item("F" & (IHnm2 + 1).ToString("000")) = sHnm2
                        If (P_SJis.GetByteCount(sHnm2.ToString) > P_SJis.GetByteCount(TF_DENNODigit.Rows(0).Item("F" & (IHnm2 + 1).ToString("000")).ToString)) Then
                            TF_DENNODigit.Rows(0).Item("F" & (IHnm2 + 1).ToString("000")) = sHnm2
                        End If
                    Else
                        If (sKeisyo <> sHnm2.Substring(sHnm2.Length - iKeisyo)) Then
                            '敬称が付加されていないとき
                            sHnm2 &= "  " & sKeisyo
                            TF_DENNORow.Item("F" & (IHnm2 + 1).ToString("000")) = sHnm2
                            If (P_SJis.GetByteCount(sHnm2.ToString) > P_SJis.GetByteCount(TF_DENNODigit.Rows(0).Item("F" & (IHnm2 + 1).ToString("000")).ToString)) Then
                                TF_DENNODigit.Rows(0).Item("F" & (IHnm2 + 1).ToString("000")) = sHnm2
                            End If
                        End If
                    End If
                ElseIf ("" <> Trim(sHnm1)) Then
                    '　　宛名１置き換え
                    If (sHnm1.Length < iKeisyo) Then
                        'iKeisyo文字数未満のとき
                        sHnm1 &= "  " & sKeisyo
                        TF_DENNORow.Item("F" & (IHnm1 + 1).ToString("000")) = sHnm1
                        If (P_SJis.GetByteCount(sHnm1.ToString) > P_SJis.GetByteCount(TF_DENNODigit.Rows(0).Item("F" & (IHnm1 + 1).ToString("000")).ToString)) Then
                            TF_DENNODigit.Rows(0).Item("F" & (IHnm1 + 1).ToString("000")) = sHnm1
                        End If
                    Else
                        If (sKeisyo <> sHnm1.Substring(sHnm1.Length - iKeisyo)) Then
                            '敬称が付加されていないとき
                            sHnm1 &= "  " & sKeisyo
                            TF_DENNORow.Item("F" & (IHnm1 + 1).ToString("000")) = sHnm1
                            If (P_SJis.GetByteCount(sHnm1.ToString) > P_SJis.GetByteCount(TF_DENNODigit.Rows(0).Item("F" & (IHnm1 + 1).ToString("000")).ToString)) Then
                                TF_DENNODigit.Rows(0).Item("F" & (IHnm1 + 1).ToString("000")) = sHnm1
                            End If
                        End If
                    End If
                End If
            End If
            ' Rows with no failed checks leave the message column null.
            If ("" <> sAdr2) Then
                TF_DENNORow.Item("F" & (sDatatable.Rows.Count + 1).ToString("000")) = sAdr2
            End If
            ' Saves every 5000 source rows. Because m = 0 matches, the first row is saved by
            ' itself. EndEdit closes any pending edit on the first row before Update.
            If (0 = (m Mod 5000)) Then
                Call TF_DENNO.Rows(0).EndEdit()
                OleDbDataAdapter1.Update(TF_DENNO)
            End If
        Next

        ' Expects at least one row to have been added to TF_DENNO, since Rows(0) must exist.
        Call TF_DENNO.Rows(0).EndEdit()
        Call TF_DENNODigit.Rows(0).EndEdit()
        OleDbDataAdapter1.Update(TF_DENNO)
        ' The width table gets its command builder only now, just before its single insert.
        Dim sCB As OleDb.OleDbCommandBuilder = New OleDb.OleDbCommandBuilder(OleDbDataAdapterDigit)
        OleDbDataAdapterDigit.Update(TF_DENNODigit)
        sCB.Dispose()

        ' The postal connection is opened before the row loop and closed only on this path, not on
        ' the cancel return.
        If (PDCONNECTION_POST.State = ConnectionState.Open) Then
            Call PDCONNECTION_POST.Close()
        End If

        Dim IWORK1 As Integer
        IWORK1 = 0
        ' Columns 0 and 1 (AutoNo and D_No) and the final message column are excluded, so i runs
        ' over F001 to F(N). CustomDatatable row i-2 matches map row i-2.
        For i = 2 To TF_DENNODigit.Columns.Count - 2
            Dim SWORK As String = TF_DENNODigit.Rows(0).Item(i).ToString
            Dim IWORK As Integer
            ' The width is character length when PF_HANKAKUCHECK accepts the text, and its P_SJis
            ' byte count otherwise. IWORK1 keeps the largest width.
            If PF_HANKAKUCHECK(SWORK) Then
                IWORK = SWORK.Length
            Else
                IWORK = P_SJis.GetByteCount(SWORK)
            End If
            CustomDatatable.Rows(i - 2).Item("Digit") = IWORK
            If (IWORK1 < IWORK) Then
                IWORK1 = IWORK
            End If
        Next

        ' Errors raised while disposing are swallowed, so cleanup cannot stop the result from
        ' being returned.
        Try
            TF_DENNO.Dispose()
            OleDbDataAdapter1.Dispose()
            TF_DENNODigit.Dispose()
            OleDbDataAdapterDigit.Dispose()
        Catch ex As Exception

        End Try
        '2017/12
        If (True = IERR) Then
            '2017/12
            If (MsgBoxResult.No = PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, _
                                               "DspMessage", _
                                               "FMMain", _
                                               "MsgBox" & PF_XMLSTRING_INDEX("DropValueOver"), _
                                               Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)) Then
                ' Answering No to the overflow message ends the whole process with exit code 0.
                Environment.Exit(0)
            End If
            ' The overflow path returns 0 even though the rows saved before the overflow stay in
            ' WInport.
            Return 0
        End If

        ' The widest stored column, for example 40 when the widest values take 12, 40 and 7.
        Return IWORK1
    End Function
End Class
