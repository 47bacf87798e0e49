' Migrates data from old-format Access databases into new-format databases that must already
' exist, one pair for each name listed in the Shift-JIS mask list file, and shows progress on the
' form's label. For each name it opens only the destination database and reads source rows through
' Access SQL IN clauses, so a single connection reaches both files. The steps for each file run in
' this order: copy the numbering counters, build column lists from the destination's SMMask field
' definitions, rebuild the single-row tables, widen memo-image values, then repeat the rebuild and
' widening for the multi-line tables when such fields exist. Each step has its own Try block, so a
' failure is written to a timestamped CSV log and the next step still runs. The form closes after
' the last name.
Option Explicit On

Imports System.IO
Imports System.Data.OleDb
Imports System.Text

Partial Public Class dRCProgres
    Inherits System.Windows.Forms.Form

#Region "サブルーチン"


    ''' <summary>
    ''' Runs the whole migration on the form's thread, so the list file and every database are
    ''' processed before the form closes; customSaveFolder and customMotoFolder are expected to end
    ''' with a path separator, because file names are appended to them directly.
    ''' </summary>
    Private Sub S_RET_MIGRATION()
        Dim OleCn = New OleDbConnection
        Dim OleCmd = New OleDbCommand
        Dim OleDa As OleDbDataAdapter = New OleDbDataAdapter
        Dim sSql, sMdb, sMdb_CV, sTxt_CV, sF_Select, sF_Update As String
        Dim dsMigLi As DataTable = New DataTable
        Dim vnFCoutTMP As Integer
        Dim vsF_CList As String
        Dim sFileR() As String
        Dim iFileC As Integer
        Dim encSJIS As Encoding

        sSql = ""
        sF_Select = ""
        sF_Update = ""
        ' One log file is used per run, named from the start time, for example "20240101-093000-"
        ' followed by the CSV name; each S_TEXTREC line is written as time, message, "Err".
        sTxt_CV = customSaveFolder & Format(Now, "yyyyMMdd-HHmmss-") & "移行履歴.csv"           'ログ：ファイル名
        sMdb = customSaveFolder & "_MaskList.Ap"                                                'マスキングリスト
        encSJIS = Encoding.GetEncoding("shift_jis")                                             'Shift-JISで読み込む
        '//////////////
        ' データ取得
        '//////////////
        sFileR = System.IO.File.ReadAllLines(sMdb, encSJIS)
        ' sMdb is reused from here on as the per-entry source path, after having held the list
        ' file path.
        sMdb = ""
        sMdb_CV = ""
        vsF_CList = ""
        iFileC = sFileR.Length
        For vnI As Integer = 0 To sFileR.Length - 1
            ' Shows the current name with a 1-based counter, for example the third of ten entries
            ' displays "(3/10)".
            labelBackup.Text = sFileR(vnI) & " データ変換(" & vnI + 1 & "/" & sFileR.Length & ")"
            ' Refresh forces a repaint, because the loop blocks the message loop and the label
            ' would otherwise not update.
            Refresh()
            sMdb = customMotoFolder & sFileR(vnI) & ".mdb"
            sMdb_CV = customSaveFolder & sFileR(vnI) & ".mdb"
            ' A missing source is logged and the entry is skipped; nothing is created in the
            ' destination.
            If PF_FILEEXISTS(sMdb) = False Then
                S_TEXTREC(sTxt_CV, Now & ",リストにあるデータ(" & sFileR(vnI) & ")が変換元フォルダに存在しません。,Err")
            ElseIf PF_FILEEXISTS(sMdb_CV) = False Then
                S_TEXTREC(sTxt_CV, Now & ",リストにあるデータ(" & sFileR(vnI) & ")が変換先フォルダに存在しません。,Err")
            Else
                '//接続部
                Try
                    ' Only the destination file is opened; every reference to the old data goes
                    ' through "In '<source path>'" inside the SQL.
                    OleCn = New OleDbConnection("PROVIDER=Microsoft.ACE.OLEDB.12.0;Data Source=" & sMdb_CV)
                    OleCn.Open()
                Catch ErrMsg As Exception
                    S_TEXTREC(sTxt_CV, Now & ",(" & sFileR(vnI) & ")がオープンできません。,Err")
                    ' Jumps to the label just before Next, skipping every remaining step for this
                    ' entry, including disposal.
                    GoTo COMMIT_MIGRATION
                End Try
                OleCmd = New OleDbCommand
                OleCmd.Connection = OleCn

                '採番対応（1.3.0.1726A以降)
                Try
                    '旧Mdb採番取得
                    '##########################template#################
                    sSql = "Select DataNo, PublNo From HrSystem In '" & sMdb & "'"
                    '##################################################
                    OleDa = New OleDbDataAdapter(sSql, OleCn)
                    dsMigLi = New DataTable
                    ' The old counters are read from the first HrSystem row; an empty table makes
                    ' Rows(0) throw, which is logged, and SSSetting keeps its values.
                    OleDa.Fill(dsMigLi)

                    '新mdb採番更新
                    '##########################template#################
                    sSql = "Update SSSetting Set DATANO_COUNT = " & dsMigLi.Rows(0)("DataNo").ToString & ", WORKNO_COUNT = " & dsMigLi.Rows(0)("PublNo").ToString
                    '##################################################
                    OleCmd.CommandText = sSql
                    ' Copies the old DataNo and PublNo counters into DATANO_COUNT and
                    ' WORKNO_COUNT, so the new database continues numbering where the old one
                    ' stopped.
                    OleCmd.ExecuteNonQuery()

                    dsMigLi.Dispose()
                    OleDa.Dispose()
                Catch ErrMsg As Exception
                    S_TEXTREC(sTxt_CV, Now & ",(" & sFileR(vnI) & ")の採番更新中にエラーが発生しました。,Err")
                End Try

                '基本項目取得
                Try
                    '##########################template#################
                    sSql = "Select F_No, F_Dnp From SMMask"
                    '##################################################
                    OleDa = New OleDbDataAdapter(sSql, OleCn)
                    dsMigLi = New DataTable
                    OleDa.Fill(dsMigLi)
                    sF_Select = ""
                    sF_Update = ""
                    ' Builds two matching comma-separated lists from the fields that are not
                    ' multi-line (F_Dnp False), keeping the same order in both so each source
                    ' column lines up with its target column.
                    For vnFCoutTMP = 0 To dsMigLi.Rows.Count - 1
                        If CBool(dsMigLi.Rows(vnFCoutTMP)("F_Dnp")) = False Then
                            If sF_Select <> "" Then
                                sF_Select = sF_Select & ", "
                            End If
                            If sF_Update <> "" Then
                                sF_Update = sF_Update & ", "
                            End If
                            sF_Select = sF_Select & "DataF" & dsMigLi.Rows(vnFCoutTMP)("F_No").ToString
                            ' For example F_No 7 adds "DataF7" to the source list and "F007" to
                            ' the target list; ToString("000") pads the target name to three
                            ' digits.
                            sF_Update = sF_Update & "F" & CInt(dsMigLi.Rows(vnFCoutTMP)("F_No")).ToString("000")
                        End If
                    Next
                Catch ErrMsg As Exception
                    S_TEXTREC(sTxt_CV, Now & ",(" & sFileR(vnI) & ")の基本項目取得中にエラーが発生しました。,Err")
                End Try
                'マスタデータ移行
                Try
                    '追加の際に旧型式では全データを削除
                    '##########################template#################
                    sSql = "Delete * From DMData"
                    OleCmd.CommandText = sSql
                    ' The destination table is emptied first, so running the migration again
                    ' replaces the data instead of adding duplicates.
                    OleCmd.ExecuteNonQuery()
                    sSql = "Alter Table DMData Alter Column AutoNo Counter (1,1)"
                    OleCmd.CommandText = sSql
                    ' Resets the AutoNo counter to start at 1 with step 1; this has to follow the
                    ' delete so the new rows are numbered from 1.
                    OleCmd.ExecuteNonQuery()
                    sSql = "Insert Into DMData ( D_No, " & sF_Update & " ) "
                    ' Order By DataNo makes the rows arrive in old number order, so the reset
                    ' AutoNo values follow that order.
                    sSql = sSql & "Select DataNo, " & sF_Select & " From MstData In '" & sMdb & "' Order By DataNo;"
                    '##################################################
                    OleCmd.CommandText = sSql
                    OleCmd.ExecuteNonQuery()
                Catch ErrMsg As Exception
                    S_TEXTREC(sTxt_CV, Now & ",(" & sFileR(vnI) & ")のマスタデータ移行中にエラーが発生しました。,Err")
                End Try
                '履歴データ移行
                Try
                    '追加の際に旧型式では全データを削除
                    '##########################template#################
                    sSql = "Delete * From DHData"
                    OleCmd.CommandText = sSql
                    OleCmd.ExecuteNonQuery()
                    sSql = "Alter Table DHData Alter Column AutoNo Counter (1,1)"
                    OleCmd.CommandText = sSql
                    OleCmd.ExecuteNonQuery()
                    sSql = "Insert Into DHData ( W_No, D_No, " & sF_Update & " ) "
                    ' History rows keep both keys: PublNo becomes W_No and DataNo becomes D_No,
                    ' with rows inserted in PublNo order.
                    sSql = sSql & "Select PublNo, DataNo, " & sF_Select & " From NifData In '" & sMdb & "' Order By PublNo;"
                    '##################################################
                    OleCmd.CommandText = sSql
                    OleCmd.ExecuteNonQuery()
                Catch ErrMsg As Exception
                    S_TEXTREC(sTxt_CV, Now & ",(" & sFileR(vnI) & ")の履歴データ移行中にエラーが発生しました。,Err")
                End Try
                'メモ画像処理
                Try
                    '##########################template#################
                    sSql = "Select F_No From SMMask Where F_Dnp = False And (F_Type = 'メモ画像' Or F_Type = 'ﾒﾓ画像')"
                    '##################################################
                    OleDa = New OleDbDataAdapter(sSql, OleCn)
                    dsMigLi = New DataTable
                    OleDa.Fill(dsMigLi)
                    ' Runs only for memo-image fields that are not multi-line; both spellings of
                    ' the type name in the query are matched.
                    If 0 < dsMigLi.Rows.Count Then
                        '旧tpには"00000000A"の形式で保管されているので桁数を移行
                        For vnFCoutTMP = 0 To dsMigLi.Rows.Count - 1
                            vsF_CList = "F" & CInt(dsMigLi.Rows(vnFCoutTMP)("F_No")).ToString("000")
                            '##########################template#################
                            sSql = "Update DMData Set " & vsF_CList & " = '00' & [" & vsF_CList & "] Where (" & vsF_CList & " Is Not Null) And (" & vsF_CList & " <> '')"
                            OleCmd.CommandText = sSql
                            OleCmd.ExecuteNonQuery()
                            ' The same widening is applied to the history table, because DHData
                            ' holds the same field columns as DMData.
                            sSql = "Update DHData Set " & vsF_CList & " = '00' & [" & vsF_CList & "] Where (" & vsF_CList & " Is Not Null) And (" & vsF_CList & " <> '')"
                            OleCmd.CommandText = sSql
                            OleCmd.ExecuteNonQuery()
                            '##################################################
                        Next
                    End If
                Catch ErrMsg As Exception
                    S_TEXTREC(sTxt_CV, Now & ",(" & sFileR(vnI) & ")の基本項目のメモ画像項目編集中にエラーが発生しました。,Err")
                End Try

                '複数行項目取得
                Try
                    ' The lists are cleared so that the multi-line copy uses only multi-line
                    ' columns and none from the single-row lists.
                    sF_Select = ""
                    sF_Update = ""
                    '##########################template#################
                    sSql = "Select F_No, F_Dnp From SMMask"
                    '##################################################
                    OleDa = New OleDbDataAdapter(sSql, OleCn)
                    dsMigLi = New DataTable
                    OleDa.Fill(dsMigLi)
                    For vnFCoutTMP = 0 To dsMigLi.Rows.Count - 1
                        ' This is the opposite filter to the earlier loop: only fields marked
                        ' multi-line (F_Dnp True) go into these lists.
                        If CBool(dsMigLi.Rows(vnFCoutTMP)("F_Dnp")) = True Then
                            If sF_Select <> "" Then
                                sF_Select = sF_Select & ", "
                            End If
                            If sF_Update <> "" Then
                                sF_Update = sF_Update & ", "
                            End If
                            sF_Select = sF_Select & "DataF" & dsMigLi.Rows(vnFCoutTMP)("F_No").ToString
                            sF_Update = sF_Update & "F" & CInt(dsMigLi.Rows(vnFCoutTMP)("F_No")).ToString("000")
                        End If
                    Next
                Catch ErrMsg As Exception
                    S_TEXTREC(sTxt_CV, Now & ",(" & sFileR(vnI) & ")の複数行項目取得中にエラーが発生しました。,Err")
                End Try
                ' When no field is multi-line, the list is still empty and the *Lines tables are
                ' left untouched.
                If sF_Update <> "" Then
                    'マスタデータ移行
                    Try
                        '追加の際に旧型式では全データを削除
                        '##########################template#################
                        sSql = "Delete * From DMDataLines"
                        OleCmd.CommandText = sSql
                        OleCmd.ExecuteNonQuery()
                        sSql = "Alter Table DMDataLines Alter Column AutoNo Counter (1,1)"
                        OleCmd.CommandText = sSql
                        OleCmd.ExecuteNonQuery()
                        'mdbから
                        sSql = "Insert Into DMDataLines ( D_No, L_No, " & sF_Update & " ) "
                        ' Each line row keeps its parent key and line number (DataNoS to D_No,
                        ' LineNo to L_No), and rows are ordered so AutoNo follows parent and then
                        ' line.
                        sSql = sSql & "Select DataNoS, LineNo, " & sF_Select & " From MstDnp In '" & sMdb & "' Order By DataNoS, LineNo;"
                        '##################################################
                        OleCmd.CommandText = sSql
                        OleCmd.ExecuteNonQuery()
                    Catch ErrMsg As Exception
                        S_TEXTREC(sTxt_CV, Now & ",(" & sFileR(vnI) & ")のマスタ複数行データ移行中にエラーが発生しました。,Err")
                    End Try
                    '履歴データ移行
                    Try
                        '追加の際に旧型式では全データを削除
                        '##########################template#################
                        sSql = "Delete * From DHDataLines"
                        OleCmd.CommandText = sSql
                        OleCmd.ExecuteNonQuery()
                        sSql = "Alter Table DHDataLines Alter Column AutoNo Counter (1,1)"
                        OleCmd.CommandText = sSql
                        OleCmd.ExecuteNonQuery()
                        'mdbから
                        sSql = "Insert Into DHDataLines ( W_No, D_No, L_No, " & sF_Update & " ) "
                        ' History lines carry three keys (PublNoS, DataNoS, LineNo), ordered by
                        ' PublNoS and then LineNo.
                        sSql = sSql & "Select PublNoS, DataNoS, LineNo, " & sF_Select & " From DnpData In '" & sMdb & "' Order By PublNoS,LineNo;"
                        '##################################################
                        OleCmd.CommandText = sSql
                        OleCmd.ExecuteNonQuery()
                    Catch ErrMsg As Exception
                        S_TEXTREC(sTxt_CV, Now & ",(" & sFileR(vnI) & ")の履歴複数行データ移行中にエラーが発生しました。,Err")
                    End Try

                    'dsMigLiの行数で判定してメモ画像処理
                    Try
                        '##########################template#################
                        sSql = "Select F_No From SMMask Where F_Dnp = True And (F_Type = 'メモ画像' Or F_Type = 'ﾒﾓ画像')"
                        '##################################################
                        OleDa = New OleDbDataAdapter(sSql, OleCn)
                        dsMigLi = New DataTable
                        OleDa.Fill(dsMigLi)
                        ' Same "00" widening as for the single-row tables, applied to multi-line
                        ' memo-image fields in both line tables.
                        If 0 < dsMigLi.Rows.Count Then
                            '旧tpには"000000000A"の形式で保管されているので桁数を移行
                            For vnFCoutTMP = 0 To dsMigLi.Rows.Count - 1
                                vsF_CList = "F" & CInt(dsMigLi.Rows(vnFCoutTMP)("F_No")).ToString("000")
                                '##########################template#################
                                sSql = "Update DMDataLines Set " & vsF_CList & " = '00' & [" & vsF_CList & "] Where (" & vsF_CList & " Is Not Null) And (" & vsF_CList & " <> '')"
                                OleCmd.CommandText = sSql
                                OleCmd.ExecuteNonQuery()
                                sSql = "Update DHDataLines Set " & vsF_CList & " = '00' & [" & vsF_CList & "] Where (" & vsF_CList & " Is Not Null) And (" & vsF_CList & " <> '')"
                                OleCmd.CommandText = sSql
                                OleCmd.ExecuteNonQuery()
                                '##################################################
                            Next
                        End If
                    Catch ErrMsg As Exception
                        S_TEXTREC(sTxt_CV, Now & ",(" & sFileR(vnI) & ")の複数行項目のメモ画像項目編集中にエラーが発生しました。,Err")
                    End Try
                End If
                ' Errors during disposal are ignored so that the command and connection below are
                ' still released.
                Try
                    dsMigLi.Dispose()
                    OleDa.Dispose()
                Catch ErrMsg As Exception

                End Try
                OleCmd.Dispose()
                ' The destination is closed before the next list entry opens its own connection.
                OleCn.Close()
                OleCn.Dispose()
            End If
COMMIT_MIGRATION:
        Next
        ' Reached after every entry whatever was logged; the log file is the only record of which
        ' steps failed.
        Close()
        ' Disposed from the message loop: Mono's ShowDialog still reads the Handle after this Enter handler returns.
        BeginInvoke(New MethodInvoker(AddressOf Dispose))
    End Sub
#End Region

End Class
