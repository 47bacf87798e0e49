Imports System.Reflection
Imports SyreVex
Imports SyreVex.basOledb

' The settings-menu jobs (MM0301, C1–C12 of the jobs survey): each screen opened through FMMenu.SMenuRet with its menu
' code, on a data folder of TestData, and run through its own dispatcher with the tag of its function strip; message
' boxes answered with their first button.
Public Class SettingsTests
    Implements IDisposable

    Private Shared ReadOnly Forms As SyreVex.My.MyProject.MyForms = SyreVex.My.MyProject.Forms
    Private ReadOnly Dir As String = TestData.OpenNew()
    Private ReadOnly Boxes As New Answerer

    Public Sub New()
        ' The main window as after the start, without its start and exit handlers (TestData's setup did the start).
        For Each h In {"Load:FMMain_Load", "FormClosing:FMMain_FormClosing", "Shown:FMMain_Shown"}
            Dim ev = GetType(Form).GetEvent(h.Split(":"c)(0))
            ev.RemoveEventHandler(Forms.FMMain, [Delegate].CreateDelegate(ev.EventHandlerType, Forms.FMMain, h.Split(":"c)(1)))
        Next
        Forms.FMMain.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Boxes.Dispose()
        For Each f In Application.OpenForms.Cast(Of Form)().ToArray()
            f.Dispose()
        Next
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

    ' C7: a field typed in the next free row of the field screen and saved becomes an SMMask row and a new column
    ' of the data tables.
    <Fact>
    Public Sub FieldSet_SavedFieldBecomesAColumn()
        Forms.fSFset.Show()
        Dim fr = Forms.fSFset
        Run(fr, "Edit")
        Dim row = CType(Grid(fr).DataSource, DataTable).Rows(3)
        row("F_Name") = "会社名"
        row("F_Type") = "文字列"
        row("F_Leng") = 30
        row("F_Ime") = "ひらがな"
        Run(fr, "Save")
        Assert.Equal("4", Data("Select F_No From SMMask Where F_Name = '会社名'"))
        Assert.Equal("0", Data("Select Count(F004) From DMData"))
    End Sub

End Class
