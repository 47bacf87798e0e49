Imports System.Reflection
Imports SyreVex
Imports SyreVex.basOledb

' The database jobs: switching the data (MS0501, as FMMenu's 切替 button), file management (MS8701, fSFile) and the
' layout export and import between databases (the print-form list's レイアウト読込書出, dSLayoutReadWrite), on a data
' folder of TestData; each run through the screen's own strip or buttons, message boxes answered with their first
' button; plus the address number of the customer barcode (PF_YBCODERET with cYubin) on Japan Post's own examples.
Public Class FileTests
    Implements IDisposable

    Private Shared ReadOnly Forms As SyreVex.My.MyProject.MyForms = SyreVex.My.MyProject.Forms
    Private ReadOnly Dir As String = TestData.OpenNew()
    Private ReadOnly Boxes As New Answerer
    Private ReadOnly Handled As New List(Of Form)

    Public Sub New()
        ' The main window and menu as after the start, without their start and exit handlers (TestData's setup did the start).
        TestData.ShowMain(menuStart:=False)
        BasConst.PD_SYORI.sDispMenu = "MM0101"
        BasConst.PD_SYSTEM_SETTING.sMdbName = TestData.MdbName
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Boxes.Dispose()
        For Each f In Application.OpenForms.Cast(Of Form)().Concat(Handled).ToArray()
            f.Dispose()
        Next
    End Sub

    ' When a dialog of type T is open, the test's hand on it (once).
    Private Sub OnDialog(Of T As Form)(hand As Action(Of T))
        Dim tm As New Timer With {.Interval = 150}
        AddHandler tm.Tick, Sub()
                                Dim f = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(x) x.Visible)
                                If f Is Nothing Then Return
                                tm.Dispose()
                                Handled.Add(f)
                                hand(f)
                            End Sub
        tm.Start()
    End Sub

    ' The item of the screen's function strip with the job's tag, clicked.
    Private Shared Sub Strip(fr As Form, tag As String)
        fr.Controls.OfType(Of MenuStrip)().First().Items.Cast(Of ToolStripItem)().First(Function(i) CStr(i.Tag) = tag).PerformClick()
        Application.DoEvents()
    End Sub

    ' A statement on another database file, through the program's Access provider.
    Private Shared Function Exec(file As String, sql As String) As Object
        Using cn = CType(Activator.CreateInstance(BasConst.PD_connection_DATA.GetType(), "PROVIDER=Microsoft.ACE.OLEDB.12.0;Data Source=" & file), IDbConnection)
            cn.Open()
            Dim cmd = cn.CreateCommand()
            cmd.CommandText = sql
            Return cmd.ExecuteScalar()
        End Using
    End Function

    Private Shared Function Count(file As String, table As String) As Integer
        Return CInt(Exec(file, "Select Count(*) From " & table))
    End Function

    Private Function List() As String()
        Return File.ReadAllLines(Dir & "_MaskList.Ap", System.Text.Encoding.GetEncoding("shift_jis"))
    End Function

    ' MS8701: a copy with and without its data, a new data from the template (which the switch then opens), deletion
    ' (refused for the data in use) and optimisation; _MaskList.Ap follows each.
    <Fact>
    Public Sub FileManagement_KeepsTheListInStep()
        Dim fr As New fSFile
        fr.Show()
        Application.DoEvents()
        For Each job In {"Copy:控え:False", "Copy:空:True", "AddNew:新規:False"}
            Dim p = job.Split(":"c)
            fr.listData.SelectedItem = TestData.MdbName
            OnDialog(Of dSFileName)(Sub(d)
                                        d.textFileName.Text = p(1)
                                        d.checkClear.Checked = CBool(p(2))
                                        d.buttonOK.PerformClick()
                                    End Sub)
            Strip(fr, p(0))
        Next
        Assert.Equal({TestData.MdbName, "控え", "空", "新規"}, List())
        Assert.Equal(3, Count(Dir & "控え.mdb", "DMData"))
        Assert.Equal(0, Count(Dir & "空.mdb", "DMData"))
        Assert.Equal(1, Count(Dir & "空.mdb", "SSSetting"))
        Assert.True(basMask.PF_SETMDBCHANGE("新規"))
        Assert.True(basMask.PF_SETMDBCHANGE(TestData.MdbName))

        fr.listData.SelectedItem = TestData.MdbName
        Strip(fr, "Delete")
        Assert.Equal("使用中のデータは削除できません。", Boxes.Texts.Last())
        fr.listData.SelectedItem = "空"
        Strip(fr, "Delete")
        Assert.False(File.Exists(Dir & "空.mdb"))
        Assert.Equal({TestData.MdbName, "控え", "新規"}, List())

        fr.listData.SelectedItem = "控え"
        Strip(fr, "Optimize")
        Assert.Equal({"処理を実行しますか？", "処理が完了しました。"}, Boxes.Texts.Skip(Boxes.Texts.Count - 2))
        Assert.Equal(3, Count(Dir & "控え.mdb", "DMData"))
    End Sub

    ' MS0501 (FMMenu's 切替 button): the chosen data is opened, and the menu shows its name and its reserve count.
    <Fact>
    Public Sub MdbChange_ShowsTheNewDataAndItsReserveCount()
        File.Copy(Dir & TestData.MdbName & ".mdb", Dir & "控え.mdb")
        File.AppendAllText(Dir & "_MaskList.Ap", "控え" & vbCrLf, System.Text.Encoding.GetEncoding("shift_jis"))
        ' Two records on the reserve of the other data, where the reserve is kept while that data is not in use.
        Exec(Dir & "控え.mdb", "CREATE TABLE DRData (AutoNo INTEGER IDENTITY(1,1) PRIMARY KEY, W_No INTEGER, D_No INTEGER)")
        Exec(Dir & "控え.mdb", "Insert Into DRData (W_No, D_No) Values (1, 1)")
        Exec(Dir & "控え.mdb", "Insert Into DRData (W_No, D_No) Values (2, 2)")
        OnDialog(Of dRMdbChange)(Sub(d)
                                     d.listData.SelectedItem = "控え"
                                     d.buttonOK.PerformClick()
                                 End Sub)
        ' The menu on the main window, as FMMain_Load shows it.
        Forms.FMMenu.MdiParent = Forms.FMMain
        Forms.FMMenu.Show()
        GetType(FMMenu).GetMethod("ButtonMdbChange_Click", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Forms.FMMenu, {Nothing, EventArgs.Empty})
        Assert.Equal("控え", Forms.FMMenu.TextData.Text)
        Assert.EndsWith("2件", Forms.FMMenu.LabelReserveCount.Text)
        Assert.Equal("控え", BasConst.PD_SYSTEM_SETTING.sMdbName)
        Assert.Equal("控え", Xml.Linq.XDocument.Load(Dir & "_Torbenor.xml").Root.Element("SetMdb").Value)
        Assert.Equal(3, CInt(PF_EXECUTESCALAR("Select Count(*) From DMData", 0, False)))
    End Sub

    ' The print-form list's レイアウト読込書出: a slip form (number 7) written to a new database file, made through DAO, where
    ' it is the first; and read back from it under the next free number (8), with its printer setting and its items.
    <Fact>
    Public Sub LayoutWriteAndRead_CarryAFormThroughANewDatabase()
        PF_EXECUTENONQUERY("INSERT INTO PPTable (FormNo, FormName) VALUES (7, '宛名票')", 0)
        PF_EXECUTENONQUERY("INSERT INTO PPPrinter (PFormNo, PFormName, SettingNo, PrinterName, PaperName) VALUES (7, '宛名票', 1, 'PDF', 'A4')", 0)
        PF_EXECUTENONQUERY("SELECT * INTO PPImg00007 FROM PPImg", 0)
        PF_EXECUTENONQUERY("INSERT INTO PPImg00007 (ImgTop, ImgLeft, ImgText) VALUES (10, 20, '御中')", 0)
        Dim target = Dir & "書式.mdb"
        BasConst.PD_SYORI.sMenuRet = "MS8101"
        Dim fr As New fSPset
        fr.Show()
        Application.DoEvents()
        OnDialog(Of dSLayoutReadWrite)(
            Sub(d)
                ' The file dialog of 参照, given the new file's name.
                Dim tm As New Timer With {.Interval = 150}
                AddHandler tm.Tick, Sub()
                                        Dim f = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(x) x.Visible AndAlso x.GetType().Name = "DialogForm")
                                        If f Is Nothing Then Return
                                        tm.Dispose()
                                        Dim all As New List(Of Control)({f})
                                        For i = 0 To Integer.MaxValue
                                            If i >= all.Count Then Exit For
                                            all.AddRange(all(i).Controls.Cast(Of Control)())
                                        Next
                                        all.OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = target
                                        all.OfType(Of Button)().First(Function(b) b.Text = "Open" OrElse b.Text = "開く").PerformClick()
                                    End Sub
                tm.Start()
                d.buttonFile.PerformClick()
                d.listInuse.Items.Cast(Of ListViewItem)().First(Function(i) i.SubItems(1).Text = "宛名票").Selected = True
                d.buttonWrite.PerformClick()
                d.listTarget.Items(0).Selected = True
                d.buttonRead.PerformClick()
                d.buttonClose.PerformClick()
            End Sub)
        TestData.Click("ReadWrite")
        Assert.Equal(1, Count(target, "PPTable Where FormNo = 1 And FormName = '宛名票'"))
        Assert.Equal(1, Count(target, "PPPrinter Where PFormNo = 1 And PrinterName = 'PDF'"))
        Assert.Equal(1, Count(target, "PPImg00001 Where ImgText = '御中'"))
        Assert.Equal("宛名票", CStr(PF_EXECUTESCALAR("Select FormName From PPTable Where FormNo = 8", 0, False)))
        Assert.Equal("PDF", CStr(PF_EXECUTESCALAR("Select PrinterName From PPPrinter Where PFormNo = 8", 0, False)))
        Assert.Equal("20", CStr(PF_EXECUTESCALAR("Select ImgLeft From PPImg00008 Where ImgText = '御中'", 0, False)))
    End Sub

    ' The customer barcode's data: the postal code and the address number that follows the town of the postal
    ' dictionary, by Japan Post's rules (kanji numerals, 丁目/番地/号/地割/線, letters, floors), on its own examples.
    <Theory>
    <InlineData("263-0023", "千葉県千葉市稲毛区緑町", "3丁目30-8 郵便ビル403号", "26300233-30-8-403")>
    <InlineData("110-0016", "東京都台東区台東", "5-6-3 ABCビル10F", "11000165-6-3-10")>
    <InlineData("273-0102", "千葉県鎌ケ谷市右京塚", "東3丁目-20-5 郵便・A&bコーポB604号", "27301023-20-5-B604")>
    <InlineData("198-0036", "東京都青梅市河辺町", "十一丁目六番地一号 郵便タワー601", "198003611-6-1-601")>
    <InlineData("027-0203", "岩手県宮古市大字津軽石", "第二十一地割大淵川", "027020321")>
    <InlineData("080-0831", "北海道帯広市稲田町", "南七線 西28", "08008317-28")>
    Public Sub CustomerCode_TakesTheAddressNumber(post As String, town As String, rest As String, code As String)
        Exec(Dir & "_MailFile.mdb", "INSERT INTO YBNO_ALL (YBNO, Fadr) VALUES ('" & post.Replace("-", "") & "', '" & town & "')")
        ' As the card's field calculation (BasForm.DataLookups) calls it, with the postal dictionary open.
        BasConst.PDCONNECTION_POST.Open()
        Assert.Equal(code, basKeisan.PF_YBCODERET(post, town & rest))
        BasConst.PDCONNECTION_POST.Close()
    End Sub

End Class
