Imports System.Reflection
Imports SyreVex
Imports SyreVex.basOledb

' The selection, history, master and list jobs (M15–M31 of the jobs survey): FRSelectBox opened as FMMenu.SRetSelect
' opens it for MS0201/MS0301/MS0401, FRList as FMMenu opens it for MS0601, on a data folder of TestData, each job run by
' clicking the item of the function strip that the screen itself builds; message boxes answered with their first button.
Public Class SelectTests
    Implements IDisposable

    Private Shared ReadOnly Forms As SyreVex.My.MyProject.MyForms = SyreVex.My.MyProject.Forms
    Private ReadOnly Boxes As New Answerer           ' first, so that no box of the data folder's setup is left unanswered
    Private ReadOnly Dir As String = TestData.OpenNew()
    Private ReadOnly Handled As New List(Of Form)

    Public Sub New()
        TestData.ShowMain(menuStart:=False)
        BasConst.PD_SYORI.sDispMenu = "MM0101"
        BasConst.PD_DATAFOLDER_CHECK = True          ' as FMMain_Load leaves it on a sound data folder (the menu comes back after リスト)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Boxes.Dispose()
        ' Dialogs that the program closes without disposing them are disposed here, not by the finalizer thread.
        For Each f In Application.OpenForms.Cast(Of Form)().Concat(Handled).Concat(TestData.Handled).ToArray()
            f.Dispose()
        Next
    End Sub

    ' The selection screen for a main-menu code, as FMMenu.SMenuRet and SRetSelect open it.
    Private Function Open(menu As String) As FRSelectBox
        BasConst.PD_SYORI.sMenuRet = menu
        GetType(FMMenu).GetMethod("SRetSelect", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Forms.FMMenu, Nothing)
        Application.DoEvents()
        Return Forms.FRSelectBox
    End Function

    ' A condition row of the selection screen: field, value, operator.
    Private Shared Sub Condition(fr As FRSelectBox, row As Integer, field As String, value As String, op As String)
        CType(fr.Controls("comboField" & row), ComboBox).Text = field
        CType(fr.Controls("comboField" & row), ComboBox).SelectedItem = field
        fr.Controls("textWhere" & row).Text = value
        CType(fr.Controls("comboWhere" & row), ComboBox).Text = op
    End Sub

    ' When a dialog of type T is open, the test's hand on it (once).
    Private Sub OnDialog(Of T As Form)(hand As Action(Of T))
        Dim tm As New Timer With {.Interval = 150}
        AddHandler tm.Tick, Sub()
                                Dim f = Application.OpenForms.OfType(Of T)().FirstOrDefault()
                                If f Is Nothing OrElse Not f.Visible OrElse Form.ActiveForm IsNot f Then Return     ' a user's hand works on the active window
                                tm.Stop()
                                Try
                                    hand(f)
                                    tm.Dispose()
                                    Handled.Add(f)
                                Catch ex As InvalidOperationException
                                    tm.Start()      ' the dialog is not built yet (its Shown still runs)
                                End Try
                            End Sub
        tm.Start()
    End Sub

    Private Shared Function Work(sql As String) As String
        Return PF_EXECUTESCALAR(sql, 1, False)
    End Function

    ' M15: a condition field with no value gives the program's message; a condition fills DWData and WSELECTSTRING;
    ' AddSelect (F1) widens the set, RefineSelect (F2) narrows it, FarstRelease (F3) takes back the last step.
    <Fact>
    Public Sub Select_BuildsTheWorkSetAndItsConditions()
        Dim fr = Open("MS0201")
        Condition(fr, 1, "郵便番号", "", "一致")
        fr.buttonRun.PerformClick()
        Assert.Equal({"エラーが発生しました。"}, Boxes.Texts)
        Condition(fr, 1, "郵便番号", "100-0001", "一致")
        fr.buttonRun.PerformClick()
        Assert.Equal("1", Work("Select Count(*) From DWData"))
        Assert.Equal("([F001] = '100-0001')", Work("Select SELECT_STRING From WSELECTSTRING"))
        Click("AddSelect")
        Condition(fr, 1, "氏名", "鈴木", "先頭一致")
        fr.buttonRun.PerformClick()
        Assert.Equal("1,2", Work("Select Group_Concat(D_No) From (Select D_No From DWData Order By D_No)"))
        Click("RefineSelect")
        Condition(fr, 1, "住所1", "大阪", "含む")
        fr.buttonRun.PerformClick()
        Assert.Equal({"大阪府大阪市北区梅田1-1"}, fr.dgvSelect.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells("F002").Value)))
        Assert.Equal("3", Work("Select Count(*) From WSELECTSTRING"))
        Click("FarstRelease")
        Assert.Equal(2, fr.dgvSelect.Rows.Count)
        Click("AllRelease")
        Assert.Equal(1, fr.dgvSelect.Rows.Count)
        ' OR検索: one field, several values (dRSelectOR), its キャンセル as high as its text (Mono draws none in a lower one).
        Dim high As Boolean
        OnDialog(Of dRSelectOR)(Sub(d)
                                    high = d.buttonCancel.Height >= New Button With {.Text = d.buttonCancel.Text, .Font = d.buttonCancel.Font, .AutoSize = True}.PreferredSize.Height
                                    d.comboField.SelectedItem = "氏名"
                                    d.comboEnzan.SelectedIndex = 0
                                    d.Controls("textOR1").Text = "佐藤一郎"
                                    d.Controls("textOR2").Text = "鈴木花子"
                                    d.buttonOK.PerformClick()
                                End Sub)
        Click("OrSearch")
        Assert.Equal("2,3", Work("Select Group_Concat(D_No) From (Select D_No From DWData Order By D_No)"))
        Assert.True(high)
        ' 並べ替え (dROrderby): 氏名 descending.
        OnDialog(Of dROrderby)(Sub(d)
                                   d.listField.Items(3).Selected = True
                                   d.buttonDesc.PerformClick()
                                   d.buttonRun.PerformClick()
                               End Sub)
        Click("Orderby")
        Assert.Equal({"鈴木花子", "佐藤一郎"}, fr.dgvSelect.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells("F003").Value)))
        Assert.Equal("並替指定：氏名 [降順]", fr.labelOrderby.Text)
        Assert.Empty(Boxes.Texts.Skip(1))
    End Sub

    ' M15: with a sort order set (並べ替え), a new search and an added one (追加選択) keep it (before, one of them built
    ' an Order By with "D_NoD_No" or ",,D_No" and threw).
    <Fact>
    Public Sub Select_KeepsTheSortOrderOnLaterSearches()
        Dim fr = OpenAll("MS0201")
        OnDialog(Of dROrderby)(Sub(d)
                                   d.listField.Items(3).Selected = True
                                   d.buttonDesc.PerformClick()
                                   d.buttonRun.PerformClick()
                               End Sub)
        Click("Orderby")
        Condition(fr, 1, "登録番号", "1", "以上")
        fr.buttonRun.PerformClick()
        Click("AddSelect")
        Condition(fr, 1, "登録番号", "2", "以上")
        fr.buttonRun.PerformClick()
        Assert.Equal({"鈴木花子", "山田太郎", "佐藤一郎"}, fr.dgvSelect.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells("F003").Value)))
    End Sub

    ' M16: the conditions on the screen are saved under a number and a name (条件登録 → dRCondition, F1 新規 →
    ' dRConditionNew; no name gives the program's message) into UserCondition, the saved row, double-clicked, puts
    ' them back on the screen, and F8 deletes it.
    <Fact>
    Public Sub ConditionRec_SavesAndRestoresTheConditions()
        Dim fr = Open("MS0201")
        Condition(fr, 1, "氏名", "鈴木", "先頭一致")
        OnDialog(Of dRCondition)(Sub(d)
                                     OnDialog(Of dRConditionNew)(Sub(n)
                                                                     n.textNo.Text = "1"
                                                                     n.buttonOK.PerformClick()
                                                                     n.textTitle.Text = "鈴木さん"
                                                                     n.buttonOK.PerformClick()
                                                                 End Sub)
                                     d.fncMenu.Items("AddNew").PerformClick()
                                     Condition(fr, 1, "指定なし", "", "")
                                     OnDialog(Of dRCondition)(Sub(d2) GetType(Control).GetMethod("OnDoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(d2.Controls("dgvCondition"), {EventArgs.Empty}))
                                 End Sub)
        Click("ConditionRec")
        Assert.Equal("鈴木さん", PF_EXECUTESCALAR("Select SelectTitle From UserCondition Where MenuRet = 'MS0201' And SelectNo = 1 And ItemNo1 = 4 And SelectWord1 = '鈴木' And Operator1 = '先頭一致'", 0, False))
        Assert.Equal({"氏名", "鈴木", "先頭一致"}, {fr.Controls("comboField1").Text, fr.Controls("textWhere1").Text, fr.Controls("comboWhere1").Text})
        fr.buttonRun.PerformClick()
        Assert.Equal("2", Work("Select Group_Concat(D_No) From DWData"))
        ' F8 削除 takes the saved row away again.
        OnDialog(Of dRCondition)(Sub(d)
                                     d.fncMenu.Items("Delete").PerformClick()
                                     d.fncMenu.Items("Close").PerformClick()
                                 End Sub)
        Click("ConditionRec")
        Assert.Equal("0", PF_EXECUTESCALAR("Select Count(*) From UserCondition", 0, False))
        Assert.Equal({"番号と名称を入力してください。", "番号 = 1" & vbCrLf & "鈴木さん新規登録しますか？",
                      "番号 = 1" & vbCrLf & "鈴木さん選択した設定を削除しますか？"}, Boxes.Texts)
    End Sub

    ' M16: F2 変更 of a saved filter keeps the default mark (F9 既定) where it is: here on the second filter.
    <Fact>
    Public Sub ConditionRec_EditKeepsTheDefault()
        Open("MS0201")
        OnDialog(Of dRCondition)(Sub(d)
                                     For Each no In {"1", "2"}
                                         OnDialog(Of dRConditionNew)(Sub(n)
                                                                         n.textNo.Text = no
                                                                         n.textTitle.Text = "条件" & no
                                                                         n.buttonOK.PerformClick()
                                                                     End Sub)
                                         d.fncMenu.Items("AddNew").PerformClick()
                                     Next
                                     d.fncMenu.Items("Default").PerformClick()
                                     OnDialog(Of dRConditionNew)(Sub(n) n.buttonOK.PerformClick())
                                     d.fncMenu.Items("Edit").PerformClick()
                                     d.fncMenu.Items("Close").PerformClick()
                                 End Sub)
        Click("ConditionRec")
        Assert.Equal("1:0,2:-1", PF_EXECUTESCALAR("Select Group_Concat(SelectNo & ':' & DefaultCheck) From UserCondition", 0, False))
    End Sub

    ' M24: the section work (区分作業, DrSection) opens on the selection with the postal-code field of the field settings;
    ' a separator position without a separator gives the program's message and runs nothing; a move rule is deleted in
    ' its rule list by F8 pressed while the rule's cell is typed into. The run itself takes its SQL from DrSection/Source nodes of TorbenorRun.xml, which the first commit
    ' does not have.
    <Fact>
    Public Sub SectionWork_WantsTheSeparatorBeforeItRuns()
        OpenAll("MS0201")
        Dim field As String = Nothing
        OnDialog(Of DrSection)(Sub(d)
                                   field = d.comboMailNo.Text
                                   d.ComboKugiriPos.SelectedIndex = 1
                                   d.buttonSectionRun.PerformClick()
                                   OnDialog(Of dRSectionRule)(Sub(r)
                                                                  Dim g = CType(r.Controls("dgvRule"), DataGridView)
                                                                  g.CurrentCell = g.Rows(1).Cells("MoveNumber")
                                                                  Type(g, "5")
                                                                  Assert.Equal(2, CType(g.EditingControl, TextBox).MaxLength)     ' the rule's two digits
                                                                  Dim f8 = Message.Create(g.EditingControl.Handle, &H100, CType(Keys.F8, IntPtr), IntPtr.Zero)
                                                                  GetType(Control).GetMethod("ProcessKeyMessage", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(g.EditingControl, {f8})
                                                                  r.buttonClose.PerformClick()      ' 変更を保存しますか？ → Yes saves
                                                                  OnDialog(Of DrSection)(Sub(d2) d2.buttonClose.PerformClick())
                                                              End Sub)
                                   d.buttonRule.PerformClick()
                               End Sub)
        Click("SectionWork")
        Assert.Equal("郵便番号", field)
        Assert.Equal({"区番号のテーブルがありません。郵便辞書を更新してください。", "区切文字を入力してください。", "F8:削除を実行しますか？",
                      "変更を保存しますか？"}, Boxes.Texts)
        Assert.False(PF_TABLEEXISTS("MailData", 1, Nothing, False))
        ' The rule removed from the section rules (ルール確認, dRSectionRule: F8 削除, saved by F12's question).
        Assert.Equal("0", PF_EXECUTESCALAR("Select Count(*) From MailSectionMove Where MoveNumber = '08'", 2, False))
        Assert.Equal("1", PF_EXECUTESCALAR("Select Count(*) From MailSectionMove Where MoveNumber = '09'", 2, False))
    End Sub

    ' M24: a move rule typed into its cell of the rule list (dRSectionRule) is saved by F7 (保存) with its editor still
    ' open, and no blank rule comes with it.
    <Fact>
    Public Sub SectionRule_SavesTheRuleBeingTyped()
        OpenAll("MS0201")
        OnDialog(Of DrSection)(Sub(d)
                                   OnDialog(Of dRSectionRule)(Sub(r)
                                                                  Dim g = CType(r.Controls("dgvRule"), DataGridView)
                                                                  g.CurrentCell = g.Rows(0).Cells("MoveNumber")
                                                                  Type(g, "05")
                                                                  r.buttonSave.PerformClick()
                                                                  r.buttonClose.PerformClick()
                                                                  OnDialog(Of DrSection)(Sub(d2) d2.buttonClose.PerformClick())
                                                              End Sub)
                                   d.buttonRule.PerformClick()
                               End Sub)
        Click("SectionWork")
        Assert.Equal("1|13", PF_EXECUTESCALAR("Select Sum(MoveNumber = '05') & '|' & Count(*) From MailSectionMove", 2, False))
    End Sub

    ' A value typed into the current cell of a grid, as a user types it.
    Private Shared Sub Type(dgv As DataGridView, value As String)
        dgv.Focus()
        dgv.BeginEdit(True)
        dgv.EditingControl.Text = value
        dgv.NotifyCurrentCellDirty(True)
    End Sub

    ' The whole database selected (登録番号 1 or more).
    Private Function OpenAll(menu As String) As FRSelectBox
        Dim fr = Open(menu)
        Condition(fr, 1, "登録番号", "1", "以上")
        fr.buttonRun.PerformClick()
        Return fr
    End Function

    ' M18: a value edited in the grid of the selection is saved (F7) into the master DMData; the strip offers no 削除 or
    ' 全件削除, which the selection's delete jobs do not do for it (only the master's and history's).
    <Fact>
    Public Sub Update_SavesTheEditedRowIntoTheMaster()
        Dim fr = OpenAll("MS0201")
        Assert.Null(Forms.FMMain.FncMenu.Items("Delete"))
        Assert.Null(CType(Forms.FMMain.FncMenu.Items("Other"), ToolStripMenuItem).DropDownItems("AllDelete"))
        fr.dgvSelect.CurrentCell = fr.dgvSelect.Rows(1).Cells("F003")
        Type(fr.dgvSelect, "鈴木春子")
        Click("Update")
        Assert.Equal("鈴木春子", PF_EXECUTESCALAR("Select F003 From DMData Where D_No = 2", 0, False))
        Assert.Equal({"更新を実行しますか？", "更新が完了しました。"}, Boxes.Texts)
    End Sub

    ' M18: カード表示 (F10) of the selection closed by its F12: No to 「作業中のデータがあります。閉じますか？」 keeps the
    ' card, Yes goes back to the menu, and 一括発行 opened again offers no 単票印刷 on its empty grid.
    <Fact>
    Public Sub CardForm_ClosesToTheMenuWhenAnsweredYes()
        OpenAll("MS0201")
        BasConst.PD_SYORI.sPreviousMenu = "MS0201"       ' as FMMenu.SMenuRet sets it
        Click("CardForm")
        Dim card = Application.OpenForms.OfType(Of FRCard)().Single()
        Boxes.Dispose()
        Using no As New Answerer(last:=True)
            Click("Close")
        End Using
        Assert.False(card.IsDisposed)
        Using yes As New Answerer
            Click("Close")
        End Using
        Assert.True(card.IsDisposed)
        Open("MS0201")
        Assert.False(Forms.FMMain.FncMenu.Items("SinglePrint").Enabled)
    End Sub

    ' M30: in the master (MS0401) an edited row is saved and a deleted row (F8) leaves DMData.
    <Fact>
    Public Sub Master_SavesAndDeletesRows()
        Dim fr = OpenAll("MS0401")
        fr.dgvSelect.CurrentCell = fr.dgvSelect.Rows(0).Cells("F003")
        Type(fr.dgvSelect, "山田一郎")
        Click("Update")
        Assert.Equal("山田一郎", PF_EXECUTESCALAR("Select F003 From DMData Where D_No = 1", 0, False))
        fr.dgvSelect.ClearSelection()
        fr.dgvSelect.CurrentCell = fr.dgvSelect.Rows(2).Cells("F003")
        Click("Delete")
        Assert.Equal("1,2", PF_EXECUTESCALAR("Select Group_Concat(D_No) From (Select D_No From DMData Order By D_No)", 0, False))
    End Sub

    ' M30: the master's grid sorted by a column header (登録番号, descending): F8 deletes the row the user is on, not
    ' the one at its place in the unsorted set.
    <Fact>
    Public Sub Master_SortedDeletesTheRowOnScreen()
        Dim fr = OpenAll("MS0401")
        fr.dgvSelect.Sort(fr.dgvSelect.Columns("D_No"), System.ComponentModel.ListSortDirection.Descending)
        fr.dgvSelect.ClearSelection()
        fr.dgvSelect.CurrentCell = fr.dgvSelect.Rows(0).Cells("F003")
        Click("Delete")
        Assert.Equal("1,2", PF_EXECUTESCALAR("Select Group_Concat(D_No) From (Select D_No From DMData Order By D_No)", 0, False))
    End Sub

    ' M30: the master's 連番付加 (dRNumbering) run with nothing chosen gives its first message and stays open, running nothing;
    ' so does 初期値指定 with a start that is empty or no number.
    <Theory>
    <InlineData("", "", "項目を選択してください。")>
    <InlineData("氏名", "", "開始番号を入力してください。")>
    <InlineData("氏名", "abc", "開始番号を入力してください。")>
    Public Sub Numbering_WantsAFieldBeforeItRuns(field As String, start As String, message As String)
        OpenAll("MS0401")
        Dim open As Boolean
        OnDialog(Of dRNumbering)(Sub(d)
                                     If field <> "" Then
                                         d.comboField.Text = field
                                         d.comboSelect.SelectedIndex = d.comboSelect.Items.Count - 1     ' 初期値指定
                                         d.textStart.Text = start
                                     End If
                                     d.buttonRun.PerformClick()
                                     open = d.Visible
                                     d.buttonCancel.PerformClick()
                                 End Sub)
        Click("Numbering")
        Assert.Equal({message}, Boxes.Texts)
        Assert.True(open)
    End Sub

    ' M17: batch print from the selection opens the print menu (slip layouts, PPTable) on every selected row.
    <Fact>
    Public Sub AllPrint_OpensThePrintMenuOnTheSelection()
        Dim fr = OpenAll("MS0201")
        Click("AllPrint")
        Dim pm = Application.OpenForms.OfType(Of DrPrintMenu)().Single()
        Assert.Equal({"All", "0", "2", "3"}, {pm.CS_Syori, CStr(pm.CS_IndexStart), CStr(pm.CS_IndexEnd), CStr(pm.CS_TOTALPAGE)})
        Assert.Empty(Boxes.Texts)
    End Sub

    ' The print menu turns the selection's strip off while it is open and, closed, gives it back as it found it: the
    ' item that was off (自動入力) stays off.
    <Fact>
    Public Sub AllPrint_ClosedMenuLeavesTheStripAsItWas()
        Forms.FMMain.FncMenu.AllowMerge = False      ' as FMMain_Load sets it
        Dim fr = OpenAll("MS0201")
        Assert.False(Forms.FMMain.FncMenu.Items("AutoInput").Enabled)
        Click("AllPrint")
        Assert.False(Forms.FMMain.FncMenu.Items("AllPrint").Enabled)
        Application.OpenForms.OfType(Of DrPrintMenu)().Single().Close()
        Assert.True(Forms.FMMain.FncMenu.Items("AllPrint").Enabled)
        Assert.False(Forms.FMMain.FncMenu.Items("AutoInput").Enabled)
        Assert.Empty(Boxes.Texts)
    End Sub

    ' M19: a value given in the bulk-input card (dRSelectAllInput) goes into every selected row, and a mass change
    ' (dRMassChange, 置換) replaces text in one field of them; both reach the work set DWData.
    <Fact>
    Public Sub AllInputAndMassChange_ChangeEverySelectedRow()
        ' The bulk-input card shows the fields not flagged F_Section (a drop flags every field): 住所1 unflagged, as the
        ' field definition screen does it.
        PF_EXECUTENONQUERY("Update SMMask Set F_Section = False Where F_No = 2", 0, False)
        Assert.True(basMask.PF_SETMDBCHANGE(TestData.MdbName))
        OpenAll("MS0201")
        OnDialog(Of dRSelectAllInput)(Sub(d)
                                          Dim n = d.Controls.OfType(Of Label)().First(Function(l) l.Text = "住所1").Name.Substring(10)
                                          d.Controls("textField" & n).Text = "同上"
                                          d.fncMenu.Items.Cast(Of ToolStripItem)().First(Function(x) x.Name = "Run").PerformClick()
                                      End Sub)
        Click("AllInput")
        Assert.Equal("同上,同上,同上", Work("Select Group_Concat(F002) From DWData"))
        OnDialog(Of dRMassChange)(Sub(d)
                                      d.comboField.Text = "氏名"
                                      d.radioReplace.PerformClick()
                                      d.textBefore.Text = "郎"
                                      d.textAfter.Text = "朗"
                                      d.buttonRun.PerformClick()
                                  End Sub)
        Click("MassChange")
        Assert.Equal("山田太朗,鈴木花子,佐藤一朗", Work("Select Group_Concat(F003) From (Select F003 From DWData Order By D_No)"))
    End Sub

    ' M19: the bulk-input card opens when a field it shows has a date default with an offset written without its
    ' leading =, DATE()+3 (before, the quote wrapped round such a default went into the offset, whose conversion threw:
    ' the card never opened, an error box instead).
    <Fact>
    Public Sub AllInput_OpensWithADateDefaultWithAnOffset()
        PF_EXECUTENONQUERY("Update SMMask Set F_Section = False, F_Def = 'DATE()+3' Where F_No = 4", 0, False)
        Assert.True(basMask.PF_SETMDBCHANGE(TestData.MdbName))
        OpenAll("MS0201")
        Dim opened As Boolean = False
        OnDialog(Of dRSelectAllInput)(Sub(d)
                                          opened = True
                                          d.Close()
                                      End Sub)
        Click("AllInput")
        Assert.True(opened)
        Assert.Empty(Boxes.Texts)
    End Sub

    ' The list screen (MS0601 FRList) as FMMenu opens it, the first row's F003 the current cell.
    Private Shared Function OpenList() As DataGridView
        BasConst.PD_SYORI.sMenuRet = "MS0601"
        Dim fr As New FRList With {.MdiParent = Forms.FMMain}
        fr.Show()
        Application.DoEvents()
        Dim dgv = CType(fr.Controls("DgvData"), DataGridView)
        dgv.CurrentCell = dgv.Rows(0).Cells("F003")
        Return dgv
    End Function

    ' M31: a row typed into the list screen (MS0601 FRList) is kept on closing it (F12): DSData of the data file.
    <Fact>
    Public Sub List_KeepsTheTypedRowsOnClose()
        Dim dgv = OpenList()
        Type(dgv, "高橋三郎")
        dgv.CurrentCell = dgv.Rows(1).Cells("F003")
        Click("Close")
        Assert.Equal("高橋三郎", PF_EXECUTESCALAR("Select Group_Concat(F003) From DSData", 0, False))
        Assert.Empty(Boxes.Texts)
    End Sub

    ' M31: a 登録番号 typed over a row that has its work number fills the row with that record; in a database without
    ' detail fields no detail lines are copied.
    <Fact>
    Public Sub List_NumberTypedAgainFillsTheRow()
        Dim dgv = OpenList()
        For Each no In {"1", "2"}
            dgv.CurrentCell = dgv.Rows(0).Cells("D_No")
            Type(dgv, no)
            dgv.CurrentCell = dgv.Rows(1).Cells("F003")
        Next
        Assert.Equal({"2", "鈴木花子"}, {"D_No", "F003"}.Select(Function(c) CStr(dgv.Rows(0).Cells(c).Value)))
        Assert.Empty(Boxes.Texts)
    End Sub

    ' M31: 削除 (F8) blanks the current row, also the cell whose editor was open.
    <Fact>
    Public Sub ListDelete_BlanksTheCellWhoseEditorWasOpen()
        Dim dgv = OpenList()
        Type(dgv, "高橋三郎")
        dgv.CurrentCell = dgv.Rows(1).Cells("F003")
        dgv.CurrentCell = dgv.Rows(0).Cells("F003")
        Click("Delete")
        dgv.CurrentCell = dgv.Rows(1).Cells("F003")
        Assert.Equal("", Convert.ToString(dgv.Rows(0).Cells("F003").Value))
    End Sub

    ' M31: on a list sorted by a column, 削除 (F8) blanks the row shown as current, not the row at that place in the
    ' unsorted list.
    <Fact>
    Public Sub ListDelete_OnASortedListBlanksTheRowShown()
        Dim dgv = OpenList()
        For Each r In {0, 1}
            dgv.CurrentCell = dgv.Rows(r).Cells("D_No")
            Type(dgv, CStr(r + 1))
        Next
        dgv.CurrentCell = dgv.Rows(2).Cells("F003")
        dgv.Sort(dgv.Columns("D_No"), System.ComponentModel.ListSortDirection.Descending)
        dgv.CurrentCell = dgv.Rows(0).Cells("F003")
        Click("Delete")
        Assert.Equal({"1"}, dgv.Rows.Cast(Of DataGridViewRow)().Select(Function(x) Convert.ToString(x.Cells("D_No").Value)).Where(Function(v) v <> ""))
    End Sub

    ' M31: 明細 (F4) opens the row's detail lines (FRLines, shown by ShowDialog) as a dialog that takes input; its 保存
    ' (F7) keeps a typed line in DSDataLines without a message; closed (as by the window's X), it leaves the list's strip on.
    <Fact>
    Public Sub ListLines_OpensADialogThatTakesAndSavesInput()
        TestData.LinesField()
        Dim dgv = OpenList()
        dgv.CurrentCell = dgv.Rows(0).Cells("D_No")
        Type(dgv, "1")
        dgv.CurrentCell = dgv.Rows(0).Cells("F003")
        Dim enabled As Boolean, saved As String = Nothing
        TestData.OnDialog(Of FRLines)(Sub(d)
                                          enabled = d.Enabled
                                          Dim g = CType(d.Controls("LineGrid"), DataGridView)
                                          Type(g, "りんご")
                                          d.FncMenu.Items.Cast(Of ToolStripItem)().First(Function(x) CStr(x.Tag) = "Save").PerformClick()
                                          saved = Work("Select F005 From DSDataLines Where L_No = 1")
                                          d.DialogResult = DialogResult.Cancel
                                      End Sub)
        Click("Lines")
        Assert.True(enabled)
        Assert.Equal("りんご", saved)
        Assert.Empty(Boxes.Texts)
        Assert.True(Forms.FMMain.FncMenu.Items("Lines").Enabled)
    End Sub

    ' M31: データ入力 (F2, the file read in Drdatareadwrite) puts the file's rows into the list with the first one current,
    ' which 単票印刷 (F5) and 一括印刷 (F6) read at once.
    <Fact>
    Public Sub ListDataInput_LeavesTheFirstImportedRowCurrent()
        File.WriteAllText(Dir & "追加.csv", "登録番号,郵便番号,住所1,氏名,変換コメント" & vbCrLf & "0,060-0001,北海道札幌市,高橋次郎," & vbCrLf, System.Text.Encoding.GetEncoding("Shift_JIS"))
        Dim dgv = OpenList()
        OnDialog(Of Drdatareadwrite)(Sub(d)
                                         d.textFileSet.Text = Dir & "追加.csv"
                                         d.buttonAllSet.PerformClick()
                                         d.buttonRun.PerformClick()
                                         d.buttonClose.PerformClick()
                                     End Sub)
        Click("DataInput")
        Assert.Equal("高橋次郎", dgv.CurrentRow?.Cells("F003").Value)
    End Sub

    ' M31: 単票印刷 (F5) on a list row whose layout field names no form: the print menu (DrPrintMenuSimp) gives its message
    ' and closes itself, as it does for the list; the list stays, under no menu left open.
    <Fact>
    Public Sub ListSinglePrint_ClosesTheMenuOnARowNamingNoForm()
        PF_EXECUTENONQUERY("Update SSSetting Set LAYOUT_FIELD = 'F004'", 0, False)
        Assert.True(basMask.PF_SETMDBCHANGE(TestData.MdbName))
        Dim dgv = OpenList()
        Type(dgv, "高橋三郎")
        dgv.CurrentCell = dgv.Rows(0).Cells("F004")
        Type(dgv, "なし")
        dgv.CurrentCell = dgv.Rows(1).Cells("F003")
        dgv.CurrentCell = dgv.Rows(0).Cells("F003")
        Click("SinglePrint")
        Assert.Equal({"レイアウトを設定できませんでした。"}, Boxes.Texts.Select(Function(t) t.Trim()))
        Assert.Empty(Application.OpenForms.OfType(Of DrPrintMenuSimp)().Where(Function(f) f.Visible))
        Assert.True(dgv.FindForm().Visible)
    End Sub

    ' M31: 単票印刷 (F5) on a list row whose form names a font this machine lacks (ＭＳ 明朝, as the forms MiteNor converts
    ' do), the preview on: the font is told once (under Mono the box, opened while the preview made its page, opened one
    ' more on every repaint).
    <Fact>
    Public Sub ListSinglePrint_WithAMissingFont_TellsItOnce()
        PF_EXECUTENONQUERY("Update SSSetting Set LAYOUT_FIELD = 'F004'", 0, False)
        PF_EXECUTENONQUERY("Update PPImg00001 Set ImgFontName = 'ＭＳ 明朝'", 0, False)
        Assert.True(basMask.PF_SETMDBCHANGE(TestData.MdbName))
        Dim dgv = OpenList()
        Type(dgv, "高橋三郎")
        dgv.CurrentCell = dgv.Rows(0).Cells("F004")
        Type(dgv, "伝票")
        dgv.CurrentCell = dgv.Rows(1).Cells("F003")
        dgv.CurrentCell = dgv.Rows(0).Cells("F003")
        Boxes.Tick.Interval = 1500          ' the box left open a moment, as a user's is
        TestData.OnDialog(Of DrPrintMenuSimp)(Sub(m)
                                                  For i = 1 To 30 : Application.DoEvents() : Threading.Thread.Sleep(100) : Next
                                                  m.Close()
                                              End Sub)
        Click("SinglePrint")
        Assert.StartsWith("次のフォントがありません。" & vbCrLf & "ＭＳ 明朝", Assert.Single(Boxes.Texts))
    End Sub

    ' M31: 単票印刷 (F5) on a list row naming the form 伝票, and the menu's プリンタ設定 with another printer and a new top
    ' margin: the form's setting is saved (the menu handed the dialog no form number, whose Load then found no row), and
    ' the menu shows and uses it (it kept the setting read at its opening).
    <Fact>
    Public Sub ListSinglePrint_PrinterSettingIsSaved()
        PF_EXECUTENONQUERY("Update SSSetting Set LAYOUT_FIELD = 'F004'", 0, False)
        Assert.True(basMask.PF_SETMDBCHANGE(TestData.MdbName))
        Dim dgv = OpenList()
        Type(dgv, "高橋三郎")
        dgv.CurrentCell = dgv.Rows(0).Cells("F004")
        Type(dgv, "伝票")
        dgv.CurrentCell = dgv.Rows(0).Cells("F003")
        ' An error is kept (without a handler Mono ends the program), and a dialog that refuses OK is cancelled.
        Dim errors As New List(Of Exception)
        Dim caught As Threading.ThreadExceptionEventHandler = Sub(s, e) errors.Add(e.Exception)
        AddHandler Application.ThreadException, caught
        OnDialog(Of DsPrintFormNew)(Sub(d)
                                        d.comboPrinter.SelectedItem = "PDF2"
                                        d.textMarginTop.Text = "5.00"
                                        d.buttonOK.PerformClick()
                                        If d.DialogResult = DialogResult.None Then d.buttonCancel.PerformClick()
                                    End Sub)
        Dim shown As String = Nothing
        OnDialog(Of DrPrintMenuSimp)(Sub(m)
                                         m.buttonPrinter.PerformClick()
                                         shown = m.textPrinter.Text     ' the setting the next print uses
                                         m.Close()
                                     End Sub)
        Click("SinglePrint")
        RemoveHandler Application.ThreadException, caught
        Assert.Empty(errors)
        Assert.Empty(Boxes.Texts)
        Assert.StartsWith("PDF2(", shown)
        Assert.Equal("PDF2|5", PF_EXECUTESCALAR("Select PrinterName & '|' & MarginTop From PPPrinter Where PFormNo = 1", 0, False))
    End Sub

    ' M31: 検索 (F3) in the list puts the record picked from the hits (dRListSearch, then dRListSelect F5 決定) into the
    ' current row, also into the cell whose editor was open, a text or the blank number D_No, and shows no message.
    <Theory, InlineData("F003"), InlineData("D_No")>
    Public Sub ListSearch_PutsThePickedRecordIntoTheRow(current As String)
        Dim dgv = OpenList()
        dgv.CurrentCell = dgv.Rows(0).Cells(current)
        SearchAndPick(Sub(g) g.CurrentCell = g.Rows(1).Cells(g.Columns.Cast(Of DataGridViewColumn)().First(Function(c) c.Visible).Index))
        Assert.Equal({"2", "530-0001", "鈴木花子"}, {"D_No", "F001", "F003"}.Select(Function(c) CStr(dgv.Rows(0).Cells(c).Value)))
        Assert.Empty(Boxes.Texts)
    End Sub

    ' M31: with the hits sorted by a column (郵便番号 descending), the record picked is the row's, 鈴木花子 (530-0001), not
    ' the one that stood at its place before the sort.
    <Fact>
    Public Sub ListSearch_PutsThePickedRecordOfTheSortedHits()
        Dim dgv = OpenList()
        SearchAndPick(Sub(g)
                          g.Sort(g.Columns("F001"), System.ComponentModel.ListSortDirection.Descending)
                          g.CurrentCell = g.Rows(0).Cells("F001")
                      End Sub)
        Assert.Equal("鈴木花子", CStr(dgv.Rows(0).Cells("F003").Value))
    End Sub

    ' 検索 (F3) in the list on "x" (dRListSearch); once its three hits are in, pick sets the hit that dRListSelect's F5 決定
    ' puts into the list's current row.
    Private Sub SearchAndPick(pick As Action(Of DataGridView))
        OnDialog(Of dRListSearch)(Sub(d)
                                      d.Controls("TxtSearchText").Text = "x"
                                      CType(d.Controls("BtnRun"), Button).PerformClick()
                                  End Sub)
        OnDialog(Of dRListSelect)(Sub(d)
                                      Dim g = CType(d.Controls("DgvData"), DataGridView)
                                      If g.Rows.Count < 3 Then Throw New InvalidOperationException()     ' the hits still loading
                                      pick(g)
                                      d.fncMenu.Items.Cast(Of ToolStripItem)().First(Function(x) CStr(x.Tag) = "DataRet").PerformClick()
                                  End Sub)
        Click("Search")
    End Sub

    ' M29: the issue history (MS0301, DHData, here two issued records) is searched and an edited row saved back.
    <Fact>
    Public Sub History_SearchesAndSavesTheIssuedRecords()
        PF_EXECUTENONQUERY("Insert Into DHData (W_No, D_No, F001, F002, F003) Select D_No + 10, D_No, F001, F002, F003 From DMData Where D_No < 3", 0, False)
        Dim fr = Open("MS0301")
        Condition(fr, 1, "作業連番", "12", "一致")
        fr.buttonRun.PerformClick()
        Assert.Equal(1, fr.dgvSelect.Rows.Count)
        fr.dgvSelect.CurrentCell = fr.dgvSelect.Rows(0).Cells("F003")
        Type(fr.dgvSelect, "鈴木夏子")
        Click("Update")
        Assert.Equal("鈴木夏子", PF_EXECUTESCALAR("Select F003 From DHData Where W_No = 12", 0, False))
        Assert.Equal("鈴木花子", PF_EXECUTESCALAR("Select F003 From DMData Where D_No = 2", 0, False))
    End Sub

    ' M28: the grid layout of the selection is saved (column widths into SMGridLayout) and reset (removed).
    <Fact>
    Public Sub Layout_IsSavedAndReset()
        Dim fr = OpenAll("MS0201")
        fr.dgvSelect.Columns("F002").Width = 321
        Click("LayoutSave")
        Assert.Equal("321", PF_EXECUTESCALAR("Select ColumnWidth From SMGridLayout Where MenuRet = 'MS0201' And ColumnName = 'F002'", 0, False))
        Click("LayoutReset")
        Assert.Equal("0", PF_EXECUTESCALAR("Select Count(*) From SMGridLayout Where MenuRet = 'MS0201'", 0, False))
    End Sub

    ' M23: the selection is written to a text file through the import/export dialog (Drdatareadwrite, all fields) when
    ' 「実行しますか？」 is answered Yes; No writes nothing.
    <Fact>
    Public Sub DataOutput_WritesTheSelectionToAFile()
        OpenAll("MS0201")
        Dim declined As Boolean
        OnDialog(Of Drdatareadwrite)(Sub(d)
                                         d.ComboFileType.SelectedIndex = 0
                                         d.textFileSet.Text = Dir & "出力.csv"
                                         d.buttonAllSet.PerformClick()
                                         Boxes.Dispose()
                                         Using no As New Answerer(last:=True)
                                             d.buttonRun.PerformClick()
                                         End Using
                                         declined = Not File.Exists(Dir & "出力.csv")
                                         Using yes As New Answerer
                                             d.buttonRun.PerformClick()
                                             d.buttonClose.PerformClick()
                                         End Using
                                     End Sub)
        Click("DataOutput")
        Assert.True(declined)
        Dim csv = File.ReadAllText(Dir & "出力.csv", System.Text.Encoding.GetEncoding("Shift_JIS"))
        Assert.Contains("530-0001", csv)
        Assert.Contains("佐藤一郎", csv)
    End Sub

    ' M21: the duplicate search (dRDaburi, field 郵便番号 double-clicked into the check list) selects the records that
    ' share a value, into the work set with their work numbers (which data output's 作業連番 writes).
    <Fact>
    Public Sub DuplicateSearch_SelectsTheRecordsSharingAValue()
        PF_EXECUTENONQUERY("Update DMData Set F001 = '100-0001' Where D_No = 3", 0, False)
        Dim fr = Open("MS0201")
        OnDialog(Of dRDaburi)(Sub(d)
                                  Dim row = d.gridField.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells("F_Name").Value) = "郵便番号").Index
                                  GetType(DataGridView).GetMethod("OnCellMouseDoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(d.gridField,
                                      {New DataGridViewCellMouseEventArgs(1, row, 1, 1, New MouseEventArgs(MouseButtons.Left, 2, 1, 1, 0))})
                                  d.buttonRun.PerformClick()
                              End Sub)
        Click("DuplicateSearch")
        Assert.Equal({1, 3}, fr.dgvSelect.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CInt(r.Cells("D_No").Value)))
        Assert.Equal("2", Work("Select Count(W_No) From DWData"))
        Assert.True(BasConst.PD_DATATABLE_DATA.Columns.Contains("W_No"))
    End Sub

    ' M21: data cleansing (DrDataClean, 郵便番号 put on the duplicate list by its pop-up menu) runs its check
    ' (dRProgres "DataClean") and lists the flagged records in its result window (DrDataCleanResult).
    <Fact>
    Public Sub DataClean_ListsTheDuplicateRecords()
        PF_EXECUTENONQUERY("Update DMData Set F001 = '100-0001' Where D_No = 3", 0, False)
        Dim fr = OpenAll("MS0201")
        Dim found As Integer = -1
        OnDialog(Of DrDataClean)(Sub(d)
                                     d.GridField.CurrentCell = d.GridField.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells("F_Name").Value) = "郵便番号").Cells("F_Name")
                                     d.popMenu.Items("CheckDuplication").PerformClick()
                                     d.ButtonRun.PerformClick()
                                 End Sub)
        OnDialog(Of DrDataCleanResult)(Sub(d)
                                           Dim g = CType(d.Controls("DgvData"), DataGridView)
                                           If g.DataSource Is Nothing Then Throw New InvalidOperationException()
                                           found = g.Rows.Count
                                           d.Close()
                                       End Sub)
        Click("DataClean")
        Assert.Empty(Boxes.Texts)
        Assert.Equal(2, found)
    End Sub

End Class
