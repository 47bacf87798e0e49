' Stands in for the Access Database Engine's OLE DB provider (Microsoft.ACE.OLEDB.12.0): the data reader.
' It takes all rows of the SQLite result at once, so no statement stays open on the file, and gives
' every value the .NET type Jet gives for the column (JetTranslate.JetType).
Imports System.Data.Common
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public NotInheritable Class OleDbDataReader
        Inherits DbDataReader

        Private ReadOnly Names() As String, Types() As Type
        Private ReadOnly Rows As New List(Of Object())
        Private ReadOnly Schema As DataTable
        Private Pos As Integer = -1, Shut As Boolean, Affected As Integer = -1

        Friend Sub New(names() As String, types() As Type, rows As List(Of Object()))
            Me.Names = names : Me.Types = types : Me.Rows = rows
        End Sub

        Friend Sub New(r As SqliteDataReader, behavior As CommandBehavior)
            Dim n = r.VisibleFieldCount
            ReDim Names(n - 1), Types(n - 1)
            For i = 0 To n - 1
                Names(i) = r.GetName(i)
                Types(i) = JetTranslate.JetType(r.GetDataTypeName(i))
            Next
            ' The key columns, for the command builder and MissingSchemaAction.AddWithKey.
            If (behavior And (CommandBehavior.KeyInfo Or CommandBehavior.SchemaOnly)) <> 0 Then Schema = r.GetSchemaTable()
            If (behavior And CommandBehavior.SchemaOnly) = 0 Then
                While r.Read()
                    Dim row(n - 1) As Object
                    For i = 0 To n - 1
                        Try
                            row(i) = r.GetValue(i)
                        Catch ex As FormatException     ' a DATETIME column holding text in another form
                            row(i) = r.GetString(i)
                        End Try
                    Next
                    Rows.Add(row)
                End While
            End If
            Affected = r.RecordsAffected
            For i = 0 To n - 1
                If Types(i) Is Nothing Then Types(i) = JetTranslate.ValueType(Rows, i)
                For Each row In Rows
                    row(i) = JetTranslate.ToJet(row(i), Types(i))
                Next
            Next
            For k = If(Schema Is Nothing, 0, Schema.Rows.Count) - 1 To 0 Step -1
                Dim s = Schema.Rows(k), o = CInt(s("ColumnOrdinal"))
                If o >= n Then Schema.Rows.RemoveAt(k) : Continue For
                s("DataType") = Types(o)
                s("BaseCatalogName") = DBNull.Value
            Next
        End Sub

        Public Overrides Function Read() As Boolean
            Pos += 1
            Return Pos < Rows.Count
        End Function

        Public Overrides Function NextResult() As Boolean
            Return False
        End Function

        Public Overrides Sub Close()
            ' This only sets a flag, so Read and the getters still work after Close; the real
            ' reader throws InvalidOperationException instead.
            Shut = True
        End Sub

        Public Overrides Function GetSchemaTable() As DataTable
            Return Schema
        End Function

        Public Overrides ReadOnly Property FieldCount As Integer
            Get
                Return Names.Length
            End Get
        End Property

        Public Overrides ReadOnly Property HasRows As Boolean
            Get
                Return Rows.Count > 0
            End Get
        End Property

        Public Overrides ReadOnly Property IsClosed As Boolean
            Get
                Return Shut
            End Get
        End Property

        Public Overrides ReadOnly Property RecordsAffected As Integer
            Get
                Return Affected
            End Get
        End Property

        Public Overrides ReadOnly Property Depth As Integer
            Get
                Return 0
            End Get
        End Property

        Default Public Overloads Overrides ReadOnly Property Item(ordinal As Integer) As Object
            Get
                Return GetValue(ordinal)
            End Get
        End Property

        Default Public Overloads Overrides ReadOnly Property Item(name As String) As Object
            Get
                Return GetValue(GetOrdinal(name))
            End Get
        End Property

        Public Overrides Function GetValue(ordinal As Integer) As Object
            ' Before the first Read or past the last row this throws ArgumentOutOfRangeException
            ' from the list, while the real reader throws InvalidOperationException.
            Return Rows(Pos)(ordinal)
        End Function

        Public Overrides Function GetValues(values() As Object) As Integer
            Dim n = Math.Min(values.Length, Names.Length)
            Array.Copy(Rows(Pos), values, n)
            Return n
        End Function

        Public Overrides Function GetName(ordinal As Integer) As String
            Return Names(ordinal)
        End Function

        Public Overrides Function GetOrdinal(name As String) As Integer
            Dim i = Array.FindIndex(Names, Function(x) String.Equals(x, name, StringComparison.OrdinalIgnoreCase))
            If i < 0 Then Throw New IndexOutOfRangeException(name)
            Return i
        End Function

        Public Overrides Function GetFieldType(ordinal As Integer) As Type
            Return Types(ordinal)
        End Function

        Public Overrides Function GetDataTypeName(ordinal As Integer) As String
            Return Types(ordinal).Name
        End Function

        Public Overrides Function IsDBNull(ordinal As Integer) As Boolean
            Return TypeOf GetValue(ordinal) Is DBNull
        End Function

        Public Overrides Function GetEnumerator() As IEnumerator
            Return New DbEnumerator(Me)
        End Function

        ''' <summary>
        ''' The typed getters here convert the value with CBool, CInt and the like, so a Double read
        ''' through GetInt32 is rounded; the real reader performs no conversion and throws
        ''' InvalidCastException when the stored type differs.
        ''' </summary>
        Public Overrides Function GetBoolean(ordinal As Integer) As Boolean
            Return CBool(GetValue(ordinal))
        End Function

        Public Overrides Function GetByte(ordinal As Integer) As Byte
            Return CByte(GetValue(ordinal))
        End Function

        Public Overrides Function GetChar(ordinal As Integer) As Char
            Return CChar(GetValue(ordinal))
        End Function

        Public Overrides Function GetDateTime(ordinal As Integer) As Date
            Return CDate(GetValue(ordinal))
        End Function

        Public Overrides Function GetDecimal(ordinal As Integer) As Decimal
            Return CDec(GetValue(ordinal))
        End Function

        Public Overrides Function GetDouble(ordinal As Integer) As Double
            Return CDbl(GetValue(ordinal))
        End Function

        Public Overrides Function GetFloat(ordinal As Integer) As Single
            Return CSng(GetValue(ordinal))
        End Function

        Public Overrides Function GetGuid(ordinal As Integer) As Guid
            Return DirectCast(GetValue(ordinal), Guid)
        End Function

        Public Overrides Function GetInt16(ordinal As Integer) As Short
            Return CShort(GetValue(ordinal))
        End Function

        Public Overrides Function GetInt32(ordinal As Integer) As Integer
            Return CInt(GetValue(ordinal))
        End Function

        Public Overrides Function GetInt64(ordinal As Integer) As Long
            Return CLng(GetValue(ordinal))
        End Function

        Public Overrides Function GetString(ordinal As Integer) As String
            Return CStr(GetValue(ordinal))
        End Function

        Public Overrides Function GetBytes(ordinal As Integer, dataOffset As Long, buffer() As Byte, bufferOffset As Integer, length As Integer) As Long
            Dim b = DirectCast(GetValue(ordinal), Byte())
            If buffer Is Nothing Then Return b.Length
            Dim n = Math.Min(length, b.Length - dataOffset)
            Array.Copy(b, dataOffset, buffer, bufferOffset, n)
            Return n
        End Function

        Public Overrides Function GetChars(ordinal As Integer, dataOffset As Long, buffer() As Char, bufferOffset As Integer, length As Integer) As Long
            Dim s = CStr(GetValue(ordinal))
            If buffer Is Nothing Then Return s.Length
            Dim n = CInt(Math.Min(length, s.Length - dataOffset))
            s.CopyTo(CInt(dataOffset), buffer, bufferOffset, n)
            Return n
        End Function
    End Class

End Namespace
