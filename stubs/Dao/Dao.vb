' Stands in for DAO (Microsoft.Office.Interop.Access.Dao, the Access database engine's objects), used to create an
' empty .mdb. Here an Access file is one SQLite database file (see stubs/OleDb), and an empty file is an empty
' SQLite database, so CreateDatabase creates an empty file; like DAO it fails if the file already exists.
Namespace Microsoft.Office.Interop.Access.Dao

    Public Enum DatabaseTypeEnum
        dbVersion40
    End Enum

    Public Class DBEngine
        Public Function CreateDatabase(ByVal Name As String, ByVal Locale As String, ByVal Options As DatabaseTypeEnum) As Database
            Using New System.IO.FileStream(Name, System.IO.FileMode.CreateNew)
            End Using
            Return New Database
        End Function
    End Class

    Public Class Database
        Public Sub Close()
        End Sub
    End Class

End Namespace
