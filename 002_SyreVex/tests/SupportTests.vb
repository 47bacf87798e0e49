Imports System.Reflection
Imports System.Text
Imports SyreVex
Imports SyreVex.basOledb

' The support-menu jobs (MM0201, U1–U11 of the jobs survey): each screen opened as FMMenu.SMenuRet opens it, on a data
' folder of TestData, and run through its own dispatcher with the tag of its function strip; message boxes answered
' with their first button, file and folder dialogs with the file or folder the test gives.
Public Class SupportTests
    Implements IDisposable

    Private Shared ReadOnly Forms As SyreVex.My.MyProject.MyForms = SyreVex.My.MyProject.Forms
    Private ReadOnly Dir As String = TestData.OpenNew()
    Private ReadOnly Boxes As New Answerer
    Private ReadOnly Pick As New Timer With {.Interval = 100}
    Private Picked As String

    Public Sub New()
        ' The main window as the program has it after its start (whose handlers TestData's setup stands for).
        For Each h In {"Load:FMMain_Load", "FormClosing:FMMain_FormClosing", "Shown:FMMain_Shown"}
            Dim ev = GetType(Form).GetEvent(h.Split(":"c)(0))
            ev.RemoveEventHandler(Forms.FMMain, [Delegate].CreateDelegate(ev.EventHandlerType, Forms.FMMain, h.Split(":"c)(1)))
        Next
        Forms.FMMain.Show()
        ' A file or folder dialog gets the path in Picked and its OK (Mono's dialog form: CommonDialog+DialogForm).
        AddHandler Pick.Tick, Sub()
                                  For Each f In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.GetType().Name = "DialogForm").ToArray()
                                      Dim d As Object = f.GetType().GetField("owner", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)
                                      If TypeOf d Is FolderBrowserDialog Then
                                          GetType(FolderBrowserDialog).GetField("selectedPath", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(d, Picked)
                                          f.DialogResult = DialogResult.OK
                                      Else
                                          CType(GetType(FileDialog).GetField("fileNameComboBox", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(d), ComboBox).Text = Picked
                                          CType(GetType(FileDialog).GetField("openSaveButton", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(d), Button).PerformClick()
                                      End If
                                  Next
                              End Sub
        Pick.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Pick.Dispose()
        Boxes.Dispose()
        For Each f In Application.OpenForms.Cast(Of Form)().ToArray()
            f.Dispose()
        Next
    End Sub

    ' The form's dispatcher (FUNCTION_RET, S_FUNCTION_RET) with the tag of a strip item or button.
    Private Shared Sub Run(form As Form, tag As String)
        Dim m As MethodInfo = form.GetType().GetMethods(BindingFlags.NonPublic Or BindingFlags.Instance).First(Function(x) x.Name.EndsWith("FUNCTION_RET"))
        m.Invoke(form, {tag})
    End Sub

    Private Shared Function Grid(form As Form) As DataGridView
        Return form.Controls.OfType(Of DataGridView)().First()
    End Function

    ' A value typed into a cell of the grid as a user types it (the new row too).
    Private Shared Sub Type(g As DataGridView, row As Integer, col As Integer, text As String)
        g.CurrentCell = g.Rows(row).Cells(col)
        g.BeginEdit(True)
        g.EditingControl.Text = text
        g.EndEdit()
    End Sub

    Private Shared Function Hojyo(sql As String) As String
        Return PF_EXECUTESCALAR(sql, 2, False)
    End Function

    ' The screen as FMMenu.SMenuRet opens it for the menu code.
    Private Shared Function Open(Of T As {Form, New})(menu As String) As T
        BasConst.PD_SYORI.sMenuRet = menu
        Dim fr As New T
        fr.Show()
        Application.DoEvents()
        Return fr
    End Function

    Private Shared Function Csv(file As String) As String()
        Return System.IO.File.ReadAllLines(file, Encoding.GetEncoding("Shift_JIS"))
    End Function

    ' U1: a list added on the list screen is saved into SHFDropList (as its marker row), and F2 opens its entries.
    <Fact>
    Public Sub ComboList_SavesTheNewListAndOpensItsEntries()
        PF_EXECUTENONQUERY("INSERT INTO SHFDropList (ListNo, ListNam, DropNo) Values (1, '地域', -999999999)", 2, False)
        Dim fr = Open(Of FRComboList)("MS6101")
        CType(Grid(fr).DataSource, DataTable).Rows.Add(7, "色", 0)
        Run(fr, "Save")
        Assert.Equal({"保存を実行しますか？", "保存が完了しました。"}, Boxes.Texts)
        Assert.Equal("色", Hojyo("Select ListNam From SHFDropList Where ListNo = 7 And DropNo = -999999999"))
        Grid(fr).CurrentCell = Grid(fr).Rows(1).Cells(0)
        Run(fr, "EditRun")
        Dim data = Application.OpenForms.OfType(Of FRComboData)().Single()
        Assert.Contains("色", data.Text)
    End Sub

    ' U2: the entries of a list read from a CSV file (F11 データ入力), saved, and written out again (データ出力).
    <Fact>
    Public Sub ComboData_ImportsSavesAndExportsTheEntries()
        PF_EXECUTENONQUERY("INSERT INTO SHFDropList (ListNo, ListNam, DropNo, DropText) Values (3, '色', 1, '赤')", 2, False)
        Dim fr As New FRComboData With {.CustomListNo = 3, .CustomListName = "色", .CustomOwnerForm = New Form}
        fr.Show()
        System.IO.File.WriteAllLines(Dir & "色.csv", {"番号,選択内容", "2,青", "3,緑"}, Encoding.GetEncoding("Shift_JIS"))
        Picked = Dir & "色.csv"
        Run(fr, "DataInput")
        Run(fr, "Save")
        Assert.Equal("赤,青,緑", Hojyo("Select DropText From SHFDropList Where ListNo = 3 And DropNo = 1") & "," &
                     Hojyo("Select DropText From SHFDropList Where ListNo = 3 And DropNo = 2") & "," & Hojyo("Select DropText From SHFDropList Where ListNo = 3 And DropNo = 3"))
        Picked = Dir & "出力.csv"
        Run(fr, "DataOutput")
        Assert.Equal({"""番号"",""選択内容""", """1"",""赤""", """2"",""青""", """3"",""緑"""}, Csv(Dir & "出力.csv"))
        Assert.Equal({"データ入力を実行しますか？", "データ入力が完了しました。", "保存を実行しますか？", "データ出力を実行しますか？", "データ出力が完了しました。"}, Boxes.Texts)
    End Sub

End Class
