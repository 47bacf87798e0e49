Imports System.Reflection
Imports SyreVex
Imports SyreVex.basOledb

' The settings-menu jobs (MM0301, C1–C12 of the jobs survey): each screen opened as FMMenu.SMenuRet opens it for its
' menu code, on a data folder of TestData, and run through its own dispatcher with the tag of its function strip;
' message boxes answered with their first button.
Public Class SettingsTests
    Implements IDisposable

    Private Shared ReadOnly Forms As SyreVex.My.MyProject.MyForms = SyreVex.My.MyProject.Forms
    Private ReadOnly Dir As String = TestData.OpenNew()
    Private ReadOnly Boxes As New Answerer
    Private ReadOnly Wm As New Timer With {.Interval = 100}

    Public Sub New()
        ' Xvfb has no window manager: a shown progress dialog gets the Activated event that starts its job, as a window
        ' manager gives it.
        AddHandler Wm.Tick, Sub()
                                For Each f In Application.OpenForms.OfType(Of dRProgres)().Where(Function(x) x.Visible).ToArray()
                                    GetType(Form).GetMethod("OnActivated", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, {EventArgs.Empty})
                                Next
                            End Sub
        Wm.Start()
        ' The main window as after the start, without its start and exit handlers (TestData's setup did the start).
        For Each h In {"Load:FMMain_Load", "FormClosing:FMMain_FormClosing", "Shown:FMMain_Shown"}
            Dim ev = GetType(Form).GetEvent(h.Split(":"c)(0))
            ev.RemoveEventHandler(Forms.FMMain, [Delegate].CreateDelegate(ev.EventHandlerType, Forms.FMMain, h.Split(":"c)(1)))
        Next
        Forms.FMMain.Show()
        ' The settings menu on screen, with a data folder set (else the menu shown again opens the system settings).
        BasConst.PD_SYORI.sDispMenu = "MM0301"
        BasConst.PD_DATAFOLDER_CHECK = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Wm.Dispose()
        Boxes.Dispose()
        ' The main window last, after the closed screens' own messages: a screen closing shows the menu again, which
        ' would otherwise make a new main window with its start.
        For Each f In Application.OpenForms.Cast(Of Form)().Where(Function(x) x IsNot Forms.FMMain).ToArray()
            f.Dispose()
        Next
        Application.DoEvents()
        Forms.FMMain.Dispose()
    End Sub

    ' A screen shown as FMMenu.SMenuRet shows it for its menu code (SMenuRet itself first ends the program without the
    ' dongle or the /evs switch); a dialog is shown modeless, so that the test can drive it.
    Private Shared Function Open(Of T As {Form, New})() As T
        Dim fr As New T
        fr.Show()
        Application.DoEvents()
        Return fr
    End Function

    ' The form's dispatcher (S_FUNCTION_RET, FUNCTION_RET, SfunctionRet) with the tag of a strip item or button.
    Private Shared Sub Run(form As Form, tag As String)
        Dim m As MethodInfo = form.GetType().GetMethods(BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).
            First(Function(x) x.Name.ToUpper().EndsWith("FUNCTION_RET") OrElse x.Name.ToUpper() = "SFUNCTIONRET")
        m.Invoke(form, {tag})
    End Sub

    Private Shared Function Grid(form As Form) As DataGridView
        Return form.Controls.OfType(Of DataGridView)().First()
    End Function

    Private Shared Function Data(sql As String) As String
        Return CStr(PF_EXECUTESCALAR(sql, 0, False))
    End Function

    ' A slip form as DsPrintFormNew and the layout designer save one (the driver data, a Windows DEVMODE that this
    ' host cannot capture, stands as a few bytes): printer "PDF", A4, one fixed text in its item table.
    Private Shared Sub SlipForm(no As Integer, name As String)
        PF_EXECUTENONQUERY("INSERT INTO PPTable (FormNo, FormName) VALUES (" & no & ", '" & name & "')", 0)
        PF_EXECUTENONQUERY("INSERT INTO PPPrinter (PFormNo, PFormName, SettingNo, PrinterName, PaperName, SourceName, Landscape, PaperHeight, PaperWidht, DefaultCheck) VALUES (" & no & ", '" & name & "', 1, 'PDF', 'A4', '', 0, 297, 210, True)", 0)
        Using cmd = BasConst.PD_connection_DATA.CreateCommand()
            BasConst.PD_connection_DATA.Open()
            cmd.CommandText = "UPDATE PPPrinter SET DriverData = ? WHERE PFormNo = " & no
            cmd.Parameters.AddWithValue("?", New Byte() {0, 0, 0, 0})
            cmd.ExecuteNonQuery()
            BasConst.PD_connection_DATA.Close()
        End Using
        PF_EXECUTENONQUERY("SELECT * INTO PPImg" & no.ToString("00000") & " FROM PPImg", 0)
        PF_EXECUTENONQUERY("INSERT INTO PPImg" & no.ToString("00000") & " (ImgTop, ImgLeft, ImgHeight, ImgWidth) VALUES (10, 20, 5, 40)", 0)
    End Sub

    ' C7: a field typed in the next free row of the field screen is refused with the program's message while it has no
    ' type; with one, saving makes it an SMMask row and a new column of the data tables, the stored data kept.
    <Fact>
    Public Sub FieldSet_SavedFieldBecomesAColumn()
        Forms.fSFset.Show()
        Dim fr = Forms.fSFset
        Assert.Equal(1, fr.Controls.OfType(Of DataGridView)().Count())
        Run(fr, "Edit")
        Dim row = CType(Grid(fr).DataSource, DataTable).Select("F_Name Is Null")(0)
        row("F_Name") = "会社名"
        row("F_Leng") = 30
        row("F_Ime") = "ひらがな"
        Run(fr, "Save")
        Assert.Equal({"保存を実行しますか？", "種類を選択してください。"}, Boxes.Texts)
        Assert.Equal("0", Data("Select Count(*) From SMMask Where F_Name = '会社名'"))
        row("F_Type") = "文字列"
        Run(fr, "Save")
        Assert.Equal("5", Data("Select F_No From SMMask Where F_Name = '会社名'"))
        Assert.Equal("3", Data("Select Count(*) From DMData Where F005 Is Null"))
        Assert.Equal("山田太郎", Data("Select F003 From DMData Where F001 = '100-0001'"))
        Assert.Equal("保存が完了しました。", Boxes.Texts.Last())
        Assert.False(fr.Visible)
    End Sub

    ' C1: in the slip-form list (MS8101), delete (F8) removes the current form with its printer settings and item table.
    <Fact>
    Public Sub PrintFormList_DeletesAForm()
        SlipForm(1, "伝票")
        BasConst.PD_SYORI.sMenuRet = "MS8101"
        Dim fr = Open(Of fSPset)()
        Assert.Equal("伝票", CStr(Grid(fr).Rows(0).Cells(1).Value))
        Grid(fr).CurrentCell = Grid(fr).Rows(0).Cells(0)
        Run(fr, "Delete")
        Assert.Equal("0", Data("Select Count(*) From PPTable Where FormNo = 1"))
        Assert.Equal("0", Data("Select Count(*) From PPPrinter Where PFormNo = 1"))
        Assert.False(PF_TABLEEXISTS("PPImg00001"))
        Assert.Equal(0, Grid(fr).Rows.Count)
    End Sub

    ' C10: the system settings (MS8801) write what is set into _Torbenor.xml and into the running settings.
    <Fact>
    Public Sub SystemSettings_WritesTorbenorXml()
        Dim fr = Open(Of fSSystem)()
        fr.textBackupCount.Text = "5"
        fr.CheckWindowMax.Checked = True
        fr.buttonOK.PerformClick()
        Dim x = System.Xml.Linq.XDocument.Load(Dir & "_Torbenor.xml").Root
        Assert.Equal("5", x.Element("BackupCount").Value)
        Assert.Equal("ON", x.Element("WindowMax").Value)
        Assert.Equal(5, BasConst.PD_SYSTEM_SETTING.sBackupCount)
    End Sub

    ' C6: a formula added in the formula screen (MS8301) and saved becomes an SMKeisan row.
    <Fact>
    Public Sub Formula_SavedIntoSMKeisan()
        Dim fr = Open(Of fSFCalcu)()
        Run(fr, "AddNew")
        fr.gridCalcu.EndEdit()
        Dim row = CType(fr.gridCalcu.DataSource, DataTable).Rows(0)
        row("Siki") = "[1]+1"
        row("Keka") = "[4]"
        Run(fr, "Save")
        Assert.Equal("[1]+1", Data("Select Siki From SMKeisan"))
        Assert.Equal("[4]", Data("Select Keka From SMKeisan"))
    End Sub

End Class
