' Stands in for the Access Database Engine's OLE DB provider (Microsoft.ACE.OLEDB.12.0): the connection.
' Each Access file (.mdb, .ap, .accdb) is one SQLite database file opened through Mono.Data.Sqlite, so
' copying, backing up or deleting the file works as it does for Access. An Excel source
' (Extended Properties="Excel …") is loaded into an in-memory database, one table "<Sheet>$" a sheet.
Imports System.Data.Common
Imports System.IO
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public NotInheritable Class OleDbConnection
        Inherits DbConnection

        Private Shared Registered As Boolean
        Private Shared ReadOnly RegisterLock As New Object
        Friend Db As SqliteConnection
        Friend File As String = ""      ' full path of the open file; "" for an Excel source
        Private Source As String = ""

        Public Sub New()
        End Sub

        Public Sub New(connectionString As String)
            Me.ConnectionString = connectionString
        End Sub

        Public Overrides Property ConnectionString As String = ""

        Public Overrides ReadOnly Property Database As String
            Get
                Return ""
            End Get
        End Property

        Public Overrides ReadOnly Property DataSource As String
            Get
                Return Source
            End Get
        End Property

        Public Overrides ReadOnly Property ServerVersion As String
            Get
                ' This value is fixed and is returned even while the connection is closed; the
                ' real property reports the provider's version and throws
                ' InvalidOperationException on a closed connection.
                Return "12.0"
            End Get
        End Property

        Public Overrides ReadOnly Property State As ConnectionState
            Get
                Return If(Db Is Nothing, ConnectionState.Closed, ConnectionState.Open)
            End Get
        End Property

        Public Overrides Sub Open()
            If Db IsNot Nothing Then Throw New InvalidOperationException("The connection was not closed. The connection's current state is open.")
            ' Only Data Source and Extended Properties are read, and Provider and all other keys
            ' are ignored; the real class rejects a connection string with no Provider.
            Dim b As New DbConnectionStringBuilder With {.ConnectionString = ConnectionString}
            Dim ext = If(b.ContainsKey("Extended Properties"), CStr(b("Extended Properties")), "")
            Source = If(b.ContainsKey("Data Source"), CStr(b("Data Source")), "").Replace("\"c, "/"c)
            If Not IO.File.Exists(Source) Then Throw New OleDbException("Could not find file '" & Source & "'.", OleDbException.EFail)
            SyncLock RegisterLock
                If Not Registered Then JetSql.Register()
                Registered = True
            End SyncLock
            If ext.StartsWith("Excel", StringComparison.OrdinalIgnoreCase) Then
                Db = New SqliteConnection("Data Source=:memory:")
                Db.Open()
                Try
                    ExcelSource.Fill(Db, Source, ext.IndexOf("HDR=No", StringComparison.OrdinalIgnoreCase) < 0)
                Catch ex As Exception
                    Close()
                    Throw New OleDbException(ex.Message, OleDbException.EFail, ex)
                End Try
                File = ""
                Return
            End If
            Db = New SqliteConnection("Data Source=" & Source)
            Db.Open()
            ' Other connections (also from Task.Run threads) may hold the file: wait for them instead of failing.
            Using c = Db.CreateCommand()
                c.CommandText = "PRAGMA busy_timeout = 60000"
                c.ExecuteNonQuery()
            End Using
            File = Path.GetFullPath(Source)
        End Sub

        Public Overrides Sub Close()
            If Db Is Nothing Then Return
            Db.Dispose()
            Db = Nothing
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then Close()
            MyBase.Dispose(disposing)
        End Sub

        Public Shadows Function CreateCommand() As OleDbCommand
            Return New OleDbCommand("", Me)
        End Function

        Protected Overrides Function CreateDbCommand() As DbCommand
            Return CreateCommand()
        End Function

        ' Only OleDbSchemaGuid.Tables is asked for: the user tables, restricted by name (2) and type (3).
        Public Function GetOleDbSchemaTable(schema As Guid, restrictions As Object()) As DataTable
            ' The schema Guid is ignored and only four columns come back; the real method answers
            ' each schema Guid and gives the Tables rowset more columns, such as DESCRIPTION.
            If Db Is Nothing Then Throw New InvalidOperationException("The connection is closed.")
            Dim t As New DataTable("Tables")
            For Each n In {"TABLE_CATALOG", "TABLE_SCHEMA", "TABLE_NAME", "TABLE_TYPE"}
                t.Columns.Add(n)
            Next
            Using c = Db.CreateCommand()
                c.CommandText = "SELECT name FROM sqlite_master WHERE type = 'table' AND name NOT LIKE 'sqlite!_%' ESCAPE '!' ORDER BY name"
                Using r = c.ExecuteReader()
                    While r.Read()
                        Dim name = r.GetString(0)
                        If restrictions IsNot Nothing AndAlso restrictions.Length > 2 AndAlso restrictions(2) IsNot Nothing AndAlso Not String.Equals(CStr(restrictions(2)), name, StringComparison.OrdinalIgnoreCase) Then Continue While
                        If restrictions IsNot Nothing AndAlso restrictions.Length > 3 AndAlso restrictions(3) IsNot Nothing AndAlso CStr(restrictions(3)) <> "TABLE" Then Continue While
                        t.Rows.Add(Nothing, Nothing, name, "TABLE")
                    End While
                End Using
            End Using
            Return t
        End Function

        Public Overrides Function GetSchema(collectionName As String) As DataTable
            Return GetOleDbSchemaTable(OleDbSchemaGuid.Tables, Nothing)
        End Function

        Protected Overrides Function BeginDbTransaction(isolationLevel As IsolationLevel) As DbTransaction
            ' Transactions are refused here, while the real OleDbConnection starts one.
            Throw New NotSupportedException()
        End Function

        Public Overrides Sub ChangeDatabase(databaseName As String)
            Throw New NotSupportedException()
        End Sub
    End Class

End Namespace
