Imports System.Reflection
Imports SyreVex
Imports SyreVex.basOledb

' The Access SQL of the program's own jobs as Access runs it (the Access stand-in translates it for SQLite), on a data
' folder of TestData: the users' formulas of MS8301 through basKeisan.PF_EVAL, and the slip-form list after the drop job.
Public Class JetTests
    Implements IDisposable

    Private Shared ReadOnly Forms As SyreVex.My.MyProject.MyForms = SyreVex.My.MyProject.Forms
    Private ReadOnly Dir As String = TestData.OpenNew()
    Private ReadOnly Boxes As New Answerer

    Public Sub New()
        ' The main window as after the start, without its start and exit handlers (TestData's setup did the start).
        TestData.ShowMain()
        BasConst.PD_SYORI.sDispMenu = "MM0301"
        BasConst.PD_DATAFOLDER_CHECK = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Boxes.Dispose()
        TestData.CloseAll()
    End Sub

    ' A formula of MS8301 as PF_FORM_CALCUl hands it on (field values put in, text in double quotes), with the value
    ' Access gives for it.
    <Fact>
    Public Sub Formula_EvaluatesAsAccessDoes()
        Dim cases = {
            "12*980=11760", "1200--300=1500", "Int(1980*1.1)=2178", "10/4=2.5", "10\3=3", "2^10=1024", "17 Mod 5=2",
            "IIf(12>=10,""大口"",""通常"")=大口", "IIf(""abc""=""ABC"",""同じ"",""違う"")=同じ",
            "Left(""東京都千代田区"",3)=東京都", "Mid(""東京都千代田区"",4,3)=千代田", "Len(""東京都千代田区"")=7",
            "InStr(""100-0001"",""-"")=4", "Replace(""100-0001"",""-"","""")=1000001",
            "Format(1234567,""#,##0"")=1,234,567", "Format(5,""000"")=005", "Format(1234.5,""Standard"")=1,234.50",
            """山田太郎"" & ""様""=山田太郎様", """山田太郎"" + ""様""=山田太郎様", "CInt(""12"")+1=13", "CStr(12) & ""個""=12個",
            "Format(#2024/01/31#+1,""yyyy/mm/dd"")=2024/02/01", "Format(DateAdd(""m"",1,#2024/01/31#),""yyyy年m月d日"")=2024年2月29日",
            "#2024/03/01#-#2024/02/01#=29", "Year(#2024/01/05#) & ""年""=2024年", "#2024/01/05# & ""発送""=2024/01/05発送", "1.5*2 & ""個""=3個", "Weekday(#2024/01/05#)=6"}
        Dim wrong As New List(Of String)
        For Each c In cases
            Dim k = c.LastIndexOf("="c)
            Dim got = basKeisan.PF_EVAL(c.Substring(0, k))
            If got <> c.Substring(k + 1) Then wrong.Add(c.Substring(0, k) & " → " & got)
        Next
        Assert.Empty(wrong)
    End Sub

    ' C2: in the slip-form list (MS8101) of a database the drop job made, copy (F3 変更/複写) makes form 2 of form 1 with
    ' its printer and items; the list reads it back, the new form shown (Invisible No, as Jet's Yes/No holds).
    <Fact>
    Public Sub PrintFormList_CopiesAFormAfterTheDrop()
        BasConst.PD_SYORI.sMenuRet = "MS8101"
        Dim fr As New fSPset
        fr.Show()
        Application.DoEvents()
        Dim grid = fr.Controls.OfType(Of DataGridView)().First()
        Assert.Equal("伝票", CStr(grid.Rows(0).Cells(1).Value))
        grid.CurrentCell = grid.Rows(0).Cells(0)
        Dim answer As New Timer With {.Interval = 100}
        AddHandler answer.Tick, Sub()
                                    For Each d In Application.OpenForms.OfType(Of dSPrintFormCopy)().ToArray()
                                        d.textFormNo.Text = "2"
                                        d.textFormName.Text = "伝票控え"
                                        d.buttonCopy.PerformClick()
                                    Next
                                End Sub
        answer.Start()
        Try
            fr.GetType().GetMethod("S_FUNCTION_RET", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(fr, {"ChangeCopy"})
        Finally
            answer.Dispose()
        End Try
        Assert.Equal(2, grid.Rows.Count)
        Assert.Equal("伝票控え", CStr(grid.Rows(1).Cells(1).Value))
        Assert.Equal("する", CStr(grid.Rows(1).Cells("Invisible").Value))
        Assert.Equal("PDF", CStr(PF_EXECUTESCALAR("Select PrinterName From PPPrinter Where PFormNo = 2", 0, False)))
        Assert.Equal(PF_EXECUTESCALAR("Select Count(*) & '/' & Max(ImgText) From PPImg00001", 0, False), PF_EXECUTESCALAR("Select Count(*) & '/' & Max(ImgText) From PPImg00002", 0, False))
    End Sub

End Class
