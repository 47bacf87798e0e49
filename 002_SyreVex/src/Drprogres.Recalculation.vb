' Recalculates the records of PD_DATATABLE_DATA by applying each formula row of CustomDatatable to
' them, one record after another, while the form's progress bar advances. For each record the
' detail lines in DMDataLines are loaded first, when lines are enabled. Each formula's Siki is
' then expanded into an expression from the record's and its lines' field values and run through
' barcode checks, date functions, PF_ORIGINALKANSU and rounding. The result is stored in the field
' named by Keka. Formulas run in table order and store their results at once, so a later formula
' reads what an earlier one wrote. Line changes are saved to the database per record, header
' changes stay in the in-memory table, and the form closes with CustomSet set to Complete or
' Stop_.
Imports System.Data.OleDb

Imports System.Linq

Partial Public Class Drprogres
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the whole batch inside one Try, so the first exception from any record or formula ends
    ''' the batch. Records already done keep their in-memory changes, and line rows already saved
    ''' stay saved.
    ''' </summary>
    Private Sub Sretrecalucu()

        Try

            labelBackup.Text = "一括再計算中"
            ' The maximum equals the record count and each record adds one, so the bar is full
            ' exactly when the last record finishes. With no records the loop is skipped and the
            ' run still ends as Complete.
            With progressBar1
                .Minimum = 0
                .Maximum = PD_DATATABLE_DATA.Rows.Count
                .Value = 0
                .Visible = True
            End With

            Dim wkf_res As String = ""

            Dim wkf_siki As String = ""
            Dim wkf_cnt As Integer = 0
            Dim wkf_keka As String = ""
            Dim wkf_hasu As Boolean = False
            Dim wkf_moji As Boolean = False
            Dim wkf_fieldValue As String = Nothing
            Dim wkf_fieldVal As String = ""
            Dim wkf_field As String = ""
            Dim wkf_fieldData As String = ""
            Dim wkf_sql_l As String = Nothing
            Dim wkf_test As String = Nothing
            Dim wkf_L_No As Integer = 0
            Dim wkf_Datatable_L As New DataTable
            Dim wkf_stfieldp As String = Nothing
            Dim wkf_stfieldn As String = Nothing
            Dim wkf_is_MultiRecord As Boolean = False
            Dim wkf_sql As String = Nothing
            Dim wkf_sql_lc As String = Nothing
            Dim wkf_oleadp_L As New OleDb.OleDbDataAdapter
            Dim wkf_datatable_L_re As New DataTable
            Dim wkf_datatable_L_row As Integer = 0
            Dim wkf_datatable_L_column As Integer = 0
            Dim wkf_Lcolumn As String = ""
            Dim wkf_flgCheck As Boolean = False
            Dim wkf_stfield As String
            Dim wkf_max_cnt As String

            For wkf_set As Integer = 0 To PD_DATATABLE_DATA.Rows.Count - 1

                ' The lines of the current record are fetched in L_No order, so the per-line pass
                ' index wkf_L_No matches the row index in wkf_datatable_L_re. When lines are
                ' disabled the table stays empty and every line branch below is skipped.
                If PD_SYSTEM_SETTING.sLinesCheck Then
                    wkf_Lcolumn = "Select * From DMDataLines Where D_No=? Order By L_No"
                    wkf_oleadp_L = New OleDb.OleDbDataAdapter(wkf_Lcolumn, PD_connection_DATA)
                    wkf_oleadp_L.SelectCommand.Parameters.AddWithValue("@D_No", PD_DATATABLE_DATA.Rows(wkf_set)("D_No"))
                    ' A fresh table for each record keeps the previous record's lines out of this
                    ' record's sums and per-line passes.
                    wkf_datatable_L_re = New DataTable
                    wkf_oleadp_L.Fill(wkf_datatable_L_re)
                End If


                Console.WriteLine("D_No=" + PD_DATATABLE_DATA.Rows(wkf_set)("D_No").ToString)
                ' Formulas are applied in CustomDatatable row order. For example, if row 0 writes
                ' F010 and row 1 reads [010], row 1 gets the value row 0 just stored.
                For i As Integer = 0 To CustomDatatable.Rows.Count - 1
                    wkf_is_MultiRecord = False
                    wkf_hasu = False
                    wkf_moji = False
                    '判定 -- 先頭が「文」の場合は文字列
                    wkf_siki = CustomDatatable.Rows(i)("Siki").ToString
                    ' An empty Siki makes Substring throw, which stops the whole batch through the
                    ' Catch below. A leading "文" marks a text formula, whose field values are
                    ' inserted without quoting and whose result skips numeric processing.
                    If wkf_siki.Substring(0, 1) = "文" Then
                        wkf_moji = True
                        wkf_siki = Mid(wkf_siki, 2, Len(wkf_siki) - 1)
                    End If
                    ' The result is rebuilt from nothing for each formula.
                    wkf_res = Nothing
                    ' Fields appear as the five-character token "[nnn]", since idx skips four and
                    ' Next adds one. For example, "Sum([001]+[002])" with both fields on the lines
                    ' becomes "[F001]+[F002]" and is summed over this record's stored lines. A
                    ' header field is inlined as its value. A formula shorter than three
                    ' characters takes the non-Sum path.
                    If wkf_siki.StartsWith("Sum", StringComparison.Ordinal) Then
                        '　その中header合計
                        For idx As Integer = 3 To wkf_siki.Length - 1
                            wkf_stfield = wkf_siki.Substring(idx, 1)
                            If wkf_stfield = "[" Then
                                wkf_fieldVal = wkf_siki.Substring(idx + 1, 3)
                                ' Membership is a substring search of the mask text for the "F"
                                ' name. A header value is pasted in unquoted here, unlike the
                                ' non-Sum path, because it becomes part of an SQL expression.
                                If PD_MASKLIST_CARD.IndexOf("F" & wkf_fieldVal) > -1 Then
                                    wkf_fieldData = PD_DATATABLE_DATA.Rows(wkf_set)("F" & wkf_fieldVal).ToString
                                    If wkf_fieldData = Nothing Then
                                        wkf_res &= "0"
                                    Else
                                        wkf_res &= wkf_fieldData
                                    End If
                                Else
                                    If PD_SYSTEM_SETTING.sLinesCheck Then
                                        If PD_MASKLIST_LINE.IndexOf("F" & wkf_fieldVal) > -1 Then
                                            wkf_res = wkf_res & "[F" & wkf_fieldVal & "]"
                                        End If
                                    End If
                                End If
                                idx = idx + 4
                            Else
                                wkf_res &= wkf_siki.Substring(idx, 1)
                            End If
                        Next
                        ' Parentheses are stripped because the whole expression is wrapped in
                        ' Sum(...) in the query. For example, "[F001]+[F002]" becomes SELECT
                        ' Sum([F001]+[F002]) over the rows with this record's D_No. An empty
                        ' result is stored as "0".
                        If PD_SYSTEM_SETTING.sLinesCheck Then
                            wkf_res = wkf_res.Replace("(", "").Replace(")", "")
                            wkf_sql = "SELECT Sum(" & wkf_res & ") AS Total From DMDataLines Where D_No=" + PD_DATATABLE_DATA.Rows(wkf_set)("D_No").ToString
                            PD_command_DATA.CommandText = wkf_sql
                            ' The text is computed by the database, so the line values summed are
                            ' those stored for this record, not the edits to wkf_datatable_L_re
                            ' made by earlier formulas in this run.
                            wkf_fieldData = PF_EXECUTESCALAR(wkf_sql, giNM, False)
                            If wkf_fieldData = Nothing Then
                                wkf_res = "0"
                            Else
                                wkf_res = wkf_fieldData
                            End If
                        End If
                    Else
                        ' Line passes start at the first line, index 0. The jump back to calc
                        ' advances this index.
                        wkf_L_No = 0
' This label is the re-entry point of each per-line pass. wkf_res has been cleared before the
' jump, so each pass builds a fresh expression.
calc:                   wkf_flgCheck = False
                        For idx As Integer = 0 To wkf_siki.Length - 1
                            wkf_stfield = wkf_siki.Substring(idx, 1)
                            If wkf_stfield = "[" Then
                                wkf_fieldVal = wkf_siki.Substring(idx + 1, 3)
                                If PD_MASKLIST_CARD.IndexOf("F" & wkf_fieldVal) > -1 Then
                                    wkf_fieldData = PD_DATATABLE_DATA.Rows(wkf_set)("F" & wkf_fieldVal).ToString
                                    wkf_field = "F" & wkf_fieldVal
                                    If wkf_moji = True Then
                                        wkf_res &= wkf_fieldData
                                    Else
                                        ' Comparing a String to Nothing is also true for "". An
                                        ' empty field becomes the literal 0, and any other value
                                        ' is wrapped in double quotes. For example, "[001]*2" with
                                        ' F001 = 5 becomes "5" in quotes followed by *2.
                                        If wkf_fieldData = Nothing Then
                                            wkf_res &= "0"
                                        Else
                                            wkf_res = wkf_res & """" & wkf_fieldData & """"
                                        End If
                                    End If
                                Else
                                    If PD_SYSTEM_SETTING.sLinesCheck Then
                                        If PD_MASKLIST_LINE.IndexOf("F" & wkf_fieldVal) > -1 Then
                                            ' Reading any line field marks the formula as
                                            ' per-line, which later drives the repeat over all
                                            ' lines.
                                            wkf_is_MultiRecord = True
                                            ' When the record has fewer lines than the current
                                            ' index, or none, the line field reads as empty and so
                                            ' becomes 0 in a numeric formula.
                                            If wkf_datatable_L_re.Rows.Count > wkf_L_No Then
                                                wkf_fieldData = wkf_datatable_L_re.Rows(wkf_L_No)("F" & wkf_fieldVal).ToString
                                            Else
                                                wkf_fieldData = ""
                                            End If
                                            If wkf_moji = True Then
                                                wkf_res &= wkf_fieldData
                                            Else
                                                If wkf_fieldData = Nothing Then
                                                    wkf_res &= "0"
                                                Else
                                                    wkf_res = wkf_res & """" & wkf_fieldData & """"
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                                idx = idx + 4
                            Else
                                wkf_res &= wkf_siki.Substring(idx, 1)
                            End If
                        Next
                    End If

                    ' The scan looks for markers of the form "{M07" and "{M10" and passes the text
                    ' and the marker position to the matching barcode check function, which
                    ' returns the replacement text. Other "{" sequences are left unchanged.
                    If wkf_res <> "" Then
                        For idx = 0 To wkf_res.Length - 1
                            If wkf_res.Substring(idx, 1) = "{" Then
                                wkf_max_cnt = wkf_res.Substring(idx, 4)
                                Select Case wkf_max_cnt
                                    Case "{M07"
                                        wkf_res = PF_BARCODECHECK7(wkf_res, idx)
                                    Case "{M10"
                                        wkf_res = PF_BARCODECHECK10(wkf_res, idx)
                                End Select
                            End If
                        Next
                    End If
                    ' With no Keka the computed result is discarded and no per-line repeat
                    ' happens.
                    If CustomDatatable.Rows(i)("Keka").ToString <> Nothing Then

                        wkf_keka = CustomDatatable.Rows(i)("Keka").ToString
                        ' wkf_sql_lc collects the Keka targets of the current pass as a comma list
                        ' and is cleared on each per-line jump.
                        If wkf_sql_lc = Nothing Then
                        Else
                            wkf_sql_lc = wkf_sql_lc & ","
                        End If
                        wkf_sql_lc = wkf_sql_lc & wkf_keka

                        If wkf_moji = True Then
                            wkf_fieldValue = wkf_res
                        Else
                            ' Every "=" is removed before the date functions are resolved.
                            wkf_res = wkf_res.Replace("=", Nothing)
                            ' Only the first "+" counts, and its test comes before the test for
                            ' "-". The text after it must convert with CInt, or the batch stops.
                            ' For example, "DATE()+7" gives today plus seven days as yyyy/MM/dd. A
                            ' "+" with no date function leaves the text unchanged.
                            If wkf_res.IndexOf("+") > -1 Then
                                If wkf_res.IndexOf("DATE()", StringComparison.OrdinalIgnoreCase) > -1 Then
                                    Dim _date As Date = DateTime.Today
                                    _date = _date.AddDays(CInt(wkf_res.Substring(wkf_res.IndexOf("+") + 1)))
                                    wkf_res = _date.ToString("yyyy/MM/dd")
                                ElseIf wkf_res.IndexOf("DAY()", StringComparison.OrdinalIgnoreCase) > -1 Then
                                    Dim _date As Date = DateTime.Today
                                    _date = _date.AddDays(CInt(wkf_res.Substring(wkf_res.IndexOf("+") + 1)))
                                    wkf_res = _date.ToString("dd")
                                ElseIf wkf_res.IndexOf("MONTH()", StringComparison.OrdinalIgnoreCase) > -1 Then
                                    Dim _date As Date = DateTime.Today
                                    _date = _date.AddMonths(CInt(wkf_res.Substring(wkf_res.IndexOf("+") + 1)))
                                    wkf_res = _date.ToString("MM")
                                ElseIf wkf_res.IndexOf("YEAR()", StringComparison.OrdinalIgnoreCase) > -1 Then
                                    Dim _date As Date = DateTime.Today
                                    _date = _date.AddYears(CInt(wkf_res.Substring(wkf_res.IndexOf("+") + 1)))
                                    wkf_res = _date.ToString("yyyy")
                                End If
                            ElseIf wkf_res.IndexOf("-") > -1 Then
                                If wkf_res.IndexOf("DATE()", StringComparison.OrdinalIgnoreCase) > -1 Then
                                    Dim _date As Date = DateTime.Today
                                    ' The substring starts at the "-" itself, so CInt returns a
                                    ' negative offset. For example, "MONTH()-1" moves back one
                                    ' month and returns it as two digits, "MM".
                                    _date = _date.AddDays(CInt(wkf_res.Substring(wkf_res.IndexOf("-"))))
                                    wkf_res = _date.ToString("yyyy/MM/dd")
                                ElseIf wkf_res.IndexOf("DAY()", StringComparison.OrdinalIgnoreCase) > -1 Then
                                    Dim _date As Date = DateTime.Today
                                    _date = _date.AddDays(CInt(wkf_res.Substring(wkf_res.IndexOf("-"))))
                                    wkf_res = _date.ToString("dd")
                                ElseIf wkf_res.IndexOf("MONTH()", StringComparison.OrdinalIgnoreCase) > -1 Then
                                    Dim _date As Date = DateTime.Today
                                    _date = _date.AddMonths(CInt(wkf_res.Substring(wkf_res.IndexOf("-"))))
                                    wkf_res = _date.ToString("MM")
                                ElseIf wkf_res.IndexOf("YEAR()", StringComparison.OrdinalIgnoreCase) > -1 Then
                                    Dim _date As Date = DateTime.Today
                                    _date = _date.AddYears(CInt(wkf_res.Substring(wkf_res.IndexOf("-"))))
                                    wkf_res = _date.ToString("yyyy")
                                End If
                            Else
                                ' Without an offset, only the first of DATE, DAY, MONTH and YEAR
                                ' found is replaced, in every occurrence and case-insensitively.
                                ' DATE() becomes a #yyyy/MM/dd# literal, and DAY() and MONTH()
                                ' become unpadded numbers, unlike the two-digit "dd" and "MM" of
                                ' the offset forms.
                                If wkf_res.IndexOf("DATE()", StringComparison.OrdinalIgnoreCase) > -1 Then
                                    wkf_res = Replace(wkf_res, "DATE()", "#" & Date.Today.Date.ToString("yyyy/MM/dd") & "#", 1, -1, CompareMethod.Text)
                                ElseIf wkf_res.IndexOf("DAY()", StringComparison.OrdinalIgnoreCase) > -1 Then
                                    wkf_res = Replace(wkf_res, "DAY()", Date.Today.Day.ToString, 1, -1, CompareMethod.Text)
                                ElseIf wkf_res.IndexOf("MONTH()", StringComparison.OrdinalIgnoreCase) > -1 Then
                                    wkf_res = Replace(wkf_res, "MONTH()", Date.Today.Month.ToString, 1, -1, CompareMethod.Text)
                                ElseIf wkf_res.IndexOf("YEAR()", StringComparison.OrdinalIgnoreCase) > -1 Then
                                    wkf_res = Replace(wkf_res, "YEAR()", Date.Today.Year.ToString, 1, -1, CompareMethod.Text)
                                End If
                            End If

                            ' The numeric text is passed through PF_ORIGINALKANSU with argument 1.
                            ' Whatever it returns must convert with CDbl when Keka begins with
                            ' "<", ">" or "=".
                            wkf_res = PF_ORIGINALKANSU(wkf_res, 1)
                            If wkf_hasu = False Then
                                ' Exponent notation is expanded into a fixed decimal before CDbl.
                                ' The whole exponent is read, and only negative exponents are
                                ' expanded. For example, "1.5E-05" gives four
                                ' zeros plus "15", which is "0.000015". Both branches yield 16
                                ' characters, space-padded, because the "-" prefix takes one of
                                ' them.
                                Dim wkf_exp As Integer = 0
                                If wkf_res.IndexOf("E") > -1 AndAlso Integer.TryParse(wkf_res.Substring(wkf_res.IndexOf("E") + 1), wkf_exp) AndAlso wkf_exp < 0 Then
                                    If wkf_res.Substring(0, 1) = "-" Then
                                        wkf_res = "-0." + (New String("0"c, -wkf_exp - 1) + wkf_res.Substring(1, wkf_res.IndexOf("E") - 1).Replace(".", "")).PadRight(13).Substring(0, 13)
                                    Else
                                        wkf_res = "0." + (New String("0"c, -wkf_exp - 1) + wkf_res.Substring(0, wkf_res.IndexOf("E")).Replace(".", "")).PadRight(14).Substring(0, 14)
                                    End If
                                End If

                                ' The first character of Keka picks the rounding. For example,
                                ' 12.5 gives 12 with "<", 13 with ">" and 12 with "=", because
                                ' Math.Round rounds a midpoint to the even value. Any other first
                                ' character stores the text as it is.
                                Select Case wkf_keka.Substring(0, 1)
                                    Case "<"
                                        wkf_fieldValue = Math.Floor(CDbl(wkf_res)).ToString
                                    Case ">"
                                        wkf_fieldValue = Math.Ceiling(CDbl(wkf_res)).ToString
                                    Case "="
                                        wkf_fieldValue = Math.Round(CDbl(wkf_res)).ToString
                                    Case Else
                                        wkf_fieldValue = wkf_res
                                End Select

                            Else
                                ' The other branch of the wkf_hasu test stores the fixed value
                                ' "0".
                                wkf_fieldValue = "0"
                            End If
                        End If


                        'Check mult/single recocrd
                        If wkf_keka.IndexOf("[") > -1 Then
                            ' A bracketed target is reduced to its three characters. For example,
                            ' "<[005]" becomes "005", and so writes to F005. A Keka without "[" is
                            ' used whole after "F".
                            wkf_keka = wkf_keka.Substring(wkf_keka.IndexOf("[") + 1, 3)
                        End If
                        wkf_sql_l = "F" & wkf_keka
                        If PD_MASKLIST_CARD.IndexOf(wkf_sql_l) > -1 Then

                            ' An empty result is stored as 0. The value is written to the
                            ' in-memory record row, so later formulas in this record read it.
                            PD_DATATABLE_DATA.Rows(wkf_set)(wkf_sql_l) = IIf(wkf_fieldValue = "", 0, wkf_fieldValue)

                        Else
                            If PD_SYSTEM_SETTING.sLinesCheck Then
                                ' A line target is written only to the row at the current pass
                                ' index, and only if that row exists. Writing it also marks the
                                ' formula as per-line, so it is repeated for every line.
                                If InStr(PD_MASKLIST_LINE, wkf_sql_l) > 0 Then
                                    wkf_is_MultiRecord = True
                                    With wkf_datatable_L_re
                                        If .Rows.Count > wkf_L_No Then
                                            .Rows(wkf_L_No)(wkf_sql_l) = IIf(wkf_fieldValue = "", 0, wkf_fieldValue)
                                        End If
                                    End With
                                End If
                            End If

                        End If

                        ' A formula other than Sum that reads or writes a detail-line field runs
                        ' once per line: it jumps back to calc with the next L_No until the last
                        ' line is done. wkf_is_MultiRecord is not cleared on the jump. With no
                        ' lines, the formula runs once with line fields read as empty.
                        If PD_SYSTEM_SETTING.sLinesCheck Then
                            If wkf_is_MultiRecord AndAlso Not wkf_siki.StartsWith("Sum", StringComparison.Ordinal) Then
                                If wkf_L_No < wkf_datatable_L_re.Rows.Count - 1 Then
                                    wkf_res = Nothing
                                    ' Clearing these keeps the next line's pass from appending to
                                    ' the previous line's expression and target list.
                                    wkf_sql_lc = Nothing
                                    wkf_L_No = wkf_L_No + 1
                                    Console.WriteLine("L_No=" + wkf_L_No.ToString)
                                    GoTo calc
                                End If
                            End If
                        End If
                    End If
                Next
                ' The record's recalculated lines are written back to DMDataLines before the next
                ' record's lines replace them.
                If PD_SYSTEM_SETTING.sLinesCheck Then
                    ' The command builder derives the update statements from the adapter's select
                    ' on DMDataLines. This needs that select to return a primary key column.
                    Dim wkf_cb_L As New OleDb.OleDbCommandBuilder(wkf_oleadp_L)
                    ' Only rows changed in this record's passes are sent to the database. When
                    ' lines are disabled this block is skipped, and nothing in this method saves
                    ' the header table.
                    wkf_oleadp_L.Update(wkf_datatable_L_re)
                    wkf_cb_L.Dispose()
                End If
                With progressBar1
                    .Value = .Value + 1
                End With
            Next


            ' Complete is set only when every record has finished without an exception.
            CustomSet = clsdRProgres.CustomSet.Complete
        Catch ex As Exception
            ' Any failure, such as a bad CInt or CDbl conversion or a database error, ends the
            ' batch with Stop_.
            MsgBox("一括再計算中にエラーが発生しました。")
            CustomSet = clsdRProgres.CustomSet.Stop_
        End Try
        ' The form reports OK whether the batch completed or stopped. The caller tells the two
        ' apart by CustomSet.
        Me.DialogResult = DialogResult.OK
        Me.Close()


    End Sub


End Class
