' Stands in for Torbenor-UP.exe, the maker's update program, which SyreVex starts with /SyreVex-AutoRet before it ends
' (設定管理 → システム更新, FMMenu.SRetUpdate; 実行 in the start's アップデート確認, FMMain). No update can be had here,
' so it takes the argument it is given and ends: nothing is fetched or replaced, and SyreVex is not started again.
Module TorbenorUP

    Function Main(ByVal args As String()) As Integer
        Return 0
    End Function

End Module
