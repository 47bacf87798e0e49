' Stands in for the Access Database Engine's OLE DB provider (Microsoft.ACE.OLEDB.12.0): the exception,
' the provider enumerator, the schema GUID, OleDbType and the parameters. The programs compile it in,
' so these types win over System.Data's; the work is done by SQLite (see OleDbConnection.vb).
Imports System.Data.Common

Namespace Global.System.Data.OleDb

    Public NotInheritable Class OleDbException
        Inherits DbException

        ' E_FAIL, and DB_E_DATAOVERFLOW, which FRGrid.vb takes for a rejected row (duplicate key, wrong type).
        Friend Const EFail As Integer = -2147467259, Rejected As Integer = -2147217833

        Friend Sub New(message As String, code As Integer, Optional inner As Exception = Nothing)
            MyBase.New(message, inner)
            HResult = code
        End Sub
    End Class

    Public NotInheritable Class OleDbSchemaGuid
        Public Shared ReadOnly Tables As New Guid("c8b52229-5cf3-11ce-ade5-00aa0044773d")
    End Class

    Public NotInheritable Class OleDbEnumerator
        ' This stand-in is the one provider there is.
        Public Shared Function GetRootEnumerator() As OleDbDataReader
            ' Gives one fixed row with only these two columns, whatever is installed. System.Data
            ' instead lists each registered OLE DB provider, with more columns such as
            ' SOURCES_PARSENAME and SOURCES_TYPE.
            Return New OleDbDataReader({"SOURCES_NAME", "SOURCES_DESCRIPTION"}, {GetType(String), GetType(String)},
                                       New List(Of Object()) From {New Object() {"Microsoft.ACE.OLEDB.12.0", "Microsoft Office 12.0 Access Database Engine OLE DB Provider"}})
        End Function
    End Class

    Public Enum OleDbType
        ''' <summary>
        ''' Only Date is defined here; System.Data's OleDbType has a member for each OLE DB type.
        ''' </summary>
        [Date] = 7
    End Enum

    Public NotInheritable Class OleDbParameter
        Inherits DbParameter

        Public Sub New()
        End Sub

        Public Sub New(name As String, value As Object)
            ParameterName = name : Me.Value = value
        End Sub

        Public Sub New(name As String, type As OleDbType)
            ParameterName = name : OleDbType = type
        End Sub

        ''' <summary>
        ''' OleDbType and DbType are kept apart here, whereas in System.Data setting one changes the
        ''' other.
        ''' </summary>
        Public Property OleDbType As OleDbType
        Public Overrides Property DbType As DbType
        Public Overrides Property Direction As ParameterDirection = ParameterDirection.Input
        Public Overrides Property IsNullable As Boolean
        Public Overrides Property ParameterName As String = ""
        Public Overrides Property Size As Integer
        Public Overrides Property SourceColumn As String = ""
        Public Overrides Property SourceColumnNullMapping As Boolean
        Public Overrides Property SourceVersion As DataRowVersion = DataRowVersion.Current
        Public Overrides Property Value As Object

        Public Overrides Sub ResetDbType()
        End Sub
    End Class

    ' Jet parameters are positional ("?"): the names are never matched, only the order counts.
    Public NotInheritable Class OleDbParameterCollection
        Inherits DbParameterCollection

        Friend ReadOnly L As New List(Of OleDbParameter)

        Public Overloads Function Add(p As OleDbParameter) As OleDbParameter
            ' Nothing is checked here, while System.Data throws on a null parameter or on one
            ' already held by another collection.
            L.Add(p)
            Return p
        End Function

        Public Overloads Function Add(name As String, type As OleDbType) As OleDbParameter
            Return Add(New OleDbParameter(name, type))
        End Function

        Public Function AddWithValue(name As String, value As Object) As OleDbParameter
            Return Add(New OleDbParameter(name, value))
        End Function

        Public Overloads Overrides Function Add(value As Object) As Integer
            L.Add(DirectCast(value, OleDbParameter))
            Return L.Count - 1
        End Function

        Public Overrides Sub AddRange(values As Array)
            For Each p In values : Add(p) : Next
        End Sub

        Public Overrides Sub Clear()
            L.Clear()
        End Sub

        Public Overrides ReadOnly Property Count As Integer
            Get
                Return L.Count
            End Get
        End Property

        Public Overrides ReadOnly Property SyncRoot As Object
            Get
                Return L
            End Get
        End Property

        Public Overloads Overrides Function Contains(value As Object) As Boolean
            Return L.Contains(TryCast(value, OleDbParameter))
        End Function

        Public Overloads Overrides Function Contains(value As String) As Boolean
            Return IndexOf(value) >= 0
        End Function

        Public Overrides Sub CopyTo(array As Array, index As Integer)
            DirectCast(L, ICollection).CopyTo(array, index)
        End Sub

        Public Overrides Function GetEnumerator() As IEnumerator
            Return L.GetEnumerator()
        End Function

        Protected Overloads Overrides Function GetParameter(index As Integer) As DbParameter
            Return L(index)
        End Function

        Protected Overloads Overrides Function GetParameter(parameterName As String) As DbParameter
            Return L(IndexOf(parameterName))
        End Function

        Public Overloads Overrides Function IndexOf(value As Object) As Integer
            Return L.IndexOf(TryCast(value, OleDbParameter))
        End Function

        Public Overloads Overrides Function IndexOf(parameterName As String) As Integer
            Return L.FindIndex(Function(p) p.ParameterName = parameterName)
        End Function

        Public Overrides Sub Insert(index As Integer, value As Object)
            L.Insert(index, DirectCast(value, OleDbParameter))
        End Sub

        Public Overrides Sub Remove(value As Object)
            L.Remove(TryCast(value, OleDbParameter))
        End Sub

        Public Overloads Overrides Sub RemoveAt(index As Integer)
            L.RemoveAt(index)
        End Sub

        Public Overloads Overrides Sub RemoveAt(parameterName As String)
            L.RemoveAt(IndexOf(parameterName))
        End Sub

        Protected Overloads Overrides Sub SetParameter(index As Integer, value As DbParameter)
            L(index) = DirectCast(value, OleDbParameter)
        End Sub

        Protected Overloads Overrides Sub SetParameter(parameterName As String, value As DbParameter)
            L(IndexOf(parameterName)) = DirectCast(value, OleDbParameter)
        End Sub
    End Class

End Namespace
