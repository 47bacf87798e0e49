Imports System.Reflection
Imports SyreVex
Imports SyreVex.basOledb

' The section jobs of the selection screen (M25 postage check, M26 inquiry numbers, M27 unfinished work kept on leaving):
' FRSelectBox opened for MS0201 as FMMenu.SRetSelect opens it, on a data folder of TestData with its three records
' selected, the section dialog (DrSection) opened by the strip's 区分作業 (SectionWork) and its buttons clicked; message boxes
' answered with their first button.
Public Class SectionWorkTests
    Implements IDisposable

    Private Shared ReadOnly Forms As SyreVex.My.MyProject.MyForms = SyreVex.My.MyProject.Forms
    Private ReadOnly Boxes As New Answerer
    Private ReadOnly Dir As String = TestData.OpenNew()
    
    Public Sub New()
        TestData.ShowMain(menuStart:=False)
        BasConst.PD_SYORI.sDispMenu = "MM0101"
        BasConst.PD_DATAFOLDER_CHECK = True          ' as FMMain_Load leaves them on a sound data folder
        BasConst.PD_SYSTEMTABLE_CHECK = True
        BasConst.PD_DATATABLE_SECTIONSET = Nothing       ' no section run of an earlier test
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Boxes.Dispose()
        For Each f In Application.OpenForms.Cast(Of Form)().Concat(Handled).ToArray()
            f.Dispose()
        Next
    End Sub

    Private Shared Sub Post(ParamArray sql As String())
        Dim cmd = BasConst.PDCONNECTION_POST.CreateCommand()
        BasConst.PDCONNECTION_POST.Open()
        For Each s In sql
            cmd.CommandText = s
            cmd.ExecuteNonQuery()
        Next
        BasConst.PDCONNECTION_POST.Close()
    End Sub

    Private Shared Function Work(sql As String) As String
        Return PF_EXECUTESCALAR(sql, 1, False)
    End Function

    ' The dialog's 区分実行 pressed on DrSection as the dialog is set by the hand.
    Private Shared Sub SectionRun(d As DrSection, Optional hand As Action(Of DrSection) = Nothing)
        If hand IsNot Nothing Then hand(d)
        d.buttonSectionRun.PerformClick()
    End Sub

    ' M25: 料金確認 (dRPrice) lists its mail types (drawn under Mono: items as tall as the Japanese font), refuses a
    ' letter without a weight, and for 封書 25g shows the postage rows of that size and weight at the tier of the
    ' selected count (3) and the single-piece row, cheapest first, measured against the single-piece price.
    <Fact>
    Public Sub PriceCheck_ShowsThePostageOfTheTypeAndWeightForTheCount()
        Post("Insert Into POSTAGE (MailSize, MailWeight, Quantity, UnitPrice, DiscountName) Values ('定形', 25, 1, 110, Null)",
             "Insert Into POSTAGE (MailSize, MailWeight, Quantity, UnitPrice, DiscountName) Values ('定形', 25, 2, 90, '区分')",
             "Insert Into POSTAGE (MailSize, MailWeight, Quantity, UnitPrice, DiscountName) Values ('定形', 25, 10, 80, '区分')",
             "Insert Into POSTAGE (MailSize, MailWeight, Quantity, UnitPrice, DiscountName) Values ('定形', 50, 1, 130, Null)",
             "Insert Into POSTAGE (MailSize, MailWeight, Quantity, UnitPrice, DiscountName) Values ('はがき', Null, 1, 70, Null)")
        SelectAll()
        Dim types As String() = Nothing, itemFits As Boolean, shown As DataTable = Nothing, price As Integer
        OnDialog(Of DrSection)(Sub(d)
                                   SectionRun(d)
                                   d.buttonPriceCheck.PerformClick()
                               End Sub, active:=True)
        OnDialog(Of dRPrice)(Sub(d)
                                 Dim cb = CType(d.Controls("cboType"), ComboBox)
                                 types = cb.Items.Cast(Of String)().ToArray()
                                 itemFits = cb.ItemHeight >= TextRenderer.MeasureText("定形外(規格外)", cb.Font).Height
                                 cb.SelectedItem = "封書"
                                 CType(d.Controls("Run"), Button).PerformClick()
                                 CType(d.Controls("cboWeight"), ComboBox).SelectedItem = "25"
                                 CType(d.Controls("Run"), Button).PerformClick()
                             End Sub, active:=True)
        OnDialog(Of dRSectionPreview)(Sub(p)
                                          shown = CType(GetType(dRSectionPreview).GetField("S_DATATABLE_MAILTOTAL", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(p), DataTable).Copy()
                                          price = p.customPrice
                                          p.Close()
                                          Application.OpenForms.OfType(Of DrSection)().First().Close()
                                      End Sub, active:=True)
        Click("SectionWork")
        Assert.Equal({"", "はがき", "封書", "定形外(規格内)", "定形外(規格外)"}, types)
        Assert.True(itemFits)
        Assert.Contains("重量を選択してください。", Boxes.Texts)
        Assert.Equal({"90", "110"}, shown.Rows.Cast(Of DataRow)().Select(Function(r) CDbl(r("UnitPrice")).ToString()))
        Assert.Equal(110, price)
    End Sub

    ' M26: after a Yamato section run 問い番号付番 (dRMailNumbering) offers the ranges of YMT_QNO; a range with fewer
    ' free numbers than records gives the program's message and keeps 実行 off until a 予備 range takes the rest: the
    ' records get the numbers in print order (with their check digit, modulus 7) and each range's next number moves on;
    ' the blank entry of the first range clears the 予備 range and turns 実行 off.
    <Fact>
    Public Sub MailNumbering_NumbersTheRecordsFromTheChosenRange()
        PF_EXECUTENONQUERY("Insert Into YMT_QNO (YMT_ID, YMT_TEXT, YMT_MIN, YMT_MAX, YMT_NO, LoopOK) Values (1, '残少', 1000, 1001, 1000, 0)", 2, False)
        PF_EXECUTENONQUERY("Insert Into YMT_QNO (YMT_ID, YMT_TEXT, YMT_MIN, YMT_MAX, YMT_NO, LoopOK) Values (2, '通常', 5000, 5999, 5010, 0)", 2, False)
        SelectAll()
        Dim enabled As Boolean, shortRun As Boolean = True, itemFits As Boolean, cleared As Boolean
        OnDialog(Of DrSection)(Sub(d)
                                   SectionRun(d, Sub(x) x.radioMailYamato.Checked = True)
                                   enabled = d.buttonNumberSet.Enabled
                                   d.buttonNumberSet.PerformClick()
                                   d.buttonClose.PerformClick()
                               End Sub, active:=True)
        OnDialog(Of dRMailNumbering)(Sub(m)
                                         itemFits = m.comboField.ItemHeight >= TextRenderer.MeasureText("住所1", m.comboField.Font).Height
                                         m.comboField.SelectedItem = "住所1"
                                         m.comboSelect.SelectedValue = 1
                                         shortRun = m.buttonRun.Enabled
                                         m.comboSelect2.SelectedValue = 2
                                         m.comboSelect.SelectedIndex = 0         ' the blank entry (under Mono it rebound itself without end)
                                         cleared = m.comboSelect2.SelectedIndex = 0 AndAlso Not m.comboSelect2.Enabled AndAlso Not m.buttonRun.Enabled
                                         m.comboSelect.SelectedValue = 1
                                         m.comboSelect2.SelectedValue = 2
                                         OnDialog(Of dRMailNumberTable)(Sub(t) t.Close(), active:=True)
                                         m.buttonNumber.PerformClick()   ' 連番確認 looked at: both choices stay
                                         m.buttonRun.PerformClick()
                                         m.Close()                       ' (if 実行 has not)
                                     End Sub, active:=True)
        Click("SectionWork")
        Assert.True(enabled)
        Assert.True(itemFits)
        Assert.False(shortRun)
        Assert.True(cleared)
        Assert.Contains("範囲外です。", Boxes.Texts)
        Assert.Equal("10006,10010,50105", Work("Select Group_Concat(F002) From (Select F002 From DWData Order By PrintNo)"))
        Assert.Equal("1002", PF_EXECUTESCALAR("Select YMT_NO From YMT_QNO Where YMT_ID = 1", 2, False))
        Assert.Equal("5011", PF_EXECUTESCALAR("Select YMT_NO From YMT_QNO Where YMT_ID = 2", 2, False))
    End Sub

    ' M26: a looping range covers any count: after 連番確認 実行 stays on and numbers the records round the range, as
    ' often as it takes, and the range's next number stays in it.
    <Fact>
    Public Sub MailNumbering_LoopingRangeRunsAfterTheRangeList()
        PF_EXECUTENONQUERY("Insert Into YMT_QNO (YMT_ID, YMT_TEXT, YMT_MIN, YMT_MAX, YMT_NO, LoopOK) Values (1, '循環', 500, 500, 500, -1)", 2, False)
        SelectAll()
        OnDialog(Of DrSection)(Sub(d)
                                   SectionRun(d, Sub(x) x.radioMailYamato.Checked = True)
                                   d.buttonNumberSet.PerformClick()
                                   d.buttonClose.PerformClick()
                               End Sub, active:=True)
        OnDialog(Of dRMailNumbering)(Sub(m)
                                         m.comboField.SelectedItem = "住所1"
                                         m.comboSelect.SelectedValue = 1
                                         OnDialog(Of dRMailNumberTable)(Sub(t) t.Close(), active:=True)
                                         m.buttonNumber.PerformClick()
                                         m.buttonRun.PerformClick()
                                         m.Close()                       ' (if 実行 has not)
                                     End Sub, active:=True)
        Click("SectionWork")
        Assert.Equal("5003,5003,5003", Work("Select Group_Concat(F002) From (Select F002 From DWData Order By PrintNo)"))
        Assert.Equal("500", PF_EXECUTESCALAR("Select YMT_NO From YMT_QNO Where YMT_ID = 1", 2, False))
    End Sub

    ' M27: leaving the selection (F12) without a section run only asks to close and keeps nothing; after a run the
    ' work is kept on leaving (Save_ tables of the data file), the menu marks 一括発行 as 作業中, and the selection opened
    ' again resumes it: the records in print order with their sections, the totals, and the dialog in its run state.
    <Fact>
    Public Sub UnfinishedWork_IsKeptOnLeavingAndResumed()
        SelectAll()
        Click("Close")
        Assert.False(PF_TABLEEXISTS("Save_DWData", 0, Nothing, False))
        SelectAll()
        OnDialog(Of DrSection)(Sub(d)
                                   SectionRun(d, Sub(x) x.textNumOfKuwake.Text = "1")
                                   d.buttonClose.PerformClick()
                               End Sub, active:=True)
        Click("SectionWork")
        Click("Close")
        Application.DoEvents()
        Assert.Contains("一括発行(作業中)", Forms.FMMenu.ListMenu.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text))
        BasConst.PD_SYORI.sMenuRet = "MS0201"
        GetType(FMMenu).GetMethod("SRetSelect", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Forms.FMMenu, Nothing)
        Application.DoEvents()
        Dim fr = Forms.FRSelectBox
        Assert.Equal({"10000", "46000", "53000"}, fr.dgvSelect.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells("KuwakeKubun").Value)))
        Assert.Equal("3", Work("Select Count(*) From MailTotal"))
        Assert.False(PF_TABLEEXISTS("Save_DWData", 0, Nothing, False))
        Dim runText As String = Nothing
        OnDialog(Of DrSection)(Sub(d)
                                   runText = d.buttonSectionRun.Text
                                   d.buttonClose.PerformClick()
                               End Sub, active:=True)
        Click("SectionWork")
        Assert.Equal("区分解除", runText)
        Assert.Equal({"作業中のデータがあります。閉じますか？", "区分作業のデータを次回のために保存しますか？"}, Boxes.Texts.Where(Function(t) t.Contains("閉じ") OrElse t.Contains("保存")))
    End Sub

    ' M24: a section run released (区分解除) in the dialog opened again gives the plain selection back: 全解除 (F4)
    ' lists every record again without a message, and the status no longer says 区分済.
    <Fact>
    Public Sub SectionRelease_LeavesAPlainSelection()
        Dim fr = SelectAll()
        OnDialog(Of DrSection)(Sub(d)
                                   SectionRun(d)
                                   d.buttonClose.PerformClick()
                               End Sub, active:=True)
        Click("SectionWork")
        OnDialog(Of DrSection)(Sub(d)
                                   d.buttonSectionRun.PerformClick()
                                   d.buttonClose.PerformClick()
                               End Sub, active:=True)
        Click("SectionWork")
        Assert.Equal("全 3 件　選択 1 件", Forms.FMMain.SbStatusBar.Items(0).Text)
        Click("AllRelease")
        Assert.Equal({"処理を実行しますか？", "処理が完了しました。"}, Boxes.Texts.Where(Function(t) Not t.StartsWith("区番号")))
        Assert.Equal(3, fr.dgvSelect.Rows.Count)
    End Sub

End Class
