' Helpers for OLE DB work that answer existence questions and run one-off SQL. They check whether
' a table appears in a connection's schema, whether a table has a primary key, and whether a
' column exists in a query result, a DataTable or a DataRow. Most functions pick one of the shared
' connection and command pairs with a small selector: 0 (or anything not listed) is
' PD_connection_DATA, 1 is PD_connection_WORK, 2 is PDCONNECTION_HOJYO, and 3 is either a
' caller-supplied connection or the PDCONNECTION_POST pair. With OpenClose False, a function opens
' a closed connection and closes it when done; with True, the caller must already have it open and
' it is left open. Errors end in a message box or in a quiet False, "", -1 or Nothing, depending
' on the function.
Imports System.Data.OleDb
Module basOledb

    ''' <summary>
    ''' Does not open setConnection, and GetOleDbSchemaTable needs an open connection, so the caller
    ''' must open it first; a closed connection lands in the error handler, which shows the message
    ''' and returns False.
    ''' </summary>
    Public Function PF_SETMDB_TABLEEXISTS(ByVal Be_Tbl As String, ByVal setConnection As OleDbConnection) As Boolean

        ' **************************************************
        ' * テーブルの存在チェック 2022.04.18
        ' **************************************************

        On Error GoTo Exit_Sub

        ' --データテーブル
        Dim PD_TBL_WORK As New DataTable
        Dim PD_VW_TABLE As New DataView

        ' Schema restrictions are ordered catalog, schema, table name, table type; only the type
        ' is set, so every base table comes back and views and system tables are left out.
        PD_TBL_WORK = setConnection.GetOleDbSchemaTable(OleDb.OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, "TABLE"})
        PD_VW_TABLE = PD_TBL_WORK.DefaultView     'データテーブルの内容をデータビューに

        With PD_VW_TABLE
            ' The name is placed between single quotes in a DataView filter expression, so a name
            ' that itself contains a quote makes the expression invalid and ends in the error
            ' handler instead of a plain False.
            .RowFilter = "Table_Name='" & Be_Tbl & "'"
            '見つかった行の数を取得して確認する
            If .Count = 0 Then
                PF_SETMDB_TABLEEXISTS = False
            Else
                PF_SETMDB_TABLEEXISTS = True
            End If
        End With

        ' Reached only on success; the error path jumps past it to Exit_Function, so the view is
        ' disposed only when no error occurred.
        PD_VW_TABLE.Dispose()
Exit_Function:
        PD_TBL_WORK.Dispose()
        Exit Function

Exit_Sub:
        ' Every failure, whether from the schema read or the filter, is shown to the user before
        ' False is returned.
        MsgBox(Err.Description)

        PF_SETMDB_TABLEEXISTS = False
        GoTo Exit_Function
    End Function

    ''' <summary>
    ''' Checks up to ten table names against a single schema read. No_Mdb 1 uses
    ''' PD_connection_WORK, 2 uses PDCONNECTION_HOJYO, and any other value uses
    ''' PD_connection_DATA. Names must be packed from Be_Tbl0 onward.
    ''' </summary>
    Public Sub PF_TABLEEXISTSFOR(ByVal No_Mdb As Integer, _
                        Optional ByVal Be_Tbl0 As String = "", Optional ByRef Be_Ret0 As Boolean = False, _
                        Optional ByVal Be_Tbl1 As String = "", Optional ByRef Be_Ret1 As Boolean = False, _
                        Optional ByVal Be_Tbl2 As String = "", Optional ByRef Be_Ret2 As Boolean = False, _
                        Optional ByVal Be_Tbl3 As String = "", Optional ByRef Be_Ret3 As Boolean = False, _
                        Optional ByVal Be_Tbl4 As String = "", Optional ByRef Be_Ret4 As Boolean = False, _
                        Optional ByVal Be_Tbl5 As String = "", Optional ByRef Be_Ret5 As Boolean = False, _
                        Optional ByVal Be_Tbl6 As String = "", Optional ByRef Be_Ret6 As Boolean = False, _
                        Optional ByVal Be_Tbl7 As String = "", Optional ByRef Be_Ret7 As Boolean = False, _
                        Optional ByVal Be_Tbl8 As String = "", Optional ByRef Be_Ret8 As Boolean = False, _
                        Optional ByVal Be_Tbl9 As String = "", Optional ByRef Be_Ret9 As Boolean = False)

        ' **************************************************
        ' * テーブルの存在チェック 2020.08.11
        ' **************************************************

        On Error GoTo Exit_Sub

        ' Filled once from the chosen connection, then scanned once per requested name, so up to
        ' ten names cost a single schema round trip.
        Dim PD_TBL_WORK As New DataTable
        Select Case No_Mdb
            Case 1
                ' An empty connection string leaves at once without touching any Be_Ret flag, so
                ' every flag keeps the value the caller passed in.
                If "" = PD_connection_WORK.ConnectionString Then Exit Sub
                If ConnectionState.Closed = PD_connection_WORK.State Then PD_connection_WORK.Open()
                PD_TBL_WORK = PD_connection_WORK.GetOleDbSchemaTable(OleDb.OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, "TABLE"})
                PD_connection_WORK.Close()
            Case 2
                If "" = PDCONNECTION_HOJYO.ConnectionString Then Exit Sub
                If ConnectionState.Closed = PDCONNECTION_HOJYO.State Then PDCONNECTION_HOJYO.Open()
                PD_TBL_WORK = PDCONNECTION_HOJYO.GetOleDbSchemaTable(OleDb.OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, "TABLE"})
                PDCONNECTION_HOJYO.Close()
            Case Else
                If "" = PD_connection_DATA.ConnectionString Then Exit Sub
                If ConnectionState.Closed = PD_connection_DATA.State Then PD_connection_DATA.Open()
                ' Unlike cases 1 and 2, this branch leaves PD_connection_DATA open after
                ' reading the schema.
                PD_TBL_WORK = PD_connection_DATA.GetOleDbSchemaTable(OleDb.OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, "TABLE"})
        End Select

        ' Be_Tbl0 is always scanned, even when it is empty. The flags are only ever set to True
        ' and never reset, so the caller must pass each Be_Ret variable in as False to get a
        ' correct answer.
        For i As Integer = 0 To PD_TBL_WORK.Rows.Count - 1
            If PD_TBL_WORK.Rows(i)("Table_Name").ToString = Be_Tbl0 Then
                Be_Ret0 = True
                Exit For
            End If
        Next

        '戻り値が必要な場合に設定する
        If "" = Be_Tbl1 Then GoTo Exit_Function
        For i As Integer = 0 To PD_TBL_WORK.Rows.Count - 1
            If PD_TBL_WORK.Rows(i)("Table_Name").ToString = Be_Tbl1 Then
                Be_Ret1 = True
                Exit For
            End If
        Next

        If "" = Be_Tbl2 Then GoTo Exit_Function
        For i As Integer = 0 To PD_TBL_WORK.Rows.Count - 1
            If PD_TBL_WORK.Rows(i)("Table_Name").ToString = Be_Tbl2 Then
                Be_Ret2 = True
                Exit For
            End If
        Next

        If "" = Be_Tbl3 Then GoTo Exit_Function
        For i As Integer = 0 To PD_TBL_WORK.Rows.Count - 1
            If PD_TBL_WORK.Rows(i)("Table_Name").ToString = Be_Tbl3 Then
                Be_Ret3 = True
                Exit For
            End If
        Next

        If "" = Be_Tbl4 Then GoTo Exit_Function
        For i As Integer = 0 To PD_TBL_WORK.Rows.Count - 1
            If PD_TBL_WORK.Rows(i)("Table_Name").ToString = Be_Tbl4 Then
                Be_Ret4 = True
                Exit For
            End If
        Next

        If "" = Be_Tbl5 Then GoTo Exit_Function
        For i As Integer = 0 To PD_TBL_WORK.Rows.Count - 1
            If PD_TBL_WORK.Rows(i)("Table_Name").ToString = Be_Tbl5 Then
                Be_Ret5 = True
                Exit For
            End If
        Next

        If "" = Be_Tbl6 Then GoTo Exit_Function
        For i As Integer = 0 To PD_TBL_WORK.Rows.Count - 1
            If PD_TBL_WORK.Rows(i)("Table_Name").ToString = Be_Tbl6 Then
                Be_Ret6 = True
                Exit For
            End If
        Next

        If "" = Be_Tbl7 Then GoTo Exit_Function
        For i As Integer = 0 To PD_TBL_WORK.Rows.Count - 1
            If PD_TBL_WORK.Rows(i)("Table_Name").ToString = Be_Tbl7 Then
                Be_Ret7 = True
                Exit For
            End If
        Next

        If "" = Be_Tbl8 Then GoTo Exit_Function
        For i As Integer = 0 To PD_TBL_WORK.Rows.Count - 1
            If PD_TBL_WORK.Rows(i)("Table_Name").ToString = Be_Tbl8 Then
                Be_Ret8 = True
                Exit For
            End If
        Next

        If "" = Be_Tbl9 Then GoTo Exit_Function
        For i As Integer = 0 To PD_TBL_WORK.Rows.Count - 1
            If PD_TBL_WORK.Rows(i)("Table_Name").ToString = Be_Tbl9 Then
                Be_Ret9 = True
                Exit For
            End If
        Next

