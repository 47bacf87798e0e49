' Stands in for Torbenor-JB.exe, the maker's print-job monitor, which SyreVex starts with its work folder as the
' argument after it writes a PrintJob row to _PrintJob.mdb (BasInsatu.PS_PRINTJOBUP, システム設定's 印刷監視 on).
' The printer's jobs can't be watched here, so it takes the folder it is given and ends: nothing is monitored.
Module TorbenorJB

    Function Main(ByVal args As String()) As Integer
        Return 0
    End Function

End Module
