Imports SyreVex
Imports SyreVex.basOledb

' Edition 3 (/rp): a record whose layout field names a form, shown on the simple card FRCardSimp as the search opens
' it, and its 印刷 (PrintMenu) through the print menu DrPrintMenuSimp to the PDF printer.
Public Class SimpleCardTests
    Implements IDisposable

    Private ReadOnly Dir As String = TestData.OpenNew()
    Private ReadOnly Boxes As New Answerer

    Public Sub Dispose() Implements IDisposable.Dispose
        Boxes.Dispose()
        BasConst.PD_SYSTEM_SETTING.sSyskbn = 0
        ' The dialogs the program closes without disposing them (FRLines) are disposed here, not by the finalizer thread.
        For Each f In TestData.Handled.ToArray() : f.Dispose() : Next
        TestData.CloseAll()
    End Sub

    ' Edition 3 on the test database, its layout field F004 naming 伝票 (then the given SQL), and 検索発行 open.
    Private Shared Function OpenFind(ParamArray sql As String()) As FRFind
        PF_EXECUTENONQUERY("Update SSSetting Set LAYOUT_FIELD = 'F004'", 0, False)
        PF_EXECUTENONQUERY("Update DMData Set F004 = '伝票'", 0, False)
        For Each q In sql : PF_EXECUTENONQUERY(q, 0, False) : Next
        BasConst.PD_SYSTEM_SETTING.sSyskbn = 3
        Assert.True(basMask.PF_SETMDBCHANGE(TestData.MdbName))
        TestData.ShowMain()
        BasConst.PD_SYORI.sMenuRet = "MS0101"
        Dim find As New FRFind
        find.Show()
        Application.DoEvents()
        Return find
    End Function

    ' The card of record 2 (検索発行 by 登録番号, after OpenFind's SQL), once its preview has been built.
    Private Shared Function OpenCard(ParamArray sql As String()) As FRCardSimp
        Dim find = OpenFind(sql)
        find.Controls("textD_No").Text = "2"
        TestData.Click("FindRun")
        For i = 1 To 20 : Threading.Thread.Sleep(100) : Application.DoEvents() : Next      ' the card's preview
        Return Application.OpenForms.OfType(Of FRCardSimp)().Last()
    End Function

    <Fact>
    Public Sub PrintMenu_PrintsTheRecord()
        Dim before As String() = TestData.Pages()
        Dim find = OpenFind()
        find.Controls("textD_No").Text = "2"
        TestData.Click("FindRun")
        Assert.NotNull(Application.OpenForms.OfType(Of FRCardSimp)().LastOrDefault())
        ' The card builds its preview once its screen is idle; 印刷 is refused until it has one.
        For i = 1 To 20 : Threading.Thread.Sleep(100) : Application.DoEvents() : Next
        ' F5:印刷 on the print menu, and the menu closed.
        TestData.OnDialog(Of DrPrintMenuSimp)(Sub(m)
                                                  m.fncMenu.Items.Cast(Of ToolStripItem)().First(Function(x) CStr(x.Tag) = "PrintGo").PerformClick()
                                                  m.fncMenu.Items.Cast(Of ToolStripItem)().First(Function(x) CStr(x.Tag) = "Close").PerformClick()
                                              End Sub)
        TestData.Click("PrintMenu")
        Assert.NotEmpty(TestData.Handled)
        Assert.Contains("大阪府大阪市北区梅田1-1", TestData.Printed(before, "大阪府大阪市北区梅田1-1"))
        ' No error box (on Mono the card's paper check, which has no driver to ask, gives its paper notice).
        Assert.All(Boxes.Texts, Sub(t) Assert.DoesNotContain("Err", t))
    End Sub

    ' The card of a record whose form names a font this machine lacks (ＭＳ 明朝, as the forms MiteNor converts do): its
    ' preview tells the font once (under Mono the box, opened while the preview made its page, opened one more on every
    ' repaint).
    <Fact>
    Public Sub Find_WithAMissingFont_TellsItOnce()
        Boxes.Tick.Interval = 1500          ' the boxes left open a moment, as a user's are
        Dim find = OpenFind("Update PPImg00001 Set ImgFontName = 'ＭＳ 明朝'")
        find.Controls("textD_No").Text = "2"
        TestData.Click("FindRun")
        For i = 1 To 40 : Threading.Thread.Sleep(100) : Application.DoEvents() : Next      ' the card's preview
        Assert.Single(Boxes.Texts, Function(t) t.StartsWith("次のフォントがありません。"))
    End Sub

    ' F9:次へ onto a record whose layout field names no form, then that form picked in the card's layout box: the box
    ' takes it (under Mono it kept the earlier record's pick, so picking that form again changed nothing).
    <Fact>
    Public Sub PageDown_LayoutPickedInTheBoxTakes()
        Dim find = OpenFind("Update DMData Set F004 = 'x' Where D_No = 3", "Update SMMask Set F_Simplicity = '編集'",
                            "Update SMMask Set F_Setting = '印刷ＰＦ' Where F_No = 4")
        find.Controls("textField1").Text = "%0001"
        TestData.Click("FindRun")
        TestData.Click("DataRet")
        For i = 1 To 20 : Threading.Thread.Sleep(100) : Application.DoEvents() : Next      ' the card's preview
        TestData.Click("PageDown")
        Dim card = Application.OpenForms.OfType(Of FRCardSimp)().Last()
        Assert.Equal("3", card.Controls("textD_No").Text)
        Dim box = card.Controls.OfType(Of ComboBox)().Single()
        Assert.Equal("x", box.Text)
        box.SelectedIndex = box.FindStringExact("伝票")
        Assert.Equal("伝票", box.Text)
    End Sub

    ' The card of record 3 opened from the list's second row (the three found, in postcode order), its 氏名 typed and left,
    ' with a formula (SMKeisan: 住所1 = 氏名 & "様"): the card keeps the typed name and shows the result (the record was
    ' shown again by taking the work row's index for a row of the list, which found record 1 missing from the work rows
    ' and showed a fresh copy of record 3 as it was in the database).
    <Fact>
    Public Sub Formula_OnARecordFromTheList_KeepsTheTypedName()
        Dim find = OpenFind("Update SMMask Set F_Simplicity = '編集'", "Insert Into SMKeisan (Siki, Keka, RecCk) Values ('文[003]様', '[002]', False)")
        find.Controls("textField1").Text = "%0001"
        TestData.Click("FindRun")
        For i = 1 To 10 : Threading.Thread.Sleep(100) : Application.DoEvents() : Next      ' the list's rows
        Dim grid = CType(Application.OpenForms.OfType(Of FRGrid)().Last().Controls("dgvRead"), DataGridView)
        grid.CurrentCell = grid(1, 1)
        TestData.Click("DataRet")
        For i = 1 To 20 : Threading.Thread.Sleep(100) : Application.DoEvents() : Next      ' the card's preview
        Dim card = Application.OpenForms.OfType(Of FRCardSimp)().Last()
        Assert.Equal("3", card.Controls("textD_No").Text)
        Dim name = card.Controls("textField3")
        TestData.Typed(name, "田中一")
        Assert.Equal("田中一", name.Text)
        Assert.Equal("田中一様", card.Controls("textField2").Text)
        Assert.Equal(1, BasConst.PD_DATATABLE_WORK.Rows.Count)
    End Sub

    ' F4:明細 on the card of a record with a 明細 field (品名): the lines window opens, and a line typed there and kept by its
    ' F7 (保存) is in the record's work lines (before, the window was made but never shown).
    <Fact>
    Public Sub Lines_KeepsTheTypedLine()
        TestData.LinesField()
        OpenCard()
        TestData.OnDialog(Of FRLines)(Sub(d)
                                          Dim g = CType(d.Controls("LineGrid"), DataGridView)
                                          g.CurrentCell = g(g.Columns("F005").Index, 0)
                                          g.BeginEdit(True) : g.EditingControl.Text = "りんご" : g.NotifyCurrentCellDirty(True)
                                          d.FncMenu.Items.Cast(Of ToolStripItem)().First(Function(x) CStr(x.Tag) = "Save").PerformClick()
                                          d.Close()
                                      End Sub)
        TestData.Click("Lines")
        Assert.Equal("りんご", PF_EXECUTESCALAR("Select F005 From DWDataLines Where D_No = 2 And L_No = 1", 1))
    End Sub

    ' 一括印刷 (AllPrint) of the list (MS0601, FRList) whose rows are records 1 and 2, both naming 伝票: the print menu's
    ' copy-count box emptied (one copy of each record) and F5:印刷 print both records (the empty box was converted for
    ' the second record, which threw, and the job stopped after the first page with an error).
    <Fact>
    Public Sub ListAllPrint_WithTheCopyCountEmpty_PrintsEveryRecord()
        PF_EXECUTENONQUERY("Update SSSetting Set LAYOUT_FIELD = 'F004'", 0, False)
        PF_EXECUTENONQUERY("Update DMData Set F004 = '伝票'", 0, False)
        Assert.True(basMask.PF_SETMDBCHANGE(TestData.MdbName))
        TestData.ShowMain()
        BasConst.PD_SYORI.sMenuRet = "MS0601"
        Dim fr As New FRList With {.MdiParent = SyreVex.My.MyProject.Forms.FMMain}
        fr.Show()
        Application.DoEvents()
        Dim dgv = CType(fr.Controls("DgvData"), DataGridView)
        For Each no In {"1", "2"}
            dgv.CurrentCell = dgv.Rows(CInt(no) - 1).Cells("D_No")
            dgv.Focus() : dgv.BeginEdit(True) : dgv.EditingControl.Text = no : dgv.NotifyCurrentCellDirty(True)
            dgv.CurrentCell = dgv.Rows(CInt(no)).Cells("F003")
        Next
        Dim before As String() = TestData.Pages()
        TestData.OnDialog(Of DrPrintMenuSimp)(Sub(m)
                                                  m.textPages.Focus()
                                                  m.textPages.Text = ""
                                                  m.textStart.Focus()
                                                  m.fncMenu.Items.Cast(Of ToolStripItem)().First(Function(x) CStr(x.Tag) = "PrintGo").PerformClick()
                                                  m.fncMenu.Items.Cast(Of ToolStripItem)().First(Function(x) CStr(x.Tag) = "Close").PerformClick()
                                              End Sub)
        TestData.Click("AllPrint")
        Dim text As String = TestData.Printed(before, "大阪府大阪市北区梅田1-1")
        Assert.Contains("東京都千代田区千代田1-1", text)
        Assert.Contains("大阪府大阪市北区梅田1-1", text)
        Assert.All(Boxes.Texts, Sub(t) Assert.DoesNotContain("できませんでした", t))
    End Sub

    ' A copy count that is no whole number (a) typed into the card's print menu and left for another box: no error (it
    ' was read by Integer.Parse inside the box's Validated handler, whose exception left the menu).
    <Fact>
    Public Sub PrintMenu_CopyCountNotANumber_IsLeftWithoutAnError()
        OpenCard()
        Dim errors As New List(Of Exception)
        Dim caught As Threading.ThreadExceptionEventHandler = Sub(s, e) errors.Add(e.Exception)
        AddHandler Application.ThreadException, caught
        Dim left As Boolean = False
        TestData.OnDialog(Of DrPrintMenuSimp)(Sub(m)
                                                  Try
                                                      m.textPages.Focus()
                                                      m.textPages.Text = "a"
                                                      m.checkHistory.Focus()
                                                      left = True
                                                  Finally
                                                      m.textPages.Text = "1"      ' the menu closed (its close validates the box)
                                                      m.Close()
                                                  End Try
                                              End Sub)
        TestData.Click("PrintMenu")
        RemoveHandler Application.ThreadException, caught
        Assert.Empty(errors)
        Assert.True(left)
    End Sub

    ' The card of a record on 伝票, and in its layout box the form 伝票2 picked, which has no default printer row: no
    ' error, and the card shows no preview, so that 印刷 is refused (the preview's build read the missing row, and its
    ' exception came back through the Async Sub onto the screen's thread: .NET's unhandled-exception box, and the card
    ' kept showing the preview of 伝票).
    <Fact>
    Public Sub LayoutPicked_FormWithoutADefaultPrinter_ShowsNoPreview()
        Dim card = OpenCard("Insert Into PPTable (FormNo, FormName, FormPcnt) Values (2, '伝票2', 1)",
                            "Insert Into PPPrinter (PFormNo, PFormName, SettingNo, PrinterName, PaperName, DefaultCheck) Values (2, '伝票2', 1, 'PDF', 'A4', False)",
                            "Update SMMask Set F_Simplicity = '編集'", "Update SMMask Set F_Setting = '印刷ＰＦ' Where F_No = 4")
        Dim preview = card.Controls.OfType(Of PrintPreviewControl)().Single()
        Assert.NotNull(preview.Document)
        Dim errors As New List(Of Exception)
        Dim caught As Threading.ThreadExceptionEventHandler = Sub(s, e) errors.Add(e.Exception)
        AddHandler Application.ThreadException, caught
        Dim box = card.Controls.OfType(Of ComboBox)().Single()
        box.Focus()
        box.DroppedDown = True
        box.SelectedIndex = box.FindStringExact("伝票2")
        box.DroppedDown = False
        For i = 1 To 20 : Threading.Thread.Sleep(100) : Application.DoEvents() : Next
        RemoveHandler Application.ThreadException, caught
        Assert.Empty(errors)
        Assert.Null(preview.Document)
    End Sub

    ' The card's preview is built on the screen's thread: with cross-thread calls checked (as .NET checks them under a
    ' debugger) the card shows its preview and its paper notice without an error (built on a worker thread, the notice's
    ' box and the preview control were used from there, and the check threw).
    <Fact>
    Public Sub Find_PreviewIsBuiltOnTheScreensThread()
        Control.CheckForIllegalCrossThreadCalls = True
        Try
            OpenCard()
        Finally
            Control.CheckForIllegalCrossThreadCalls = False
        End Try
        Dim card = Application.OpenForms.OfType(Of FRCardSimp)().Last()
        Assert.NotNull(card.Controls.OfType(Of PrintPreviewControl)().Single().Document)
        Assert.All(Boxes.Texts, Sub(t) Assert.DoesNotContain("できませんでした", t))
    End Sub

    ' The card's function strip after 印刷's menu has printed and closed: its items are on again (under Mono the menu,
    ' shown by ShowDialog, read them off from the main window its modal loop had disabled, and left them off).
    <Fact>
    Public Sub PrintMenu_LeavesTheCardsStripOn()
        OpenCard()
        Dim before As String() = TestData.Pages()
        TestData.OnDialog(Of DrPrintMenuSimp)(Sub(m) m.fncMenu.Items.Cast(Of ToolStripItem)().First(Function(x) CStr(x.Tag) = "PrintGo").PerformClick())
        TestData.Click("PrintMenu")
        Assert.Contains("大阪府大阪市北区梅田1-1", TestData.Printed(before, "大阪府大阪市北区梅田1-1"))
        Dim strip = SyreVex.My.MyProject.Forms.FMMain.FncMenu
        Assert.True(strip.Enabled)
        Assert.All(strip.Items.Cast(Of ToolStripItem)().Where(Function(x) {"PrintMenu", "Search", "Close"}.Contains(x.Name)), Sub(x) Assert.True(x.Enabled, x.Name))
    End Sub

    ' A date field (日付) given a text that is no date (2024/13/01) on the card of record 2: leaving the box and F9:次へ
    ' tell it (the box's write into the work row threw out of Leave, which ended the program, and F9's copy of the card
    ' into the work row stopped at the field without a word, the fields after it left unsaved).
    <Fact>
    Public Sub DateFieldNotADate_IsTold()
        TestData.FieldColumn("F005 DATETIME")
        PF_EXECUTENONQUERY("Insert Into SMMask (F_No, F_Name, F_Type, F_Leng, F_Ime, F_Section, F_Overlap, F_Dnp) Values (5, '日付', '日付', 10, '半角英数', False, False, False)", 0, False)
        Dim card = OpenCard("Update SMMask Set F_Simplicity = '編集'")
        Dim box = card.Controls("textField5")
        TestData.Typed(box, "2024/13/01")
        TestData.Click("PageDown")
        Assert.Contains(Boxes.Texts, Function(t) t.StartsWith("更新エラー"))
    End Sub

    ' F4:明細 on the card opened in history mode (MS0301) for record 2, whose earlier issue 7 holds lines 1 and 2, with 3
    ' lines set: the lines window shows those lines under the card's issue (they were sent to the work database, which
    ' has no DHDataLines, and counted and read from the data database, so the window stayed empty).
    <Fact>
    Public Sub History_Lines_ShowsTheIssuesLines()
        TestData.LinesField()
        PF_EXECUTENONQUERY("Insert Into DHDataLines (W_No, D_No, L_No, F005) Values (7, 2, 1, 'りんご')", 0, False)
        PF_EXECUTENONQUERY("Insert Into DHDataLines (W_No, D_No, L_No, F005) Values (7, 2, 2, 'みかん')", 0, False)
        Dim find = OpenFind()
        BasConst.PD_SYORI.sMenuRet = "MS0301"
        find.Controls("textD_No").Text = "2"
        TestData.Click("FindRun")
        For i = 1 To 20 : Threading.Thread.Sleep(100) : Application.DoEvents() : Next      ' the card's preview
        Dim shown As New List(Of String)
        TestData.OnDialog(Of FRLines)(Sub(d)
                                          Try
                                              Dim g = CType(d.Controls("LineGrid"), DataGridView)
                                              For Each r As DataGridViewRow In g.Rows : shown.Add(CStr(r.Cells("F005").FormattedValue)) : Next
                                          Finally
                                              d.Dispose()     ' (Close leaves the window that its Load closed up under Mono)
                                          End Try
                                      End Sub)
        TestData.Click("Lines")
        Assert.Equal({"りんご", "みかん"}, shown.Where(Function(t) t <> "").ToArray())
    End Sub

End Class