' Shared exit for the normal path and the error path, so the schema table is disposed either way.
Exit_Function:
        PD_TBL_WORK.Dispose()
        Exit Sub

Exit_Sub:
        ' Resume Next keeps a failing Close from re-entering this handler. Selector 0 closes the
        ' DATA connection, while 1 and 2 close the connection that hangs off the WORK and HOJYO
        ' commands.
        On Error Resume Next
        Select Case No_Mdb
            Case 0
                PD_connection_DATA.Close()
            Case 1
                PD_command_WORK.Connection.Close()
            Case 2
                PDCOMMAND_HOJYO.Connection.Close()
        End Select
        GoTo Exit_Function
    End Sub

    ''' <summary>
    ''' No_Mdb 3 uses con, which must be passed in for that case; with the default Nothing, reading
    ''' its ConnectionString throws, the error handler runs and the function returns False.
    ''' </summary>
    Public Function PF_TABLEEXISTS(ByVal Be_Tbl As String, Optional ByVal No_Mdb As Integer = 0, Optional ByVal con As OleDbConnection = Nothing, Optional ByVal OpenClose As Boolean = False) As Boolean

        ' **************************************************
        ' * テーブルの存在チェック 2019.02.22
        ' **************************************************

        On Error GoTo Exit_Sub

        Dim PD_TBL_WORK As New DataTable
        Dim PD_VW_TABLE As New DataView

        Select Case No_Mdb
            Case 1
                If "" = PD_connection_WORK.ConnectionString Then Return False
                ' OpenClose False makes this function own the open and close. True means it reads
                ' the schema through the connection as it stands, so the caller must already have
                ' it open and must close it later.
                If OpenClose = False Then
                    If ConnectionState.Closed = PD_connection_WORK.State Then PD_connection_WORK.Open()
                    PD_TBL_WORK = PD_connection_WORK.GetOleDbSchemaTable(OleDb.OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, "TABLE"})
                    PD_connection_WORK.Close()
                Else
                    PD_TBL_WORK = PD_connection_WORK.GetOleDbSchemaTable(OleDb.OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, "TABLE"})
                End If
            Case 2
                If "" = PDCONNECTION_HOJYO.ConnectionString Then Return False
                If OpenClose = False Then
                    If ConnectionState.Closed = PDCONNECTION_HOJYO.State Then PDCONNECTION_HOJYO.Open()
                    PD_TBL_WORK = PDCONNECTION_HOJYO.GetOleDbSchemaTable(OleDb.OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, "TABLE"})
                    PDCONNECTION_HOJYO.Close()
                Else
                    PD_TBL_WORK = PDCONNECTION_HOJYO.GetOleDbSchemaTable(OleDb.OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, "TABLE"})
                End If
            Case 3
                If "" = con.ConnectionString Then Return False
                If OpenClose = False Then
                    If ConnectionState.Closed = con.State Then con.Open()
                    PD_TBL_WORK = con.GetOleDbSchemaTable(OleDb.OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, "TABLE"})
                    con.Close()
                Else
                    PD_TBL_WORK = con.GetOleDbSchemaTable(OleDb.OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, "TABLE"})
                End If
            Case Else
                If "" = PD_connection_DATA.ConnectionString Then Return False
                If OpenClose = False Then
                    If ConnectionState.Closed = PD_connection_DATA.State Then PD_connection_DATA.Open()
                    PD_TBL_WORK = PD_connection_DATA.GetOleDbSchemaTable(OleDb.OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, "TABLE"})
                    PD_connection_DATA.Close()
                Else
                    PD_TBL_WORK = PD_connection_DATA.GetOleDbSchemaTable(OleDb.OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, "TABLE"})
                End If
        End Select

        PD_VW_TABLE = PD_TBL_WORK.DefaultView     'データテーブルの内容をデータビューに

        With PD_VW_TABLE
            ' Same filter as PF_SETMDB_TABLEEXISTS, but the schema comes from the connection
            ' chosen by No_Mdb rather than from a caller-supplied one.
            .RowFilter = "Table_Name='" & Be_Tbl & "'"
            '見つかった行の数を取得して確認する
            If .Count = 0 Then
                PF_TABLEEXISTS = False
            Else
                PF_TABLEEXISTS = True
            End If
        End With

        PD_VW_TABLE.Dispose()
