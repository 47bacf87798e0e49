Imports System.Reflection
Imports System.Text
Imports SyreVex.BasConst
Imports SyreVex.basOledb

''' <summary>
''' A slip printed from the card (MS0101) through the print menu DrPrintMenu to the PDF printer (CUPS' cups-pdf
''' queue "PDF", pages in ~/PDF), on an address database made like the drop job makes one from the template 楽送.mdb.
''' </summary>
Public Class PrintTests
    Implements IDisposable

    Private ReadOnly Work As String = Path.Combine(Path.GetTempPath(), "SyreVex.Tests." & Guid.NewGuid().ToString("N"))
    Private ReadOnly Exe As String = AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c) & "/"
    ' Where cups-pdf puts the pages of a user's job (its Out setting) and of an anonymous one.
    Private ReadOnly Pdf As String() = {Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF"), "/var/spool/cups-pdf/ANONYMOUS"}
    ' Message boxes are kept and answered with their last button (No or OK), so that an unexpected question stops the
    ' print instead of opening a further dialog.
    Private ReadOnly Boxes As New Answerer(last:=True)

    Public Sub New()
        ' The working folder as start.sh lays it out, with the preview of the print menu off (印刷プレビュー 非表示).
        Directory.CreateDirectory(Work)
        File.WriteAllText(Path.Combine(Work, "_Torbenor.xml"), File.ReadAllText(Path.Combine(Exe, "_Torbenor.xml")) _
            .Replace("<Data></Data>", "<Data>" & Work & "/</Data>").Replace("<PreviewMenu>ON</PreviewMenu>", "<PreviewMenu>OFF</PreviewMenu>"))
        For Each f In {"_MailFile.mdb", "_hojyo.mdb"}
            File.Copy(Path.Combine(Exe, f), Path.Combine(Work, f))
        Next
        File.WriteAllText(Path.Combine(Work, "_MaskList.Ap"), "テスト" & vbCrLf, Encoding.GetEncoding("shift_jis"))
        File.Copy(Path.Combine(Exe, "楽送.mdb"), Path.Combine(Work, "テスト.mdb"))
        ' What FMMain_Load and FMMain_Shown set before the menu.
        With PD_SYSTEM_SETTING
            .sAppFolder = Exe
            .sDspMessageXML = Exe & "TorbenorSetting.xml"
            .sErrMessageXML = Exe & "TorbenorErr.xml"
            .sRunMessageXML = Exe & "TorbenorRun.xml"
            .sMenuListXML = Exe & "TorbenorMenu.xml"
            .sSettingXML = Path.Combine(Work, "_Torbenor.xml")
            .sWorkFolder = Work & "/"
        End With
        TestData.MeasureScreen()
        Assert.True(0 = CInt(PF_SETTING_GET()), String.Join(" | ", Boxes.Texts))
        ' The fields and data tables of a new address database, as Sretdropfilewrite makes them: お名前, 住所, and the
        ' print date and count fields of SSSetting.
        PD_connection_DATA.ConnectionString = "PROVIDER=Microsoft.ACE.OLEDB.12.0;Data Source=" & Path.Combine(Work, "テスト.mdb")
        PD_command_DATA = PD_connection_DATA.CreateCommand
        Dim fields As String = ""
        For Each f In {"1,'お名前',40", "2,'住所',60", "3,'印刷日',20", "4,'印刷回数',4"}
            PF_EXECUTENONQUERY("INSERT INTO SMMask (F_No, F_Name, F_Leng, F_Type, F_Ime, F_Section, F_Overlap, F_Dnp, F_Setting) VALUES(" & f & ", '文字列', 'ひらがな', True, 0, 0, null)", 0)
        Next
        For n = 1 To 4
            fields &= ", F" & n.ToString("000") & " NVARCHAR(60) NULL"
        Next
        PF_EXECUTENONQUERY("CREATE TABLE DMData (AutoNo INTEGER IDENTITY(1,1) PRIMARY KEY, D_No INTEGER" & fields & ")", 0)
        PF_EXECUTENONQUERY("CREATE TABLE DRData (AutoNo INTEGER IDENTITY(1,1) PRIMARY KEY, W_No INTEGER,D_No INTEGER" & fields & ")", 0)
        PF_EXECUTENONQUERY("CREATE TABLE DHData (AutoNo INTEGER IDENTITY(1,1) PRIMARY KEY,Print_Date DATETIME Null DEFAULT Now(),W_No INTEGER,D_No INTEGER" & fields & ")", 0)
        PF_EXECUTENONQUERY("CREATE TABLE DYData (AutoNo INTEGER IDENTITY(1,1) PRIMARY KEY,D_No INTEGER" & fields & ",Update_No Integer default 0,Update_Date DATETIME NULL,Update_Text NVARCHAR(100) NULL,Set_Date DATETIME NULL,Update_Check BIT DEFAULT 0)", 0)
        PF_EXECUTENONQUERY("CREATE TABLE DigitData (AutoNo INTEGER IDENTITY(1,1) PRIMARY KEY,D_No INTEGER" & fields & ")", 0)
        PF_EXECUTENONQUERY("UPDATE SSSetting SET DataName = 'テスト', PrintDateField = 'F003', PrintCountField = 'F004'", 0)
        PF_EXECUTENONQUERY("INSERT INTO DMData (D_No, F001, F002) VALUES (1, '山田 太郎', '東京都千代田区千代田1-1')", 0)
        ' A plain slip form as DsPrintFormNew and the layout designer save one: printer "PDF", A4, history on, the
        ' driver data of the printer beside the names, and two items: a fixed text over the field お名前 (F001).
        PF_EXECUTENONQUERY("INSERT INTO PPTable (FormNo, FormName, FormPcnt, FormUpdate) VALUES (1, '伝票', 1, True)", 0)
        PF_EXECUTENONQUERY("INSERT INTO PPPrinter (PFormNo, PFormName, SettingNo, PrinterName, PaperName, SourceName, Landscape, PaperHeight, PaperWidht, DefaultCheck) VALUES (1, '伝票', 1, 'PDF', 'A4', '', 0, 297, 210, True)", 0)
        PD_connection_DATA.Open()
        PD_command_DATA.CommandText = "UPDATE PPPrinter SET DriverData = ?"
        PD_command_DATA.Parameters.AddWithValue("?", New Byte() {0, 0, 0, 0})
        PD_command_DATA.ExecuteNonQuery()
        PD_command_DATA.Parameters.Clear()
        PD_connection_DATA.Close()
        PF_EXECUTENONQUERY("SELECT * INTO PPImg00001 FROM PPImg", 0)
        Item("20, 20, 8, 60, 'Noto Sans CJK JP', 14, 0, 0, 100, 'お届け先', 0")
        Item("32, 20, 8, 120, 'Noto Sans CJK JP', 12, 1, 1, 100, 'F001', 1")
        Assert.True(PF_SETMDBCHANGE("テスト"), String.Join(" | ", Boxes.Texts))
    End Sub

    ' A layout item as the designer saves it, every column written (the table made by SELECT INTO has no defaults):
    ' top, left, height, width (mm), font, size, type (0 text, 1 field), field number, width ratio, text, z-order.
    Private Sub Item(values As String)
        PF_EXECUTENONQUERY("INSERT INTO PPImg00001 (ImgTop, ImgLeft, ImgHeight, ImgWidth, ImgFontName, ImgFontSize, ImgType, ImgDataNo, " &
            "ImgHenpei, ImgText, ImgZOrder, ImgSect, ImgLine, ImgAlign, ImgKakudo, ImgBold, ImgColor, ImgPich, ImgBarType, ImgItalic, " &
            "ImgUnderL, ImgStrike, ImgAutoSet, ImgAutoWidth, ImgAutoLines, ImgGraphicType, ImgGraphicFill, ImgGraphicLine, ImgGraphicColor, " &
            "ImgGraphicSlope, ImgLock, ImgTransparent) VALUES (" & values & ", 0, 0, 0, 0, False, -16777216, 0, 0, False, False, False, 0, 0, 0, 0, 0, 0, 0, 0, False, False)", 0)
    End Sub

    ' The pages cups-pdf has written so far: a test's page is the one that is new after its print.
    Private Function Pages() As String()
        Return Pdf.Where(Function(d) Directory.Exists(d)).SelectMany(Function(d) Directory.GetFiles(d, "*.pdf")).ToArray()
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Boxes.Dispose()
        PD_connection_DATA.Close()
        PD_connection_WORK.Close()
        Directory.Delete(Work, True)
    End Sub

    <Fact>
    Public Sub CardSlip_PrintsToThePdfPrinterAndWritesTheHistory()
        ' The card's record in the work table, printed from its print menu.
        PF_EXECUTENONQUERY("INSERT INTO DWData (W_No, D_No, F001, F002) VALUES (1, 1, '山田 太郎', '東京都千代田区千代田1-1')", 1)
        ' A box of 図形設定 (ImgType 7, ImgGraphicType 1), filled in its colour (black), 40 mm square at 60 mm, 60 mm.
        Item("60, 60, 40, 40, 'Noto Sans CJK JP', 12, 7, 0, 100, '', 0")
        PF_EXECUTENONQUERY("UPDATE PPImg00001 SET ImgGraphicType = 1, ImgGraphicFill = 1 WHERE ImgType = 7", 0)
        Dim page As String = Nothing
        Dim menu As SyreVex.DrPrintMenu = CardPrint(page)
        Assert.NotNull(page)
        Dim text As String = PdfText(page)
        Assert.Contains("お届け先", text)
        Assert.Contains("山田 太郎", text)
        ' The box is on the page: its middle, rendered at 1 dot a millimetre, is black.
        Process.Start("pdftoppm", "-r 25.4 -png -singlefile """ & page & """ """ & Work & "/page""").WaitForExit()
        Using png As New Drawing.Bitmap(Work & "/page.png")
            Assert.True(png.GetPixel(80, 80).GetBrightness() < 0.5F)
        End Using
        ' The history row (DHData) and the print date and count of the address (DMData), written once the print ends.
        For i = 1 To 100
            If PF_EXECUTESCALAR("SELECT Count(*) FROM DHData", 0) <> "0" Then Exit For
            Application.DoEvents()
            Threading.Thread.Sleep(100)
        Next
        Assert.Equal("1", PF_EXECUTESCALAR("SELECT Count(*) FROM DHData", 0))
        Assert.Equal("山田 太郎", PF_EXECUTESCALAR("SELECT F001 FROM DHData WHERE W_No = 1", 0))
        Assert.NotEqual("", PF_EXECUTESCALAR("SELECT Print_Date FROM DHData WHERE W_No = 1", 0))
        Assert.Equal("1", PF_EXECUTESCALAR("SELECT F004 FROM DMData WHERE D_No = 1", 0))
        Assert.NotEqual("", PF_EXECUTESCALAR("SELECT F003 FROM DMData WHERE D_No = 1", 0))
        Assert.True(Boxes.Texts.Count = 0, String.Join(" | ", Boxes.Texts))
        menu.Close()
    End Sub

    <Fact>
    Public Sub CardSlip_OfTheDropsTemplateForm_Prints()
        ' The slip form 1 that a new database made by the drop job copies from _MailFile.mdb, printed from the card with
        ' the preview on: its one byte of driver data passes the menu's check, and its field item follows 住所1.
        TestData.OpenNew()
        PF_EXECUTENONQUERY("INSERT INTO DWData (W_No, D_No, F001, F002, F003) VALUES (1, 1, '100-0001', '東京都千代田区千代田1-1', '山田太郎')", 1)
        Dim page As String = Nothing
        Dim menu As SyreVex.DrPrintMenu = CardPrint(page)
        Assert.True(Boxes.Texts.Count = 0, String.Join(" | ", Boxes.Texts))
        Assert.NotNull(page)
        Dim text As String = PdfText(page)
        Assert.Contains("お届け先", text)
        Assert.Contains("東京都千代田区千代田1-1", text)
        ' A left click on the preview zooms it in by 0.5 (under Mono it threw, which asked 「楽送を終了しますか？」).
        Dim zoom As Double = menu.PrtPreview.Zoom
        GetType(Control).GetMethod("OnMouseClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(menu.PrtPreview, {New MouseEventArgs(MouseButtons.Left, 1, 100, 100, 0)})
        Assert.Equal(zoom + 0.5, menu.PrtPreview.Zoom)
        menu.Close()
    End Sub

    ' A form naming a font this machine lacks (ＭＳ 明朝, as the forms MiteNor converts do), printed with the preview on:
    ' the font is told once (under Mono the box, opened while the preview made its page, opened one more on every repaint).
    <Fact>
    Public Sub CardSlip_WithAMissingFont_TellsItOnce()
        TestData.OpenNew()
        PF_EXECUTENONQUERY("INSERT INTO DWData (W_No, D_No, F001, F002, F003) VALUES (1, 1, '100-0001', '東京都千代田区千代田1-1', '山田太郎')", 1)
        PF_EXECUTENONQUERY("UPDATE PPImg00001 SET ImgFontName = 'ＭＳ 明朝'", 0)
        ' The box is left open a moment, as a user's is.
        Boxes.Tick.Interval = 1500
        Dim page As String = Nothing
        Dim menu As SyreVex.DrPrintMenu = CardPrint(page)
        For i = 1 To 30
            Application.DoEvents()
            Threading.Thread.Sleep(100)
        Next
        Assert.StartsWith("次のフォントがありません。" & vbNewLine & "ＭＳ 明朝", Assert.Single(Boxes.Texts))
        menu.Close()
    End Sub

    ' 一括印刷 of two slips with 明細 lines (品名, F005) on a form with 履歴 on: DHDataLines holds each slip's lines under
    ' its W_No, not only the first slip's; a reprint updates the slip's lines.
    <Fact>
    Public Sub AllPrint_WithHistory_KeepsTheLinesOfEverySlip()
        TestData.OpenNew()
        TestData.LinesField()
        PF_EXECUTENONQUERY("UPDATE PPTable SET FormUpdate = True", 0)
        For w = 1 To 2
            PF_EXECUTENONQUERY("INSERT INTO DWData (W_No, D_No, F003) VALUES (" & w & ", " & w & ", '山田太郎')", 1)
            PF_EXECUTENONQUERY("INSERT INTO DWDataLines (W_No, D_No, L_No, F005) VALUES (" & w & ", " & w & ", 1, '品" & w & "')", 1)
        Next
        Dim page As String = Nothing
        Dim menu As SyreVex.DrPrintMenu = CardPrint(page, 1)
        For i = 1 To 100
            If PF_EXECUTESCALAR("SELECT Count(*) FROM DHData", 0) = "2" Then Exit For
            Application.DoEvents()
            Threading.Thread.Sleep(100)
        Next
        Assert.True(Boxes.Texts.Count = 0, String.Join(" | ", Boxes.Texts))
        Assert.Equal("品1", PF_EXECUTESCALAR("SELECT F005 FROM DHDataLines WHERE W_No = 1", 0))
        Assert.Equal("品2", PF_EXECUTESCALAR("SELECT F005 FROM DHDataLines WHERE W_No = 2", 0))
        menu.Close()
        ' The first slip printed again after its line changed: its history line is updated, none added.
        PF_EXECUTENONQUERY("UPDATE DWDataLines SET F005 = '品9' WHERE W_No = 1", 1)
        menu = CardPrint(page)
        For i = 1 To 100
            If PF_EXECUTESCALAR("SELECT F005 FROM DHDataLines WHERE W_No = 1", 0) = "品9" Then Exit For
            Application.DoEvents()
            Threading.Thread.Sleep(100)
        Next
        Assert.Equal("品9,品2", PF_EXECUTESCALAR("SELECT Group_Concat(F005) FROM DHDataLines", 0))
        menu.Close()
    End Sub

    ' A field printed wrapped (ImgAutoSet 2, 80 mm a line) with a continuation prefix of two spaces: an address
    ' with a line break in its first line prints whole (the piece after the break was the prefix alone: the print hung).
    <Fact>
    Public Sub CardSlip_WrappedFieldWithAPrefix_PrintsTheLinesAfterABreak()
        PF_EXECUTENONQUERY("INSERT INTO DWData (W_No, D_No, F001, F002) VALUES (1, 1, '山田 太郎', '東京都" & vbCrLf & "千代田区千代田1-1')", 1)
        Item("50, 20, 20, 80, 'Noto Sans CJK JP', 12, 1, 2, 100, 'F002', 2")
        PF_EXECUTENONQUERY("UPDATE PPImg00001 SET ImgAutoSet = 2, ImgAutoWidth = 80, ImgAutoBegin = '　　' WHERE ImgDataNo = 2", 0)
        Dim page As String = Nothing
        Dim menu As SyreVex.DrPrintMenu = CardPrint(page)
        Assert.NotNull(page)
        ' The lines read one after the other, the spaces between them left out.
        Assert.Contains("東京都千代田区千代田1-1", String.Concat(PdfText(page).Where(Function(c) Not Char.IsWhiteSpace(c))))
        menu.Close()
    End Sub

    ' The card's print menu (CardMenu) shown, and its F5:印刷; the page is the one cups-pdf writes a moment after the job
    ' (Nothing if none comes or a message box does).
    Private Function CardPrint(ByRef page As String, Optional last As Integer = 0) As SyreVex.DrPrintMenu
        Dim menu As SyreVex.DrPrintMenu = CardMenu(last)
        Dim before As String() = Pages()
        menu.Show()
        Application.DoEvents()
        ' F5:印刷 of the menu's function strip.
        menu.FncMenu.Items.Cast(Of ToolStripItem)().First(Function(x) CStr(x.Tag) = "PrintGo").PerformClick()
        Application.DoEvents()
        For i = 1 To 300
            page = Pages().Except(before).FirstOrDefault()
            If page IsNot Nothing OrElse Boxes.Texts.Count > 0 Then Exit For
            Application.DoEvents()
            Threading.Thread.Sleep(100)
        Next
        Return menu
    End Function

    ' The card's print menu, not yet shown, set up as FRCard.SRetPrintMenu does it for the work table's row (or, with
    ' a last row, as 一括印刷 does it for rows 0 to last).
    Private Function CardMenu(last As Integer) As SyreVex.DrPrintMenu
        PD_SYORI.sMenuRet = "MS0101"
        PD_SYORI.sCurrentRow = 0
        PD_adapter_WORK = Activator.CreateInstance(PD_connection_WORK.GetType().Assembly.GetType("System.Data.OleDb.OleDbDataAdapter"), "Select * From DWData", PD_connection_WORK)
        PD_DATATABLE_WORK = New DataTable
        PD_adapter_WORK.Fill(PD_DATATABLE_WORK)
        PS_PRINTMENUSET("Single")
        PS_PRINTMEMORYSET()
        PD_ADAPTER_PRINT = PD_adapter_WORK
        PD_DATATABLE_PRINT = PD_DATATABLE_WORK
        PS_PRINTFIELDID()
        Return New SyreVex.DrPrintMenu With {.CS_Syori = If(last = 0, "Single", "All"), .CS_OwnerName = "FRCard", .CS_OwnerForm = New Form With {.Name = "FRCard"},
                                             .CS_IndexStart = 0, .CS_IndexEnd = last, .CS_NinusiNo = -1}
    End Function

    ' The text of a page, read a moment after it appears (cups-pdf may still be writing it).
    Private Shared Function PdfText(page As String) As String
        Threading.Thread.Sleep(500)
        Using p As Process = Process.Start(New ProcessStartInfo("pdftotext", "-layout """ & page & """ -") With {.UseShellExecute = False, .RedirectStandardOutput = True})
            Dim text As String = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return text
        End Using
    End Function

    ' 一括印刷 of two slips after the page count box is cleared, which the box takes as one copy a slip: both slips
    ' print (the count of the second was read from the empty box).
    <Fact>
    Public Sub AllPrint_WithThePageCountCleared_PrintsEverySlip()
        TestData.OpenNew()
        For w = 1 To 2
            PF_EXECUTENONQUERY("INSERT INTO DWData (W_No, D_No, F002) VALUES (" & w & ", " & w & ", '東京都千代田区千代田" & w & "')", 1)
        Next
        Dim menu As SyreVex.DrPrintMenu = CardMenu(1)
        Dim before As String() = TestData.Pages()
        menu.Show()
        Application.DoEvents()
        menu.TextPages.Text = ""
        GetType(Control).GetMethod("OnValidated", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(menu.TextPages, {EventArgs.Empty})
        menu.FncMenu.Items.Cast(Of ToolStripItem)().First(Function(x) CStr(x.Tag) = "PrintGo").PerformClick()
        Application.DoEvents()
        Dim text As String = TestData.Printed(before, "東京都千代田区千代田2")
        Assert.True(Boxes.Texts.Count = 0, String.Join(" | ", Boxes.Texts))
        Assert.Contains("東京都千代田区千代田1", text)
        Assert.Contains("東京都千代田区千代田2", text)
        menu.Close()
    End Sub

    ' A copy count that is no whole number (a) left in the card's print menu: no error (it was read by Integer.Parse
    ' inside the box's Validated handler, whose exception left the menu).
    <Fact>
    Public Sub CardMenu_CopyCountNotANumber_IsLeftWithoutAnError()
        TestData.OpenNew()
        PF_EXECUTENONQUERY("INSERT INTO DWData (W_No, D_No, F002) VALUES (1, 1, '東京都千代田区千代田1')", 1)
        Dim menu As SyreVex.DrPrintMenu = CardMenu(0)
        menu.Show()
        Application.DoEvents()
        menu.TextPages.Text = "a"
        GetType(Control).GetMethod("OnValidated", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(menu.TextPages, {EventArgs.Empty})
        menu.TextPages.Text = "1"
        menu.Close()
    End Sub

    ' A new slip form (印刷書式設定 → F1:新規) in a database whose template PPImg has no AutoNo (as MiteNor's conversion
    ' makes it): the form's own layout table, copied from the template, gets the AutoNo, and the template is left as it is.
    <Fact>
    Public Sub NewForm_OnATemplateWithoutAutoNo_GivesItsLayoutTableAutoNo()
        PD_SYORI.sMenuRet = "MS8101"
        Dim img As New DataTable
        DirectCast(Activator.CreateInstance(PD_connection_DATA.GetType().Assembly.GetType("System.Data.OleDb.OleDbDataAdapter"), "Select * From PPImg", PD_connection_DATA), Common.DbDataAdapter).Fill(img)
        PF_EXECUTENONQUERY("SELECT " & String.Join(", ", img.Columns.Cast(Of DataColumn)().Select(Function(c) c.ColumnName).Where(Function(n) n <> "AutoNo")) & " INTO PPImgOld FROM PPImg", 0)
        PF_EXECUTENONQUERY("DROP TABLE PPImg", 0)
        PF_EXECUTENONQUERY("SELECT * INTO PPImg FROM PPImgOld", 0)
        Dim dlg As New DsPrintFormNew With {.CS_Syori = 0}
        dlg.Show()
        Application.DoEvents()
        dlg.textFormNo.Text = "2"
        dlg.textFormName.Text = "宛名"
        dlg.comboPrinter.SelectedItem = "PDF2"
        dlg.comboPrinter.SelectedItem = "PDF"
        dlg.buttonOK.PerformClick()
        Assert.True(Boxes.Texts.Count = 0, String.Join(" | ", Boxes.Texts))
        Assert.True(PF_TABLE_FIELDCHECK("PPImg00002", "AutoNo", 0, Nothing))
        Assert.False(PF_TABLE_FIELDCHECK("PPImg", "AutoNo", 0, Nothing))
    End Sub

    ' A setting saved with 串刺し checked, for a new slip form 2 (F1:新規), on slip form 1's setting (変更), or on list form
    ' 1's setting from the list print menu (CS_Menu 2): that form's FormPcnt becomes 1, in its own table, and form 3's
    ' page count (0, asked at print) is left as it is (every form's was set to 1; from the list menu slip form 1's was).
    <Theory, InlineData(0, 0), InlineData(1, 0), InlineData(1, 2)>
    Public Sub FormSetting_WithKushizashi_SetsThePageCountOfThatFormOnly(syori As Byte, menu As Byte)
        PD_SYORI.sMenuRet = "MS8101"
        PF_EXECUTENONQUERY("UPDATE PPTable SET FormPcnt = 0", 0)
        PF_EXECUTENONQUERY("INSERT INTO PPTable (FormNo, FormName, FormPcnt) VALUES (3, '宛名', 0)", 0)
        PF_EXECUTENONQUERY("INSERT INTO PLTable (FormNo, FormName, FormPcnt) VALUES (1, '一覧', 0)", 0)
        PF_EXECUTENONQUERY("INSERT INTO PLPrinter (PFormNo, PFormName, SettingNo, PrinterName, PaperName, SourceName, Landscape, PaperHeight, PaperWidht, DefaultCheck) VALUES (1, '一覧', 1, 'PDF', 'A4', '', 0, 297, 210, True)", 0)
        Dim dlg As New DsPrintFormNew With {.CS_Syori = syori, .CS_Menu = menu, .CS_FormNo = 1, .CS_FormName = "伝票", .CS_SettingNo = 1}
        dlg.Show()
        Application.DoEvents()
        If syori = 0 Then
            dlg.textFormNo.Text = "2"
            dlg.textFormName.Text = "宛名2"
            dlg.comboPrinter.SelectedItem = "PDF2"
            dlg.comboPrinter.SelectedItem = "PDF"
        End If
        dlg.checkKushizashi.Checked = True
        dlg.buttonOK.PerformClick()
        Assert.True(Boxes.Texts.Count = 0, String.Join(" | ", Boxes.Texts))
        Assert.Equal("1", PF_EXECUTESCALAR("SELECT FormPcnt FROM " & If(menu = 2, "PLTable", "PPTable") & " WHERE FormNo = " & If(syori = 0, "2", "1"), 0))
        Assert.Equal("0", PF_EXECUTESCALAR("SELECT Max(FormPcnt) FROM PPTable WHERE FormNo " & If(menu = 2, "In (1, 3)", "= 3"), 0))
    End Sub

End Class
