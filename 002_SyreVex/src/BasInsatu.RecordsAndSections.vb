' Loads the data a print run needs and steps through a report layout, sharing all state through
' the module's PD_ fields. PS_PRINTNNSGET builds a DMData query for one billing-target record into
' PD_DATATABLE_NINUSHI and maps its numbered F columns to ordinals. PS_PRINTLINEGET loads the
' detail lines for PD_DATAROW_PRINT into PD_DATALINE_PRINT, picking the table from the reserve
' flag or the menu code. PF_PRINTPAGEGET advances the current record index and returns its copy
' count, with 0 meaning no records remain. PF_PRINTSECTION is a resumable state machine over
' layout sections (ImgSect), driven by ByRef section and group counters the caller keeps between
' calls.
Option Strict Off
Option Explicit On

Imports System.Data.OleDb '2014/06/25

Partial Module BasInsatu


    '*****************************************************************************
    '関数名：　PS_PRINTNNSGET
    '機能：　　請求管理データを取得する
    '******************************************************************************
    Public Sub PS_PRINTNNSGET(ByVal S_NNSCODE As String)
        '2020/04/10 S_NNSCODEを引数に追加

        Dim strNNSCODE As String '②請求先コードデフォルト制御用
        Dim drNNS As OleDbDataAdapter

        Dim S_NNSNO As String

        ' Any failure while building or running the query drops to the Catch, which loads the same
        ' empty-result query instead, so PD_DATATABLE_NINUSHI is always replaced.
        Try
            ' Cleared so a query left from an earlier call is never reused; the Nothing check
            ' below turns a still-empty value into the empty-result query.
            PD_SQLWORK = Nothing
            ' Without a code field setting, the target is looked up by numeric D_No. With one, it
            ' is matched as a quoted string on the column named by that setting.
            If PD_SYSTEM_SETTING.sNinusiCDField = Nothing Then
                ' In VB a string compared to Nothing with = is also True for "", so an empty
                ' argument takes the default path that reads the key from the print data.
                If S_NNSCODE = Nothing Then  '②請求先コードデフォルト制御
                    '2020/04/10 仮引数を判定→true：帳票入力、false：請求分類
                    If PD_SYSTEM_SETTING.sNinusiNoField <> Nothing Then

                        '郵便物管理稼働時
                        If PD_DATAROW_PRINT Is Nothing OrElse PD_DATAROW_PRINT.Table.Rows.Count = 0 Then

                            ''帳票共通項目データテーブルの１件目が請求先データとする
                            S_NNSNO = PD_DATATABLE_PRINT.Rows(0).Item(PD_SYSTEM_SETTING.sNinusiNoField).ToString
                            ' The number is appended unquoted, so only numeric text is used; blank
                            ' or non-numeric input gives the D_No Is Null query, which yields zero
                            ' rows. Example: "123" gives "... Where D_No = 123".
                            If IsNumeric(S_NNSNO) Then
                                PD_SQLWORK = "Select * From DMData Where D_No = " & S_NNSNO
                            Else
                                'レコードが０
                                PD_SQLWORK = "Select * From DMData Where D_No Is Null"
                            End If

                        Else

                            ''帳票共通項目データテーブルの１件目が請求先データとする
                            S_NNSNO = PD_DATAROW_PRINT.Item(PD_SYSTEM_SETTING.sNinusiNoField).ToString
                            If IsNumeric(S_NNSNO) Then
                                PD_SQLWORK = "Select * From DMData Where D_No = " & S_NNSNO
                            Else
                                'レコードが０
                                PD_SQLWORK = "Select * From DMData Where D_No Is Null"
                            End If

                        End If

                    Else
                        'レコードが０
                        PD_SQLWORK = "Select * From DMData Where D_No Is Null"
                    End If
                Else
                    ' A caller-supplied code overrides the print data but is still required to be
                    ' numeric before it is appended unquoted.
                    If IsNumeric(S_NNSCODE) Then
                        PD_SQLWORK = "Select * From DMData Where D_No=" & S_NNSCODE
                    Else
                        'レコードが０
                        PD_SQLWORK = "Select * From DMData Where D_No Is Null"
                    End If
                End If
            Else
                '②請求先コードデフォルト制御
                If S_NNSCODE = Nothing Then

                    ' With no number field configured, the key cannot be read from the print data,
                    ' so the Else branch matches a null code.
                    If PD_SYSTEM_SETTING.sNinusiNoField <> Nothing Then

                        '郵便物管理稼働時
                        If PD_DATAROW_PRINT Is Nothing OrElse PD_DATAROW_PRINT.Table.Rows.Count = 0 Then

                            ''帳票共通項目データテーブルの１件目が請求先データとする
                            strNNSCODE = PD_DATATABLE_PRINT.Rows(0).Item(PD_SYSTEM_SETTING.sNinusiNoField).ToString

                            If strNNSCODE = Nothing Then
                                ' Substring(1) drops the first character of the configured name,
                                ' so a setting of "xABC" filters on column ABC.
                                PD_SQLWORK = "Select * From DMData Where " & PD_SYSTEM_SETTING.sNinusiCDField.Substring(1) & " Is Null"
                            Else
                                ' Single quotes are doubled so the value stays inside the SQL
                                ' literal, e.g. O'Neil becomes 'O''Neil'.
                                PD_SQLWORK = "Select * From DMData Where " & PD_SYSTEM_SETTING.sNinusiCDField.Substring(1) & "='" & Replace(strNNSCODE, "'", "''") & "'"
                            End If

                        Else

                            ''帳票共通項目データテーブルの１件目が請求先データとする
                            strNNSCODE = PD_DATAROW_PRINT.Item(PD_SYSTEM_SETTING.sNinusiNoField).ToString

                            If strNNSCODE = Nothing Then
                                PD_SQLWORK = "Select * From DMData Where " & PD_SYSTEM_SETTING.sNinusiCDField.Substring(1) & " Is Null"
                            Else
                                PD_SQLWORK = "Select * From DMData Where " & PD_SYSTEM_SETTING.sNinusiCDField.Substring(1) & "='" & Replace(strNNSCODE, "'", "''") & "'"
                            End If

                        End If

                    Else
                        PD_SQLWORK = "Select * From DMData Where " & PD_SYSTEM_SETTING.sNinusiCDField.Substring(1) & " Is Null"
                    End If


                Else
                    ' The caller's code is used as a quoted string here, so unlike the D_No path
                    ' it need not be numeric.
                    PD_SQLWORK = "Select * From DMData Where " & PD_SYSTEM_SETTING.sNinusiCDField.Substring(1) & "='" & Replace(S_NNSCODE, "'", "''") & "'"
                End If
            End If

            '2020/04/10 Nothing判定追加
            If PD_SQLWORK = Nothing Then

                PD_SQLWORK = "Select * From DMData Where D_No Is Null"

            End If

            ' A new table per call replaces any earlier result rather than appending to it.
            PD_DATATABLE_NINUSHI = New DataTable
            drNNS = New OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
            drNNS.Fill(PD_DATATABLE_NINUSHI)

        Catch ex As Exception '2020/04/10 エラー時請求先レコードが０

            ' This fallback is outside the Try, so an error here (e.g. a closed connection)
            ' propagates to the caller.
            PD_SQLWORK = "Select * From DMData Where D_No Is Null"

            PD_DATATABLE_NINUSHI = New DataTable
            drNNS = New OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
            drNNS.Fill(PD_DATATABLE_NINUSHI)

        End Try

        'フィールド番号を求める
        ReDim PD_NSFNO(0 To PD_DATATABLE_MASKALL.Rows.Count)
        ' PD_NSFNO was sized 0..mask row count, and each column named F plus a number stores its
        ' ordinal at that number. Example: F3 at ordinal 7 sets PD_NSFNO(3)=7. Numbers above the
        ' mask row count are outside the array.
        For Each col As DataColumn In PD_DATATABLE_NINUSHI.Columns
            Select Case col.ColumnName
                Case "D_No"
                    ' If the result has no D_No column, PD_DATAFIELD_NSDNO keeps its value from an
                    ' earlier call.
                    PD_DATAFIELD_NSDNO = col.Ordinal
            End Select
            If col.ColumnName.Substring(0, 1) = "F" Then
                If IsNumeric(col.ColumnName.Substring(1)) Then
                    ' With Option Strict Off, the text after "F" is converted implicitly to the
                    ' array index.
                    PD_NSFNO(col.ColumnName.Substring(1)) = col.Ordinal
                End If
            End If
        Next
        drNNS.Dispose()
    End Sub
    '*****************************************************************************
    '関数名：　PS_PRINTLINEGET
    '機能：　　複数行データを取得する
    '******************************************************************************
    Public Sub PS_PRINTLINEGET()

        Dim drLINE As OleDbDataAdapter
        Dim sWKNO As String

        ' Without a current print row there is nothing to key on, so the line table is cleared
        ' rather than left from the previous record.
        If PD_DATAROW_PRINT Is Nothing Then
            PD_DATALINE_PRINT = Nothing
            Exit Sub
        End If

        ' Set to Nothing so the Dispose at the end is skipped when an early exit or error left no
        ' adapter.
        drLINE = Nothing
        Try
            Dim nst As Integer
            ' The reserve flag takes precedence over the menu code and always reads DRDataLines
            ' through the work connection.
            If PD_SYORI.sReserve = True Then
                Try
                    ' Item throws when the row has no W_No column; that case is treated like a
                    ' missing key and clears the line table.
                    sWKNO = PD_DATAROW_PRINT.Item("W_No").ToString
                Catch ex As Exception
                    PD_DATALINE_PRINT = Nothing
                    Exit Sub
                End Try

                ' The key is appended unquoted into SQL, so blank or non-numeric values stop here
                ' with PD_DATALINE_PRINT cleared.
                If sWKNO = Nothing OrElse Not IsNumeric(sWKNO) Then
                    PD_DATALINE_PRINT = Nothing
                    Exit Sub

                End If '20151023
                ' Order By L_No keeps the detail lines in their stored line order for printing.
                PD_SQLWORK = "Select * From DRDataLines Where W_No=" & sWKNO & " Order By L_No"
                PD_DATALINE_PRINT = New DataTable
                drLINE = New OleDbDataAdapter(PD_SQLWORK, PD_connection_WORK)
                drLINE.Fill(PD_DATALINE_PRINT)
            Else
                ' The menu code selects table, key column and connection: MS0401 gives DMDataLines
                ' by D_No (data connection), MS0301 gives DHDataLines (data), and MS0201/MS0101
                ' give DWDataLines while MS0601 gives DSDataLines (both work). Any other code
                ' leaves PD_DATALINE_PRINT as it was.
                Select Case PD_SYORI.sMenuRet
                    Case Is = "MS0401"
                        '納品管理待チェック
                        Try
                            sWKNO = PD_DATAROW_PRINT.Item("D_No").ToString
                        Catch ex As Exception
                            PD_DATALINE_PRINT = Nothing
                            Exit Sub
                        End Try
                        If sWKNO = Nothing OrElse Not IsNumeric(sWKNO) Then
                            PD_DATALINE_PRINT = Nothing
                            Exit Sub

                        End If '

                        PD_SQLWORK = "Select * From DMDataLines Where D_No=" & sWKNO & " Order By L_No"
                        PD_DATALINE_PRINT = New DataTable
                        drLINE = New OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
                        drLINE.Fill(PD_DATALINE_PRINT)
                    Case Is = "MS0301"
                        '改定受供給情報待チェック
                        Try
                            sWKNO = PD_DATAROW_PRINT.Item("W_No").ToString
                        Catch ex As Exception
                            PD_DATALINE_PRINT = Nothing
                            Exit Sub
                        End Try
                        If sWKNO = Nothing OrElse Not IsNumeric(sWKNO) Then
                            PD_DATALINE_PRINT = Nothing
                            Exit Sub

                        End If


                        PD_SQLWORK = "Select * From DHDataLines Where W_No=" & sWKNO & " Order By L_No"
                        PD_DATALINE_PRINT = New DataTable
                        drLINE = New OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
                        drLINE.Fill(PD_DATALINE_PRINT)
                    Case Is = "MS0201", "MS0101"
                        '企画書待チェック
                        Try
                            sWKNO = PD_DATAROW_PRINT.Item("W_No").ToString
                        Catch ex As Exception
                            PD_DATALINE_PRINT = Nothing
                            Exit Sub
                        End Try
                        If sWKNO = Nothing OrElse Not IsNumeric(sWKNO) Then
                            PD_DATALINE_PRINT = Nothing
                            Exit Sub

                        End If '

                        PD_SQLWORK = "Select * From DWDataLines Where W_No=" & sWKNO & " Order By L_No"
                        PD_DATALINE_PRINT = New DataTable
                        drLINE = New OleDbDataAdapter(PD_SQLWORK, PD_connection_WORK)
                        drLINE.Fill(PD_DATALINE_PRINT)
                    Case Is = "MS0601"
                        '改定定価情報待チェック
                        Try
                            sWKNO = PD_DATAROW_PRINT.Item("W_No").ToString
                        Catch ex As Exception
                            PD_DATALINE_PRINT = Nothing
                            Exit Sub
                        End Try
                        If sWKNO = Nothing OrElse Not IsNumeric(sWKNO) Then
                            PD_DATALINE_PRINT = Nothing
                            Exit Sub

                        End If '

                        PD_SQLWORK = "Select * From DSDataLines Where W_No=" & sWKNO & " Order By L_No"
                        PD_DATALINE_PRINT = New DataTable
                        drLINE = New OleDbDataAdapter(PD_SQLWORK, PD_connection_WORK)
                        drLINE.Fill(PD_DATALINE_PRINT)
                End Select
            End If

        Catch ex As Exception
            ' The error is only reported. PD_DATALINE_PRINT keeps whatever was assigned before the
            ' failure, e.g. an empty new table if Fill threw.
            MsgBox("印刷複数行データ取得が出来ませんでした。 / " & Err.Description)

        End Try
        If drLINE IsNot Nothing Then drLINE.Dispose()
    End Sub

    '******************************************************************************
    '関数名：　PF_PRINTPAGEGET
    '機能：　　印刷枚数の取得
    '2020/04/10 textPages追加
    '******************************************************************************
    Public Function PF_PRINTPAGEGET(ByVal S_ARRYID() As Integer, ByRef S_SETINDEX As Integer, ByRef S_IDXSTART As Integer, ByVal S_IDXEND As Integer, ByVal textPages As String) As Integer

        ' Without an ID array, S_SETINDEX walks the rows one by one up to S_IDXEND. With one,
        ' S_IDXSTART walks the array and S_SETINDEX takes the row number stored there. Both ByRef
        ' counters are advanced before the row is read.
        If S_ARRYID Is Nothing Then
            ' Example: S_SETINDEX 2 and S_IDXEND 5 step to row 3 and return its copy count. At 5
            ' the function returns 0, which signals that no records remain.
            If S_SETINDEX < S_IDXEND Then
                S_SETINDEX = S_SETINDEX + 1

                '2020/04/10 引数の値優先(End If追加)
                If textPages <> Nothing Then
                    ' An explicit page text overrides the per-row field. Option Strict Off
                    ' converts it to Integer implicitly, so "10" returns 10 and non-numeric text
                    ' throws.
                    Return textPages
                Else
                    If PD_SYSTEM_SETTING.sPrintPagesField <> "" Then
                        ' A blank count field on the row means one copy.
                        If PD_DATATABLE_PRINT.Rows(S_SETINDEX).Item(PD_SYSTEM_SETTING.sPrintPagesField).ToString = "" Then
                            Return 1 '印刷枚数指定なし
                        Else
                            ' The field text is converted to the Integer result, so it must be
                            ' numeric.
                            Return PD_DATATABLE_PRINT.Rows(S_SETINDEX).Item(PD_SYSTEM_SETTING.sPrintPagesField).ToString
                        End If
                    Else
                        Return 1 '印刷枚数フィールドの指定なし
                    End If
                End If

            Else
                Return 0
            End If
        Else
            ' Example: S_ARRYID {4,9,12}, S_IDXSTART 0, S_IDXEND 2 moves S_IDXSTART to 1 and
            ' S_SETINDEX to 9, so row 9's count is returned.
            If S_IDXSTART < S_IDXEND Then
                S_IDXSTART = S_IDXSTART + 1
                S_SETINDEX = S_ARRYID(S_IDXSTART)

                '2020/04/10 引数の値優先(End If追加)
                If textPages <> Nothing Then
                    Return textPages
                Else
                    If PD_SYSTEM_SETTING.sPrintPagesField <> "" Then
                        If PD_DATATABLE_PRINT.Rows(S_SETINDEX).Item(PD_SYSTEM_SETTING.sPrintPagesField).ToString = "" Then
                            Return 1 '印刷枚数指定なし
                        Else
                            Return PD_DATATABLE_PRINT.Rows(S_SETINDEX).Item(PD_SYSTEM_SETTING.sPrintPagesField).ToString
                        End If
                    Else
                        Return 1 '印刷枚数フィールドの指定なし
                    End If
                End If

            Else
                Return 0
            End If

        End If


    End Function

    '******************************************************************************
    '関数名：　PF_PRINTSECTION
    '機能：　　帳票編集
    '******************************************************************************
    Public Function PF_PRINTSECTION(ByVal S_LAYOUTTABLE As DataTable,
                                   ByRef S_SECTION As Integer, ByRef S_SECTION_SAVE As Integer, ByVal S_TABLEGROUP() As DataTable, ByRef S_IROWGROUP() As Integer,
                                   ByRef S_SETINDEX As Integer, ByRef S_ROWGROUP() As DataRow, ByRef sectionrow() As DataRow, ByVal S_ARRYID() As Integer, ByVal S_IDXEND As Integer, ByVal S_IDXSTART As Integer, ByRef S_LISTEND As Boolean) As Boolean


        ' Only the Exit Do paths return WRET. Exit Function returns the function's default False,
        ' so False means stopped at a section with layout rows, or not finished.
        Dim WRET As Boolean = False

        Dim strFIELD As String
        Dim sWHERE As String
        Dim sJUNKEN As String
        Dim nWKCOUNTL As Integer, ai As Integer, sWKFIELD As String
        Dim sWKDATA As String

        ' Sections without layout rows are passed through in one call. The loop stops at the first
        ' section whose ImgSect rows exist, leaving them in sectionrow and S_SECTION unchanged, so
        ' the caller must move S_SECTION on before the next call.
        Do

            Select Case S_SECTION
                Case 0
                    '0:見出し項目

                    sectionrow = S_LAYOUTTABLE.Select("ImgSect=0")
                    ' Section 0 holds heading items; when the layout has none, processing
                    ' continues straight to section 1.
                    If sectionrow.Length = 0 Then '2018/01/16

                        S_SECTION = 1
                    Else
                        Exit Function

                    End If

                Case 1
                    '項目

                    sectionrow = S_LAYOUTTABLE.Select("ImgSect=1")
                    If sectionrow.Length = 0 Then

                        ' S_SECTION_SAVE of -1 means no saved position; otherwise the machine
                        ' resumes at the saved section and clears the saved value.
                        If S_SECTION_SAVE <> -1 Then
                            S_SECTION = S_SECTION_SAVE
                            S_SECTION_SAVE = -1

                        Else
                            '項目グループデータこの時点で取得するキーが合っているので注意！
                            S_SECTION = 2
                        End If

                    Else

                        Exit Function

                    End If

                Case 2

                    'グループ１
                    strFIELD = Nothing
                    '''2020/04/10 ADD --->
                    If S_TABLEGROUP(0) IsNot Nothing Then
                        ' Group 1 is opened only while its counter is a valid row index; e.g. with
                        ' 3 key rows and counter 3, S_ROWGROUP and S_SETINDEX are left unchanged.
                        If S_TABLEGROUP(0).Rows.Count >= S_IROWGROUP(0) + 1 Then
                            '''2020/04/10 ADD <---
                            For ai = 0 To S_TABLEGROUP(0).Columns.Count - 1
                                sWKFIELD = S_TABLEGROUP(0).Columns(ai).ColumnName
                                ' Columns not starting with S are key columns, each turned into an
                                ' equality joined by And. Example: K1="A", K2 blank, S1 gives " K1
                                ' = 'A' And  K2 Is Null".
                                If "S" <> sWKFIELD.Substring(0, 1) Then
                                    '②請求先コードデフォルト制御

                                    '項目名に［S］（でないもの）

                                    If strFIELD <> Nothing Then
                                        strFIELD = strFIELD & " And "
                                    End If

                                    ' A DBNull value converts to "" here and so produces an Is
                                    ' Null condition.
                                    sWKDATA = S_TABLEGROUP(0).Rows(S_IROWGROUP(0)).Item(ai).ToString
                                    If sWKDATA <> Nothing Then
                                        strFIELD = strFIELD & " " & sWKFIELD & " = '" & Replace(sWKDATA, "'", "''") & "'"
                                    Else
                                        strFIELD = strFIELD & " " & sWKFIELD & " Is Null"
                                    End If


                                End If
                            Next

                            ' Detail iteration restarts at the first row, and S_ROWGROUP becomes
                            ' the print rows matching every key of the current group row.
                            S_SETINDEX = 0
                            S_ROWGROUP = PD_DATATABLE_PRINT.Select(strFIELD)
                        End If
                    End If

                    sectionrow = S_LAYOUTTABLE.Select("ImgSect=2")
                    If sectionrow.Length = 0 Then
                        S_SECTION = 3
                    Else
                        Exit Function

                    End If

                Case 3


                    'グループ２
                    strFIELD = Nothing
                    ' Unlike group 1, groups 2 to 5 do not check the row count, so S_IROWGROUP(1)
                    ' must be a valid row index whenever this group table is set.
                    If S_TABLEGROUP(1) IsNot Nothing Then
                        For ai = 0 To S_TABLEGROUP(1).Columns.Count - 1
                            sWKFIELD = S_TABLEGROUP(1).Columns(ai).ColumnName
                            If "S" <> sWKFIELD.Substring(0, 1) Then
                                '②請求先コードデフォルト制御

                                If strFIELD <> Nothing Then
                                    strFIELD = strFIELD & " And "
                                End If

                                sWKDATA = S_TABLEGROUP(1).Rows(S_IROWGROUP(1)).Item(ai).ToString
                                If sWKDATA <> Nothing Then
                                    strFIELD = strFIELD & " " & sWKFIELD & " = '" & Replace(sWKDATA, "'", "''") & "'"
                                Else
                                    strFIELD = strFIELD & " " & sWKFIELD & " Is Null"
                                End If

                            End If
                        Next
                        S_SETINDEX = 0
                        ' The inner group's filter replaces the outer one, so S_ROWGROUP always
                        ' holds rows for the innermost opened group.
                        S_ROWGROUP = PD_DATATABLE_PRINT.Select(strFIELD)
                    End If

                    sectionrow = S_LAYOUTTABLE.Select("ImgSect=3")
                    If sectionrow.Length = 0 Then
                        S_SECTION = 4
                    Else
                        Exit Function

                    End If

                Case 4

                    'グループ３
                    strFIELD = Nothing
                    If S_TABLEGROUP(2) IsNot Nothing Then

                        For ai = 0 To S_TABLEGROUP(2).Columns.Count - 1
                            sWKFIELD = S_TABLEGROUP(2).Columns(ai).ColumnName
                            If "S" <> sWKFIELD.Substring(0, 1) Then
                                '②請求先コードデフォルト制御

                                If strFIELD <> Nothing Then
                                    strFIELD = strFIELD & " And "
                                End If

                                sWKDATA = S_TABLEGROUP(2).Rows(S_IROWGROUP(2)).Item(ai).ToString
                                If sWKDATA <> Nothing Then
                                    strFIELD = strFIELD & " " & sWKFIELD & " = '" & Replace(sWKDATA, "'", "''") & "'"
                                Else
                                    strFIELD = strFIELD & " " & sWKFIELD & " Is Null"
                                End If

                            End If
                        Next
                        S_SETINDEX = 0
                        S_ROWGROUP = PD_DATATABLE_PRINT.Select(strFIELD)
                    End If

                    sectionrow = S_LAYOUTTABLE.Select("ImgSect=4")
                    If sectionrow.Length = 0 Then
                        S_SECTION = 5
                    Else
                        Exit Function

                    End If

                Case 5

                    'グループ４
                    strFIELD = Nothing
                    If S_TABLEGROUP(3) IsNot Nothing Then

                        For ai = 0 To S_TABLEGROUP(3).Columns.Count - 1
                            sWKFIELD = S_TABLEGROUP(3).Columns(ai).ColumnName
                            If "S" <> sWKFIELD.Substring(0, 1) Then
                                '②請求先コードデフォルト制御

                                If strFIELD <> Nothing Then
                                    strFIELD = strFIELD & " And "
                                End If

                                sWKDATA = S_TABLEGROUP(3).Rows(S_IROWGROUP(3)).Item(ai).ToString
                                If sWKDATA <> Nothing Then
                                    strFIELD = strFIELD & " " & sWKFIELD & " = '" & Replace(sWKDATA, "'", "''") & "'"
                                Else
                                    strFIELD = strFIELD & " " & sWKFIELD & " Is Null"
                                End If

                            End If
                        Next
                        S_SETINDEX = 0
                        S_ROWGROUP = PD_DATATABLE_PRINT.Select(strFIELD)
                    End If

                    sectionrow = S_LAYOUTTABLE.Select("ImgSect=5")
                    If sectionrow.Length = 0 Then
                        S_SECTION = 6
                    Else
                        Exit Function

                    End If

                Case 6

                    'グループ5
                    If Not S_TABLEGROUP(4) Is Nothing Then

                        strFIELD = Nothing
                        For ai = 0 To S_TABLEGROUP(4).Columns.Count - 1
                            sWKFIELD = S_TABLEGROUP(4).Columns(ai).ColumnName
                            If "S" <> sWKFIELD.Substring(0, 1) Then
                                '②請求先コードデフォルト制御

                                If strFIELD <> Nothing Then
                                    strFIELD = strFIELD & " And "
                                End If

                                sWKDATA = S_TABLEGROUP(4).Rows(S_IROWGROUP(4)).Item(ai).ToString
                                If sWKDATA <> Nothing Then
                                    strFIELD = strFIELD & " " & sWKFIELD & " = '" & Replace(sWKDATA, "'", "''") & "'"
                                Else
                                    strFIELD = strFIELD & " " & sWKFIELD & " Is Null"
                                End If

                            End If
                        Next
                        S_SETINDEX = 0
                        S_ROWGROUP = PD_DATATABLE_PRINT.Select(strFIELD)
                    End If

                    sectionrow = S_LAYOUTTABLE.Select("ImgSect=6")
                    If sectionrow.Length = 0 Then
                        S_SECTION = 7
                    Else
                        Exit Function

                    End If

                Case 7

                    ' The quoted literal is converted by DataTable.Select to the column type, so
                    ' it matches the same rows as the unquoted form used elsewhere.
                    sectionrow = S_LAYOUTTABLE.Select("ImgSect='7'")
                    If sectionrow.Length = 0 Then
                        S_SECTION = 8
                    Else
                        Exit Function

                    End If

                Case 8

                    '無し
                    sectionrow = S_LAYOUTTABLE.Select("ImgSect=8")
                    If sectionrow.Length = 0 Then
                        ' Sections 8 to 12 close the groups innermost first, each advancing its
                        ' group's counter so the next pass through sections 2 to 6 uses the next
                        ' key row. Example: S_IROWGROUP(4) goes from 0 to 1.
                        S_IROWGROUP(4) += 1 'ｸﾞﾙｰﾌﾟ９
                        S_SECTION = 9
                    Else
                        Exit Function

                    End If

                Case 9

                    '無し
                    sectionrow = S_LAYOUTTABLE.Select("ImgSect=9")
                    If sectionrow.Length = 0 Then
                        S_IROWGROUP(3) += 1 'ｸﾞﾙｰﾌﾟ８
                        S_SECTION = 10
                    Else
                        Exit Function

                    End If

                Case 10

                    '無し
                    sectionrow = S_LAYOUTTABLE.Select("ImgSect=10")
                    If sectionrow.Length = 0 Then
                        S_IROWGROUP(2) += 1 'ｸﾞﾙｰﾌﾟ７
                        S_SECTION = 11
                    Else
                        Exit Function

                    End If

                Case 11

                    '無し
                    sectionrow = S_LAYOUTTABLE.Select("ImgSect=11")
                    If sectionrow.Length = 0 Then
                        S_IROWGROUP(1) += 1 'ｸﾞﾙｰﾌﾟ６
                        S_SECTION = 12
                    Else
                        Exit Function

                    End If

                Case 12

                    '無し
                    sectionrow = S_LAYOUTTABLE.Select("ImgSect=12")
                    If sectionrow.Length = 0 Then
                        ' The outermost counter advances last; section 14 compares it with the
                        ' group 1 row count to decide whether another group pass is needed.
                        S_IROWGROUP(0) += 1 'ｸﾞﾙｰﾌﾟ６
                        S_SECTION = 13
                    Else
                        Exit Function

                    End If

                Case 13

                    '２９
                    sectionrow = S_LAYOUTTABLE.Select("ImgSect=13")
                    If sectionrow.Length = 0 Then
                        ' With no saved section, the end-of-list check in section 14 follows. With
                        ' one, the call returns True without touching S_SECTION_SAVE.
                        If -1 = S_SECTION_SAVE Then '②請求先コードデフォルト制御
                            '予備領域追加'2015/08/20    予備領域
                            S_SECTION = 14
                        Else '②請求先コードデフォルト制御
                            WRET = True
                            Exit Do
                        End If
                    Else
                        Exit Function

                    End If

                Case 14

                    '無し

                    '予備領域追加'2015/08/20    予備領域
                    '予備領域追加'2015/08/20 6行の場合の不具合対応
                    If Not S_TABLEGROUP(0) Is Nothing Then

                        ' Rows remain in the outermost group, so the machine loops back to section
                        ' 2; e.g. 3 rows with counter 2 loops, with counter 3 it falls through.
                        If S_TABLEGROUP(0).Rows.Count > S_IROWGROUP(0) Then
                            S_SECTION = 2
                            Continue Do
                        End If


                    Else
                        ' Without grouping, the call returns False while records remain. It
                        ' compares with S_IDXSTART in array mode and with S_SETINDEX + 1
                        ' otherwise, matching how PF_PRINTPAGEGET advances them.
                        If Not S_ARRYID Is Nothing Then
                            If S_IDXEND > S_IDXSTART Then Exit Function
                        Else
                            If S_IDXEND > S_SETINDEX + 1 Then Exit Function
                        End If
                    End If
                    '2015/08/20

                    sectionrow = S_LAYOUTTABLE.Select("ImgSect=14")
                    ' S_LISTEND is set before the section 14 check. The result is True only when
                    ' that section has no layout rows; otherwise those rows are left in sectionrow
                    ' and False is returned.
                    S_LISTEND = True
                    If sectionrow.Length = 0 Then
                        WRET = True
                    End If
                    Exit Do

                Case Else
                    ' Any S_SECTION outside 0 to 14 returns False at once without changing
                    ' sectionrow.
                    Exit Function

            End Select
        Loop
        Return (WRET)
    End Function
End Module