Exit_Function:
        PD_TBL_WORK.Dispose()
        Exit Function

Exit_Sub:
        ' Unlike PF_SETMDB_TABLEEXISTS, no message is shown. The result was never assigned on this
        ' path, so it stays False. No_Mdb 3 has no branch here, so the caller's con is left in
        ' whatever state the error found it.
        On Error Resume Next
        Select Case No_Mdb
            Case 0
                PD_connection_DATA.Close()
            Case 1
                PD_command_WORK.Connection.Close()
            Case 2
                PDCOMMAND_HOJYO.Connection.Close()
        End Select

        GoTo Exit_Function
    End Function

    ''' <summary>
    ''' No error handling: a failing query, a missing table or a SETMDB other than 0 to 2 raises to
    ''' the caller. For values other than 0 to 2, the empty adapter made below has no select
    ''' command, so Fill throws.
    ''' </summary>
    Public Function PF_TABLE_PRIMARY(ByVal SETTABLENAME As String, Optional ByVal SETMDB As Byte = 0) As Boolean

        ' **************************************************
        ' * 該当テーブルに主キーが設定されているのかチェック 2020.08.12
        ' * 引数：SETTABLENAME テーブル名
        ' * 　　：SETMDB 0:EXCEL明細テーブル
        ' **************************************************

        Dim PD_SQL As String
        Dim PD_ADP As OleDbDataAdapter
        Dim PD_TBL_CHECK As New DataTable

        ' The whole table is selected only so Fill can pick up key information. Every row is
        ' loaded as well, so a large table costs a full read.
        PD_SQL = "Select * From " & SETTABLENAME
        PD_ADP = New OleDbDataAdapter()

        Select Case SETMDB
            Case 0
                PD_ADP = New OleDbDataAdapter(PD_SQL, PD_connection_DATA)
            Case 1
                PD_ADP = New OleDbDataAdapter(PD_SQL, PD_connection_WORK)
            Case 2
                PD_ADP = New OleDbDataAdapter(PD_SQL, PDCONNECTION_HOJYO)
        End Select

        ' AddWithKey makes Fill read the key columns from the provider and set PrimaryKey on the
        ' DataTable. Without it PrimaryKey would always be empty and the function would always
        ' return False.
        PD_ADP.MissingSchemaAction = MissingSchemaAction.AddWithKey
        ' Fill opens a closed connection and closes it again afterwards, so no Open or Close is
        ' needed around it.
        PD_ADP.Fill(PD_TBL_CHECK)

        If 0 = PD_TBL_CHECK.PrimaryKey.Length Then
            Return False
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Reads the whole table and then looks for the column name among the columns it returns. Any
    ''' error, such as a missing table, a bad name or con left as Nothing for SETMDB 3, returns
    ''' False.
    ''' </summary>
    Public Function PF_TABLE_FIELDCHECK(ByVal SETTABLENAME As String, ByVal SETFIELDNAME As String, Optional ByVal SETMDB As Byte = 0, Optional ByVal con As OleDbConnection = Nothing) As Boolean
        ' **************************************************
        ' * テーブル内にフィールドが存在するのか 2020.08.13
        ' * 引数：SETTABLENAME テーブル名
        ' * 　　：SETFIELDNAME フィールド名
        ' * 　　：SETMDB 0:設定CFG  1:編集中テーブルデータベース
        ' **************************************************

        Dim PD_TBL_INSPECTION As New DataTable
        Dim PD_ADP As New OleDbDataAdapter
        Dim PD_RET As Boolean = False
        Try
            Select Case SETMDB
                Case 0
                    PD_ADP = New OleDbDataAdapter("Select * From " & SETTABLENAME, PD_connection_DATA)
                Case 1
                    PD_ADP = New OleDbDataAdapter("Select * From " & SETTABLENAME, PD_connection_WORK)
                Case 2
                    PD_ADP = New OleDbDataAdapter("Select * From " & SETTABLENAME, PDCONNECTION_HOJYO)
                Case 3
                    If "" = con.ConnectionString Then
                        Return False
                    Else
                        PD_ADP = New OleDbDataAdapter("Select * From " & SETTABLENAME, con)
                    End If
                Case Else
                    Return False
            End Select
            ' The disposals below run only on success; the Catch returns False without disposing
            ' the table or the adapter.
            PD_ADP.Fill(PD_TBL_INSPECTION)
            PD_RET = PD_TBL_INSPECTION.Columns.Contains(SETFIELDNAME)
            PD_TBL_INSPECTION.Dispose()
            PD_ADP.Dispose()
            Return PD_RET
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Function PF_DATATABLE_FIELDCHECK(ByVal SETFIELDNAME As String, ByVal SETDATATABLE As Data.DataTable) As Boolean
        ' **************************************************
        ' * DataTable内にフィールドが存在するのか 2020.09.04
        ' * 引数：SETFIELDNAME フィールド名
        ' * 　　：SETDATATABLEデータテーブル
        ' **************************************************

        Try
            ' A null SETDATATABLE throws here, and the Catch turns that into False.
            If SETDATATABLE.Columns.Contains(SETFIELDNAME) Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try

    End Function

    Public Function PF_DATAROWS_FIELDCHECK(ByVal SETFIELDNAME As String, ByVal SETDATAROW As Data.DataRow) As Boolean
        ' **************************************************
        ' * DataRow内にフィールドが存在するのか 2020.09.04
        ' * 引数：SETFIELDNAME フィールド名
        ' * 　　：SETDATAROW データロー
        ' **************************************************

        Try
            ' The row's owning table holds the column list, so a row detached from a table or a
            ' null row throws and is reported as False.
            If SETDATAROW.Table.Columns.Contains(SETFIELDNAME) Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try

    End Function

    Public Function PF_EXECUTENONQUERY(ByVal prSql As String, Optional ByVal prData As Byte = 0, Optional ByVal OpenClose As Boolean = False) As Integer
        On Error GoTo Exit_Sub

        ' -1 is returned for an unknown selector and for a failure inside ExecuteNonQuery.
        ' Otherwise the value is the provider's affected-row count, which is -1 for statements
        ' that change no rows.
        PF_EXECUTENONQUERY = -1

        Select Case prData
            Case 0
                ' The command's CommandText is overwritten on each call, so SQL set earlier on the
                ' shared command is lost.
                If OpenClose = False Then
                    If ConnectionState.Closed = PD_connection_DATA.State Then PD_connection_DATA.Open()
                    PD_command_DATA.CommandText = prSql
                    PF_EXECUTENONQUERY = PD_command_DATA.ExecuteNonQuery()
                    PD_connection_DATA.Close()
                Else
                    PD_command_DATA.CommandText = prSql
                    PF_EXECUTENONQUERY = PD_command_DATA.ExecuteNonQuery()
                End If
            Case 1
                If OpenClose = False Then
                    If ConnectionState.Closed = PD_connection_WORK.State Then PD_connection_WORK.Open()
                    PD_command_WORK.CommandText = prSql
                    PF_EXECUTENONQUERY = PD_command_WORK.ExecuteNonQuery()
                    PD_connection_WORK.Close()
                Else
                    PD_command_WORK.CommandText = prSql
                    PF_EXECUTENONQUERY = PD_command_WORK.ExecuteNonQuery()
                End If
            Case 2
                If OpenClose = False Then
                    If ConnectionState.Closed = PDCONNECTION_HOJYO.State Then PDCONNECTION_HOJYO.Open()
                    PDCOMMAND_HOJYO.CommandText = prSql
                    PF_EXECUTENONQUERY = PDCOMMAND_HOJYO.ExecuteNonQuery()
                    PDCONNECTION_HOJYO.Close()
                Else
                    PDCOMMAND_HOJYO.CommandText = prSql
                    PF_EXECUTENONQUERY = PDCOMMAND_HOJYO.ExecuteNonQuery()
                End If
            Case Else
                Return -1
        End Select

        Exit Function

