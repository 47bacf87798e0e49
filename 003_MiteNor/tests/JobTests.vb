Imports System.Text
Imports MiteNor.basConst
Imports MiteNor.basFile
Imports MiteNor.basOledb

''' <summary>
''' MiteNor's jobs from its buttons, on the old data of OldData in a working folder (src and save). Each test starts
''' with Convert, the job the others work on.
''' </summary>
Public Class JobTests
    Implements IDisposable

    Private ReadOnly Work As String = Path.Combine(Path.GetTempPath(), "MiteNor.Tests." & Guid.NewGuid().ToString("N"))
    Private ReadOnly Src As String = Path.Combine(Work, "src")
    Private ReadOnly Save As String = Path.Combine(Work, "save")
    Private ReadOnly Boxes As New Answerer
    Private ReadOnly Main As New MiteNor.fRConvert

    Public Sub New()
        ' Without its template Convert keeps its dialog open (and the test would wait for ever).
        Assert.True(File.Exists(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "楽送.mdb")))
        Directory.CreateDirectory(Src)
        Directory.CreateDirectory(Save)
        OldData.Make(Src)
        Main.Show()
        Main.textSourceFolder.Text = Src
        Main.textSaveFolder.Text = Save
        Main.buttonRun.PerformClick()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Boxes.Dispose()
        Main.Dispose()
        Directory.Delete(Work, True)
    End Sub

    ' Points the program's data connection, that PF_EXECUTENONQUERY and PF_EXECUTESCALAR use, at an Access file.
    Private Sub Use(file As String)
        PD_connection_DATA.ConnectionString = "PROVIDER=Microsoft.ACE.OLEDB.12.0;Data Source=" & file
        PD_command_DATA = PD_connection_DATA.CreateCommand
    End Sub

    Private Function Saved(list As String, sql As String) As String
        Use(Path.Combine(Save, list & ".mdb"))
        Return PF_EXECUTESCALAR(sql, 0)
    End Function

    Private Function Columns(table As String) As String()
        PD_command_DATA.CommandText = "Select * From " & table
        Using r = PD_command_DATA.ExecuteReader()
            Return Enumerable.Range(0, r.FieldCount).Select(Function(i) r.GetName(i)).ToArray()
        End Using
    End Function

    Private Function Csv(folder As String, pattern As String) As String()
        Return File.ReadAllLines(Directory.GetFiles(folder, pattern).Single(), Encoding.GetEncoding("shift_jis"))
    End Function

    ' The boxes so far: "コンバート完了" and then those of the XML message file (a key missing there shows its own box
    ' and answers No).
    Private Sub Answered(count As Integer)
        Assert.Equal(count, Boxes.Texts.Count)
        Assert.DoesNotContain(Boxes.Texts, Function(t) t.StartsWith("メッセージボックス内容の取得に失敗しました。"))
    End Sub

    <Fact>
    Public Sub Convert_WritesTheOldRecordsInTheNewFormat()
        Assert.Equal({"コンバート完了"}, Boxes.Texts)
        Assert.Empty(Csv(Save, "*-変換履歴.csv").Where(Function(l) l.Contains(",Err") OrElse l.Contains(",エラー")))
        For Each l In OldData.Lists
            Assert.Equal(l, Saved(l, "Select DataName From SSSetting"))
            Assert.Equal("F001", Saved(l, "Select LAYOUT_FIELD From SSSetting"))
            Assert.Equal("2", Saved(l, "Select Count(*) From DMData"))
            Assert.Equal("佐藤", Saved(l, "Select F001 From DMData Where D_No = 2"))
            Assert.Equal("250.5", Saved(l, "Select F003 From DMData Where D_No = 2"))
            Assert.Equal("2", Saved(l, "Select D_No From DHData Where W_No = 1"))
            Assert.Equal("みかん", Saved(l, "Select F004 From DMDataLines Where D_No = 1 And L_No = 2"))
            Assert.Equal("ぶどう", Saved(l, "Select F004 From DHDataLines Where W_No = 1"))
            Assert.Equal("住所005", Saved(l, "Select F_Setting From SMMask Where F_No = 2"))
            Assert.Equal("[003]*2", Saved(l, "Select Siki From SMKeisan"))
            Assert.Equal("20", Saved(l, "Select InOutLeng From SWInOutList Where InOutName = 'F001' And MenuRet = 'MS0101'"))
            Assert.Equal("名前", Saved(l, "Select ImgText From PPImg00001 Where ImgType = 1"))
            Assert.Equal("名前", Saved(l, "Select ImgText From PLImg00001 Where ImgSect = 7"))
            ' The second printer keeps its own orientation (PrnOrien2 2 and 1, where the first printer's are 1 and 2).
            Assert.Equal("1", Saved(l, "Select Landscape From PPPrinter Where SettingNo = 2"))
            Assert.Equal("0", Saved(l, "Select Landscape From PLPrinter Where SettingNo = 2"))
        Next
        Assert.Equal("登録番号;名前;住所;金額", Saved("得意先", "Select OutsideFields From SMOutsideData Where OutsideName = '仕入先'"))
        ' SyreVex's version step on opening the list (VERSION_INFO 0) gives its form tables the column order of PPImg/PLImg,
        ' that a form SyreVex makes copies and リスト's print (DrPrintMenuSimp) reads by position.
        Use(Path.Combine(Save, "得意先.mdb"))
        PD_connection_DATA.Open()
        PS_VERUP()
        For Each t In {"PPImg", "PLImg"}
            Assert.Equal(Columns(t), Columns(t & "00001"))
        Next
        PD_connection_DATA.Close()
        ' An older list whose printers have no DriverData yet, on a machine without its _PrinterSetting folder: the step
        ' adds the column, leaves the rows as they are, and the later steps run on to the last version.
        Use(Path.Combine(Save, "仕入先.mdb"))
        PF_EXECUTENONQUERY("ALTER TABLE PPPrinter DROP COLUMN DriverData", 0)
        PS_VERUP()
        PD_connection_DATA.Close()
        Assert.Equal("101.0246", Saved("仕入先", "Select VERSION_INFO From SSSetting"))
    End Sub

    <Fact>
    Public Sub Migration_CopiesTheOldRowsAgain()
        Use(Path.Combine(Src, "得意先.mdb"))
        PF_EXECUTENONQUERY("INSERT INTO MstData VALUES (3, '鈴木', '名古屋', 10)", 0)
        Main.ButtonMigration.PerformClick()

        Assert.Equal({"コンバート完了", "データ移行完了"}, Boxes.Texts)
        Assert.Equal("鈴木", Saved("得意先", "Select F001 From DMData Where D_No = 3"))
        Assert.Equal("2", Saved("仕入先", "Select Count(*) From DMData"))
        Assert.Equal("ぶどう", Saved("得意先", "Select F004 From DHDataLines Where W_No = 1"))
    End Sub

    <Fact>
    Public Sub VerClear_FindsTheListConvertWrote()
        For Each l In OldData.Lists
            Use(Path.Combine(Save, l & ".mdb"))
            PF_EXECUTENONQUERY("Update SSSetting Set VERSION_INFO = 101.0246", 0)
        Next
        Main.ButtonVerClear.PerformClick()

        Assert.Equal({"コンバート完了", "バージョン情報クリア完了"}, Boxes.Texts)
        For Each l In OldData.Lists
            Assert.Equal("0", Saved(l, "Select VERSION_INFO From SSSetting"))
        Next
    End Sub

    <Fact>
    Public Sub PaperReset_LogsEachPrinterRowAndEnds()
        Main.ButtonPaperReset.PerformClick()

        Answered(3)
        Assert.Equal("用紙情報調整が完了しました。", Boxes.Texts.Last())
        Assert.Contains("(得意先)の印刷書式 = 1の用紙情報が保存されていません。,Err", Csv(Save, "*-用紙情報調整履歴.csv").First())
    End Sub

    <Fact>
    Public Sub OldSettingsReport_WritesTheOldSettings()
        Main.buttonAP21.PerformClick()

        Answered(3)
        Dim lines = Csv(Src, "_*-設定資料.csv")
        Assert.Contains("印刷メモリ,レコード数 = 2,使用数 = 1", lines)
        Assert.Contains("1,区分,2", lines)
        Assert.Contains("2,住所,テキスト,40,,,,住所5,False,,", lines)
        Assert.Contains("登録番号の現在値 = 2,作業連番の現在値 = 1", lines)
        Assert.Contains("1,一覧,500,500,0,0,0,400,0,0,0,0,0,DataF2,True,,False,,False,DataF3,,,PDF,A4,,800,600,2,21000,29700", lines)
    End Sub

    <Fact>
    Public Sub NewSettingsReport_ReadsListPrintersFromPLPrinter()
        ' The support file of a data folder that SyreVex has opened: Convert copies the installed C:\SytemexData\_hojyo.mdb
        ' (a path this OS can't name), and SyreVex's PS_VERUPHOJYO adds YMT_QNO on its second opening (the first closes
        ' the connection after MailSectionMove).
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "_hojyo.mdb"), Path.Combine(Save, "_hojyo.mdb"))
        PDCONNECTION_HOJYO.ConnectionString = "PROVIDER=Microsoft.ACE.OLEDB.12.0;Data Source=" & Path.Combine(Save, "_hojyo.mdb")
        PDCOMMAND_HOJYO = PDCONNECTION_HOJYO.CreateCommand
        PS_VERUPHOJYO()
        PS_VERUPHOJYO()
        Main.buttonTorbenor.PerformClick()

        Answered(3)
        Dim lines = Csv(Save, "_*-設定資料.csv")
        Assert.Contains("2,住所,テキスト,40,,,,住所005,False,,False,", lines)
        Assert.Contains("1,宛名,1,False,,0,False,0,0,0,PDF,A4,,5,6,0,1,1,50,90,50,90", lines)
        Assert.Contains("1,一覧,5,5,0,0,0,0,0,4,0,0,0,0,0,0,0,2,True,-1,False,-1,False,-1,False,-1,False,3,-1,-1,0,0,0,PDF,A4,,8,6,1,1,1,0,0,0,0", lines)
    End Sub

    <Fact>
    Public Sub Convert_GivesAListsSmdItemThePrintFormsNumber()
        ' 4001 and 4002 become 101 and 102 in a list form as in a print form.
        Use(Path.Combine(Src, "得意先.mdb"))
        PF_EXECUTENONQUERY("INSERT INTO HrLst001 (ImgSect, ImgTop, ImgLeft, ImgHeight, ImgWidth, ImgFontSize, ImgDataNo, ImgAlign, ImgText) VALUES (5, 600, 300, 2000, 2000, 10, 4001, 0, 'ページ')", 0)
        Main.buttonRun.PerformClick()

        Assert.Equal("101", Saved("得意先", "Select ImgDataNo From PLImg00001 Where ImgText = 'ページ'"))
    End Sub

    <Fact>
    Public Sub Convert_ComparesAMemoLinesEndsAsNumbers()
        ' A line from top 900 down to 1000 slopes down (0), though "900" sorts after "1000" as text.
        Use(Path.Combine(Src, "得意先.mdb"))
        PF_EXECUTENONQUERY("INSERT INTO HrImg001 (ImgTop, ImgLeft, ImgHeight, ImgWidth, ImgFontSize, ImgDataNo, ImgAlign, ImgCol) VALUES (900, 100, 1000, 2000, 1, 1, 0, '0')", 0)
        Main.buttonRun.PerformClick()

        Assert.Equal("0", Saved("得意先", "Select ImgGraphicSlope From PPImg00001 Where ImgType = 7"))
    End Sub

End Class
