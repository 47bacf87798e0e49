Imports System.Reflection
Imports System.Text
Imports System.Text.RegularExpressions
Imports SyreVex
Imports SyreVex.basOledb

' M25 of the jobs survey: the section list (区分表) and the 割符 slips of a section run, printed from their preview
' (dRSectionPreview) to the PDF printer (CUPS' cups-pdf queue "PDF", pages in ~/PDF), the list's CSV, and the 割付 layout
' editor (dRSectionWarifuFormat). The selection screen (MS0201) opened as FMMenu.SRetSelect opens it on a data folder of
' TestData with its three records (postcodes 100-0001, 530-0001, 460-0001) selected, the section dialog (DrSection)
' opened by the strip's item and run with sections of one record; message boxes answered with their first button.
Public Class SectionListTests
    Implements IDisposable

    Private Shared ReadOnly Forms As SyreVex.My.MyProject.MyForms = SyreVex.My.MyProject.Forms
    Private ReadOnly Boxes As New Answerer
    Private ReadOnly Dir As String = TestData.OpenNew()
        Private ReadOnly Pdf As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF")
    Private ReadOnly Before As New List(Of String)

    Public Sub New()
        TestData.ShowMain(menuStart:=False)
        BasConst.PD_SYORI.sDispMenu = "MM0101"
        If Directory.Exists(Pdf) Then Before.AddRange(Directory.GetFiles(Pdf))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Boxes.Dispose()
        BasConst.PD_DATATABLE_SECTIONSET = Nothing      ' the run's settings, which leaving the selection screen drops
        For Each f In Application.OpenForms.Cast(Of Form)().Concat(Handled).ToArray()
            f.Dispose()
        Next
    End Sub

    ' The whole database selected on the selection screen, and its section dialog run with sections of one record
    ' (区分枚数 1); then the test's hand on the dialog, which it closes.
    Private Sub RunSection(hand As Action(Of DrSection))
        SelectAll()
        OnDialog(Of DrSection)(Sub(d)
                                   d.textNumOfKuwake.Text = "1"
                                   d.buttonSectionRun.PerformClick()
                                   Try
                                       hand(d)
                                   Finally
                                       d.buttonClose.PerformClick()
                                   End Try
                               End Sub, active:=True)
        Click("SectionWork")
    End Sub

    ' When the preview (dRSectionPreview) opens, the test's hand on it, then its close (also when the hand fails: no
    ' window is left waiting).
    Private Sub Preview(hand As Action(Of dRSectionPreview))
        OnDialog(Of dRSectionPreview)(Sub(p)
                                          Try
                                              hand(p)
                                          Finally
                                              p.Close()
                                          End Try
                                      End Sub, active:=True)
    End Sub

    ' The preview's 印刷 with the printer dialog (dRPrinter) confirmed.
    Private Sub Print(p As dRSectionPreview)
        OnDialog(Of dRPrinter)(Sub(d) d.buttonOK.PerformClick(), active:=True)
        p.btnPrintDialog.PerformClick()
    End Sub

    ' The words of the pages cups-pdf writes for the test's next print (the next new PDF whose text has the marker), with
    ' their place on the page in points, and its page count; Nothing if none comes.
    Private Function Page(marker As String, ByRef pages As Integer) As List(Of (Text As String, X As Double, Y As Double))
        For i = 1 To 300
            For Each f In If(Directory.Exists(Pdf), Directory.GetFiles(Pdf), {}).Except(Before).ToArray()
                If File.GetLastWriteTime(f) > Now.AddSeconds(-1) Then Continue For     ' cups-pdf may still write it
                Before.Add(f)
                Dim html As String = Run("pdftotext", "-bbox """ & f & """ -")
                If Not html.Contains(marker) Then Continue For
                pages = Regex.Matches(html, "<page ").Count
                Return Regex.Matches(html, "<word xMin=""([\d.]+)"" yMin=""([\d.]+)""[^>]*>([^<]*)</word>").Cast(Of Match)() _
                    .Select(Function(m) (m.Groups(3).Value, CDbl(m.Groups(1).Value), CDbl(m.Groups(2).Value))).ToList()
            Next
            Application.DoEvents()
            Threading.Thread.Sleep(100)
        Next
        Return Nothing
    End Function

    Private Shared Function Run(exe As String, args As String) As String
        Using p As Process = Process.Start(New ProcessStartInfo(exe, args) With {.UseShellExecute = False, .RedirectStandardOutput = True})
            Dim text As String = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return text
        End Using
    End Function

    ' 区分表: the list of the run's sections (MailTotal) printed: one line a section, 7 mm apart, under the title at
    ' 25 mm from the left (10 mm in from the 4.8 mm margin and 10 mm more), with its count, print numbers and slips.
    <Fact>
    Public Sub SectionList_PrintsTheSectionsOfTheRun()
        Preview(Sub(p) Print(p))
        RunSection(Sub(d) d.buttonSectionList.PerformClick())
        Dim pages As Integer
        Dim words = Page("区分一覧表", pages)
        Assert.NotNull(words)
        Assert.Equal(1, pages)
        Assert.InRange(words.First(Function(w) w.Text = "区分一覧表").X, 25 / 25.4 * 72 - 1.5, 25 / 25.4 * 72 + 1.5)
        Dim rows = {"10000", "46000", "53000"}.Select(Function(s) words.First(Function(w) w.Text = s).Y).ToArray()
        Assert.Equal(7 / 25.4 * 72, rows(1) - rows(0), 1)
        Assert.Equal(7 / 25.4 * 72, rows(2) - rows(1), 1)
        Assert.Equal({"区番号のテーブルがありません。郵便辞書を更新してください。", "処理を実行しますか？", "処理が完了しました。"}, Boxes.Texts)
    End Sub

    ' 割符 (A4, ten slips a sheet): one slip a section, 59 mm apart, the section code as 3+2 digits; the page setting
    ' (dRSectionWarifuPageSetting) moves the sheet's top margin to 10 mm, lower than the 4.8 mm the preview sets.
    <Fact>
    Public Sub Warifu_PrintsASlipASectionWithThePageSetting()
        Dim top As Double
        OnDialog(Of dRSectionWarifuPageSetting)(Sub(s)
                                                    s.Controls.Find("textMarginTop", True)(0).Text = "10.00"
                                                    s.buttonOK.PerformClick()
                                                End Sub, active:=True)
        Preview(Sub(p)
                    Print(p)
                    top = Page("100-00", 0).First(Function(w) w.Text = "100-00").Y
                    p.btnPageSetting.PerformClick()
                    Print(p)
                End Sub)
        RunSection(Sub(d)
                       d.radioA4.Checked = True
                       d.buttonSectionTally.PerformClick()
                   End Sub)
        Dim pages As Integer
        Dim words = Page("100-00", pages)
        Assert.Equal(1, pages)
        Dim codes = {"100-00", "460-00", "530-00"}.Select(Function(s) words.First(Function(w) w.Text = s)).ToArray()
        Assert.Equal(59 / 25.4 * 72, codes(1).X - codes(0).X, 1)
        Assert.Equal(59 / 25.4 * 72, codes(2).X - codes(1).X, 1)
        Assert.Equal(codes(0).Y, codes(2).Y, 1)
        Assert.Equal((39 - 19) * 0.72, codes(0).Y - top, 1)         ' margins in 1/100 inch: 10 mm is kept as 39
        Assert.Equal(3, words.Where(Function(w) w.Text = "1/1").Count())
    End Sub

    ' CSV出力: the list's sections written as the file the save dialog names (Shift_JIS), with the program's message.
    <Fact>
    Public Sub SectionList_WritesTheCsv()
        Dim csv As String = Dir & "区分.csv"
        ' The save dialog (Mono's dialog form) given the path and its OK.
        Dim pick As New Timer With {.Interval = 100}
        AddHandler pick.Tick, Sub()
                                  For Each f In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.GetType().Name = "DialogForm").ToArray()
                                      Dim d As Object = f.GetType().GetField("owner", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)
                                      CType(GetType(FileDialog).GetField("fileNameComboBox", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(d), ComboBox).Text = csv
                                      CType(GetType(FileDialog).GetField("openSaveButton", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(d), Button).PerformClick()
                                  Next
                              End Sub
        pick.Start()
        Preview(Sub(p) p.btnOutput.PerformClick())
        RunSection(Sub(d) d.buttonSectionList.PerformClick())
        pick.Dispose()
        Dim lines = File.ReadAllLines(csv, Encoding.GetEncoding("Shift_JIS"))
        Assert.Equal("""区分№"",""区分"",""件数"",""印刷№"",""割符数""", lines(1))
        Assert.Equal({"""1"",""10000"",""1"",""1～1"",""1""", """2"",""46000"",""1"",""2～2"",""1""", """3"",""53000"",""1"",""3～3"",""1"""}, lines.Skip(2))
        Assert.Equal("CSV出力が完了しました。", Boxes.Texts.Last())
    End Sub

    ' 割付 layout editor: opened from the 割符 preview (割符文字サイズ → 編集) on the default items of its settings, the 区分
    ' item clicked and narrowed to 80 % (文字幅, dRSectionWarifuScal); F7 保存 writes the layout into WarifuImage of
    ' _hojyo.mdb, and the preview then prints the slips in it (the date item, from the dialog's 処理日付, at 10 mm from the
    ' slip's corner; no fixed 区分№ label).
    <Fact>
    Public Sub WarifuLayout_SavesAndPrintsTheUsersLayout()
        OnDialog(Of dRSectionWarifuFormat)(Sub(f)
                                               NarrowTheSectionItem(f)
                                               f.fncMenu.Items("Save").PerformClick()
                                               f.fncMenu.Items("Close").PerformClick()
                                           End Sub, active:=True)
        Preview(Sub(p)
                    p.itemEdit.PerformClick()
                    Print(p)
                End Sub)
        RunSection(Sub(d)
                       d.radioSingle.Checked = True
                       d.checkDatePrint.Checked = True
                       d.buttonSectionTally.PerformClick()
                   End Sub)
        Assert.Equal("0:80,1:100,5:100,2:100,3:100,8:100", PF_EXECUTESCALAR("Select Group_Concat(ImgDataNo & ':' & ImgHenpei) From (Select ImgDataNo, ImgHenpei From WarifuImage Order By AutoNo)", 2, False))
        Dim pages As Integer
        Dim words = Page(Today.ToString("yyyy/MM/dd"), pages)
        Assert.NotNull(words)
        Assert.Equal(3, pages)
        Assert.DoesNotContain(words, Function(w) w.Text = "区分")
        Assert.InRange(words.First(Function(w) w.Text = Today.ToString("yyyy/MM/dd")).X, (98 * 0.254 + 10.05) / 25.4 * 72 - 1.5, (98 * 0.254 + 10.05) / 25.4 * 72 + 1.5)
        Assert.Contains("保存を実行しますか？", Boxes.Texts)
    End Sub

    ' 割付 layout editor opened as the preview opens it: the 区分 item narrowed to 80 %, undone (Ctrl+Z) and redone
    ' (Ctrl+Y); F7 保存 writes the redone 80 %.
    <Fact>
    Public Sub WarifuLayout_RedoRestoresTheUndoneEdit()
        OnDialog(Of dRSectionWarifuFormat)(Sub(f)
                                               Dim item = NarrowTheSectionItem(f)
                                               For Each key In {Keys.Z, Keys.Y}
                                                   GetType(Control).GetMethod("OnKeyUp", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(item, {New KeyEventArgs(Keys.Control Or key)})
                                               Next
                                               f.fncMenu.Items("Save").PerformClick()
                                               f.fncMenu.Items("Close").PerformClick()
                                           End Sub, active:=True)
        Using f As New dRSectionWarifuFormat
            f.ShowDialog()
        End Using
        Assert.Equal("0:80,1:100,5:100,2:100,3:100,8:100", PF_EXECUTESCALAR("Select Group_Concat(ImgDataNo & ':' & ImgHenpei) From (Select ImgDataNo, ImgHenpei From WarifuImage Order By AutoNo)", 2, False))
    End Sub

    ' 割付 layout editor: the 区分番号 item (picImg1) copied and pasted five times (picImg6 to picImg10), then dragged
    ' alone by 20 × 10 pixels: it moves, and picImg10, whose name begins with its name, stays where its row has it.
    <Fact>
    Public Sub WarifuLayout_DragMovesOnlyTheDraggedItem()
        Dim item, tenth As Control, start, at As Drawing.Point, tenthRow As Integer = -1
        OnDialog(Of dRSectionWarifuFormat)(Sub(f)
                                               Dim other = CType(f.fncMenu.Items("Other"), ToolStripMenuItem)
                                               item = f.Controls.Find("picImg1", True)(0)
                                               Press(item, New Drawing.Size)
                                               other.DropDownItems("Copy").PerformClick()
                                               For i = 1 To 5
                                                   other.DropDownItems("Pasting").PerformClick()
                                               Next
                                               tenth = f.Controls.Find("picImg10", True)(0)
                                               at = tenth.Location
                                               Press(f.Controls.Find("picImg0", True)(0), New Drawing.Size)      ' the pasted items unselected
                                               start = item.Location
                                               Press(item, New Drawing.Size(20, 10))
                                               tenthRow = CType(f.GetType().GetField("S_DATATABLE_FORMAT", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f), DataTable).Select("CtlName = 'picImg10'")(0)("CtlLeft")
                                               f.fncMenu.Items("Close").PerformClick()
                                           End Sub, active:=True)
        Using f As New dRSectionWarifuFormat
            f.ShowDialog()
        End Using
        Assert.Equal(start + New Drawing.Size(20, 10), item.Location)
        Assert.Equal(at, tenth.Location)
        Assert.Equal(at.X, tenthRow)
    End Sub

    ' In the 割付 layout editor f: the 区分 item (picImg0) clicked and narrowed to 80 % (文字幅, dRSectionWarifuScal).
    Private Shared Function NarrowTheSectionItem(f As dRSectionWarifuFormat) As Control
        OnDialog(Of dRSectionWarifuScal)(Sub(w)
                                             w.textScal.Text = "80"
                                             w.buttonOK.PerformClick()
                                         End Sub, active:=True)
        Dim item = f.Controls.Find("picImg0", True)(0)
        Dim down As New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0)
        GetType(Control).GetMethod("OnMouseDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(item, {down})
        GetType(Control).GetMethod("OnMouseUp", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(item, {down})
        CType(f.fncMenu.Items("Other"), ToolStripMenuItem).DropDownItems("FontWidth").PerformClick()
        Return item
    End Function

End Class