Exit_Sub:
        ' If the error came from Close after a successful execute, the row count assigned earlier
        ' is still the return value; otherwise it is the -1 set at the start.
        MsgBox(Err.Description, , "楽送")

        ' With OpenClose True the connection belongs to the caller, so it is left open even after
        ' an error.
        If OpenClose = True Then Exit Function

        Select Case prData
            Case 0
                If ConnectionState.Open = PD_connection_DATA.State Then
                    PD_connection_DATA.Close()
                End If
            Case 1
                If ConnectionState.Open = PD_connection_WORK.State Then
                    PD_connection_WORK.Close()
                End If
            Case 2
                If ConnectionState.Open = PDCONNECTION_HOJYO.State Then
                    PDCONNECTION_HOJYO.Close()
                End If
        End Select

        Exit Function
    End Function

    ''' <summary>
    ''' Returns "" for no row, a null value or an execution error. Returns Nothing for prData
    ''' outside 0 to 3 or when opening the connection fails, so callers must handle both. Case 3
    ''' uses the PDCONNECTION_POST pair, which no other function here uses.
    ''' </summary>
    Public Function PF_EXECUTESCALAR(ByVal prSql As String, Optional ByVal prData As Byte = 0, Optional ByVal OpenClose As Boolean = False) As String
        Try
            ' Each branch sets CommandText on the shared command and then reads the first column
            ' of the first row. A database null converts to "" through DBNull's ToString.
            Select Case prData
                Case 0
                    If OpenClose = False Then
                        If ConnectionState.Closed = PD_connection_DATA.State Then PD_connection_DATA.Open()
                        PD_command_DATA.CommandText = prSql
                        ' The inner Try covers only execution, so the Close after it still runs
                        ' when the query fails and the connection is not left open.
                        Try
                            If PD_command_DATA.ExecuteScalar() Is Nothing Then
                                PF_EXECUTESCALAR = ""
                            Else
                                PF_EXECUTESCALAR = PD_command_DATA.ExecuteScalar().ToString()
                            End If
                        Catch ex As Exception
                            PF_EXECUTESCALAR = ""
                        End Try
                        PD_connection_DATA.Close()
                    Else
                        PD_command_DATA.CommandText = prSql
                        Try
                            If PD_command_DATA.ExecuteScalar() Is Nothing Then
                                PF_EXECUTESCALAR = ""
                            Else
                                PF_EXECUTESCALAR = PD_command_DATA.ExecuteScalar().ToString()
                            End If
                        Catch ex As Exception
                            PF_EXECUTESCALAR = ""
                        End Try
                    End If
                Case 1
                    If OpenClose = False Then
                        If ConnectionState.Closed = PD_connection_WORK.State Then PD_connection_WORK.Open()
                        PD_command_WORK.CommandText = prSql
                        Try
                            If PD_command_WORK.ExecuteScalar() Is Nothing Then
                                PF_EXECUTESCALAR = ""
                            Else
                                PF_EXECUTESCALAR = PD_command_WORK.ExecuteScalar().ToString()
                            End If
                        Catch ex As Exception
                            PF_EXECUTESCALAR = ""
                        End Try
                        PD_connection_WORK.Close()
                    Else
                        PD_command_WORK.CommandText = prSql
                        Try
                            If PD_command_WORK.ExecuteScalar() Is Nothing Then
                                PF_EXECUTESCALAR = ""
                            Else
                                PF_EXECUTESCALAR = PD_command_WORK.ExecuteScalar().ToString()
                            End If
                        Catch ex As Exception
                            PF_EXECUTESCALAR = ""
                        End Try
                    End If
                Case 2
                    If OpenClose = False Then
                        If ConnectionState.Closed = PDCONNECTION_HOJYO.State Then PDCONNECTION_HOJYO.Open()
                        PDCOMMAND_HOJYO.CommandText = prSql
                        Try
                            If PDCOMMAND_HOJYO.ExecuteScalar() Is Nothing Then
                                PF_EXECUTESCALAR = ""
                            Else
                                PF_EXECUTESCALAR = PDCOMMAND_HOJYO.ExecuteScalar().ToString()
                            End If
                        Catch ex As Exception
                            PF_EXECUTESCALAR = ""
                        End Try
                        PDCONNECTION_HOJYO.Close()
                    Else
                        PDCOMMAND_HOJYO.CommandText = prSql
                        Try
                            If PDCOMMAND_HOJYO.ExecuteScalar().ToString() Is Nothing Then
                                PF_EXECUTESCALAR = ""
                            Else
                                PF_EXECUTESCALAR = PDCOMMAND_HOJYO.ExecuteScalar().ToString()
                            End If
                        Catch ex As Exception
                            PF_EXECUTESCALAR = ""
                        End Try

                    End If
                Case 3
                    If OpenClose = False Then
                        If ConnectionState.Closed = PDCONNECTION_POST.State Then PDCONNECTION_POST.Open()
                        PDCOMMAND_POST.CommandText = prSql
                        Try
                            If PDCOMMAND_POST.ExecuteScalar() Is Nothing Then
                                PF_EXECUTESCALAR = ""
                            Else
                                PF_EXECUTESCALAR = PDCOMMAND_POST.ExecuteScalar().ToString()
                            End If
                        Catch ex As Exception
                            PF_EXECUTESCALAR = ""
                        End Try
                        PDCONNECTION_POST.Close()
                    Else
                        PDCOMMAND_POST.CommandText = prSql
                        Try
                            If PDCOMMAND_POST.ExecuteScalar() Is Nothing Then
                                PF_EXECUTESCALAR = ""
                            Else
                                PF_EXECUTESCALAR = PDCOMMAND_POST.ExecuteScalar().ToString()
                            End If
                        Catch ex As Exception
                            PF_EXECUTESCALAR = ""
                        End Try
                    End If
                Case Else
                    PF_EXECUTESCALAR = Nothing
            End Select
        Catch ex As Exception
            PF_EXECUTESCALAR = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Tests a column by reading it: the indexer throws for an unknown name, a null row or a
    ''' deleted row, and each of these returns False.
    ''' </summary>
    Public Function PF_FIELDEXISTS(ByVal ActTbl As DataRow, ByVal SachName As String) As Boolean

        Try
            Dim PD_TEST As String = ""
            PD_TEST = ActTbl(SachName).ToString()
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Returns False for "D_No" and for any failure, because the result is never assigned on those
    ''' paths. ByRef is not needed, since neither argument is reassigned.
    ''' </summary>
    Public Function PF_DBLFLDBE(ByRef ActTbl As DataTable, ByRef SachFld As String) As Boolean
        On Error GoTo Exit_Sub

        If "D_No" = SachFld Then Exit Function

        Dim PD_VW_TASKTBL As New DataView        'データビュー

        ' A view of its own, so the F_No filter and the Dispose leave ActTbl.DefaultView as it was.
        PD_VW_TASKTBL = New DataView(ActTbl)     'データテーブルの内容をデータビューに

        With PD_VW_TASKTBL
            ' The characters from position 6 onward must form an integer. For example, SachFld
            ' "ABCDE12" gives Mid "12" and the filter "F_No=12", which is True when ActTbl has a
            ' row with F_No 12. A non-numeric tail makes CInt throw, and the result is False.
            .RowFilter = "F_No=" & CInt(Mid(SachFld, 6))
            If .Count = 0 Then
                PF_DBLFLDBE = False
            Else
                PF_DBLFLDBE = True
            End If
        End With

        PD_VW_TASKTBL.Dispose()
Exit_Function:
        Exit Function

Exit_Sub:
        GoTo Exit_Function
    End Function

    ''' <summary>
    ''' Lists the OLE DB providers registered on this machine and reports whether one named exactly
    ''' "Microsoft.ACE.OLEDB.12.0" is among them. The enumerator is created outside the Try, so a
    ''' failure to create it raises to the caller.
    ''' </summary>
    Public Function PF_ACEOLEDB() As Boolean

        Dim PD_OLE As OleDbDataReader = OleDb.OleDbEnumerator.GetRootEnumerator()

        Try

            While (PD_OLE.Read)

                ' Column 0 of the root enumerator holds the provider's source name. The comparison
                ' is an exact string match, so only this one name counts.
                If "Microsoft.ACE.OLEDB.12.0" = PD_OLE.GetString(0) Then
                    Return True

                End If

            End While

            Return False

        Finally
            ' The Finally runs for the early Return inside the loop as well, so the reader is
            ' always disposed.
            If (Not PD_OLE Is Nothing) Then
                CType(PD_OLE, IDisposable).Dispose()
            End If
        End Try

    End Function

End Module
