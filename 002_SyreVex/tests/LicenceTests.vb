Imports SyreVex

' The licence check (A2): without the dongle and without the program's own trial switches, the start is refused.
Public Class LicenceTests

    <Fact>
    Public Sub CodeMeterCheck_RefusesWithoutTheDongle()
        BasConst.PD_SYSTEM_SETTING.sRunMessageXML = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "TorbenorRun.xml")
        Assert.False(basProtect.PF_CODEMETERCHECK())
    End Sub

End Class
