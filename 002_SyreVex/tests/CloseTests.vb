Imports System.Reflection
Imports System.Threading
Imports SyreVex

' Screens that set their MDI parent in Load (カード画面設計 fSCset, 項目設定 fSFset, 選択発行 FRSelectBox, the entry
' editors FRComboData and FRReferenceData), opened as FMMenu (or their list screen) opens them on a data folder of
' TestData and closed through their dispatcher with the tag of F12:閉じる: the window messages that follow must raise
' no error (under Mono one goes to Application.ThreadException, and the next message raises it again).
Public Class CloseTests
    Implements IDisposable

    Private Shared ReadOnly Forms As SyreVex.My.MyProject.MyForms = SyreVex.My.MyProject.Forms
    Private ReadOnly Dir As String = TestData.OpenNew()
    Private ReadOnly Boxes As New Answerer
    Private ReadOnly Errors As New List(Of Exception)

    Public Sub New()
        ' The main window as after the start, without its start and exit handlers (TestData's setup did the start).
        TestData.ShowMain()
        BasConst.PD_SYORI.sDispMenu = "MM0301"
        BasConst.PD_DATAFOLDER_CHECK = True
        AddHandler Application.ThreadException, AddressOf Caught
    End Sub

    Private Sub Caught(sender As Object, e As ThreadExceptionEventArgs)
        Console.WriteLine(e.Exception)
        Errors.Add(e.Exception)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        RemoveHandler Application.ThreadException, AddressOf Caught
        Boxes.Dispose()
        TestData.CloseAll()
    End Sub

    ' The screen shown as FMMenu.SMenuRet shows it for its menu code, in the main window.
    Private Sub OpenClose(fr As Form, code As String)
        BasConst.PD_SYORI.sMenuRet = code
        fr.MdiParent = Forms.FMMain
        fr.Show()
        Closes(fr)
    End Sub

    ' The shown screen closed through its dispatcher with the tag of F12:閉じる, and the window messages that follow
    ' handled.
    Private Sub Closes(fr As Form)
        Application.DoEvents()
        Assert.True(fr.Visible)
        Run(fr, "Close")
        For i = 1 To 20
            Application.DoEvents()
            Thread.Sleep(20)
        Next
        Assert.True(fr.IsDisposed)
        Assert.Empty(Errors)
    End Sub

    ' The screen's dispatcher with a strip tag.
    Private Shared Sub Run(fr As Form, tag As String)
        fr.GetType().GetMethods(BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).
            First(Function(x) x.Name.ToUpper().EndsWith("FUNCTION_RET") OrElse x.Name.ToUpper() = "SFUNCTIONRET").Invoke(fr, {tag})
    End Sub

    ' The editor of the second list's entries, opened from the list screen (shown as SMenuRet shows it) by its F2
    ' (EditRun) on the list's name, its new row entered (Mono's grid adds it as a row) and nothing typed: the close asks
    ' nothing, and after it the list screen has its own strip again and is back as it was, not left minimised.
    Private Sub EditCloses(Of T As Form)(list As Form, code As String)
        BasConst.PD_SYORI.sMenuRet = code
        list.MdiParent = Forms.FMMain
        list.Show()
        Application.DoEvents()
        Dim bounds = list.Bounds
        Dim g = list.Controls.OfType(Of DataGridView)().First()
        g.CurrentCell = g.Rows(1).Cells("ListNam")
        Application.DoEvents()
        Run(list, "EditRun")
        Dim ed = Application.OpenForms.OfType(Of T)().Single(), eg = ed.Controls.OfType(Of DataGridView)().First()
        eg.CurrentCell = eg(3, eg.NewRowIndex)
        Closes(ed)
        Assert.Empty(Boxes.Texts)
        Assert.NotNull(Forms.FMMain.FncMenu.Items("EditRun"))
        Assert.Equal(bounds, list.Bounds)
    End Sub

    <Fact>
    Public Sub CardDesign_ClosesCleanly()
        OpenClose(New fSCset, "MS8501")
    End Sub

    <Fact>
    Public Sub Selection_ClosesCleanly()
        BasConst.PD_SYORI.sDispMenu = "MM0101"
        BasConst.PD_SYORI.sMenuRet = "MS0201"
        ' As FMMenu.SMenuRet opens the selection for MS0201.
        GetType(FMMenu).GetMethod("SRetSelect", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Forms.FMMenu, Nothing)
        Closes(Forms.FRSelectBox)
    End Sub

    <Fact>
    Public Sub Field_ClosesCleanly()
        OpenClose(Forms.fSFset, "MS8401")
    End Sub

    <Fact>
    Public Sub ComboData_ClosesCleanly()
        basOledb.PF_EXECUTENONQUERY("INSERT INTO SHFDropList (ListNo, ListNam, DropNo, DropText) Values (1, '県名', 1, '東京都'), (2, '色', 1, '赤')", 2, False)
        EditCloses(Of FRComboData)(New FRComboList, "MS6101")
    End Sub

    <Fact>
    Public Sub ReferenceData_ClosesCleanly()
        basOledb.PF_EXECUTENONQUERY("INSERT INTO SHFDataList (ListNo, ListNam, DSF_001) Values (1, '取引先', 'A社'), (2, '商品', '茶')", 2, False)
        EditCloses(Of FRReferenceData)(New FRReferenceList, "MS6201")
    End Sub

    ' 印刷メモリ (MS6301) without memos, closed after a click into its new row, which Mono's grid adds as a row: nothing
    ' was typed, so the close asks nothing and saves no blank memo, and 項目追加 and the print find no memo (they found
    ' the blank row).
    <Fact>
    Public Sub Memory_ClickedButEmptyClosesWithoutSaving()
        BasConst.PD_SYORI.sMenuRet = "MS6301"
        Dim fr As New FRMemory With {.MdiParent = Forms.FMMain}
        fr.Show()
        Dim g = fr.Controls.OfType(Of DataGridView)().First()
        g.CurrentCell = g(2, g.NewRowIndex)
        Closes(fr)
        Assert.Empty(Boxes.Texts)
        Assert.Equal("0", basOledb.PF_EXECUTESCALAR("Select Count(*) From SHFMemo", 2, False))
        Assert.Empty(BasConst.PD_DATATABLE_MEMO.Rows)
    End Sub

    ' 問番管理 (MS6501) without ranges: its close asks to save, as coded, and Yes saves nothing (under Mono the save's
    ' move to row 0, the new row, made Mono's grid add rows, and the save read one it had dropped again).
    <Fact>
    Public Sub MailNo_EmptyClosesSavingNothing()
        OpenClose(New FRMailNo, "MS6501")
        Assert.Equal({"保存を実行しますか？"}, Boxes.Texts)
        Assert.Equal("0", basOledb.PF_EXECUTESCALAR("Select Count(*) From YMT_QNO", 2, False))
    End Sub

    ' 明細 (F4) of a card found by 検索発行 (MS0101), closed by its F12: the card and the search close too and the
    ' main menu comes back, as coded.
    <Fact>
    Public Sub CardLines_CloseToTheMenu()
        TestData.LinesField()
        BasConst.PD_SYORI.sMenuRet = "MS0101"
        Dim find As New FRFind
        find.Show()
        find.Controls("textField3").Text = "山田"
        TestData.Click("FindRun")
        Dim card = Application.OpenForms.OfType(Of FRCard)().Single()
        TestData.Click("Lines")
        Closes(Application.OpenForms.OfType(Of FRLines)().Single())
        Assert.True(card.IsDisposed)
        Assert.True(find.IsDisposed)
        Assert.True(Forms.FMMenu.Visible)
    End Sub

    ' 明細 (F9) of the master (MS0401), closed by its F12: the master closes too and the main menu comes back, as coded.
    <Fact>
    Public Sub SelectionLines_CloseToTheMenu()
        TestData.LinesField()
        BasConst.PD_SYORI.sDispMenu = "MM0101"
        BasConst.PD_SYORI.sMenuRet = "MS0401"
        GetType(FMMenu).GetMethod("SRetSelect", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Forms.FMMenu, Nothing)
        Dim fr = Forms.FRSelectBox
        fr.buttonRun.PerformClick()
        Run(fr, "Lines")
        Closes(Application.OpenForms.OfType(Of FRLines)().Single())
        Assert.True(fr.IsDisposed)
        Assert.True(Forms.FMMenu.Visible)
    End Sub

    ' 明細 (F4) of 更新予約確認 (MS6701), closed by its F12: the screen closes too and the support menu comes back, as from
    ' リスト (before, it stayed with its strip off, F12 dead).
    <Fact>
    Public Sub UpdateSetLines_CloseToTheMenu()
        TestData.LinesField()
        basOledb.PF_EXECUTENONQUERY("INSERT INTO DYData (D_No, F001, F002, F003, Update_No, Update_Date, Update_Text, Update_Check) Select D_No, F001, F002, F003, 1, '2026-01-01 00:00:00', 'memo', 0 From DMData", 0, False)
        basOledb.PF_EXECUTENONQUERY("Create Table DYDataLines (AutoNo INTEGER IDENTITY(1,1) PRIMARY KEY, D_No INTEGER, L_No INTEGER, F005 NVARCHAR(20) NULL, Update_No INTEGER)", 0, False)
        basOledb.PF_EXECUTENONQUERY("Insert Into DYDataLines (D_No, L_No, Update_No) Values (1, 1, 1)", 0, False)
        BasConst.PD_SYORI.sDispMenu = "MM0201"
        BasConst.PD_SYORI.sMenuRet = "MS6701"
        Dim fr As New fRUpdateSet With {.MdiParent = Forms.FMMain}
        fr.Show()
        TestData.OnDialog(Of FRLines)(Sub(d) Run(d, "Close"))
        Run(fr, "Lines")
        Assert.True(fr.IsDisposed)
        Assert.True(Forms.FMMenu.Visible)
    End Sub

    ' 明細 (F4) of 更新予約確認 on a reservation made before the 明細 field (no lines): 「データがありません。」, then back to
    ' the screen, without error (under Mono the box's close ran EnabledChanged before the grid was made, and Shown ran on
    ' the window Load had closed).
    <Fact>
    Public Sub UpdateSetLines_NoLinesBackToTheScreen()
        TestData.LinesField()
        basOledb.PF_EXECUTENONQUERY("INSERT INTO DYData (D_No, F001, F002, F003, Update_No, Update_Date, Update_Text, Update_Check) Select D_No, F001, F002, F003, 1, '2026-01-01 00:00:00', 'memo', 0 From DMData", 0, False)
        basOledb.PF_EXECUTENONQUERY("Create Table DYDataLines (AutoNo INTEGER IDENTITY(1,1) PRIMARY KEY, D_No INTEGER, L_No INTEGER, F005 NVARCHAR(20) NULL, Update_No INTEGER)", 0, False)
        BasConst.PD_SYORI.sMenuRet = "MS6701"
        Dim fr As New fRUpdateSet With {.MdiParent = Forms.FMMain}
        fr.Show()
        Run(fr, "Lines")
        Assert.Equal({"データがありません。"}, Boxes.Texts)
        Assert.Empty(Application.OpenForms.OfType(Of FRLines)())
        Closes(fr)
    End Sub

    ' リスト (MS0601) opened from the main menu in its list view (システム設定 → メインメニュー 一覧表示) and closed by its
    ' F12: the menu comes back with its own strip, リスト included.
    <Fact>
    Public Sub List_ClosesToTheMenuStrip()
        BasConst.PD_SYSTEM_SETTING.sMainMenu = 1
        BasConst.PD_SYORI.sDispMenu = "MM0101"
        Forms.FMMenu.Show()
        OpenClose(New FRList, "MS0601")
        Assert.Contains("MS0601", Forms.FMMain.FncMenu.Items.Cast(Of ToolStripItem)().Select(Function(x) CStr(x.Tag)))
    End Sub

    ' 明細 (F4) of a row of that リスト, closed by its F12: the list closes too, as coded, and the menu comes back with its
    ' own strip, リスト included.
    <Fact>
    Public Sub ListLines_CloseToTheMenuStrip()
        BasConst.PD_SYSTEM_SETTING.sMainMenu = 1
        BasConst.PD_SYORI.sDispMenu = "MM0101"
        TestData.LinesField()
        BasConst.PD_SYORI.sMenuRet = "MS0601"
        Dim fr As New FRList With {.MdiParent = Forms.FMMain}
        fr.Show()
        Application.DoEvents()
        Dim g = CType(fr.Controls("DgvData"), DataGridView)
        g.CurrentCell = g.Rows(0).Cells("D_No")
        g.Focus() : g.BeginEdit(True) : g.EditingControl.Text = "1" : g.NotifyCurrentCellDirty(True)
        g.CurrentCell = g.Rows(0).Cells("F003")
        TestData.OnDialog(Of FRLines)(Sub(d) Run(d, "Close"))
        TestData.Click("Lines")
        Assert.True(fr.IsDisposed)
        Assert.Contains("MS0601", Forms.FMMain.FncMenu.Items.Cast(Of ToolStripItem)().Select(Function(x) CStr(x.Tag)))
    End Sub

End Class
