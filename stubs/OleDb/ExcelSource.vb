' Part of the stand-in for the Access Database Engine's OLE DB provider (Microsoft.ACE.OLEDB.12.0), which runs the
' code's SQL on SQLite through Mono.Data.Sqlite (/usr/lib/mono/4.5/Mono.Data.Sqlite.dll). This file serves the Excel
' sources ("Excel 8.0" .xls, "Excel 12.0 Xml" .xlsx): the workbook is read with the NuGet package ExcelDataReader
' 3.9.0 into tables of an in-memory SQLite database, which the provider's SQL then reads.
Imports ExcelDataReader
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Friend Module ExcelSource

        ' Every sheet becomes the table <sheet>$. Columns are named from the first row (HDR=Yes; an empty or repeated
        ' name becomes Fn, and "." becomes "#" as in ACE) or F1, F2, … A column whose cells are all numbers is DOUBLE,
        ' all dates DATETIME, and any other TEXT with every value as text, as IMEX=1 reads mixed columns.
        Sub Fill(conn As SqliteConnection, path As String, hasHeader As Boolean)
            Using st = IO.File.OpenRead(path), rd = ExcelReaderFactory.CreateReader(st)
                Do
                    Dim rows As New List(Of Object())
                    While rd.Read()
                        Dim v(rd.FieldCount - 1) As Object
                        rd.GetValues(v)
                        rows.Add(v)
                    End While
                    ' The sheet runs from its first row with a value to its last, as ACE's used range does.
                    rows = rows.SkipWhile(Function(r) r.All(Function(x) x Is Nothing)).ToList
                    While rows.Count > 0 AndAlso rows(rows.Count - 1).All(Function(x) x Is Nothing)
                        rows.RemoveAt(rows.Count - 1)
                    End While
                    Dim n = Math.Max(rd.FieldCount, 1), cols(n - 1) As String, types(n - 1) As String
                    Dim data = rows.Skip(If(hasHeader, 1, 0)).ToList
                    For c = 0 To n - 1
                        Dim name = If(hasHeader AndAlso rows.Count > 0 AndAlso c < rows(0).Length, Convert.ToString(rows(0)(c)), "").Replace(".", "#")
                        If name = "" OrElse cols.Take(c).Contains(name, StringComparer.OrdinalIgnoreCase) Then name = "F" & (c + 1)
                        cols(c) = name
                        Dim vals = data.Select(Function(r) If(c < r.Length, r(c), Nothing)).Where(Function(x) x IsNot Nothing).ToList
                        types(c) = If(vals.Count = 0, "TEXT", If(vals.All(Function(x) TypeOf x Is Double), "DOUBLE", If(vals.All(Function(x) TypeOf x Is Date), "DATETIME", "TEXT")))
                    Next
                    Dim table = """" & (rd.Name & "$").Replace("""", """""") & """"
                    Using cmd = conn.CreateCommand(), tr = conn.BeginTransaction()
                        cmd.CommandText = "CREATE TABLE " & table & " (" & String.Join(",", cols.Select(Function(x, c) """" & x.Replace("""", """""") & """ " & types(c))) & ")"
                        cmd.ExecuteNonQuery()
                        cmd.CommandText = "INSERT INTO " & table & " VALUES (" & String.Join(",", Enumerable.Repeat("?", n)) & ")"
                        For c = 0 To n - 1 : cmd.Parameters.Add(New SqliteParameter) : Next
                        For Each r In data
                            For c = 0 To n - 1
                                Dim x = If(c < r.Length, r(c), Nothing)
                                cmd.Parameters(c).Value = If(x Is Nothing, DBNull.Value,
                                    If(types(c) = "DATETIME", DirectCast(x, Date).ToString("yyyy-MM-dd HH:mm:ss", Globalization.CultureInfo.InvariantCulture),
                                    If(types(c) = "DOUBLE", x, Convert.ToString(x))))
                            Next
                            cmd.ExecuteNonQuery()
                        Next
                        tr.Commit()
                    End Using
                Loop While rd.NextResult()
            End Using
        End Sub

    End Module

End Namespace
