Imports System.Reflection

' TorbenorCK's start (Form1_Load) ends the program off Windows, and its other jobs need Windows (registry, advapi32,
' installers, WSH). PF_WORKMDBADD and the trial shortcut (PS_AddScut, through the WSH stand-in) run here without its Load.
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

    <Fact>
    Public Sub PS_AddScut_SavesTheTrialShortcutAndSaysSo()
        ' The installed program at the path PF_PathTorbenor looks for: here a file of that name in the working folder
        ' (made by touch, since MONO_IOMAP turns a backslash into a folder when .NET writes it, but not when it looks).
        Dim target As String = "C:\Program Files\Sytemex\楽送\SyreVex.exe"
        Dim desktop As String = Path.Combine(Path.GetTempPath(), "TorbenorCK.Tests." & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(desktop)
        Environment.SetEnvironmentVariable("XDG_DESKTOP_DIR", desktop)
        Diagnostics.Process.Start("touch", """" & target & """").WaitForExit()
        Dim texts As New List(Of String)
        Try
            Using f As New Torbenor_CK.Form1, tick As New Timer With {.Interval = 100, .Enabled = True}
                ' Mono's message box: its text is kept, its OK clicked.
                AddHandler tick.Tick, Sub()
                                          For Each m In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.GetType().Name = "MessageBoxForm").ToArray()
                                              texts.Add(CStr(m.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(m)))
                                              m.Controls.OfType(Of Button)().First().PerformClick()
                                          Next
                                      End Sub
                GetType(Torbenor_CK.Form1).GetMethod("PS_AddScut", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, {"EVS", "楽送評価版"})
            End Using
            Assert.Equal({"ショートカット 楽送評価版 を作成しました。"}, texts)
            Assert.Contains("Arguments=/EVS", File.ReadAllLines(Path.Combine(desktop, "楽送評価版.lnk")))
        Finally
            File.Delete(target)
            Directory.Delete(desktop, True)
        End Try
    End Sub

End Class
