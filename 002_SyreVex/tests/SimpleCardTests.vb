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
        TestData.CloseAll()
    End Sub

    <Fact>
    Public Sub PrintMenu_PrintsTheRecord()
        PF_EXECUTENONQUERY("Update SSSetting Set LAYOUT_FIELD = 'F004'", 0, False)
        PF_EXECUTENONQUERY("Update DMData Set F004 = '伝票'", 0, False)
        BasConst.PD_SYSTEM_SETTING.sSyskbn = 3
        Assert.True(basMask.PF_SETMDBCHANGE(TestData.MdbName))
        TestData.MeasureScreen()
        Dim before As String() = TestData.Pages()
        TestData.ShowMain()
        BasConst.PD_SYORI.sMenuRet = "MS0101"
        Dim find As New FRFind
        find.Show()
        Application.DoEvents()
        find.Controls("textD_No").Text = "2"
        TestData.Click("FindRun")
        Assert.NotNull(Application.OpenForms.OfType(Of FRCardSimp)().LastOrDefault())
        ' The card builds its preview on another thread; 印刷 is refused until it has one.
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

End Class
