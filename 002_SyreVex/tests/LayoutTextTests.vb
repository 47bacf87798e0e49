Imports System.Drawing
Imports SyreVex
Imports SyreVex.basOledb

' The print layout designer (C3: 設定管理 → 印刷書式設定 → F3:編集): FSFormat opened as fSPset opens it, on a data folder
' of TestData with a slip form of one fixed text (with the field item of the template), as DsPrintFormNew and the designer save one.
Public Class LayoutTextTests
    Implements IDisposable

    Private ReadOnly Dir As String = TestData.OpenNew()
    Private ReadOnly Boxes As New Answerer(last:=True)

    Public Sub New()
        TestData.ShowMain()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Boxes.Dispose()
        TestData.CloseAll()
    End Sub

    ' C3: the designer paints each item's text, drawn in pixels on a bitmap of the item's box, onto the page it draws in
    ' millimetres; the texts' ink lies inside the items' boxes and nowhere else on the page.
    <Fact>
    Public Sub LayoutDesigner_DrawsAnItemsTextInsideItsBox()
        Dim fr = OpenDesigner("0, 0, 100, 'お届け先'")
        ' The items' boxes, each with its dotted frame drawn just inside.
        Dim items = fr.picCps.Controls.OfType(Of PictureBox)().Select(Function(c) Rectangle.Inflate(c.Bounds, 2, 2)).ToArray()
        Dim page = DirectCast(fr.picCps.Image, Bitmap)
        Dim inside, outside As Integer
        For x = 0 To page.Width - 1
            For y = 0 To page.Height - 1
                Dim c As Color = page.GetPixel(x, y)
                If c.A > 0 AndAlso c.GetBrightness() < 0.3 Then
                    If items.Any(Function(b) b.Contains(x, y)) Then inside += 1 Else outside += 1
                End If
            Next
        Next
        Assert.True(inside > 0 AndAlso outside = 0, $"ink inside the boxes: {inside}, outside: {outside}")
    End Sub

    ' C3 → テスト印刷(枠一杯を基準) on a data folder without test data (no DigitData table): the page handler prints the
    ' items' own texts instead of failing on a first data row that is not there.
    <Fact>
    Public Sub LayoutDesigner_TestPrintsWithoutTestData()
        PF_EXECUTENONQUERY("DROP TABLE DigitData", 0)
        Dim fr = OpenDesigner("1, 1, 100, 'F001'", 1)
        ' What the menu item and SretTestprint set for one label on the sheet.
        Dim flags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
        For Each f In {"S_TEST", "S_ImpV", "S_ImpH"}
            GetType(FSFormat).GetField(f, flags).SetValue(fr, If(f = "S_TEST", CObj(True), 1))
        Next
        Using doc As New Printing.PrintDocument, page As New Bitmap(827, 1169), g As Graphics = Graphics.FromImage(page)
            Dim e As New Printing.PrintPageEventArgs(g, New Rectangle(0, 0, 827, 1169), New Rectangle(0, 0, 827, 1169), doc.DefaultPageSettings)
            GetType(FSFormat).GetMethod("SdocPrintpage", flags).Invoke(fr, {doc, e})
            Assert.False(e.HasMorePages)
        End Using
    End Sub

    ' C3: with the fixed text (picImg1, after the template's field) selected and the page zoomed in once (拡大, 1.2), 線追加
    ' puts the new line under the text, at its left and its bottom (20 + 8 mm), drawn there at the zoom.
    <Fact>
    Public Sub LayoutDesigner_LineAddedWhileZoomedGoesUnderTheSelectedItem()
        Dim fr = OpenDesigner("0, 0, 100, 'お届け先'")
        Dim item As Control = fr.picCps.Controls("picImg1")
        GetType(Control).GetMethod("OnMouseDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(item, {New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0)})
        Dim before = fr.picCps.Controls.Cast(Of Control)().ToArray()
        For Each tag In {"Expansion", "Line"}
            fr.fncMenu.Items.OfType(Of ToolStripMenuItem)().SelectMany(Function(m) m.DropDownItems.OfType(Of ToolStripItem)()).Single(Function(x) x.Name = tag).PerformClick()
            Application.DoEvents()
        Next
        Dim line = fr.picCps.Controls.Cast(Of Control)().Except(before).Single(Function(c) c.Name.StartsWith("picImg"))
        Assert.Equal(20 / BasConst.PD_PIXELSMM_X * 1.2, line.Left, 0)
        Assert.InRange(line.Top, 28 / BasConst.PD_PIXELSMM_Y * 1.2 - 6, 28 / BasConst.PD_PIXELSMM_Y * 1.2 + 6)
    End Sub

    ' C3: the fixed text (picImg1) copied and pasted nine times (the last copy, picImg11, selected with its markers),
    ' then Ctrl-clicked into the selection and both dragged by 20 × 10 pixels: picImg11's markers keep their place on it.
    <Fact>
    Public Sub LayoutDesigner_DragKeepsTheMarkersOnEachItem()
        Dim fr = OpenDesigner("0, 0, 100, 'お届け先'")
        Dim menu = fr.fncMenu.Items.OfType(Of ToolStripMenuItem)().SelectMany(Function(m) m.DropDownItems.OfType(Of ToolStripItem)()).ToArray()
        Dim item As Control = fr.picCps.Controls("picImg1")
        Press(item, New Size)
        menu.Single(Function(x) x.Name = "Copy").PerformClick()
        For i = 1 To 9
            menu.Single(Function(x) x.Name = "Pasting").PerformClick()
        Next
        Dim copy As Control = fr.picCps.Controls("picImg11")
        Dim markers = fr.picCps.Controls.Cast(Of Control)().Where(Function(c) c.Name.StartsWith("Pt") AndAlso c.Name.EndsWith("picImg11")).ToArray()
        Dim offsets = markers.Select(Function(m) m.Location - New Size(copy.Location)).ToArray()
        ' Ctrl held: the key state table of Mono's X11 keyboard, which Control.ModifierKeys reads (VK_CONTROL = &H11).
        Dim winforms = GetType(Control).Assembly
        Dim keys = CType(winforms.GetType("System.Windows.Forms.X11Keyboard").GetField("key_state_table", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance) _
            .GetValue(winforms.GetType("System.Windows.Forms.XplatUIX11").GetField("Keyboard", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).GetValue(Nothing)), Byte())
        keys(&H11) = &H80
        Try
            Press(item, New Size(20, 10))
        Finally
            keys(&H11) = 0
        End Try
        Assert.NotEmpty(markers)
        Assert.Equal(offsets, markers.Select(Function(m) m.Location - New Size(copy.Location)).ToArray())
    End Sub

    ' C3: a customer-barcode item (bar type 12, カスタマバーコード in the barcode dialog and in print), 4 mm high, painted
    ' by the designer at 300 dpi: the bars of its 20-digit sample 12345678901234567890 (check character 5), not the
    ' placeholder of a barcode that can't be drawn.
    <Fact>
    Public Sub LayoutDesigner_PaintsACustomerBarcodeItem()
        Dim fr = OpenDesigner("0, 0, 100, ''", iBarType:=12)
        Dim flags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
        Dim row = CType(GetType(FSFormat).GetField("S_DATATABLE_FORMAT", flags).GetValue(fr), DataTable).Select("ImgBarType = 12")(0)
        row("ImgBarHeight") = 4.0F
        Using page As New Bitmap(CInt(120 / 25.4 * 300), CInt(40 / 25.4 * 300))
            page.SetResolution(300, 300)
            Using g = Graphics.FromImage(page)
                g.Clear(Color.White)
                g.PageUnit = GraphicsUnit.Millimeter
                GetType(FSFormat).GetMethod("SpictureBarcode", flags).Invoke(fr, {g, row})
            End Using
            Dim digits = "114132312123141321213231411144"
            Assert.Equal("13" & digits & digits & "141" & "31", BarcodeTests.Bars(page))
        End Using
    End Sub

    ' The slip form 伝票 (printer PDF, A4) with one item at 20,20 mm, 60 × 8 mm, its type, data number, scaling and text
    ' given by sItem, and its bar type iBarType, opened in the designer (with iTestPage labels for テスト印刷).
    Private Shared Function OpenDesigner(ByVal sItem As String, Optional ByVal iTestPage As Integer = 0, Optional ByVal iBarType As Integer = 0) As FSFormat
        PF_EXECUTENONQUERY("INSERT INTO PPTable (FormNo, FormName, FormPcnt, FormUpdate) VALUES (1, '伝票', 1, True)", 0)
        PF_EXECUTENONQUERY("INSERT INTO PPPrinter (PFormNo, PFormName, SettingNo, PrinterName, PaperName, SourceName, Landscape, PaperHeight, PaperWidht, DefaultCheck) VALUES (1, '伝票', 1, 'PDF', 'A4', '', 0, 297, 210, True)", 0)
        PF_EXECUTENONQUERY("SELECT * INTO PPImg00001 FROM PPImg", 0)
        PF_EXECUTENONQUERY("INSERT INTO PPImg00001 (ImgTop, ImgLeft, ImgHeight, ImgWidth, ImgFontName, ImgFontSize, ImgType, ImgDataNo, " &
            "ImgHenpei, ImgText, ImgZOrder, ImgSect, ImgLine, ImgAlign, ImgKakudo, ImgBold, ImgColor, ImgPich, ImgBarType, ImgItalic, " &
            "ImgUnderL, ImgStrike, ImgAutoSet, ImgAutoWidth, ImgAutoLines, ImgGraphicType, ImgGraphicFill, ImgGraphicLine, ImgGraphicColor, " &
            "ImgGraphicSlope, ImgLock, ImgTransparent) VALUES (20, 20, 8, 60, 'Noto Sans CJK JP', 14, " & sItem & ", 0, " &
            "0, 0, 0, 0, False, -16777216, 0, " & iBarType & ", False, False, False, 0, 0, 0, 0, 0, 0, 0, 0, False, False)", 0)
        ' A barcode item's settings: check digit on (チェックデジット あり), the others 0.
        If iBarType <> 0 Then PF_EXECUTENONQUERY("UPDATE PPImg00001 SET ImgBarCheckSet = 1, " & String.Join(", ", {"ImgBarHeight", "ImgBarWidth", "ImgBarElementWidth", "ImgBarBlackRatio",
            "ImgBarBarRatio", "ImgBarCharGap", "ImgBarRotate", "ImgBarMessageSet", "ImgBarCharHeight", "ImgBarCharWidth", "ImgBamsft",
            "ImgBarCode128Start", "ImgBarItfShowBearer", "ImgBarNw7Checksum", "ImgBarFlatHeight", "ImgBarYubinPoint", "ImgBarQRModel", "ImgBarQRVersion",
            "ImgBarQRLevel", "ImgBarQRMask"}.Select(Function(c) c & " = 0")), 0)
        Dim fr As New FSFormat With {.CS_FormatTable = "PPImg00001", .CS_FormNo = 1, .CS_FormName = "伝票", .CS_TESTPAGE = iTestPage}
        fr.Show()
        Application.DoEvents()
        Return fr
    End Function

End Class
