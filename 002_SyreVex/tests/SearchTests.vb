Imports System.Reflection
Imports SyreVex
Imports SyreVex.basOledb

' The search-issue jobs (M1–M14 of the jobs survey): FRFind opened as FMMenu.SMenuRet opens it for MS0101, on a data
' folder of TestData (郵便番号 F001, 住所1 F002, 氏名 F003, 変換コメント F004), each job run by clicking the item of the
' function strip that the screen itself builds; message boxes answered with their first button.
Public Class SearchTests
    Implements IDisposable

    Private Shared ReadOnly Forms As SyreVex.My.MyProject.MyForms = SyreVex.My.MyProject.Forms
    Private ReadOnly Dir As String = TestData.OpenNew()
    Private ReadOnly Boxes As New Answerer

    Public Sub New()
        ' The main window as the program has it after its start (its own start and exit jobs are not these).
        TestData.ShowMain()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Boxes.Dispose()
        BasConst.PD_SYSTEM_SETTING.sSyskbn = 0
        BasConst.PD_SYSTEM_SETTING.sOriginalForm = False
        For Each f In Application.OpenForms.Cast(Of Form)().ToArray()
            f.Dispose()
        Next
    End Sub

    ' 検索発行 as FMMenu.SMenuRet runs it for MS0101.
    Private Shared Function Find() As FRFind
        BasConst.PD_SYORI.sMenuRet = "MS0101"
        Dim fr As New FRFind
        fr.Show()
        Application.DoEvents()
        Return fr
    End Function

    ' A key pressed on a screen, as its own key handler takes it.
    Private Shared Sub Key(fr As Form, k As Keys)
        GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(fr, {New KeyEventArgs(k)})
        Application.DoEvents()
    End Sub

    ' A function key as Mono's own shortcut handling (ProcessCmdKey) takes it, before the screen's key handler.
    Private Shared Sub Shortcut(fr As Form, k As Keys)
        fr.PreProcessMessage(Message.Create(fr.Handle, &H100, New IntPtr(k), IntPtr.Zero))
        Application.DoEvents()
    End Sub

    Private Shared Function Open(Of T As Form)() As T
        Application.DoEvents()
        Return Application.OpenForms.OfType(Of T)().LastOrDefault(Function(f) Not f.IsDisposed)
    End Function

    Private Shared Function Data(sql As String) As String
        Return PF_EXECUTESCALAR(sql, 0, False)
    End Function

    Private Shared Function Work(sql As String) As String
        Return PF_EXECUTESCALAR(sql, 1, False)
    End Function

    ' The card of one record, found by its name.
    Private Shared Function Card(name As String) As FRCard
        Find().Controls("textField3").Text = name
        Click("FindRun")
        Return Open(Of FRCard)()
    End Function

    ' The record's print layout is kept in 変換コメント, as the field setting's 印刷ＰＦ keeps it in SSSetting.
    Private Shared Sub LayoutField()
        PF_EXECUTENONQUERY("Update SSSetting Set LAYOUT_FIELD = 'F004'", 0, False)
        PF_EXECUTENONQUERY("Update DMData Set F004 = '伝票'", 0, False)
        Assert.True(basMask.PF_SETMDBCHANGE(TestData.MdbName))
    End Sub

    ' M1: no hit gives the program's message, one hit opens the card on it, several open the list and its Enter the card.
    <Fact>
    Public Sub FindRun_MessageCardOrList()
        Find().Controls("textField3").Text = "該当なし"
        Click("FindRun")
        Assert.Contains("該当するデータがありません。", Boxes.Texts)
        Assert.Null(Open(Of FRCard)())
        Open(Of FRFind)().Controls("textField3").Text = "鈴木"
        Click("FindRun")
        Assert.Equal("2", Open(Of FRCard)().Controls("textD_No").Text)
        Open(Of FRCard)().Dispose()
        Find().Controls("textField3").Text = ""
        Open(Of FRFind)().Controls("textField1").Text = "%0001"
        Click("FindRun")
        Dim grid = Open(Of FRGrid)()
        Assert.Equal(3, CType(grid.Controls("dgvRead"), DataGridView).RowCount)
        CType(grid.Controls("dgvRead"), DataGridView).CurrentCell = CType(grid.Controls("dgvRead"), DataGridView)(1, 2)
        Click("DataRet")
        Assert.Equal("鈴木花子", Open(Of FRCard)().Controls("textField3").Text)
        Assert.Equal("2", Work("Select D_No From DWData"))
    End Sub

    ' M1: in the list sorted by a column head, DataRet opens the card on the row chosen, not on the row that stood there
    ' before the sort, and Grid goes back to the list on that row.
    <Fact>
    Public Sub FindRun_SortedListOpensTheChosenRow()
        Find().Controls("textField1").Text = "%0001"
        Click("FindRun")
        Dim g = CType(Open(Of FRGrid)().Controls("dgvRead"), DataGridView)
        g.Sort(g.Columns("D_No"), System.ComponentModel.ListSortDirection.Descending)
        g.CurrentCell = g(1, 0)
        Click("DataRet")
        Assert.Equal("3", Open(Of FRCard)().Controls("textD_No").Text)
        Click("Grid")
        Assert.Equal("3", CType(Open(Of FRGrid)().Controls("dgvRead"), DataGridView).CurrentRow.Cells("D_No").Value.ToString())
    End Sub

    ' M2: a new card saved (after the program's question) becomes a DMData row under the next data number, and the
    ' counter in SSSetting moves on; an edited card is written back to its row.
    <Fact>
    Public Sub AddNewAndSave_WritesTheMasterRow()
        Find()
        Click("AddNew")
        Dim fr = Open(Of FRCard)()
        fr.Controls("textField3").Text = "新規花子"
        Click("Save")
        Assert.Contains("新規登録しますか？", Boxes.Texts)
        Assert.Equal("4", Data("Select D_No From DMData Where F003 = '新規花子'"))
        Assert.Equal("5", Data("Select DATANO_COUNT From SSSetting"))
        fr.Controls("textField2").Text = "東京都港区1-1"
        Click("Save")
        Assert.Equal("東京都港区1-1", Data("Select F002 From DMData Where D_No = 4"))
    End Sub

    ' M2: a 数値 field with a format (#,##0) over a number column: the card shows the record's number in that format, and
    ' the record saved keeps the number, without an error box.
    <Fact>
    Public Sub NumberField_ShownInItsFormatAndKept()
        TestData.FieldColumn("F006 INTEGER")
        PF_EXECUTENONQUERY("Insert Into SMMask (F_No, F_Name, F_Type, F_Leng, F_Ime, F_InputMask, F_Section, F_Overlap, F_Dnp) Values (6, '金額', '数値', 8, '半角英数', '#,##0', False, False, False)", 0, False)
        PF_EXECUTENONQUERY("Update DMData Set F006 = 1234 Where D_No = 1", 0, False)
        Assert.True(basMask.PF_SETMDBCHANGE(TestData.MdbName))
        Dim fr = Card("山田")
        Assert.Equal("1,234", fr.Controls("textField6").Text)
        Click("Save")
        Assert.Equal("1234", Data("Select F006 From DMData Where D_No = 1"))
        Assert.Equal({"更新しますか？", "更新しました。"}, Boxes.Texts)
    End Sub

    ' M2: CopyAddNew (Ctrl+F1) makes an unsaved copy of the card; SaveAddNew (Ctrl+F7) saves it and makes the next copy.
    <Fact>
    Public Sub CopyAddNewAndSaveAddNew_AddACopy()
        Dim fr = Card("山田")
        Key(fr, Keys.Control Or Keys.F1)
        Assert.Equal("0", fr.Controls("textD_No").Text)
        Key(fr, Keys.Control Or Keys.F7)
        Assert.Equal("2", Data("Select Count(*) From DMData Where F003 = '山田太郎'"))
        Assert.Equal("0", fr.Controls("textD_No").Text)
    End Sub

    ' M3: the card walks the list with PageDown/PageUp (a message at the end), Grid goes back to the list, Search to
    ' the search screen.
    <Fact>
    Public Sub PageDownPageUpGridSearch_Browse()
        Find().Controls("textField1").Text = "%0001"
        Click("FindRun")
        Click("DataRet")
        Dim fr = Open(Of FRCard)()
        Click("PageDown")
        Assert.Equal("3", fr.Controls("textD_No").Text)
        Click("PageUp")
        Click("PageUp")
        Assert.Contains("対象のデータがありません。", Boxes.Texts)
        Assert.Equal("1", fr.Controls("textD_No").Text)
        Click("Grid")
        Assert.NotNull(Open(Of FRGrid)())
        Click("DataRet")
        Click("Search")
        Assert.NotNull(Open(Of FRFind)())
    End Sub

    ' M2/M3: after a search that listed records, 新規 from the search screen, saved, and F1:新規 again on the card: PageUp
    ' goes back to the card saved (the work row's index was taken for a row of the earlier list, which found that
    ' record missing from the work rows and failed to copy it from list row -1, and the card stayed on the new one).
    <Fact>
    Public Sub AddNewTwiceAfterAList_PageUpShowsTheFirstNewCard()
        Find().Controls("textField1").Text = "%0001"
        Click("FindRun")
        Click("DataRet")
        Click("Search")
        Click("AddNew")
        Dim fr = Open(Of FRCard)()
        fr.Controls("textField3").Text = "新規一"
        Click("Save")
        Click("AddNew")
        fr.Controls("textField3").Text = "新規二"
        Click("PageUp")
        Assert.Equal("新規一", fr.Controls("textField3").Text)
        Assert.Equal("4", fr.Controls("textD_No").Text)
        Assert.Equal(2, BasConst.PD_DATATABLE_WORK.Rows.Count)
    End Sub

    ' M6/M7: Reserve puts the card into DRData; the reserve list (F9) shows it under its layout, Delete takes one out,
    ' the layout of its grid is saved into SMGridLayout, the last one out closes the list and 検索発行 then keeps F9 off
    ' (also after its message box). Without a layout field 予約一覧 is hidden and F9 opens nothing.
    <Fact>
    Public Sub ReserveAndReserveList()
        Dim fr = Find()
        Shortcut(fr, Keys.F9)
        Key(fr, Keys.F9)
        Assert.Null(Open(Of FRReserve)())
        LayoutField()
        Card("山田")
        Click("Reserve")
        Assert.Equal("1", Work("Select D_No From DRData"))
        Open(Of FRFind)().Controls("textField3").Text = "鈴木"
        Click("FindRun")
        Click("Reserve")
        Shortcut(Open(Of FRFind)(), Keys.F9)
        Dim rs = Open(Of FRReserve)()
        Assert.NotNull(rs)
        Click("LayoutSave")
        Assert.NotEqual("0", Data("Select Count(*) From SMGridLayout"))
        Click("Delete")
        Assert.Equal("1", Work("Select Count(*) From DRData"))
        BasConst.PD_DATAFOLDER_CHECK = True          ' as FMMain_Load leaves it (the menu comes back after the list)
        BasConst.PD_SYORI.sDispMenu = "MM0101"
        Click("Delete")
        Assert.Contains("データがありません。", Boxes.Texts)
        Assert.Null(Card("該当なし"))
        Assert.False(Forms.FMMain.FncMenu.Items("Reserve").Enabled)
    End Sub

    ' 単一印刷 on the reserve list sorted by a column prints the row shown as current: the print menu's index is that
    ' row's place in the reserve's table, not the grid's.
    <Fact>
    Public Sub ReserveSinglePrint_OnASortedListPrintsTheRowShown()
        LayoutField()
        Card("山田")
        Click("Reserve")
        Open(Of FRFind)().Controls("textField3").Text = "鈴木"
        Click("FindRun")
        Click("Reserve")
        Shortcut(Open(Of FRFind)(), Keys.F9)
        Dim g = CType(Open(Of FRReserve)().Controls("gridData"), DataGridView)
        g.Sort(g.Columns("W_No"), System.ComponentModel.ListSortDirection.Descending)
        g.CurrentCell = g.Rows(0).Cells("F003")
        Click("SinglePrint")
        Dim pm = Application.OpenForms.OfType(Of DrPrintMenu)().Single()
        Assert.Equal("鈴木花子", BasConst.PD_DATATABLE_PRINT.Rows(pm.CS_IndexStart)("F003"))
    End Sub

    ' F12 with a reserve pending asks, and Yes empties DRData and, with a 明細 field, DRDataLines before the menu.
    <Fact>
    Public Sub Close_DiscardsThePendingReserve()
        ReserveWithLines()
        Click("Close")
        Assert.True(Forms.FMMenu.Visible)
        Assert.Contains("保留中のデータがあります。閉じますか？", Boxes.Texts)
        Assert.Equal("0", Work("Select Count(*) From DRDataLines"))
        Assert.Equal("0", Work("Select Count(*) From DRData"))
    End Sub

    ' The card's F12 with a reserve pending asks as 検索発行's does, and Yes empties the reserve where it lives (the work file).
    <Fact>
    Public Sub CardClose_DiscardsThePendingReserve()
        ReserveWithLines()
        Card("鈴木")
        Click("Close")
        Assert.Contains("保留中のデータがあります。閉じますか？", Boxes.Texts)
        Assert.Equal("0", Work("Select Count(*) From DRDataLines"))
        Assert.Equal("0", Work("Select Count(*) From DRData"))
    End Sub

    ' A card reserved (F6) in a database with a 明細 field, the start's settings made as FMMain_Load leaves them (the menu
    ' comes back after the close).
    Private Sub ReserveWithLines()
        TestData.LinesField()
        LayoutField()
        Card("山田")
        Click("Reserve")
        BasConst.PD_DATAFOLDER_CHECK = True
        BasConst.PD_SYORI.sDispMenu = "MM0101"
    End Sub

    ' The reserve list's 明細 (F4) closed by its F12 closes the list to the menu after one question; Yes empties DRData.
    <Fact>
    Public Sub ReserveLines_CloseAsksOnce()
        ReserveWithLines()
        Shortcut(Open(Of FRFind)(), Keys.F9)
        Click("Lines")
        Menu(Open(Of FRLines)().FncMenu, "Close")
        For i = 1 To 20 : Application.DoEvents() : Threading.Thread.Sleep(50) : Next
        Assert.Equal({"保留中のデータがあります。閉じますか？"}, Boxes.Texts)
        Assert.Null(Open(Of FRReserve)())
        Assert.Equal("0", Work("Select Count(*) From DRData"))
    End Sub

    ' M8: ファイル入力 reads a CSV through the input dialog (all fields, header row) into DRData; the reserve list then
    ' shows it.
    <Fact>
    Public Sub FileInput_ReadsTheCsvIntoTheReserve()
        LayoutField()
        Dim csv As String = Dir & "入力.csv"
        File.WriteAllText(csv, "登録番号,郵便番号,住所1,氏名,変換コメント" & vbCrLf & "0,150-0001,東京都渋谷区神宮前1-1,田中一,伝票" & vbCrLf,
                          Text.Encoding.GetEncoding("Shift_JIS"))
        Dim dlg As Drdatareadwrite = Nothing
        TestData.OnDialog(Of Drdatareadwrite)(Sub(d)
                                         dlg = d
                                         d.Controls.Find("textFileSet", True)(0).Text = csv
                                         CType(d.Controls.Find("buttonAllSet", True)(0), Button).PerformClick()
                                         CType(d.Controls.Find("buttonRun", True)(0), Button).PerformClick()
                                         If d.Visible Then d.Close()
                                     End Sub)
        Find()
        Click("FileInput")
        dlg.Dispose()
        Assert.Contains("データ入力が完了しました。", Boxes.Texts)
        Assert.Equal("田中一", Work("Select F003 From DRData"))
        Click("Reserve")
        Assert.Equal(1, CType(Open(Of FRReserve)().Controls("gridData"), DataGridView).RowCount)
    End Sub

    ' M10: SaveReserve (Ctrl+F9) keeps the edited card as a dated master update in DYData (date and memo from its
    ' dialog); the master row stays as it was until the date.
    <Fact>
    Public Sub SaveReserve_SchedulesTheUpdate()
        Dim fr = Card("山田")
        fr.Controls("textField3").Text = "山田次郎"
        TestData.OnDialog(Of dRSaveReserve)(Sub(d)
                                       d.Controls.Find("textMemo", True)(0).Text = "転居"
                                       CType(d.Controls.Find("buttonOK", True)(0), Button).PerformClick()
                                   End Sub)
        Key(fr, Keys.Control Or Keys.F9)
        Assert.Equal("山田次郎", Data("Select F003 From DYData Where D_No = 1 And Update_Text = '転居'"))
        Assert.Equal("山田太郎", Data("Select F003 From DMData Where D_No = 1"))
    End Sub

    ' M5: PrintCopy (Ctrl+F5) turns the card into a copy under the next work number of SSSetting, a new issue of the
    ' same record: a copy of the copy takes the number after, and is what Reserve then puts into DRData.
    <Fact>
    Public Sub PrintCopy_MakesANewIssue()
        LayoutField()
        Dim fr = Card("山田")
        Dim n As Integer = CInt(Data("Select WorkNo_Count From SSSetting"))
        Key(fr, Keys.Control Or Keys.F5)
        Key(fr, Keys.Control Or Keys.F5)
        Assert.Equal((n + 2).ToString, Data("Select WorkNo_Count From SSSetting"))
        Assert.Equal("山田太郎", fr.Controls("textField3").Text)
        Click("Reserve")
        Assert.Equal((n + 1).ToString, Work("Select W_No From DRData Where D_No = 1"))
        Assert.Equal("1", Work("Select Count(*) From DRData"))
    End Sub

    ' M9: a definition saved from the input dialog (設定保存 → 新規) is the default one (既定 clears and sets it again,
    ' each after its own question); 自動入力 then reads its file with it, without the dialog, into DRData and opens
    ' the reserve list.
    <Fact>
    Public Sub AutoInput_ReadsTheDefaultDefinitionsFile()
        LayoutField()
        Dim csv As String = Dir & "自動.csv"
        File.WriteAllText(csv, "登録番号,郵便番号,住所1,氏名,変換コメント" & vbCrLf & "0,150-0001,東京都渋谷区神宮前1-1,田中一,伝票" & vbCrLf,
                          Text.Encoding.GetEncoding("Shift_JIS"))
        TestData.OnDialog(Of Drdatareadwrite)(Sub(d)
                                         d.Controls.Find("textFileSet", True)(0).Text = csv
                                         CType(d.Controls.Find("buttonAllSet", True)(0), Button).PerformClick()
                                         TestData.OnDialog(Of dRInOutSetting)(Sub(s)
                                                                         TestData.OnDialog(Of dRInOutSettingNew)(Sub(n)
                                                                                                            n.textNo.Text = "1"
                                                                                                            n.textTitle.Text = "自動"
                                                                                                            n.buttonOK.PerformClick()
                                                                                                        End Sub)
                                                                         Menu(s.fncMenu, "AddNew")
                                                                         Dim g = CType(s.Controls("dgvInOutSetting"), DataGridView)
                                                                         g.CurrentCell = g(2, 0)
                                                                         Menu(s.fncMenu, "Default")
                                                                         Menu(s.fncMenu, "Default")
                                                                         Menu(s.fncMenu, "Close")
                                                                     End Sub)
                                         Menu(d.fncMenu, "Save")
                                         Menu(d.fncMenu, "Close")
                                     End Sub)
        Find()
        Click("FileInput")
        Assert.Equal({"新規が完了しました。", "既定を解除しますか？", "既定に設定しますか？"}, Boxes.Texts.Skip(1))
        Click("AutoInput")
        Assert.Contains("データ入力が完了しました。", Boxes.Texts)
        Assert.Equal("田中一", Work("Select F003 From DRData"))
        Assert.NotNull(Open(Of FRReserve)())
    End Sub

    ' M11: 履歴呼出 (Ctrl+F10) lists the record's earlier issues (DHData) and 呼出 puts the chosen one's issue fields
    ' (those not marked 区分 in the field setting, here 変換コメント) into the card, the master fields staying; a
    ' record with no history gets the program's message instead.
    <Fact>
    Public Sub HistorySearch_RecallsAnEarlierIssue()
        PF_EXECUTENONQUERY("Update SMMask Set F_Section = False Where F_No = 4", 0, False)
        Assert.True(basMask.PF_SETMDBCHANGE(TestData.MdbName))
        PF_EXECUTENONQUERY("Insert Into DHData (Print_Date, W_No, D_No, F001, F002, F003, F004) Values ('2026-11-01 10:00:00', 7, 1, '100-0002', '東京都千代田区皇居外苑1-1', '山田太郎', '前回の品')", 0, False)
        Dim fr = Card("鈴木")
        Key(fr, Keys.Control Or Keys.F10)
        Assert.Contains("該当するデータがありません。", Boxes.Texts)
        fr.Dispose()
        fr = Card("山田")
        TestData.OnDialog(Of dRHistorySearch)(Sub(d)
                                         Dim g = CType(d.Controls("dgvRead"), DataGridView)
                                         g.CurrentCell = g(0, 0)
                                         Menu(d.fncMenu, "Copy")
                                     End Sub)
        Key(fr, Keys.Control Or Keys.F10)
        Assert.Equal("前回の品", fr.Controls("textField4").Text)
        Assert.Equal("東京都千代田区千代田1-1", fr.Controls("textField2").Text)
    End Sub

    ' M12: 明細 (F9) opens the card's detail lines; a line typed there and saved (F7, after the question) is kept in
    ' DMDataLines under the record; closing the lines window gives the card back.
    <Fact>
    Public Sub Lines_SavesTheDetailLines()
        TestData.LinesField()
        Dim fr = Card("山田")
        Click("Lines")
        Dim ln = Open(Of FRLines)()
        Assert.NotNull(ln)
        Dim g = CType(ln.Controls("LineGrid"), DataGridView)
        Assert.Equal(3, g.RowCount)
        g.CurrentCell = g(g.Columns("F005").Index, 0)
        g.CurrentCell.Value = "りんご"
        Menu(ln.FncMenu, "Save")
        Assert.Equal({"更新しますか？", "更新しました。"}, Boxes.Texts)
        Assert.Equal("りんご", Data("Select F005 From DMDataLines Where D_No = 1 And L_No = 1"))
        ln.Close()
        Assert.True(fr.Enabled)
    End Sub

    ' M12: a card 数値 field with its format (#,##0) that a formula sums from the lines (Sum[005] into [006]): the total
    ' the lines give it while 明細 is open (2,000) is kept by the lines' F7, not the record's old number.
    <Fact>
    Public Sub Lines_SaveKeepsTheFormattedTotal()
        TestData.LinesField()
        TestData.FieldColumn("F006 INTEGER")
        PF_EXECUTENONQUERY("Insert Into SMMask (F_No, F_Name, F_Type, F_Leng, F_Ime, F_InputMask, F_Section, F_Overlap, F_Dnp) Values (6, '金額', '数値', 8, '半角英数', '#,##0', False, False, False)", 0, False)
        PF_EXECUTENONQUERY("Insert Into SMKeisan (Siki, Keka, RecCk) Values ('Sum[005]', '[006]', False)", 0, False)
        PF_EXECUTENONQUERY("Update DMData Set F006 = 1234 Where D_No = 1", 0, False)
        Assert.True(basMask.PF_SETMDBCHANGE(TestData.MdbName))
        BasForm.PS_CLIENTAREA()                                            ' as the menu measures it: 明細 sized to show its lines
        Dim fr = Card("山田")
        Click("Lines")
        Dim ln = Open(Of FRLines)()
        Dim g = CType(ln.Controls("LineGrid"), DataGridView)
        g.CurrentCell = g(g.Columns("F005").Index, 0)
        g.BeginEdit(True)
        g.EditingControl.Text = "2000"
        g.NotifyCurrentCellDirty(True)
        g.CurrentCell = g(g.Columns("F005").Index, 1)
        g.CurrentCell = g(g.Columns("F005").Index, 2)                      ' as by use, 金額 follows a cell later
        Assert.Equal("2,000", fr.Controls("textField6").Text)
        Menu(ln.FncMenu, "Save")
        Assert.Equal("2000", Data("Select F006 From DMData Where D_No = 1"))
        Assert.Equal({"更新しますか？", "更新しました。"}, Boxes.Texts)
        ln.Close()
    End Sub

    ' M12: on a card laid out in カード画面設計 with the 明細 grid pasted on it (F3 明細設定 → カード画面に貼り付け, F7), a
    ' line typed into that grid is kept in DMDataLines by the card's F7 (保存), also under a record made by F1 新規; the
    ' card's strip has no 明細 (F4) from its opening on.
    <Fact>
    Public Sub CardGrid_SavesTheTypedLines()
        TestData.LinesField()
        Dim fs As New fSCset With {.MdiParent = Forms.FMMain}
        fs.Show()
        TestData.OnDialog(Of dSCMultiple)(Sub(d) d.popMenu.Items("CardSet").PerformClick())
        Click("GridSet")
        Click("Save")
        ' As the designer's close sets it, SMCARDFORM now holding the layout.
        BasConst.PD_SYSTEM_SETTING.sOriginalForm = True
        Find().Controls("textField1").Text = "%0001"                        ' 山田 from the list of all three
        Click("FindRun")
        Click("DataRet")
        Dim g = CType(Open(Of FRCard)().Controls(BasConst.CN_CARDGRID), DataGridView)
        Assert.Null(Forms.FMMain.FncMenu.Items("Lines"))                   ' the grid stands for 明細 (F4) from the start
        g.CurrentCell = g(g.Columns("F005").Index, 0)
        g.CurrentCell.Value = "りんご"
        Click("Save")
        Assert.Equal("りんご", Data("Select F005 From DMDataLines Where D_No = 1 And L_No = 1"))
        Click("AddNew")
        g.CurrentCell = g(g.Columns("F005").Index, 1)
        g.BeginEdit(True)
        g.EditingControl.Text = "みかん"
        Click("Save")
        Assert.Equal("みかん", Data("Select F005 From DMDataLines Where D_No = 4 And L_No = 2"))
    End Sub

    ' M13: データ連携 (F10) writes the card's record through the chosen linkage definition (delimited, quoted, with a
    ' header: 氏名 from field 3, 住所 from field 2, 宛名 calculated from field 3) into its text file, in a run no print
    ' has gone before (no column numbers of the print table yet).
    <Fact>
    Public Sub DataLinkage_WritesTheRecordToTheLinkageFile()
        PF_EXECUTENONQUERY("Insert Into SWDataLinkage (LinkageNo, LinkageName, LinkagePath, LinkageType, LinkageHeader) Values (1, '連携', '" & Dir & "連携.txt', 1, 1)", 0, False)
        PF_EXECUTENONQUERY("Insert Into SWDataLinkageField (LinkageNo, LinkageOrder, LinkageField, LinkageType, LinkageValue) Values (1, 1, '氏名', 2, '[003]')", 0, False)
        PF_EXECUTENONQUERY("Insert Into SWDataLinkageField (LinkageNo, LinkageOrder, LinkageField, LinkageType, LinkageValue) Values (1, 2, '住所', 2, '[002]')", 0, False)
        PF_EXECUTENONQUERY("Insert Into SWDataLinkageField (LinkageNo, LinkageOrder, LinkageField, LinkageType, LinkageValue) Values (1, 3, '宛名', 3, '[003] & ""様""')", 0, False)
        BasConst.PD_FNO = Nothing
        Card("山田")
        TestData.OnDialog(Of dRDataLinkage)(Sub(d)
                                       Dim g = CType(d.Controls.Find("gridLinkageList", True)(0), DataGridView)
                                       g.CurrentCell = g(1, 0)
                                       Menu(d.fncMenu, "PrintGo")
                                       Menu(d.fncMenu, "Close")
                                   End Sub)
        Click("DataLinkage")
        Assert.Equal({"""氏名"",""住所"",""宛名""", """山田太郎"",""東京都千代田区千代田1-1"",""山田太郎様"""}, File.ReadAllLines(Dir & "連携.txt", Text.Encoding.GetEncoding("Shift_JIS")))
    End Sub

    ' M14: with 郵便番号002 on 郵便番号 and 住所001 on 住所1 (the field setting's 機能), a postcode typed into a new card
    ' brings its address from the postal dictionary (_MailFile.mdb YBNO_ALL), and an address its postcode.
    <Fact>
    Public Sub PostalSupport_FillsAddressAndPostcode()
        PF_EXECUTENONQUERY("Update SMMask Set F_Setting = '郵便番号002' Where F_No = 1", 0, False)
        PF_EXECUTENONQUERY("Update SMMask Set F_Setting = '住所001' Where F_No = 2", 0, False)
        Assert.True(basMask.PF_SETMDBCHANGE(TestData.MdbName))
        Postal("渋谷区神宮前")
        Find()
        Click("AddNew")
        Dim fr = Open(Of FRCard)()
        Typed(fr.Controls("textField1"), "150-0001")
        Assert.Equal("東京都渋谷区神宮前", fr.Controls("textField2").Text)
        Typed(fr.Controls("textField1"), "")
        Typed(fr.Controls("textField2"), "東京都渋谷区神宮前1-1")
        Assert.Equal("150-0001", fr.Controls("textField1").Text)
    End Sub

    ' M14: with ｶｽﾀﾏ001002 on 変換コメント (the customer-barcode field of 郵便番号 and 住所1), leaving the address
    ' sets the barcode's data there: the postcode and the address numbers after the dictionary's town.
    <Fact>
    Public Sub CustomerBarcode_SetsTheBarcodeField()
        PF_EXECUTENONQUERY("Update SMMask Set F_Setting = 'ｶｽﾀﾏ001002' Where F_No = 4", 0, False)
        Assert.True(basMask.PF_SETMDBCHANGE(TestData.MdbName))
        Postal("東京都渋谷区神宮前")
        Find()
        Click("AddNew")
        Dim fr = Open(Of FRCard)()
        Typed(fr.Controls("textField1"), "150-0001")
        Typed(fr.Controls("textField2"), "東京都渋谷区神宮前1-1")
        Assert.Equal("15000011-1", fr.Controls("textField4").Text)
    End Sub

    ' M14: a メモ画像 field offers the memo numbers (_hojyo.mdb SHFMemo); a double click on its label shows the memo's
    ' image file.
    <Fact>
    Public Sub MemoImage_ShowsTheMemosImage()
        PF_EXECUTENONQUERY("Update SMMask Set F_Type = 'メモ画像' Where F_No = 4", 0, False)
        Using b As New Drawing.Bitmap(8, 8)
            b.Save(Dir & "memo.png", Drawing.Imaging.ImageFormat.Png)
        End Using
        PF_EXECUTENONQUERY("Insert Into SHFMemo (MEM_NO, MEM_TEXT, MEM_FILE) Values (1, '地図', '" & Dir & "memo.png')", 2, False)
        Assert.True(basMask.PF_SETMDBCHANGE(TestData.MdbName))
        ' The memo items, as FMMain_Shown reads them at the start.
        BasConst.PD_DATATABLE_MEMO = New DataTable
        CallByName(Activator.CreateInstance(BasConst.PDCONNECTION_HOJYO.GetType().Assembly.GetType("System.Data.OleDb.OleDbDataAdapter"), "SELECT MEM_NO, MEM_TEXT, MEM_FILE FROM SHFMemo ORDER BY MEM_NO;", BasConst.PDCONNECTION_HOJYO), "Fill", CallType.Method, BasConst.PD_DATATABLE_MEMO)
        Find()
        Click("AddNew")
        Dim fr = Open(Of FRCard)()
        fr.Controls("comboField4").Text = "1"
        Dim shown As Integer = 0
        TestData.OnDialog(Of dRMemoImage)(Sub(d)
                                     shown = d.BackgroundImage.Width
                                     d.Close()
                                 End Sub)
        GetType(Control).GetMethod("OnMouseDoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(fr.Controls("labelField4"), {New MouseEventArgs(MouseButtons.Left, 2, 1, 1, 0)})
        Assert.Equal(8, shown)
    End Sub

    ' M14: with 参照001001W100I004 (list 1, one column 100 wide, into field 4) on 変換コメント, entering the field opens
    ' the reference pop-up of list 1 (_hojyo.mdb SHFDataList); Enter on a row puts it into the field.
    <Fact>
    Public Sub Reference_PutsThePickedRowIntoTheField()
        PF_EXECUTENONQUERY("Update SMMask Set F_Setting = '参照001001W100I004' Where F_No = 4", 0, False)
        Assert.True(basMask.PF_SETMDBCHANGE(TestData.MdbName))
        For Each v In {"お中元", "お歳暮"}
            PF_EXECUTENONQUERY("Insert Into SHFDataList (ListNo, ListNam, DSF_001) Values (1, '贈答', '" & v & "')", 2, False)
        Next
        Find()
        Click("AddNew")
        Dim fr = Open(Of FRCard)()
        GetType(Control).GetMethod("OnEnter", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(fr.Controls("textField4"), {EventArgs.Empty})
        Dim r = Open(Of DrReference)()
        Dim g = CType(r.Controls("GrvReference"), DataGridView)
        Assert.Equal(2, g.RowCount)
        g.Focus()
        g.CurrentCell = g(0, 1)
        Key(r, Keys.Enter)
        Assert.Equal("お歳暮", fr.Controls("textField4").Text)
        Assert.True(fr.Enabled)
    End Sub

    ' M14: a formula of the calculation setting (SMKeisan: 変換コメント = 氏名 & "様") is worked out on the card when
    ' the name is typed.
    <Fact>
    Public Sub Formula_WorksOutTheResultField()
        PF_EXECUTENONQUERY("Insert Into SMKeisan (Siki, Keka, RecCk) Values ('文[003]様', '[004]', False)", 0, False)
        Assert.True(basMask.PF_SETMDBCHANGE(TestData.MdbName))
        Find()
        Click("AddNew")
        Dim fr = Open(Of FRCard)()
        Typed(fr.Controls("textField3"), "田中一")
        Assert.Equal("田中一様", fr.Controls("textField4").Text)
    End Sub

    ' Edition 3 (/rp): the search opens the simple card FRCardSimp, with its own function strip (一覧, 検索, 印刷, 前へ,
    ' 次へ, 閉じる).
    <Fact>
    Public Sub Edition3_FindOpensTheSimpleCard()
        PF_EXECUTENONQUERY("Update SSSetting Set LAYOUT_FIELD = 'F004'", 0, False)
        BasConst.PD_SYSTEM_SETTING.sSyskbn = 3
        Assert.True(basMask.PF_SETMDBCHANGE(TestData.MdbName))
        Find().Controls("textD_No").Text = "2"
        Click("FindRun")
        Assert.NotNull(Open(Of FRCardSimp)())
        Assert.Equal({"Grid", "Search", "PrintMenu", "PageUp", "PageDown", "Close"}, Forms.FMMain.FncMenu.Items.Cast(Of ToolStripItem)().Select(Function(x) x.Name))
    End Sub

    ' A town of the postal dictionary (_MailFile.mdb YBNO_ALL), as the postal import lays it down.
    Private Shared Sub Postal(fadr As String)
        BasConst.PDCOMMAND_POST.CommandText = "Insert Into YBNO_ALL (YBNO, ADR1, ADR2, ADR3, Fadr) Values ('1500001', '東京都', '渋谷区', '神宮前', '" & fadr & "')"
        BasConst.PDCOMMAND_POST.Connection.Open()
        BasConst.PDCOMMAND_POST.ExecuteNonQuery()
        BasConst.PDCOMMAND_POST.Connection.Close()
    End Sub

    ' The item of a dialog's function strip with the tag, clicked (the dialog's loop runs on by itself: a DoEvents
    ' after a dialog has closed and disposed itself leaves Mono's modal loop waiting).
    Private Shared Sub Menu(m As MenuStrip, tag As String)
        m.Items.Cast(Of ToolStripItem)().First(Function(x) CStr(x.Tag) = tag).PerformClick()
    End Sub

End Class
