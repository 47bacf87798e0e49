Module BasForm
    ''' <summary>
    ''' Module-wide loop index used by every mask-row For loop in this module; each loop resets it
    ''' at its start, and it keeps its last value between calls.
    ''' </summary>
    Private I As Integer

    ''' <summary>デフォルトカード形式セット【カードからカード作成する場合】</summary>
    ''' <param name="frmSet">処理中フォーム</param>
    ''' <param name="bolSet">処理中区分[True:更新　False:カード新規作成]</param>
    Public Sub PS_CARDDEFAULT(ByRef frmSet As Form, Optional ByVal bolSet As Boolean = False)

        Dim strDef As String = ""
        Dim bytKankyo As Byte = 1
        Dim strDefSet As String = ""
        Dim intDataNo As Integer = 0
        ' Receives the control's Tag parsed as an integer, which is then used as the index into
        ' PD_CARD_CONTROL.
        Dim intCardTag As Integer = 0
        Dim douVal As Double = 0
        Dim dteVal As Date

        ' The bound is inclusive, so Pb_MaskBasRow must be the last valid row index of
        ' PD_DATATABLE_MASKBAS, not the row count.
        For I = 0 To basMask.Pb_MaskBasRow
            '2010/07/08 
            With PD_DATATABLE_MASKBAS
                ' Comparing a string with Nothing through = treats Nothing as an empty string, so
                ' rows with an empty or null F_Def are skipped; this also guarantees the
                ' Substring(0, 1) calls below have at least one character.
                If Nothing = .Rows(I).Item("F_Def").ToString Then
                    Continue For
                End If
                bytKankyo = 1
                ' Type code passed on to PF_ORIGINALKANSU: 1 for "数値", 2 for "日付" or "日時", 3 for
                ' "チェック", and 0 for every other type.
                Select Case .Rows(I).Item("F_Type").ToString
                    Case "数値"
                        bytKankyo = 1
                    Case "日付", "日時"
                        bytKankyo = 2
                    Case "チェック"
                        bytKankyo = 3
                    Case Else
                        bytKankyo = 0
                End Select

                ' Only rows whose F_Section is False get a default; section rows fall through to
                ' the next row.
                If CType(.Rows(I).Item("F_Section"), Boolean) = False Then

                    strDef = .Rows(I).Item("F_Def").ToString

                    ' A leading "=" marks an expression, and the Replace removes every "=" in it.
                    ' Any other value is taken as a literal and wrapped in single quotes unless it
                    ' already starts and ends with the same kind of quote.
                    If strDef.Substring(0, 1) = "=" Then
                        strDef = strDef.Replace("=", "")
                    Else
                        If (strDef.Substring(0, 1) = """" And strDef.Substring(strDef.Length - 1, 1) = """") _
                        Or (strDef.Substring(0, 1) = "'" And strDef.Substring(strDef.Length - 1, 1) = "'") Then
                        Else
                            strDef = "'" & strDef & "'"
                        End If
                    End If
                    ' Offset form, e.g. "=DATE()+3" becomes "DATE()+3", the text after "+" is "3",
                    ' and the field gets today plus 3 days in yyyy/MM/dd. For a value that was
                    ' wrapped in quotes, TrimEnd drops the closing quote before the integer
                    ' conversion.
                    If strDef.IndexOf("+") > -1 Then
                        If strDef.IndexOf("DATE()", StringComparison.OrdinalIgnoreCase) > -1 Then
                            dteVal = Date.Today
                            dteVal = dteVal.AddDays(CType(strDef.Substring(strDef.IndexOf("+") + 1).TrimEnd("'"c, """"c), Integer))
                            strDefSet = dteVal.ToString("yyyy/MM/dd")
                        ElseIf strDef.IndexOf("DAY()", StringComparison.OrdinalIgnoreCase) > -1 Then
                            dteVal = Date.Today
                            dteVal = dteVal.AddDays(CType(strDef.Substring(strDef.IndexOf("+") + 1).TrimEnd("'"c, """"c), Integer))
                            strDefSet = dteVal.ToString("dd")
                        ElseIf strDef.IndexOf("MONTH()", StringComparison.OrdinalIgnoreCase) > -1 Then
                            dteVal = Date.Today
                            dteVal = dteVal.AddMonths(CType(strDef.Substring(strDef.IndexOf("+") + 1).TrimEnd("'"c, """"c), Integer))
                            strDefSet = dteVal.ToString("MM")
                        ElseIf strDef.IndexOf("YEAR()", StringComparison.OrdinalIgnoreCase) > -1 Then
                            dteVal = Date.Today
                            dteVal = dteVal.AddYears(CType(strDef.Substring(strDef.IndexOf("+") + 1).TrimEnd("'"c, """"c), Integer))
                            strDefSet = dteVal.ToString("yyyy")
                        Else
                            ' A "+" with none of the four date tokens is left for PF_ORIGINALKANSU
                            ' to evaluate with the type code.
                            strDefSet = PF_ORIGINALKANSU(strDef, bytKankyo)
                        End If
                    ElseIf strDef.IndexOf("-") > -1 Then
                        If strDef.IndexOf("DATE()", StringComparison.OrdinalIgnoreCase) > -1 Then
                            dteVal = Date.Today
                            dteVal = dteVal.AddDays(CType(strDef.Substring(strDef.IndexOf("-")), Integer))
                            strDefSet = dteVal.ToString("yyyy/MM/dd")
                        ElseIf strDef.IndexOf("DAY()", StringComparison.OrdinalIgnoreCase) > -1 Then
                            dteVal = Date.Today
                            dteVal = dteVal.AddDays(CType(strDef.Substring(strDef.IndexOf("-")), Integer))
                            strDefSet = dteVal.ToString("dd")
                        ElseIf strDef.IndexOf("MONTH()", StringComparison.OrdinalIgnoreCase) > -1 Then
                            dteVal = Date.Today
                            dteVal = dteVal.AddMonths(CType(strDef.Substring(strDef.IndexOf("-")), Integer))
                            strDefSet = dteVal.ToString("MM")
                        ElseIf strDef.IndexOf("YEAR()", StringComparison.OrdinalIgnoreCase) > -1 Then
                            dteVal = Date.Today
                            dteVal = dteVal.AddYears(CType(strDef.Substring(strDef.IndexOf("-")), Integer))
                            strDefSet = dteVal.ToString("yyyy")
                        Else
                            strDefSet = PF_ORIGINALKANSU(strDef, bytKankyo)
                        End If
                    Else
                        '2019/12　次年度対応

                        strDef = Replace(strDef, "DAY()", Date.Today.Day.ToString, 1, -1, CompareMethod.Text)
                        strDef = Replace(strDef, "MONTH()", Date.Today.Month.ToString, 1, -1, CompareMethod.Text)
                        strDef = Replace(strDef, "YEAR()", Date.Today.Year.ToString, 1, -1, CompareMethod.Text)
                        strDef = Replace(strDef, "DATE()", "#" & Date.Today.Date.ToString("yyyy/MM/dd") & "#", 1, -1, CompareMethod.Text)
                        strDefSet = PF_ORIGINALKANSU(strDef, bytKankyo)
                    End If
                    ' F_No is the data number that links this mask row to card controls through
                    ' PD_CARD_CONTROL(...).sDATANO.
                    intDataNo = .Rows(I).Item("F_No")

                    ' Form.Controls lists only the form's direct children, so controls placed
                    ' inside containers are not reached by this loop.
                    For Each objChild As Control In frmSet.Controls
                        ' Each control is handled inside its own Try. A missing Tag (ToString on
                        ' Nothing) or a Tag outside PD_CARD_CONTROL's range raises an exception
                        ' that is swallowed, and the loop moves to the next control.
                        Try
                            ' A Tag that is not an integer jumps to NEXT_CARD, the end of the Try
                            ' block, so the control is skipped.
                            If Integer.TryParse(objChild.Tag.ToString, intCardTag) Then
                            Else
                                GoTo NEXT_CARD
                            End If
                            If PD_CARD_CONTROL(intCardTag).sDATANO = intDataNo Then
                                ' In update mode (bolSet True) a default fills only controls whose
                                ' Text is empty; when creating a new card it overwrites whatever
                                ' the control holds.
                                If bolSet = True Then
                                    If objChild.Text = Nothing Then
                                        ' CS_MaxByteTextBox values are reformatted with the box's
                                        ' own Format according to its DataType. When the default
                                        ' does not parse as a date or number, the box keeps its
                                        ' current text.
                                        If TypeOf (objChild) Is CS_MaxByteTextBox Then
                                            With CType(objChild, CS_MaxByteTextBox)
                                                Select Case .DataType
                                                    Case "日付", "日時"
                                                        If Date.TryParse(strDefSet, dteVal) Then
                                                            .Text = dteVal.ToString(.Format)
                                                        End If
                                                    Case "数値"
                                                        If Double.TryParse(strDefSet, douVal) Then
                                                            .Text = douVal.ToString(.Format)
                                                        End If
                                                    Case Else
                                                        .Text = strDefSet
                                                End Select
                                            End With
                                        ElseIf TypeOf (objChild) Is ComboBox Then
                                            ' Combo boxes receive the default text unchanged, with
                                            ' no formatting.
                                            CType(objChild, ComboBox).Text = strDefSet
                                        End If
                                    End If
                                Else
                                    If TypeOf (objChild) Is CS_MaxByteTextBox Then
                                        With CType(objChild, CS_MaxByteTextBox)
                                            Select Case .DataType
                                                Case "日付", "日時"
                                                    If Date.TryParse(strDefSet, dteVal) Then
                                                        .Text = dteVal.ToString(.Format)
                                                    End If
                                                Case "数値"
                                                    If Double.TryParse(strDefSet, douVal) Then
                                                        .Text = douVal.ToString(.Format)
                                                    End If
                                                Case Else
                                                    .Text = strDefSet
                                            End Select
                                        End With
                                    ElseIf TypeOf (objChild) Is ComboBox Then
                                        CType(objChild, ComboBox).Text = strDefSet
                                    End If
                                End If
                            End If
NEXT_CARD:
                        Catch ex As Exception
                        End Try
                    Next

                End If
            End With
        Next

    End Sub

    ''' <summary>デフォルト値による更新SQL文作成</summary>
    Public Sub PS_DEFAULTUPDATESQL()
        Dim strDef As String = ""
        Dim bytKankyo As Byte = 1
        Dim strDefSet As String = Nothing
        Dim intDataNo As Integer = 0
        Dim intTarget As Integer
        Dim strSet As String = Nothing
        Dim bolSEL As Boolean = False

        For I = 0 To basMask.Pb_MaskBasRow
            '2010/07/08 
            With PD_DATATABLE_MASKBAS
                ' Section rows and rows with an empty F_Def are skipped before any SQL is built.
                If .Rows(I).Item("F_Section") = True Then
                    Continue For
                End If
                If Nothing = .Rows(I).Item("F_Def").ToString Then
                    Continue For
                End If
                bytKankyo = 1
                Select Case .Rows(I).Item("F_Type").ToString
                    Case "数値"
                        bytKankyo = 1
                    Case "日付", "日時"
                        bytKankyo = 2
                    Case "チェック"
                        bytKankyo = 3
                    Case Else
                        bytKankyo = 0
                End Select
                strDef = .Rows(I).Item("F_Def").ToString

                ' The same quoting rule as in PS_CARDDEFAULT: an expression loses its "=", and a
                ' plain value is wrapped in single quotes so the SELECT below returns it as a
                ' string.
                If strDef.Substring(0, 1) = "=" Then
                    strDef = strDef.Replace("=", "")
                Else
                    If (strDef.Substring(0, 1) = """" And strDef.Substring(strDef.Length - 1, 1) = """") _
                    Or (strDef.Substring(0, 1) = "'" And strDef.Substring(strDef.Length - 1, 1) = "'") Then
                    Else
                        strDef = "'" & strDef & "'"
                    End If
                End If
                intDataNo = .Rows(I).Item("F_No")

                ' Only the first occurrence of day(), month() and year() is rewritten,
                ' case-insensitively, into a database call on today, e.g. "MONTH()+1" becomes
                ' "Month(Date())+1". A result of -1 means not found and leaves the text unchanged.
                intTarget = strDef.ToLower.IndexOf("day()")
                Select Case intTarget
                    Case 0
                        strDef = "Day(Date())" & strDef.Substring(5)
                    Case Is > 0
                        strDef = strDef.Substring(0, intTarget) & "Day(Date())" & strDef.Substring(intTarget + 5)
                End Select
                intTarget = strDef.ToLower.IndexOf("month()")
                Select Case intTarget
                    Case 0
                        strDef = "Month(Date())" & strDef.Substring(7)
                    Case Is > 0
                        strDef = strDef.Substring(0, intTarget) & "Month(Date())" & strDef.Substring(intTarget + 7)
                End Select
                ' The inserted "Day(Date())" and "Month(Date())" contain no "()" right after day
                ' or month, so the later searches cannot match them again.
                intTarget = strDef.ToLower.IndexOf("year()")
                Select Case intTarget
                    Case 0
                        strDef = "Year(Date())" & strDef.Substring(6)
                    Case Is > 0
                        strDef = strDef.Substring(0, intTarget) & "Year(Date())" & strDef.Substring(intTarget + 6)
                End Select
                ' PF_EXECUTESCALAR runs on the work connection, so it is opened here when closed;
                ' it is not closed again in this method.
                If PD_connection_WORK.State = ConnectionState.Closed Then
                    PD_connection_WORK.Open()
                End If
                ' Evaluates the default as a one-column SELECT, e.g. " Select Month(Date())+1 As
                ' A1", and uses the returned value as the field's value.
                strDefSet = PF_EXECUTESCALAR(" Select " & strDef & " As A1", 1, True)
                'SQL文作成を行えるのかどうか？（更新時に数式片を一緒に行うことが出来ない為）
                '2010/04/02 チェック
                If Nothing = strDefSet Then
                    Continue For
                End If

                'SQL文作成開始
                If Not Nothing = strSet Then
                    strSet = strSet & ", "
                End If
                ' Column names are "F" plus the data number padded to three digits, e.g. F_No 7
                ' gives "F007 = ".
                strSet = strSet & "F" & intDataNo.ToString("000") & " = "
                Select Case bytKankyo
                    ' Text fields: surrounding # characters are removed first. The value is then
                    ' put in double quotes with any inner double quote doubled, e.g. ab"c becomes
                    ' "ab""c".
                    Case 0
                        '文字'数値　"
                        If "#" = strDefSet.Substring(0, 1) And "#" = strDefSet.Substring(strDefSet.Length - 1, 1) Then
                            strDefSet = strDefSet.Substring(1, strDefSet.Length - 2)
                        End If
                        strSet = strSet & """" & strDefSet.Replace("""", """""") & """"
                    ' Numeric and check fields are written raw, so the evaluated value must
                    ' already be a valid SQL literal.
                    Case 1, 3
                        'チェック
                        strSet = strSet & strDefSet

                    ' Date and datetime fields are wrapped in # as date literals.
                    Case 2
                        '#日付　　数値　#
                        strSet = strSet & "#" & strDefSet & "#"
                End Select

            End With
        Next

        '2012/10/01 更新SQL発行

        If Not Nothing = strSet Then
            ' The UPDATE runs only when DWData has rows. With an empty table the statement would
            ' affect nothing, and the retry loop below would never end.
            If Double.Parse(PF_EXECUTESCALAR("Select count(W_No) From DWData", 1, True)) > 0.0 Then
                PD_SQLWORK = "Update DWData Set " & strSet
                ' The statement is re-sent every 50 ms for as long as PF_EXECUTENONQUERY returns
                ' zero or less.
                Do While 0 >= PF_EXECUTENONQUERY(PD_SQLWORK, 1, True)
                    Call Threading.Thread.Sleep(50)
                Loop
            End If
        End If

        '2013/05/09 発注明細欄チェック
        If PD_SYSTEM_SETTING.sLinesCheck = True Then

            ' strSet is cleared so the header assignments already sent are not carried into the
            ' lines UPDATE.
            strSet = Nothing
            '2012/10/03 明細のデフォルト更新を追加
            For I = 0 To basMask.Pb_MaskLinRow

                '2010/07/08 
                With PD_DATATABLE_MASKDBL
                    ' The same evaluation as the header pass, but over the line mask table
                    ' PD_DATATABLE_MASKDBL up to Pb_MaskLinRow.
                    If .Rows(I).Item("F_Section") = True Then
                        Continue For
                    End If
                    If Nothing = .Rows(I).Item("F_Def").ToString Then
                        Continue For
                    End If
                    bytKankyo = 1
                    Select Case .Rows(I).Item("F_Type").ToString
                        Case "数値"
                            bytKankyo = 1
                        Case "日付", "日時"
                            bytKankyo = 2
                        Case "チェック"
                            bytKankyo = 3
                        Case Else
                            bytKankyo = 0
                    End Select
                    strDef = .Rows(I).Item("F_Def").ToString

                    If strDef.Substring(0, 1) = "=" Then
                        strDef = strDef.Replace("=", "")
                    Else
                        If (strDef.Substring(0, 1) = """" And strDef.Substring(strDef.Length - 1, 1) = """") _
                            Or (strDef.Substring(0, 1) = "'" And strDef.Substring(strDef.Length - 1, 1) = "'") Then
                        Else
                            strDef = "'" & strDef & "'"
                        End If
                    End If
                    intDataNo = .Rows(I).Item("F_No")

                    intTarget = strDef.ToLower.IndexOf("day()")
                    Select Case intTarget
                        Case 0
                            strDef = "Day(Date())" & strDef.Substring(5)
                        Case Is > 0
                            strDef = strDef.Substring(0, intTarget) & "Day(Date())" & strDef.Substring(intTarget + 5)
                    End Select
                    intTarget = strDef.ToLower.IndexOf("month()")
                    Select Case intTarget
                        Case 0
                            strDef = "Month(Date())" & strDef.Substring(7)
                        Case Is > 0
                            strDef = strDef.Substring(0, intTarget) & "Month(Date())" & strDef.Substring(intTarget + 7)
                    End Select
                    intTarget = strDef.ToLower.IndexOf("year()")
                    Select Case intTarget
                        Case 0
                            strDef = "Year(Date())" & strDef.Substring(6)
                        Case Is > 0
                            strDef = strDef.Substring(0, intTarget) & "Year(Date())" & strDef.Substring(intTarget + 6)
                    End Select
                    If PD_connection_WORK.State = ConnectionState.Closed Then
                        PD_connection_WORK.Open()
                    End If
                    strDefSet = PF_EXECUTESCALAR(" Select " & strDef & " As A1", 1, True)
                    'SQL文作成を行えるのかどうか？（更新時に数式片を一緒に行うことが出来ない為）
                    '2010/04/02 チェック
                    If Nothing = strDefSet Then
                        Continue For
                    End If

                    'SQL文作成開始
                    If Not Nothing = strSet Then
                        strSet = strSet & ", "
                    End If
                    strSet = strSet & "F" & intDataNo.ToString("000") & " = "
                    Select Case bytKankyo
                        ' Unlike the header pass, a text value that comes back wrapped in # is
                        ' quoted exactly as returned.
                        Case 0
                            '文字'数値　"
                            strSet = strSet & """" & strDefSet.Replace("""", """""") & """"
                        Case 1, 3
                            'チェック
                            strSet = strSet & strDefSet
                        Case 2
                            '#日付　　数値　#
                            strSet = strSet & "#" & strDefSet & "#"
                    End Select
                End With
            Next

            '2012/10/01 更新SQL発行

            If Not Nothing = strSet Then
                ' As with DWData, the count guard keeps the retry loop from spinning on an empty
                ' DWDataLines, and the UPDATE then sets every line row.
                If Double.Parse(PF_EXECUTESCALAR("Select count(W_No) From DWDataLines", 1, True)) > 0.0 Then
                    PD_SQLWORK = "Update DWDataLines Set " & strSet
                    Do While 0 >= PF_EXECUTENONQUERY(PD_SQLWORK, 1, True)
                        Call Threading.Thread.Sleep(50)
                    Loop
                End If
            End If
        End If
    End Sub

    ''' <summary>デフォルト値による更新SQL文作成</summary>
    Public Sub PS_DEFAULTUPDATESQL_LINE(ByVal intWorkNo As Long)
        Dim strDef As String = ""
        Dim bytKankyo As Byte = 1
        Dim strDefSet As String = Nothing
        Dim intDataNo As Integer = 0
        Dim intTarget As Integer
        Dim strSet As String = Nothing
        Dim bolSEL As Boolean = False
        Dim strSQLLines As String
        ' The assignment list is kept in strSQLLines and grows by ", " plus "Fnnn = value" for
        ' each line field whose default evaluates to a value.
        strSQLLines = Nothing

        For I = 0 To basMask.Pb_MaskLinRow


            '2010/07/08 
            With PD_DATATABLE_MASKDBL
                If .Rows(I).Item("F_Section") = True Then
                    Continue For
                End If
                If Nothing = .Rows(I).Item("F_Def").ToString Then
                    Continue For
                End If
                bytKankyo = 1
                Select Case .Rows(I).Item("F_Type").ToString
                    Case "数値"
                        bytKankyo = 1
                    Case "日付", "日時"
                        bytKankyo = 2
                    Case "チェック"
                        bytKankyo = 3
                    Case Else
                        bytKankyo = 0
                End Select
                strDef = .Rows(I).Item("F_Def").ToString

                If strDef.Substring(0, 1) = "=" Then
                    strDef = strDef.Replace("=", "")
                Else
                    If (strDef.Substring(0, 1) = """" And strDef.Substring(strDef.Length - 1, 1) = """") _
                        Or (strDef.Substring(0, 1) = "'" And strDef.Substring(strDef.Length - 1, 1) = "'") Then
                    Else
                        strDef = "'" & strDef & "'"
                    End If
                End If
                intDataNo = .Rows(I).Item("F_No")

                intTarget = strDef.ToLower.IndexOf("day()")
                Select Case intTarget
                    Case 0
                        strDef = "Day(Date())" & strDef.Substring(5)
                    Case Is > 0
                        strDef = strDef.Substring(0, intTarget) & "Day(Date())" & strDef.Substring(intTarget + 5)
                End Select
                intTarget = strDef.ToLower.IndexOf("month()")
                Select Case intTarget
                    Case 0
                        strDef = "Month(Date())" & strDef.Substring(7)
                    Case Is > 0
                        strDef = strDef.Substring(0, intTarget) & "Month(Date())" & strDef.Substring(intTarget + 7)
                End Select
                intTarget = strDef.ToLower.IndexOf("year()")
                Select Case intTarget
                    Case 0
                        strDef = "Year(Date())" & strDef.Substring(6)
                    Case Is > 0
                        strDef = strDef.Substring(0, intTarget) & "Year(Date())" & strDef.Substring(intTarget + 6)
                End Select
                If PD_connection_WORK.State = ConnectionState.Closed Then
                    PD_connection_WORK.Open()
                End If
                ' Each default is evaluated by its own SELECT on the work connection, opened just
                ' before when closed.
                strDefSet = PF_EXECUTESCALAR(" Select " & strDef & " As A1", 1, True)
                'SQL文作成を行えるのかどうか？（更新時に数式片を一緒に行うことが出来ない為）
                '2010/04/02 チェック
                If Nothing = strDefSet Then
                    Continue For
                End If

                'SQL文作成開始
                If Not Nothing = strSQLLines Then
                    strSQLLines = strSQLLines & ", "
                End If
                strSQLLines = strSQLLines & "F" & intDataNo.ToString("000") & " = "
                Select Case bytKankyo
                    Case 0
                        '文字'数値　"
                        strSQLLines = strSQLLines & """" & strDefSet.Replace("""", """""") & """"
                    Case 1, 3
                        'チェック
                        strSQLLines = strSQLLines & strDefSet
                    Case 2
                        '#日付　　数値　#
                        strSQLLines = strSQLLines & "#" & strDefSet & "#"
                End Select
            End With
        Next


        '2012/10/01 更新SQL発行

        If Not Nothing = strSQLLines Then
            Dim dblCnt As Double = 0
            ' For menu "MS0601" the update goes to DSDataLines instead of DWDataLines, and the
            ' GoTo skips the DWDataLines statement and count.
            Select Case PD_SYORI.sMenuRet
                Case "MS0601"   '見積単価設定
                    ' intWorkNo is concatenated directly into both the UPDATE and the count, so
                    ' the two statements always cover the same rows.
                    PD_SQLWORK = "Update DSDataLines Set " & strSQLLines & " Where W_No = " & intWorkNo
                    dblCnt = Double.Parse(PF_EXECUTESCALAR("Select count(W_No) From DSDataLines Where W_No = " & intWorkNo, 1, True))
                    GoTo DEFAULTCHECK
                Case Else

            End Select

            PD_SQLWORK = "Update DWDataLines Set " & strSQLLines & " Where W_No = " & intWorkNo
            ' The count covers only the rows with this W_No.
            dblCnt = Double.Parse(PF_EXECUTESCALAR("Select count(W_No) From DWDataLines Where W_No = " & intWorkNo, 1, True))

DEFAULTCHECK:
            ' Runs the chosen UPDATE only when at least one matching row exists, since the loop
            ' repeats until PF_EXECUTENONQUERY returns a value above zero.
            If dblCnt > 0.0 Then
                Do While 0 >= PF_EXECUTENONQUERY(PD_SQLWORK, 1, True)
                    Call Threading.Thread.Sleep(50)
                Loop
            End If
        End If
    End Sub

    ''' <summary>特定のフォントサイズにおいてのスペース１区切りでの１文字のサイズを取得する</summary>
    ''' <param name="prmSetFrm">処理中フォーム</param>
    ''' <remarks>GETしたサイズは、MainコントロールのPD_SYSTEM_SETTINGグローバルリュームに入る</remarks>
    Public Sub PS_DSPFONTSIZE(ByVal prmSetFrm As Form)
        ' The bitmap matches the form's size, so the form needs a non-zero width and height; the
        ' Bitmap constructor rejects zero sizes.
        Dim sizeText As Size
        Using bmpWork As New Bitmap(prmSetFrm.Width, prmSetFrm.Height)
            Using grpText As Graphics = Graphics.FromImage(bmpWork)
                TextRenderer.DrawText(grpText, "12345 6789", prmSetFrm.Font, New Point(0, 0), Color.Black)
                ' The sample is ten characters including one space, measured with the form's font
                ' on a graphics surface taken from the bitmap.
                sizeText = TextRenderer.MeasureText(grpText, "12345 6789", prmSetFrm.Font)
            End Using
        End Using

        '１文字のサイズ
        With PD_SYSTEM_SETTING
            ' Integer division by the ten sample characters gives the average width per character,
            ' e.g. 75 pixels gives 7. The height is the height of one text line.
            .sTxtFldW = sizeText.Width \ 10
            .sTxtFldH = sizeText.Height
        End With

    End Sub

End Module
