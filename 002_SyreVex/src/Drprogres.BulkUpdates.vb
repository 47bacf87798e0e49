' Batch operations run behind a progress form, each driving progressBar1 across a table and
' finishing by closing the form. Most of them work on the shared PD_DATATABLE_DATA rows and
' resolve display field names to physical "F###" columns through PD_DATATABLE_MASKBAS. Some
' results go back to the database through OleDb adapters, command builders or direct UPDATE/DELETE
' statements, while others are left in memory for the caller to save. Except for the bulk-input
' routine, each one records Complete or Stop_ in CustomSet and always returns DialogResult.OK, so
' callers must read CustomSet to tell success from failure.
Imports System.Data.OleDb

Partial Public Class Drprogres
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' 一括入力処理
    ''' </summary>
    Private Sub Sretallinput()
        Me.labelBackup.Text = "一括入力中"

        'SQL一括入力
        Dim sSQL As String
        ' AllInputSQL carries a ready-made SET clause; an empty value skips the step, and the
        ' UPDATE has no WHERE, so every DWData row receives it.
        If "" <> Me.AllInputSQL Then
            sSQL = "Update DWData Set " & Me.AllInputSQL
            Call basOledb.PF_EXECUTENONQUERY(sSQL, giGR, False)
        End If

        'SQL一括入力(計上)
        If PD_SYSTEM_SETTING.sLinesCheck = True Then
            ' Each AllInputLine row builds its own SET list and becomes one UPDATE against
            ' DWDataLines, matched on that row's L_No.
            For nL As Int32 = 0 To Me.AllInputLine.Rows.Count - 1
                sSQL = ""
                For nC As Int32 = 0 To Me.AllInputLine.Columns.Count - 1
                    'キー項目は対象としない
                    Select Case Me.AllInputLine.Columns(nC).ColumnName
                        ' Key columns are never written, so identifiers stay intact; L_No is still
                        ' read below to build the WHERE clause.
                        Case "L_No", "W_No", "AutoNo", "Print_Date", "D_No"
                            Continue For
                        Case Else
                            '何もしない
                    End Select
                    '値がブランクまたはNullの場合は対象としない
                    If Me.AllInputLine.Rows(nL)(nC).ToString <> "" Then
                        Select Case Me.AllInputLine.Columns(nC).DataType.ToString
                            ' Boolean and Double values go in unquoted, e.g. a Double 1.5 in
                            ' column Qty yields "Qty=1.5".
                            Case "System.Boolean", "System.Double"
                                If sSQL <> "" Then sSQL &= ","
                                sSQL &= Me.AllInputLine.Columns(nC).ColumnName & "=" & Me.AllInputLine.Rows(nL)(nC).ToString
                            Case "System.DateTime"
                                If sSQL <> "" Then sSQL &= ","
                                ' Dates are wrapped in # as the Access date literal, e.g.
                                ' "Print=#value#".
                                sSQL &= Me.AllInputLine.Columns(nC).ColumnName & "=#" & Me.AllInputLine.Rows(nL)(nC).ToString & "#"
                            Case Else
                                If sSQL <> "" Then sSQL &= ","
                                ' Text is quoted with embedded single quotes doubled, so it's
                                ' becomes 'it''s' and stays inside the literal.
                                sSQL &= Me.AllInputLine.Columns(nC).ColumnName & "='" & Me.AllInputLine.Rows(nL)(nC).ToString.Replace("'", "''") & "'"
                        End Select
                    End If
                Next
                ' A row whose non-key cells are all blank produces no statement.
                If sSQL <> "" Then
                    sSQL = "Update DWDataLines Set " & sSQL & " Where L_No=" & Me.AllInputLine.Rows(nL)("L_No").ToString
                    Call basOledb.PF_EXECUTENONQUERY(sSQL, giGR, False)
                End If
            Next
        End If

        ' No CustomSet or DialogResult is set on this path, unlike the other routines.
        Me.Close()
        MyBase.Dispose()
    End Sub

    ''' <summary>
    ''' 連番付加処理
    ''' </summary>
    Private Sub Sretnumbering()
        Try
            ' cnt is the next number to hand out, starting from NumberStart.
            Dim cnt As Int64 = Me.NumberStart

            Me.labelBackup.Text = "連番付加中"

            Dim ComBuilder As OleDbCommandBuilder

            'プログレスバー初期化
            With progressBar1
                .Minimum = 0
                ' One step per row, so the bar reaches Maximum exactly on the last row.
                .Maximum = PD_DATATABLE_DATA.Rows.Count
                .Value = 0
                .Visible = True
            End With

            ' Also yields to the message loop on row 0 and every 200th row, so the form keeps
            ' repainting during long runs.
            For r As Int32 = 0 To PD_DATATABLE_DATA.Rows.Count - 1
                ' 最大数を超えた場合最小番号に戻す
                If Me.NumberMax <> 0 Then
                    ' A NumberMax of 0 means no ceiling; otherwise the wrap is checked before
                    ' assignment, e.g. start 99, max 100, min 1 gives 99, 100, 1, 2.
                    If cnt > Me.NumberMax Then cnt = Me.NumberMin
                End If

                ' テーブルに設定
                PD_DATATABLE_DATA.Rows(r)(Me.NumberField) = cnt

                ' インクリメント
                progressBar1.Value += 1

                ' 連番
                cnt += 1

                ' 余力
                If r Mod 200 = 0 Then Application.DoEvents()
            Next

            '戻り値設定
            Me.CustomSet = clsdRProgres.CustomSet.Complete
            ' NumberStart becomes the value after the last one assigned (3 in the example above),
            ' so a later run continues the sequence.
            Me.NumberStart = cnt

            'テーブル更新
            ComBuilder = New OleDbCommandBuilder(PD_adapter_WORK)
            ' The command builder created above supplies the UPDATE command from PD_adapter_WORK's
            ' select; it has to exist before Update is called.
            PD_adapter_WORK.Update(PD_DATATABLE_DATA)
            ComBuilder.Dispose()

        Catch ex As Exception
            '戻り値設定
            Me.CustomSet = clsdRProgres.CustomSet.Stop_
        End Try
        ' OK is returned whether the run succeeded or failed.
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub


    ''' <summary>
    ''' メール便連番付加処理
    ''' </summary>
    Private Sub Sretmailnumbering()
        Try
            ' nCntUp counts rows changed since the last write to the database.
            Dim nCntUp As Long = 0
            Me.labelBackup.Text = "メール便番号付加中"

            'プログレスバー初期化
            With progressBar1
                .Minimum = 0
                .Maximum = PD_DATATABLE_DATA.Rows.Count
                .Value = 0
                .Visible = True
            End With
            Me.Refresh()

            '初期設定
            Dim nCsMail1Num As Long = CsMail1Num
            Dim nCsMail1Min As Long = CsMail1Min
            Dim nCsMail1Max As Long = CsMail1Max
            Dim bCsMail1Lop As Boolean = CsMail1Lop
            Dim nCsMail2Num As Long = CsMail2Num
            Dim nCsMail2Min As Long = CsMail2Min
            Dim nCsMail2Max As Long = CsMail2Max
            Dim bCsMail2Lop As Boolean = CsMail2Lop
            Dim sFLD_LOADNO As String = NumberField
            ' Numbering starts at the first range's start value; the settings are copied into
            ' locals so the loop only changes its own copies.
            Dim lMailNo As Long = nCsMail1Num
            Dim bNextSw As Boolean = False
            ' Rows are read in PrintNo order so numbers follow print order; this adapter and its
            ' command builder write the results back to DWData.
            Dim adaptWORK As New OleDbDataAdapter("Select * From DWData Order By PrintNo", PD_connection_WORK)
            Dim tblWORK As New DataTable
            adaptWORK.Fill(tblWORK)
            Dim comWORK As New OleDbCommandBuilder(adaptWORK)

            ' With range 1 looping on, numbers cycle through range 1 from Max1 back to Min1 and
            ' range 2 is never used. With it off, range 1 is used once, then numbering jumps to
            ' range 2's start, which wraps to Min2 only when range 2 looping is on, e.g. Num1=1,
            ' Max1=3, Num2=10 gives 1, 2, 3, 10, 11.
            For nRCnt As Int32 = 0 To tblWORK.Rows.Count - 1
                '前半
                If bCsMail1Lop = True Then
                    '最大番号を超えた場合最小番号に戻す
                    If lMailNo > nCsMail1Max Then
                        ' Wrapping happens before the value is stored, so nothing above Max1 is
                        ' ever written in looping mode.
                        lMailNo = nCsMail1Min
                    End If

                    'メール便番号をセット
                    tblWORK.Rows(nRCnt)(sFLD_LOADNO) = PF_CHECKDIGIT7(lMailNo)

                    With progressBar1
                        .Value += 1
                    End With
                    'メール便番号をインクリメント
                    lMailNo += 1

                    '100件ごとに更新
                    nCntUp += 1
                    ' Changes are flushed every 100 rows; the remainder is written after the loop.
                    If 100 = nCntUp Then
                        adaptWORK.Update(tblWORK)
                        nCntUp = 0
                    End If
                Else
                    ' bNextSw records that numbering has moved to range 2, so the Max1 test is not
                    ' repeated once numbers exceed it.
                    If bNextSw = False Then
                        '最大番号を超えた場合後半に切り替える
                        If lMailNo > nCsMail1Max Then
                            lMailNo = nCsMail2Num
                            bNextSw = True
                        End If
                    Else
                        If bCsMail2Lop = True Then
                            '最大番号を超えた場合最小番号に戻す
                            If lMailNo > nCsMail2Max Then
                                lMailNo = nCsMail2Min
                            End If
                        End If
                    End If

                    'メール便番号をセット
                    tblWORK.Rows(nRCnt)(sFLD_LOADNO) = PF_CHECKDIGIT7(lMailNo)

                    'ステータスバーインクリメント
                    With progressBar1
                        .Value += 1
                    End With
                    'メール便番号をインクリメント
                    lMailNo += 1

                    '100件ごとに更新
                    nCntUp += 1

                    ' Same 100-row flush as in the looping branch.
                    If 100 = nCntUp Then
                        Call adaptWORK.Update(tblWORK)
                        nCntUp = 0
                    End If
                End If
            Next
            ' Complete is set before the final write; if that write throws, the catch replaces it
            ' with Stop_.
            Me.CustomSet = clsdRProgres.CustomSet.Complete
            'テーブル更新
            Call adaptWORK.Update(tblWORK)
            comWORK.Dispose()

            ' The grid table is emptied and reloaded from the joined query below, and
            ' PD_adapter_WORK is replaced, so later saves use that query.
            PD_DATATABLE_DATA.Clear()

            'データ取込領域フォーム一覧に再セット
            PD_SQLWORK = "Select DWData.*, MailData.KuwakeNo, MailData.KuwakeKubun, MailData.YamatoCode, IIF(TB1.kuwakeNo = MailData.kuwakeNo, '', MailData.kuwakeNo) As Kugiri From MailData As TB1 Right Join (DWData Inner Join MailData On DWData.D_No=MailData.Mail_D_No) On TB1.PrintNo = MailData.PrintNo - 1 "
            PD_SQLWORK &= " Order By MailData.PrintNo, D_No"
            PD_adapter_WORK = New OleDbDataAdapter(PD_SQLWORK, PD_connection_WORK)
            Call PD_adapter_WORK.Fill(PD_DATATABLE_DATA)

        Catch ex As Exception
            '戻り値設定
            Me.CustomSet = clsdRProgres.CustomSet.Stop_
        End Try
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub


    ''' <summary>
    ''' 一括変更・一括置換処理
    ''' </summary>
    Private Sub Sretmasschange()
        Try
            Me.labelBackup.Text = "一括変更・一括置換処理"
            Dim sFLDBAS As String = ""
            Dim sBefore As String = Me.MassBefore
            Dim sAfter As String = Me.MassAfter
            'フィールド設定チェック
            Dim i As Int32
            ' The display name is turned into a physical column name, e.g. F_No 7 becomes "F007".
            ' With no match, sFLDBAS stays "", the first column access throws, and the result is
            ' Stop_.
            For i = 0 To PD_DATATABLE_MASKBAS.Rows.Count - 1
                If Me.MassField = PD_DATATABLE_MASKBAS.Rows(i)("F_Name").ToString Then
                    sFLDBAS = "F" & Format(CInt(PD_DATATABLE_MASKBAS.Rows(i)("F_No").ToString), "000")
                    Exit For
                End If
            Next
            'プログレスバー初期化
            With progressBar1
                .Minimum = 0
                .Maximum = PD_DATATABLE_DATA.Rows.Count
                .Value = 0
                .Visible = True
            End With

            ' "Change" writes MassBefore into every row, or DBNull when it is blank. Any other
            ' mode replaces MassBefore with MassAfter inside non-empty cells. Neither mode writes
            ' to the database.
            If "Change" = Me.MassSyori Then
                For r As Int32 = 0 To PD_DATATABLE_DATA.Rows.Count - 1
                    If "" = sBefore Then
                        'ブランク指定ならnullを入れる
                        PD_DATATABLE_DATA.Rows(r)(sFLDBAS) = DBNull.Value
                    Else
                        PD_DATATABLE_DATA.Rows(r)(sFLDBAS) = sBefore
                    End If
                Next
            Else
                For r As Int32 = 0 To PD_DATATABLE_DATA.Rows.Count - 1
                    If "" = PD_DATATABLE_DATA.Rows(r)(sFLDBAS).ToString Then
                    Else
                        ' VB Replace changes every occurrence, e.g. "A-B-C" with "-" to "/" gives
                        ' "A/B/C". Only rows handled here advance the bar, so skipped rows leave
                        ' it short of Maximum.
                        PD_DATATABLE_DATA.Rows(r)(sFLDBAS) = Replace(PD_DATATABLE_DATA.Rows(r)(sFLDBAS).ToString, sBefore, sAfter)
                        progressBar1.Value += 1
                    End If
                Next
            End If
            Me.CustomSet = clsdRProgres.CustomSet.Complete
        Catch ex As Exception
            '戻り値設定
            Me.CustomSet = clsdRProgres.CustomSet.Stop_
        End Try
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' 一括郵便番号取込処理
    ''' </summary>
    Private Sub Sretzipbarset()
        Try
            Dim sFLDBAS As String = ""
            Dim sFLDYBNO As String = ""
            Dim sFLDADD1 As String = ""
            Dim sFLDADD2 As String = ""
            Dim sFLDADD3 As String = ""
            Dim YOBIDISP As String = ""
            Dim srcYbadd As String = ""

            'フィールド設定チェック
            Dim i As Int32
            ' Five lookups resolve the target field, the postal code field and three address
            ' fields; an unmatched optional address field stays "" and is skipped later.
            For i = 0 To PD_DATATABLE_MASKBAS.Rows.Count - 1
                If Me.YbberField = PD_DATATABLE_MASKBAS.Rows(i)("F_Name").ToString Then
                    sFLDBAS = "F" & Format(CInt(PD_DATATABLE_MASKBAS.Rows(i)("F_No").ToString), "000")
                    Exit For
                End If
            Next
            For i = 0 To PD_DATATABLE_MASKBAS.Rows.Count - 1
                If Me.YbnoField = PD_DATATABLE_MASKBAS.Rows(i)("F_Name").ToString Then
                    sFLDYBNO = "F" & Format(CInt(PD_DATATABLE_MASKBAS.Rows(i)("F_No").ToString), "000")
                    Exit For
                End If
            Next
            For i = 0 To PD_DATATABLE_MASKBAS.Rows.Count - 1
                If Me.Ybad1Field = PD_DATATABLE_MASKBAS.Rows(i)("F_Name").ToString Then
                    sFLDADD1 = "F" & Format(CInt(PD_DATATABLE_MASKBAS.Rows(i)("F_No").ToString), "000")
                    Exit For
                End If
            Next
            For i = 0 To PD_DATATABLE_MASKBAS.Rows.Count - 1
                If Me.Ybad2Field = PD_DATATABLE_MASKBAS.Rows(i)("F_Name").ToString Then
                    sFLDADD2 = "F" & Format(CInt(PD_DATATABLE_MASKBAS.Rows(i)("F_No").ToString), "000")
                    Exit For
                End If
            Next
            For i = 0 To PD_DATATABLE_MASKBAS.Rows.Count - 1
                If Me.Ybad3Field = PD_DATATABLE_MASKBAS.Rows(i)("F_Name").ToString Then
                    sFLDADD3 = "F" & Format(CInt(PD_DATATABLE_MASKBAS.Rows(i)("F_No").ToString), "000")
                    Exit For
                End If
            Next
            Me.Refresh()
            'プログレスバー初期化
            With progressBar1
                .Minimum = 0
                .Maximum = PD_DATATABLE_DATA.Rows.Count
                .Value = 0
                .Visible = True
            End With

            ' The postal connection is opened once for the whole loop and closed after it on the
            ' success path.
            If PDCONNECTION_POST.State = ConnectionState.Closed Then PDCONNECTION_POST.Open()

            For iPT As Int32 = 0 To PD_DATATABLE_DATA.Rows.Count - 1
                ' Rows without a postal code are left unchanged and do not advance the bar.
                If "" = PD_DATATABLE_DATA.Rows(iPT)(sFLDYBNO).ToString Then
                Else
                    '発生住所
                    srcYbadd = Trim(PD_DATATABLE_DATA.Rows(iPT)(sFLDADD1).ToString)
                    If "" <> sFLDADD2 Then
                        srcYbadd &= Trim(PD_DATATABLE_DATA.Rows(iPT)(sFLDADD2).ToString)
                    End If
                    If "" <> sFLDADD3 Then
                        srcYbadd &= Trim(PD_DATATABLE_DATA.Rows(iPT)(sFLDADD3).ToString)
                    End If

                    ' The target column receives PF_YBCODERET's result for the row's postal code
                    ' and address.
                    PD_DATATABLE_DATA.Rows(iPT)(sFLDBAS) = PF_YBCODERET(PD_DATATABLE_DATA.Rows(iPT)(sFLDYBNO).ToString, srcYbadd)
                    'ステータスバーインクリメント
                    progressBar1.Value += 1
                End If
            Next
            If PDCONNECTION_POST.State = ConnectionState.Open Then PDCONNECTION_POST.Close()

            Me.CustomSet = clsdRProgres.CustomSet.Complete

        Catch ex As Exception
            '戻り値設定
            Me.CustomSet = clsdRProgres.CustomSet.Stop_
        End Try
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub
    ''' <summary>
    ''' 郵便番号フィールド標準化処理
    ''' </summary>
    Private Sub Sretpostalnormal()
        ' YbnoField and YbnoOrigin are used directly as column names here, with no lookup through
        ' the mask table.
        Try
            'プログレスバー初期化
            With progressBar1
                .Minimum = 0
                .Maximum = PD_DATATABLE_DATA.Rows.Count
                .Value = 0
                .Visible = True
            End With
            ' The original value has to be copied to YbnoOrigin before the overwrite; reversing
            ' the two steps would lose it.
            Me.Refresh()

            'データ取込領域フォーム一覧に再セット
            For i As Int32 = 0 To PD_DATATABLE_DATA.Rows.Count - 1
                'オリジナル郵便番号を退避
                PD_DATATABLE_DATA.Rows(i)(YbnoOrigin) = PD_DATATABLE_DATA.Rows(i)(YbnoField)
                '標準化郵便番号を代入
                PD_DATATABLE_DATA.Rows(i)(YbnoField) = PF_POSTALNORMAL(PD_DATATABLE_DATA.Rows(i)(YbnoField).ToString)
                'ステータスバーインクリメント
                progressBar1.Value += 1
            Next
            ' Changes stay in PD_DATATABLE_DATA; nothing is written to the database here.
            Me.CustomSet = clsdRProgres.CustomSet.Complete
        Catch ex As Exception
            '戻り値設定
            Me.CustomSet = clsdRProgres.CustomSet.Stop_
        End Try
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub


    ''' <summary>
    ''' 仕分番号設定
    ''' </summary>
    Private Sub Sretsortingcode()
        Try
            '仕分番号セット
            Me.labelBackup.Text = "仕分番号セット"
            Dim adaptSQL As OleDbDataAdapter
            Dim tblCODE As New DataTable
            Dim RWSELECT() As DataRow
            Dim tableNAME As String = ""

            'コード検索JOB対象取得
            PD_SQLWORK = "SELECT SHIPCOMPANY,SHIPTABLE,SHIPORDER FROM YBNO_SHIP ORDER BY SHIPORDER"
            Dim adaptCHK0 As New OleDbDataAdapter(PD_SQLWORK, PDCONNECTION_POST)
            Dim tblCHK1 As New DataSet
            adaptCHK0.Fill(tblCHK1, "YBNO_SHIP")
            Dim tblCHK2 As New DataTable
            Dim adaptCHK2 As New OleDbDataAdapter(PD_SQLWORK, PDCONNECTION_POST)
            Dim comCHK2 As New OleDbCommandBuilder(adaptCHK2)
            adaptCHK2.Fill(tblCHK2)
            Dim pCOUNT1 As Long
            Dim pCOUNT2 As Long
            For i As Int32 = 0 To tblCHK2.Rows.Count - 1
                If CustomSortingShip = tblCHK2.Rows(i)("SHIPCOMPANY").ToString Then
                    tableNAME = tblCHK2.Rows(i)("SHIPTABLE").ToString
                    Exit For
                End If
            Next
            tblCHK1.Dispose()

            'テーブルがない場合は発行会社のデータベースを参照
            If Nothing = tableNAME Then
                ' The company's own database is opened as "<data folder><company>.mdb", and the
                ' configured postal and sorting columns of DMData are aliased to YB_CODE and
                ' SIWAKE_CODE. Fill below opens and closes the connection itself when it is
                ' closed.
                Dim conSORTING As New OleDbConnection("PROVIDER=Microsoft.ACE.OLEDB.12.0;Data Source=" & PD_SYSTEM_SETTING.sDataFolder & CustomSortingShip & ".mdb")
                conSORTING.Open()
                Dim COMSORTEND As OleDbCommand = conSORTING.CreateCommand
                adaptSQL = New OleDbDataAdapter("Select " & CustomSortingPost & " As YB_CODE," & CustomSortingSort & " As SIWAKE_CODE From DMData", conSORTING)
                COMSORTEND.Dispose()
                conSORTING.Close()
            Else
                ' ZIPSIWAKE columns are aliased; any other table is read with *, so it must
                ' already contain YB_CODE and SIWAKE_CODE columns for the lookups below.
                If "ZIPSIWAKE" = tableNAME Then
                    adaptSQL = New OleDbDataAdapter("Select PostCode As YB_CODE,SiwakeCode As SIWAKE_CODE From " & tableNAME, PDCONNECTION_POST)
                Else
                    adaptSQL = New OleDbDataAdapter("Select * From " & tableNAME, PDCONNECTION_POST)
                End If
            End If
            adaptSQL.Fill(tblCODE)

            'プログレスバー初期化
            With progressBar1
                .Minimum = 0
                .Maximum = PD_DATATABLE_DATA.Rows.Count
                .Value = 0
                .Visible = True
            End With

            Me.Refresh()
            For i As Int32 = 0 To PD_DATATABLE_DATA.Rows.Count - 1
                ' Each of the two postal/sorting field pairs is processed only when its postal
                ' field name is set.
                If Nothing <> CustomSortingPost1 Then '仕分郵便番号項目1が設定されている場合
                    ' Hyphens are stripped before the lookup, e.g. "100-0001" becomes "1000001".
                    ' The first match wins, and no match stores an empty string.
                    RWSELECT = tblCODE.Select("YB_CODE='" & PD_DATATABLE_DATA.Rows(i)(CustomSortingPost1).ToString.Replace("-", "") & "'")
                    If 0 = RWSELECT.Length Then
                        PD_DATATABLE_DATA.Rows(i)(CustomSortingSort1) = ""
                    Else
                        If "ZIPSIWAKE" = tableNAME Then
                            ' ZIPSIWAKE codes are regrouped as three pairs, e.g. "123456" becomes
                            ' "12-34-56"; a code shorter than six characters throws and ends the
                            ' run as Stop_.
                            PD_DATATABLE_DATA.Rows(i)(CustomSortingSort1) = RWSELECT(0)("SIWAKE_CODE").ToString.Substring(0, 2) & "-" & RWSELECT(0)("SIWAKE_CODE").ToString.Substring(2, 2) & "-" & RWSELECT(0)("SIWAKE_CODE").ToString.Substring(4, 2)
                        Else
                            PD_DATATABLE_DATA.Rows(i)(CustomSortingSort1) = RWSELECT(0)("SIWAKE_CODE").ToString
                        End If
                    End If
                End If

                If Nothing <> CustomSortingPost2 Then '仕分郵便番号項目2が設定されている場合
                    RWSELECT = tblCODE.Select("YB_CODE='" & PD_DATATABLE_DATA.Rows(i)(CustomSortingPost2).ToString.Replace("-", "") & "'")
                    If RWSELECT.Length = 0 Then
                        PD_DATATABLE_DATA.Rows(i)(CustomSortingSort2) = ""
                    Else
                        If "ZIPSIWAKE" = tableNAME Then
                            PD_DATATABLE_DATA.Rows(i)(CustomSortingSort2) = RWSELECT(0)("SIWAKE_CODE").ToString.Substring(0, 2) & "-" & RWSELECT(0)("SIWAKE_CODE").ToString.Substring(2, 2) & "-" & RWSELECT(0)("SIWAKE_CODE").ToString.Substring(4, 2)
                        Else
                            PD_DATATABLE_DATA.Rows(i)(CustomSortingSort2) = RWSELECT(0)("SIWAKE_CODE").ToString
                        End If
                    End If
                End If
                'ステータスバーインクリメント
                progressBar1.Value += 1
            Next

            pCOUNT1 = 0
            pCOUNT2 = 0
            ' Counts the rows left with an empty sorting code for each enabled pair; these counts
            ' drive the warning below.
            If Nothing <> CustomSortingPost1 Then pCOUNT1 = PD_DATATABLE_DATA.Select(CustomSortingSort1 & "=''").Length
            If Nothing <> CustomSortingPost2 Then pCOUNT2 = PD_DATATABLE_DATA.Select(CustomSortingSort2 & "=''").Length

            ' Both counts go into one message; a single count uses the "To" message's _COUNTTO_
            ' placeholder, whichever pair it belongs to. The run still ends as Complete.
            If 0 < pCOUNT1 AndAlso 0 < pCOUNT2 Then
                Dim tmpMESSAGE As PD_XML_MSGBOX_TYPE = PF_GETXMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "MsgBox" & PF_XMLSTRING_INDEX("ErrSortingCode"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                MsgBox(tmpMESSAGE.sMSGTEXT.Replace("_COUNTTO_", pCOUNT1.ToString).Replace("_COUNTFR_", pCOUNT2.ToString), tmpMESSAGE.sMSGSTYLE, tmpMESSAGE.sMSGTITLE)
            ElseIf 0 < pCOUNT1 Then
                Dim tmpMESSAGE As PD_XML_MSGBOX_TYPE = PF_GETXMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "MsgBox" & PF_XMLSTRING_INDEX("ErrSortingCodeTo"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                MsgBox(tmpMESSAGE.sMSGTEXT.Replace("_COUNTTO_", pCOUNT1.ToString), tmpMESSAGE.sMSGSTYLE, tmpMESSAGE.sMSGTITLE)
            ElseIf 0 < pCOUNT2 Then
                Dim tmpMESSAGE As PD_XML_MSGBOX_TYPE = PF_GETXMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "MsgBox" & PF_XMLSTRING_INDEX("ErrSortingCodeTo"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                MsgBox(tmpMESSAGE.sMSGTEXT.Replace("_COUNTTO_", pCOUNT2.ToString), tmpMESSAGE.sMSGSTYLE, tmpMESSAGE.sMSGTITLE)
            End If
            Me.CustomSet = clsdRProgres.CustomSet.Complete

        Catch ex As Exception
            '戻り値設定
            Me.CustomSet = clsdRProgres.CustomSet.Stop_
        End Try
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' 登録番号再セット
    ''' </summary>
    Private Sub Sretdatanoset()
        Try
            'テーブルがある場合は削除
            Dim sSQL As String = ""
            ' When DRData exists it is emptied, together with DRDataLines when line data is
            ' enabled.
            If PF_TABLEEXISTS("DRData", giGR, Nothing, False) = True Then
                sSQL = "Delete * From DRData"
                Call PF_EXECUTENONQUERY(sSQL, giGR, False)
                If PD_SYSTEM_SETTING.sLinesCheck = True Then
                    sSQL = "Delete * From DRDataLines"
                    Call PF_EXECUTENONQUERY(sSQL, giGR, False)
                End If
            End If

            '登録番号再織り込み
            sSQL = "Select * From DMData Order By D_No"
            ' DMData is read in D_No order and renumbered 1..n in that order, closing gaps, e.g.
            ' 3, 7, 9 become 1, 2, 3.
            Dim MT1 As New DataTable
            Dim adaptTB1 As New OleDbDataAdapter(sSQL, PD_connection_DATA)
            adaptTB1.Fill(MT1)

            Dim intTEMPNO As Int32 = 0
            Dim intNOWNO As Int32 = 0
            Dim intCOMMIT As Int32 = 0
            Me.labelBackup.Text = "登録番号再設定中"
            Dim comOTHER As OleDbCommandBuilder
            'プログレスバー初期化
            With progressBar1
                .Minimum = 0
                .Maximum = MT1.Rows.Count
                .Value = 0
                .Visible = True
            End With
            Application.DoEvents()
            ' The connection is held open for the loop's repeated Updates and closed on both exit
            ' paths.
            If PD_connection_DATA.State = ConnectionState.Closed Then PD_connection_DATA.Open()
            comOTHER = New OleDbCommandBuilder(adaptTB1)
            For intNOWNO = 0 To MT1.Rows.Count - 1
                '○行あり
                If PD_SYSTEM_SETTING.sLinesCheck = True Then
                    'ラインテーブルに登録がある場合は更新する
                    If MT1.Rows(intNOWNO)("D_No").ToString <> "" Then
                        ' DMDataLines rows follow their parent's new number, e.g. 7 becomes 2.
                        ' With distinct positive D_No values processed in ascending order, each
                        ' new number is never larger than the old one and is not yet used by an
                        ' unprocessed parent, so line sets are not merged.
                        intTEMPNO = CInt(MT1.Rows(intNOWNO)("D_No").ToString)
                        sSQL = "Update DMDataLines Set D_No=" & CStr(intNOWNO + 1) & " Where D_No=" & CStr(intTEMPNO)
                        Call PF_EXECUTENONQUERY(sSQL, giNM, True)
                    End If
                End If
                MT1.Rows(intNOWNO)("D_No") = intNOWNO + 1
                intCOMMIT = intCOMMIT + 1
                ' Pending row changes are written every 2000 rows; the rest are written after the
                ' loop.
                If 2000 = intCOMMIT Then
                    intCOMMIT = 0
                    adaptTB1.Update(MT1)
                End If
                'ステータスバーインクリメント
                progressBar1.Value += 1
            Next
            Me.CustomSet = clsdRProgres.CustomSet.Complete
            ' After the loop intNOWNO equals the row count, so intNOWNO - 1 is the last row.
            MT1.Rows(intNOWNO - 1).EndEdit()
            adaptTB1.Update(MT1)
            comOTHER.Dispose()
            MT1 = Nothing
            adaptTB1.Dispose()

            ' The counter is set to the next free number, e.g. 4 after three rows.
            sSQL = "Update SSSetting Set DATANO_COUNT=" & CStr(intNOWNO + 1)
            Call PF_EXECUTENONQUERY(sSQL, giNM, True)
            If PD_connection_DATA.State = ConnectionState.Open Then PD_connection_DATA.Close()
        Catch ex As Exception
            Me.CustomSet = clsdRProgres.CustomSet.Stop_
            If PD_connection_DATA.State = ConnectionState.Open Then PD_connection_DATA.Close()
        End Try
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

End Class
