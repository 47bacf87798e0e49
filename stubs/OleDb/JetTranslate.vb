' Stands in for the Access Database Engine's OLE DB provider (Microsoft.ACE.OLEDB.12.0): turns one Jet SQL
' statement into SQLite SQL and runs it, and maps the SQLite values to the .NET types Jet gives.
' Conventions of the stand-in (other parts rely on them):
' - a table keeps the Jet type name as its SQLite declared type (FormNo SHORT, Name VARCHAR(50)), and a value
'   read takes the .NET type of that name (JetType); an expression without a type gives Int32 for integers;
' - dates are stored as text 'yyyy-MM-dd HH:mm:ss', so that comparisons and ORDER BY work;
' - True is stored as -1, as in Jet;
' - Jet index names are per table, SQLite's per file: an index is named "<table>_<index>";
' - another file named in a statement ([file].[Table], IN 'file') is attached for that statement only.
' The Jet functions (IIf, Format, Mid, …) are JetSql's; JetSql.RewriteExpressions gets the translated text.
Imports System.Globalization
Imports System.IO
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    ' A token: K is w(ord), n(umber), i(dentifier in brackets), s(tring or date), p(arameter) or o(perator);
    ' T is its SQLite text, B the bare name or string, Sp the white space before it.
    Friend Class Tok
        Public K As Char, T, B, Sp As String

        Public Function U() As String
            Return If(K = "w"c, T.ToUpperInvariant(), "")
        End Function
    End Class

    Friend Class JetTranslate
        Private ReadOnly Db As SqliteConnection, MainFile As String, Prm As List(Of Object)
        Private ReadOnly Attached As New Dictionary(Of String, String)
        Private Done As Integer         ' rows of a statement run by the translation itself (SELECT INTO)
        Private Shared ReadOnly DateText As New Regex("^\d{4}-\d\d-\d\d \d\d:\d\d:\d\d$")
        ' Tokens that end an operand of & (Jet's & binds below arithmetic, above comparison).
        Private Shared ReadOnly Stops As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {
            "AND", "OR", "NOT", "XOR", "LIKE", "IS", "BETWEEN", "IN", "AS", "SELECT", "FROM", "WHERE", "SET", "ON",
            "ORDER", "GROUP", "BY", "HAVING", "INTO", "VALUES", "UNION", "JOIN", "INNER", "LEFT", "RIGHT",
            "=", "<>", "<", ">", "<=", ">=", ",", ";"}

        Friend Sub New(conn As OleDbConnection, prm As List(Of Object))
            Db = conn.Db : MainFile = conn.File : Me.Prm = prm
        End Sub

        ' ---- types ----

        Friend Shared Function JetType(decl As String) As Type
            Select Case Regex.Match(If(decl, ""), "^\s*[A-Za-z]+").Value.Trim().ToUpperInvariant()
                Case "INTEGER", "INT", "LONG", "COUNTER", "AUTOINCREMENT", "IDENTITY" : Return GetType(Integer)
                Case "SHORT", "SMALLINT" : Return GetType(Short)
                Case "BYTE", "TINYINT" : Return GetType(Byte)
                Case "SINGLE", "REAL" : Return GetType(Single)
                Case "FLOAT", "DOUBLE", "NUMERIC", "DECIMAL", "CURRENCY", "MONEY" : Return GetType(Double)
                Case "BIT", "YESNO", "LOGICAL" : Return GetType(Boolean)
                Case "DATETIME", "DATE", "TIME" : Return GetType(Date)
                Case "CHAR", "VARCHAR", "NVARCHAR", "TEXT", "NTEXT", "MEMO", "LONGTEXT" : Return GetType(String)
                Case "LONGBINARY", "BINARY", "IMAGE", "OLEOBJECT" : Return GetType(Byte())
            End Select
            Return Nothing
        End Function

        ' The type of a column without a declared type, from its values.
        Friend Shared Function ValueType(rows As List(Of Object()), i As Integer) As Type
            Dim t As Type = Nothing
            For Each row In rows
                Dim v = row(i), vt As Type
                If TypeOf v Is DBNull Then Continue For
                vt = v.GetType()
                If TypeOf v Is Long AndAlso CLng(v) >= Integer.MinValue AndAlso CLng(v) <= Integer.MaxValue Then vt = GetType(Integer)
                If TypeOf v Is String AndAlso DateText.IsMatch(CStr(v)) Then vt = GetType(Date)
                If t Is Nothing OrElse (t Is GetType(Integer) AndAlso vt Is GetType(Long)) Then
                    t = vt
                ElseIf t IsNot vt AndAlso Not (t Is GetType(Long) AndAlso vt Is GetType(Integer)) Then
                    t = If({GetType(Integer), GetType(Long), GetType(Double)}.Contains(t) AndAlso {GetType(Integer), GetType(Long), GetType(Double)}.Contains(vt), GetType(Double), GetType(String))
                End If
            Next
            Return If(t, GetType(Object))
        End Function

        Friend Shared Function ToJet(v As Object, t As Type) As Object
            If TypeOf v Is DBNull OrElse t Is GetType(Object) OrElse v.GetType() Is t OrElse TypeOf v Is Byte() Then Return v
            If t Is GetType(Date) Then Return If(TypeOf v Is String, Date.Parse(CStr(v), CultureInfo.InvariantCulture), Date.FromOADate(Convert.ToDouble(v)))
            If t Is GetType(Boolean) Then Return If(TypeOf v Is String, CBool(v), Convert.ToDouble(v) <> 0)
            Return Convert.ChangeType(v, t, CultureInfo.InvariantCulture)
        End Function

        ' A parameter value as stored: dates as text, True as -1; a Single goes as the decimal number it shows,
        ' so that the command builder's WHERE finds the row again.
        Friend Shared Function ToSqlite(v As Object) As Object
            If v Is Nothing Then Return DBNull.Value
            If TypeOf v Is Date Then Return CDate(v).ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture)
            If TypeOf v Is Boolean Then Return If(CBool(v), -1, 0)
            If TypeOf v Is Single OrElse TypeOf v Is Decimal Then Return CDbl(CDec(v))
            Return v
        End Function

        ' ---- lexer ----

        Private Shared Function Tk(sp As String, t As String) As Tok
            Return New Tok With {.K = "o"c, .T = t, .B = t, .Sp = sp}
        End Function

        Private Shared Function Q(name As String) As String
            Return """" & name.Replace("""", """""") & """"
        End Function

        Private Shared Function Lex(sql As String) As List(Of Tok)
            Dim ts As New List(Of Tok), i = 0, n = sql.Length
            While i < n
                Dim j = i
                While j < n AndAlso Char.IsWhiteSpace(sql(j))
                    j += 1
                End While
                Dim t As New Tok With {.Sp = sql.Substring(i, j - i), .K = "o"c}
                i = j
                If i >= n Then Exit While
                Dim c = sql(i)
                If c = "'"c OrElse c = """"c OrElse c = "["c OrElse c = "#"c Then
                    Dim close = If(c = "["c, "]"c, c), sb As New Text.StringBuilder
                    j = i + 1
                    While j < n
                        If sql(j) = close Then
                            If (c = "'"c OrElse c = """"c) AndAlso j + 1 < n AndAlso sql(j + 1) = close Then
                                j += 1
                            Else
                                Exit While
                            End If
                        End If
                        sb.Append(sql(j))
                        j += 1
                    End While
                    t.B = sb.ToString()
                    i = j + 1
                    t.K = If(c = "["c, "i"c, "s"c)
                    t.T = If(c = "["c, Q(t.B), "'" & If(c = "#"c, JetDate(t.B), t.B).Replace("'", "''") & "'")
                ElseIf Char.IsLetterOrDigit(c) OrElse c = "_"c Then
                    j = i
                    While j < n AndAlso (Char.IsLetterOrDigit(sql(j)) OrElse sql(j) = "_"c OrElse sql(j) = "$"c OrElse (Char.IsDigit(c) AndAlso sql(j) = "."c))
                        j += 1
                    End While
                    t.K = If(Char.IsDigit(c), "n"c, "w"c)
                    t.T = sql.Substring(i, j - i)
                    ' Jet's binary literal 0x1A2B (LONGBINARY values) is SQLite's X'1A2B'.
                    If t.T.StartsWith("0x", StringComparison.OrdinalIgnoreCase) Then t.T = "X'" & t.T.Substring(2) & "'"
                    i = j
                ElseIf c = "?"c Then
                    t.K = "p"c : t.T = "?" : i += 1
                Else
                    Dim two = If(i + 1 < n, sql.Substring(i, 2), "")
                    t.T = If(two = "<>" OrElse two = "<=" OrElse two = ">=", two, c.ToString())
                    i += t.T.Length
                    If t.T = "-" AndAlso ts.Count > 0 AndAlso ts.Last().T = "-" Then t.Sp = " "     ' 10--5 is 10 - -5, not a comment
                End If
                If t.B Is Nothing Then t.B = t.T
                ts.Add(t)
            End While
            Return ts
        End Function

        ' #date# literals are written in the current culture (or yyyy/MM/dd).
        Private Shared Function JetDate(s As String) As String
            Dim d As Date
            If Not Date.TryParse(s, CultureInfo.CurrentCulture, DateTimeStyles.None, d) AndAlso Not Date.TryParse(s, CultureInfo.InvariantCulture, DateTimeStyles.None, d) Then
                Throw New OleDbException("Syntax error in date in query expression '#" & s & "#'.", OleDbException.EFail)
            End If
            Return d.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture)
        End Function

        Private Shared Function Text(ts As List(Of Tok), Optional a As Integer = 0, Optional b As Integer = -1) As String
            Dim sb As New Text.StringBuilder
            For i = a To If(b < 0, ts.Count, b) - 1
                sb.Append(ts(i).Sp).Append(ts(i).T)
            Next
            Return sb.ToString()
        End Function

        ' The index of the ")" that closes the "(" at i.
        Private Shared Function Close(ts As List(Of Tok), i As Integer) As Integer
            Dim d = 0
            For j = i To ts.Count - 1
                If ts(j).T = "(" Then d += 1
                If ts(j).T = ")" Then d -= 1
                If d = 0 Then Return j
            Next
            Return ts.Count
        End Function

        ' The index of a keyword outside parentheses, from "from" on; -1 if none.
        Private Shared Function Find(ts As List(Of Tok), word As String, from As Integer) As Integer
            Dim d = 0
            For i = from To ts.Count - 1
                If ts(i).T = "(" Then d += 1
                If ts(i).T = ")" Then d -= 1
                If d = 0 AndAlso ts(i).U() = word Then Return i
            Next
            Return -1
        End Function

        ' ---- other files ----

        Private Function AliasOf(body As String) As String
            Dim m = Regex.Match(body, "DATABASE=([^;]*)", RegexOptions.IgnoreCase)
            Dim f = Path.GetFullPath(If(m.Success, m.Groups(1).Value, body).Replace("\"c, "/"c))
            If Not File.Exists(f) AndAlso File.Exists(f & ".mdb") Then f &= ".mdb"     ' a name without extension is an .mdb
            If f = MainFile Then Return "main"
            If Not Attached.ContainsKey(f) Then
                If Not File.Exists(f) Then Throw New OleDbException("Could not find file '" & f & "'.", OleDbException.EFail)
                Attached(f) = "jet" & (Attached.Count + 1)
            End If
            Return Attached(f)
        End Function

        ' [path\file.mdb].[Table] and [;DATABASE=path].[Table] name the file's alias; "T IN 'file'" (also
        ' IN '' [;DATABASE=file]) puts the alias before T, or before the table of "INSERT INTO T (…) IN 'file'".
        Private Sub Files(ts As List(Of Tok))
            Dim i = 0
            While i < ts.Count
                Dim t = ts(i)
                If t.K = "i"c AndAlso i + 1 < ts.Count AndAlso ts(i + 1).T = "." AndAlso Regex.IsMatch(t.B, "[\\/;]|\.(mdb|accdb|ap)$", RegexOptions.IgnoreCase) Then
                    t.K = "w"c : t.T = AliasOf(t.B)
                ElseIf t.U() = "IN" AndAlso i > 0 AndAlso i + 1 < ts.Count AndAlso ts(i + 1).K = "s"c Then
                    Dim f = ts(i + 1).B, cnt = 2
                    If f = "" AndAlso i + 2 < ts.Count AndAlso ts(i + 2).K = "i"c Then f = ts(i + 2).B : cnt = 3
                    ts.RemoveRange(i, cnt)
                    Dim j = i - 1, d = 0
                    If ts(j).T = ")" Then
                        Do
                            If ts(j).T = ")" Then d += 1
                            If ts(j).T = "(" Then d -= 1
                            j -= 1
                        Loop Until d = 0
                    End If
                    Qualify(ts, j, AliasOf(f))
                    i += 1
                End If
                i += 1
            End While
        End Sub

        Private Shared Sub Qualify(ts As List(Of Tok), i As Integer, schema As String)
            If i + 1 < ts.Count AndAlso ts(i + 1).T = "." OrElse i > 0 AndAlso ts(i - 1).T = "." Then Return
            ts.Insert(i, New Tok With {.K = "w"c, .T = schema, .B = schema, .Sp = ts(i).Sp})
            ts(i + 1).Sp = ""
            ts.Insert(i + 1, Tk("", "."))
        End Sub

        ' The table written to stays in this file even when an attached one has the same name.
        Private Sub Target(ts As List(Of Tok), i As Integer)
            If Attached.Count > 0 AndAlso i < ts.Count Then Qualify(ts, i, "main")
        End Sub

        ' ---- expressions ----

        ' True/False, LIKE patterns with * and ?, and "?" parameters, which become @p0, @p1, … in order.
        ' (Mod and Jet's real "/" are JetSql.RewriteExpressions'.)
        Private Shared Sub Words(ts As List(Of Tok))
            Dim np = 0
            For i = 0 To ts.Count - 1
                Dim t = ts(i)
                Dim plain = Not (i + 1 < ts.Count AndAlso ts(i + 1).T = "(") AndAlso Not (i > 0 AndAlso ts(i - 1).T = ".")
                If plain AndAlso t.U() = "TRUE" Then
                    t.K = "n"c : t.T = "-1"
                ElseIf plain AndAlso t.U() = "FALSE" Then
                    t.K = "n"c : t.T = "0"
                ElseIf t.K = "s"c AndAlso i > 0 AndAlso ts(i - 1).U() = "LIKE" Then
                    t.T = t.T.Replace("*"c, "%"c).Replace("?"c, "_"c)
                ElseIf t.K = "s"c AndAlso {i - 1, i + 1}.Any(Function(k) k >= 0 AndAlso k < ts.Count AndAlso {"=", "<>", "<", ">", "<=", ">="}.Contains(ts(k).T)) Then
                    t.T &= " COLLATE NOCASE"        ' Jet compares text without regard to case
                ElseIf t.K = "p"c Then
                    t.T = "@p" & np : np += 1
                End If
            Next
        End Sub

        ' Jet's operators that SQLite lacks: a ^ b → JetPower(a, b), a \ b → JetIntDiv(a, b) (^ binds above all, \ below
        ' * and /), "a" + "b" → 'a' || 'b' (+ of two texts joins them), and a date ± n → JetDatePlus(date, n, ±1).
        Private Shared Sub Ops(ts As List(Of Tok))
            Dim dates = {"DATE", "NOW", "DATEADD", "DATESERIAL", "CDATE", "JETDATEPLUS"}
            For Each op In {"^", "\", "+-"}
                Dim i = 1
                While i < ts.Count - 1
                    If ts(i).K = "o"c AndAlso op.Contains(ts(i).T) Then
                        Dim a = Operand(ts, i, -1, op = "\")
                        If op.Length = 1 Then
                            Wrap(ts, a, i, Operand(ts, i, 1, op = "\"), If(op = "^", "JetPower", "JetIntDiv"), {})
                            i = a
                        ElseIf ts(i - 1).K = "s"c AndAlso ts(i + 1).K = "s"c AndAlso ts(i).T = "+" Then
                            ts(i).T = "||"
                        ElseIf dates.Contains(ts(a).U()) OrElse Regex.IsMatch(ts(a).T, "^'\d{4}-\d\d-\d\d \d\d:\d\d:\d\d'") Then
                            Wrap(ts, a, i, Operand(ts, i, 1, True), "JetDatePlus", {Tk("", ","), Tk("", ts(i).T & "1")})
                            i = a
                        End If
                    End If
                    i += 1
                End While
            Next
        End Sub

        ' The first (dir -1) or last (dir 1) token of the operand beside the operator at i: a value, a name (a.b), a
        ' call or a (…) group, with a sign on the right; with mul, such terms joined by * and /.
        Private Shared Function Operand(ts As List(Of Tok), i As Integer, dir As Integer, mul As Boolean) As Integer
            Dim j = i + dir
            Do
                If dir > 0 AndAlso (ts(j).T = "-" OrElse ts(j).T = "+") Then j += 1
                If dir > 0 AndAlso j + 1 < ts.Count AndAlso ts(j).K = "w"c AndAlso ts(j + 1).T = "(" Then j += 1
                If dir > 0 AndAlso ts(j).T = "(" Then j = Close(ts, j)
                If dir < 0 AndAlso ts(j).T = ")" Then
                    Dim d = 0
                    Do
                        If ts(j).T = ")" Then d += 1
                        If ts(j).T = "(" Then d -= 1
                        If d = 0 Then Exit Do
                        j -= 1
                    Loop
                    If j > 0 AndAlso ts(j - 1).K = "w"c AndAlso Not Stops.Contains(ts(j - 1).T) Then j -= 1
                End If
                While j + 2 * dir >= 0 AndAlso j + 2 * dir < ts.Count AndAlso ts(j + dir).T = "."
                    j += 2 * dir
                End While
                If Not (mul AndAlso j + 2 * dir >= 0 AndAlso j + 2 * dir < ts.Count AndAlso (ts(j + dir).T = "*" OrElse ts(j + dir).T = "/")) Then Return j
                j += 2 * dir
            Loop
        End Function

        ' ts(a … i-1) op ts(i+1 … b) → fn(left, right, more…)
        Private Shared Sub Wrap(ts As List(Of Tok), a As Integer, i As Integer, b As Integer, fn As String, more As Tok())
            Dim l = ts.GetRange(a, i - a), r = ts.GetRange(i + 1, b - i), sp = ts(a).Sp
            l(0).Sp = "" : r(0).Sp = ""
            ts.RemoveRange(a, b - a + 1)
            ts.InsertRange(a, {New Tok With {.K = "w"c, .T = fn, .B = fn, .Sp = sp}, Tk("", "(")}.Concat(l).Concat({Tk("", ",")}).Concat(r).Concat(more).Concat({Tk("", ")")}))
        End Sub

        ' a & b → (JetText(a)||JetText(b)): Jet's & takes Null as "" and writes numbers and dates as VBA's CStr does.
        Private Shared Function Cat(ts As List(Of Tok), a As Integer, b As Integer) As List(Of Tok)
            Dim res As New List(Of Tok), seg As New List(Of List(Of Tok)) From {New List(Of Tok)}
            Dim flush = Sub()
                            If seg.Count = 1 Then
                                res.AddRange(seg(0))
                            Else
                                res.Add(Tk(If(seg(0).Count > 0, seg(0)(0).Sp, " "), "("))
                                For k = 0 To seg.Count - 1
                                    If seg(k).Count > 0 Then seg(k)(0).Sp = ""
                                    If k > 0 Then res.Add(Tk("", "||"))
                                    res.Add(Tk("", "JetText("))
                                    res.AddRange(seg(k))
                                    res.Add(Tk("", ")"))
                                Next
                                res.Add(Tk("", ")"))
                            End If
                            seg.Clear()
                            seg.Add(New List(Of Tok))
                        End Sub
            Dim i = a
            While i < b
                Dim t = ts(i)
                If t.T = "(" Then
                    Dim e = Math.Min(Close(ts, i), b)
                    seg.Last().Add(t)
                    seg.Last().AddRange(Cat(ts, i + 1, e))
                    If e < b Then seg.Last().Add(ts(e))
                    i = e + 1
                    Continue While
                End If
                Dim fn = i + 1 < b AndAlso ts(i + 1).T = "(" AndAlso (t.U() = "LEFT" OrElse t.U() = "RIGHT")
                If t.K <> "s"c AndAlso t.K <> "i"c AndAlso Stops.Contains(t.T) AndAlso Not fn Then
                    flush()
                    res.Add(t)
                ElseIf t.T = "&" Then
                    seg.Add(New List(Of Tok))
                Else
                    seg.Last().Add(t)
                End If
                i += 1
            End While
            flush()
            Return res
        End Function

        ' ---- running ----

        Private Function Cmd(sql As String) As SqliteCommand
            Dim c = Db.CreateCommand()
            c.CommandText = sql
            For k = 0 To Prm.Count - 1
                c.Parameters.Add(New SqliteParameter("@p" & k, Prm(k)))
            Next
            Return c
        End Function

        Private Function Exec(sql As String) As Integer
            Using c = Cmd(sql)
                Return c.ExecuteNonQuery()
            End Using
        End Function

        Friend Function Run(sql As String, reader As Boolean, behavior As CommandBehavior) As Object
            Dim ts = Lex(sql)
            While ts.Count > 0 AndAlso ts(ts.Count - 1).T = ";"
                ts.RemoveAt(ts.Count - 1)
            End While
            Files(ts)
            Words(ts)
            Ops(ts)
            If ts.Exists(Function(t) t.T = "&") Then ts = Cat(ts, 0, ts.Count)
            For Each a In Attached
                Exec("ATTACH DATABASE '" & a.Key.Replace("'", "''") & "' AS " & a.Value)
            Next
            Try
                Dim s = Statement(ts)
                If s Is Nothing Then Return If(reader, CObj(New OleDbDataReader({}, {}, New List(Of Object()))), Done)
                s = JetSql.RewriteExpressions(s)
                If Not reader Then Return Exec(s)
                Using c = Cmd(s), r = c.ExecuteReader(behavior And Not CommandBehavior.CloseConnection)
                    Return New OleDbDataReader(r, behavior)
                End Using
            Finally
                For Each a In Attached.Values
                    Exec("DETACH DATABASE " & a)
                Next
            End Try
        End Function

        ' The statement-level translation. Statements done here (SELECT INTO, DDL) return Nothing.
        Private Function Statement(ts As List(Of Tok)) As String
            If ts.Count = 0 Then Return Nothing
            Select Case ts(0).U()
                Case "SELECT"
                    Dim iInto = Find(ts, "INTO", 1), iFrom = Find(ts, "FROM", 1)
                    If iInto > 0 AndAlso (iFrom < 0 OrElse iInto < iFrom) Then SelectInto(ts, iInto, If(iFrom < 0, ts.Count, iFrom)) : Return Nothing
                Case "INSERT"
                    Target(ts, Find(ts, "INTO", 0) + 1)
                Case "UPDATE"
                    Target(ts, 1)
                    Dim iJoin = Find(ts, "JOIN", 1), iSet = Find(ts, "SET", 1)
                    If iJoin > 0 AndAlso iJoin < iSet Then Return UpdateJoin(ts, iJoin, iSet)
                    Dim iWhere = Find(ts, "WHERE", iSet), sets = ts.GetRange(iSet + 1, If(iWhere < 0, ts.Count, iWhere) - iSet - 1)
                    Unqualify(sets)
                    ts.RemoveRange(iSet + 1, If(iWhere < 0, ts.Count, iWhere) - iSet - 1)
                    ts.InsertRange(iSet + 1, sets)
                Case "DELETE"
                    ' DELETE * FROM, DELETE t.* FROM, DELETE field FROM
                    ts.RemoveRange(1, Find(ts, "FROM", 1) - 1)
                    Target(ts, 2)
                Case "CREATE"
                    Exec(Create(ts)) : Return Nothing
                Case "ALTER"
                    Alter(ts) : Return Nothing
                Case "DROP"
                    If ts(1).U() = "INDEX" Then Exec("DROP INDEX " & Q(ts(4).B & "_" & ts(2).B)) : Return Nothing
            End Select
            Return Text(ts)
        End Function

        ' SELECT … INTO t FROM …: t gets the declared types of the selected columns (or, for an expression,
        ' a type from its first value), then the rows. As in Jet an AutoNumber column stays one (SQLite has it
        ' only as the primary key); other keys and the defaults are not copied (the code adds the keys with ADD
        ' CONSTRAINT), but a Yes/No column stays one that holds No where a row gives no value.
        Private Sub SelectInto(ts As List(Of Tok), iInto As Integer, iFrom As Integer)
            Dim tgt = ts.GetRange(iInto + 1, iFrom - iInto - 1)
            Target(tgt, 0)
            Dim sel = JetSql.RewriteExpressions(Text(ts, 0, iInto) & Text(ts, iFrom))
            Dim cols As New List(Of String)
            Using c = Cmd(sel), r = c.ExecuteReader(CommandBehavior.KeyInfo)
                Dim has = r.Read(), st = r.GetSchemaTable(), auto = False
                For i = 0 To r.VisibleFieldCount - 1
                    Dim d = r.GetDataTypeName(i)
                    If Not auto AndAlso Equals(st.Rows(i)("IsAutoIncrement"), True) Then
                        d = "INTEGER PRIMARY KEY AUTOINCREMENT"
                        auto = True
                    ElseIf d = "" AndAlso has AndAlso Not r.IsDBNull(i) Then
                        Dim v = r.GetValue(i)
                        d = If(TypeOf v Is Long, "INTEGER", If(TypeOf v Is Double, "DOUBLE", If(TypeOf v Is Byte(), "LONGBINARY", If(DateText.IsMatch(v.ToString()), "DATETIME", "VARCHAR(255)"))))
                    End If
                    If JetType(d) Is GetType(Boolean) Then d &= " DEFAULT 0"
                    cols.Add(Q(r.GetName(i)) & " " & d)
                Next
            End Using
            Exec("CREATE TABLE " & Text(tgt).Trim() & " (" & String.Join(", ", cols) & ")")
            Done = Exec("INSERT INTO " & Text(tgt).Trim() & " " & sel)
        End Sub

        ' UPDATE a INNER JOIN b ON c SET a.x = … WHERE w → UPDATE a SET x = … FROM b WHERE (c) AND (w) (SET b.x: b and a swap)
        Private Shared Function UpdateJoin(ts As List(Of Tok), iJoin As Integer, iSet As Integer) As String
            Dim iOn = Find(ts, "ON", iJoin), iWhere = Find(ts, "WHERE", iSet), tEnd = iJoin
            If iWhere < 0 Then iWhere = ts.Count
            While {"INNER", "LEFT", "RIGHT", "OUTER"}.Contains(ts(tEnd - 1).U())
                tEnd -= 1
            End While
            Dim iNext = iSet         ' further joins after the first ON condition
            For Each w In {"INNER", "LEFT", "RIGHT", "JOIN"}
                Dim k = Find(ts, w, iOn)
                If k > 0 AndAlso k < iNext Then iNext = k
            Next
            Dim sets = ts.GetRange(iSet + 1, iWhere - iSet - 1), a = Text(ts, 1, tEnd), b = Text(ts, iJoin + 1, iOn)
            ' Jet updates the table the SET names: UPDATE a INNER JOIN b … SET b.x = … writes b.
            If sets.Count > 2 AndAlso sets(1).T = "." AndAlso String.Equals(sets(0).B, ts(iOn - 1).B, StringComparison.OrdinalIgnoreCase) Then
                Dim t = a : a = b : b = t
            End If
            Unqualify(sets)
            Return "UPDATE" & a & " SET" & Text(sets) & " FROM" & b & Text(ts, iNext, iSet) &
                   " WHERE (" & Text(ts, iOn + 1, iNext) & ")" & If(iWhere < ts.Count, " AND (" & Text(ts, iWhere + 1) & ")", "")
        End Function

        ' SET a.x = …, a.y = … → SET x = …, y = … (SQLite takes no table name before a SET column)
        Private Shared Sub Unqualify(sets As List(Of Tok))
            Dim d = 0
            For i = sets.Count - 1 To 0 Step -1
                If sets(i).T = ")" Then d += 1
                If sets(i).T = "(" Then d -= 1
                If d = 0 AndAlso (i = 0 OrElse sets(i - 1).T = ",") AndAlso i + 2 < sets.Count AndAlso sets(i + 1).T = "." Then
                    sets(i + 2).Sp = sets(i).Sp
                    sets.RemoveRange(i, 2)
                End If
            Next
        End Sub

        ' ---- DDL ----

        ' A Jet column definition → {name, SQLite definition}: COUNTER, AUTOINCREMENT and IDENTITY(…) become
        ' an autoincrementing INTEGER PRIMARY KEY; DEFAULT Now()/Date() become SQLite's local time; a bare
        ' value after the type ("INTEGER 0") is taken as the default; WITH COMPRESSION is dropped.
        Private Shared Function ColDef(ts As List(Of Tok)) As String()
            Dim o As New Text.StringBuilder, i = 1, n = ts.Count
            If ts.Skip(1).Any(Function(t) {"COUNTER", "AUTOINCREMENT", "IDENTITY"}.Contains(t.U())) Then Return {ts(0).B, "INTEGER PRIMARY KEY AUTOINCREMENT"}
            If i < n AndAlso ts(i).K = "w"c AndAlso Not {"DEFAULT", "NOT", "NULL"}.Contains(ts(i).U()) Then
                o.Append(ts(i).T)
                i += 1
                If i < n AndAlso ts(i).T = "(" Then
                    Dim e = Close(ts, i)
                    o.Append(Text(ts, i, e + 1))
                    i = e + 1
                End If
                If i < n AndAlso (ts(i).K = "s"c OrElse ts(i).K = "n"c OrElse ts(i).T = "-") Then o.Append(" DEFAULT")
            End If
            While i < n
                Dim t = ts(i)
                i += 1
                If t.U() = "WITH" Then i += 1 : Continue While
                o.Append(t.Sp).Append(t.T)
                If t.U() = "DEFAULT" AndAlso i < n AndAlso (ts(i).U() = "NOW" OrElse ts(i).U() = "DATE") Then
                    o.Append(" (strftime('%Y-%m-%d " & If(ts(i).U() = "NOW", "%H:%M:%S", "00:00:00") & "','now','localtime'))")
                    i += 1
                    If i + 1 < n AndAlso ts(i).T = "(" AndAlso ts(i + 1).T = ")" Then i += 2
                End If
            End While
            ' A Yes/No column is never Null in Jet: a row added without it holds No (0).
            If n > 1 AndAlso JetType(ts(1).T) Is GetType(Boolean) AndAlso Not o.ToString().ToUpperInvariant().Contains(" DEFAULT") Then o.Append(" DEFAULT 0")
            Return {ts(0).B, o.ToString().Trim()}
        End Function

        ' Splits the tokens between a "(" at i and its ")" at the commas outside parentheses.
        Private Shared Function Items(ts As List(Of Tok), i As Integer) As List(Of List(Of Tok))
            Dim res As New List(Of List(Of Tok)) From {New List(Of Tok)}, e = Close(ts, i), j = i + 1
            While j < e
                If ts(j).T = "," Then
                    res.Add(New List(Of Tok))
                    j += 1
                ElseIf ts(j).T = "(" Then
                    Dim k = Close(ts, j)
                    res.Last().AddRange(ts.GetRange(j, k - j + 1))
                    j = k + 1
                Else
                    res.Last().Add(ts(j))
                    j += 1
                End If
            End While
            Return res
        End Function

        Private Shared Function Create(ts As List(Of Tok)) As String
            Dim iOn = Find(ts, "ON", 1)
            If iOn > 0 Then
                ' CREATE [UNIQUE] INDEX i ON t (…) [WITH …]
                Dim iIndex = Find(ts, "INDEX", 1), iWith = Find(ts, "WITH", iOn)
                ts(iIndex + 1).T = Q(ts(iOn + 1).B & "_" & ts(iIndex + 1).B)
                Return Text(ts, 0, If(iWith < 0, ts.Count, iWith))
            End If
            Dim iP = ts.FindIndex(Function(t) t.T = "("), defs As New List(Of String), auto = False
            For Each it In Items(ts, iP)
                If {"CONSTRAINT", "PRIMARY", "UNIQUE", "FOREIGN", "CHECK"}.Contains(it(0).U()) Then
                    defs.Add(Text(it).Trim())
                Else
                    Dim c = ColDef(it)
                    auto = auto OrElse c(1).Contains("AUTOINCREMENT")
                    defs.Add(Q(c(0)) & " " & c(1))
                End If
            Next
            If auto Then defs.RemoveAll(Function(d) Not d.StartsWith("""") AndAlso d.ToUpperInvariant().Contains("PRIMARY"))
            Return Text(ts, 0, iP) & " (" & String.Join(", ", defs) & ")"
        End Function

        ' ALTER TABLE t ADD [COLUMN] …, ADD CONSTRAINT n PRIMARY KEY|UNIQUE (…), ALTER [COLUMN] c type,
        ' ALTER c SET DEFAULT v, DROP [COLUMN] c. What SQLite's ALTER TABLE cannot do rebuilds the table.
        Private Sub Alter(ts As List(Of Tok))
            Dim tb = ts(2).B, i = 4
            Select Case ts(3).U()
                Case "ADD"
                    If ts(4).U() = "CONSTRAINT" Then
                        Dim cols = Items(ts, ts.FindIndex(Function(t) t.T = "(")).Select(Function(it) it(0).B).ToList()
                        If ts(6).U() = "PRIMARY" Then
                            Rebuild(tb, Sub(cs) cs.ForEach(Sub(c) c(2) = If(cols.Contains(c(0), StringComparer.OrdinalIgnoreCase), "1", "")))
                        Else
                            Exec("CREATE UNIQUE INDEX " & Q(tb & "_" & ts(5).B) & " ON " & Q(tb) & " (" & String.Join(", ", cols.Select(AddressOf Q)) & ")")
                        End If
                        Return
                    End If
                    If ts(4).U() = "COLUMN" Then i = 5
                    Dim d = ColDef(ts.GetRange(i, ts.Count - i))
                    If d(1).Contains("PRIMARY KEY") OrElse d(1).Contains("DEFAULT (") Then
                        Rebuild(tb, Sub(cs) cs.Add({d(0), d(1), ""}))
                    Else
                        Exec("ALTER TABLE " & Q(tb) & " ADD COLUMN " & Q(d(0)) & " " & d(1))
                    End If
                Case "ALTER"
                    If ts(4).U() = "COLUMN" Then i = 5
                    Dim name = ts(i).B
                    If i + 1 < ts.Count AndAlso ts(i + 1).U() = "SET" Then
                        Dim d = ColDef(ts.GetRange(i, ts.Count - i).Where(Function(t, k) k <> 1).ToList())
                        Rebuild(tb, Sub(cs) cs.ForEach(Sub(c) If String.Equals(c(0), name, StringComparison.OrdinalIgnoreCase) Then c(1) = Regex.Replace(c(1), " DEFAULT .*$", "") & " " & d(1)))
                    Else
                        Dim d = ColDef(ts.GetRange(i, ts.Count - i))
                        Rebuild(tb, Sub(cs) cs.ForEach(Sub(c) If String.Equals(c(0), name, StringComparison.OrdinalIgnoreCase) Then c(1) = d(1)))
                    End If
                Case Else
                    Exec(Text(ts))
            End Select
        End Sub

        ' Makes the table anew from its columns {name, definition, "1" if in the primary key} after the
        ' change, copying the rows of the columns kept and the indexes.
        Private Sub Rebuild(tb As String, change As Action(Of List(Of String())))
            Dim cs As New List(Of String()), create As String, idx As New List(Of String)
            Using c = Cmd("SELECT name, sql FROM sqlite_master WHERE type = 'table' AND name = @t COLLATE NOCASE")
                c.Parameters.Add(New SqliteParameter("@t", tb))
                Using r = c.ExecuteReader()
                    If Not r.Read() Then Throw New OleDbException("Cannot find table '" & tb & "'.", OleDbException.EFail)
                    tb = r.GetString(0) : create = r.GetString(1)
                End Using
            End Using
            Using c = Cmd("PRAGMA table_info(" & Q(tb) & ")"), r = c.ExecuteReader()
                While r.Read()
                    Dim d = r.GetString(2) & If(r.GetInt64(3) <> 0, " NOT NULL", "") & If(r.IsDBNull(4), "", " DEFAULT (" & r.GetString(4) & ")")
                    If r.GetInt64(5) > 0 AndAlso create.ToUpperInvariant().Contains("AUTOINCREMENT") Then d = "INTEGER PRIMARY KEY AUTOINCREMENT"
                    cs.Add({r.GetString(1), d, If(r.GetInt64(5) > 0, "1", "")})
                End While
            End Using
            Using c = Cmd("SELECT sql FROM sqlite_master WHERE type = 'index' AND tbl_name = '" & tb.Replace("'", "''") & "' AND sql IS NOT NULL"), r = c.ExecuteReader()
                While r.Read()
                    idx.Add(r.GetString(0))
                End While
            End Using
            Dim old = cs.Select(Function(c) c(0)).ToList()
            change(cs)
            Dim inline = cs.Any(Function(c) c(1).Contains("PRIMARY KEY"))
            Dim defs = cs.Select(Function(c) Q(c(0)) & " " & c(1)).ToList()
            Dim pk = cs.Where(Function(c) c(2) = "1").Select(Function(c) Q(c(0))).ToList()
            If pk.Count > 0 AndAlso Not inline Then defs.Add("PRIMARY KEY (" & String.Join(", ", pk) & ")")
            Dim tmp = Q(tb & "__jet"), kept = String.Join(", ", cs.Where(Function(c) old.Contains(c(0))).Select(Function(c) Q(c(0))))
            Exec("BEGIN IMMEDIATE")
            Try
                Exec("CREATE TABLE " & tmp & " (" & String.Join(", ", defs) & ")")
                Exec("INSERT INTO " & tmp & " (" & kept & ") SELECT " & kept & " FROM " & Q(tb))
                Exec("DROP TABLE " & Q(tb))
                Exec("ALTER TABLE " & tmp & " RENAME TO " & Q(tb))
                idx.ForEach(Sub(s) Exec(s))
                Exec("COMMIT")
            Catch
                Exec("ROLLBACK")
                Throw
            End Try
        End Sub
    End Class

End Namespace
