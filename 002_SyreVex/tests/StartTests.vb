Imports SyreVex

' The start, command-line and exit jobs (A1–A15 of the jobs survey), through the program's own routines.
Public Class StartTests

    ' A11: a CSV given as a dropped file becomes a new address database (dRProgres "DropNew"), listed in
    ' _MaskList.Ap and opened with its rows in DMData.
    <Fact>
    Public Sub DropNew_MakesTheDatabaseFromTheCsv()
        Dim dir As String = TestData.OpenNew()
        Assert.Contains(TestData.MdbName, File.ReadAllText(dir & "_MaskList.Ap", Text.Encoding.GetEncoding("Shift_JIS")))
        Assert.Equal(3, CInt(basOledb.PF_EXECUTESCALAR("Select Count(*) From DMData", 0, False)))
    End Sub

    ' A8: opening the database rebuilds the work file _work.mdb with its working tables.
    <Fact>
    Public Sub MdbChange_RebuildsTheWorkFile()
        Dim dir As String = TestData.OpenNew()
        basConst.PD_connection_WORK.Close()
        File.Delete(dir & "_work.mdb")
        Assert.True(basMask.PF_SETMDBCHANGE(TestData.MdbName))
        Assert.Equal("0", basOledb.PF_EXECUTESCALAR("Select Count(*) From DRData", 1, False))
    End Sub

    ' A10: a data folder without its list of address databases sends the start to the system settings.
    <Fact>
    Public Sub SettingGet_SendsAFolderWithoutMaskListToFirstRun()
        Dim dir As String = TestData.OpenNew()
        File.Delete(dir & "_MaskList.Ap")
        Assert.Equal(1, CInt(basMask.PF_SETTING_GET()))
    End Sub

    ' A6: the update check reads the version text at the address of TorbenorRun.xml (a file on this machine)
    ' and reports an update only for a newer version.
    <Fact>
    Public Sub UpdateCheck_ReadsTheVersionFromTheLocalAddress()
        Dim dir As String = TestData.OpenNew()
        Dim run As String = BasConst.PD_SYSTEM_SETTING.sRunMessageXML
        Try
            File.WriteAllText(dir & "Run.xml", File.ReadAllText(run).Replace("file:///root/SyreVexData/_Update/", "file://" & dir))
            BasConst.PD_SYSTEM_SETTING.sRunMessageXML = dir & "Run.xml"
            BasConst.PD_SYSTEM_SETTING.sUpdateCheck = True
            File.WriteAllText(dir & "SystemCheck.txt", "torbenor" & vbTab & "0.0.0.1")
            Assert.False(basWeb.PF_UPDATECHECK())
            File.WriteAllText(dir & "SystemCheck.txt", "torbenor" & vbTab & "99.0.0.0")
            Assert.True(basWeb.PF_UPDATECHECK())
            Assert.True(basWeb.PF_WEBCHECK())
        Finally
            BasConst.PD_SYSTEM_SETTING.sRunMessageXML = run
        End Try
    End Sub

End Class
