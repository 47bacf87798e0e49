Imports SyreVex

' The start, command-line and exit jobs (A1–A15 of the jobs survey), through the program's own routines.
Public Class StartTests

    ' A11: a CSV given as a dropped file becomes a new address database (dRProgres "DropNew"), listed in
    ' _MaskList.Ap and opened with its rows in DMData.
    <Fact>
    Public Sub DropNew_MakesTheDatabaseFromTheCsv()
        Dim dir As String = TestData.OpenNew()
        Assert.Contains(TestData.MdbName, File.ReadAllText(dir & "_MaskList.Ap", Text.Encoding.GetEncoding("Shift_JIS")))
        Assert.Equal(3, CInt(basOledb.PF_EXECUTESCALAR("Select Count(*) From DMData", 0, False)))
    End Sub

    ' A8: opening the database rebuilds the work file _work.mdb with its working tables.
    <Fact>
    Public Sub MdbChange_RebuildsTheWorkFile()
        Dim dir As String = TestData.OpenNew()
        basConst.PD_connection_WORK.Close()
        File.Delete(dir & "_work.mdb")
        Assert.True(basMask.PF_SETMDBCHANGE(TestData.MdbName))
        Assert.Equal("0", basOledb.PF_EXECUTESCALAR("Select Count(*) From DRData", 1, False))
    End Sub

    ' A10: a data folder without its list of address databases sends the start to the system settings.
    <Fact>
    Public Sub SettingGet_SendsAFolderWithoutMaskListToFirstRun()
        Dim dir As String = TestData.OpenNew()
        File.Delete(dir & "_MaskList.Ap")
        Assert.Equal(1, CInt(basMask.PF_SETTING_GET()))
    End Sub

    ' A6: the update check reads the version text at the address of TorbenorRun.xml (a file on this machine) and reports
    ' an update only for a newer version; the update dialog (fRUpdate, as FMMain_Shown shows it after the check) then shows
    ' the version in use and the release text, lets 実行 run, and 1週間は行わない sets the next check a week on (UpdateNext).
    <Fact>
    Public Sub Update_ReadsTheVersionFromTheLocalAddressAndOffersTheNewerOne()
        Dim dir As String = TestData.OpenNew()
        Dim run As String = BasConst.PD_SYSTEM_SETTING.sRunMessageXML
        Try
            File.WriteAllText(dir & "Run.xml", File.ReadAllText(run).Replace("file:///root/SyreVexData/_Update/", "file://" & dir))
            BasConst.PD_SYSTEM_SETTING.sRunMessageXML = dir & "Run.xml"
            BasConst.PD_SYSTEM_SETTING.sUpdateCheck = True
            File.WriteAllText(dir & "SystemCheck.txt", "torbenor" & vbTab & "0.0.0.1")
            Assert.False(basWeb.PF_UPDATECHECK())
            File.WriteAllText(dir & "SystemCheck.txt", "torbenor" & vbTab & "99.0.0.0" & vbTab & "2026/12/01" & vbTab & "新しい版です。")
            Assert.True(basWeb.PF_UPDATECHECK())
            Assert.True(basWeb.PF_WEBCHECK())
            Using up As New fRUpdate With {.csSyori = "System"}
                up.Show()
                Assert.True(up.buttonRun.Enabled)
                Assert.Equal("新しい版です。", up.rtxtNewest.Text)
                Assert.Equal("使用中のバージョンは" & FileVersionInfo.GetVersionInfo(GetType(fRUpdate).Assembly.Location).FileVersion & "です", up.labelStatus.Text)
                up.radioWeek.Checked = True
                up.buttonRun.PerformClick()
            End Using
            Assert.Equal(Date.Today.AddDays(7).ToString("yyyy/MM/dd"), basXML.PF_GETXMLSTRING(BasConst.PD_SYSTEM_SETTING.sSettingXML, "System_Setting", "UpdateNext"))
        Finally
            BasConst.PD_SYSTEM_SETTING.sRunMessageXML = run
        End Try
    End Sub

    ' M32: データ切替 (dRMdbChange) hands the reserve held in the work file back to the database it leaves (after the
    ' question of the exit), so that the reserve is there again on coming back to it.
    <Fact>
    Public Sub MdbChange_KeepsTheReserveOfTheDatabaseLeft()
        Dim dir As String = TestData.OpenNew()
        Using dr As New dRProgres With {.CustomOwnerForm = New Form, .CustomSetFileName = dir & "住所.csv", .CustomMDBNAME = "支店",
                                        .CustomDatatable = TestData.FieldTable(), .CustomSyori = "DropNew"}
            Assert.Equal(DialogResult.OK, dr.ShowDialog())
        End Using
        BasConst.PD_SYSTEM_SETTING.sMdbName = TestData.MdbName
        Assert.True(basMask.PF_SETMDBCHANGE(TestData.MdbName))
        basOledb.PF_EXECUTENONQUERY("Insert Into DRData (W_No, D_No, F003) Values (1, 1, '山田太郎')", 1, False)
        TestData.ShowMain()
        Using boxes As New Answerer
            For Each name In {"支店", TestData.MdbName}
                Dim ch As New dRMdbChange
                ch.Show()
                ch.listData.SelectedItem = name
                ch.buttonOK.PerformClick()
            Next
            Assert.Equal({"予約データを保存しますか？"}, boxes.Texts)
        End Using
        Assert.Equal("1", basOledb.PF_EXECUTESCALAR("Select Count(*) From DRData", 1, False))
        TestData.CloseAll()
    End Sub

    ' The named button of the open forms of type T clicked once the form is up, as a user clicks it (after picking
    ' the first entry of the named list, when one is given).
    Private Shared Function Clicker(Of T As Form)(button As String, Optional list As String = Nothing) As Timer
        Dim tm As New Timer With {.Interval = 200}
        AddHandler tm.Tick, Sub()
                                For Each f In Application.OpenForms.OfType(Of T)().ToArray()
                                    If list IsNot Nothing Then CType(f.Controls.Find(list, True)(0), ComboBox).SelectedIndex = 0
                                    CType(f.Controls.Find(button, True)(0), Button).PerformClick()
                                Next
                            End Sub
        tm.Start()
        Return tm
    End Function

    Private Shared Function Count() As Integer
        Return CInt(basOledb.PF_EXECUTESCALAR("Select Count(*) From DMData", 0, False))
    End Function

    ' A12: a CSV dropped onto an existing database (kind 5, ③ データの追加登録): dRDropReadData picks the database
    ' and its saved field settings (SWDropSetting), dRProgres "DropAddTo" adds the rows to DMData.
    <Fact>
    Public Sub DropAddTo_AddsTheRowsToTheChosenDatabase()
        Dim dir As String = TestData.OpenNew()
        Dim csv As String = dir & "追加.csv"
        File.WriteAllText(csv, "郵便番号,住所1,氏名" & vbCrLf & "060-0001,北海道札幌市中央区北1条西1,高橋次郎" & vbCrLf, Text.Encoding.GetEncoding("Shift_JIS"))
        Dim flds As Integer
        Assert.Equal("|郵便番号|住所1|氏名", BasFunction.PF_DROPFILECHECK(csv, flds))
        Using boxes As New Answerer, ok = Clicker(Of dRDropReadData)("buttonOK"), rd As New dRDropReadData With {.csSyori = 5, .csFldCt = flds}
            Assert.Equal(DialogResult.OK, rd.ShowDialog())
            Assert.Equal({"OKを実行しますか？"}, boxes.Texts)
            Using dr As New dRProgres With {.CustomOwnerForm = New Form, .CustomSetFileName = csv, .CustomMDBNAME = rd.csMdbName,
                                            .CustomDatatable = rd.csTBL, .CustomSyori = "DropAddTo"}
                Assert.Equal(DialogResult.OK, dr.ShowDialog())
            End Using
        End Using
        Assert.Equal(4, Count())
        Assert.Equal("060-0001", basOledb.PF_EXECUTESCALAR("Select F001 From DMData Where F003 = '高橋次郎'", 0, False))
    End Sub

    ' A9: opening a database with a scheduled update due (DYData) shows dRUpdateRun, whose OK applies it to DMData.
    <Fact>
    Public Sub MdbChange_AppliesTheDueScheduledUpdates()
        TestData.OpenNew()
        basOledb.PF_EXECUTENONQUERY("INSERT INTO DYData (D_No, F001, F002, F003, Update_No, Update_Date, Update_Text, Update_Check) Select D_No, F001, F002, '鈴木一子', 1, '2026-01-01 00:00:00', '改姓', 0 From DMData Where F003 = '鈴木花子'", 0, False)
        Using boxes As New Answerer, ok = Clicker(Of dRUpdateRun)("buttonOK")
            Assert.True(basMask.PF_SETMDBCHANGE(TestData.MdbName))
            Assert.Single(boxes.Texts)
        End Using
        Assert.Equal("1", basOledb.PF_EXECUTESCALAR("Select Count(*) From DMData Where F003 = '鈴木一子'", 0, False))
        Assert.Equal("1", basOledb.PF_EXECUTESCALAR("Select Count(*) From DYData Where Update_Check <> 0", 0, False))
    End Sub

    ' A11: a tab-separated Unicode text makes a new database as a CSV does; one with a blank header cell is refused
    ' with the program's message.
    <Fact>
    Public Sub DropNew_ReadsTheUnicodeTextAndRefusesOneWithoutHeader()
        Dim dir As String = TestData.OpenNew()
        Dim txt As String = dir & "住所.txt"
        File.WriteAllText(txt, vbTab & "住所1" & vbCrLf, Text.Encoding.Unicode)
        Using boxes As New Answerer
            Dim refused As String = txt
            Assert.Null(BasFunction.PF_DROPFILECHECK(refused, 0))
            Assert.Equal({"見出し行がありません。続けますか？"}, boxes.Texts)
        End Using
        File.WriteAllText(txt, "郵便番号" & vbTab & "住所1" & vbTab & "氏名" & vbCrLf & "100-0001" & vbTab & "東京都千代田区千代田1-1" & vbTab & "山田太郎" & vbCrLf, Text.Encoding.Unicode)
        Assert.Equal("|郵便番号|住所1|氏名", BasFunction.PF_DROPFILECHECK(txt, 0))
        Using dr As New dRProgres With {.CustomOwnerForm = New Form, .CustomSetFileName = txt, .CustomMDBNAME = "テキスト",
                                        .CustomDatatable = TestData.FieldTable(), .CustomSyori = "DropNew"}
            Assert.Equal(DialogResult.OK, dr.ShowDialog())
        End Using
        Assert.True(basMask.PF_SETMDBCHANGE("テキスト"))
        Assert.Equal("山田太郎", basOledb.PF_EXECUTESCALAR("Select F003 From DMData", 0, False))
    End Sub

    ' A11: an empty CSV is refused as one without a header row, with the program's message (it threw).
    <Fact>
    Public Sub DropNew_RefusesAnEmptyCsv()
        Dim csv As String = TestData.OpenNew() & "空.csv"
        File.WriteAllText(csv, "")
        Using boxes As New Answerer
            Assert.Null(BasFunction.PF_DROPFILECHECK(csv, 0))
            Assert.Equal({"見出し行がありません。続けますか？"}, boxes.Texts)
        End Using
    End Sub

    ' A11: an Excel file (.xlsx): its sheet picked in dRDropExcelSheet, its rows made into a new database.
    <Fact>
    Public Sub DropNew_ReadsTheExcelSheet()
        Dim dir As String = TestData.OpenNew()
        Dim xlsx As String = dir & "住所.xlsx"
        Using wb As New ClosedXML.Excel.XLWorkbook()
            Dim ws = wb.Worksheets.Add("名簿")
            ws.Cell(1, 1).Value = "郵便番号" : ws.Cell(1, 2).Value = "住所1" : ws.Cell(1, 3).Value = "氏名"
            ws.Cell(2, 1).Value = "530-0001" : ws.Cell(2, 2).Value = "大阪府大阪市北区梅田1-1" : ws.Cell(2, 3).Value = "鈴木花子"
            wb.SaveAs(xlsx)
        End Using
        Dim sheet As String = Nothing
        Using ok = Clicker(Of dRDropExcelSheet)("buttonOK", "comboSheet")
            Assert.Equal("|郵便番号|住所1|氏名", BasFunction.PF_DROPFILECHECK(xlsx, 0, sheet))
        End Using
        Assert.Equal("名簿$", sheet)
        Using dr As New dRProgres With {.CustomOwnerForm = New Form, .CustomSetFileName = xlsx, .CustomSetSheetName = sheet, .CustomMDBNAME = "エクセル",
                                        .CustomDatatable = TestData.FieldTable(), .CustomSyori = "DropNew"}
            Assert.Equal(DialogResult.OK, dr.ShowDialog())
        End Using
        Assert.True(basMask.PF_SETMDBCHANGE("エクセル"))
        Assert.Equal("鈴木花子", basOledb.PF_EXECUTESCALAR("Select F003 From DMData", 0, False))
    End Sub

    ' A13: a CSV dropped against an existing database (kind 1, ④): the selection screen opened as マスタ編集 (MS0401)
    ' reads it into DMData with the database's default import setting (SWInOut, SWInOutList) and lists the new rows.
    <Fact>
    Public Sub DropMaster_ReadsTheFileWithTheDefaultSetting()
        Dim dir As String = TestData.OpenNew()
        Dim csv As String = CsvWithSetting(dir, "MS0401", True)
        TestData.ShowMain()
        ' The work table of conditions FMMenu.SRetSelect makes before it opens the screen.
        basOledb.PF_EXECUTENONQUERY("CREATE TABLE WSELECTSTRING (SELECT_ID INTEGER,SELECT_STRING NText)", 1, False)
        BasConst.PD_SYORI.sMenuRet = "MS0401"
        ' First a file that does not fit the setting, with nothing read yet (as at start): the import stops and the
        ' screen stays (the grid's row count was read from the missing table: the program ended).
        File.WriteAllText(dir & "誤.csv", "郵便番号,住所1" & vbCrLf & "060-0001,北海道" & vbCrLf, Text.Encoding.GetEncoding("Shift_JIS"))
        BasConst.PD_DATATABLE_DATA = Nothing
        Using boxes As New Answerer
            Call New FRSelectBox With {.CsDropSyori = 1, .CsDropFile = dir & "誤.csv"}.Show()
            Application.DoEvents()
            Assert.Equal({"項目数が一致しません。", "データ入力を中止しました。"}, boxes.Texts)
        End Using
        ' The same with ⑤ (opened as 一括発行, 区分作業 after the import): closing 区分作業 read the missing table's row count.
        BasConst.PD_SYORI.sMenuRet = "MS0201"
        Using boxes As New Answerer
            TestData.OnDialog(Of DrSection)(Sub(d) d.buttonClose.PerformClick(), active:=True)
            Call New FRSelectBox With {.CsDropSyori = 2, .CsDropFile = dir & "誤.csv"}.Show()
            Application.DoEvents()
            Assert.Equal({"項目数が一致しません。", "データ入力を中止しました。"}, boxes.Texts.Where(Function(t) Not t.StartsWith("区番号")))
        End Using
        BasConst.PD_SYORI.sMenuRet = "MS0401"
        ' A name longer than its 30 bytes: the type question, whose Yes stops the import with nothing read.
        File.WriteAllText(dir & "長.csv", "郵便番号,住所1,氏名" & vbCrLf & "060-0002,北海道,長谷川由美子様方株式会社東京本社" & vbCrLf, Text.Encoding.GetEncoding("Shift_JIS"))
        Using boxes As New Answerer
            Call New FRSelectBox With {.CsDropSyori = 1, .CsDropFile = dir & "長.csv"}.Show()
            Application.DoEvents()
            Assert.Equal({"型が正しくありません。中止しますか？", "データ入力を中止しました。"}, boxes.Texts.Select(Function(t) t.Split("/"c)(0)))
        End Using
        Assert.Equal("3", basOledb.PF_EXECUTESCALAR("Select Count(*) From DMData", 0, False))
        Using boxes As New Answerer
            Dim fr As New FRSelectBox With {.CsDropSyori = 1, .CsDropFile = csv}
            fr.Show()
            Application.DoEvents()
            Assert.Equal({"データ入力が完了しました。"}, boxes.Texts)
        End Using
        Assert.Equal("060-0001", basOledb.PF_EXECUTESCALAR("Select F001 From DMData Where F003 = '高橋次郎'", 0, False))
        Assert.Equal(1, BasConst.PD_DATATABLE_DATA.Rows.Count)
        For Each f In Application.OpenForms.Cast(Of Form)().ToArray()
            f.Dispose()
        Next
    End Sub

    ' A5: the unattended run (/ap, as start.sh starts it) with a list (MS0601) import setting reads the file into the
    ' list, saves the list to the database on its close and, with SHUTDOWN ON, ends the program; with SHUTDOWN OFF it stays.
    <Fact>
    Public Sub AutoRun_ReadsTheFileIntoTheListAndEnds()
        Dim dir As String = TestData.OpenNew()
        CsvWithSetting(dir, "MS0601", False)
        File.WriteAllText(dir & "auto.xml", "<AutoRun_Setting><DATA>" & TestData.MdbName & "</DATA><READSET>1</READSET><READFILE/><PRINT>OFF</PRINT><SHUTDOWN>ON</SHUTDOWN></AutoRun_Setting>")
        Dim si As New Diagnostics.ProcessStartInfo("mono", """" & BasConst.PD_SYSTEM_SETTING.sAppFolder & "SyreVex.exe"" /ap auto.xml 追加.csv /evs") With {.WorkingDirectory = dir, .UseShellExecute = False}
        si.EnvironmentVariables("MONO_IOMAP") = "all"
        Dim workNo = Function() CInt(basOledb.PF_EXECUTESCALAR("Select WorkNo_Count From SSSetting", 0, False))
        Dim n0 As Integer = workNo()
        ' Also with 起動時画面最大化 on (Mono read the Handle of the maximised main window closed in Load: exit code 1).
        For Each max In {"OFF", "ON"}
            File.WriteAllText(dir & "_Torbenor.xml", File.ReadAllText(dir & "_Torbenor.xml").Replace("<WindowMax>OFF", "<WindowMax>" & max))
            Using p = Diagnostics.Process.Start(si)
                If Not p.WaitForExit(120000) Then p.Kill()
                Assert.Equal(0, p.ExitCode)
            End Using
        Next
        Assert.Equal("高橋次郎", basOledb.PF_EXECUTESCALAR("Select F003 From DSData Where F001 = '060-0001'", 0, False))
        ' With SHUTDOWN OFF the program stays open on the list, into which the file is read once (the work numbers it
        ' takes, as many as each run before took).
        File.WriteAllText(dir & "auto.xml", File.ReadAllText(dir & "auto.xml").Replace("<SHUTDOWN>ON", "<SHUTDOWN>OFF"))
        Dim n1 As Integer = workNo()
        Using p = Diagnostics.Process.Start(si)
            Assert.False(p.WaitForExit(20000))
            p.Kill()
        End Using
        Assert.Equal(n1 - n0, 2 * (workNo() - n1))
    End Sub

    ' A5 with PRINT ON: the list shown as SAutoRun shows it for /ap imports the file and its print menu (DrPrintMenuSimp)
    ' prints the rows at once with the form named in the layout field (SSSetting LAYOUT_FIELD; here the drop's template
    ' form 伝票, printer PDF). Run with SHUTDOWN OFF, so the menu stays open to be closed as a user closes it (its own
    ' close in Load under SHUTDOWN ON, where the program ends, leaves Mono's dialog state stale in this process). It
    ' asks nothing: without a driver to check the form's printer driver data against, the form's named paper is used.
    <Fact>
    Public Sub AutoRun_PrintsTheImportedRows()
        Dim dir As String = TestData.OpenNew()
        Dim csv As String = CsvWithSetting(dir, "MS0601", False)
        File.WriteAllText(csv, "郵便番号,住所1,氏名,様式" & vbCrLf & "060-0001,北海道札幌市中央区北1条西1,高橋次郎,伝票" & vbCrLf, Text.Encoding.GetEncoding("Shift_JIS"))
        basOledb.PF_EXECUTENONQUERY("INSERT INTO SWInOutList (MenuRet, InOutNo, InOutOrder, InOutDsp, InOutName, InOutType, InOutLines, InOutLeng) Values ('MS0601', 1, 4, '様式', 'F004', 'String', 0, 30)", 0, False)
        basOledb.PF_EXECUTENONQUERY("UPDATE SSSetting SET LAYOUT_FIELD = 'F004'", 0, False)
        Assert.True(basMask.PF_SETMDBCHANGE(TestData.MdbName))
        Dim before As String() = TestData.Pages()
        TestData.ShowMain()
        Dim boxes As New Answerer(True)
        Dim menu As DrPrintMenuSimp = Nothing
        ' The menu closed as a user closes it, again until it is gone (a close while a box is up is lost).
        Dim closer As New Timer With {.Interval = 500}
        AddHandler closer.Tick, Sub()
                                    For Each f In Application.OpenForms.OfType(Of DrPrintMenuSimp)().Where(Function(x) x.Visible).ToArray()
                                        menu = f
                                        f.Close()
                                    Next
                                End Sub
        closer.Start()
        Try
            BasConst.PD_AUTORUN_SETTING = New BasConst.T_AUTORUN_SETTING With {.sAutoRun = "AUTORUN", .sAutoMode = "AUTO", .sReadSet = "1", .sReadFile = csv, .sPrint = "ON", .sShutdown = "OFF"}
            BasConst.PD_SYORI.sMenuRet = "MS0601"
            SyreVex.My.MyProject.Forms.FRList.MdiParent = SyreVex.My.MyProject.Forms.FMMain
            SyreVex.My.MyProject.Forms.FRList.Show()
        Finally
            BasConst.PD_AUTORUN_SETTING = Nothing
            boxes.Dispose()
            closer.Dispose()
            menu?.Dispose()
            TestData.CloseAll()
        End Try
        Assert.Contains("北海道札幌市中央区北1条西1", TestData.Printed(before, "北海道札幌市中央区北1条西1"))
        Assert.Empty(boxes.Texts)
    End Sub

    ' A5: a definition saved in the list's input dialog (データ入力 → 設定保存 → 新規, here for a tab-separated Unicode
    ' text) keeps its file kind where the list's import reads it: 自動入力, as the unattended run, reads the file into the list.
    <Fact>
    Public Sub ListAutoInput_ReadsTheFileOfTheSavedDefinition()
        Dim dir As String = TestData.OpenNew()
        Dim txt As String = dir & "追加.txt"
        File.WriteAllText(txt, "登録番号" & vbTab & "郵便番号" & vbTab & "住所1" & vbTab & "氏名" & vbTab & "変換コメント" & vbCrLf &
                          "0" & vbTab & "060-0001" & vbTab & "北海道札幌市中央区北1条西1" & vbTab & "高橋次郎" & vbTab & "" & vbCrLf, Text.Encoding.Unicode)
        TestData.ShowMain()
        BasConst.PD_SYORI.sMenuRet = "MS0601"
        TestData.OnDialog(Of Drdatareadwrite)(Sub(d)
                                                 d.textFileSet.Text = txt
                                                 d.ComboKugiriMoji.SelectedIndex = 2
                                                 d.ComboEncode.SelectedIndex = 1
                                                 d.buttonAllSet.PerformClick()
                                                 TestData.OnDialog(Of dRInOutSetting)(Sub(s)
                                                                                         TestData.OnDialog(Of dRInOutSettingNew)(Sub(n)
                                                                                                                                    n.textNo.Text = "1"
                                                                                                                                    n.textTitle.Text = "タブ"
                                                                                                                                    n.buttonOK.PerformClick()
                                                                                                                                End Sub)
                                                                                         s.fncMenu.Items.Cast(Of ToolStripItem)().First(Function(x) CStr(x.Tag) = "AddNew").PerformClick()
                                                                                         s.Close()
                                                                                     End Sub)
                                                 d.buttonSave.PerformClick()
                                                 d.buttonClose.PerformClick()
                                             End Sub)
        Using boxes As New Answerer
            Dim fr As New FRList With {.MdiParent = SyreVex.My.MyProject.Forms.FMMain}
            fr.Show()
            TestData.Click("DataInput")
            TestData.Click("AutoInput")
            TestData.Click("Close")
        End Using
        Assert.Equal("高橋次郎", basOledb.PF_EXECUTESCALAR("Select F003 From DSData Where F001 = '060-0001'", 0, False))
        TestData.CloseAll()
    End Sub

    ' A11: the field dialog (dRDropFieldSet, as FMMenu opens it for a new database): a kind picked in a column's combo, as
    ' the user picks it, is handed on as its key (住所1 → 3); the columns left without a kind get 0.
    <Fact>
    Public Sub DropFieldSet_HandsOnThePickedKindAsItsKey()
        TestData.OpenNew()
        Dim tm As New Timer With {.Interval = 200}
        AddHandler tm.Tick, Sub()
                                For Each f In Application.OpenForms.OfType(Of dRDropFieldSet)().ToArray()
                                    tm.Stop()
                                    Dim grid = CType(f.Controls.Find("gridList", True)(0), DataGridView)
                                    grid.CurrentCell = grid(1, 1)
                                    CType(grid.EditingControl, ComboBox).SelectedIndex = 3
                                    grid.CurrentCell = grid(0, 2)
                                    CType(f.Controls.Find("buttonOK", True)(0), Button).PerformClick()
                                Next
                            End Sub
        Using boxes As New Answerer, fs As New dRDropFieldSet With {.csFIELDNAME = "|郵便番号|住所1|氏名"}
            tm.Start()
            Assert.Equal(DialogResult.OK, fs.ShowDialog())
            Assert.Equal({0, 3, 0}, fs.csTBL.Rows.Cast(Of DataRow)().Select(Function(r) CInt(r("keyNo"))).Take(3))
        End Using
        tm.Dispose()
    End Sub

    ' A file of one address (追加.csv in the data folder) and the menu's default CSV import setting for it (SWInOut,
    ' SWInOutList: 郵便番号, 住所1, 氏名 into F001–F003, with or without new data numbers).
    Private Shared Function CsvWithSetting(dir As String, menuRet As String, dNoAdd As Boolean) As String
        basOledb.PF_EXECUTENONQUERY("INSERT INTO SWInOut (MenuRet, InOutNo, InOutName, InOutType, DefaultCheck, InOutFile, InOutSheet, InOutHeader, InOutDNoAdd, InOutEncode, InOutKugiriMoji, InOutQuotation) Values ('" & menuRet & "', 1, 'CSV', 'TextCsv', True, '', '', True, " & dNoAdd & ", 'shift_jis', ',', '""')", 0, False)
        For Each f In {"1:郵便番号:F001", "2:住所1:F002", "3:氏名:F003"}
            basOledb.PF_EXECUTENONQUERY("INSERT INTO SWInOutList (MenuRet, InOutNo, InOutOrder, InOutDsp, InOutName, InOutType, InOutLines, InOutLeng) Values ('" & menuRet & "', 1, " & f.Split(":"c)(0) & ", '" & f.Split(":"c)(1) & "', '" & f.Split(":"c)(2) & "', 'String', 0, 30)", 0, False)
        Next
        Dim csv As String = dir & "追加.csv"
        File.WriteAllText(csv, "郵便番号,住所1,氏名" & vbCrLf & "060-0001,北海道札幌市中央区北1条西1,高橋次郎" & vbCrLf, Text.Encoding.GetEncoding("Shift_JIS"))
        Return csv
    End Function

    ' A11: a CSV row that ends early (its trailing empty field left out) becomes a record with that field empty, and the
    ' rows after it are read too.
    <Fact>
    Public Sub DropNew_ReadsARowShorterThanTheHeader()
        Dim dir As String = TestData.OpenNew()
        Dim csv As String = dir & "短い行.csv"
        File.WriteAllText(csv, "郵便番号,住所1,氏名" & vbCrLf & "100-0001,東京都千代田区千代田1-1" & vbCrLf & "530-0001,大阪府大阪市北区梅田1-1,鈴木花子" & vbCrLf,
                          Text.Encoding.GetEncoding("Shift_JIS"))
        Using boxes As New Answerer, dr As New dRProgres With {.CustomOwnerForm = New Form, .CustomSetFileName = csv, .CustomMDBNAME = "短い行",
                                                               .CustomDatatable = TestData.FieldTable(), .CustomSyori = "DropNew"}
            Assert.Equal(DialogResult.OK, dr.ShowDialog())
            Assert.Empty(boxes.Texts)
        End Using
        Assert.True(basMask.PF_SETMDBCHANGE("短い行"))
        Assert.Equal("1", basOledb.PF_EXECUTESCALAR("Select Count(*) From DMData Where F002 = '東京都千代田区千代田1-1' And F003 Is Null", 0, False))
        Assert.Equal("鈴木花子", basOledb.PF_EXECUTESCALAR("Select F003 From DMData Where F001 = '530-0001'", 0, False))
    End Sub

    ' A12: rows added (dRProgres "DropAddTo") to a database made with the address split (住所1 of kind 16, アドレス分割,
    ' which takes three fields) go into DMData, their name into the field after the split ones.
    <Fact>
    Public Sub DropAddTo_AddsTheRowsToADatabaseWithSplitAddress()
        Dim dir As String = TestData.OpenNew()
        Dim csv As String = dir & "分割.csv"
        Dim fields As DataTable = TestData.FieldTable()
        fields.Rows(1)("keyNo") = 16
        For Each job In {"DropNew:100-0001,東京都千代田区千代田1-1,山田太郎", "DropAddTo:530-0001,大阪府大阪市北区梅田1-1,鈴木花子"}
            File.WriteAllText(csv, "郵便番号,住所1,氏名" & vbCrLf & job.Split(":"c)(1) & vbCrLf, Text.Encoding.GetEncoding("Shift_JIS"))
            Using dr As New dRProgres With {.CustomOwnerForm = New Form, .CustomSetFileName = csv, .CustomMDBNAME = "分割",
                                            .CustomDatatable = fields.Copy(), .CustomSyori = job.Split(":"c)(0)}
                Assert.Equal(DialogResult.OK, dr.ShowDialog())
            End Using
        Next
        Assert.True(basMask.PF_SETMDBCHANGE("分割"))
        Assert.Equal("鈴木花子", basOledb.PF_EXECUTESCALAR("Select F005 From DMData Where F001 = '530-0001'", 0, False))
    End Sub

End Class
