Imports System.Reflection
Imports System.Text
Imports System.Xml.Linq
Imports ClosedXML.Excel
Imports SyreVex

' The jobs of the progress dialog dRProgres that issue 13 gives it, each set up as its caller sets it and run by
' showing the dialog, on the database of TestData.
Public Class ProgresTests
    Implements IDisposable

    Private ReadOnly Dir As String = TestData.OpenNew()
    Private ReadOnly Boxes As New Answerer

    Public Sub Dispose() Implements IDisposable.Dispose
        Boxes.Dispose()
    End Sub

    Private Function Run(dr As dRProgres) As Integer
        dr.CustomOwnerForm = New Form
        Activates(dr)
        dr.ShowDialog()
        Assert.Empty(Boxes.Texts)
        Return dr.CustomSet
    End Function

    ' Xvfb has no window manager, so no window is activated; the dialog gets the Activated event that starts some
    ' of its jobs once it is shown, as a window manager gives it.
    Private Sub Activates(dr As dRProgres)
        AddHandler dr.Shown, Sub() GetType(Form).GetMethod("OnActivated", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(dr, {EventArgs.Empty})
    End Sub

    ' The grid of FRComboData / FRReferenceData as their Load makes it from TorbenorRun.xml.
    Private Function Grid(form As String) As DataGridView
        Dim dgv As New DataGridView
        For Each f In XDocument.Load(BasConst.PD_SYSTEM_SETTING.sRunMessageXML).Root.Element(form).Element("DataGridView").Elements("Field")
            dgv.Columns.Add(New DataGridViewTextBoxColumn With {.Name = f.Element("Name").Value, .HeaderText = f.Element("Text").Value,
                            .DataPropertyName = f.Element("Mapping").Value, .Visible = f.Element("Digit").Value <> "0"})
        Next
        Return dgv
    End Function

    ' A table filled by the program's Access stand-in (its OleDbDataAdapter, whose name System.Data has too).
    Private Function Table(sql As String, con As Object) As DataTable
        Dim dt As New DataTable
        Activator.CreateInstance(GetType(BasConst).Assembly.GetType("System.Data.OleDb.OleDbDataAdapter"), sql, con).Fill(dt)
        Return dt
    End Function

    ' MS6601 FRBackup "Run" / FMMain's backup at exit.
    <Fact>
    Public Sub Backup_CopiesTheDataFilesIntoADatedFolderAndKeepsTheNewestGenerations()
        Dim bk As String = Path.Combine(Path.GetTempPath(), "syrevex-bk-" & Guid.NewGuid.ToString("N")) & "/"
        Directory.CreateDirectory(bk & "バックアップ20000101")
        Directory.CreateDirectory(bk & "バックアップ20000102")
        Assert.Equal(0, Run(New dRProgres With {.CustomFolder = bk, .CustomCount = 2, .CustomSyori = "Backup"}))
        Assert.Equal({"バックアップ20000102", "バックアップ" & Now.ToString("yyyyMMdd")},
                     Directory.GetDirectories(bk).Select(Function(d) Path.GetFileName(d)).OrderBy(Function(d) d).ToArray())
        For Each f In {TestData.MdbName & ".mdb", "_hojyo.mdb", "_MaskList.Ap"}
            Assert.Equal(File.ReadAllBytes(Dir & f), File.ReadAllBytes(bk & "バックアップ" & Now.ToString("yyyyMMdd") & "/" & f))
        Next
        Directory.Delete(bk, True)
    End Sub

    ' Drdatareadwrite "Run" with the Excel file type (MS0401, the master).
    <Fact>
    Public Sub ExcelOutput_WritesTheHeaderAndTheRecords()
        BasConst.PD_SYORI.sMenuRet = "MS0401"
        BasConst.PD_DATATABLE_DATA = Table("Select * From DMData Order By D_No", BasConst.PD_connection_DATA)
        Dim fields As New DataTable
        For Each c In {"OrderNo", "FDsp", "FName", "FType", "FLine"}
            fields.Columns.Add(c, If(c = "FDsp" OrElse c = "FName" OrElse c = "FType", GetType(String), GetType(Integer)))
        Next
        fields.Rows.Add(1, "データ№", "D_No", "数値", 0)
        fields.Rows.Add(2, "氏名", "F003", "文字", 0)
        fields.Rows.Add(3, "郵便番号", "F001", "文字", 0)
        Assert.Equal(0, Run(New dRProgres With {.CustomSyori = "ExcelOutput", .CustomSetFileName = Dir & "出力.xlsx",
                                                .CustomSetSheetName = "Sheet1$", .CustomDatatable = fields}))
        Using wb As New XLWorkbook(Dir & "出力.xlsx")
            Dim ws = wb.Worksheet("Sheet1")
            Assert.Equal({"データ№", "氏名", "郵便番号"}, Enumerable.Range(1, 3).Select(Function(c) ws.Cell(1, c).GetText()).ToArray())
            Assert.Equal(4, ws.LastRowUsed().RowNumber())
            Assert.Equal(1.0, ws.Cell(2, 1).GetDouble())
            Assert.Equal("山田太郎", ws.Cell(2, 2).GetText())
            Assert.Equal("460-0001", ws.Cell(4, 3).GetText())
        End Using
    End Sub

    ' FRComboData (MS6101) and FRReferenceData (MS6201) "DataOutput", then "DataInput" of that file into an emptied list.
    <Theory>
    <InlineData("MS6101", "選択.csv")>
    <InlineData("MS6101", "選択.xlsx")>
    <InlineData("MS6201", "参照.txt")>
    <InlineData("MS6201", "参照.xls")>
    Public Sub ListData_SurvivesAnExportAndAnImport(menu As String, file As String)
        Dim combo As Boolean = menu = "MS6101"
        Dim list As DataTable = Table("Select * From " & If(combo, "SHFDropList", "SHFDataList") & " Where ListNo = 1", BasConst.PDCONNECTION_HOJYO)
        If combo Then
            list.Rows.Add(Nothing, 1, "県名", 1, "東京都")
            list.Rows.Add(Nothing, 1, "県名", 2, "大阪府, 北区")
        Else
            list.Rows.Add(Nothing, 1, "県名", "13", "0130", "東京都")
            list.Rows.Add(Nothing, 1, "県名", "27", Nothing, "大阪府")
        End If
        Dim type As Byte = If(file.EndsWith(".csv"), 0, If(file.EndsWith(".txt"), 1, 2))
        Dim excel As Boolean = type = 2
        Assert.Equal(0, Run(New dRProgres With {.CustomMenuRet = menu, .CustomSyori = If(excel, "ExcelOutput", "TextOutput"),
                                                .CustomSetFileType = type, .CustomSetFileName = Dir & file, .CustomSetSheetName = "県名",
                                                .CustomBunruiNo = 1, .CustomBunruiTitle = "県名", .CustomDatatable = list,
                                                .CS_DGV = Grid(If(combo, "FRComboData", "FRReferenceData"))}))
        Dim back As DataTable = list.Clone()
        Assert.Equal(0, Run(New dRProgres With {.CustomMenuRet = menu, .CustomSyori = If(excel, "ExcelInput", "TextInput"),
                                                .CustomSetFileType = type, .CustomSetFileName = Dir & file, .CustomSetSheetName = "県名",
                                                .CustomBunruiNo = 1, .CustomBunruiTitle = "県名", .CustomDatatable = back}))
        Assert.Equal(list.Rows.Cast(Of DataRow).Select(Function(r) String.Join("|", r.ItemArray.Skip(1))),
                     back.Rows.Cast(Of DataRow).Select(Function(r) String.Join("|", r.ItemArray.Skip(1))))
    End Sub

    ' FRReserve "AllSum": SMKeisan's formulas over the reserve's rows (住所1, F002, holds a number here).
    <Fact>
    Public Sub AllSum_FillsTheFormulaFieldsOfTheReserve()
        Dim selection As New DataTable
        BasConst.PD_DATATABLE_DATA = selection
        BasConst.PD_DATATABLE_RESERVE = Table("Select * From DMData Order By D_No", BasConst.PD_connection_DATA)
        BasConst.PD_DATATABLE_RESERVE.Rows(0)("F002") = "12"
        BasConst.PD_DATATABLE_RESERVE.Rows(1)("F002") = "2.5"
        Dim keisan As New DataTable
        keisan.Columns.Add("Siki") : keisan.Columns.Add("Keka")
        keisan.Rows.Add("[002]*3", "=[004]")
        Assert.Equal(0, Run(New dRProgres With {.CustomSyori = "AllSum", .CustomDatatable = keisan}))
        Assert.Equal({"36", "8"}, BasConst.PD_DATATABLE_RESERVE.Rows.Cast(Of DataRow).Take(2).Select(Function(r) r("F004").ToString()).ToArray())
        Assert.Same(selection, BasConst.PD_DATATABLE_DATA)
    End Sub

    ' FRSelectBox "ReCalcu" with detail lines: a formula whose target is a line field (品名, F005) is stored in each
    ' line of the record.
    <Fact>
    Public Sub ReCalcu_StoresALineFieldResultInTheDetailLines()
        basOledb.PF_EXECUTENONQUERY("Create Table DMDataLines (AutoNo INTEGER IDENTITY(1,1) PRIMARY KEY, D_No INTEGER, L_No INTEGER, F005 NVARCHAR(20) NULL)", 0, False)
        basOledb.PF_EXECUTENONQUERY("Insert Into DMDataLines (D_No, L_No, F005) Values (1, 1, 'a')", 0, False)
        basOledb.PF_EXECUTENONQUERY("Insert Into DMDataLines (D_No, L_No, F005) Values (1, 2, 'b')", 0, False)
        ' Lines on, with F005 a line field, as PF_SETMDBCHANGE sets them for such a database.
        BasConst.PD_SYSTEM_SETTING.sLinesCheck = True
        BasConst.PD_MASKLIST_LINE = "F005"
        BasConst.PD_DATATABLE_DATA = Table("Select * From DMData Order By D_No", BasConst.PD_connection_DATA)
        Dim keisan As New DataTable
        keisan.Columns.Add("Siki") : keisan.Columns.Add("Keka")
        keisan.Rows.Add("文[003]", "=[005]")
        Assert.Equal(0, Run(New dRProgres With {.CustomSyori = "ReCalcu", .CustomDatatable = keisan}))
        Assert.Equal({"山田太郎", "山田太郎"}, Table("Select F005 From DMDataLines Where D_No = 1 Order By L_No", BasConst.PD_connection_DATA).Rows.Cast(Of DataRow).Select(Function(r) r("F005").ToString()).ToArray())
    End Sub

    ' The drop job's Excel rows (Sdropexceldowork, given the sheet's data rows and the field table of dRDropFieldSet):
    ' each row goes to WInport with its D_No; with blank lines skipped (システム設定), a blank row between them takes none.
    <Theory>
    <InlineData(False)>
    <InlineData(True)>
    Public Sub DropExcelDoWork_WritesTheRowsToWInport(blankLine As Boolean)
        BasConst.PD_SYSTEM_SETTING.sBlankLine = blankLine
        basOledb.PF_EXECUTENONQUERY("Drop Table WInport", 1, False)
        basOledb.PF_EXECUTENONQUERY("Drop Table WInportMAXDIGIT", 1, False)
        Dim sheet As New DataTable
        For Each c In {"A", "B", "C"} : sheet.Columns.Add(c) : Next
        sheet.Rows.Add("100-0001", "東京都千代田区千代田1-1", "山田太郎")
        If blankLine Then sheet.Rows.Add("", "", "")
        sheet.Rows.Add("530-0001", "大阪府大阪市北区梅田1-1", "鈴木花子")
        Dim fields As DataTable = TestData.FieldTable()
        Dim dr As New dRProgres With {.CustomSyori = "DropNew", .CustomDatatable = fields}
        GetType(dRProgres).GetMethod("Sdropexceldowork", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(dr, {New Progress(Of Integer), Threading.CancellationToken.None, 1, sheet, fields})
        Assert.Equal({"1|100-0001|東京都千代田区千代田1-1|山田太郎", "2|530-0001|大阪府大阪市北区梅田1-1|鈴木花子"},
                     Table("Select D_No, F001, F002, F003 From WInport Order By D_No", BasConst.PD_connection_WORK).Rows.Cast(Of DataRow).Select(Function(r) String.Join("|", r.ItemArray)).ToArray())
    End Sub

    ' DrDataCleanResult "DataOutput" to a CSV file: the rows under the columns shown on the result screen.
    <Fact>
    Public Sub DataCleanOutput_WritesTheShownColumnsAsCsv()
        Dim owner As New Form
        Dim dgv As New DataGridView With {.Name = "DgvData"}
        dgv.Columns.Add(New DataGridViewTextBoxColumn With {.HeaderText = "コメント", .DataPropertyName = "COMMENT"})
        dgv.Columns.Add(New DataGridViewTextBoxColumn With {.HeaderText = "W_No", .DataPropertyName = "W_No", .Visible = False})
        dgv.Columns.Add(New DataGridViewTextBoxColumn With {.HeaderText = "氏名", .DataPropertyName = "F003"})
        owner.Controls.Add(dgv)
        BasConst.PD_DATATABLE_DATACLEAN = New DataTable
        For Each c In {"COMMENT", "W_No", "F003"} : BasConst.PD_DATATABLE_DATACLEAN.Columns.Add(c) : Next
        BasConst.PD_DATATABLE_DATACLEAN.Rows.Add("重複", "1", "山田太郎")
        BasConst.PD_DATATABLE_DATACLEAN.Rows.Add("外字", "2", "鈴木花子")
        Using dr As New dRProgres With {.CustomOwnerForm = owner, .CustomSetFileName = Dir & "結果.csv", .CustomSyori = "DataCleanOutput"}
            Activates(dr)
            dr.ShowDialog()
            Assert.Equal(0, dr.CustomSet)
        End Using
        Assert.Empty(Boxes.Texts)
        Assert.Equal({"コメント,氏名", """重複"",""山田太郎""", """外字"",""鈴木花子"""},
                     File.ReadAllLines(Dir & "結果.csv", Encoding.GetEncoding("Shift_JIS")))
    End Sub

    ' DrDataClean "Run" on the master (MS0401) with 郵便番号と住所の照合 (郵便番号, 住所1) and 郵便番号推測: a record whose
    ' postal code the dictionary lacks gets the code of its address, one without its prefecture too, whether or not
    ' 大字・字 are dropped.
    <Theory>
    <InlineData(False)>
    <InlineData(True)>
    Public Sub DataClean_GuessesThePostalCodeOfTheAddress(azaRemove As Boolean)
        BasConst.PD_SYORI.sMenuRet = "MS0401"
        basOledb.PF_EXECUTENONQUERY("Update DMData Set F001 = '100-9999', F002 = '千代田区千代田1-1' Where D_No = 1", 0, False)
        BasConst.PDCOMMAND_POST.CommandText = "Insert Into YBNO_ALL (YBNO, ADR1, ADR2, ADR3, Fadr) Values ('1000001', '東京都', '千代田区', '千代田', '千代田区千代田')"
        BasConst.PDCOMMAND_POST.Connection.Open()
        BasConst.PDCOMMAND_POST.ExecuteNonQuery()
        BasConst.PDCOMMAND_POST.Connection.Close()
        Assert.Equal(0, Run(New dRProgres With {.CustomSyori = "DataClean", .CustomDataCleanMailFile = True, .CustomDataCleanYBNOSUPPORT = True,
                                                .CustomDataCleanAzaRemove = azaRemove, .CustomDataCleanFieldsMailFile = "[F001],[F002]"}))
        Assert.Equal("100-0001", Table("Select RAKUSOPOST From DWDataDATACLEAN Where D_No = 1", BasConst.PD_connection_WORK).Rows(0)(0).ToString())
    End Sub

    ' dRDataReadWrite "Run" of a CSV file with a header into the master (MS0401): a number written with a thousands
    ' separator is stored as that number.
    <Fact>
    Public Sub TextInput_StoresANumberWithAThousandsSeparator()
        BasConst.PD_SYORI.sMenuRet = "MS0401"
        basOledb.PF_EXECUTENONQUERY("Alter Table DMData Add Column F005 FLOAT NULL", 0, False)
        File.WriteAllText(Dir & "入力.csv", "氏名,金額" & vbCrLf & "高橋次郎,""1,500""" & vbCrLf, Encoding.GetEncoding("Shift_JIS"))
        Dim fields As New DataTable
        For Each c In {"OrderNo", "FDsp", "FName", "FType", "FLine", "FLeng"}
            fields.Columns.Add(c, If(c = "FDsp" OrElse c = "FName" OrElse c = "FType", GetType(String), GetType(Integer)))
        Next
        fields.Rows.Add(1, "氏名", "F003", "文字列", 0, 10)
        fields.Rows.Add(2, "金額", "F005", "数値", 0, 10)
        Assert.Equal(0, Run(New dRProgres With {.CustomSyori = "TextInput", .CustomHeaderCheck = True, .CustomSetFileName = Dir & "入力.csv",
                                                .CustomKugiriMoji = ",", .CustomQuotation = """", .CustomEncode = "Shift_JIS",
                                                .CustomDNoCheck = True, .CustomDatatable = fields}))
        Assert.Equal("1500", basOledb.PF_EXECUTESCALAR("Select F005 From DMData Where F003 = '高橋次郎'", 0, False).ToString())
    End Sub

    ' FRReserve "AllSum": a result of 1E+15 or more, which the evaluator writes with an exponent, is stored as that number.
    <Fact>
    Public Sub AllSum_StoresALargeResultAsItIs()
        BasConst.PD_DATATABLE_RESERVE = Table("Select * From DMData Order By D_No", BasConst.PD_connection_DATA)
        BasConst.PD_DATATABLE_RESERVE.Rows(0)("F002") = "1000000000000000"
        Dim keisan As New DataTable
        keisan.Columns.Add("Siki") : keisan.Columns.Add("Keka")
        keisan.Rows.Add("[002]*1.5", "=[004]")
        Assert.Equal(0, Run(New dRProgres With {.CustomSyori = "AllSum", .CustomDatatable = keisan}))
        Assert.Equal(1.5E+15, CDbl(BasConst.PD_DATATABLE_RESERVE.Rows(0)("F004")))
    End Sub

    ' データ連携 of every record (dRDataLinkage 実行: dRProgres "Linkage", all records) with the output 上書き: the file
    ' is replaced by this output, the header and then one line for each record.
    <Fact>
    Public Sub LinkageAll_OverwritesTheFileWithEveryRecord()
        File.WriteAllText(Dir & "出荷.csv", "前回" & vbCrLf)
        basOledb.PF_EXECUTENONQUERY("Insert Into SWDataLinkage (LinkageNo, LinkageName, LinkagePath, LinkageTimeStamp, LinkageType, LinkageFieldDelimiter, LinkageTextDelimiter, LinkageHeader, LinkageWriting, LinkageCode) Values (1, '出荷', '" & Dir & "出荷.csv', 0, 1, 0, 0, 1, 1, 0)", 0, False)
        basOledb.PF_EXECUTENONQUERY("Insert Into SWDataLinkageField (LinkageNo, LinkageOrder, LinkageField, LinkageDigit, LinkageType, LinkageValue) Values (1, 1, 'お届け先', 20, 2, '[003]')", 0, False)
        BasConst.PD_DATATABLE_PRINT = Table("Select * From DMData Order By D_No", BasConst.PD_connection_DATA)
        Run(New dRProgres With {.CustomSyori = "Linkage", .CsLinkageSetting = 1, .CsLinkageAll = True})
        Assert.Equal({"""お届け先""", """山田太郎""", """鈴木花子""", """佐藤一郎"""}, File.ReadAllLines(Dir & "出荷.csv", Encoding.GetEncoding("Shift_JIS")))
    End Sub

End Class
