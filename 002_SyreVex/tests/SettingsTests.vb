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
        TestData.ShowMain()
        ' The settings menu on screen, with a data folder set (else the menu shown again opens the system settings).
        BasConst.PD_SYORI.sDispMenu = "MM0301"
        BasConst.PD_DATAFOLDER_CHECK = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Wm.Dispose()
        Boxes.Dispose()
        TestData.CloseAll()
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

    ' When a modal dialog of type T is shown, the test's hand on it (once).
    Private Shared Sub OnDialog(Of T As Form)(hand As Action(Of T))
        Dim tm As New Timer With {.Interval = 150}
        AddHandler tm.Tick, Sub()
                                Dim f = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(x) x.Visible)
                                If f Is Nothing Then Return
                                tm.Dispose()
                                ' A dialog left open by a hand that failed (a job's error may be only written out) is closed, so
                                ' that the test ends on its checks instead of waiting.
                                Try
                                    hand(f)
                                Catch ex As Exception
                                    Console.WriteLine(ex)
                                End Try
                                If f.Visible AndAlso f.DialogResult = DialogResult.None Then f.DialogResult = DialogResult.Cancel
                            End Sub
        tm.Start()
    End Sub

    Private Shared Function Grid(form As Form) As DataGridView
        Return form.Controls.OfType(Of DataGridView)().First()
    End Function

    Private Shared Function Data(sql As String) As String
        Return CStr(PF_EXECUTESCALAR(sql, 0, False))
    End Function

    ' C7: a field typed in the next free row of the field screen is refused with the program's message while it has no
    ' type; with one, saving makes it an SMMask row and a new column of the data tables, the stored data kept.
    <Fact>
    Public Sub FieldSet_SavedFieldBecomesAColumn()
        Forms.FMMain.Size = New Drawing.Size(700, 700) ' the size FMMain_Load gives a first start (MainWidth/MainHeight default 700)
        Forms.fSFset.MdiParent = Forms.FMMain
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
        Assert.True(fr.IsDisposed)
    End Sub

    ' C7: a new field whose 種類 is left empty is refused once with the program's message and keeps the cell for the
    ' user to correct (Mono validates the cell again when the message box gives back the focus).
    <Fact>
    Public Sub FieldSet_EmptyTypeRefusedOnce()
        Forms.FMMain.Size = New Drawing.Size(700, 700)
        Forms.fSFset.MdiParent = Forms.FMMain
        Forms.fSFset.Show()
        Dim fr = Forms.fSFset, g = Grid(fr)
        Run(fr, "Edit")
        Dim i = CType(g.DataSource, DataTable).Rows.IndexOf(CType(g.DataSource, DataTable).Select("F_Name Is Null")(0))
        g.Rows(i).Cells("F_Name").Value = "会社名"
        g.Focus()
        g.CurrentCell = g.Rows(i).Cells("F_Type")
        Try
            g.CurrentCell = g.Rows(i).Cells("F_Leng")
        Catch ex As InvalidOperationException
        End Try
        For n = 1 To 30
            Application.DoEvents()
            Threading.Thread.Sleep(100)
        Next
        Assert.Equal({"入力内容を確認してください。"}, Boxes.Texts)
        Assert.Equal("F_Type", g.CurrentCell.OwningColumn.Name)
    End Sub

    ' C7: a 明細 tick made by Space on a field that is 区分 (as the drop makes every field) is refused as it is made, with
    ' the program's message, and the field stays without 明細.
    <Fact>
    Public Sub FieldSet_LinesTickOnSectionFieldRefusedAtOnce()
        Forms.FMMain.Size = New Drawing.Size(700, 700)
        Forms.fSFset.MdiParent = Forms.FMMain
        Forms.fSFset.Show()
        Dim fr = Forms.fSFset, g = Grid(fr)
        Run(fr, "Edit")
        g.CurrentCell = g.Rows(0).Cells("F_Dnp")
        For Each m In {"OnKeyDown", "OnKeyUp"}
            g.GetType().GetMethod(m, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(g, {New KeyEventArgs(Keys.Space)})
        Next
        Assert.Equal({"明細があります。"}, Boxes.Texts)
        Assert.False(CBool(g.Rows(0).Cells("F_Dnp").Value))
    End Sub

    ' C7: the 機能 参照's column step (F6 機能設定 on a field set to list 1) offers the list's data columns (DSF_001, …),
    ' without the list's ID, number, name and its header row, under its own hint.
    <Fact>
    Public Sub FieldSet_ReferenceOffersTheListsColumns()
        PF_EXECUTENONQUERY("Insert Into SHFDataList (ListNo, ListNam, DSF_001) Values (1, '贈答', '-Torbenor-DummyData-Torbenor-DummyData-'), (1, '贈答', 'お中元')", 2, False)
        Dim d As New dSFFunction With {.Text = "変換コメント", .Tag = "参照001001W100I004"}
        d.Show()
        Application.DoEvents()
        CType(d.Controls("btnNEXT"), Button).PerformClick()
        CType(d.Controls("btnNEXT"), Button).PerformClick()
        Dim g = CType(d.Controls("pnl1").Controls("lstSENTAKU"), DataGridView)
        Assert.Equal("項目001", g.Columns(0).HeaderText)
        Assert.Equal({"お中元"}, g.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(0).Value)))
        Assert.Equal("表示する列を選んでください。", d.Controls("lblHint").Text)      ' the step's hint
        ' 7.郵便番号 (a field saved as 住所 item 4): back from the last step, 4/5 asks for the 社名１ item under its own hint.
        Forms.fSFset.MdiParent = Forms.FMMain                               ' the field list of step 2 is 項目設定's
        Forms.fSFset.Show()
        d = New dSFFunction With {.Text = "郵便番号", .Tag = "郵便番号004"}
        d.Show()
        For Each b In {"btnNEXT", "btnNEXT", "btnNEXT", "btnNEXT", "btnRETURN"}
            CType(d.Controls(b), Button).PerformClick()
        Next
        Assert.Equal("社名１を入れる項目を選んでください。", d.Controls("lblHint").Text)
        Assert.False(d.Controls("btnCOMPLETION").Enabled)                  ' 完了 belongs to 5/5 only
        ' A field other than the 住所 item, double-clicked, goes into 社名１ (not 「既に登録されています。」).
        Dim f = CType(d.Controls.Find("lstFIELD", True)(0), ListView), name = f.Items(0).SubItems(1).Text
        f.Items(0).Selected = True
        f.GetType().GetMethod("OnMouseDoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, {New MouseEventArgs(MouseButtons.Left, 2, 5, 5, 0)})
        Assert.Equal(name, CType(d.Controls.Find("lstYubin3", True)(0), ListView).Items(0).Text)
    End Sub

    ' C1: in the slip-form list (MS8101), delete (F8) removes the current form (伝票, the one the drop job copies from
    ' _MailFile.mdb) with its printer settings and item table.
    <Fact>
    Public Sub PrintFormList_DeletesAForm()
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

    ' C1: copy (F11 その他 → 複写, 複写実行 under number 2) makes form 2 with the printer settings and items of form 1, and
    ' the template's defaults that the drop's copy of PPTable lacks, so it prints.
    <Fact>
    Public Sub PrintFormList_CopiesAForm()
        BasConst.PD_SYORI.sMenuRet = "MS8101"
        Dim fr = Open(Of fSPset)()
        Grid(fr).CurrentCell = Grid(fr).Rows(0).Cells(0)
        OnDialog(Of dSPrintFormCopy)(Sub(d)
                                         d.textFormNo.Text = "2"
                                         d.buttonCopy.PerformClick()
                                     End Sub)
        Run(fr, "ChangeCopy")
        Assert.Equal("伝票", Data("Select FormName From PPTable Where FormNo = 2"))
        Assert.Equal("PDF", Data("Select PrinterName From PPPrinter Where PFormNo = 2"))
        Assert.Equal(Data("Select Count(*) From PPImg00001"), Data("Select Count(*) From PPImg00002"))
        Assert.Equal("True", Data("Select OutputPrinter From PPTable Where FormNo = 2"))
        Assert.Equal("0", Data("Select LinkageSetting From PPTable Where FormNo = 2"))
        Assert.Equal(2, Grid(fr).Rows.Count)
    End Sub

    ' C1: a new slip form (F1:新規) in the database the drop job made takes the paper of the printer picked in its list,
    ' upright as the printer gives it, and the template's defaults that the drop's copy of PPTable lacks, so it prints.
    <Fact>
    Public Sub PrintFormList_NewFormTakesPickedPrinter()
        BasConst.PD_SYORI.sMenuRet = "MS8101"
        Dim fr = Open(Of fSPset)()
        OnDialog(Of DsPrintFormNew)(Sub(d)
                                        d.textFormNo.Text = "2"
                                        d.textFormName.Text = "宛名"
                                        d.comboPrinter.SelectedItem = "PDF2"
                                        d.comboPrinter.SelectedItem = "PDF"
                                        d.buttonOK.PerformClick()
                                    End Sub)
        Run(fr, "AddNew")
        ' The designer it opens keeps the keys after the main window's activation that follows the dialog.
        For i = 1 To 20
            Application.DoEvents()
            Threading.Thread.Sleep(50)
        Next
        Assert.True(Application.OpenForms.OfType(Of FSFormat)().Single().ContainsFocus)
        Assert.Equal("PDF|A4|0", Data("Select PrinterName & '|' & PaperName & '|' & Landscape From PPPrinter Where PFormNo = 2"))
        ' 面付進行方向 左から右へ (checked by default) is course 0, which the print menus and the designer lay out across first.
        Assert.Equal("0", Data("Select ImpositionCourse From PPPrinter Where PFormNo = 2"))
        Assert.Equal("True", Data("Select OutputPrinter From PPTable Where FormNo = 2"))
        Assert.Equal("0|1234567890", Data("Select LinkageSetting & '|' & Class From PPTable Where FormNo = 2"))
    End Sub

    ' C4: the printer setting of the slip form (F4:プリンター, F2:変更) saved with a new top margin keeps the PDF printer
    ' and A4 paper; this host has no Windows DEVMODE to capture, so the form is saved without driver data.
    <Fact>
    Public Sub PrinterSetting_ChangeIsSaved()
        BasConst.PD_SYORI.sMenuRet = "MS8101"
        Dim fr = Open(Of fSPset)()
        Grid(fr).CurrentCell = Grid(fr).Rows(0).Cells(0)
        OnDialog(Of DsPrintFormNew)(Sub(d)
                                        d.textMarginTop.Text = "5.00"
                                        d.buttonOK.PerformClick()
                                    End Sub)
        OnDialog(Of dSPrinterSettingList)(Sub(d)
                                              Run(d, "Change")
                                              d.Close()
                                          End Sub)
        Run(fr, "Printer")
        Assert.Equal("PDF|A4|5", Data("Select PrinterName & '|' & PaperName & '|' & MarginTop From PPPrinter Where PFormNo = 1"))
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

    ' C6: a formula added in the formula screen (MS8301), made a string formula by 文字列計算 ON, and saved becomes an
    ' SMKeisan row; a formula with a defect keeps the screen at F12.
    <Fact>
    Public Sub Formula_SavedIntoSMKeisan()
        Dim fr = Open(Of fSFCalcu)()
        Run(fr, "AddNew")
        fr.gridCalcu.EndEdit()
        Dim row = CType(fr.gridCalcu.DataSource, DataTable).Rows(0)
        row("Siki") = "[1][3]"
        row("Keka") = "[4]"
        fr.buttonString.PerformClick()
        Run(fr, "Save")
        Assert.Equal("文[1][3]", Data("Select Siki From SMKeisan"))
        Assert.Equal("[4]", Data("Select Keka From SMKeisan"))
        ' F12 with a formula lacking its ] is refused, and the screen stays with the formula.
        Run(fr, "AddNew")
        fr.gridCalcu.EndEdit()
        CType(fr.gridCalcu.DataSource, DataTable).Rows(1)("Siki") = "[2"
        Run(fr, "Close")
        Assert.Equal("設定に不備があります。", Boxes.Texts.Last())
        Assert.False(fr.IsDisposed)
    End Sub

    ' C6: a formula naming the field [300], beyond the 200 fields, is refused at F7 and not saved.
    <Fact>
    Public Sub Formula_FieldNumberOutOfRangeRefused()
        Dim fr = Open(Of fSFCalcu)()
        Run(fr, "AddNew")
        fr.gridCalcu.EndEdit()
        Dim row = CType(fr.gridCalcu.DataSource, DataTable).Rows(0)
        row("Siki") = "[300]"
        row("Keka") = "[4]"
        Run(fr, "Save")
        Assert.Equal({"設定に不備があります。"}, Boxes.Texts)
        Assert.Equal("0", Data("Select Count(*) From SMKeisan"))
    End Sub

    ' C6: a formula edited after an earlier row was deleted is saved at F7 with its row's edit still open. The deleted row
    ' stays in the table until the save, so grid and table rows are no longer at the same index. The row is deleted and
    ' the edit of the next one begun as .NET's grid does it (Mono's grid deletes no row and writes a cell straight into
    ' its row).
    <Fact>
    Public Sub Formula_EditAfterADeleteIsSaved()
        PF_EXECUTENONQUERY("Insert Into SMKeisan (Siki, Keka) Values ('[1]', '[4]')", 0)
        PF_EXECUTENONQUERY("Insert Into SMKeisan (Siki, Keka) Values ('[2]', '[5]')", 0)
        Dim fr = Open(Of fSFCalcu)()
        fr.gridCalcu.EndEdit()
        CType(fr.gridCalcu.DataSource, DataTable).DefaultView(0).Delete()
        CType(fr.gridCalcu.Rows(0).DataBoundItem, DataRowView).BeginEdit()
        fr.gridCalcu.CurrentCell = fr.gridCalcu.Rows(0).Cells("Siki")
        fr.gridCalcu.BeginEdit(True)
        fr.gridCalcu.EditingControl.Text = "[3]"
        Run(fr, "Save")
        Assert.Equal("[3]|[5]", Data("Select Siki & '|' & Keka From SMKeisan"))
        Assert.Equal("1", Data("Select Count(*) From SMKeisan"))
    End Sub

    ' The layout designer (fSPset F3:編集) on the slip form 1 that the drop job copied from _MailFile.mdb, with the field 氏名
    ' added from 項目追加 (the added item selected).
    Private Shared Function DesignName(ByRef ps As fSPset) As FSFormat
        ' The support memos (a tab of 項目追加) as FMMain_Shown reads them.
        BasConst.PD_DATATABLE_MEMO = New DataTable
        CType(Activator.CreateInstance(BasConst.PDCONNECTION_HOJYO.GetType().Assembly.GetType("System.Data.OleDb.OleDbDataAdapter"),
            "SELECT MEM_NO, MEM_TEXT, MEM_FILE FROM SHFMemo ORDER BY MEM_NO;", BasConst.PDCONNECTION_HOJYO), Common.DbDataAdapter).Fill(BasConst.PD_DATATABLE_MEMO)
        BasConst.PD_SYORI.sMenuRet = "MS8101"
        ps = Open(Of fSPset)()
        Grid(ps).CurrentCell = Grid(ps).Rows(0).Cells(0)
        Run(ps, "Edit")
        Dim fs = Application.OpenForms.OfType(Of FSFormat)().Single()
        OnDialog(Of dSFieldAdd)(Sub(d)
                                    d.lstDFld1.Items.Cast(Of ListViewItem)().First(Function(x) x.SubItems(1).Text = "氏名").Selected = True
                                    d.GetType().GetMethod("lstDFld_MouseDoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(d, {Nothing, Nothing})
                                    d.Close()
                                End Sub)
        Run(fs, "ItemAdd")
        Return fs
    End Function

    ' C3: in the layout designer the field 氏名 moved 30 mm right and 40 mm down with Ctrl+arrow keys is saved (F7) there,
    ' and a slip printed to the PDF printer puts the name there.
    <Fact>
    Public Sub LayoutDesigner_SavedItemPrintsWhereItWasPut()
        Dim ps As fSPset = Nothing, fs = DesignName(ps)
        For Each k In {Keys.Right, Keys.Right, Keys.Right, Keys.Down, Keys.Down, Keys.Down, Keys.Down}
            GetType(Control).GetMethod("OnPreviewKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(fs.picCps, {New PreviewKeyDownEventArgs(Keys.Control Or k)})
        Next
        GetType(Control).GetMethod("OnKeyUp", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(fs.picCps, {New KeyEventArgs(Keys.Control Or Keys.Down)})
        Run(fs, "Save")
        Assert.Equal("保存を実行しますか？", Boxes.Texts.Last())
        Assert.Equal(30, CDbl(Data("Select ImgLeft From PPImg00001 Where ImgDataNo = 3")), 0)
        Assert.Equal(40, CDbl(Data("Select ImgTop From PPImg00001 Where ImgDataNo = 3")), 0)
        fs.Close()
        ps.Close()

        ' The card of 山田太郎 (検索発行) printed from its print menu (F5:印刷): the name stands where the item was put, the
        ' top of its box a font ascent below the item's top.
        BasConst.PD_SYORI.sMenuRet = "MS0101"
        Dim fr As New FRFind
        fr.Show()
        fr.Controls("textField3").Text = "山田太郎"
        TestData.Click("FindRun")
        TestData.Click("PrintMenu")
        Dim before As DateTime = DateTime.Now
        TestData.Click("PrintGo")
        Dim page As String = Nothing
        For i = 1 To 300
            page = Directory.GetFiles(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF"), "*.pdf").FirstOrDefault(Function(f) File.GetLastWriteTime(f) >= before.AddSeconds(-1))
            If page IsNot Nothing Then Exit For
            Application.DoEvents()
            Threading.Thread.Sleep(100)
        Next
        Threading.Thread.Sleep(500)
        Using p As Process = Process.Start(New ProcessStartInfo("pdftotext", "-bbox """ & page & """ -") With {.UseShellExecute = False, .RedirectStandardOutput = True})
            Dim w = System.Text.RegularExpressions.Regex.Match(p.StandardOutput.ReadToEnd(), "xMin=""([\d.]+)"" yMin=""([\d.]+)""[^>]*>山田太郎<")
            Assert.True(w.Success)
            Assert.InRange(CDbl(w.Groups(1).Value) * 25.4 / 72, 29.5, 30.5)
            Assert.InRange(CDbl(w.Groups(2).Value) * 25.4 / 72, 40, 42.5)
        End Using
    End Sub

    ' C3: the designer's バーコード (right-click) on the added 氏名 lists the bar types of the print code (dSBarCode, from
    ' TorbenorSetting.xml); QRコード with 訂正レベル M is saved (F7) as bar type 13, level 2.
    <Fact>
    Public Sub LayoutDesigner_BarcodeItemIsSavedWithTheChosenType()
        Dim ps As fSPset = Nothing, fs = DesignName(ps)
        OnDialog(Of dSBarCode)(Sub(d)
                                   d.comboType.SelectedItem = d.comboType.Items.Cast(Of Object)().First(Function(x) x.ToString() = "QRコード")
                                   d.comboQRLevel.SelectedItem = d.comboQRLevel.Items.Cast(Of Object)().First(Function(x) x.ToString() = "M")
                                   d.buttonOK.PerformClick()
                               End Sub)
        Run(fs, "Barcode")
        Run(fs, "Save")
        Assert.Equal("13,2", Data("Select ImgBarType & ',' & ImgBarQRLevel From PPImg00001 Where ImgDataNo = 3"))
    End Sub

    ' C3: the designer's 計算式 (right-click) on the added 氏名 lists the formula kinds (dSCalculation, from
    ' TorbenorSetting.xml); 部分列 from the 1st character, 3 of them, is saved (F7) as the print code (BasInsatu.GraphicsAndValues) reads it.
    <Fact>
    Public Sub LayoutDesigner_CalculationIsSavedWithTheChosenKind()
        Dim ps As fSPset = Nothing, fs = DesignName(ps)
        OnDialog(Of dSCalculation)(Sub(d)
                                       d.comboSelect.SelectedItem = d.comboSelect.Items.Cast(Of Object)().First(Function(x) x.ToString() = "部分列")
                                       d.textTakeout.Text = "3"
                                       d.buttonOK.PerformClick()
                                   End Sub)
        Run(fs, "Calculation")
        Run(fs, "Save")
        Assert.Equal("0001003部分列", Data("Select ImgSiki From PPImg00001 Where ImgDataNo = 3"))
    End Sub

    ' C3: the designer's 四角 (F11:その他) set in its 図形調整 (図形設定), whose lists (TorbenorSetting.xml) give the values
    ' the print code reads, is saved (F7) with 不透明 as fill 1 and 左下がり as slope 1.
    <Fact>
    Public Sub LayoutDesigner_GraphicIsSavedWithTheChosenFillAndSlope()
        Dim ps As fSPset = Nothing, fs = DesignName(ps)
        Run(fs, "Rectangle")
        ' The box clicked, which selects it alone.
        Dim box = fs.picCps.Controls.OfType(Of PictureBox)().Where(Function(c) c.Name.StartsWith("picImg")).OrderBy(Function(c) CInt(c.Name.Substring(6))).Last()
        For Each m In {"OnMouseDown", "OnMouseUp"}
            GetType(Control).GetMethod(m, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(box, {New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0)})
        Next
        OnDialog(Of dSGraphic)(Sub(d)
                                   d.comboFill.SelectedItem = d.comboFill.Items.Cast(Of Object)().First(Function(x) x.ToString() = "不透明")
                                   d.comboSlope.SelectedItem = d.comboSlope.Items.Cast(Of Object)().First(Function(x) x.ToString() = "左下がり")
                                   d.buttonOK.PerformClick()
                               End Sub)
        Run(fs, "GraphicSetting")
        Run(fs, "Save")
        Assert.Equal("1,1", Data("Select ImgGraphicFill & ',' & ImgGraphicSlope From PPImg00001 Where ImgType = 7"))
    End Sub

    ' C3: an image added (F3:画像追加) while 氏名 is selected, clicked, and set in its 画像設定 (right-click) to stretch over
    ' 3 × 5 cm: only the image takes the setting, saved (F7); 氏名 keeps its own.
    <Fact>
    Public Sub LayoutDesigner_ImageSettingChangesOnlyTheImage()
        Dim ps As fSPset = Nothing, fs = DesignName(ps), img As String = Dir & "mark.png"
        Using b As New System.Drawing.Bitmap(100, 50)
            b.Save(img, System.Drawing.Imaging.ImageFormat.Png)
        End Using
        ' The open dialog (Mono's dialog form) given the image and its OK.
        Dim pick As New Timer With {.Interval = 100}
        AddHandler pick.Tick, Sub()
                                  For Each f In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.GetType().Name = "DialogForm").ToArray()
                                      Dim d As Object = f.GetType().GetField("owner", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)
                                      CType(GetType(FileDialog).GetField("fileNameComboBox", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(d), ComboBox).Text = img
                                      CType(GetType(FileDialog).GetField("openSaveButton", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(d), Button).PerformClick()
                                  Next
                              End Sub
        pick.Start()
        Run(fs, "ImageAdd")
        pick.Dispose()
        Dim box = fs.picCps.Controls.OfType(Of PictureBox)().Where(Function(c) c.Name.StartsWith("picImg")).OrderBy(Function(c) CInt(c.Name.Substring(6))).Last()
        For Each m In {"OnMouseDown", "OnMouseUp"}
            GetType(Control).GetMethod(m, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(box, {New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0)})
        Next
        OnDialog(Of dSImage)(Sub(d)
                                 d.radioLayout2.Checked = True
                                 d.textHeight.Text = "3" : d.textWidth.Text = "5"
                                 d.buttonOK.PerformClick()
                             End Sub)
        Run(fs, "ImageSetting")
        Run(fs, "Save")
        Assert.Equal("1|11", Data("Select Count(*) & '|' & Min(ImgType) From PPImg00001 Where ImgAlign = 6"))
    End Sub

    ' C3: the designer's 位置調整 (F5:位置調整) on the added 氏名, its labels and buttons as high as their text (Mono draws
    ' none in a lower one), refusing a letter, puts it 5 cm from the top and 6 cm from the left, saved (F7) there.
    <Fact>
    Public Sub LayoutDesigner_PositionDialogMovesTheItem()
        Dim ps As fSPset = Nothing, fs = DesignName(ps), high As Boolean, letter As New KeyPressEventArgs("a"c)
        OnDialog(Of dSPoint)(Sub(d)
                                 high = d.Controls.Cast(Of Control)().Where(Function(c) TypeOf c IsNot TextBox).All(Function(c) c.Height >= c.PreferredSize.Height)
                                 GetType(Control).GetMethod("OnKeyPress", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(d.textAfterTop, {letter})
                                 d.textAfterTop.Text = "5" : d.textAfterLeft.Text = "6"
                                 d.buttonOK.PerformClick()
                             End Sub)
        Run(fs, "Positioning")
        Run(fs, "Save")
        Assert.True(high)
        Assert.True(letter.Handled)
        Assert.Equal(50, CDbl(Data("Select ImgTop From PPImg00001 Where ImgDataNo = 3")), 0)
        Assert.Equal(60, CDbl(Data("Select ImgLeft From PPImg00001 Where ImgDataNo = 3")), 0)
    End Sub

    ' C11: a data-linkage definition (MS8A01, F1:新規) saved with no number gets the program's message; filled in, with an
    ' output row whose value is the field 氏名 double-clicked in the data items, it is saved into SWDataLinkage and
    ' SWDataLinkageField, its kind 項目 under the code the output (Drprogres.LinkageOutput) reads as a field, and listed.
    <Fact>
    Public Sub Linkage_SavedDefinitionIsListed()
        Dim fr = Open(Of fSLinkageList)()
        OnDialog(Of fSLinkageField)(Sub(d)
                                        Run(d, "Save")
                                        d.TextLinkageNo.Text = "1"
                                        d.TextLinkageName.Text = "出荷"
                                        d.TextLinkagePath.Text = Dir & "出荷.csv"
                                        For Each c In {d.ComboLinkageType, d.ComboLinkageFieldDelimiter, d.ComboLinkageTextDelimiter, d.ComboLinkageCode, d.ComboLinkageWriting, d.ComboLinkageTimeStamp, d.ComboLinkageHeader}
                                            c.SelectedIndex = 1
                                        Next
                                        For Each v In {"LinkageField:お届け先", "DgvCharacter:文字", "DgvFullHalf:変換なし", "LinkageDigit:20", "DgvType:項目"}
                                            d.DgvSetting.Rows(0).Cells(v.Split(":"c)(0)).Value = v.Split(":"c)(1)
                                        Next
                                        d.DgvField.CurrentCell = d.DgvField.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells(1).Value) = "氏名").Cells(1)
                                        d.GetType().GetMethod("DgvField_CellDoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(d, {Nothing, Nothing})
                                        Run(d, "Save")
                                        d.Close()
                                    End Sub)
        Run(fr, "AddNew")
        Assert.Equal({"設定Noを入力してください。", "保存を実行しますか？", "保存が完了しました。"}, Boxes.Texts)
        Assert.Equal("出荷|1|1|1|1|1|1|1", Data("Select LinkageName & '|' & LinkageType & '|' & LinkageFieldDelimiter & '|' & LinkageTextDelimiter & '|' & LinkageCode & '|' & LinkageWriting & '|' & LinkageTimeStamp & '|' & LinkageHeader From SWDataLinkage Where LinkageNo = 1"))
        Assert.Equal("お届け先|[003]|20|2", Data("Select LinkageField & '|' & LinkageValue & '|' & LinkageDigit & '|' & LinkageType From SWDataLinkageField Where LinkageNo = 1"))
        Assert.Equal(1, Grid(fr).Rows.Count)
    End Sub

    ' C11: a definition of the kind 固定長, its delimiters left empty as the check allows for that kind, is saved (before,
    ' the empty delimiter combos made every save fail).
    <Fact>
    Public Sub Linkage_FixedLengthSavedWithoutDelimiters()
        Dim fr = Open(Of fSLinkageList)()
        OnDialog(Of fSLinkageField)(Sub(d)
                                        d.TextLinkageNo.Text = "1"
                                        d.TextLinkageName.Text = "出荷"
                                        d.TextLinkagePath.Text = Dir & "出荷.txt"
                                        For Each c In {d.ComboLinkageType, d.ComboLinkageCode, d.ComboLinkageWriting, d.ComboLinkageTimeStamp, d.ComboLinkageHeader}
                                            c.SelectedIndex = 0
                                        Next
                                        For Each v In {"LinkageField:お届け先", "DgvCharacter:文字", "DgvFullHalf:変換なし", "LinkageDigit:20", "DgvType:空白"}
                                            d.DgvSetting.Rows(0).Cells(v.Split(":"c)(0)).Value = v.Split(":"c)(1)
                                        Next
                                        Run(d, "Save")
                                        d.Close()
                                    End Sub)
        Run(fr, "AddNew")
        Assert.Equal({"保存を実行しますか？", "保存が完了しました。"}, Boxes.Texts)
        Assert.Equal("出荷|0|0|0", Data("Select LinkageName & '|' & LinkageType & '|' & LinkageFieldDelimiter & '|' & LinkageTextDelimiter From SWDataLinkage Where LinkageNo = 1"))
    End Sub

    ' C11: 変更・複写 of definition 1 to the number 2, or F8 削除 of it chosen by its row header, its first statement (the
    ' definition's row) refused by the database (here by a trigger, as by a lock), shows the database's message and leaves
    ' the output rows under number 1 and the definition listed (before, the second statement still moved, copied or
    ' deleted them).
    <Theory>
    <InlineData("ChangeCopy", "buttonChange", "UPDATE")>
    <InlineData("ChangeCopy", "buttonCopy", "INSERT")>
    <InlineData("Delete", Nothing, "DELETE")>
    Public Sub Linkage_ChangeCopyDeleteStopWhenTheDefinitionIsRefused(tag As String, button As String, statement As String)
        PF_EXECUTENONQUERY("Insert Into SWDataLinkage (LinkageNo, LinkageName) Values (1, '出荷')", 0)
        PF_EXECUTENONQUERY("Insert Into SWDataLinkageField (LinkageNo, LinkageOrder, LinkageField) Values (1, 1, 'お届け先')", 0)
        Process.Start("sqlite3", """" & BasConst.PD_FILENAME_DATAMDB & """ ""CREATE TRIGGER Refused BEFORE " & statement &
                      " ON SWDataLinkage BEGIN SELECT RAISE(ABORT, 'locked'); END""").WaitForExit()
        Dim fr = Open(Of fSLinkageList)()
        If button IsNot Nothing Then OnDialog(Of dSPrintFormCopy)(Sub(d)
                                                                       d.textFormNo.Text = "2"
                                                                       d.Controls.Find(button, True).OfType(Of Button)().First().PerformClick()
                                                                   End Sub)
        Grid(fr).Rows(0).Selected = True
        Run(fr, tag)
        Assert.EndsWith("locked", Boxes.Texts.Last())
        Assert.Equal("1|1", Data("Select Count(*) & '|' & Max(LinkageNo) From SWDataLinkage"))
        Assert.Equal("1|1", Data("Select Count(*) & '|' & Max(LinkageNo) From SWDataLinkageField"))
        Assert.Equal(1, Grid(fr).Rows.Count)
    End Sub

    ' C11: F2 変更 (or Enter) in the linkage list with no definition yet does nothing (before, the missing current row
    ' raised out of the command).
    <Fact>
    Public Sub Linkage_EditWithoutDefinitionsDoesNothing()
        Dim fr = Open(Of fSLinkageList)()
        Run(fr, "Edit")
        Assert.Empty(Application.OpenForms.OfType(Of fSLinkageField)())
    End Sub

    ' C11: the 警告時間 box left holding only a decimal point becomes 0.0, as an empty box does (before, the conversion
    ' raised out of the focus handler).
    <Fact>
    Public Sub Linkage_AlertTimeOfAPointBecomesZero()
        Dim d = Open(Of fSLinkageField)()
        d.TextLinkageAlertTime.Text = "."
        d.GetType().GetMethod("txtBox_LostFocus", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(d, {d.TextLinkageAlertTime, EventArgs.Empty})
        Assert.Equal("0.0", d.TextLinkageAlertTime.Text)
    End Sub

    ' C11: an output row of the kind 項目 whose value names the field [300], beyond the 200 fields, is refused with the
    ' program's message and nothing is saved.
    <Fact>
    Public Sub Linkage_FieldNumberOutOfRangeRefused()
        Dim d = Open(Of fSLinkageField)()
        d.TextLinkageNo.Text = "1"
        d.TextLinkageName.Text = "出荷"
        d.TextLinkagePath.Text = Dir & "出荷.txt"
        For Each c In {d.ComboLinkageType, d.ComboLinkageCode, d.ComboLinkageWriting, d.ComboLinkageTimeStamp, d.ComboLinkageHeader}
            c.SelectedIndex = 0
        Next
        For Each v In {"LinkageField:お届け先", "DgvCharacter:文字", "DgvFullHalf:変換なし", "LinkageDigit:20", "DgvType:項目", "LinkageValue:[300]"}
            d.DgvSetting.Rows(0).Cells(v.Split(":"c)(0)).Value = v.Split(":"c)(1)
        Next
        Run(d, "Save")
        Assert.Equal({"設定に不備があります。"}, Boxes.Texts)
        Assert.Equal("0", Data("Select Count(*) From SWDataLinkage"))
    End Sub

    ' C7: saving the field layout keeps each history row's print date (DHData, rebuilt by the save).
    <Fact>
    Public Sub FieldSet_SaveKeepsThePrintDatesOfTheHistory()
        PF_EXECUTENONQUERY("Insert Into DHData (Print_Date, W_No, D_No, F003) Values ('2026-11-01 10:00:00', 7, 1, '山田太郎')", 0, False)
        Forms.FMMain.Size = New Drawing.Size(700, 700)
        Forms.fSFset.MdiParent = Forms.FMMain
        Forms.fSFset.Show()
        Run(Forms.fSFset, "Edit")
        Run(Forms.fSFset, "Save")
        Assert.Equal("保存が完了しました。", Boxes.Texts.Last())
        Assert.Equal(New DateTime(2026, 11, 1, 10, 0, 0), CDate(PF_EXECUTESCALAR("Select Print_Date From DHData Where W_No = 7", 0, False)))
    End Sub

    ' C3: the designer's 拡張 (dSExtension) on the added 氏名 with its 倍率 box cleared and OK stays open on that box;
    ' 150 then is saved (F7).
    <Fact>
    Public Sub LayoutDesigner_ExtensionWithScalingClearedStaysOpen()
        Dim ps As fSPset = Nothing, fs = DesignName(ps), stayed As Boolean
        OnDialog(Of dSExtension)(Sub(d)
                                     d.textScaling.Text = ""
                                     d.buttonOK.PerformClick()
                                     stayed = d.Visible
                                     d.textScaling.Text = "150"
                                     d.buttonOK.PerformClick()
                                 End Sub)
        Run(fs, "Extension")
        Run(fs, "Save")
        Assert.True(stayed)
        Assert.Equal("150", Data("Select ImgHenpei From PPImg00001 Where ImgDataNo = 3"))
    End Sub

    ' C3: 氏名 turned to 90 degrees in 拡張, then 拡張 confirmed unchanged on all items (氏名 and the others at 0): each
    ' keeps its own angle, saved (F7).
    <Fact>
    Public Sub LayoutDesigner_ExtensionOnMixedAnglesKeepsEachAngle()
        Dim ps As fSPset = Nothing, fs = DesignName(ps)
        OnDialog(Of dSExtension)(Sub(d)
                                     d.radioAngle90.Checked = True
                                     d.buttonOK.PerformClick()
                                 End Sub)
        Run(fs, "Extension")
        For Each r As DataRow In CType(GetType(FSFormat).GetField("S_DATATABLE_FORMAT", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(fs), DataTable).Rows
            r("CtlSelect") = True
        Next
        OnDialog(Of dSExtension)(Sub(d) d.buttonOK.PerformClick())
        Run(fs, "Extension")
        Run(fs, "Save")
        Assert.Equal("90", Data("Select ImgKakudo From PPImg00001 Where ImgDataNo = 3"))
        Assert.Equal("0|0", Data("Select Min(ImgKakudo) & '|' & Max(ImgKakudo) From PPImg00001 Where ImgDataNo <> 3"))
    End Sub

    ' C3: 位置調整 with a lone decimal point left in the 左 box takes the 上 entry and leaves the item's left edge.
    <Fact>
    Public Sub LayoutDesigner_PositionDialogIgnoresALoneDecimalPoint()
        Dim ps As fSPset = Nothing, fs = DesignName(ps)
        Run(fs, "Save")
        Dim left As String = Data("Select ImgLeft From PPImg00001 Where ImgDataNo = 3")
        OnDialog(Of dSPoint)(Sub(d)
                                 d.textAfterLeft.Text = "."
                                 For Each m In {"OnValidating", "OnLostFocus"}
                                     GetType(Control).GetMethod(m, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(d.textAfterLeft, {If(m = "OnValidating", New System.ComponentModel.CancelEventArgs(), EventArgs.Empty)})
                                 Next
                                 d.textAfterTop.Text = "5"
                                 d.buttonOK.PerformClick()
                             End Sub)
        Run(fs, "Positioning")
        Run(fs, "Save")
        Assert.Equal(50, CDbl(Data("Select ImgTop From PPImg00001 Where ImgDataNo = 3")), 0)
        Assert.Equal(left, Data("Select ImgLeft From PPImg00001 Where ImgDataNo = 3"))
    End Sub

    ' C4: of the slip form's printer settings 1 to 3 (F4:プリンター), each with its setting file, 2 deleted (F8:削除) and
    ' the rest renumbered (番号整列): setting 3 becomes 2 and takes its file along.
    <Fact>
    Public Sub PrinterSetting_RenumberAfterDeleteMovesTheFiles()
        BasConst.PD_SYORI.sMenuRet = "MS8101"
        Dim folder As String = Dir & "_PrinterSetting/" & BasConst.PD_SYSTEM_SETTING.sMdbName & "/"
        Directory.CreateDirectory(folder)
        For n = 1 To 3
            If n > 1 Then PF_EXECUTENONQUERY("Insert Into PPPrinter (PFormNo, PFormName, SettingNo, PrinterName, PaperName, PaperHeight, PaperWidht, DefaultCheck) Values (1, '伝票', " & n & ", 'PDF', 'A4', 297, 210, 0)", 0, False)
            File.WriteAllText(folder & "Form00001" & n.ToString("000") & ".dat", n.ToString())
        Next
        Dim fr = Open(Of fSPset)()
        Grid(fr).CurrentCell = Grid(fr).Rows(0).Cells(0)
        OnDialog(Of dSPrinterSettingList)(Sub(d)
                                              Grid(d).CurrentCell = Grid(d).Rows(1).Cells(0)
                                              Run(d, "Delete")
                                              Run(d, "NoSort")
                                              d.Close()
                                          End Sub)
        Run(fr, "Printer")
        Assert.Equal("1|2", Data("Select Min(SettingNo) & '|' & Max(SettingNo) From PPPrinter Where PFormNo = 1"))
        Assert.Equal("3", File.ReadAllText(folder & "Form00001002.dat"))
    End Sub

    ' C7: 郵便番号 (F6 機能設定): a field put in the 補助住所 list (3/5) is there again after 戻る and 次へ, not the saved code.
    <Fact>
    Public Sub FieldSet_PostalChoiceComesBackAfterStepBack()
        Forms.fSFset.MdiParent = Forms.FMMain
        Forms.fSFset.Show()
        Dim d As New dSFFunction With {.Text = "郵便番号", .Tag = "郵便番号004"}
        d.Show()
        For Each b In {"btnNEXT", "btnNEXT"}
            CType(d.Controls(b), Button).PerformClick()
        Next
        Dim f = CType(d.Controls.Find("lstFIELD", True)(0), ListView), name = f.Items(0).SubItems(1).Text
        f.Items(0).Selected = True
        f.GetType().GetMethod("OnMouseDoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, {New MouseEventArgs(MouseButtons.Left, 2, 5, 5, 0)})
        For Each b In {"btnRETURN", "btnNEXT"}
            CType(d.Controls(b), Button).PerformClick()
        Next
        Assert.Equal(name, CType(d.Controls.Find("lstYubin2", True)(0), ListView).Items(0).Text)
    End Sub

    ' C7: 外部データ (F9 on 項目設定 in 変更) opens its table of outside data, the 名称 column a list of the data.
    <Fact>
    Public Sub FieldSet_OutsideDataOpens()
        Forms.fSFset.MdiParent = Forms.FMMain
        Forms.fSFset.Show()
        Dim shown As Boolean = False
        OnDialog(Of dSFOutsideTable)(Sub(d) shown = True)
        Run(Forms.fSFset, "Edit")
        Run(Forms.fSFset, "Outside")
        Assert.True(shown)
    End Sub

    ' C7: a field whose row is selected and deleted (F8) is gone from SMMask and from the data after saving.
    <Fact>
    Public Sub FieldSet_DeletedFieldIsDropped()
        Forms.fSFset.MdiParent = Forms.FMMain
        Forms.fSFset.Show()
        Dim fr = Forms.fSFset, g = Grid(fr)
        Run(fr, "Edit")
        g.ClearSelection()
        g.Rows(2).Selected = True
        Run(fr, "Delete")
        Run(fr, "Save")
        Assert.Equal("0", Data("Select Count(*) From SMMask Where F_Name = '氏名'"))
        Assert.Equal("保存が完了しました。", Boxes.Texts.Last())
    End Sub

End Class
