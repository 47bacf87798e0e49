' TorbenorCK's start (Form1_Load) ends the program off Windows, and its other jobs need Windows (registry, advapi32,
' installers, WSH). PF_WORKMDBADD is the one job that runs here without its Load.
Public Class Form1Tests

    <Fact>
    Public Sub PF_WORKMDBADD_CreatesTheCheckDatabaseOnTheDesktop()
        Dim desktop As String = Path.Combine(Path.GetTempPath(), "TorbenorCK.Tests." & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(desktop)
        Environment.SetEnvironmentVariable("XDG_DESKTOP_DIR", desktop)
        Try
            Using f As New Torbenor_CK.Form1
                Assert.True(f.PF_WORKMDBADD())
                ' A second call finds the file it made and leaves it.
                Assert.True(f.PF_WORKMDBADD())
            End Using
            Assert.Single(Directory.GetFiles(desktop, "_SytemexTorbenorCheck*.mdb"))
        Finally
            Directory.Delete(desktop, True)
        End Try
    End Sub

End Class
