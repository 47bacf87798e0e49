' Stands in for the Access Database Engine's OLE DB provider (Microsoft.ACE.OLEDB.12.0): the command.
' The Jet SQL is translated for SQLite by JetTranslate.vb and run on the connection's SQLite file.
' ExecuteNonQueryAsync/ExecuteScalarAsync are DbCommand's: they run synchronously and return a
' completed task, so statements fired and never awaited are done before the next one runs.
Imports System.Data.Common
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public NotInheritable Class OleDbCommand
        Inherits DbCommand

        Private Conn As OleDbConnection
        Private ReadOnly Params As New OleDbParameterCollection

        Public Sub New()
        End Sub

        Public Sub New(commandText As String)
            Me.CommandText = commandText
        End Sub

        Public Sub New(commandText As String, connection As OleDbConnection)
            Me.CommandText = commandText
            Conn = connection
        End Sub

        Public Overrides Property CommandText As String = ""
        ''' <summary>
        ''' The timeout is stored, but Run never passes it on, so a slow statement is not stopped
        ''' after these seconds as it is with the real OleDbCommand.
        ''' </summary>
        Public Overrides Property CommandTimeout As Integer = 30
        Public Overrides Property CommandType As CommandType = CommandType.Text
        Public Overrides Property DesignTimeVisible As Boolean
        Public Overrides Property UpdatedRowSource As UpdateRowSource
        Protected Overrides Property DbTransaction As DbTransaction

        Public Shadows Property Connection As OleDbConnection
            Get
                Return Conn
            End Get
            Set(value As OleDbConnection)
                Conn = value
            End Set
        End Property

        Protected Overrides Property DbConnection As DbConnection
            Get
                Return Conn
            End Get
            Set(value As DbConnection)
                Conn = DirectCast(value, OleDbConnection)
            End Set
        End Property

        Public Shadows ReadOnly Property Parameters As OleDbParameterCollection
            Get
                Return Params
            End Get
        End Property

        Protected Overrides ReadOnly Property DbParameterCollection As DbParameterCollection
            Get
                Return Params
            End Get
        End Property

        Public Shadows Function CreateParameter() As OleDbParameter
            Return New OleDbParameter
        End Function

        Protected Overrides Function CreateDbParameter() As DbParameter
            Return New OleDbParameter
        End Function

        Public Overrides Function ExecuteNonQuery() As Integer
            Return CInt(Run(False, CommandBehavior.Default))
        End Function

        Public Overrides Function ExecuteScalar() As Object
            Dim r = DirectCast(Run(True, CommandBehavior.Default), OleDbDataReader)
            Return If(r.Read(), r.GetValue(0), Nothing)
        End Function

        Public Shadows Function ExecuteReader() As OleDbDataReader
            Return ExecuteReader(CommandBehavior.Default)
        End Function

        Public Shadows Function ExecuteReader(behavior As CommandBehavior) As OleDbDataReader
            Return DirectCast(Run(True, behavior), OleDbDataReader)
        End Function

        Protected Overrides Function ExecuteDbDataReader(behavior As CommandBehavior) As DbDataReader
            Return ExecuteReader(behavior)
        End Function

        Private Function Run(reader As Boolean, behavior As CommandBehavior) As Object
            If Conn Is Nothing OrElse Conn.Db Is Nothing Then Throw New InvalidOperationException("The command requires an open and available Connection.")
            Try
                Return New JetTranslate(Conn, Params.L.Select(Function(p) JetTranslate.ToSqlite(p.Value)).ToList()).Run(CommandText, reader, behavior)
            Catch ex As SqliteException
                Dim code = If(ex.ErrorCode = SQLiteErrorCode.Constraint OrElse ex.ErrorCode = SQLiteErrorCode.Mismatch OrElse ex.ErrorCode = SQLiteErrorCode.TooBig, OleDbException.Rejected, OleDbException.EFail)
                Throw New OleDbException(ex.Message, code, ex)
            End Try
        End Function

        ''' <summary>
        ''' Does nothing here, while the real OleDbCommand tries to cancel the running command.
        ''' </summary>
        Public Overrides Sub Cancel()
        End Sub

        ''' <summary>
        ''' Does nothing here, while the real Prepare builds a prepared form of the command at the
        ''' provider.
        ''' </summary>
        Public Overrides Sub Prepare()
        End Sub
    End Class

End Namespace
