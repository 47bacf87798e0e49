Imports System.Reflection
Imports Microsoft.VisualBasic.PowerPacks
Imports SyreVex
Imports SyreVex.basOledb

' M24 区分作業: the section run of DrSection (区分実行 → dRProgres "Section" → the DrSection/Source statements of
' TorbenorRun.xml), opened from the selection screen's SectionWork item on a data folder of TestData; message boxes
' answered with their first button.
Public Class SectionTests
    Implements IDisposable

    Private Shared ReadOnly Forms As SyreVex.My.MyProject.MyForms = SyreVex.My.MyProject.Forms
    Private ReadOnly Boxes As New Answerer
    Private ReadOnly Dir As String = TestData.OpenNew()
    Private ReadOnly Fr As FRSelectBox

    ' The selection screen (MS0201) with the whole database selected.
    Public Sub New()
        TestData.ShowMain(menuStart:=False)
        BasConst.PD_SYORI.sDispMenu = "MM0101"
        BasConst.PD_DATATABLE_SECTIONSET = Nothing      ' no run of an earlier test applied, as at a start
        Fr = TestData.SelectAll()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Boxes.Dispose()
        For Each f In Application.OpenForms.Cast(Of Form)().ToArray()
            f.Dispose()
        Next
    End Sub

    Private Shared Function Work(sql As String) As String
        Return PF_EXECUTESCALAR(sql, 1, False)
    End Function

    ' 区分作業 opened from the strip, the dialog's hand set once it is the active window (its start shows a message
    ' first), 区分実行 pressed; whether the dialog offers its prints after the run.
    Private Function Run(hand As Action(Of DrSection)) As Boolean
        Dim printable As Boolean
        Dim tm As New Timer With {.Interval = 150}
        AddHandler tm.Tick, Sub()
                                Dim d = TryCast(Form.ActiveForm, DrSection)
                                If d Is Nothing Then Return
                                tm.Dispose()
                                hand(d)
                                d.buttonSectionRun.PerformClick()
                                printable = d.buttonSectionList.Enabled AndAlso d.buttonSectionTally.Enabled
                                d.buttonClose.PerformClick()
                            End Sub
        tm.Start()
        TestData.Click("SectionWork")
        Return printable
    End Function

    ' Post (郵便), digits 5, 3, 2, one piece a section: each record is a 5-digit section, numbered in postcode order;
    ' the grid carries the section columns and DWData the print order, and the print buttons are enabled.
    <Fact>
    Public Sub SectionRun_NumbersTheSelectionBySection()
        Assert.True(Run(Sub(d) d.textNumOfKuwake.Text = "1"))
        Assert.Equal("1:10000:1:1:1,2:46000:1:2:2,3:53000:1:3:3",
                     Work("Select Group_Concat(KuwakeNo & ':' & MailNo & ':' & Pages & ':' & PageStart & ':' & PageEnd) From (Select * From MailTotal Order By KuwakeNo)"))
        Assert.Equal("1:1,2:3,3:2", Work("Select Group_Concat(D_No & ':' & PrintNo) From (Select * From DWData Order By D_No)"))
        Assert.Equal({"10000", "46000", "53000"}, Fr.dgvSelect.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells("KuwakeKubun").Value)))
        Assert.Equal({"区番号のテーブルがありません。郵便辞書を更新してください。", "処理を実行しますか？", "処理が完了しました。"}, Boxes.Texts)
    End Sub

    ' 区分枚数 cleared or not a number runs with the box's default 10 (it was put into the Int32 column as it was, which
    ' threw out of 区分実行): no prefix has 10 records, so every record is 雑, and 10 is kept for the next run.
    <Theory, InlineData(""), InlineData("a")>
    Public Sub SectionRun_WithTheCountClearedOrNotANumber_RunsWithTen(count As String)
        Assert.True(Run(Sub(d) d.textNumOfKuwake.Text = count))
        Assert.Equal({"雑", "雑", "雑"}, Fr.dgvSelect.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells("KuwakeKubun").Value)))
        Assert.Equal(10, BasConst.PD_DATATABLE_SECTIONSET.Rows(0)("SectionNumOfKuwake"))
        Assert.Equal("処理が完了しました。", Boxes.Texts.Last())
    End Sub

    ' No digit checked gives the program's message and runs nothing.
    <Fact>
    Public Sub SectionRun_WantsADigit()
        Assert.False(Run(Sub(d)
                             d.check5.Checked = False
                             d.check3.Checked = False
                             d.check2.Checked = False
                         End Sub))
        Assert.Equal("項目を選択してください。", Boxes.Texts.Last())
        Assert.False(PF_TABLEEXISTS("MailData", 1, Nothing, False))
    End Sub

    ' The levels, finest first: a prefix forms a section only with 区分枚数 records not placed at a finer level, a
    ' 5-digit prefix ending in a move number (MailSectionMove '00') goes on to 3 digits, and what no level places,
    ' like a record without a postcode (which the run warns of first), is 雑.
    <Fact>
    Public Sub SectionRun_PlacesRecordsAtTheFinestLevelThatHasEnough()
        For Each p In {"100-0001", "460-0002", Nothing, "100-0002"}
            PF_EXECUTENONQUERY("Insert Into DWData (D_No, F001) Select Max(D_No) + 1, " & If(p Is Nothing, "Null", "'" & p & "'") & " From DWData", 1, False)
        Next
        Assert.True(Run(Sub(d)
                            d.check7.Checked = True
                            d.textNumOfKuwake.Text = "2"
                            d.checkMove.Checked = True
                        End Sub))
        Assert.Equal("1000001:1,4,460:3,5,雑:6,7,2",
                     Work("Select Group_Concat(KuwakeKubun & ':' & D) From (Select KuwakeKubun, Group_Concat(Mail_D_No) As D From (Select * From MailData Order By PrintNo) Group By KuwakeKubun Order By Min(KuwakeNo))"))
        Assert.Contains("郵便番号が正しくないデータが1件あります。（）", Boxes.Texts)
    End Sub

    ' 割付 layout edit (dRSectionWarifuEdit): a centred text field with a fixed letter gap (ImgPich 5 mm, "AB", 10 mm)
    ' in a 40 mm field at 20 mm is drawn with half the 30 mm slack before it, its ink starting near 35 mm.
    <Fact>
    Public Sub WarifuEdit_CentresTextWithALetterGap()
        Using f As New dRSectionWarifuEdit
            f.Show()
            Application.DoEvents()
            Dim fld = Function(n As String) GetType(dRSectionWarifuEdit).GetField(n, BindingFlags.NonPublic Or BindingFlags.Instance)
            Dim items = CType(fld("S_PRINTIMAGE").GetValue(f), BasConst.PC_PRINTIMAGE_CONTEXT())
            With items(0)
                .sDATATYPE = 0 : .sTEXT = "AB" : .sLENG = 2 : .sALIGNMENT = 2 : .sCHARGAP = 5 : .sSCALING = 100 : .sANGLE = 0
                .sRECTLEFT = 20 : .sRECTTOP = 10 : .sRECTWIDTH = 40 : .sRECTHEIGHT = 8
                .sFONT = New Drawing.Font("ＭＳ ゴシック", 12) : .sFONTCOLOR = Drawing.Color.Black
            End With
            Dim shapes = CType(fld("S_SHAPECONTAINER").GetValue(f), ShapeContainer).Shapes
            shapes.Clear()
            shapes.Add(New RectangleShape With {.Tag = 0, .Width = CInt(40 / BasConst.PD_PIXELSMM_X), .Height = CInt(8 / BasConst.PD_PIXELSMM_Y)})
            GetType(dRSectionWarifuEdit).GetMethod("S_RET_PICPRINT", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, Nothing)
            Dim img = CType(f.picCps.Image, Drawing.Bitmap)
            Dim ink = Enumerable.Range(0, img.Width).First(Function(x) Enumerable.Range(0, img.Height).Any(Function(y) img.GetPixel(x, y).A > 0 AndAlso img.GetPixel(x, y).R < 128))
            Assert.InRange(ink * BasConst.PD_PIXELSMM_X, 34.0, 37.0)
        End Using
    End Sub

End Class
