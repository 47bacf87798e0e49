Imports System.Reflection
Imports Microsoft.VisualBasic.PowerPacks
Imports SyreVex

' The card-screen designer (C8, MS8501 under the settings menu): fSCset opened as FMMenu.SMenuRet opens it, on a data
' folder of TestData; its fields are shapes of the designer's ShapeContainer, driven through the container's own mouse
' and key events; message boxes answered with their first button.
Public Class CardDesignTests
    Implements IDisposable

    Private Shared ReadOnly Forms As SyreVex.My.MyProject.MyForms = SyreVex.My.MyProject.Forms
    Private ReadOnly Dir As String = TestData.OpenNew()
    Private ReadOnly Boxes As New Answerer

    Public Sub New()
        ' The main window as after the start, without its start and exit handlers (TestData's setup did the start).
        TestData.ShowMain()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Boxes.Dispose()
        TestData.CloseAll()
    End Sub

    ' MS8501 as FMMenu.SMenuRet opens it; the shape container a user clicks (the front one of the sheet) and its
    ' input field 氏名.
    Private Shared Function Open(ByRef cont As ShapeContainer) As RectangleShape
        Dim fr As New fSCset With {.MdiParent = Forms.FMMain}
        fr.Show()
        Application.DoEvents()
        cont = fr.picBox.Controls(0).Controls.OfType(Of ShapeContainer)().First()
        Return cont.Shapes.OfType(Of RectangleShape)().Single(Function(s) BasConst.PD_CARD_CONTROL(CInt(s.Tag)).sTEXT = "氏名" AndAlso
                                                                          BasConst.PD_CARD_CONTROL(CInt(s.Tag)).sTYPE = 1)
    End Function

    ' A control's own event method (OnMouseDown, OnPreviewKeyDown, …), as the window system raises it.
    Private Shared Sub Raise(c As Control, name As String, e As EventArgs)
        GetType(Control).GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, {e})
        Application.DoEvents()
    End Sub

    ' A press inside the shape, in the container's client coordinates.
    Private Shared Sub Press(cont As ShapeContainer, s As RectangleShape)
        Raise(cont, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, s.Left + 5 - cont.Left, s.Top + 5 - cont.Top, 0))
        Raise(cont, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, s.Left + 5 - cont.Left, s.Top + 5 - cont.Top, 0))
    End Sub

    ' C8: a click selects the field (its frame in the selection colour); each Right arrow moves it 1 mm, the shape
    ' follows at the key's release, and F7:保存 stores the new place in SMCARDFORM, which FRFind and FRCard read.
    <Fact>
    Public Sub CardDesigner_FieldMovedByKeysIsSaved()
        Dim cont As ShapeContainer = Nothing
        Dim s = Open(cont)
        Dim left As Single = BasConst.PD_CARD_CONTROL(CInt(s.Tag)).sCTLLEFT
        Press(cont, s)
        Assert.Equal(BasConst.PD_TARGETCOLOR, s.BorderColor)
        For i = 1 To 3
            Raise(cont, "OnPreviewKeyDown", New PreviewKeyDownEventArgs(Keys.Right))
        Next
        Raise(cont, "OnKeyUp", New KeyEventArgs(Keys.Right))
        Assert.Equal(CInt((left + 3) / BasConst.PD_PIXELSMM_X), s.Left)
        TestData.Click("Save")
        Assert.Equal({"保存を実行しますか？", "保存が完了しました。"}, Boxes.Texts)
        Dim saved = basOledb.PF_EXECUTESCALAR("Select CtlLeft From SMCARDFORM Where CtlType = 1 And CtlText = '氏名'", 0, False)
        Assert.Equal(left + 3, CSng(saved), 3)
    End Sub

    ' The right button released on a selected field opens the designer's menu, whose opening looks up its items by the
    ' names of TorbenorSetting.xml: for one field 整列 (Position) is off and 複数行 on.
    <Fact>
    Public Sub CardDesigner_RightClickOpensFieldMenu()
        Dim cont As ShapeContainer = Nothing
        Dim s = Open(cont)
        Press(cont, s)
        Dim fr = Application.OpenForms.OfType(Of fSCset)().Single()
        Raise(fr.picBox.Controls(0).Controls("Move" & s.Name), "OnMouseUp", New MouseEventArgs(MouseButtons.Right, 1, 5, 5, 0))
        Dim menu = CType(fr.GetType().GetProperty("popMenu", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(fr), ContextMenuStrip)
        Assert.True(menu.Visible)
        Assert.False(menu.Items("Position").Enabled)
        Assert.True(menu.Items("MultiLine").Enabled)
        menu.Close()
    End Sub

    ' C8: 線幅 (fSCset's frame width dialog) with a lone "." typed: leaving the box for ＯＫ keeps the focus in it, and
    ' キャンセル still takes the focus and closes the dialog, whose Control box is hidden.
    <Fact>
    Public Sub CardDesigner_BorderWidthWithALoneDotCanBeCancelled()
        Dim d As New dSCBorderWidth
        d.Show()
        Application.DoEvents()
        d.textBorderWidth.Focus()
        d.textBorderWidth.Text = "."
        d.buttonOK.Focus()
        Application.DoEvents()
        Assert.True(d.textBorderWidth.Focused)
        Assert.True(d.buttonCancel.Focus())
        d.buttonCancel.PerformClick()
        Application.DoEvents()
        Assert.True(d.IsDisposed)
    End Sub

    ' C8: 複数行 with letters pasted into 折り返し桁数 (the key filter sees typed keys only): ＯＫ asks for the digits and
    ' the dialog stays open.
    <Fact>
    Public Sub CardDesigner_MultiLineWithPastedLettersAsksForTheDigits()
        Dim d As New dSCMultiLine
        d.Show()
        Application.DoEvents()
        d.textDigit.Text = "abc"
        d.textLines.Text = "3"
        d.buttonOK.PerformClick()
        Assert.Equal({"桁数を入力してください。"}, Boxes.Texts)
        Assert.False(d.IsDisposed)
    End Sub

    ' C8: F5:タブ順 with a field dragged onto the empty space below the last row puts that field last.
    <Fact>
    Public Sub CardDesigner_TabOrderDropBelowTheLastRowPutsTheFieldLast()
        Dim cont As ShapeContainer = Nothing
        Open(cont)
        Dim d As New dSCTabOrder
        d.Show()
        Application.DoEvents()
        Dim g = CType(d.Controls("dgvTabOrder"), DataGridView), name = CStr(g.Rows(1).Cells(0).Value)
        Dim r = g.GetCellDisplayRectangle(0, 1, False)
        Raise(g, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, r.X + 5, r.Y + 5, 0))
        Dim p = g.PointToScreen(New Drawing.Point(r.X + 5, g.ClientSize.Height - 5))
        Raise(g, "OnDragDrop", New DragEventArgs(Nothing, 0, p.X, p.Y, DragDropEffects.Move, DragDropEffects.Move))
        Assert.Equal(name, CStr(g.Rows(g.RowCount - 1).Cells(0).Value))
    End Sub

    ' C8: F3:明細設定's grid window offers the lookup of a detail field set to 荷参 in its right-click menu.
    <Fact>
    Public Sub CardDesigner_GridWindowOffersThePackageLookup()
        TestData.LinesField()
        basOledb.PF_EXECUTENONQUERY("Update SMMask Set F_Setting = '荷参001005W100I001' Where F_No = 5", 0, False)
        Assert.True(basMask.PF_SETMDBCHANGE(TestData.MdbName))
        Dim items As String() = Nothing
        TestData.OnDialog(Of dSCMultiple)(Sub(d)
                                              items = d.popMenu.Items.Cast(Of ToolStripItem)().Select(Function(x) x.Text).ToArray()
                                              d.Close()
                                          End Sub)
        Dim cont As ShapeContainer = Nothing
        Open(cont)
        TestData.Click("GridSet")
        Assert.Contains("荷参設定(品名)", items)
    End Sub

    ' C8: a field saved far down the sheet (past 500 mm) and then moved 1 mm more by a key keeps the move when
    ' F12:閉じる ends the designer, as a move higher up does.
    <Fact>
    Public Sub CardDesigner_KeyMoveFarDownIsSavedOnClose()
        BasConst.PD_SYORI.sDispMenu = "MM0301"
        BasConst.PD_DATAFOLDER_CHECK = True
        Dim cont As ShapeContainer = Nothing
        Dim s = Open(cont)
        Dim top As Single = BasConst.PD_CARD_CONTROL(CInt(s.Tag)).sCTLTOP
        Press(cont, s)
        For i = 1 To 50
            Raise(cont, "OnPreviewKeyDown", New PreviewKeyDownEventArgs(Keys.Down Or Keys.Control))
        Next
        TestData.Click("Save")
        Press(cont, s)
        Raise(cont, "OnPreviewKeyDown", New PreviewKeyDownEventArgs(Keys.Down))
        Raise(cont, "OnKeyUp", New KeyEventArgs(Keys.Down))
        TestData.Click("Close")
        Dim saved = basOledb.PF_EXECUTESCALAR("Select CtlTop From SMCARDFORM Where CtlType = 1 And CtlText = '氏名'", 0, False)
        Assert.Equal(top + 501, CSng(saved), 3)
    End Sub

    ' C8: F8:削除 on a selected field takes its frame and the move box laid over it off the sheet.
    <Fact>
    Public Sub CardDesigner_DeletedFieldLeavesNoMoveBox()
        Dim cont As ShapeContainer = Nothing
        Dim s = Open(cont)
        Press(cont, s)
        Dim sheet = Application.OpenForms.OfType(Of fSCset)().Single().picBox.Controls(0)
        Assert.NotNull(sheet.Controls("Move" & s.Name))
        TestData.Click("Delete")
        Assert.DoesNotContain(s, cont.Shapes.OfType(Of RectangleShape)())
        Assert.Null(sheet.Controls("Move" & s.Name))
    End Sub

    ' C8: a detail field (明細) whose setting is an outside-table lookup (外参) gets its 外参設定 item in the designer's
    ' menu, as a 参照 field gets 参照設定.
    <Fact>
    Public Sub CardDesigner_MenuOffersOutsideLookupOfDetailField()
        TestData.LinesField()
        basOledb.PF_EXECUTENONQUERY("Update SMMask Set F_Setting = '外参得意先' Where F_No = 5", 0, False)
        Assert.True(basMask.PF_SETMDBCHANGE(TestData.MdbName))
        Dim cont As ShapeContainer = Nothing
        Open(cont)
        Dim fr = Application.OpenForms.OfType(Of fSCset)().Single()
        Dim menu = CType(fr.GetType().GetProperty("popMenu", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(fr), ContextMenuStrip)
        Assert.Equal("外参設定(品名)", menu.Items("Grid_Reference5")?.Text)
    End Sub

End Class
