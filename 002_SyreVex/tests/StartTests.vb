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

End Class
