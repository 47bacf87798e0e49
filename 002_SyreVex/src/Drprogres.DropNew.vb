' Builds a new Access database from the rows staged in the work database. It copies a template
' .mdb into the data folder and writes one SMMask row per imported field column. It then creates
' the data tables with columns sized from SMMask and bulk-loads the rows from the work table
' WInport. When a field is marked for address splitting, each address is split against an
' in-memory postal table and the split columns are then resized to their longest value. Unless
' form copying is turned off, print-layout forms from the work folder's mail file and an optional
' template file are cloned and renumbered to the new field numbers. The field settings are saved
' and the new name is appended to the mask list; an empty import or a failed form copy closes with
' Cancel instead.
Imports System.Data.OleDb
Imports System.IO
Imports System.Text
Imports System.Drawing.Printing
Imports System.Xml

Partial Public Class Drprogres
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the whole build in one pass on the UI thread, showing progress only through labelBackup
    ''' with Refresh and DoEvents calls. The work database is recreated first, because later
    ''' cross-database INSERT…SELECT statements read its WInport and WInportMAXDIGIT tables. Every
    ''' exit, success or Cancel, goes through SretEnd, which closes and disposes the form, so the
    ''' outcome is left in DialogResult.
    ''' </summary>
    Private Sub Sretdropfilewrite()
        Dim ICnt, IcntR, ICntW, iGetCell As Integer
        Dim ICntD, ICnt30, ICntYB, ICntRY, ICntRYDel, ICntR12, ICntRSPL, ICntRCTRL As Integer
        Dim MaxCol, MaxRow, intJ, intK, intR, intT, i As Integer
        Dim strRsvycnt, StrSQL, StrSQL1, StrSQL2 As String
        StrSQL = ""
        StrSQL2 = ""

        ' Drops and recreates the work database before pointing PD_connection_WORK at it; the
        ' connection is only created here, not opened.
        PS_KILLWORKMDB()
        PF_ADDWORKMDB()
        'DBオープン
        PD_connection_WORK = New OleDbConnection("PROVIDER=Microsoft.ACE.OLEDB.12.0;Data Source=" & PD_SYSTEM_SETTING.sWorkFolder & "_work.mdb")
        PD_command_WORK = PD_connection_WORK.CreateCommand()

        ' With no sheet name set, rows come from Srecdroptext, which returns the row count;
        ' otherwise Sretdropexcel loads them.
        If Nothing = CustomSetSheetName Then
            ICnt = Srecdroptext()
        Else
            Sretdropexcel()
            ' The Excel path's count is read from the form member ICnt rather than a return value;
            ' the local of the same name shadows that member, so Me. is required here.
            ICnt = Me.ICnt
        End If
        ' An empty import stops before any new database file is copied and leaves the dialog
        ' result as Cancel.
        If ICnt = 0 Then
            DialogResult = Windows.Forms.DialogResult.Cancel
            GoTo SretEnd
        End If
        ' Status text is looked up in the message XML by form name and control and text indexes,
        ' so renaming a key here needs the same change in the XML.
        labelBackup.Text = PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Name, "Control", "Item" & PF_XMLSTRING_INDEX("labelBackup"), "Text" & PF_XMLSTRING_INDEX("DropNewClose"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing).InnerText

        Select Case ICnt
            Case Is < 31
                iGetCell = 30
            Case Is < 51
                iGetCell = 50
            Case Is < 101
                iGetCell = 100
            Case Else
                iGetCell = 250
        End Select

        Dim encoding As System.Text.Encoding

        Dim lngRecCnt As Integer
        Dim sMasterTableName, ocnn As String
        Dim cmd As OleDbCommand
        Dim blnTresult As Boolean

        ' dt holds one row per imported field. Column 0 is the field name, column 1 is later used
        ' as a row position in the print-field list, and Digit and KeyNo drive sizing and
        ' splitting. Its row order fixes the F_No numbering used by every table built below.
        Dim dt As DataTable = CustomDatatable

        '★MDBテーブル初期化

        'ファイルコピー
        sMasterTableName = Nothing

        ' The new database starts as a copy of the template beside the executable, so SMMask and
        ' SSSetting are expected to exist in it. File.Copy is called without overwrite, so it
        ' throws if a file with this name is already in the data folder.
        System.IO.File.Copy(My.Application.Info.DirectoryPath & "\楽送.mdb", PD_SYSTEM_SETTING.sDataFolder & CustomMDBNAME & ".mdb")
        ocnn = "PROVIDER=Microsoft.ACE.OLEDB.12.0;Data Source=" & PD_SYSTEM_SETTING.sDataFolder
        Dim cnn As OleDbConnection = New OleDbConnection(ocnn & CustomMDBNAME & ".mdb")
        ' The new database stays open on cnn for the rest of the method, and all DDL and data
        ' statements go through the single command cmd.
        cnn.Open()
        cmd = cnn.CreateCommand()
        Dim strColumName, strColumName2, strColumName3 As String

        strColumName = Nothing
        ' iCol is the next F_No to assign. It starts at 1 and can run ahead of the dt row index,
        ' because one imported field can become several columns.
        Dim iCol, iGetCol, iGetRow, iGetCellSave, iGetType, iKeyNo As Integer
        iCol = 1
        iGetCol = 0
        iGetCellSave = 0
        iKeyNo = 0

        ' MaxCol is reused as the upper bound of many different loops; here it is dt's last row
        ' index.
        MaxCol = dt.Rows.Count - 1
        Dim iNum As Integer = 0
        ' Template for SMMask rows: {0} is F_No, {1} the quote-escaped field name, {2} the length
        ' bucket, {3} the IME text and {4} F_Setting as a literal or null. Every row is typed 文字列
        ' with F_Section True and F_Overlap and F_Dnp 0.
        StrSQL1 = "INSERT INTO SMMask (F_No, F_Name, F_Type, F_Leng, F_Ime, F_Section, F_Overlap, F_Dnp, F_Setting) VALUES({0}, '{1}', '文字列', {2}, '{3}', True, 0, 0, {4}) "
        For iNum = 0 To MaxCol
            strColumName2 = dt.Rows(iNum).Item(0).ToString
            iGetCol = dt.Rows(iNum).Item("Digit")
            iKeyNo = dt.Rows(iNum).Item("KeyNo")

            ' Rounds the declared digit count up to a fixed column width: steps of 10 up to 100,
            ' then 150, 200, and 250 for anything larger. For example Digit 37 gives 40, Digit 100
            ' gives 100 and Digit 120 gives 150.
            Select Case iGetCol
                Case Is < 11
                    iGetCell = 10
                Case Is < 21
                    iGetCell = 20
                Case Is < 31
                    iGetCell = 30
                Case Is < 41
                    iGetCell = 40
                Case Is < 51
                    iGetCell = 50
                Case Is < 61
                    iGetCell = 60
                Case Is < 71
                    iGetCell = 70
                Case Is < 81
                    iGetCell = 80
                Case Is < 91
                    iGetCell = 90
                Case Is < 101
                    iGetCell = 100
                Case Is < 151
                    iGetCell = 150
                Case Is < 201
                    iGetCell = 200
                Case Else
                    iGetCell = 250
            End Select


            ' A field named 登録番号 is stored as '登録番号 元'. Single quotes are then doubled because the
            ' name is placed inside a quoted SQL literal.
            If strColumName2 = "登録番号" Then
                strColumName2 = strColumName2 & " 元"
            End If
            strColumName2 = strColumName2.Replace("'", "''")

            ' KeyNo decides how many SMMask rows a field produces and their settings. iCol
            ' advances by exactly that many, and the column-mapping loop further down repeats the
            ' same steps, so both numberings stay aligned.
            Select Case iKeyNo
                Case 2
                    ' For KeyNo 2 the IME text and F_Setting depend on IPst and IAdr1: if either
                    ' is -1 the row gets ひらがな and null, otherwise ｵﾌ and the quoted setting 郵便番号.
                    If ((IPst = -1) Or (IAdr1 = -1)) Then

                        strColumName3 = String.Format(StrSQL1, iCol.ToString, strColumName2, iGetCell.ToString, "ひらがな", "null")
                    Else
                        strColumName3 = String.Format(StrSQL1, iCol.ToString, strColumName2, iGetCell.ToString, "ｵﾌ", "'郵便番号'")
                    End If

                    cmd.CommandText = strColumName3
                    cmd.ExecuteNonQuery()

                    iCol = iCol + 1

                ' KeyNo 13 and 14 ignore Digit and get length 20 with IME ｵﾌ.
                Case 13, 14
                    cmd.CommandText = String.Format(StrSQL1, iCol.ToString, strColumName2, "20", "ｵﾌ", "null")
                    cmd.ExecuteNonQuery()
                    iCol = iCol + 1
                ' KeyNo 15 expands into 2 columns and 16 into 3 (KeyNo − 13), named like 'name >
                ' 1' and 'name > 2'. Each new F_No is also appended to strColumName, e.g. '3,4,5'
                ' for a KeyNo 16 field starting at F_No 3. That list later triggers the length
                ' narrowing and column resizing.
                Case 15, 16
                    For i = 1 To iKeyNo - 13

                        ' Comparing a String with Nothing is an empty-string test in VB, so a
                        ' comma goes only before the second and later numbers.
                        If strColumName <> Nothing Then
                            strColumName = strColumName & ","

                        End If
                        strColumName = strColumName & iCol.ToString

                        cmd.CommandText = String.Format(StrSQL1, iCol.ToString, strColumName2 & " > " & i.ToString, iGetCell.ToString, "ｵﾌ", "null")
                        cmd.ExecuteNonQuery()
                        iCol = iCol + 1
                    Next

                Case Else
                    cmd.CommandText = String.Format(StrSQL1, iCol.ToString, strColumName2, iGetCell.ToString, "ひらがな", "null")
                    cmd.ExecuteNonQuery()
                    iCol = iCol + 1

            End Select
        Next
        ' The comment column is added after all imported fields, with length 200; address-split
        ' failures write their message into it.
        cmd.CommandText = String.Format(StrSQL1, iCol.ToString, "変換コメント", "200", "ひらがな", "null")
        cmd.ExecuteNonQuery()

        Dim strFieldName As String
        strFieldName = "F"
        ' Looks up the comment column's F_No and formats it as F plus three digits, e.g. 7 becomes
        ' F007, matching the column names created below.
        StrSQL = "Select F_No From SMMask Where F_Name = '変換コメント'"
        cmd.CommandText = StrSQL
        strFieldName = strFieldName & CType(cmd.ExecuteScalar(), Integer).ToString("000")
        ' Only SMMask rows with F_Dnp False become data columns, in F_No order; every row inserted
        ' above has F_Dnp 0.
        StrSQL = "SELECT * FROM SMMask Where F_Dnp = False ORDER BY F_NO"
        Dim dasmmask As New OleDbDataAdapter(StrSQL, cnn)
        Dim dtsmmask As New DataTable
        dasmmask.Fill(dtsmmask)

        Dim dattablecreate As OleDb.OleDbDataAdapter = Nothing
        Dim dttablecreate As DataTable = Nothing
        Dim dammcb As OleDb.OleDbCommandBuilder = Nothing
        Dim fstring As String = Nothing


        i = 0
        MaxCol = dtsmmask.Rows.Count - 1
        ' Builds the column list as ', F001 NVARCHAR(10) NULL, F002 …', one entry per selected
        ' SMMask row using its F_Leng. The same list goes into the DMData, DWData, DRData, DHData
        ' and DYData definitions, so their F columns line up.
        Do Until (i > MaxCol)
            fstring = fstring & ", " & "F" & CType(dtsmmask.Rows(i).Item("F_No"), Integer).ToString("000") & " " & "NVARCHAR" & "(" & dtsmmask.Rows(i).Item("F_Leng").ToString & ")" & " " & "NULL"
            i = i + 1
        Loop

        ' Each drop sits in an empty Catch so that a table missing from the copied template does
        ' not stop the build.
        Try
            StrSQL = "Drop Table DMData"
            cmd.CommandText = StrSQL
            cmd.ExecuteNonQuery()
        Catch ex As Exception

        End Try

        Try
            StrSQL = "Drop Table DMDataLines"
            cmd.CommandText = StrSQL
            cmd.ExecuteNonQuery()
        Catch ex As Exception

        End Try

        ' DMData puts an AutoNo identity primary key before D_No and the F columns, so column
        ' index n + 1 holds F_No n; the address split and length code below depend on this offset.
        ' The key also lets OleDbCommandBuilder generate the UPDATE statements used there.
        cmd.CommandText = "CREATE TABLE DMData (AutoNo INTEGER IDENTITY(1,1) PRIMARY KEY, D_No INTEGER" & fstring & ")"
        cmd.ExecuteNonQuery()
        cmd.CommandText = "CREATE INDEX D_No ON DMData (D_No)"
        cmd.ExecuteNonQuery()

        Try
            cmd.CommandText = "Drop Table DWData"
            cmd.ExecuteNonQuery()
        Catch ex As Exception

        End Try

        Try
            cmd.CommandText = "Drop Table DWDataLines"
            cmd.ExecuteNonQuery()
        Catch ex As Exception

        End Try

        ' DWData has the same F columns as DMData plus W_No, with indexes on D_No and W_No.
        cmd.CommandText = "CREATE TABLE DWData (AutoNo INTEGER IDENTITY(1,1) PRIMARY KEY, W_No INTEGER,D_No INTEGER" & fstring & ")"
        cmd.ExecuteNonQuery()
        cmd.CommandText = "CREATE INDEX D_No ON DWData (D_No)"
        cmd.ExecuteNonQuery()
        cmd.CommandText = "CREATE INDEX W_No ON DWData (W_No)"
        cmd.ExecuteNonQuery()

        Try
            cmd.CommandText = "Drop Table DRData"
            cmd.ExecuteNonQuery()
        Catch ex As Exception

        End Try

        Try
            cmd.CommandText = "Drop Table DRDataLines"
            cmd.ExecuteNonQuery()
        Catch ex As Exception

        End Try

        ' DRData is built the same way as DWData.
        cmd.CommandText = "CREATE TABLE DRData (AutoNo INTEGER IDENTITY(1,1) PRIMARY KEY, W_No INTEGER,D_No INTEGER" & fstring & ")"
        cmd.ExecuteNonQuery()
        cmd.CommandText = "CREATE INDEX D_No ON DRData (D_No)"
        cmd.ExecuteNonQuery()
        cmd.CommandText = "CREATE INDEX W_No ON DRData (W_No)"
        cmd.ExecuteNonQuery()

        Try
            cmd.CommandText = "Drop Table DHData"
            cmd.ExecuteNonQuery()
        Catch ex As Exception

        End Try

        Try
            cmd.CommandText = "Drop Table DHDataLines"
            cmd.ExecuteNonQuery()
        Catch ex As Exception

        End Try

        ' DHData also records Print_Date, which defaults to Now() on insert and is indexed.
        cmd.CommandText = "CREATE TABLE DHData (AutoNo INTEGER IDENTITY(1,1) PRIMARY KEY,Print_Date DATETIME Null DEFAULT Now(),W_No INTEGER,D_No INTEGER" & fstring & ")"
        cmd.ExecuteNonQuery()
        cmd.CommandText = "CREATE INDEX D_No ON DHData (D_No)"
        cmd.ExecuteNonQuery()
        cmd.CommandText = "CREATE INDEX W_No ON DHData (W_No)"
        cmd.ExecuteNonQuery()

        cmd.CommandText = "CREATE INDEX Print_Date ON DHData (Print_Date)"
        cmd.ExecuteNonQuery()

        Try
            cmd.CommandText = "Drop Table DYData"
            cmd.ExecuteNonQuery()
        Catch ex As Exception

        End Try

        Try
            cmd.CommandText = "Drop Table DYDataLines"
            cmd.ExecuteNonQuery()
        Catch ex As Exception

        End Try

        ' DYData keeps the F columns plus update-tracking fields: Update_No defaulting to 0,
        ' Update_Date, Update_Text, Set_Date and an Update_Check bit defaulting to 0.
        cmd.CommandText = "CREATE TABLE DYData (AutoNo INTEGER IDENTITY(1,1) PRIMARY KEY,D_No INTEGER" & fstring & _
                        ",Update_No Integer default 0,Update_Date DATETIME NULL,Update_Text NVARCHAR(100) NULL,Set_Date DATETIME NULL" & _
                        ",Update_Check BIT DEFAULT 0)"
        cmd.ExecuteNonQuery()
        cmd.CommandText = "CREATE INDEX D_No ON DYData (D_No)"
        cmd.ExecuteNonQuery()
        cmd.CommandText = "CREATE INDEX Update_No ON DYData (Update_No)"
        cmd.ExecuteNonQuery()

        ' DigitData uses the same SMMask rows but makes every F column NVARCHAR(255), so stored
        ' sample values are not cut to the narrower F_Leng widths before their byte lengths are
        ' measured.
        fstring = Nothing
        i = 0
        MaxCol = dtsmmask.Rows.Count - 1
        Do Until (i > MaxCol)
            fstring = fstring & ", " & "F" & CType(dtsmmask.Rows(i).Item("F_No"), Integer).ToString("000") & " " & "NVARCHAR(255)" & " " & "NULL"
            i = i + 1
        Loop
        '桁数格納用テーブルの作成
        cmd.CommandText = "CREATE TABLE DigitData (AutoNo INTEGER IDENTITY(1,1) PRIMARY KEY,D_No INTEGER" & fstring & ")"
        cmd.ExecuteNonQuery()



        ' Second pass over dt that maps work-table columns to new columns: source F(n+1) for dt
        ' row n goes to the current iCol. KeyNo 15 and 16 advance iCol by 2 and 3, so the original
        ' address lands in the first split column and the others start empty. Example with KeyNo
        ' 1, 2, 16, 1: source F001 to F004 go to F001, F002, F003 and F006, with intPost 2 and
        ' intAdr 3.
        Dim intPost, intAdr, intKeyNo As Integer
        iCol = 1
        Dim strFromText, strInsertText As String
        strFromText = ""
        strInsertText = ""

        intPost = 0
        intAdr = 0
        intKeyNo = 0
        MaxCol = dt.Rows.Count - 1
        For iNum = 0 To MaxCol
            strFromText = strFromText & ",F" & (iNum + 1).ToString("000")
            strInsertText = strInsertText & ",F" & iCol.ToString("000")

            Select Case dt.Rows(iNum).Item("KeyNo").ToString
                Case "2"
                    intPost = iCol
                    iCol = iCol + 1
                ' intAdr keeps the first column of the last splitting field seen and intKeyNo its
                ' KeyNo; a nonzero intKeyNo is what turns on the address split section.
                Case "15", "16"
                    intAdr = iCol
                    intKeyNo = dt.Rows(iNum).Item("KeyNo")
                    iCol = iCol + intKeyNo - 13
                Case Else
                    iCol = iCol + 1
            End Select

        Next

        System.Windows.Forms.Application.DoEvents()

        ' The work table's column after the last field is copied into the comment column. In the
        ' example above, source F005 goes to F007, the F_No given to 変換コメント.
        strFromText = strFromText & ", F" & (dt.Rows.Count + 1).ToString("000")
        strInsertText = strInsertText & ", F" & iCol.ToString("000")

        ' Loads all rows straight from the work database using Access's [path].table syntax. D_No
        ' is carried over unchanged and rows are inserted in D_No order.
        cmd.CommandText = "Insert Into DMData(D_No" & strInsertText & ") Select D_No" & strFromText & " From [" & PD_SYSTEM_SETTING.sWorkFolder & "_work.mdb].WInport Order By D_No"
        cmd.ExecuteNonQuery()
        ' WInportMAXDIGIT goes through the same column mapping into a DigitData row with D_No 1.
        cmd.CommandText = "Insert Into DigitData(D_No" & strInsertText & ") Select 1 As DNo" & strFromText & " From [" & PD_SYSTEM_SETTING.sWorkFolder & "_work.mdb].WInportMAXDIGIT"
        cmd.ExecuteNonQuery()


        ' Stores IDNO as DATANO_COUNT in the new database's SSSetting table.
        cmd.CommandText = "Update SSSetting Set DATANO_COUNT=" & IDNO.ToString
        cmd.ExecuteNonQuery()


        Dim dasmmask2 As OleDb.OleDbDataAdapter = Nothing
        Dim dtsmmask2 As New DataTable
        Dim cbsmmask2 As OleDb.OleDbCommandBuilder = Nothing


        '-------------------------------------------------------------------------
        '住所分割
        '-------------------------------------------------------------------------
        If intKeyNo <> 0 Then
            ' Runs only when a KeyNo 15 or 16 field exists. Each DMData row's postal code is
            ' looked up and the address is split around the matched Fadr text. Rows that cannot be
            ' split keep their address and get the AddressSplit message in the comment column.
            labelBackup.Text = PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Name, "Control", "Item" & PF_XMLSTRING_INDEX("labelBackup"), "Text" & PF_XMLSTRING_INDEX("DropNewSplit"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing).InnerText
            Me.Refresh()
            System.Windows.Forms.Application.DoEvents()


            Dim strPost, strJusyo, strInputMessages As String
            strPost = ""
            strJusyo = ""
            strInputMessages = PF_GETXMLSELECTNODESINNERTEXT(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Name, "Message" & PF_XMLSTRING_INDEX("AddressSplit"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)


            ' Loads all of YBNO_ALL from the postal connection once, so each row's lookup is an
            ' in-memory DataTable.Select rather than a query.
            Dim sqlYBNO = New OleDb.OleDbDataAdapter("Select * From YBNO_ALL", PDCONNECTION_POST)
            Dim dtYBNO As New DataTable
            sqlYBNO.Fill(dtYBNO)

            ' DMData is filled in full and edited in memory; changes reach the database only at
            ' the Update after the loop.
            Dim dattableDMData As New OleDb.OleDbDataAdapter("Select * From DMData", cnn)
            Dim dttableDMData As New DataTable
            dattableDMData.Fill(dttableDMData)
            Dim address() As DataRow

            MaxCol = dttableDMData.Rows.Count - 1

            For iNum = 0 To MaxCol

                ' intPost + 1 turns the postal field's F_No into a column index, because AutoNo
                ' and D_No sit at indexes 0 and 1. In the same way intAdr + 1, + 2 and + 3 are the
                ' first, second and third split columns.
                strPost = dttableDMData.Rows(iNum).Item(intPost + 1).ToString

                If "" <> strPost Then
                    ' Hyphens are removed and quotes doubled before matching YBNO, so '123-4567'
                    ' and '1234567' find the same entries.
                    address = dtYBNO.Select("YBNO = '" & strPost.Replace("-", "").Replace("'", "''") & "'")
                    Select Case address.Length

                        ' No postal match leaves the address as imported and writes the message to
                        ' the comment column.
                        Case 0 '全て一致しない
                            dttableDMData.Rows(iNum).Item(strFieldName) = strInputMessages

                        ' With one match, the split happens only if the address contains that
                        ' entry's Fadr text; otherwise the row is flagged like a miss.
                        Case 1 '一致した場合
                            strJusyo = dttableDMData.Rows(iNum).Item(intAdr + 1).ToString
                            If strJusyo.Contains(address(0).Item("Fadr").ToString) Then
                                ' Two-column layout (KeyNo 15): the text after the first
                                ' occurrence of Fadr goes to the second column. If nothing
                                ' follows, the first column keeps the whole address; otherwise
                                ' every occurrence of that remainder is removed from the address
                                ' to form the first column. For example, address 'AB町1-2' with
                                ' Fadr 'AB町' gives 'AB町' and '1-2'.
                                If 15 = intKeyNo Then '住所1,2まで好きに入力出来る場合
                                    dttableDMData.Rows(iNum).Item(intAdr + 2) = strJusyo.Substring((strJusyo.IndexOf(address(0).Item("Fadr").ToString) + address(0).Item("Fadr").ToString.Length))
                                    If dttableDMData.Rows(iNum).Item(intAdr + 2).ToString = "" Then
                                        dttableDMData.Rows(iNum).Item(intAdr + 1) = strJusyo

                                    Else
                                        dttableDMData.Rows(iNum).Item(intAdr + 1) = strJusyo.Replace(dttableDMData.Rows(iNum).Item(intAdr + 2).ToString, "") '----住所２

                                    End If
                                Else '住所1,2が自動分割サービスの場合
                                    ' Three-column layout (KeyNo 16): the remainder after Fadr
                                    ' goes to the third column and Fadr itself to the second. The
                                    ' first column gets ADR1 only when the address also contains
                                    ' it, and null otherwise.
                                    dttableDMData.Rows(iNum).Item(intAdr + 3) = strJusyo.Substring((strJusyo.IndexOf(address(0).Item("Fadr").ToString) + address(0).Item("Fadr").ToString.Length))
                                    dttableDMData.Rows(iNum).Item(intAdr + 2) = address(0).Item("Fadr").ToString

                                    If (strJusyo.Contains(address(0).Item("ADR1").ToString)) Then
                                        dttableDMData.Rows(iNum).Item(intAdr + 1) = address(0).Item("ADR1").ToString    '住所1

                                    Else
                                        dttableDMData.Rows(iNum).Item(intAdr + 1) = DBNull.Value

                                    End If

                                End If
                            Else
                                dttableDMData.Rows(iNum).Item(strFieldName) = strInputMessages
                            End If

                        ' When several entries share the postal code, they are tried in table
                        ' order. The first whose Fadr occurs in the address is used, with the same
                        ' two- or three-column rules as the single match.
                        Case Else
                            strJusyo = dttableDMData.Rows(iNum).Item(intAdr + 1).ToString
                            For i = 0 To address.Length - 1
                                If strJusyo.Contains(address(i).Item("Fadr").ToString) Then
                                    If 15 = intKeyNo Then '住所1,2まで好きに入力出来る場合
                                        dttableDMData.Rows(iNum).Item(intAdr + 2) = strJusyo.Substring((strJusyo.IndexOf(address(i).Item("Fadr").ToString) + address(i).Item("Fadr").ToString.Length))
                                        If dttableDMData.Rows(iNum).Item(intAdr + 2).ToString = "" Then
                                            dttableDMData.Rows(iNum).Item(intAdr + 1) = strJusyo
                                        Else
                                            dttableDMData.Rows(iNum).Item(intAdr + 1) = strJusyo.Replace(dttableDMData.Rows(iNum).Item(intAdr + 2).ToString, "") '----住所２
                                        End If
                                    Else '住所1,2が自動分割サービスの場合
                                        dttableDMData.Rows(iNum).Item(intAdr + 3) = strJusyo.Substring((strJusyo.IndexOf(address(i).Item("Fadr").ToString) + address(i).Item("Fadr").ToString.Length))
                                        dttableDMData.Rows(iNum).Item(intAdr + 2) = address(i).Item("Fadr").ToString

                                        If (strJusyo.Contains(address(i).Item("ADR1").ToString)) Then
                                            dttableDMData.Rows(iNum).Item(intAdr + 1) = address(i).Item("ADR1").ToString    '住所1

                                        Else
                                            dttableDMData.Rows(iNum).Item(intAdr + 1) = DBNull.Value


                                        End If
                                    End If

                                    Exit For

                                End If
                            Next i
                            ' After Exit For, i is the index of the matching entry. When the loop
                            ' runs to completion, VB leaves i at address.Length, which is how this
                            ' test detects that no entry matched.
                            If i > address.Length - 1 Then
                                dttableDMData.Rows(iNum).Item(strFieldName) = strInputMessages
                            End If

                    End Select
                Else
                    ' A blank postal code is treated like a failed lookup.
                    dttableDMData.Rows(iNum).Item(strFieldName) = strInputMessages
                End If


            Next iNum


            ' The command builder derives UPDATE statements from the AutoNo primary key, and all
            ' edited rows are written back in one Update call.
            cbsmmask2 = New OleDb.OleDbCommandBuilder(dattableDMData)
            dattableDMData.Update(dttableDMData)
            dttableDMData.Dispose()
            cbsmmask2.Dispose()
            dattableDMData.Dispose()
            dtYBNO.Dispose()
            sqlYBNO.Dispose()


        End If


        '----------------------------------------------------------------------------
        '印字選択、フリーフィールド選択
        '----------------------------------------------------------------------------
        If Nothing <> strColumName Then
            ' Runs only when strColumName lists split columns. It finds the longest value in each
            ' listed DMData column and stores it in DigitData, then resizes SMMask lengths and the
            ' listed data-table columns.
            labelBackup.Text = PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Name, "Control", "Item" & PF_XMLSTRING_INDEX("labelBackup"), "Text" & PF_XMLSTRING_INDEX("DropNewDigit"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing).InnerText
            Me.Refresh()
            System.Windows.Forms.Application.DoEvents()

            '桁数格納テーブルのオープンおよび一行追加 Mode: 0:非印字項目, 1:印字項目, 2:フリーフィールド
            Dim dadigitdata As New OleDb.OleDbDataAdapter("Select * From DigitData", cnn)
            Dim dtdigitdata As New DataTable
            dadigitdata.Fill(dtdigitdata)

            ' DigitData and DMData share the AutoNo, D_No, F001… column layout, so the same index
            ' intT addresses the same field in both.
            dattablecreate = New OleDb.OleDbDataAdapter("Select * From DMData", cnn)
            dttablecreate = New DataTable
            dattablecreate.Fill(dttablecreate)

            '======================== 印字項目なし（フリーフィールドのみ） =======================+
            '項目選択
            Dim strLineSplit() As String = strColumName.Split(",")
            Dim strField As String = Nothing
            ' strField joins the listed numbers as names without separators, e.g. '3,4,5' becomes
            ' 'F003F004F005'. A column is processed when its name occurs anywhere in that string.
            MaxCol = strLineSplit.Length - 1
            For i = 0 To MaxCol
                strField = strField & "F" & CInt(strLineSplit(i)).ToString("000")
            Next

            intJ = dttablecreate.Rows.Count - 1
            intK = dttablecreate.Columns.Count - 1

            ' DigitData normally already holds the row copied from WInportMAXDIGIT; a row is added
            ' only when that insert produced none, so row 0 can be written.
            If dtdigitdata.Rows.Count = 0 Then
                dtdigitdata.Rows.Add()
            End If

            ' DATA AREA書き込み
            For intR = 0 To intJ
                ' Only listed columns are measured; all others keep the values copied from
                ' WInportMAXDIGIT.
                For intT = 0 To intK
                    If strField.IndexOf(dttablecreate.Columns(intT).ColumnName) = -1 Then
                        Continue For
                    End If

                    ' The first DMData row seeds row 0, replacing the WInportMAXDIGIT value. Later
                    ' rows replace the stored value only when it is empty or when theirs is longer
                    ' in P_SJis bytes, e.g. a 12-byte value replaces an 8-byte one but not the
                    ' reverse.
                    If intR = 0 Then
                        dtdigitdata.Rows(0).Item(intT) = dttablecreate.Rows(intR).Item(intT)
                    Else
                        If (dtdigitdata.Rows(0).Item(intT).ToString <> "") Then
                            If P_SJis.GetByteCount(dtdigitdata.Rows(0).Item(intT).ToString) < P_SJis.GetByteCount(dttablecreate.Rows(intR).Item(intT).ToString) Then
                                dtdigitdata.Rows(0).Item(intT) = dttablecreate.Rows(intR).Item(intT)
                            End If
                        Else
                            dtdigitdata.Rows(0).Item(intT) = dttablecreate.Rows(intR).Item(intT)

                        End If
                    End If
                Next intT

            Next
            Dim cbvline As OleDb.OleDbCommandBuilder = Nothing
            ' Saves the longest values through a command builder keyed on DigitData's AutoNo.
            cbvline = New OleDb.OleDbCommandBuilder(dadigitdata)
            dadigitdata.Update(dtdigitdata)


            ' Walks every F column of DigitData, not only the split ones, starting at index 2 to
            ' skip AutoNo and D_No. Index intT maps to F_No intT − 1.
            intK = dtdigitdata.Columns.Count - 1
            ' The WHERE clause excludes the comment column and the fields named ｶｽﾀﾏｺｰﾄ and メール便番号
            ' by name, so their lengths stay as first set.
            StrSQL = "Update SMMask Set F_Leng = {0} Where F_No = {1} And F_Name <> '変換コメント' And F_Name <> 'ｶｽﾀﾏｺｰﾄ' And F_Name <> 'メール便番号'"
            For intT = 2 To intK
                ' Uses the same length buckets as the SMMask insert, applied to the measured byte
                ' count: a 23-byte longest value gives 30, and a 160-byte one gives 200.
                Dim iLen As Integer = P_SJis.GetByteCount(dtdigitdata.Rows(0).Item(intT).ToString)  'ﾊﾞｲﾄ数
                Select Case iLen
                    Case Is < 11
                        strInsertText = "10"
                    Case Is < 21
                        strInsertText = "20"
                    Case Is < 31
                        strInsertText = "30"
                    Case Is < 41
                        strInsertText = "40"
                    Case Is < 51
                        strInsertText = "50"
                    Case Is < 61
                        strInsertText = "60"
                    Case Is < 71
                        strInsertText = "70"
                    Case Is < 81
                        strInsertText = "80"
                    Case Is < 91
                        strInsertText = "90"
                    Case Is < 101
                        strInsertText = "100"
                    Case Is < 151
                        strInsertText = "150"
                    Case Is < 201
                        strInsertText = "200"
                    Case Else
                        strInsertText = "250"
                End Select
                If strInsertText <> "" Then
                    cmd.CommandText = String.Format(StrSQL, strInsertText, (intT - 1).ToString)
                    cmd.ExecuteNonQuery()

                End If

            Next intT


            ' Re-reads SMMask to pick up the new F_Leng values before resizing columns.
            dasmmask2 = New OleDb.OleDbDataAdapter("Select * From SMMask", cnn)
            dtsmmask2 = New DataTable
            dasmmask2.Fill(dtsmmask2)
            MaxCol = dtsmmask2.Rows.Count - 1
            StrSQL = "Alter Table {0} Alter Column F{1}  NVARCHAR({2}) "
            For i = 0 To MaxCol

                ' Only F_Nos listed in strColumName are altered, matched as text against the list
                ' entries, e.g. '4' in '3,4,5'. Each match is resized to NVARCHAR(F_Leng) in
                ' DMData, DHData, DWData and DYData.
                If 0 <= Array.IndexOf(strLineSplit, dtsmmask2.Rows(i).Item("F_No").ToString) Then
                    Dim FieldName As String = CType(dtsmmask2.Rows(i).Item("F_No"), Integer).ToString("000")
                    Dim sLen As String = dtsmmask2.Rows(i).Item("F_Leng").ToString
                    cmd.CommandText = String.Format(StrSQL, "DMData", FieldName, sLen)
                    cmd.ExecuteNonQuery()
                    cmd.CommandText = String.Format(StrSQL, "DHData", FieldName, sLen)
                    cmd.ExecuteNonQuery()
                    cmd.CommandText = String.Format(StrSQL, "DWData", FieldName, sLen)
                    cmd.ExecuteNonQuery()
                    cmd.CommandText = String.Format(StrSQL, "DYData", FieldName, sLen)
                    cmd.ExecuteNonQuery()

                End If

            Next


        End If

        labelBackup.Text = PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Name, "Control", "Item" & PF_XMLSTRING_INDEX("labelBackup"), "Text" & PF_XMLSTRING_INDEX("DropNewClose"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing).InnerText

        ' Form copying runs when sPsetNoCopy is False and links print-layout items to the new F_No
        ' numbers. Any exception inside the Try below deletes the new database and cancels.
        If PD_SYSTEM_SETTING.sPsetNoCopy = False Then
            '印字形式フォーム複数対応()の場合はフォームコピーは行わない


            '------------------------------------
            '印字フィールド・印刷データ後のDATA NO　との関連付け
            '------------------------------------
            Dim PrintField As XmlNodeList
            Dim PrintElement As XmlElement
            Dim dtPrintFieldKeyNo As New DataTable
            Dim cmdPrintField As OleDbCommand
            Dim strKeySelect, stmData, strPrtImg As String
            Dim bDstEnch, bDstEnchP As Boolean
            Dim ibarPos, iMoji, iDou, iFrom, iTo, iPage, iData As Integer
            Dim iKoP, iKoD, iKoK As Integer
            Dim sectName, sSql As String
            Dim strData, SQL, FLD1, FLD2, OWN, FormName, sTbl, sFld As String
            Dim rs As DataTable


            '項目絞り込み用フィールド名取得
            PrintField = PF_GETXMLSELECTNODELIST(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "dRDropFieldSet", "DataGridView", "Field" & PF_XMLSTRING_INDEX("1"), "ComboBoxList", "Item", Nothing, Nothing, Nothing, Nothing, Nothing)
            ' dtPrintFieldKeyNo mirrors the field ComboBox list from the message XML, one row per
            ' item. It holds the item text, its Index attribute as KeyNo, and Used, which becomes
            ' the first F_No of the imported field mapped to that item, with 0 meaning unmapped.
            dtPrintFieldKeyNo.Columns.Add("ItemNam", GetType(String))
            dtPrintFieldKeyNo.Columns.Add("KeyNo", GetType(Integer))
            dtPrintFieldKeyNo.Columns.Add("Used", GetType(Integer))
            MaxCol = PrintField.Count - 1

            For i = 0 To MaxCol
                PrintElement = PrintField(i)
                dtPrintFieldKeyNo.Rows.Add(dtPrintFieldKeyNo.NewRow)
                dtPrintFieldKeyNo.Rows(i).Item(0) = PrintField(i).InnerText
                dtPrintFieldKeyNo.Rows(i).Item(1) = CType(PrintElement.GetAttribute("Index"), Integer)
                dtPrintFieldKeyNo.Rows(i).Item(2) = 0
            Next
            'ページ項目データNo
            bDstEnchP = False
            iFrom = 1
            MaxRow = dt.Rows.Count - 1

            '楽送への項目KeyNo毎のページNo、項目Noを取得
            For intR = 0 To MaxRow

                ' dt column 1 holds a row position in that list, and '0' means the field is
                ' unmapped. iFrom tracks F_No with the SMMask steps (+2 for KeyNo 15, +3 for 16,
                ' +1 otherwise), so with KeyNo 1, 2, 16, 1 the fields start at 1, 2, 3 and 6.
                If "0" <> dt.Rows(intR).Item(1).ToString Then
                    dtPrintFieldKeyNo.Rows(CType(dt.Rows(intR).Item(1), Integer)).Item(2) = iFrom
                    bDstEnchP = True
                End If
                Select Case dt.Rows(intR).Item("KeyNo").ToString
                    Case "15"
                        iFrom = iFrom + 2
                    Case "16"
                        iFrom = iFrom + 3
                    Case Else
                        iFrom = iFrom + 1
                End Select

            Next

            Dim sPPImg10, sPPImg11, sPPImg12 As String
            Dim iPPImg10, iPPImg11, iPPImg12 As Integer

            sPPImg10 = Nothing
            iPPImg10 = -1
            iPPImg11 = -1
            iPPImg12 = -1
            ' Nothing is copied unless at least one field is mapped to a print item.
            If (bDstEnchP) Then

                Try
                    cmd.CommandText = "Drop Table PPTable"
                    cmd.ExecuteNonQuery()
                Catch ex As Exception

                End Try

                Try
                    cmd.CommandText = "Drop Table PPPrinter"
                    cmd.ExecuteNonQuery()
                Catch ex As Exception

                End Try
                ' PPTable and PPPrinter are copied from the work folder's _MailFile.mdb with
                ' SELECT … INTO … IN. ID is then made the primary key of each; the command builder
                ' that later updates PPPrinter needs that key.
                Try
                    cmd.CommandText = "SELECT * INTO PPTable FROM PPTable In '" & PD_SYSTEM_SETTING.sWorkFolder & "_MailFile.mdb'"
                    cmd.ExecuteNonQuery()
                    cmd.CommandText = "ALTER TABLE PPTable ADD CONSTRAINT ID PRIMARY KEY(ID)"
                    cmd.ExecuteNonQuery()
                    cmd.CommandText = "SELECT * INTO PPPrinter FROM PPPrinter In '" & PD_SYSTEM_SETTING.sWorkFolder & "_MailFile.mdb'"
                    cmd.ExecuteNonQuery()
                    cmd.CommandText = "ALTER TABLE PPPrinter ADD CONSTRAINT ID PRIMARY KEY(ID) "
                    cmd.ExecuteNonQuery()
                    Dim dattable As OleDb.OleDbDataAdapter = Nothing
                    Dim dttable As DataTable = Nothing
                    Dim dattableRee As OleDb.OleDbDataAdapter = Nothing
                    Dim dttableRee As DataTable = Nothing

                    dattable = New OleDb.OleDbDataAdapter("SELECT * FROM PPTable Order By FormNo", cnn)
                    dttable = New DataTable
                    dattable.Fill(dttable)
                    MaxRow = dttable.Rows.Count - 1
                    MaxCol = dtPrintFieldKeyNo.Rows.Count - 1
                    ' Insert template for layout items: {0} is the target form suffix, {1} the
                    ' ImgDataNo expression (the column itself, or 'n AS ImgDataNo' to renumber),
                    ' {2} the source form suffix and {3} the WHERE condition. All other layout
                    ' columns are copied unchanged.
                    StrSQL2 = "INSERT INTO PPImg{0} ( ImgSect, ImgTop, ImgLeft, ImgHeight, ImgWidth, ImgFontName, ImgFontSize, ImgType, ImgDataNo, ImgLine, ImgAlign, ImgHenpei, ImgKakudo, ImgBold, ImgText, ImgColor, ImgPich, ImgHuka, ImgSiki, ImgBarType, ImgBarHeight, ImgBarElementWidth, ImgBarBlackRatio, ImgBarWidth, ImgBarBarRatio, ImgBarCharGap, ImgBarRotate, ImgBarCheckSet, ImgBarMessageSet, ImgBarCharHeight, ImgBarCharWidth, ImgBamsft, ImgBarCode128Start, ImgBarItfShowBearer, ImgBarNw7Checksum, ImgBarFlatHeight, ImgBarStartStop, ImgBarYubinPoint, ImgBarQRModel, ImgBarQRVersion, ImgBarQRLevel, ImgBarQRMask, ImgFormat, ImgItalic, ImgUnderL, ImgStrike, ImgBmpFile, ImgBmpHeight, ImgBmpWidth, ImgAutoSet, ImgAutoWidth, ImgAutoLines, ImgAutoBegin, ImgGraphicType, ImgGraphicFill, ImgGraphicLine, ImgGraphicColor, ImgGraphicSlope, ImgZOrder, ImgLock, ImgTransparent )  SELECT ImgSect, ImgTop, ImgLeft, ImgHeight, ImgWidth, ImgFontName, ImgFontSize, ImgType, {1}, ImgLine, ImgAlign, ImgHenpei, ImgKakudo, ImgBold, ImgText, ImgColor, ImgPich, ImgHuka, ImgSiki, ImgBarType, ImgBarHeight, ImgBarElementWidth, ImgBarBlackRatio, ImgBarWidth, ImgBarBarRatio, ImgBarCharGap, ImgBarRotate, ImgBarCheckSet, ImgBarMessageSet, ImgBarCharHeight, ImgBarCharWidth, ImgBamsft, ImgBarCode128Start, ImgBarItfShowBearer, ImgBarNw7Checksum, ImgBarFlatHeight, ImgBarStartStop, ImgBarYubinPoint, ImgBarQRModel, ImgBarQRVersion, ImgBarQRLevel, ImgBarQRMask, ImgFormat, ImgItalic, ImgUnderL, ImgStrike, ImgBmpFile, ImgBmpHeight, ImgBmpWidth, ImgAutoSet, ImgAutoWidth, ImgAutoLines, ImgAutoBegin, ImgGraphicType, ImgGraphicFill, ImgGraphicLine, ImgGraphicColor, ImgGraphicSlope, ImgZOrder, ImgLock, ImgTransparent  FROM PPImg{2} In '" & PD_SYSTEM_SETTING.sWorkFolder & "_MailFile.mdb' Where {3}"

                    Dim strKoP, StrKoD, StrKoK


                    For iDou = 0 To MaxRow
                        ' Form numbers become five-digit table suffixes, e.g. FormNo 3 gives
                        ' PPImg00003.
                        sFld = CType(dttable.Rows(iDou).Item("FormNo"), Int16).ToString("00000")
                        ' Creates the target layout table with the source's columns, bringing over
                        ' only source rows whose AutoNo is null, then makes AutoNo its primary
                        ' key.
                        cmd.CommandText = "SELECT * INTO PPImg" & sFld & " FROM PPImg" & sFld & " In '" & PD_SYSTEM_SETTING.sWorkFolder & "_MailFile.mdb' Where AutoNo Is Null"
                        cmd.ExecuteNonQuery()
                        cmd.CommandText = "ALTER TABLE PPImg" & sFld & " ADD CONSTRAINT AutoNo PRIMARY KEY(AutoNo)"
                        cmd.ExecuteNonQuery()

                        ' Layout items with ImgType 0 or 7 are copied with their ImgDataNo
                        ' unchanged.
                        cmd.CommandText = String.Format(StrSQL2, sFld, "ImgDataNo", sFld, "ImgType = 0 Or ImgType = 7 ")
                        cmd.ExecuteNonQuery()

                        ' For each mapped print item, the source items tied to its KeyNo are
                        ' copied with ImgDataNo changed to the field's F_No, so the layout points
                        ' at the new data columns.
                        iPPImg10 = -1
                        For i = 0 To MaxCol
                            If 0 <> CType(dtPrintFieldKeyNo.Rows(i).Item(2).ToString, Integer) Then
                                strKoP = dtPrintFieldKeyNo.Rows(i).Item(1).ToString

                                Select Case strKoP
                                    ' KeyNo 10, 11 and 12 share one source item, ImgDataNo 10.
                                    ' Only the first of them in list order copies it, renumbered
                                    ' to its F_No; the others are skipped and are joined in
                                    ' through the ImgSiki expression below.
                                    Case "10", "11", "12"  '印刷項目、枠外項目
                                        If -1 = iPPImg10 Then
                                            iPPImg10 = CType(dtPrintFieldKeyNo.Rows(i).Item(2), Integer)
                                            strPrtImg = String.Format(StrSQL2, sFld, CType(dtPrintFieldKeyNo.Rows(i).Item(2), Integer).ToString & " AS ImgDataNo", sFld, "ImgDataNo = 10")
                                        Else
                                            Continue For
                                        End If
                                    ' KeyNo 15 uses two source items: ImgDataNo 3 and 4 become
                                    ' F_No and F_No + 1.
                                    Case "15"    '郵便番号
                                        cmd.CommandText = String.Format(StrSQL2, sFld, CType(dtPrintFieldKeyNo.Rows(i).Item(2), Integer).ToString & " AS ImgDataNo", sFld, "ImgDataNo = 3")
                                        cmd.ExecuteNonQuery()
                                        strPrtImg = String.Format(StrSQL2, sFld, (CType(dtPrintFieldKeyNo.Rows(i).Item(2), Integer) + 1).ToString & " AS ImgDataNo", sFld, "ImgDataNo = 4")
                                    ' KeyNo 16 uses three source items: ImgDataNo 3, 4 and 5
                                    ' become F_No, F_No + 1 and F_No + 2, so with F_No 5 they
                                    ' become 5, 6 and 7.
                                    Case "16"    'ハイフンありの郵便番号
                                        cmd.CommandText = String.Format(StrSQL2, sFld, CType(dtPrintFieldKeyNo.Rows(i).Item(2), Integer).ToString & " AS ImgDataNo", sFld, "ImgDataNo = 3")
                                        cmd.ExecuteNonQuery()
                                        cmd.CommandText = String.Format(StrSQL2, sFld, (CType(dtPrintFieldKeyNo.Rows(i).Item(2), Integer) + 1).ToString & " AS ImgDataNo", sFld, "ImgDataNo = 4")
                                        cmd.ExecuteNonQuery()
                                        strPrtImg = String.Format(StrSQL2, sFld, (CType(dtPrintFieldKeyNo.Rows(i).Item(2), Integer) + 2).ToString & " AS ImgDataNo", sFld, "ImgDataNo = 5")

                                    ' Any other KeyNo copies the source items whose ImgDataNo
                                    ' equals that KeyNo.
                                    Case Else
                                        strPrtImg = String.Format(StrSQL2, sFld, CType(dtPrintFieldKeyNo.Rows(i).Item(2), Integer).ToString & " AS ImgDataNo", sFld, "ImgDataNo=" & CType(dtPrintFieldKeyNo.Rows(i).Item(1), String))
                                End Select
                                cmd.CommandText = strPrtImg
                                cmd.ExecuteNonQuery()
                            End If

                        Next i
                        ' When a 10/11/12 item was copied, the first row carrying its new number
                        ' gets an ImgSiki expression built from whichever of the three items are
                        ' mapped.
                        If -1 <> iPPImg10 Then

                            rs = New DataTable
                            strPrtImg = "Select * From PPImg" & sFld & " Where ImgDataNo=" & CType(iPPImg10, String)
                            dattableRee = New OleDb.OleDbDataAdapter(strPrtImg, cnn)
                            dattableRee.Fill(rs)
                            dammcb = New OleDb.OleDbCommandBuilder(dattableRee)
                            If rs.Rows.Count > 0 Then
                                ' iPPImg10, 11 and 12 are recomputed as the F_No of the first list
                                ' item with KeyNo 10, 11 and 12, or -1 when none is mapped.
                                iPPImg10 = -1
                                For i = 0 To MaxCol
                                    If 0 <> CType(dtPrintFieldKeyNo.Rows(i).Item(2).ToString, Integer) Then
                                        strKoP = dtPrintFieldKeyNo.Rows(i).Item(1).ToString
                                        If "10" = strKoP Then
                                            iPPImg10 = CType(dtPrintFieldKeyNo.Rows(i).Item(2), Integer)

                                            Exit For
                                        End If
                                    End If

                                Next i
                                iPPImg11 = -1
                                For i = 0 To MaxCol
                                    If 0 <> CType(dtPrintFieldKeyNo.Rows(i).Item(2).ToString, Integer) Then
                                        strKoP = dtPrintFieldKeyNo.Rows(i).Item(1).ToString
                                        If "11" = strKoP Then
                                            iPPImg11 = CType(dtPrintFieldKeyNo.Rows(i).Item(2), Integer)
                                            Exit For
                                        End If
                                    End If

                                Next i

                                iPPImg12 = -1
                                For i = 0 To MaxCol
                                    If 0 <> CType(dtPrintFieldKeyNo.Rows(i).Item(2).ToString, Integer) Then
                                        strKoP = dtPrintFieldKeyNo.Rows(i).Item(1).ToString
                                        If "12" = strKoP Then
                                            iPPImg12 = CType(dtPrintFieldKeyNo.Rows(i).Item(2), Integer)
                                            Exit For
                                        End If
                                    End If

                                Next i

                                ' With exactly one mapped, ImgSiki is cleared. With two mapped, it
                                ' becomes a fixed prefix plus bracketed three-digit F_Nos joined
                                ' with &, adding a quoted two-space literal when 12 is one of
                                ' them. For example, 10 at F_No 8 and 12 at F_No 12 give
                                ' 0001030特殊[008]&"  "&[012]. With all three mapped, no branch
                                ' matches and ImgSiki stays as copied.
                                If ((-1 <> iPPImg10) And (-1 = iPPImg11) And (-1 = iPPImg12)) Or ((-1 = iPPImg10) And (-1 <> iPPImg11) And (-1 = iPPImg12)) Or ((-1 = iPPImg10) And (-1 = iPPImg11) And (-1 <> iPPImg12)) Then
                                    'いずれか一項目のみ使用時
                                    '----------
                                    rs.Rows(0).Item("ImgSiki") = DBNull.Value

                                ElseIf (-1 <> iPPImg10) And (-1 = iPPImg11) And (-1 <> iPPImg12) Then
                                    '住所１と枠外住所１
                                    rs.Rows(0).Item("ImgSiki") = "0001030特殊[" & iPPImg10.ToString("000") & "]&" & Chr(34) & "  " & Chr(34) & "&[" & iPPImg12.ToString("000") & "]"
                                ElseIf (-1 <> iPPImg10) And (-1 <> iPPImg11) And (-1 = iPPImg12) Then
                                    '住所１と住所2

                                    rs.Rows(0).Item("ImgSiki") = "0001030特殊[" & iPPImg10.ToString("000") & "]&[" & iPPImg11.ToString("000") & "]"

                                ElseIf (-1 = iPPImg10) And (-1 <> iPPImg11) And (-1 <> iPPImg12) Then
                                    '住所2と枠外住所１
                                    '----------
                                    rs.Rows(0).Item("ImgSiki") = "0001030特殊[" & iPPImg11.ToString("000") & "]&" & Chr(34) & "  " & Chr(34) & "&[" & iPPImg12.ToString("000") & "]"
                                End If
                                ' Writes the edited row back through the command builder, which
                                ' relies on the AutoNo key added above.
                                dattableRee.Update(rs)
                            End If
                        End If
                    Next iDou

                    ' If a template database exists in the data folder, its forms are appended
                    ' with FormNo and PFormNo shifted by 100, e.g. template form 2 becomes
                    ' PPImg00102. Their items get the same renumbering.
                    If (BasFile.PF_FILEEXISTS(PD_SYSTEM_SETTING.sDataFolder & "_書式テンプレート.mdb") = True) Then

                        Dim sTbl1, sComa, strParam1, strParam2 As String
                        sTbl1 = ""
                        sComa = ""
                        strParam1 = ""
                        strParam2 = ""
                        dattable = New OleDb.OleDbDataAdapter("Select * From PPTable", cnn)
                        dttable = New DataTable
                        dattable.Fill(dttable)
                        MaxRow = dttable.Columns.Count - 1
                        ' Column names from index 2 on form the shared column list for the INSERT,
                        ' and FormNo is supplied separately as FormNo + 100.
                        For iCol = 2 To MaxRow


                            sTbl1 = sTbl1 & IIf(sTbl1 = "", "", ",").ToString() & dttable.Columns(iCol).ColumnName
                        Next iCol
                        dttable.Dispose()
                        dattable.Dispose()
                        sSql = "INSERT INTO PPTable ( FormNo, " & sTbl1 & " )  SELECT FormNo+100, " & sTbl1 & " FROM PPTable In '" & PD_SYSTEM_SETTING.sDataFolder & "_書式テンプレート.mdb'"

                        cmd.CommandText = sSql
                        cmd.ExecuteNonQuery()
                        sSql = "SELECT * INTO PPPrinter FROM PPPrinter In '" & PD_SYSTEM_SETTING.sDataFolder & "_書式テンプレート.mdb'"
                        sTbl1 = ""
                        dattable = New OleDb.OleDbDataAdapter("Select * From PPPrinter", cnn)
                        dttable = New DataTable
                        dattable.Fill(dttable)
                        MaxRow = dttable.Columns.Count - 1
                        For iCol = 2 To MaxRow


                            sTbl1 = sTbl1 & IIf(sTbl1 = "", "", ",").ToString() & dttable.Columns(iCol).ColumnName
                        Next iCol
                        dttable.Dispose()
                        dattable.Dispose()
                        sSql = "INSERT INTO PPPrinter (PFormNo, " & sTbl1 & ") SELECT PFormNo+100, " & sTbl1 & " FROM PPPrinter In '" & PD_SYSTEM_SETTING.sDataFolder & "_書式テンプレート.mdb'"
                        cmd.CommandText = sSql
                        cmd.ExecuteNonQuery()

                        ' Selects every form numbered above 100, which includes the forms just
                        ' added from the template.
                        sSql = "SELECT * FROM PPTable Where FormNo > 100 Order By FormNo"
                        dattable = New OleDb.OleDbDataAdapter(sSql, cnn)
                        dttable = New DataTable
                        dattable.Fill(dttable)
                        MaxRow = dttable.Rows.Count - 1
                        ' Same insert template as before, but reading from the template database.
                        StrSQL2 = "INSERT INTO PPImg{0} ( ImgSect, ImgTop, ImgLeft, ImgHeight, ImgWidth, ImgFontName, ImgFontSize, ImgType, ImgDataNo, ImgLine, ImgAlign, ImgHenpei, ImgKakudo, ImgBold, ImgText, ImgColor, ImgPich, ImgHuka, ImgSiki, ImgBarType, ImgBarHeight, ImgBarElementWidth, ImgBarBlackRatio, ImgBarWidth, ImgBarBarRatio, ImgBarCharGap, ImgBarRotate, ImgBarCheckSet, ImgBarMessageSet, ImgBarCharHeight, ImgBarCharWidth, ImgBamsft, ImgBarCode128Start, ImgBarItfShowBearer, ImgBarNw7Checksum, ImgBarFlatHeight, ImgBarStartStop, ImgBarYubinPoint, ImgBarQRModel, ImgBarQRVersion, ImgBarQRLevel, ImgBarQRMask, ImgFormat, ImgItalic, ImgUnderL, ImgStrike, ImgBmpFile, ImgBmpHeight, ImgBmpWidth, ImgAutoSet, ImgAutoWidth, ImgAutoLines, ImgAutoBegin, ImgGraphicType, ImgGraphicFill, ImgGraphicLine, ImgGraphicColor, ImgGraphicSlope, ImgZOrder, ImgLock, ImgTransparent )  SELECT ImgSect, ImgTop, ImgLeft, ImgHeight, ImgWidth, ImgFontName, ImgFontSize, ImgType, {1}, ImgLine, ImgAlign, ImgHenpei, ImgKakudo, ImgBold, ImgText, ImgColor, ImgPich, ImgHuka, ImgSiki, ImgBarType, ImgBarHeight, ImgBarElementWidth, ImgBarBlackRatio, ImgBarWidth, ImgBarBarRatio, ImgBarCharGap, ImgBarRotate, ImgBarCheckSet, ImgBarMessageSet, ImgBarCharHeight, ImgBarCharWidth, ImgBamsft, ImgBarCode128Start, ImgBarItfShowBearer, ImgBarNw7Checksum, ImgBarFlatHeight, ImgBarStartStop, ImgBarYubinPoint, ImgBarQRModel, ImgBarQRVersion, ImgBarQRLevel, ImgBarQRMask, ImgFormat, ImgItalic, ImgUnderL, ImgStrike, ImgBmpFile, ImgBmpHeight, ImgBmpWidth, ImgAutoSet, ImgAutoWidth, ImgAutoLines, ImgAutoBegin, ImgGraphicType, ImgGraphicFill, ImgGraphicLine, ImgGraphicColor, ImgGraphicSlope, ImgZOrder, ImgLock, ImgTransparent FROM PPImg{2} In '" & PD_SYSTEM_SETTING.sDataFolder & "_書式テンプレート.mdb' Where {3}"
                        For iDou = 0 To MaxRow
                            sFld = CType(dttable.Rows(iDou).Item("FormNo"), Int16).ToString("00000")
                            ' sTbl is the template's original form suffix, 100 lower than the new
                            ' one.
                            sTbl = CType(dttable.Rows(iDou).Item("FormNo") - 100, Int16).ToString("00000")

                            cmd.CommandText = "SELECT * INTO PPImg" & sFld & " FROM PPImg" & sTbl & " In '" & PD_SYSTEM_SETTING.sDataFolder & "_書式テンプレート.mdb' Where AutoNo Is Null"
                            cmd.ExecuteNonQuery()
                            cmd.CommandText = "ALTER TABLE PPImg" & sFld & " ADD CONSTRAINT AutoNo PRIMARY KEY(AutoNo)"
                            cmd.ExecuteNonQuery()

                            ' Template forms also keep ImgType 11 items unchanged, in addition to
                            ' 0 and 7.
                            cmd.CommandText = String.Format(StrSQL2, sFld, "ImgDataNo", sTbl, "ImgType=0 Or ImgType=7 Or ImgType=11")
                            cmd.ExecuteNonQuery()
                            iPPImg10 = -1
                            ' Renumbering by KeyNo follows the same rules as for the mail-file
                            ' forms.
                            For i = 0 To MaxCol
                                If 0 <> CType(dtPrintFieldKeyNo.Rows(i).Item(2).ToString, Integer) Then
                                    strKoP = dtPrintFieldKeyNo.Rows(i).Item(1).ToString
                                    Select Case strKoP
                                        Case "10", "11", "12"
                                            If -1 = iPPImg10 Then
                                                iPPImg10 = CType(dtPrintFieldKeyNo.Rows(i).Item(2), Integer)
                                                strPrtImg = String.Format(StrSQL2, sFld, CType(dtPrintFieldKeyNo.Rows(i).Item(2), Integer).ToString & " AS ImgDataNo", sTbl, "ImgDataNo=10")
                                            Else
                                                Continue For
                                            End If
                                        Case "15"    '郵便番号
                                            cmd.CommandText = String.Format(StrSQL2, sFld, CType(dtPrintFieldKeyNo.Rows(i).Item(2), Integer).ToString & " AS ImgDataNo", sTbl, "ImgDataNo=3")
                                            cmd.ExecuteNonQuery()
                                            strPrtImg = String.Format(StrSQL2, sFld, (CType(dtPrintFieldKeyNo.Rows(i).Item(2), Integer) + 1).ToString & " AS ImgDataNo", sTbl, "ImgDataNo=4")
                                        Case "16"    'ハイフンありの郵便番号
                                            cmd.CommandText = String.Format(StrSQL2, sFld, CType(dtPrintFieldKeyNo.Rows(i).Item(2), Integer).ToString & " AS ImgDataNo", sTbl, "ImgDataNo=3")
                                            cmd.ExecuteNonQuery()
                                            cmd.CommandText = String.Format(StrSQL2, sFld, (CType(dtPrintFieldKeyNo.Rows(i).Item(2), Integer) + 1).ToString & " AS ImgDataNo", sTbl, "ImgDataNo=4")
                                            cmd.ExecuteNonQuery()
                                            strPrtImg = String.Format(StrSQL2, sFld, (CType(dtPrintFieldKeyNo.Rows(i).Item(2), Integer) + 2).ToString & " AS ImgDataNo", sTbl, "ImgDataNo=5")

                                        Case Else

                                            strPrtImg = String.Format(StrSQL2, sFld, CType(dtPrintFieldKeyNo.Rows(i).Item(2), Integer).ToString & " AS ImgDataNo", sTbl, "ImgDataNo=" & CType(dtPrintFieldKeyNo.Rows(i).Item(1), String))
                                    End Select

                                    cmd.CommandText = strPrtImg
                                    cmd.ExecuteNonQuery()
                                End If

                            Next i

                            ' Same ImgSiki rules as for the mail-file forms.
                            If -1 <> iPPImg10 Then
                                rs = New DataTable
                                strPrtImg = "Select * From PPImg" & sFld & " Where ImgDataNo=" & CType(iPPImg10, String)
                                dattableRee = New OleDb.OleDbDataAdapter(strPrtImg, cnn)
                                dattableRee.Fill(rs)
                                dammcb = New OleDb.OleDbCommandBuilder(dattableRee)
                                If rs.Rows.Count > 0 Then
                                    iPPImg10 = -1
                                    For i = 0 To MaxCol
                                        If 0 <> CType(dtPrintFieldKeyNo.Rows(i).Item(2).ToString, Integer) Then
                                            strKoP = dtPrintFieldKeyNo.Rows(i).Item(1).ToString
                                            If "10" = strKoP Then
                                                iPPImg10 = CType(dtPrintFieldKeyNo.Rows(i).Item(2), Integer)
                                                Exit For
                                            End If
                                        End If

                                    Next i
                                    iPPImg11 = -1
                                    For i = 0 To MaxCol
                                        If 0 <> CType(dtPrintFieldKeyNo.Rows(i).Item(2).ToString, Integer) Then
                                            strKoP = dtPrintFieldKeyNo.Rows(i).Item(1).ToString
                                            If "11" = strKoP Then
                                                iPPImg11 = CType(dtPrintFieldKeyNo.Rows(i).Item(2), Integer)
                                                Exit For
                                            End If
                                        End If

                                    Next i
                                    iPPImg12 = -1
                                    For i = 0 To MaxCol
                                        If 0 <> CType(dtPrintFieldKeyNo.Rows(i).Item(2).ToString, Integer) Then
                                            strKoP = dtPrintFieldKeyNo.Rows(i).Item(1).ToString
                                            If "12" = strKoP Then
                                                iPPImg12 = CType(dtPrintFieldKeyNo.Rows(i).Item(2), Integer)
                                                Exit For
                                            End If
                                        End If

                                    Next i
                                    If ((-1 <> iPPImg10) And (-1 = iPPImg11) And (-1 = iPPImg12)) Or ((-1 = iPPImg10) And (-1 <> iPPImg11) And (-1 = iPPImg12)) Or ((-1 = iPPImg10) And (-1 = iPPImg11) And (-1 <> iPPImg12)) Then
                                        'いずれか一項目のみ使用時
                                        '----------
                                        rs.Rows(0).Item("ImgSiki") = DBNull.Value

                                    ElseIf (-1 <> iPPImg10) And (-1 = iPPImg11) And (-1 <> iPPImg12) Then
                                        '住所１と枠外住所１
                                        rs.Rows(0).Item("ImgSiki") = "0001030特殊[" & iPPImg10.ToString("000") & "]&" & Chr(34) & "  " & Chr(34) & "&[" & iPPImg12.ToString("000") & "]"
                                    ElseIf (-1 <> iPPImg10) And (-1 <> iPPImg11) And (-1 = iPPImg12) Then
                                        '住所１と住所2
                                        rs.Rows(0).Item("ImgSiki") = "0001030特殊[" & iPPImg10.ToString("000") & "]&[" & iPPImg11.ToString("000") & "]"

                                    ElseIf (-1 = iPPImg10) And (-1 <> iPPImg11) And (-1 <> iPPImg12) Then
                                        '住所2と枠外住所１
                                        '----------
                                        rs.Rows(0).Item("ImgSiki") = "0001030特殊[" & iPPImg11.ToString("000") & "]&" & Chr(34) & "  " & Chr(34) & "&[" & iPPImg12.ToString("000") & "]"

                                    End If

                                    dattableRee.Update(rs)
                                End If
                            End If

                        Next iDou
                    End If
                    'プリンタ名設定
                    Dim prPrint As New PrintDocument
                    ' Takes the printer name from a new PrintDocument's settings and writes it
                    ' into every PPPrinter row.
                    strPrtImg = prPrint.PrinterSettings.PrinterName.ToString
                    prPrint.Dispose()

                    If Nothing <> strPrtImg Then
                        sSql = "SELECT * FROM PPPrinter Order By PFormNo"
                        dattable = New OleDbDataAdapter(sSql, cnn)

                        dttable = New DataTable
                        dattable.Fill(dttable)
                        MaxRow = dttable.Rows.Count - 1

                        For iCol = 0 To MaxRow
                            dttable.Rows(iCol).Item("PrinterName") = strPrtImg

                        Next



                        dttable.Rows(0).EndEdit()
                        ' The command builder on this SELECT uses PPPrinter's ID key to build the
                        ' UPDATE statements.
                        dammcb = New OleDb.OleDbCommandBuilder(dattable)
                        dattable.Update(dttable)
                        dammcb.Dispose()
                    End If

                Catch ex As Exception
                    ' Any failure in the form copy shows the FormCopyErr message, closes the
                    ' connection and deletes the new database, ignoring delete errors. It then
                    ' cancels, so the mask-list append and sMdbName assignment below never run for
                    ' it.
                    PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "dRDropFieldSet", "MsgBox" & PF_XMLSTRING_INDEX("FormCopyErr"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                    cmd.Dispose()
                    cnn.Close()
                    Try
                        System.IO.File.Delete(PD_SYSTEM_SETTING.sDataFolder & CustomMDBNAME & ".mdb")
                    Catch
                    End Try
                    DialogResult = Windows.Forms.DialogResult.Cancel
                    GoTo SretEnd

                End Try


            End If
        End If

        '--------------------------------------------
        'データ設定ファイルの作成
        '--------------------------------------------

        StrSQL = "CREATE TABLE SWDropSetting (" & "AutoNo INTEGER IDENTITY(1,1) PRIMARY KEY"
        ' SWDropSetting gets one column per dt column, named as in dt: Boolean becomes Bit default
        ' 0, Int32 becomes Integer default 0, and any other type becomes NVARCHAR(255) NULL. The
        ' names go into the DDL unquoted, so they have to be valid Access column names.
        MaxCol = dt.Columns.Count - 1
        For iNum = 0 To MaxCol
            StrSQL = StrSQL & ", " & dt.Columns(iNum).ColumnName
            Dim strDataType As String = dt.Columns(iNum).DataType.ToString
            Select Case strDataType
                Case "System.Boolean"
                    StrSQL = StrSQL & " Bit Default 0"
                Case "System.Int32"
                    StrSQL = StrSQL & " Integer Default 0"
                Case Else
                    StrSQL = StrSQL & " NvarChar(255) Null"
            End Select
        Next
        cmd.CommandText = StrSQL & ")"
        cmd.ExecuteNonQuery()

        StrSQL = "SELECT * FROM SWDropSetting"
        Dim adapter As New OleDb.OleDbDataAdapter(StrSQL, cnn)
        Dim tbl As DataTable

        tbl = New DataTable
        adapter.Fill(tbl)

        MaxRow = dt.Rows.Count - 1
        ' Copies every dt row into SWDropSetting by column name, so the saved settings match those
        ' used to build the tables. The AutoNo key lets the command builder generate the INSERTs.
        For iNum = 0 To MaxRow
            tbl.Rows.Add(tbl.NewRow)
            For i = 0 To dt.Columns.Count - 1
                tbl.Rows(iNum).Item(dt.Columns(i).ColumnName) = dt.Rows(iNum).Item(i)
            Next
        Next
        tbl.Rows(tbl.Rows.Count - 1).EndEdit()
        Dim cb2 As OleDb.OleDbCommandBuilder
        cb2 = New OleDb.OleDbCommandBuilder(adapter)
        adapter.Update(tbl)
        cb2.Dispose()

        ' Appends the new database name as one Shift-JIS line to _MaskList.Ap; AppendAllText
        ' creates the file if it is missing.
        Dim strFileNam As String = PD_SYSTEM_SETTING.sDataFolder & "_MaskList.Ap"
        Dim enc As System.Text.Encoding = System.Text.Encoding.GetEncoding("shift_jis")
        System.IO.File.AppendAllText(strFileNam, CustomMDBNAME & vbCrLf, enc)
        cnn.Close()
        cmd.Dispose()

        ' sMdbName is set only on the successful path, after the mask list is updated.
        PD_SYSTEM_SETTING.sMdbName = CustomMDBNAME
        DialogResult = Windows.Forms.DialogResult.OK

' Every path ends here: the form closes and is disposed with whatever DialogResult was set.
SretEnd:
        Close()
        MyBase.Dispose()
    End Sub
End Class
