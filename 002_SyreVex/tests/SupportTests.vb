Imports System.Reflection
Imports System.Text
Imports SyreVex
Imports SyreVex.basOledb

' The support-menu jobs (MM0201, U1–U11 of the jobs survey): each screen opened as FMMenu.SMenuRet opens it, on a data
' folder of TestData, and run through its own dispatcher with the tag of its function strip; message boxes answered
' with their first button, file and folder dialogs with the file or folder the test gives. U10 (contact) and U11 (manual)
' run only inside FMMenu.SMenuRet, whose licence check ends a process started without /evs: their tests give the process
' the trial switch /evs, as start.sh /evs does.
Public Class SupportTests
    Implements IDisposable

    Private Shared ReadOnly Forms As SyreVex.My.MyProject.MyForms = SyreVex.My.MyProject.Forms
    Private ReadOnly Dir As String = TestData.OpenNew()
    Private ReadOnly Boxes As New Answerer
    Private ReadOnly Pick As New Timer With {.Interval = 100}
    Private Picked As String

    Public Sub New()
        ' The main window as the program has it after its start (whose handlers TestData's setup stands for).
        TestData.ShowMain()
        ' A file or folder dialog gets the path in Picked and its OK (Mono's dialog form: CommonDialog+DialogForm).
        AddHandler Pick.Tick, Sub()
                                  For Each f In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.GetType().Name = "DialogForm").ToArray()
                                      Dim d As Object = f.GetType().GetField("owner", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)
                                      If TypeOf d Is FolderBrowserDialog Then
                                          GetType(FolderBrowserDialog).GetField("selectedPath", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(d, Picked)
                                          f.DialogResult = DialogResult.OK
                                      Else
                                          CType(GetType(FileDialog).GetField("fileNameComboBox", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(d), ComboBox).Text = Picked
                                          CType(GetType(FileDialog).GetField("openSaveButton", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(d), Button).PerformClick()
                                      End If
                                  Next
                              End Sub
        Pick.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Pick.Dispose()
        Boxes.Dispose()
        For Each f In Application.OpenForms.Cast(Of Form)().ToArray()
            f.Dispose()
        Next
    End Sub

    ' The form's dispatcher (FUNCTION_RET, S_FUNCTION_RET) with the tag of a strip item or button.
    Private Shared Sub Run(form As Form, tag As String)
        Dim m As MethodInfo = form.GetType().GetMethods(BindingFlags.NonPublic Or BindingFlags.Instance).First(Function(x) x.Name.EndsWith("FUNCTION_RET"))
        m.Invoke(form, {tag})
    End Sub

    Private Shared Function Grid(form As Form) As DataGridView
        Return form.Controls.OfType(Of DataGridView)().First()
    End Function

    Private Shared Function Hojyo(sql As String) As String
        Return PF_EXECUTESCALAR(sql, 2, False)
    End Function

    ' The screen as FMMenu.SMenuRet opens it for the menu code.
    Private Shared Function Open(Of T As {Form, New})(menu As String) As T
        BasConst.PD_SYORI.sMenuRet = menu
        Dim fr As New T
        If menu <> "MS6401" AndAlso menu <> "MS6601" Then fr.MdiParent = Forms.FMMain ' the two it shows by ShowDialog left out
        fr.Show()
        Application.DoEvents()
        Return fr
    End Function

    Private Shared Function Csv(file As String) As String()
        Return System.IO.File.ReadAllLines(file, Encoding.GetEncoding("Shift_JIS"))
    End Function

    ' The grid's new row entered with a click and typed into as a user types it (TypeRow).
    Private Shared Sub TypeNewRow(g As DataGridView, ParamArray texts As String())
        g.CurrentCell = g(g.Columns.Cast(Of DataGridViewColumn)().First(Function(x) x.Visible).Index, g.NewRowIndex)
        Application.DoEvents()
        TypeRow(g, texts)
    End Sub

    ' The current row typed into cell by cell from the first shown, each text over what the cell's editor has selected (as
    ' keys are typed), each cell left for the next.
    Private Shared Sub TypeRow(g As DataGridView, ParamArray texts As String())
        Dim first As Integer = g.Columns.Cast(Of DataGridViewColumn)().First(Function(x) x.Visible).Index
        For c As Integer = 0 To texts.Length - 1
            g.CurrentCell = g(first + c, g.CurrentCell.RowIndex)
            If g.EditingControl Is Nothing Then g.BeginEdit(True)
            Application.DoEvents()
            CType(g.EditingControl, TextBox).SelectedText = texts(c)
            g.NotifyCurrentCellDirty(True)
            Application.DoEvents()
        Next
    End Sub

    ' U1: a list typed into the list screen's new row is saved into SHFDropList (as its marker row), and F2 opens its entries.
    <Fact>
    Public Sub ComboList_SavesTheNewListAndOpensItsEntries()
        PF_EXECUTENONQUERY("INSERT INTO SHFDropList (ListNo, ListNam, DropNo) Values (1, '地域', -999999999)", 2, False)
        Dim fr = Open(Of FRComboList)("MS6101")
        TypeNewRow(Grid(fr), "7", "色")
        Run(fr, "Save")
        Assert.Equal({"保存を実行しますか？", "保存が完了しました。"}, Boxes.Texts)
        Assert.Equal("色", Hojyo("Select ListNam From SHFDropList Where ListNo = 7 And DropNo = -999999999"))
        Grid(fr).CurrentCell = Grid(fr).Rows(1).Cells(0)
        Run(fr, "EditRun")
        Dim data = Application.OpenForms.OfType(Of FRComboData)().Single()
        Assert.Contains("色", data.Text)
    End Sub

    ' U1/U3: F8 削除 deletes the list its question names, also one below the first (Mono disables and enables the screen
    ' around the question, which reloads its grid), and the list goes from the grid, whose new row then takes a list.
    <Fact>
    Public Sub Lists_DeleteTheListTheQuestionNames()
        PF_EXECUTENONQUERY("INSERT INTO SHFDropList (ListNo, ListNam, DropNo) Values (1, '地域', -999999999), (2, '色', -999999999)", 2, False)
        PF_EXECUTENONQUERY("INSERT INTO SHFDataList (ListNo, ListNam, DSF_001) Values (1, '取引先', 'A社'), (2, '商品', '茶')", 2, False)
        For Each fr As Form In {Open(Of FRComboList)("MS6101"), Open(Of FRReferenceList)("MS6201")}
            Grid(fr).CurrentCell = Grid(fr).Rows(1).Cells(0)
            Run(fr, "Delete")
            TypeNewRow(Grid(fr), "5", "形")
            Run(fr, "Save")
        Next
        Assert.Equal({"色削除を実行しますか？", "保存を実行しますか？", "保存が完了しました。", "商品削除を実行しますか？", "保存を実行しますか？", "保存が完了しました。"}, Boxes.Texts)
        Assert.Equal("1,5|1,5", Hojyo("Select Group_Concat(Distinct ListNo) From SHFDropList") & "|" & Hojyo("Select Group_Concat(Distinct ListNo) From SHFDataList"))
    End Sub

    ' U1/U3: a list refused by F7 for its empty name, the only row, is saved with the name typed afterwards and left by
    ' Enter for the new row (under Mono the add of the new row cancelled the name, still pending in the first row).
    <Fact>
    Public Sub Lists_SaveTheNameTypedAfterTheRefusal()
        For Each fr As Form In {Open(Of FRComboList)("MS6101"), Open(Of FRReferenceList)("MS6201")}
            Dim g = Grid(fr)
            TypeNewRow(g, "3", "")
            Run(fr, "Save")
            g.CurrentCell = g(1, 0)
            Application.DoEvents()
            If g.EditingControl Is Nothing Then g.BeginEdit(True)
            CType(g.EditingControl, TextBox).SelectedText = "Colors"
            g.NotifyCurrentCellDirty(True)
            g.CurrentCell = g(1, g.NewRowIndex)
            Application.DoEvents()
            Run(fr, "Save")
        Next
        Assert.Equal("Colors|Colors", Hojyo("Select ListNam From SHFDropList Where ListNo = 3") & "|" & Hojyo("Select ListNam From SHFDataList Where ListNo = 3"))
    End Sub

    ' U1/U3: entries typed into the new rows of 選択データ編集 and 参照データ編集, more than one per opening, entered with a
    ' click and with F1 新規, are saved under the open list's number and name, without a blank row (also not the new row
    ' entered by ↓ after the last entry, whose editor Mono's EndEdit wrote back as an empty text).
    <Fact>
    Public Sub DataScreens_SaveTheRowsTypedIntoNewRowsUnderTheOpenList()
        PF_EXECUTENONQUERY("INSERT INTO SHFDropList (ListNo, ListNam, DropNo, DropText) Values (3, '色', 1, '赤')", 2, False)
        PF_EXECUTENONQUERY("INSERT INTO SHFDataList (ListNo, ListNam, DSF_001, DSF_002) Values (3, '色', '1', '赤')", 2, False)
        For Each fr As Form In {New FRComboData With {.CustomListNo = 3, .CustomListName = "色", .CustomOwnerForm = New Form, .MdiParent = Forms.FMMain},
                                New FRReferenceData With {.CustomListNo = 3, .CustomListName = "色", .CustomOwnerForm = New Form, .MdiParent = Forms.FMMain}}
            fr.Show()
            Application.DoEvents()
            TypeNewRow(Grid(fr), "2", "青")
            TypeNewRow(Grid(fr), "3", "緑")
            Run(fr, "NewRecord")
            Application.DoEvents()
            TypeRow(Grid(fr), "4", "黄")
            Grid(fr).CurrentCell = Grid(fr)(Grid(fr).CurrentCell.ColumnIndex, Grid(fr).NewRowIndex)
            Application.DoEvents()
            Run(fr, "Save")
        Next
        Assert.Equal("1赤,2青,3緑,4黄|1赤,2青,3緑,4黄", Hojyo("Select Group_Concat(DropNo || DropText) From SHFDropList Where ListNo = 3 And ListNam = '色'") & "|" &
                     Hojyo("Select Group_Concat(DSF_001 || DSF_002) From SHFDataList Where ListNo = 3 And ListNam = '色'"))
        Assert.Equal("8", Hojyo("Select (Select Count(*) From SHFDropList) + (Select Count(*) From SHFDataList)"))
    End Sub

    ' U1/U3/U7: F8 削除 on the current entry of 選択データ編集, 参照データ編集 and 問番管理, then on the last entry selected by
    ' its row header (the grid shows the first no more), then F7: the two entries go from the database, the third stays.
    <Fact>
    Public Sub DataScreens_DeleteEntries()
        PF_EXECUTENONQUERY("INSERT INTO SHFDropList (ListNo, ListNam, DropNo, DropText) Values (3, '色', 1, '赤'), (3, '色', 2, '青'), (3, '色', 3, '緑')", 2, False)
        PF_EXECUTENONQUERY("INSERT INTO SHFDataList (ListNo, ListNam, DSF_001, DSF_002) Values (3, '色', '1', '赤'), (3, '色', '2', '青'), (3, '色', '3', '緑')", 2, False)
        PF_EXECUTENONQUERY("INSERT INTO YMT_QNO (YMT_ID, YMT_TEXT, YMT_MIN, YMT_MAX, YMT_NO) Values (1, '赤', 1, 9, 1), (2, '青', 1, 9, 1), (3, '緑', 1, 9, 1)", 2, False)
        BasConst.PD_SYORI.sMenuRet = "MS6501"
        For Each fr As Form In {New FRComboData With {.CustomListNo = 3, .CustomListName = "色", .CustomOwnerForm = New Form, .MdiParent = Forms.FMMain},
                                New FRReferenceData With {.CustomListNo = 3, .CustomListName = "色", .CustomOwnerForm = New Form, .MdiParent = Forms.FMMain}, New FRMailNo With {.MdiParent = Forms.FMMain}}
            fr.Show()
            Application.DoEvents()
            Grid(fr).CurrentCell = Grid(fr).Rows(0).Cells(3)
            Run(fr, "Delete")
            Grid(fr).CurrentCell = Grid(fr).Rows(1).Cells(3)
            Grid(fr).Rows(1).Selected = True
            Run(fr, "Delete")
            Run(fr, "Save")
        Next
        Assert.Equal("2青|2青|2青", Hojyo("Select Group_Concat(DropNo || DropText) From SHFDropList Where ListNo = 3") & "|" &
                     Hojyo("Select Group_Concat(DSF_001 || DSF_002) From SHFDataList Where ListNo = 3") & "|" & Hojyo("Select Group_Concat(YMT_ID || YMT_TEXT) From YMT_QNO"))
    End Sub

    ' 参照データ編集 opened, as an MDI child of the main window, on the list 9 部品 holding the rows given.
    Private Function OpenParts(rows As String) As FRReferenceData
        PF_EXECUTENONQUERY("INSERT INTO SHFDataList (ListNo, ListNam, DSF_001, DSF_002) Values " & rows, 2, False)
        Dim fr As New FRReferenceData With {.CustomListNo = 9, .CustomListName = "部品", .CustomOwnerForm = New Form, .MdiParent = Forms.FMMain}
        fr.Show()
        Application.DoEvents()
        Return fr
    End Function

    ' U3: 参照データ編集 opened on a one-entry list (its first cell is then on the last row), saved with F7 and closed: the
    ' entry stays as it was, and the close finds nothing to save (under Mono the first cell's editor started blank, and the
    ' save stored the blank).
    <Fact>
    Public Sub ReferenceData_OpenedOnOneEntrySavesItUnchanged()
        Dim fr = OpenParts("(9, '部品', 'P1', 'Bolt')")
        Run(fr, "Save")
        Run(fr, "Close")
        Assert.Equal({"保存を実行しますか？"}, Boxes.Texts)
        Assert.Equal("P1,Bolt", Hojyo("Select DSF_001 || ',' || DSF_002 From SHFDataList Where ListNo = 9"))
    End Sub

    ' U3: F3 検索 for the second row's 項目1, asked with the first row's 項目1 open in its editor, makes the second row
    ' current, and one for a text that nothing matches leaves the rows shown; F7 keeps both rows as they were (under Mono
    ' the editor put the found text over the first row, and the search without hit left the grid empty); also for P,
    ' which both rows match, asked with the second row's 項目1 open: the first match is made current (the search took the
    ' text of the cell the filter left current for its key, the second row's).
    <Theory>
    <InlineData(0, "P2", 1)>
    <InlineData(1, "P", 0)>
    Public Sub ReferenceData_SearchFindsTheRowAndLeavesTheOthers(row As Integer, key As String, found As Integer)
        Dim fr = OpenParts("(9, '部品', 'P1', 'Bolt'), (9, '部品', 'P2', 'Nut')")
        Grid(fr).CurrentCell = Grid(fr).Rows(row).Cells(3)
        Grid(fr).BeginEdit(True)
        AddHandler Pick.Tick, Sub()
                                  For Each d In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Text = "参照データ検索").ToArray()
                                      d.Controls.OfType(Of TextBox)().Single().Text = Picked
                                      d.AcceptButton.PerformClick()
                                  Next
                              End Sub
        Picked = key
        Run(fr, "Search")
        Assert.Equal(found, Grid(fr).CurrentCell.RowIndex)
        Picked = "Z"
        Run(fr, "Search")
        Assert.Equal({"P1", "P2"}, Grid(fr).Rows.Cast(Of DataGridViewRow)().Where(Function(r) Not r.IsNewRow).Select(Function(r) CStr(r.Cells(3).Value)))
        Run(fr, "Save")
        Assert.Equal("P1Bolt,P2Nut", Hojyo("Select Group_Concat(DSF_001 || DSF_002) From SHFDataList Where ListNo = 9"))
    End Sub

    ' U3/U7: F7 of 参照データ編集 and 問番管理 whose writing fails (the row changed was deleted meanwhile, as by another user
    ' of the folder) says so (the error was dropped without a word, as if saved).
    <Fact>
    Public Sub DataScreens_SaveThatFailsSaysSo()
        PF_EXECUTENONQUERY("INSERT INTO YMT_QNO (YMT_ID, YMT_TEXT, YMT_MIN, YMT_MAX, YMT_NO) Values (1, '赤', 1, 9, 1)", 2, False)
        For Each fr As Form In {OpenParts("(9, '部品', 'P1', 'Bolt')"), Open(Of FRMailNo)("MS6501")}
            PF_EXECUTENONQUERY("DELETE FROM SHFDataList; DELETE FROM YMT_QNO", 2, False)
            CType(Grid(fr).DataSource, DataTable).Rows(0)(If(TypeOf fr Is FRMailNo, "YMT_TEXT", "DSF_002")) = "青"
            Run(fr, "Save")
        Next
        Assert.Equal(4, Boxes.Texts.Count)
        Assert.All({Boxes.Texts(1), Boxes.Texts(3)}, Sub(t) Assert.StartsWith("更新エラー", t))
    End Sub

    ' U2: the entries of an empty list read from a CSV file (F11 データ入力) under its number and name, saved, and written
    ' out again (データ出力) as CSV and as Excel (the list's name for the sheet).
    <Fact>
    Public Sub ComboData_ImportsSavesAndExportsTheEntries()
        BasConst.PD_SYORI.sMenuRet = "MS6101"
        Dim fr As New FRComboData With {.CustomListNo = 3, .CustomListName = "色", .CustomOwnerForm = New Form, .MdiParent = Forms.FMMain}
        fr.Show()
        System.IO.File.WriteAllLines(Dir & "色.csv", {"番号,選択内容", "1,赤", "2,青", "3,緑"}, Encoding.GetEncoding("Shift_JIS"))
        Picked = Dir & "色.csv"
        Run(fr, "DataInput")
        Run(fr, "Save")
        Assert.Equal("1赤,2青,3緑", Hojyo("Select Group_Concat(DropNo || DropText) From SHFDropList Where ListNo = 3 And ListNam = '色'"))
        Picked = Dir & "出力.csv"
        Run(fr, "DataOutput")
        Assert.Equal({"番号,選択内容", """1"",""赤""", """2"",""青""", """3"",""緑"""}, Csv(Dir & "出力.csv"))
        Picked = Dir & "出力.xlsx"
        Run(fr, "DataOutput")
        Assert.Equal({"データ入力を実行しますか？", "データ入力が完了しました。", "保存を実行しますか？", "データ出力を実行しますか？", "データ出力が完了しました。", "データ出力を実行しますか？", "データ出力が完了しました。"}, Boxes.Texts)
    End Sub

    ' U3: a list typed into the reference-list screen's new row is saved into SHFDataList (as its marker row), and F2 opens it.
    <Fact>
    Public Sub ReferenceList_SavesTheNewListAndOpensItsRows()
        PF_EXECUTENONQUERY("INSERT INTO SHFDataList (ListNo, ListNam, DSF_001) Values (1, '取引先', 'A社')", 2, False)
        Dim fr = Open(Of FRReferenceList)("MS6201")
        TypeNewRow(Grid(fr), "5", "商品")
        Run(fr, "Save")
        Assert.Equal({"保存を実行しますか？", "保存が完了しました。"}, Boxes.Texts)
        Assert.Equal("1", Hojyo("Select Count(*) From SHFDataList Where ListNo = 5 And ListNam = '商品'"))
        Grid(fr).CurrentCell = Grid(fr).Rows(1).Cells(0)
        Run(fr, "EditRun")
        Assert.Contains("商品", Application.OpenForms.OfType(Of FRReferenceData)().Single().Text)
    End Sub

    ' U4: the rows of a reference list read from a CSV file, saved, and written out again.
    <Fact>
    Public Sub ReferenceData_ImportsSavesAndExportsTheRows()
        BasConst.PD_SYORI.sMenuRet = "MS6201"
        Dim fr As New FRReferenceData With {.CustomListNo = 2, .CustomListName = "取引先", .CustomOwnerForm = New Form, .MdiParent = Forms.FMMain}
        fr.Show()
        System.IO.File.WriteAllLines(Dir & "取引先.csv", {"項目1,項目2", "B社,大阪"}, Encoding.GetEncoding("Shift_JIS"))
        Picked = Dir & "取引先.csv"
        Run(fr, "DataInput")
        Run(fr, "Save")
        Assert.Equal("大阪", Hojyo("Select DSF_002 From SHFDataList Where ListNo = 2 And DSF_001 = 'B社'"))
        Picked = Dir & "出力.csv"
        Run(fr, "DataOutput")
        Assert.Equal("B社,大阪", Csv(Dir & "出力.csv").Skip(1).Select(Function(l) String.Join(",", l.Split(","c).Take(2)).Replace("""", "")).First())
        Assert.Equal({"データ入力を実行しますか？", "データ入力が完了しました。", "保存を実行しますか？", "データ出力を実行しますか？", "データ出力が完了しました。"}, Boxes.Texts)
    End Sub

    ' U5: a memo typed into the empty grid's new row after a click into メモ (Mono's add of the row had entered 番号) is
    ' saved into SHFMemo (F7 保存) under the number the row gets; a memo typed into the grid's new row as a user types it,
    ' under a number already taken, is refused with the database's message; with its number mended and an image (F4 画像)
    ' it is saved. (Mono's grid cannot store a number cleared to "", so a memo without a number cannot be typed here.)
    <Fact>
    Public Sub Memory_SavesTheTypedMemoWithItsImageAndRefusesATakenNumber()
        Dim fr = Open(Of FRMemory)("MS6301")
        Dim g = Grid(fr)
        g.CurrentCell = g(1, g.NewRowIndex)
        Application.DoEvents()
        g.EditingControl.Text = "いつもありがとうございます"
        g.NotifyCurrentCellDirty(True)
        Run(fr, "Save")
        Assert.Equal("いつもありがとうございます", Hojyo("Select MEM_TEXT From SHFMemo Where MEM_NO = 1"))
        Using bmp As New Drawing.Bitmap(4, 4)
            bmp.Save(Dir & "印.png", Drawing.Imaging.ImageFormat.Png)
        End Using
        Picked = Dir & "印.png"
        TypeNewRow(g, "1", "またどうぞ")
        Run(fr, "Save")
        Assert.Equal("0", Hojyo("Select Count(*) From SHFMemo Where MEM_TEXT = 'またどうぞ'"))
        g.CurrentCell = g(0, 1)
        g.EditingControl.Text = "2"
        g.NotifyCurrentCellDirty(True)
        g.CurrentCell = g(2, 1)
        Run(fr, "Image")
        Run(fr, "Save")
        Assert.Equal("またどうぞ," & Dir & "印.png", Hojyo("Select MEM_TEXT || ',' || MEM_FILE From SHFMemo Where MEM_NO = 2"))
        Assert.Equal(4, Boxes.Texts.Count)
    End Sub

    ' U5: a number typed into the empty grid's new row after a click into 番号 replaces the number the row gets (under Mono
    ' the row got it while the cell's editor was open, and the key went beside it: 1 was saved as 11).
    <Fact>
    Public Sub Memory_NumberTypedIntoTheNewRowReplacesItsNumber()
        Dim fr = Open(Of FRMemory)("MS6301")
        TypeNewRow(Grid(fr), "5", "またどうぞ")
        Run(fr, "Save")
        Assert.Equal("5,またどうぞ", Hojyo("Select MEM_NO || ',' || MEM_TEXT From SHFMemo"))
    End Sub

    ' U6: the postal dictionary from a chosen folder (offline): the zip named in TorbenorRun.xml's URL holds
    ' Torbenor-Post/_MailFile, which replaces _MailFile.mdb; a folder without the zip gets the error message.
    <Fact>
    Public Sub Postalcode_ReplacesTheMailFileFromTheZipInTheFolder()
        Dim src As String = Dir & "郵便/"
        System.IO.Directory.CreateDirectory(src & "Torbenor-Post")
        System.IO.File.Copy(Dir & "_MailFile.mdb", src & "Torbenor-Post/_MailFile")
        Using cn As IDbConnection = CType(Activator.CreateInstance(BasConst.PDCONNECTION_POST.GetType(), "PROVIDER=Microsoft.ACE.OLEDB.12.0;Data Source=" & src & "Torbenor-Post/_MailFile"), IDbConnection)
            cn.Open()
            Dim cmd As IDbCommand = cn.CreateCommand()
            cmd.CommandText = "INSERT INTO YBNO_ALL (YBNO, ADR1, ADR2, ADR3) Values ('9999999', '東京都', '千代田区', '試験町')"
            cmd.ExecuteNonQuery()
        End Using
        ' System.IO.Compression.FileSystem is the program's reference, not the test project's.
        Dim zip As Type = GetType(FRPostalcode).Assembly.GetReferencedAssemblies().Where(Function(a) a.Name = "System.IO.Compression.FileSystem").Select(Function(a) Reflection.Assembly.Load(a).GetType("System.IO.Compression.ZipFile")).Single()
        zip.GetMethod("CreateFromDirectory", {GetType(String), GetType(String), GetType(IO.Compression.CompressionLevel), GetType(Boolean)}).Invoke(Nothing, {src & "Torbenor-Post", Dir & "Torbenor-Post.zip", IO.Compression.CompressionLevel.Optimal, True})
        System.IO.Directory.Delete(src, True)
        System.IO.Directory.CreateDirectory(src)
        Picked = src
        Dim fr = Open(Of FRPostalcode)("MS6401")
        Run(fr, "Run")
        Assert.Equal({"実行しますか？", "エラーが発生しました。"}, Boxes.Texts)
        System.IO.File.Move(Dir & "Torbenor-Post.zip", src & "Torbenor-Post.zip")
        Run(fr, "Run")
        Assert.Equal({"実行しますか？", "エラーが発生しました。", "実行しますか？", "実行が完了しました。"}, Boxes.Texts)
        Assert.Equal("試験町", PF_EXECUTESCALAR("Select ADR3 From YBNO_ALL Where YBNO = '9999999'", 3, False))
    End Sub

    ' U7: inquiry-number ranges entered in the new rows of an empty table as a user types them (番号 to 現在番号, 循環 not
    ' touched) and saved into YMT_QNO with the check box unset; a range whose start is above its end is refused, and
    ' then a 現在番号 outside its range.
    <Fact>
    Public Sub MailNo_SavesTheRangesEnteredInTheNewRowsAndRefusesAReversedOne()
        Dim fr = Open(Of FRMailNo)("MS6501")
        Dim g = Grid(fr)
        TypeNewRow(g, "1", "宅配", "100", "199", "100")
        TypeNewRow(g, "2", "メール便", "500", "400", "700")
        For Each c In {4, 5}
            Run(fr, "Save")
            g.CurrentCell = g(c, 1)
            If g.EditingControl Is Nothing Then g.BeginEdit(True)
            g.EditingControl.Text = If(c = 4, "599", "550")
            g.NotifyCurrentCellDirty(True)
        Next
        Run(fr, "Save")
        Assert.Equal({"保存を実行しますか？", "2行目の範囲が正しくありません。", "保存を実行しますか？", "2行目の現在番号が範囲外です。", "保存を実行しますか？"}, Boxes.Texts)
        Assert.Equal("宅配,100.0,199.0,100.0,0|メール便,500.0,599.0,550.0,0", Hojyo("Select Group_Concat(YMT_TEXT || ',' || YMT_MIN || ',' || YMT_MAX || ',' || YMT_NO || ',' || LoopOK, '|') From YMT_QNO"))
    End Sub

    ' U7: a range typed into the new row of an empty table and saved without leaving its row is saved with its values
    ' (Mono's grid commits a row only as another becomes current: YMT_QNO got a row of NULLs).
    <Fact>
    Public Sub MailNo_SavesTheRangeOfTheRowStillBeingTyped()
        Dim fr = Open(Of FRMailNo)("MS6501")
        TypeNewRow(Grid(fr), "1", "宅配", "500", "599", "500")
        Run(fr, "Save")
        Assert.Equal("1宅配500.0599.0500.0", Hojyo("Select YMT_ID || YMT_TEXT || YMT_MIN || YMT_MAX || YMT_NO From YMT_QNO"))
    End Sub

    ' U7: a click into the new row of an empty table keeps the keys in the cell's editor: Mono's grid adds the row as it
    ' is entered, and the editor of the cell set current again after the add was dropped with the focus (typing and F12
    ' reached no window until a second click).
    <Fact>
    Public Sub MailNo_NewRowEnteredKeepsTheKeys()
        Dim g = Grid(Open(Of FRMailNo)("MS6501"))
        g.Focus()
        g.CurrentCell = g(1, g.NewRowIndex)
        Application.DoEvents()
        Assert.True(g.EditingControl?.Focused)
    End Sub

    ' U7: F12 on a range the save refuses keeps the screen open with the range, and F12 once it is right saves it (the
    ' close went on after the refusal and the range was lost).
    <Fact>
    Public Sub MailNo_CloseRefusedByTheSaveKeepsTheRange()
        Dim fr = Open(Of FRMailNo)("MS6501")
        TypeNewRow(Grid(fr), "1", "宅配", "500", "400", "550")
        Run(fr, "Close")
        Assert.False(fr.IsDisposed)
        Dim g = Grid(fr)
        g.CurrentCell = g(4, 0)
        If g.EditingControl Is Nothing Then g.BeginEdit(True)
        g.EditingControl.Text = "599"
        g.NotifyCurrentCellDirty(True)
        Run(fr, "Close")
        Assert.Equal({"保存を実行しますか？", "1行目の範囲が正しくありません。", "保存を実行しますか？"}, Boxes.Texts.Take(3))   ' then the menu's, shown on the close
        Assert.True(fr.IsDisposed)
        Assert.Equal("1宅配500.0599.0550.0", Hojyo("Select YMT_ID || YMT_TEXT || YMT_MIN || YMT_MAX || YMT_NO From YMT_QNO"))
    End Sub

    ' U7: a range's 番号 given the number another range has is refused in its cell, also in a row above the last (the
    ' cell's checks ran on the last row only, and F7 saved two ranges of number 2).
    <Fact>
    Public Sub MailNo_RefusesANumberTakenInAnyRow()
        PF_EXECUTENONQUERY("INSERT INTO YMT_QNO (YMT_ID, YMT_TEXT, YMT_MIN, YMT_MAX, YMT_NO) Values (1, '赤', 1, 9, 1), (2, '青', 1, 9, 1)", 2, False)
        Dim fr = Open(Of FRMailNo)("MS6501"), g = Grid(fr)
        g.CurrentCell = g(1, 0)
        TypeRow(g, "2")
        g.CurrentCell = g(2, 0)
        Application.DoEvents()
        Assert.Equal({"既に登録されています。"}, Boxes.Texts)
        Assert.Equal(1, g.CurrentCell.ColumnIndex)
    End Sub

    ' U7 and M26 (問い番号付番 → 連番確認): a 番号 too long for a number (past 2147483647) is refused by the cell's check with
    ' its message, as an empty one, when the grid raises the check before it parses the text, as .NET's does (it threw
    ' OverflowException; Mono's grid parses first and refuses the text without the check).
    <Fact>
    Public Sub MailNo_RefusesANumberTooLong()
        PF_EXECUTENONQUERY("INSERT INTO YMT_QNO (YMT_ID, YMT_TEXT, YMT_MIN, YMT_MAX, YMT_NO) Values (1, '赤', 1, 9, 1)", 2, False)
        Dim table As New dRMailNumberTable
        table.Show()
        For Each fr As Form In {Open(Of FRMailNo)("MS6501"), table}
            Dim g = Grid(fr)
            g.CurrentCell = g(1, 0)
            Dim e = CType(Activator.CreateInstance(GetType(DataGridViewCellValidatingEventArgs), BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, New Object() {1, 0, "99999999999"}, Nothing), DataGridViewCellValidatingEventArgs)
            fr.GetType().GetMethod("GridView_CellValidating", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(fr, {g, e})
            Assert.True(e.Cancel)
        Next
        Assert.Equal({"番号を入力してください。", "番号を入力してください。"}, Boxes.Texts)
    End Sub

    ' M26 (問い番号付番 → 連番確認): a range given the number another range has is refused in its cell, and the close keeps the
    ' numbers apart (the cell's checks never ran, as the grid has no new row, and the close saved two ranges of number 1).
    <Fact>
    Public Sub MailNumberTable_RefusesANumberTaken()
        PF_EXECUTENONQUERY("INSERT INTO YMT_QNO (YMT_ID, YMT_TEXT, YMT_MIN, YMT_MAX, YMT_NO) Values (1, '赤', 1, 9, 1), (2, '青', 1, 9, 1)", 2, False)
        Dim fr As New dRMailNumberTable
        fr.Show()
        Application.DoEvents()
        Dim g = Grid(fr)
        g.CurrentCell = g(1, 1)
        TypeRow(g, "1")
        g.CurrentCell = g(2, 1)
        Application.DoEvents()
        fr.Close()
        Assert.Equal("既に登録されています。", Boxes.Texts.FirstOrDefault())
        Assert.Equal("1,2", Hojyo("Select Group_Concat(YMT_ID) From YMT_QNO"))
    End Sub

    ' U8: the backup from its screen (実行) copies the data folder into the chosen folder; the menu refuses the screen
    ' while a database of the list is in use (its lock file is there).
    <Fact>
    Public Sub Backup_CopiesTheDataFolderAndIsRefusedWhileADatabaseIsInUse()
        Dim bk As String = Dir & "bk/"
        System.IO.Directory.CreateDirectory(bk)
        BasConst.PD_SYSTEM_SETTING.sBackDir = bk
        Dim fr = Open(Of FRBackup)("MS6601")
        Run(fr, "Run")
        Assert.Equal({"実行しますか？", "実行が完了しました。"}, Boxes.Texts)
        Assert.True(System.IO.File.Exists(bk & "バックアップ" & Now.ToString("yyyyMMdd") & "/" & TestData.MdbName & ".mdb"))
        Dim inUse As MethodInfo = GetType(FMMenu).GetMethod("SFncWorkFile", BindingFlags.NonPublic Or BindingFlags.Instance)
        Assert.False(CBool(inUse.Invoke(Forms.FMMenu, Nothing)))
        System.IO.File.WriteAllText(Dir & TestData.MdbName & ".ldb", "")
        Assert.True(CBool(inUse.Invoke(Forms.FMMenu, Nothing)))
    End Sub

    ' U8 without the list of databases (_MaskList.Ap): the menu's バックアップ refuses the screen with its message, as for
    ' a database in use.
    <Fact>
    Public Sub Backup_IsRefusedWithoutTheListOfDatabases()
        ShowMenu("MM0201")
        System.IO.File.Delete(Dir & "_MaskList.Ap")
        Forms.FMMenu.SMenuRet("MS6601")
        Assert.Equal({"ファイルが使用中です。他の画面を閉じてから実行してください。"}, Boxes.Texts)
    End Sub

    ' 戻る of the support menu shows the main menu with 補助機能, the item the support menu was opened by, selected.
    <Fact>
    Public Sub SupportMenuReturn_SelectsItsItemInTheMainMenu()
        ShowMenu("MM0101")
        Forms.FMMenu.SMenuRet("MM0201")
        Forms.FMMenu.SMenuRet("MM0101")
        Assert.Equal("MM0201", Forms.FMMenu.ListMenu.SelectedItems(0).Tag)
    End Sub

    ' U9: a scheduled update (DYData, as a card saves it) applied to its record in DMData and marked done; in the list
    ' of those applied (F2) F5 更新実行 stays off after a message box (under Mono the box's enabling of the screen built
    ' the strip again from the XML, F5 on).
    <Fact>
    Public Sub UpdateSet_AppliesTheScheduledUpdateToTheRecord()
        PF_EXECUTENONQUERY("INSERT INTO DYData (D_No, F001, F002, F003, Update_No, Update_Date, Update_Text, Update_Check) Select D_No, F001, F002, '山田花子', 1, '2026-01-01 00:00:00', '改姓', 0 From DMData Where F003 = '山田太郎'", 0, False)
        Dim fr = Open(Of fRUpdateSet)("MS6701")
        Assert.Equal(1, Grid(fr).RowCount)
        Grid(fr).CurrentCell = Grid(fr).Rows(0).Cells("D_No")
        Run(fr, "Update")
        Assert.Equal("1", PF_EXECUTESCALAR("Select Count(*) From DMData Where F003 = '山田花子'", 0, False))
        Assert.True(CBool(PF_EXECUTESCALAR("Select Update_Check From DYData Where Update_No = 1", 0, False)))
        Assert.Equal(2, Boxes.Texts.Count)
        Run(fr, "CheckSelect")
        Run(fr, "Save")
        Assert.False(Forms.FMMain.FncMenu.Items("Update").Enabled)
    End Sub

    ' U9 with two scheduled updates (山田's and then 鈴木's): the list sorted by 更新日 ascending, 更新実行 on its first row
    ' applies 山田's update to 山田's record (before, the row of the same place in the table, 鈴木's, was copied onto it).
    <Fact>
    Public Sub UpdateSet_SortedListAppliesTheSelectedUpdate()
        Schedule("山田太郎", "山田花子", 1)
        Schedule("鈴木花子", "鈴木春子", 2)
        Dim fr = Open(Of fRUpdateSet)("MS6701"), g = Grid(fr)
        g.Sort(g.Columns("Update_Date"), ComponentModel.ListSortDirection.Ascending)
        g.CurrentCell = g.Rows(0).Cells("D_No")
        Run(fr, "Update")
        Assert.Equal("1", PF_EXECUTESCALAR("Select Count(*) From DMData Where F003 = '山田花子' And F001 = '100-0001'", 0, False))
        Assert.Equal("1", PF_EXECUTESCALAR("Select Count(*) From DMData Where F003 = '鈴木花子'", 0, False))
    End Sub

    ' U9: after 削除 of one scheduled update, 保存 saves the edit of the one left (before, the adapter deleted the removed
    ' row again and failed).
    <Fact>
    Public Sub UpdateSet_SaveAfterDeleteKeepsTheEditOfTheRest()
        Schedule("山田太郎", "山田花子", 1)
        Schedule("鈴木花子", "鈴木春子", 2)
        Dim fr = Open(Of fRUpdateSet)("MS6701"), g = Grid(fr)
        g.CurrentCell = g.Rows(0).Cells("D_No")
        Run(fr, "Delete")
        g.CurrentCell = g.Rows(0).Cells("Update_Text")
        g.Focus() : g.BeginEdit(True) : g.EditingControl.Text = "確認済" : g.NotifyCurrentCellDirty(True)
        Run(fr, "Save")
        Assert.Equal("確認済", PF_EXECUTESCALAR("Select Update_Text From DYData Where Update_No = 1", 0, False))
        Assert.Equal("0", PF_EXECUTESCALAR("Select Count(*) From DYData Where Update_No = 2", 0, False))
    End Sub

    ' A scheduled update (DYData, as a card saves it) giving the record named name the new name.
    Private Shared Sub Schedule(name As String, newName As String, no As Integer)
        PF_EXECUTENONQUERY("INSERT INTO DYData (D_No, F001, F002, F003, Update_No, Update_Date, Update_Text, Update_Check) Select D_No, F001, F002, '" & newName & "', " & no & ", '2026-01-0" & no & " 00:00:00', '改姓', 0 From DMData Where F003 = '" & name & "'", 0, False)
    End Sub

    ' The process's command line as Mono hands it to Environment.GetCommandLineArgs (Mono's embedding call).
    <Runtime.InteropServices.DllImport("__Internal")>
    Private Shared Function mono_runtime_set_main_args(argc As Integer, argv As String()) As Integer
    End Function

    Private Shared Sub StartedWithEvs()
        Dim args As String() = Environment.GetCommandLineArgs().Concat({"/evs"}).ToArray()
        mono_runtime_set_main_args(args.Length, args)
    End Sub

    ' After a start with /evs, the menu sMenu on the main window, as FMMain shows it.
    Private Shared Sub ShowMenu(ByVal sMenu As String)
        StartedWithEvs()
        BasConst.PD_SYORI.sDispMenu = sMenu
        BasConst.PD_DATAFOLDER_CHECK = True
        Forms.FMMenu.MdiParent = Forms.FMMain
        Forms.FMMenu.Show()
    End Sub

    ' U10: お問い合わせ shows the contact text of _Message.xml in the data folder.
    <Fact>
    Public Sub Contact_ShowsTheContactInformationOfMessageXml()
        StartedWithEvs()
        System.IO.File.WriteAllText(Dir & "_Message.xml", "<?xml version=""1.0"" encoding=""utf-8""?><Message><ContactInformation>開発元 TEL 00-0000-0000</ContactInformation></Message>")
        Forms.FMMenu.SMenuRet("MC0909")
        Assert.Equal({"開発元 TEL 00-0000-0000"}, Boxes.Texts)
    End Sub

    ' U11: マニュアル looks for the manual PDF beside the exe and says so when it is missing.
    <Fact>
    Public Sub Manual_SaysSoWhenThePdfIsMissing()
        StartedWithEvs()
        Forms.FMMenu.SMenuRet("MC0808")
        Assert.Equal({"マニュアルが見つかりません。"}, Boxes.Texts)
    End Sub

End Class
