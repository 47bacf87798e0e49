' Part of the stand-in for the Access Database Engine's OLE DB provider (Microsoft.ACE.OLEDB.12.0), which runs the
' code's Jet SQL on SQLite through Mono.Data.Sqlite (/usr/lib/mono/4.5/Mono.Data.Sqlite.dll). This file gives SQLite
' the Jet (VBA) functions that the SQL and the users' formulas call, with VBA's meaning, and renames the calls whose
' Jet name SQLite keeps for itself or reads as a keyword. Dates travel as text 'yyyy-MM-dd HH:mm:ss'.
Imports System.Globalization
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Friend Module JetSql

        ' SQLite has date, time, format, round, instr and hex of its own, and reads left, right, isnull and asc as keywords.
        Private ReadOnly Renamed As String() = {"Date", "Time", "Format", "Round", "InStr", "Left", "Right", "IsNull", "Asc", "Hex"}
        Private Registered As Boolean

        ' Functions bind to the connections opened after this.
        Sub Register()
            SyncLock Renamed
                If Registered Then Return
                For Each t In GetType(JetSql).GetNestedTypes(Reflection.BindingFlags.NonPublic)
                    If t.IsSubclassOf(GetType(JetFn)) Then SqliteFunction.RegisterFunction(t)
                Next
                Registered = True
            End SyncLock
        End Sub

        ' After the statement-level translation: outside '…', "…" and […], the calls in Renamed get the prefix Jet,
        ' Now (bare or called) becomes (JetNow()), Mod becomes %, and / divides as reals, as Jet's / does.
        Function RewriteExpressions(sql As String) As String
            Dim r As New Text.StringBuilder, i = 0
            While i < sql.Length
                Dim c = sql(i), j = i + 1
                If c = "'"c OrElse c = """"c OrElse c = "["c Then
                    j = sql.IndexOf(If(c = "["c, "]"c, c), j) + 1
                    If j = 0 Then j = sql.Length
                    r.Append(sql, i, j - i)
                ElseIf c = "/"c Then
                    r.Append("*1.0/")
                ElseIf Char.IsLetter(c) OrElse c = "_"c Then
                    While j < sql.Length AndAlso (Char.IsLetterOrDigit(sql(j)) OrElse sql(j) = "_"c) : j += 1 : End While
                    Dim w = sql.Substring(i, j - i), k = j
                    While k < sql.Length AndAlso Char.IsWhiteSpace(sql(k)) : k += 1 : End While
                    Dim isCall = k < sql.Length AndAlso sql(k) = "("c, own = r.Length = 0 OrElse r(r.Length - 1) <> "."c
                    If own AndAlso String.Equals(w, "Now", StringComparison.OrdinalIgnoreCase) Then
                        w = "(JetNow())"
                        If isCall Then j = sql.IndexOf(")"c, k) + 1
                    ElseIf own AndAlso isCall AndAlso Renamed.Contains(w, StringComparer.OrdinalIgnoreCase) Then
                        w = "Jet" & w
                    ElseIf String.Equals(w, "Mod", StringComparison.OrdinalIgnoreCase) Then
                        w = "%"
                    End If
                    r.Append(w)
                Else
                    r.Append(c)
                End If
                i = j
            End While
            Return r.ToString
        End Function

        ' Mono.Data.Sqlite registers one class a function, named by its attribute; JetFn.Invoke runs them all.
        <SqliteFunction(Name:="IIf", Arguments:=-1)> Friend Class FnIIf : Inherits JetFn : End Class
        <SqliteFunction(Name:="Switch", Arguments:=-1)> Friend Class FnSwitch : Inherits JetFn : End Class
        <SqliteFunction(Name:="JetIsNull", Arguments:=1)> Friend Class FnIsNull : Inherits JetFn : End Class
        <SqliteFunction(Name:="JetText", Arguments:=1)> Friend Class FnText : Inherits JetFn : End Class
        <SqliteFunction(Name:="IsNumeric", Arguments:=1)> Friend Class FnIsNumeric : Inherits JetFn : End Class
        <SqliteFunction(Name:="Nz", Arguments:=-1)> Friend Class FnNz : Inherits JetFn : End Class
        <SqliteFunction(Name:="JetDate", Arguments:=0)> Friend Class FnDate : Inherits JetFn : End Class
        <SqliteFunction(Name:="JetNow", Arguments:=0)> Friend Class FnNow : Inherits JetFn : End Class
        <SqliteFunction(Name:="JetTime", Arguments:=0)> Friend Class FnTime : Inherits JetFn : End Class
        <SqliteFunction(Name:="JetFormat", Arguments:=-1)> Friend Class FnFormat : Inherits JetFn : End Class
        <SqliteFunction(Name:="Mid", Arguments:=-1)> Friend Class FnMid : Inherits JetFn : End Class
        <SqliteFunction(Name:="JetLeft", Arguments:=2)> Friend Class FnLeft : Inherits JetFn : End Class
        <SqliteFunction(Name:="JetRight", Arguments:=2)> Friend Class FnRight : Inherits JetFn : End Class
        <SqliteFunction(Name:="Len", Arguments:=1)> Friend Class FnLen : Inherits JetFn : End Class
        <SqliteFunction(Name:="JetInStr", Arguments:=-1)> Friend Class FnInStr : Inherits JetFn : End Class
        <SqliteFunction(Name:="Int", Arguments:=1)> Friend Class FnInt : Inherits JetFn : End Class
        <SqliteFunction(Name:="Fix", Arguments:=1)> Friend Class FnFix : Inherits JetFn : End Class
        <SqliteFunction(Name:="JetRound", Arguments:=-1)> Friend Class FnRound : Inherits JetFn : End Class
        <SqliteFunction(Name:="Sgn", Arguments:=1)> Friend Class FnSgn : Inherits JetFn : End Class
        <SqliteFunction(Name:="Val", Arguments:=1)> Friend Class FnVal : Inherits JetFn : End Class
        <SqliteFunction(Name:="CInt", Arguments:=1)> Friend Class FnCInt : Inherits JetFn : End Class
        <SqliteFunction(Name:="CLng", Arguments:=1)> Friend Class FnCLng : Inherits JetFn : End Class
        <SqliteFunction(Name:="CDbl", Arguments:=1)> Friend Class FnCDbl : Inherits JetFn : End Class
        <SqliteFunction(Name:="CStr", Arguments:=1)> Friend Class FnCStr : Inherits JetFn : End Class
        <SqliteFunction(Name:="CDate", Arguments:=1)> Friend Class FnCDate : Inherits JetFn : End Class
        <SqliteFunction(Name:="Chr", Arguments:=1)> Friend Class FnChr : Inherits JetFn : End Class
        <SqliteFunction(Name:="JetAsc", Arguments:=1)> Friend Class FnAsc : Inherits JetFn : End Class
        <SqliteFunction(Name:="StrConv", Arguments:=-1)> Friend Class FnStrConv : Inherits JetFn : End Class
        <SqliteFunction(Name:="UCase", Arguments:=1)> Friend Class FnUCase : Inherits JetFn : End Class
        <SqliteFunction(Name:="LCase", Arguments:=1)> Friend Class FnLCase : Inherits JetFn : End Class
        <SqliteFunction(Name:="Space", Arguments:=1)> Friend Class FnSpace : Inherits JetFn : End Class
        <SqliteFunction(Name:="String", Arguments:=2)> Friend Class FnString : Inherits JetFn : End Class
        <SqliteFunction(Name:="Year", Arguments:=1)> Friend Class FnYear : Inherits JetFn : End Class
        <SqliteFunction(Name:="Month", Arguments:=1)> Friend Class FnMonth : Inherits JetFn : End Class
        <SqliteFunction(Name:="Day", Arguments:=1)> Friend Class FnDay : Inherits JetFn : End Class
        <SqliteFunction(Name:="Hour", Arguments:=1)> Friend Class FnHour : Inherits JetFn : End Class
        <SqliteFunction(Name:="Minute", Arguments:=1)> Friend Class FnMinute : Inherits JetFn : End Class
        <SqliteFunction(Name:="Second", Arguments:=1)> Friend Class FnSecond : Inherits JetFn : End Class
        <SqliteFunction(Name:="DateAdd", Arguments:=3)> Friend Class FnDateAdd : Inherits JetFn : End Class
        <SqliteFunction(Name:="DateDiff", Arguments:=3)> Friend Class FnDateDiff : Inherits JetFn : End Class
        <SqliteFunction(Name:="DateSerial", Arguments:=3)> Friend Class FnDateSerial : Inherits JetFn : End Class
        <SqliteFunction(Name:="DatePart", Arguments:=-1)> Friend Class FnDatePart : Inherits JetFn : End Class
        <SqliteFunction(Name:="Weekday", Arguments:=-1)> Friend Class FnWeekday : Inherits JetFn : End Class
        <SqliteFunction(Name:="JetHex", Arguments:=1)> Friend Class FnHex : Inherits JetFn : End Class
        <SqliteFunction(Name:="Sqr", Arguments:=1)> Friend Class FnSqr : Inherits JetFn : End Class
        ' Operators that JetTranslate turns into calls: ^, \ and date ± days.
        <SqliteFunction(Name:="JetPower", Arguments:=2)> Friend Class FnPower : Inherits JetFn : End Class
        <SqliteFunction(Name:="JetIntDiv", Arguments:=2)> Friend Class FnIntDiv : Inherits JetFn : End Class
        <SqliteFunction(Name:="JetDatePlus", Arguments:=3)> Friend Class FnDatePlus : Inherits JetFn : End Class

        Friend Class JetFn
            Inherits SqliteFunction

            ' An exception thrown out of here leaves SQLite's statement running and its lock held, so a call that
            ' fails (where Jet stops the statement) gives Null.
            Public Overrides Function Invoke(a() As Object) As Object
                Try
                    Return Eval(Me.GetType().Name.Substring(2), a)
                Catch
                    Return Nothing
                End Try
            End Function
        End Class

        ' True is -1, as in Jet (and as the translated True).
        Private Function Eval(f As String, a() As Object) As Object
            Select Case f
                Case "IIf" : Return If(Tru(a(0)), a(1), If(a.Length > 2, a(2), Nothing))
                Case "Switch"
                    For i = 0 To a.Length - 2 Step 2
                        If Tru(a(i)) Then Return a(i + 1)
                    Next
                    Return Nothing
                Case "IsNull" : Return If(Nul(a(0)), -1, 0)
                Case "Text" : Return If(Nul(a(0)), "", AsText(a(0)))
                Case "IsNumeric" : Return If(Not Nul(a(0)) AndAlso IsNumeric(a(0)), -1, 0)
                Case "Nz" : Return If(Nul(a(0)), If(a.Length > 1, a(1), ""), a(0))
                Case "Date" : Return DateText(Today)
                Case "Now" : Return DateText(Now)
                Case "Time" : Return DateText(Date.FromOADate(0) + TimeOfDay.TimeOfDay)
            End Select
            ' Null in, Null out.
            If a.Any(AddressOf Nul) Then Return Nothing
            Select Case f
                Case "Format" : Return JetFormat(a(0), If(a.Length > 1, AsText(a(1)), ""))
                Case "Mid" : Return If(a.Length > 2, Mid(AsText(a(0)), CInt(a(1)), CInt(a(2))), Mid(AsText(a(0)), CInt(a(1))))
                Case "Left" : Return Strings.Left(AsText(a(0)), CInt(a(1)))
                Case "Right" : Return Strings.Right(AsText(a(0)), CInt(a(1)))
                Case "Len" : Return Len(AsText(a(0)))
                Case "InStr"
                    ' Jet compares text without regard to case unless told 0 (binary).
                    If a.Length = 2 Then Return InStr(AsText(a(0)), AsText(a(1)), CompareMethod.Text)
                    Return InStr(CInt(a(0)), AsText(a(1)), AsText(a(2)), If(a.Length > 3 AndAlso CInt(a(3)) = 0, CompareMethod.Binary, CompareMethod.Text))
                Case "Int" : Return If(TypeOf a(0) Is Long, a(0), Whole(Int(CDbl(a(0)))))
                Case "Fix" : Return If(TypeOf a(0) Is Long, a(0), Whole(Fix(CDbl(a(0)))))
                Case "Round" : Return Whole(Math.Round(CDbl(a(0)), If(a.Length > 1, CInt(a(1)), 0), MidpointRounding.ToEven))
                Case "Sgn" : Return Math.Sign(CDbl(a(0)))
                Case "Val" : Return Whole(Val(AsText(a(0))))
                Case "CInt" : Return CShort(a(0))
                Case "CLng" : Return CInt(a(0))
                Case "CDbl" : Return CDbl(a(0))
                Case "CStr" : Return AsText(a(0))
                Case "CDate" : Return DateText(AsDate(a(0)))
                Case "Chr" : Return CStr(Chr(CInt(a(0))))
                Case "Asc" : Return Asc(AsText(a(0)))
                Case "StrConv"
                    ' 64 (vbUnicode) would re-read the UTF-16 bytes as code page 932 text: one-to-one, so grouping and
                    ' comparing (all the code does with it) come out alike on the text as it is.
                    If CInt(a(1)) = 64 Then Return AsText(a(0))
                    Return StrConv(AsText(a(0)), CType(CInt(a(1)), VbStrConv), &H411)
                Case "UCase" : Return UCase(AsText(a(0)))
                Case "LCase" : Return LCase(AsText(a(0)))
                Case "Space" : Return Space(CInt(a(0)))
                Case "String" : Return StrDup(CInt(a(0)), If(TypeOf a(1) Is String, AsText(a(1))(0), Chr(CInt(a(1)))))
                Case "Year" : Return AsDate(a(0)).Year
                Case "Month" : Return AsDate(a(0)).Month
                Case "Day" : Return AsDate(a(0)).Day
                Case "Hour" : Return AsDate(a(0)).Hour
                Case "Minute" : Return AsDate(a(0)).Minute
                Case "Second" : Return AsDate(a(0)).Second
                Case "DateAdd" : Return DateText(DateAdd(AsText(a(0)), CDbl(a(1)), AsDate(a(2))))
                Case "DateDiff"
                    ' VBA counts the boundaries crossed (midnights, hours, minutes); .NET's DateDiff counts elapsed units.
                    Dim i = LCase(AsText(a(0))), d1 = AsDate(a(1)), d2 = AsDate(a(2))
                    Dim u = If(i = "d" OrElse i = "y", TimeSpan.TicksPerDay, If(i = "h", TimeSpan.TicksPerHour, If(i = "n", TimeSpan.TicksPerMinute, 1L)))
                    Return DateDiff(i, New Date(d1.Ticks - d1.Ticks Mod u), New Date(d2.Ticks - d2.Ticks Mod u))
                Case "DateSerial" : Return DateText(DateSerial(CInt(a(0)), CInt(a(1)), CInt(a(2))))
                Case "DatePart" : Return DatePart(AsText(a(0)), AsDate(a(1)))
                Case "Weekday" : Return Weekday(AsDate(a(0)), If(a.Length > 1, CType(CInt(a(1)), FirstDayOfWeek), FirstDayOfWeek.Sunday))
                Case "Hex" : Return Hex(CLng(a(0)))
                Case "Sqr" : Return Whole(Math.Sqrt(CDbl(a(0))))
                Case "Power" : Return Whole(CDbl(a(0)) ^ CDbl(a(1)))
                Case "IntDiv" : Return CLng(a(0)) \ CLng(a(1))
                Case "DatePlus"
                    ' a date less a date is the days between; a date plus or less a number of days is a date.
                    Dim d As Date
                    If Stored(a(1), d) Then Return AsDate(a(0)).ToOADate() - d.ToOADate()
                    Return DateText(Date.FromOADate(AsDate(a(0)).ToOADate() + CDbl(a(2)) * CDbl(a(1))))
            End Select
            Return Nothing
        End Function

        Private Function Nul(o As Object) As Boolean
            Return o Is Nothing OrElse TypeOf o Is DBNull
        End Function

        Private Function Tru(o As Object) As Boolean
            Return Not Nul(o) AndAlso CBool(o)
        End Function

        ' A real that is whole goes back as an integer, so that SQLite's || writes it as VBA does ("3", not "3.0").
        Private Function Whole(x As Double) As Object
            Return If(x = Math.Floor(x) AndAlso Math.Abs(x) < 1.0E+15, CObj(CLng(x)), x)
        End Function

        ' Reals are written with 15 digits, as VBA's CStr does, and dates (stored as text) as VBA writes them in Japan.
        Private Function AsText(o As Object) As String
            Dim d As Date
            If Stored(o, d) Then
                Return d.ToString(If(d.TimeOfDay.Ticks = 0, "yyyy/MM/dd", If(d.Date = Date.FromOADate(0), "H:mm:ss", "yyyy/MM/dd H:mm:ss")), CultureInfo.InvariantCulture)
            End If
            Return If(TypeOf o Is Double, DirectCast(o, Double).ToString(), CStr(o))
        End Function

        Private Function AsDate(o As Object) As Date
            Dim d As Date
            If Stored(o, d) Then Return d
            Return If(TypeOf o Is String, CDate(o), Date.FromOADate(CDbl(o)))
        End Function

        ' A date as the stand-in stores it (text 'yyyy-MM-dd HH:mm:ss').
        Private Function Stored(o As Object, ByRef d As Date) As Boolean
            Return TypeOf o Is String AndAlso Date.TryParseExact(CStr(o), "yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture, DateTimeStyles.None, d)
        End Function

        Private Function DateText(d As Date) As String
            Return d.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture)
        End Function

        ' VBA's Format: text patterns with @ and &, date patterns (y m d h n s in any case; m is minutes after h or
        ' before s), and otherwise numeric patterns, where .NET reads 0 # , . % as VBA does.
        Private Function JetFormat(v As Object, f As String) As String
            ' The named formats, as Japanese Windows writes them.
            Select Case LCase(f)
                Case "general number" : f = ""
                Case "currency" : f = "¥#,##0"
                Case "fixed" : f = "0.00"
                Case "standard" : f = "#,##0.00"
                Case "percent" : f = "0.00%"
                Case "short date" : f = "yyyy/mm/dd"
                Case "long date" : f = "yyyy年m月d日"
                Case "short time" : f = "hh:nn"
                Case "long time" : f = "h:nn:ss"
            End Select
            If f = "" Then Return AsText(v)
            If f.IndexOfAny("@&".ToCharArray) >= 0 Then
                ' Placeholders fill from the right: @ pads with a space, & with nothing.
                Dim s = AsText(v), r = "", j = s.Length
                For i = f.Length - 1 To 0 Step -1
                    If f(i) = "@"c OrElse f(i) = "&"c Then
                        j -= 1
                        r = If(j >= 0, s(j).ToString, If(f(i) = "@"c, " ", "")) & r
                    Else
                        r = f(i) & r
                    End If
                Next
                Return If(j > 0, s.Substring(0, j), "") & r
            End If
            If Text.RegularExpressions.Regex.Replace(f, """[^""]*""|\\.", "").ToLower.IndexOfAny("ymdhns".ToCharArray) < 0 Then
                Return If(IsNumeric(v), CDbl(v).ToString(f), AsText(v))
            End If
            Dim d As Date
            Try
                d = AsDate(v)
            Catch
                Return AsText(v)
            End Try
            Dim b As New Text.StringBuilder, k = 0, afterH = False
            While k < f.Length
                Dim c = Char.ToLower(f(k)), n = 1
                If c = "\"c AndAlso k + 1 < f.Length Then
                    b.Append(f(k + 1)) : k += 2 : Continue While
                ElseIf c = """"c Then
                    n = f.IndexOf(""""c, k + 1) : If n < 0 Then n = f.Length
                    b.Append(f, k + 1, n - k - 1) : k = n + 1 : Continue While
                End If
                While k + n < f.Length AndAlso Char.ToLower(f(k + n)) = c : n += 1 : End While
                Dim p = If(n > 1, "00", "0")
                Select Case c
                    Case "y"c : b.Append(If(n > 3, d.ToString("yyyy"), If(n > 1, d.ToString("yy"), d.DayOfYear.ToString)))
                    Case "m"c
                        Dim nx = f.Substring(k + n).TrimStart(" :./-".ToCharArray).ToLower
                        If afterH OrElse nx.StartsWith("s") Then
                            b.Append(d.Minute.ToString(p))
                        Else
                            b.Append(If(n > 3, d.ToString("MMMM"), If(n = 3, d.ToString("MMM"), d.Month.ToString(p))))
                        End If
                    Case "d"c : b.Append(If(n > 3, d.ToString("dddd"), If(n = 3, d.ToString("ddd"), d.Day.ToString(p))))
                    Case "h"c : b.Append(d.Hour.ToString(p))
                    Case "n"c : b.Append(d.Minute.ToString(p))
                    Case "s"c : b.Append(d.Second.ToString(p))
                    Case Else : b.Append(f, k, n)
                End Select
                If Char.IsLetter(c) Then afterH = (c = "h"c)
                k += n
            End While
            Return b.ToString
        End Function

    End Module

End Namespace
