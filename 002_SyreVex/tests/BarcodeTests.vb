Imports System.Drawing
Imports System.Reflection
Imports SyreVex
Imports SyreVex.basOledb
Imports ZXing

' Barcodes as printing draws them (BarcodeApi.PS_PRINTBARCODE with a layout row read as DrPrintMenu reads one) and
' the address tools of the selection screen (M22), on a data folder of TestData.
Public Class BarcodeTests
    Implements IDisposable

    Private ReadOnly Dir As String = TestData.OpenNew()
    Private ReadOnly Boxes As New Answerer

    Public Sub Dispose() Implements IDisposable.Dispose
        Boxes.Dispose()
        For Each f In Application.OpenForms.Cast(Of Form)().ToArray()
            f.Dispose()
        Next
    End Sub

    ' A barcode item of the slip layout (PPImg00001) as the designer saves it: position and size (mm), bar type, bar
    ' width and height (mm), check digit on, text under the bars off, QR model 2, level M, version and mask automatic.
    Private Shared Sub BarItem(top As Integer, width As Integer, height As Integer, type As Integer, dataNo As Integer, text As String)
        PF_EXECUTENONQUERY("INSERT INTO PPImg00001 (ImgTop, ImgLeft, ImgHeight, ImgWidth, ImgFontName, ImgFontSize, ImgType, ImgDataNo, ImgHenpei, " &
            "ImgText, ImgColor, ImgZOrder, ImgBarType, ImgBarWidth, ImgBarHeight, ImgBarCheckSet, ImgBarMessageSet, ImgBarStartStop, ImgBarQRModel, " &
            "ImgBarQRLevel, ImgBarQRVersion, ImgBarQRMask, ImgSect, ImgLine, ImgAlign, ImgKakudo, ImgPich, ImgAutoSet, ImgAutoWidth, ImgAutoLines, " &
            "ImgGraphicType, ImgGraphicFill, ImgGraphicLine, ImgGraphicColor, ImgGraphicSlope, ImgBarElementWidth, ImgBarBlackRatio, ImgBarBarRatio, " &
            "ImgBarCharGap, ImgBarRotate, ImgBarCharHeight, ImgBarCharWidth, ImgBamsft, ImgBarCode128Start, ImgBarItfShowBearer, ImgBarNw7Checksum, " &
            "ImgBarFlatHeight, ImgBarYubinPoint) VALUES (" & top & ", 20, " & height & ", " & width & ", 'Noto Sans CJK JP', 10, " & If(dataNo = 0, 0, 1) &
            ", " & dataNo & ", 100, '" & text & "', -16777216, 2, " & type & ", " & width & ", " & height & ", 1, 2, '', 2, 2, 99, 9" & String.Concat(Enumerable.Repeat(", 0", 26)) & ")", 0)
    End Sub

    ' The layout rows as the print menu reads them (DrPrintMenu.PreparationSetting: the PPImg columns that PS_PRINTFORMATFIELDID listed,
    ' whose indexes PD_IMAGEDATA_* are), the item of bar type "type" drawn alone at 300 dpi on a page in millimetres.
    Private Shared Function Draw(type As Integer, text As String) As Bitmap
        Dim ids = PS_PRINTFORMATFIELDID()
        Do Until ids.IsCompleted
            Application.DoEvents()
        Loop
        Dim layout As New DataTable
        CType(Activator.CreateInstance(BasConst.PD_connection_DATA.GetType().Assembly.GetType("System.Data.OleDb.OleDbDataAdapter"),
            "Select " & BasConst.P_PPIMG_FIELD & " From PPImg00001 Order By ImgZOrder Desc,ImgSect,ImgTop,ImgLeft", BasConst.PD_connection_DATA), System.Data.Common.DbDataAdapter).Fill(layout)
        Dim row = layout.Select("ImgBarType = " & type)(0)
        Dim bmp As New Bitmap(CInt((CSng(row("ImgWidth")) + 10) / 25.4 * 300), CInt((CSng(row("ImgHeight")) + 10) / 25.4 * 300))
        bmp.SetResolution(300, 300)
        Using g = Graphics.FromImage(bmp)
            g.Clear(Color.White)
            g.PageUnit = GraphicsUnit.Millimeter
            BarcodeApi.PS_PRINTBARCODE(g, row, text, 5, 5, CSng(row("ImgWidth")), CSng(row("ImgHeight")), 300, 300)
        End Using
        Return bmp
    End Function

    Private Shared Function Read(bmp As Bitmap, format As BarcodeFormat) As String
        Dim reader As New BarcodeReader With {.AutoRotate = False}
        reader.Options.PossibleFormats = {format}
        reader.Options.TryHarder = True
        Return reader.Decode(bmp)?.Text
    End Function

    ' JAN-13 (check digit on: added to 12 digits) and QR items print bars that a decoder reads back as the data; the
    ' customer barcode (郵便カスタマバーコード) prints the bars of its rules: start, the 20 characters (data, then CC4
    ' fill), the check character, stop.
    <Fact>
    Public Sub PrintBarcode_DrawsBarsThatReadBackAsTheData()
        BarItem(50, 40, 20, 2, 0, "")
        BarItem(80, 30, 30, 13, 0, "")
        BarItem(120, 80, 4, 12, 0, "")
        Assert.Equal("4901234567894", Read(Draw(2, "490123456789"), BarcodeFormat.EAN_13))
        Assert.Equal("東京都千代田区千代田1-1 山田太郎", Read(Draw(13, "東京都千代田区千代田1-1 山田太郎"), BarcodeFormat.QR_CODE))
        Assert.Equal(Customer, Bars(Draw(12, "10000011-1")))
        Assert.Empty(Boxes.Texts)
    End Sub

    ' The bars of 1000001 + 1-1: 1 114, 0 144, - 414, CC4 432, check 19 - (14 + 10 × 14) mod 19 = 17 (CC7) 441.
    Private Const Customer As String = "13" & "114144144144144144114114414114" & "432432432432432432432432432432" & "441" & "31"

    ' A slip with a JAN-13 (fixed text), a QR (the field 氏名) and a customer-barcode item (the field 変換コメント) printed from the selection (単票印字, the print
    ' menu's 印刷) to the PDF printer: the page, rendered at 300 dpi, reads back as the data of the record.
    <Fact>
    Public Sub Slip_PrintsBarcodesThatReadBackFromThePdfPage()
        BarItem(50, 40, 20, 2, 0, "4901234567894")
        BarItem(80, 30, 30, 13, 3, "")
        BarItem(120, 80, 4, 12, 4, "")
        PF_EXECUTENONQUERY("Update DMData Set F004 = '10000011-1' Where D_No = 1", 0, False)
        Dim fr = OpenSelection()
        fr.dgvSelect.CurrentCell = fr.dgvSelect.Rows(0).Cells("F003")
        Dim before = DateTime.Now.AddSeconds(-1)
        Click("SinglePrint")
        Click("PrintGo")
        ' Pages of other jobs printed meanwhile are read once and passed over.
        Dim pdfs = {Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF"), "/var/spool/cups-pdf/ANONYMOUS"}, seen As New HashSet(Of String)
        For i = 1 To 300
            For Each pdf In pdfs.Where(Function(d) IO.Directory.Exists(d)).SelectMany(Function(d) IO.Directory.GetFiles(d, "*.pdf")).Where(Function(f) IO.File.GetLastWriteTime(f) >= before AndAlso Not seen.Contains(f)).ToArray()
                Threading.Thread.Sleep(500)
                Dim png = Dir & "page"
                IO.File.Delete(png & ".png")
                Process.Start("pdftoppm", "-r 300 -png -singlefile """ & pdf & """ " & png).WaitForExit()
                If Not IO.File.Exists(png & ".png") Then Continue For
                Using page As New Bitmap(png & ".png")
                    If Read(page, BarcodeFormat.QR_CODE) = "山田太郎" Then
                        Assert.Equal("4901234567894", Read(page, BarcodeFormat.EAN_13))
                        Assert.Equal(Customer, Bars(page.Clone(New Rectangle(0, CInt(112 / 25.4 * 300), page.Width, CInt(28 / 25.4 * 300)), page.PixelFormat)))
                        Return
                    End If
                End Using
                seen.Add(pdf)
            Next
            Application.DoEvents()
            Threading.Thread.Sleep(100)
        Next
        Assert.Fail("no page: " & String.Join(" | ", Boxes.Texts))
    End Sub

    ' The customer barcode's bars from left to right: 1 long, 2 semi-long up, 3 semi-long down, 4 timing.
    Friend Shared Function Bars(bmp As Bitmap) As String
        Dim spans As New List(Of Integer())
        For x = 0 To bmp.Width - 1
            Dim top = -1, bottom = -1
            For y = 0 To bmp.Height - 1
                If bmp.GetPixel(x, y).GetBrightness() < 0.5 Then
                    If top < 0 Then top = y
                    bottom = y
                End If
            Next
            If top >= 0 AndAlso (spans.Count = 0 OrElse spans.Last()(0) <> x - 1) Then spans.Add({x, top, bottom})
            If top >= 0 Then spans.Last()(0) = x
        Next
        Dim high = spans.Min(Function(s) s(1)), low = spans.Max(Function(s) s(2)), unit = (low - high) / 6
        Return String.Concat(spans.Select(Function(s) If(s(1) - high < unit, If(low - s(2) < unit, "1", "2"), If(low - s(2) < unit, "3", "4"))))
    End Function

    ' The selection screen (MS0201) as FMMenu.SRetSelect opens it over the main window (whose start handlers were run
    ' by TestData instead), with every record selected (登録番号 1 or more).
    Private Shared Function OpenSelection() As FRSelectBox
        TestData.ShowMain(menuStart:=False)
        BasConst.PD_SYORI.sDispMenu = "MM0101"
        Return TestData.SelectAll()
    End Function

    ' A few rows in the postal database (_MailFile.mdb), as the postal update would have put them.
    Private Shared Sub Post(ParamArray sql As String())
        Dim cmd = PDCONNECTION_POST.CreateCommand()
        PDCONNECTION_POST.Open()
        For Each s In sql
            cmd.CommandText = s
            cmd.ExecuteNonQuery()
        Next
        PDCONNECTION_POST.Close()
    End Sub

    Private Shared Function Column(fr As FRSelectBox, name As String) As String()
        Return fr.dgvSelect.Rows.Cast(Of DataGridViewRow)().OrderBy(Function(r) CInt(r.Cells("D_No").Value)).Select(Function(r) CStr(r.Cells(name).Value)).ToArray()
    End Function

    ' M22 カスタマバーコード (dRYbBarcode): the customer-barcode code of postcode and address, the town name of the
    ' postal dictionary (YBNO_ALL) left out, goes into the chosen field of the selection and the work set.
    <Fact>
    Public Sub ZipBarSet_WritesTheCustomerBarcodeCodes()
        Post("INSERT INTO YBNO_ALL (YBNO, ADR1, ADR2, ADR3, Fadr) VALUES ('4600001', '愛知県', '名古屋市中区', '三の丸', '愛知県名古屋市中区三の丸')")
        Dim fr = OpenSelection()
        TestData.OnDialog(Of dRYbBarcode)(Sub(d)
                                     d.buttonRun.PerformClick()
                                     d.comboYBBarcode.SelectedItem = "変換コメント"
                                     d.comboYBCode.SelectedItem = "郵便番号"
                                     d.comboAddress1.SelectedItem = "住所1"
                                     d.buttonRun.PerformClick()
                                 End Sub)
        Click("ZipBarSet")
        Assert.Equal({"10000011-1", "53000011-1", "46000011-1"}, Column(fr, "F004"))
        Assert.Equal("10000011-1", PF_EXECUTESCALAR("Select F004 From DWData Where D_No = 1", 1, False))
        Assert.Equal({"対象のデータがありません。", "実行しますか？", "カスタマバーコードが完了しました。"}, Boxes.Texts)
    End Sub

    ' M22 郵便番号正規化 (dRPostalNormal): the postcodes are normalised and the originals kept in the chosen field.
    <Fact>
    Public Sub PostalNormal_NormalisesThePostcodesAndKeepsTheOriginals()
        PF_EXECUTENONQUERY("Update DMData Set F001 = '１０００００１' Where D_No = 1", 0, False)
        Dim fr = OpenSelection()
        TestData.OnDialog(Of dRPostalNormal)(Sub(d)
                                        d.comboOrigin.SelectedValue = 4
                                        d.buttonRun.PerformClick()
                                    End Sub)
        Click("PostalNormal")
        Assert.Equal({"100-0001", "530-0001", "460-0001"}, Column(fr, "F001"))
        Assert.Equal({"１０００００１", "530-0001", "460-0001"}, Column(fr, "F004"))
        Assert.Equal("100-0001", PF_EXECUTESCALAR("Select F001 From DWData Where D_No = 1", 1, False))
        Assert.Equal({"実行しますか？", "郵便番号正規化が完了しました。"}, Boxes.Texts)
    End Sub

    ' M22 仕分コード (dRSortingCode): the sorting codes of the company's table (YBNO_SHIP → ZIPSIWAKE) by postcode,
    ' with the program's count of records it found none for; the choice is kept in Save_SortCodeSet.
    <Fact>
    Public Sub SortingCode_SetsTheSortingCodesOfTheCompany()
        Post("INSERT INTO YBNO_SHIP (SHIPCOMPANY, SHIPTABLE, SHIPORDER) VALUES ('日本郵便', 'ZIPSIWAKE', 1)",
             "CREATE TABLE ZIPSIWAKE (PostCode VARCHAR(7), SiwakeCode VARCHAR(6))",
             "INSERT INTO ZIPSIWAKE (PostCode, SiwakeCode) VALUES ('1000001', '123456'), ('5300001', '654321')")
        Dim fr = OpenSelection()
        TestData.OnDialog(Of dRSortingCode)(Sub(d)
                                       d.ComboSort1.SelectedValue = 4
                                       d.buttonRun.PerformClick()
                                   End Sub)
        Click("SortingCode")
        Assert.Equal({"12-34-56", "65-43-21", ""}, Column(fr, "F004"))
        Assert.Equal({"実行しますか？", "区分コードを設定できないデータが1件あります。"}, Boxes.Texts)
        Assert.Equal("日本郵便,F001,F004", PF_EXECUTESCALAR("Select SortingShip & ',' & SortingPost1 & ',' & SortingSort1 From Save_SortCodeSet", 0, False))
    End Sub

End Class
