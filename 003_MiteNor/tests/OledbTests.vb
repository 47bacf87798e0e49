Imports MiteNor.basConst
Imports MiteNor.basOledb

''' <summary>
''' The Access helpers of basOledb (shared with SyreVex) on a new data file, a copy of the template 楽送.mdb.
''' </summary>
Public Class OledbTests
    Implements IDisposable

    ''' <summary>
    ''' The name is unique for each test instance, so every test works on its own copy of the
    ''' template and can create tables freely.
    ''' </summary>
    Private ReadOnly Mdb As String = Path.Combine(Path.GetTempPath(), "MiteNor.Tests." & Guid.NewGuid().ToString("N") & ".mdb")
    ''' <summary>
    ''' After the helper tests its Texts are checked to be empty, and it is disposed before the copy
    ''' is deleted.
    ''' </summary>
    Private ReadOnly Boxes As New Answerer

    Public Sub New()
        ' The template is read from the test output folder. The connection is global and stays
        ' closed here; the helpers are relied on to open it.
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "楽送.mdb"), Mdb)
        PD_connection_DATA.ConnectionString = "PROVIDER=Microsoft.ACE.OLEDB.12.0;Data Source=" & Mdb
        PD_command_DATA = PD_connection_DATA.CreateCommand
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Boxes.Dispose()
        File.Delete(Mdb)
    End Sub

    <Fact>
    Public Sub Helpers_CreateWriteAndReadATable()
        ' The template already has SSSetting but has no Memo.
        Assert.True(PF_TABLEEXISTS("SSSetting", 0))
        Assert.False(PF_TABLEEXISTS("Memo", 0))
        PF_EXECUTENONQUERY("CREATE TABLE Memo (ID COUNTER PRIMARY KEY, Txt NVARCHAR(20), Cnt LONG)", 0)
        Assert.True(PF_TABLEEXISTS("Memo", 0))
        ' Row counts come back as affected records: one for each INSERT here, and two for the
        ' UPDATE of both rows.
        Assert.Equal(1, PF_EXECUTENONQUERY("INSERT INTO Memo (Txt, Cnt) VALUES ('あ', 1)", 0))
        Assert.Equal(1, PF_EXECUTENONQUERY("INSERT INTO Memo (Txt, Cnt) VALUES ('い', 2)", 0))
        Assert.Equal(2, PF_EXECUTENONQUERY("UPDATE Memo SET Cnt = Cnt * 10", 0))
        ' Scalars come back as text, and (1 + 2) × 10 gives "30".
        Assert.Equal("30", PF_EXECUTESCALAR("SELECT Sum(Cnt) FROM Memo", 0))
        Assert.Equal("い", PF_EXECUTESCALAR("SELECT Txt FROM Memo WHERE Cnt = 20", 0))
        ' A query that matches no row gives "" rather than Nothing.
        Assert.Equal("", PF_EXECUTESCALAR("SELECT Txt FROM Memo WHERE Cnt = 5", 0))
        Assert.Empty(Boxes.Texts)
    End Sub

    <Fact>
    Public Sub Adapter_FillAndUpdateThroughACommandBuilder()
        PF_EXECUTENONQUERY("CREATE TABLE Memo (ID COUNTER PRIMARY KEY, Txt NVARCHAR(20), Cnt LONG)", 0)
        PF_EXECUTENONQUERY("INSERT INTO Memo (Txt, Cnt) VALUES ('あ', 1)", 0)
        ' The program's OleDb types (System.Data's hide them from this project by name).
        Dim oledb = GetType(MiteNor.basConst).Assembly
        ' adp and bld are typed Object, so Fill and Update below are late-bound.
        Dim adp As Object = Activator.CreateInstance(oledb.GetType("System.Data.OleDb.OleDbDataAdapter"), "SELECT * FROM Memo", PD_connection_DATA)
        ' The builder makes the adapter's UPDATE and INSERT commands from its SELECT, which Update
        ' needs.
        Dim bld As Object = Activator.CreateInstance(oledb.GetType("System.Data.OleDb.OleDbCommandBuilder"), adp)
        Dim t As New DataTable
        adp.Fill(t)
        ' A LONG column is filled as Integer.
        Assert.Equal(GetType(Integer), t.Columns("Cnt").DataType)
        t.Rows(0)("Txt") = "う"
        ' ID is left Nothing so the counter assigns it.
        t.Rows.Add(Nothing, "え", 7)
        ' Two rows: the edited あ→う and the added え.
        Assert.Equal(2, adp.Update(t))

        Assert.Equal("う", PF_EXECUTESCALAR("SELECT Txt FROM Memo WHERE ID = 1", 0))
        Assert.Equal("え", PF_EXECUTESCALAR("SELECT Txt FROM Memo WHERE Cnt = 7", 0))
        Assert.Equal("2", PF_EXECUTESCALAR("SELECT Count(*) FROM Memo", 0))
        Assert.Empty(Boxes.Texts)
    End Sub

    <Fact>
    Public Sub DblFldBe_FindsTheFieldAndLeavesTheCallersView()
        Dim t As New DataTable
        t.Columns.Add("F_No", GetType(Integer))
        t.Rows.Add(1)
        t.Rows.Add(2)
        ' With F_No rows 1 and 2, Field2 is reported present and Field3 absent.
        Assert.True(PF_DBLFLDBE(t, "Field2"))
        Assert.False(PF_DBLFLDBE(t, "Field3"))
        ' After both calls the DefaultView must still have no filter and show both rows.
        Assert.Equal("", t.DefaultView.RowFilter)
        Assert.Equal(2, t.DefaultView.Count)
    End Sub

End Class
