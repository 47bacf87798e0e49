Partial Module basMask

    ''' <summary>
    ''' Deletes the work database sWorkFolder &amp; "_work.mdb", closing the work connection first. True
    ''' when no such file is left.
    ''' </summary>
    Public Function PS_KILLWORKMDB() As Boolean
        If PD_connection_WORK IsNot Nothing AndAlso PD_connection_WORK.State = ConnectionState.Open Then PD_connection_WORK.Close()
        Try
            System.IO.File.Delete(PD_SYSTEM_SETTING.sWorkFolder & "_work.mdb")
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Creates the empty work database sWorkFolder &amp; "_work.mdb"; its tables are made by the caller.
    ''' </summary>
    Public Function PF_ADDWORKMDB() As Boolean
        Return PF_CREATEMDB(PD_SYSTEM_SETTING.sWorkFolder & "_work.mdb")
    End Function

    ''' <summary>
    ''' Creates the empty print-job database sWorkFolder &amp; "_PrintJob.mdb"; FMMain then adds its
    ''' PrintJob table.
    ''' </summary>
    Public Function PF_ADDPRINTJOB() As Boolean
        Return PF_CREATEMDB(PD_SYSTEM_SETTING.sWorkFolder & "_PrintJob.mdb")
    End Function

    ''' <summary>
    ''' Creates an empty Access database through DAO, as dSLayoutReadWrite does. False when it cannot
    ''' be made, for example when the file already exists.
    ''' </summary>
    Private Function PF_CREATEMDB(ByVal sFileName As String) As Boolean
        Try
            Dim engine As New Microsoft.Office.Interop.Access.Dao.DBEngine
            engine.CreateDatabase(sFileName, ";LANGID=0x0411;CP=932;COUNTRY=0", Microsoft.Office.Interop.Access.Dao.DatabaseTypeEnum.dbVersion40).Close()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

End Module
