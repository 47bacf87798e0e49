Partial Public Class dRCProgres
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' This routine converts every list named in the mask list into a copy of the template
    ''' 楽送.mdb in customSaveFolder, after copying the postal and auxiliary files. Each step
    ''' writes a timestamped line to the CSV history. Most step failures are logged, and the
    ''' next step or list goes on. Statements outside any Try end the whole routine with the
    ''' exception.
    ''' </summary>
    Private Sub S_RET_CONVERT()
        ' dbd is the connection to the list being converted. Each list replaces it with a new
        ' connection to its source file. It stays open through both layout passes, because
        ' HrSysInOut and the HrImg and HrLst element tables are read through it. The final pass
        ' reuses it for each converted file in the save folder.
        Dim dbd As New OleDb.OleDbConnection
        ' dbdCmd is one command object reused for every statement on dbd. Only its Connection and
        ' CommandText change, so each use has to set both before it runs, or it acts on the
        ' connection left from earlier.
        Dim dbdCmd As New OleDb.OleDbCommand
        ' dbdAdp and dbdTbl are replaced by new instances for each read through dbd: the
        ' option-flag rows, each layout's element rows, and finally SMOutsideData. The last
        ' adapter is the one the command builder writes back through.
        Dim dbdAdp As New OleDb.OleDbDataAdapter
        Dim dbdTbl As New DataTable
        ' dbdCmdBld is created only in the final pass, from the SMOutsideData adapter, and it is
        ' disposed straight after its Update.
        Dim dbdCmdBld As OleDb.OleDbCommandBuilder

        ' dbw is the connection to the new list file in the save folder. The final pass reuses it
        ' briefly for each referenced list. dbwCmd runs every statement on it, including the
        ' F_Name and F_Leng lookups that the layout passes make for each element.
        Dim dbw As New OleDb.OleDbConnection
        Dim dbwCmd As New OleDb.OleDbCommand
        ' This builder starts with no adapter. The one that takes effect is the replacement built
        ' from the SWInOutList adapter just before that table's Update.
        Dim dbwCmdBldInOut As New OleDb.OleDbCommandBuilder
        ' dbwAdpInOut and dbwTblInOut are refilled for each read on the destination: SMMask
        ' several times, SMKeisan, SWInOutList, PPTable, PLTable, and a referenced list's SMMask
        ' in the final pass. Each read replaces both objects, so rows read earlier are gone once
        ' the next read starts.
        Dim dbwAdpInOut As New OleDb.OleDbDataAdapter
        Dim dbwTblInOut As New DataTable

        ' dbwInOut is the connection to the copied _hojyo.mdb. It is opened once, in the auxiliary
        ' step before the list loop, and then left open across every list.
        Dim dbwInOut As New OleDb.OleDbConnection
        ' dbwCmdInOut is created here with no connection. Only the auxiliary step gives it one.
        ' When that step is skipped, its Connection stays Nothing, so each memo lookup in the
        ' layout passes throws and that element is logged, and the closing checks at the end skip
        ' it.
        Dim dbwCmdInOut As New OleDb.OleDbCommand

        ' sPath first holds the fixed folder of the postal and auxiliary files, then the program
        ' folder that holds the template. sKiteiDat is the template's full path, and sListDat is
        ' the copied list file.
        Dim sPath, sKiteiDat, sListDat As String
        Dim sSQL As String
        ' sFdItem collects the rewritten F_Setting text, and sFdWork holds the part of the setting
        ' still to be read. Both are rebuilt for each field that has a recognised setting.
        Dim sFdItem As String = ""
        Dim sFdWork As String = ""
        ' sTmp, DataFN and sFdList change meaning as the routine runs. For the data tables, they
        ' hold the column definitions, the source column list and the destination column list. In
        ' the layout passes, DataFN and sFdList hold the source and destination image table names,
        ' and sTmp receives a field length.
        Dim sTmp As String = ""
        Dim DataFN As String = ""
        Dim sFdList As String = ""
        ' bMemoLine picks how the five graphic columns of a layout element are filled: 1 for a
        ' memo image, 2 for memo text, and 0 for any other element. bMemo and bMemoSect are set
        ' alongside it for each element.
        Dim bMemo As Boolean = False
        Dim bMemoLine As Byte = 0
        Dim bMemoSect As Boolean = False

        ' customSaveFolder is joined to the file name with no separator between them, so that
        ' folder path has to end with one. The same holds for every other file the routine writes
        ' to the save folder.
        Dim strOutputFileName As String '出力ファイル

        ' sMotoDat is the list's source file and sSakiDat its destination. In the final pass,
        ' sMotoDat names each converted file instead, and sSakiDat names the referenced list.
        Dim sMotoDat, sSakiDat As String
        Dim sFdData As String = ""
        ' sSiki holds the formula being rewritten, first for SMKeisan's Siki column and later for
        ' each layout element's ImgSiki.
        Dim sSiki As String = ""
        ' iSaisho is the item number taken from ImgDataNo with Mod 1000, so 1012 gives 12 and 2999
        ' gives 999. The band-1, band-2 and band-5 branches use it for the F_Name lookup and the
        ' memo-image test.
        Dim iSaisho As Integer
        ' iLines keeps an SWInOutList row's InOutLines value while its length is looked up, so it
        ' can be written back together with the length.
        Dim iLines As Integer
        Dim iCnt As Integer
        ' DATAFNL and DATAFDL build a referenced list's field names and column names in the final
        ' pass. They are reset for each SMOutsideData row.
        Dim DATAFNL, DATAFDL As String

        ' The history file is named by the time to the second. Every S_TEXTREC call below
        ' writes to this one file.
        strOutputFileName = customSaveFolder & Format(Now, "yyyyMMdd-HHmmss-") & "変換履歴.csv"
        ' sSQL is assigned before each statement, so each error line below can log the statement
        ' that was being run when it failed.
        sPath = ""
        sSQL = ""
        ' labelBackup shows the current stage. Refresh repaints the form at once, because the
        ' whole conversion runs inside this one call without going back to the message loop, and
        ' the label would otherwise not redraw until the end.
        labelBackup.Text = "マスクリストコピー"
        Refresh()
        ' MaskList.ap is copied under a new name and read back before the list loop. Each of
        ' its lines names one list file.
        My.Computer.FileSystem.CopyFile(customMotoFolder & "MaskList.ap", customSaveFolder & "_MaskList.Ap", True)
        ' The first history line is written only after the copy succeeds. A failed copy raises out
        ' of the routine before anything is logged, since no Try surrounds it, so in that case the
        ' history file is never created.
        S_TEXTREC(strOutputFileName, Now & ",マスクリストコピー")

        labelBackup.Text = "郵便住所ファイルコピー"
        Refresh()
        ' The postal file comes from the fixed folder C:\SytemexData. When it is absent, only
        ' an error line is logged and the conversion goes on.
        If PF_FILEEXISTS("C:\SytemexData\_MailFile.mdb") Then
            ' sPath has no trailing separator here, so the file name that follows starts with one.
            sPath = "C:\SytemexData"
            ' The copy overwrites any _MailFile.mdb already in the save folder. It sits outside
            ' any Try, so a copy that fails here ends the whole routine before the list loop.
            My.Computer.FileSystem.CopyFile(sPath & "\_MailFile.mdb", customSaveFolder & "_MailFile.mdb", True)
            S_TEXTREC(strOutputFileName, Now & ",郵便住所ファイル作成")
        Else
            S_TEXTREC(strOutputFileName, Now & ",郵便住所ファイルコピーエラー")
        End If

        labelBackup.Text = "補助ファイルコピー"
        Refresh()

        '補助ファイルの変換
        If PF_FILEEXISTS("C:\SytemexData\_hojyo.mdb") Then
            sPath = "C:\SytemexData\"
            ' The auxiliary copy also overwrites and also has no Try, so a copy failure ends the
            ' routine before the list loop.
            My.Computer.FileSystem.CopyFile(sPath & "\_hojyo.mdb", customSaveFolder & "_hojyo.mdb", True)
            S_TEXTREC(strOutputFileName, Now & ",補助ファイル作成")

            '補助ファイル内データコンバート
            labelBackup.Text = "補助データ変換"
            Refresh()

            ' The auxiliary tables are filled only when both the copied _hojyo.mdb and
            ' SytemexHjy.ap exist. Otherwise the memo lookups in the layout passes have no
            ' open connection.
            If PF_FILEEXISTS(customMotoFolder & "SytemexHjy.ap") Then
                Try
                    ' The ACE OLEDB provider opens the copy in the save folder. This new
                    ' connection replaces the unopened one made at the declaration.
                    dbwInOut = New OleDb.OleDbConnection("PROVIDER=Microsoft.ACE.OLEDB.12.0;Data Source=" & customSaveFolder & "_hojyo.mdb")
                    dbwCmdInOut.Connection = dbwInOut
                    ' Opening through the command's Connection opens dbwInOut itself, since both
                    ' refer to the same object. From here on, the command stays bound to this
                    ' connection for the rest of the routine.
                    dbwCmdInOut.Connection.Open()

                    ' Each table in the copy is cleared before its insert, so the copy ends up
                    ' holding only what the source file has.
                    sSQL = "Delete * From SHFMemo"
                    ' Delete * From is the Access form of a statement that deletes every row of
                    ' the table.
                    dbwCmdInOut.CommandText = sSQL
                    dbwCmdInOut.ExecuteNonQuery()

                    '表示項目をコピー
                    sSQL = "INSERT INTO SHFMemo ( MEM_NO, MEM_TEXT, MEM_FILE ) " _
                                    & "SELECT HrSysMemo.MemID, HrSysMemo.MemText, HrSysMemo.MemImg " _
                                    & "FROM HrSysMemo IN '" & customMotoFolder & "SytemexHjy.ap' " _
                                    & "ORDER BY HrSysMemo.MemID;"
                    ' The IN clause names the source auxiliary file, so the rows are read straight
                    ' from it through this same connection, without a second connection to the
                    ' source.
                    dbwCmdInOut.CommandText = sSQL
                    ' MemID, MemText and MemImg become MEM_NO, MEM_TEXT and MEM_FILE, in MemID
                    ' order. The memo elements of both layout passes later look up MEM_FILE and
                    ' MEM_TEXT by MEM_NO.
                    dbwCmdInOut.ExecuteNonQuery()

                    ' The delete runs before the Try, so if both inserts fail, SHFDataList
                    ' stays empty.
                    sSQL = "Delete * From SHFDataList"
                    dbwCmdInOut.CommandText = sSQL
                    dbwCmdInOut.ExecuteNonQuery()

                    Try
                        '表示項目をコピー
                        sSQL = "INSERT INTO SHFDataList ( ListNo, ListNam, DSF_001, DSF_002, DSF_003, DSF_004, DSF_005, DSF_006, DSF_007, DSF_008, DSF_009, DSF_010, DSF_011, DSF_012, DSF_013, DSF_014, DSF_015, DSF_016, DSF_017, DSF_018, DSF_019, DSF_020, DSF_021, DSF_022, DSF_023, DSF_024, DSF_025, DSF_026, DSF_027, DSF_028, DSF_029, DSF_030 ) " _
                                        & "SELECT SanKNo, SanKNam, SanTxt01, SanTxt02, SanTxt03, SanTxt04, SanTxt05, SanTxt06, SanTxt07, SanTxt08, SanTxt09, SanTxt10, SanTxt11, SanTxt12, SanTxt13, SanTxt14, SanTxt15, SanTxt16, SanTxt17, SanTxt18, SanTxt19, SanTxt20, SanTxt21, SanTxt22, SanTxt23, SanTxt24, SanTxt25, SanTxt26, SanTxt27, SanTxt28, SanTxt29, SanTxt30 " _
                                        & "FROM Sansyo IN '" & customMotoFolder & "SytemexHjy.ap' " _
                                        & "ORDER BY Sansyo.SanKNo, Sansyo.SanTxt01;"
                        ' Sansyo's SanKNo and SanKNam become ListNo and ListNam. SanTxt01 to
                        ' SanTxt30 fill DSF_001 to DSF_030 in that order. Any failure of this
                        ' 30-column insert goes to the Catch below.
                        dbwCmdInOut.CommandText = sSQL
                        dbwCmdInOut.ExecuteNonQuery()
                    Catch ex As Exception
                        ' Only error number 5 retries with the first ten text columns. Any
                        ' other error is logged, and the drop-list copy below still runs. If
                        ' the retry itself fails, the outer Catch ends the auxiliary step
                        ' before the drop lists.
                        If Err.Number = 5 Then
                            'カラム不足の場合は10まで
                            '表示項目をコピー
                            sSQL = "INSERT INTO SHFDataList ( ListNo, ListNam, DSF_001, DSF_002, DSF_003, DSF_004, DSF_005, DSF_006, DSF_007, DSF_008, DSF_009, DSF_010 ) " _
                                        & "SELECT SanKNo, SanKNam, SanTxt01, SanTxt02, SanTxt03, SanTxt04, SanTxt05, SanTxt06, SanTxt07, SanTxt08, SanTxt09, SanTxt10 " _
                                        & "FROM Sansyo IN '" & customMotoFolder & "SytemexHjy.ap' " _
                                        & "ORDER BY Sansyo.SanKNo, Sansyo.SanTxt01;"
                            dbwCmdInOut.CommandText = sSQL
                            ' The shorter insert runs on the same emptied table. If it succeeds,
                            ' SHFDataList holds each row with only ListNo, ListNam and the first
                            ' ten text columns filled, and DSF_011 to DSF_030 get no value from
                            ' it.
                            dbwCmdInOut.ExecuteNonQuery()

                        Else
                            ' Err.Description carries the message of the exception just caught,
                            ' and sSQL still holds the 30-column statement that failed.
                            Me.S_TEXTREC(strOutputFileName, _
                                 Now & ",補助ファイル 参照データ変換エラー," & Err.Description & "," & sSQL)

                        End If
                    End Try

                    ' SHFDropList is emptied the same way, using the plain Delete From form,
                    ' before its rows are copied.
                    sSQL = "Delete From SHFDropList"
                    dbwCmdInOut.CommandText = sSQL
                    dbwCmdInOut.ExecuteNonQuery()

                    '表示項目をコピー
                    sSQL = "INSERT INTO SHFDropList ( ListNo, ListNam, DropNo, DropText ) " _
                                    & "SELECT SenKNo, SenKNam, SenNo, SenText " _
                                    & "FROM Sentaku IN '" & customMotoFolder & "SytemexHjy.ap' " _
                                    & "ORDER BY Sentaku.SenKNo, Sentaku.SenNo;"
                    ' Sentaku rows fill SHFDropList in list-number order, then choice-number
                    ' order. SenKNo goes to ListNo, SenKNam to ListNam, SenNo to DropNo and
                    ' SenText to DropText.
                    dbwCmdInOut.CommandText = sSQL
                    dbwCmdInOut.ExecuteNonQuery()

                    ' This line is written only when every statement in the step has run. A
                    ' 30-column insert that failed and was logged above does not stop it.
                    Me.S_TEXTREC(strOutputFileName, Now & ",補助データ変換終了")

                Catch ex As Exception
                    ' Any failure left in the step lands here: the open, a delete, the memo
                    ' insert, the ten-column retry or the drop-list copy. If the connection was
                    ' opened before the failure, it stays open, so the memo lookups in the layout
                    ' passes can still use it.
                    Me.S_TEXTREC(strOutputFileName, _
                                  Now & ",補助ファイル変換エラー," & Err.Description & "," & sSQL)

                End Try

            Else

                ' The copy exists in this case, but the source auxiliary file does not. The copied
                ' tables keep whatever rows they came with, and dbwCmdInOut still has no
                ' connection.
                Me.S_TEXTREC(strOutputFileName, _
                                 Now & ",補助ファイルが見つかりません")

            End If
        Else

            ' In this case there is no auxiliary copy in the save folder, so neither the copy nor
            ' the table fill has run.
            Me.S_TEXTREC(strOutputFileName, _
                             Now & ",補助ファイル作成エラー")

        End If

        ' The list loop reads the copy in the save folder, not the source list file.
        sListDat = customSaveFolder & "_MaskList.Ap"

        'テキストファイルのロード
        Dim enc As System.Text.Encoding = System.Text.Encoding.GetEncoding("shift_jis")
        'MaskData格納場所をチェック
        If PF_FILEEXISTS(My.Application.Info.DirectoryPath & "\楽送.mdb") Then
            ' sPath now holds the program folder, replacing the auxiliary folder set above.
            sPath = My.Application.Info.DirectoryPath
        Else
            ' Exit Sub returns at once, before the L1 label. On this path, neither the closing of
            ' the auxiliary connection nor Me.Close runs, and no history line records the stop.
            MsgBox("既定ファイルが取得できませんでした。" & vbCrLf & "コンバートを中止します。")
            Exit Sub
        End If

        ' The list is read as Shift_JIS text. A blank or unknown line points to a missing
        ' source file, which is logged and skipped.
        Dim aryData() As String = System.IO.File.ReadAllLines(sListDat, enc)

        ' sKiteiDat is the template that is copied over each destination before that list's tables
        ' are filled.
        sKiteiDat = sPath & "\楽送.mdb"
        sMotoDat = ""
        sSakiDat = ""
        iCnt = aryData.Length

        ' i runs over every line of the list file in order. A line's text is the base name used
        ' for the source file, the destination file and the printer-setting folder.
        For i = 0 To aryData.Length - 1
            ' The label counts from one, so the first of five lists shows 1/5.
            labelBackup.Text = aryData(i) & " データ変換(" & CStr(i + 1) & "/" & aryData.Length & ")"
            Refresh()
            ' customMotoFolder is joined to the name as given, so it, too, must end with a
            ' separator.
            sMotoDat = customMotoFolder & aryData(i) & ".mdb"
            ' Source and destination use the same base name in their two folders.
            sSakiDat = customSaveFolder & aryData(i) & ".mdb"

            'ファイルがあるか
            If Not PF_FILEEXISTS(sMotoDat) Then
                ' The log line for a missing source does not name the list, and the loop moves to
                ' the next line of the list file.
                S_TEXTREC(strOutputFileName, Now & ",リストにあるデータが変換元フォルダに存在しません。,Err")
                Continue For
            End If

            ' This empties this list's printer-setting folder. Directory.GetFiles is not
            ' recursive, so subfolders and their files stay.
            If PF_FOLDEREXISTS(customSaveFolder & "_PrinterSetting\" & aryData(i)) Then
                ' Only the files directly in the folder are deleted. The folder itself stays.
                Dim filesP() As String = System.IO.Directory.GetFiles(customSaveFolder & "_PrinterSetting\" & aryData(i)) ' パスを指定

                Dim afile As String

                For Each afile In filesP
                    ' A file that cannot be deleted raises out of the routine, because no Try
                    ' surrounds this loop.
                    System.IO.File.Delete(afile) ' ファイルを削除
                Next afile
            End If

            'システム設定データのコピー
            labelFileName.Text = "システム設定変換"
            ' labelFileName shows the stage within the current list, below the list-level progress
            ' shown in labelBackup.
            labelFileName.Refresh()

            ' The template overwrites the destination, so each converted list starts from the
            ' template's tables and rows. A file from an earlier run of the same list is
            ' replaced.
            My.Computer.FileSystem.CopyFile(sKiteiDat, sSakiDat, True)

            'システム設定データのバージョンをチェック
            dbd = New OleDb.OleDbConnection("PROVIDER=Microsoft.ACE.OLEDB.12.0;Data Source=" & sMotoDat)

            Try
                sSQL = "Select VerNo From HrSystem"
                ' dbdCmd is pointed at the new source connection before it runs, since it still
                ' refers to the previous list's connection.
                dbdCmd.Connection = dbd
                ' This is the first open of the source file. A file the provider cannot open
                ' throws here and is handled the same way as a missing version.
                dbd.Open()
                dbdCmd.CommandText = sSQL
                ' This compares strings, not numbers, one character at a time. So "2.1" passes
                ' the check, and "10.0" counts as older than "2.011". If HrSystem has no row,
                ' ExecuteScalar returns Nothing, ToString throws, and the Catch below ends the
                ' conversion.
                If "2.011" > dbdCmd.ExecuteScalar().ToString() Then
                    MsgBox(sMotoDat & "が最新バージョンになっていません。" & vbCrLf _
                           & "最新バージョンにしてからコンバートを行ってください。", vbOKOnly, "楽送")
                    ' GoTo L1 leaves the list loop entirely. Later lists and the
                    ' outside-reference pass are skipped, the open connections are closed
                    ' at L1, and the form closes.
                    GoTo L1
                End If
            Catch ex As Exception
                MsgBox(sMotoDat & "のバージョン情報が取得できません。" & vbCrLf _
                          & "コンバート作業を中断します。", vbOKOnly, "楽送")
                ' A failure to read the version, including a file that will not open, takes the
                ' same exit as an old version: the remaining lists are not converted, and the
                ' outside references of the lists already converted are not resolved.
                GoTo L1
            End Try

            ' dbw opens the new file. dbd stays open on the source, which HrSysInOut and the
            ' layout element tables below read directly.
            dbw = New OleDb.OleDbConnection("PROVIDER=Microsoft.ACE.OLEDB.12.0;Data Source=" & sSakiDat)
            ' dbwCmd is moved from the previous list's disposed connection to the new one. Every
            ' statement on the destination below uses it.
            dbwCmd.Connection = dbw
            dbwCmd.Connection.Open()

            Try
                ' The template's own SSSetting rows are removed first, so the settings table ends
                ' up holding only the rows of the source's HrSystem.
                sSQL = "Delete * From SSSetting"
                dbwCmd.CommandText = sSQL
                dbwCmd.ExecuteNonQuery()

                'システム設定テーブルデータをコピー
                sSQL = "INSERT INTO SSSetting ( DataName, DATANO_COUNT, WORKNO_COUNT, LAYOUT_FIELD, PRINT_FIELD, DA_NO_FIELD, VERSION_INFO, DA_CD_FIELD, DBLTABLE_LINE, DBL_DSPY, DBL_DSPX, CONNECT_COUNT, FIND_SET, SORT_SET ) " _
                & "SELECT DataName, DataNo, PublNo, Repname, PrintCnt, NnsNo, 0, NNsCD, SubMaskLin, SubMaskTate*10 AS Tate, SubMaskYoko*10 AS YOKO, wExeCount, findDaCk, hSortSet " _
                & "FROM HrSystem In '" & sMotoDat & "';"
                ' Source columns map by position. DataNo goes to DATANO_COUNT, PublNo to
                ' WORKNO_COUNT, Repname to LAYOUT_FIELD, PrintCnt to PRINT_FIELD, NnsNo to
                ' DA_NO_FIELD, NNsCD to DA_CD_FIELD and SubMaskLin to DBLTABLE_LINE. VERSION_INFO
                ' is set to 0, and the two SubMask sizes are multiplied by 10, so a SubMaskTate of
                ' 3 gives DBL_DSPY 30.
                dbwCmd.CommandText = sSQL
                dbwCmd.ExecuteNonQuery()
            Catch ex As Exception
                ' On failure, both connections are released and the list is skipped. The
                ' destination stays a plain copy of the template.
                dbw.Close()
                dbw.Dispose()
                If Not dbd.State = ConnectionState.Closed Then
                    dbd.Close()
                End If
                dbd.Dispose()
                ' The destination file stays in the save folder, so the final pass still opens it
                ' to resolve its outside references.
                S_TEXTREC(strOutputFileName, Now & "," & aryData(i) & ",システム設定データが取得できません。,Err")
                Continue For
            End Try

            ' Field references become "F" plus three digits read from the sixth character on,
            ' so "DataF12" gives "F012". These updates sit outside any Try, so a value that is
            ' not numeric from the sixth character stops the whole routine.
            sSQL = "Update SSSetting Set LAYOUT_FIELD = 'F' & Format(Cint(Mid([LAYOUT_FIELD],6)),'000') Where LAYOUT_FIELD Is Not Null"
            dbwCmd.CommandText = sSQL
            dbwCmd.ExecuteNonQuery()
            sSQL = "Update SSSetting Set PRINT_FIELD = 'F' & Format(Cint(Mid([PRINT_FIELD],6)),'000') Where PRINT_FIELD Is Not Null"
            dbwCmd.CommandText = sSQL
            dbwCmd.ExecuteNonQuery()
            sSQL = "Update SSSetting Set DA_NO_FIELD = 'F' & Format(Cint(Mid([DA_NO_FIELD],6)),'000') Where DA_NO_FIELD Is Not Null"
            dbwCmd.CommandText = sSQL
            dbwCmd.ExecuteNonQuery()
            ' This one keeps the first character and reads the number from the seventh, so
            ' "xDataF5" gives "xF005".
            sSQL = "Update SSSetting Set DA_CD_FIELD = Left([DA_CD_FIELD],1) & 'F' & Format(Cint(Mid([DA_CD_FIELD],7)),'000') Where DA_CD_FIELD Is Not Null"
            dbwCmd.CommandText = sSQL
            dbwCmd.ExecuteNonQuery()
            ' Null numeric settings become 0.
            sSQL = "Update SSSetting Set DBLTABLE_LINE = 0 Where DBLTABLE_LINE Is Null"
            dbwCmd.CommandText = sSQL
            dbwCmd.ExecuteNonQuery()
            sSQL = "Update SSSetting Set DBL_DSPY = 0 Where DBL_DSPY Is Null"
            dbwCmd.CommandText = sSQL
            dbwCmd.ExecuteNonQuery()
            sSQL = "Update SSSetting Set DBL_DSPX = 0 Where DBL_DSPX Is Null"
            dbwCmd.CommandText = sSQL
            dbwCmd.ExecuteNonQuery()
            sSQL = "Update SSSetting Set FIND_SET = 0 Where FIND_SET Is Null"
            dbwCmd.CommandText = sSQL
            dbwCmd.ExecuteNonQuery()
            ' By the time this is logged, the field-reference rewrites and the null defaults have
            ' all run on SSSetting.
            S_TEXTREC(strOutputFileName, Now & "," & aryData(i) & ",システム設定データ変換終了")

            '外部参照データの作成
            sSQL = "INSERT INTO SMOutsideData ( OutsideNo, OutsideName ) " _
                & "SELECT 1 as Cod, hSubMask1 FROM HrSystem In '" & sMotoDat & "' Where hSubMask1 Is Not Null;"
            ' Each of hSubMask1 to hSubMask3 that is not null adds one SMOutsideData row, numbered
            ' 1, 2 or 3, holding the raw name. The final pass later splits that name into its
            ' first character and the rest. None of the three inserts is in a Try, so a failure
            ' here ends the routine.
            dbwCmd.CommandText = sSQL
            dbwCmd.ExecuteNonQuery()
            sSQL = "INSERT INTO SMOutsideData ( OutsideNo, OutsideName ) " _
                & "SELECT 2 as Cod, hSubMask2 FROM HrSystem In '" & sMotoDat & "' Where hSubMask2 Is Not Null;"
            dbwCmd.CommandText = sSQL
            dbwCmd.ExecuteNonQuery()
            sSQL = "INSERT INTO SMOutsideData ( OutsideNo, OutsideName ) " _
                & "SELECT 3 as Cod, hSubMask3 FROM HrSystem In '" & sMotoDat & "' Where hSubMask3 Is Not Null;"
            dbwCmd.CommandText = sSQL
            dbwCmd.ExecuteNonQuery()


            '項目設定データのコピー
            labelFileName.Text = "項目設定変換"
            labelFileName.Refresh()

            Try
                ' Fields keep their numbers: HrFieldNo becomes F_No, HrFieldFormat becomes
                ' F_InputMask and HrFieldAble becomes F_Setting. The rows are appended in field
                ' order to whatever SMMask rows the template already holds.
                sSQL = "INSERT INTO SMMask ( F_No, F_Name, F_Type, F_Leng, F_Ime, F_Def, F_InputMask, F_Setting, F_Section, F_Find, F_Dnp ) " _
                    & "SELECT HrFieldNo, HrFieldName, HrFieldType, HrFieldLeng, HrFieldIme, HrFieldDef, HrFieldFormat, HrFieldAble, HrFieldSection, HrFieldFind, HrFieldDnp " _
                    & "FROM HrSysMask In '" & sMotoDat & "' ORDER BY HrFieldNo;"
                dbwCmd.CommandText = sSQL
                dbwCmd.ExecuteNonQuery()

                ' This turns the half-width spelling of the memo-image type into the
                ' full-width one. The F_Type checks below compare only against the full-width
                ' text, so this update has to run before SMMask is read back.
                sSQL = "UPDATE SMMask SET SMMask.F_Type = 'メモ画像' WHERE (((SMMask.F_Type) = 'ﾒﾓ画像'));"
                dbwCmd.CommandText = sSQL
                dbwCmd.ExecuteNonQuery()

            Catch ex As Exception
                ' This is the same cleanup as above. The destination keeps the system settings
                ' already written.
                dbwCmd.Connection.Close()
                dbw.Dispose()
                If Not dbd.State = ConnectionState.Closed Then
                    dbd.Close()
                End If
                dbd.Dispose()
                ' Both connections are released before this line, so the next list starts with new
                ' ones.
                S_TEXTREC(strOutputFileName, Now & "," & aryData(i) & ",マスクデータが取得できません。,Err")
                Continue For
            End Try

            ' These three arrays run in parallel for the memo-image fields: the column name, the
            ' field number and the F_Leng share one index. The data-table passes use MemArr and
            ' MemArrLen for the column rewrites, and the layout passes use MemArrNo to tell
            ' memo-image items from other fields.
            Dim iMcnt As Integer
            Dim MemArr() As String
            Dim MemArrNo() As Integer
            Dim MemArrLen() As Integer

            iMcnt = 0
            sSQL = "Select * From SMMask  ORDER BY F_No"
            ' SMMask is read after the type normalisation, so the checks below see the
            ' full-width names.
            dbwAdpInOut = New OleDb.OleDbDataAdapter(sSQL, dbw)
            dbwTblInOut = New DataTable()
            ' The fill reads every SMMask row in F_No order, including any rows the template held.
            dbwAdpInOut.Fill(dbwTblInOut)

            ' This second pass over the fields counts memo-image fields and rewrites F_Setting
            ' in place. Nothing in this loop sits inside a Try, so a setting that CInt cannot
            ' parse, or a Mid with a negative length, raises out of the whole routine.
            For YYCnt = 0 To dbwTblInOut.Rows.Count - 1
                ' The first pass only counts, so the arrays can be sized before the second pass
                ' fills them.
                If (("メモ画像" = dbwTblInOut.Rows(YYCnt).Item("F_Type").ToString())) Then
                    iMcnt = iMcnt + 1
                End If

                '繰返し設定の設定内容を変換
                Select Case Strings.Left(dbwTblInOut.Rows(YYCnt).Item("F_Setting").ToString(), 2)
                    Case "フリ"
                        sFdItem = dbwTblInOut.Rows(YYCnt).Item("F_Setting").ToString()
                        ' The text after the fourth character is read as a number: "フリカナ7"
                        ' becomes "フリカナ007".
                        sFdItem = "フリカナ" & Format(CInt(Mid(sFdItem, 5)), "000")
                        ' Each rewrite updates the database row by F_No at once. The in-memory
                        ' copy keeps the old text, which is not read again once the loop has
                        ' passed that row.
                        sSQL = "UPDATE SMMask SET SMMask.F_Setting = '" & sFdItem _
                            & "' WHERE SMMask.F_No = " & dbwTblInOut.Rows(YYCnt).Item("F_No").ToString()
                        dbwCmd.CommandText = sSQL
                        dbwCmd.ExecuteNonQuery()
                    Case "郵便"
                        sFdItem = dbwTblInOut.Rows(YYCnt).Item("F_Setting").ToString()
                        ' The two digits after the fourth character are widened to three, and
                        ' the rest is kept: "郵便番号12abc" becomes "郵便番号012abc".
                        sFdItem = "郵便番号" & Format(CInt(Mid(sFdItem, 5, 2)), "000") & Mid(sFdItem, 7)
                        ' Exactly two characters are read after the prefix. If a single digit is
                        ' followed by more text, both characters go to CInt, which fails outside
                        ' any Try and ends the routine.
                        sSQL = "UPDATE SMMask SET SMMask.F_Setting = '" & sFdItem _
                            & "' WHERE SMMask.F_No = " & dbwTblInOut.Rows(YYCnt).Item("F_No").ToString()
                        dbwCmd.CommandText = sSQL
                        dbwCmd.ExecuteNonQuery()
                    Case "住所"
                        sFdItem = dbwTblInOut.Rows(YYCnt).Item("F_Setting").ToString()
                        ' The number starts at the third character: "住所5" becomes "住所005".
                        sFdItem = "住所" & Format(CInt(Mid(sFdItem, 3)), "000")
                        sSQL = "UPDATE SMMask SET SMMask.F_Setting = '" & sFdItem _
                            & "' WHERE SMMask.F_No = " & dbwTblInOut.Rows(YYCnt).Item("F_No").ToString()
                        dbwCmd.CommandText = sSQL
                        dbwCmd.ExecuteNonQuery()
                    ' The prefix matched here is in half-width katakana, and so is the prefix
                    ' written back.
                    Case "ｶｽ"
                        ' Four characters are skipped, then each two-digit pair is widened to
                        ' three: "ｶｽﾀﾏ0102" becomes "ｶｽﾀﾏ001002". An odd trailing digit is
                        ' read alone, because Left takes whatever remains.
                        sFdWork = Mid(dbwTblInOut.Rows(YYCnt).Item("F_Setting").ToString(), 5)
                        sFdItem = ""
                        ' An empty remainder leaves the loop at once, so a setting made of the
                        ' bare prefix is written back with nothing after it.
                        Do Until sFdWork = ""
                            sFdItem = sFdItem & Format(CInt(Strings.Left(sFdWork, 2)), "000")
                            sFdWork = Mid(sFdWork, 3)
                        Loop
                        sFdItem = "ｶｽﾀﾏ" & sFdItem
                        sSQL = "UPDATE SMMask SET SMMask.F_Setting = '" & sFdItem _
                            & "' WHERE SMMask.F_No = " & dbwTblInOut.Rows(YYCnt).Item("F_No").ToString()
                        dbwCmd.CommandText = sSQL
                        dbwCmd.ExecuteNonQuery()
                    Case "選択"
                        sFdItem = dbwTblInOut.Rows(YYCnt).Item("F_Setting").ToString()
                        ' Same rule as 住所: "選択3" becomes "選択003".
                        sFdItem = "選択" & Format(CInt(Mid(sFdItem, 3)), "000")
                        sSQL = "UPDATE SMMask SET SMMask.F_Setting = '" & sFdItem _
                            & "' WHERE SMMask.F_No = " & dbwTblInOut.Rows(YYCnt).Item("F_No").ToString()
                        dbwCmd.CommandText = sSQL
                        dbwCmd.ExecuteNonQuery()
                    Case "参照"
                        sFdWork = Mid(dbwTblInOut.Rows(YYCnt).Item("F_Setting").ToString(), 3)
                        ' "参照", "荷参", "外参" and "外部" settings share one layout. After the
                        ' two-character prefix come one kept character and a two-digit number,
                        ' then "W", digit pairs, "I" and more digit pairs. For
                        ' "参照A05W0102I0304" this builds "00A005W". The pairs 01 and 02 times
                        ' 38 give "038076", then come "I" and "003004", so the result is
                        ' "参照00A005W038076I003004". A pair of 27 or more gives 1026 and up,
                        ' which Format writes with four digits. Both "W" and "I" must be
                        ' present: with no "I", InStr returns 0, the Mid length goes negative
                        ' and Mid throws.
                        sFdItem = "00" & Strings.Left(sFdWork, 1) & Format(CInt(Mid(sFdWork, 2, 2)), "000") & "W"
                        sFdWork = Mid(dbwTblInOut.Rows(YYCnt).Item("F_Setting").ToString(), _
                                      InStr(dbwTblInOut.Rows(YYCnt).Item("F_Setting").ToString(), "W") + 1, _
                                      InStr(dbwTblInOut.Rows(YYCnt).Item("F_Setting").ToString(), "I") - InStr(dbwTblInOut.Rows(YYCnt).Item("F_Setting").ToString(), "W") - 1)
                        Do Until sFdWork = ""
                            ' Each pair is read as a number and multiplied by 38 before padding,
                            ' so 01 gives 038 and 10 gives 380.
                            sFdItem = sFdItem & Format(CInt(Strings.Left(sFdWork, 2)) * 38, "000")
                            sFdWork = Mid(sFdWork, 3)
                        Loop
                        sFdWork = Mid(dbwTblInOut.Rows(YYCnt).Item("F_Setting").ToString(), _
                                      InStr(dbwTblInOut.Rows(YYCnt).Item("F_Setting").ToString(), "I") + 1)
                        sFdItem = sFdItem & "I"
                        Do Until sFdWork = ""
                            sFdItem = sFdItem & Format(CInt(Strings.Left(sFdWork, 2)), "000")
                            sFdWork = Mid(sFdWork, 3)
                        Loop
                        sFdItem = "参照" & sFdItem
                        sSQL = "UPDATE SMMask SET SMMask.F_Setting = '" & sFdItem _
                            & "' WHERE SMMask.F_No = " & dbwTblInOut.Rows(YYCnt).Item("F_No").ToString()
                        dbwCmd.CommandText = sSQL
                        dbwCmd.ExecuteNonQuery()
                    ' This branch repeats the 参照 steps and writes back its own prefix. Any change
                    ' to the rule has to be made in all four branches.
                    Case "荷参"
                        sFdWork = Mid(dbwTblInOut.Rows(YYCnt).Item("F_Setting").ToString(), 3)
                        sFdItem = "00" & Strings.Left(sFdWork, 1) & Format(CInt(Mid(sFdWork, 2, 2)), "000") & "W"
                        sFdWork = Mid(dbwTblInOut.Rows(YYCnt).Item("F_Setting").ToString(), _
                                      InStr(dbwTblInOut.Rows(YYCnt).Item("F_Setting").ToString(), "W") + 1, _
                                      InStr(dbwTblInOut.Rows(YYCnt).Item("F_Setting").ToString(), "I") - InStr(dbwTblInOut.Rows(YYCnt).Item("F_Setting").ToString(), "W") - 1)
                        Do Until sFdWork = ""
                            sFdItem = sFdItem & Format(CInt(Strings.Left(sFdWork, 2)) * 38, "000")
                            sFdWork = Mid(sFdWork, 3)
                        Loop
                        sFdWork = Mid(dbwTblInOut.Rows(YYCnt).Item("F_Setting").ToString(), _
                                      InStr(dbwTblInOut.Rows(YYCnt).Item("F_Setting").ToString(), "I") + 1)
                        sFdItem = sFdItem & "I"
                        Do Until sFdWork = ""
                            sFdItem = sFdItem & Format(CInt(Strings.Left(sFdWork, 2)), "000")
                            sFdWork = Mid(sFdWork, 3)
                        Loop
                        sFdItem = "荷参" & sFdItem
                        sSQL = "UPDATE SMMask SET SMMask.F_Setting = '" & sFdItem _
                            & "' WHERE SMMask.F_No = " & dbwTblInOut.Rows(YYCnt).Item("F_No").ToString()
                        dbwCmd.CommandText = sSQL
                        dbwCmd.ExecuteNonQuery()
                    Case "外参"
                        sFdWork = Mid(dbwTblInOut.Rows(YYCnt).Item("F_Setting").ToString(), 3)
                        sFdItem = "00" & Strings.Left(sFdWork, 1) & Format(CInt(Mid(sFdWork, 2, 2)), "000") & "W"
                        sFdWork = Mid(dbwTblInOut.Rows(YYCnt).Item("F_Setting").ToString(), _
                                      InStr(dbwTblInOut.Rows(YYCnt).Item("F_Setting").ToString(), "W") + 1, _
                                      InStr(dbwTblInOut.Rows(YYCnt).Item("F_Setting").ToString(), "I") - InStr(dbwTblInOut.Rows(YYCnt).Item("F_Setting").ToString(), "W") - 1)
                        Do Until sFdWork = ""
                            sFdItem = sFdItem & Format(CInt(Strings.Left(sFdWork, 2)) * 38, "000")
                            sFdWork = Mid(sFdWork, 3)
                        Loop
                        sFdWork = Mid(dbwTblInOut.Rows(YYCnt).Item("F_Setting").ToString(), _
                                      InStr(dbwTblInOut.Rows(YYCnt).Item("F_Setting").ToString(), "I") + 1)
                        sFdItem = sFdItem & "I"
                        Do Until sFdWork = ""
                            sFdItem = sFdItem & Format(CInt(Strings.Left(sFdWork, 2)), "000")
                            sFdWork = Mid(sFdWork, 3)
                        Loop
                        ' The prefix written back is the one that was matched, so each kind of
                        ' reference keeps its own name.
                        sFdItem = "外参" & sFdItem
                        sSQL = "UPDATE SMMask SET SMMask.F_Setting = '" & sFdItem _
                            & "' WHERE SMMask.F_No = " & dbwTblInOut.Rows(YYCnt).Item("F_No").ToString()
                        dbwCmd.CommandText = sSQL
                        dbwCmd.ExecuteNonQuery()
                    Case "外部"
                        sFdWork = Mid(dbwTblInOut.Rows(YYCnt).Item("F_Setting").ToString(), 3)
                        sFdItem = "00" & Strings.Left(sFdWork, 1) & Format(CInt(Mid(sFdWork, 2, 2)), "000") & "W"
                        sFdWork = Mid(dbwTblInOut.Rows(YYCnt).Item("F_Setting").ToString(), _
                                      InStr(dbwTblInOut.Rows(YYCnt).Item("F_Setting").ToString(), "W") + 1, _
                                      InStr(dbwTblInOut.Rows(YYCnt).Item("F_Setting").ToString(), "I") - InStr(dbwTblInOut.Rows(YYCnt).Item("F_Setting").ToString(), "W") - 1)
                        Do Until sFdWork = ""
                            sFdItem = sFdItem & Format(CInt(Strings.Left(sFdWork, 2)) * 38, "000")
                            sFdWork = Mid(sFdWork, 3)
                        Loop
                        sFdWork = Mid(dbwTblInOut.Rows(YYCnt).Item("F_Setting").ToString(), _
                                      InStr(dbwTblInOut.Rows(YYCnt).Item("F_Setting").ToString(), "I") + 1)
                        sFdItem = sFdItem & "I"
                        Do Until sFdWork = ""
                            sFdItem = sFdItem & Format(CInt(Strings.Left(sFdWork, 2)), "000")
                            sFdWork = Mid(sFdWork, 3)
                        Loop
                        sFdItem = "外部" & sFdItem
                        sSQL = "UPDATE SMMask SET SMMask.F_Setting = '" & sFdItem _
                            & "' WHERE SMMask.F_No = " & dbwTblInOut.Rows(YYCnt).Item("F_No").ToString()
                        dbwCmd.CommandText = sSQL
                        dbwCmd.ExecuteNonQuery()
                End Select
            Next

            ' With no memo-image fields, iMcnt is 0. ReDim to upper bound -1 then gives empty
            ' arrays, and every later loop over MemArr runs zero times.
            ReDim MemArr(iMcnt - 1)
            ReDim MemArrNo(iMcnt - 1)
            ReDim MemArrLen(iMcnt - 1)
            ' The counter is reset so that the second pass can use it as the next free index into
            ' the three arrays.
            iMcnt = 0

            For YYCnt = 0 To dbwTblInOut.Rows.Count - 1
                If (("メモ画像" = dbwTblInOut.Rows(YYCnt).Item("F_Type").ToString())) Then
                    ' MemArr holds the new column name ("F" plus three digits). Later UPDATEs
                    ' use it to name the column, and InStr uses it to test whether the column
                    ' exists in a given table.
                    MemArr(iMcnt) = "F" + Format(CInt(dbwTblInOut.Rows(YYCnt).Item("F_No").ToString()), "000")
                    ' DirectCast only unboxes an exact Integer, so F_No must come back from
                    ' the provider as a 32-bit integer column. Any other numeric type throws
                    ' here.
                    MemArrNo(iMcnt) = DirectCast(dbwTblInOut.Rows(YYCnt).Item("F_No"), Integer)
                    ' F_Leng goes through CInt, so a memo-image field with an empty length stops
                    ' the routine here.
                    MemArrLen(iMcnt) = CInt(dbwTblInOut.Rows(YYCnt).Item("F_Leng").ToString())
                    iMcnt = iMcnt + 1
                End If
            Next
            ' When this is logged, the F_Setting rewrites are already in the database and the memo
            ' arrays are filled.
            S_TEXTREC(strOutputFileName, Now & "," & aryData(i) & ",マスクデータ変換終了")


            'マスクリストのデータテーブル作成

            labelFileName.Text = "データテーブル変換"
            labelFileName.Refresh()

            ' F_Dnp separates single-row fields, built here, from multi-line fields, which go
            ' to the *Lines tables below.
            sSQL = "Select * From SMMask Where F_Dnp=False ORDER BY F_No"
            dbwAdpInOut = New OleDb.OleDbDataAdapter(sSQL, dbw)
            dbwTblInOut = New DataTable()
            ' This pass reads only the fields whose F_Dnp is False.
            dbwAdpInOut.Fill(dbwTblInOut)

            ' The three lists are emptied because the multi-line pass further down builds them
            ' again from the same variables.
            sTmp = ""
            DataFN = ""
            sFdList = ""

            For YYCnt = 0 To dbwTblInOut.Rows.Count - 1

                '項目名称
                sFdList = sFdList & ",F" & Format(CInt(dbwTblInOut.Rows(YYCnt).Item("F_No").ToString()), "000") & " "
                DataFN = DataFN & ",DataF" & dbwTblInOut.Rows(YYCnt).Item("F_No").ToString() & " "
                sTmp = sTmp & ",F" & Format(CInt(dbwTblInOut.Rows(YYCnt).Item("F_No").ToString()), "000") & " "

                ' The type text picks the column type. Anything not listed becomes NVARCHAR of
                ' F_Leng, so F_Leng has to be a number for those fields or CREATE TABLE fails.
                Select Case dbwTblInOut.Rows(YYCnt).Item("F_Type").ToString()
                    Case "数値"
                        sTmp = sTmp & "FLOAT NULL"
                    Case "チェック"
                        sTmp = sTmp & "BIT DEFAULT 0"
                    Case "日付", "日時"
                        sTmp = sTmp & "DATETIME NULL"
                    Case "メモ"
                        sTmp = sTmp & "NTEXT NULL"
                    Case Else
                        sTmp = sTmp & "NVARCHAR(" & dbwTblInOut.Rows(YYCnt).Item("F_Leng").ToString() & ") NULL"
                End Select
            Next

            ' DROP fails when the table is absent, and the empty Catch lets the CREATE below
            ' run in both cases.
            Try
                '過去にあった場合は削除
                sSQL = "Drop Table DMData"
                dbwCmd.CommandText = sSQL
                dbwCmd.ExecuteNonQuery()
            Catch ex As Exception

            End Try

            'テーブル作成
            sSQL = "CREATE TABLE DMData (AutoNo INTEGER IDENTITY(1,1) PRIMARY KEY,D_No INTEGER" _
                        & sTmp & ")"
            ' With no single-row fields, sTmp is empty, and the table gets only AutoNo and D_No.
            dbwCmd.CommandText = sSQL
            dbwCmd.ExecuteNonQuery()

            ' Each later table names its indexes after their columns in the same way.
            sSQL = "CREATE INDEX D_No ON DMData (D_No)"
            dbwCmd.CommandText = sSQL
            dbwCmd.ExecuteNonQuery()

            ' Rows are appended in DataNo order, with each DataF# source column going to its
            ' padded F### column.
            sSQL = "INSERT INTO DMData (D_No" & sFdList & ") Select DataNo" & DataFN & " From MstData In '" & sMotoDat _
                     & "' ORDER BY DataNo"
            ' MstData must have a DataF column for every single-row field. Otherwise this insert,
            ' which is outside any Try, ends the routine.
            dbwCmd.CommandText = sSQL
            dbwCmd.ExecuteNonQuery()

            For ii = 0 To MemArr.Length - 1
                ' InStr looks for the name anywhere in the column list. That is how a memo-image
                ' field kept in the line tables is skipped here.
                If 0 < InStr(sFdList, MemArr(ii)) Then
                    ' Only values shaped as three characters then a colon are rewritten.
                    ' "012:abc" becomes "00012:abc", cut to the field's F_Leng. The InStr test
                    ' skips memo-image fields that are not columns of this table.
                    sSQL = "UPDATE DMData SET " + MemArr(ii) + " = Left(Format(CInt(Left([" + MemArr(ii) + "],3)),'00000') & Mid([" + MemArr(ii) + "],4)," + CStr(MemArrLen(ii)) + ") WHERE " + MemArr(ii) + " Like '___:%'"
                    ' Like '___:%' matches values whose first four characters are any three
                    ' characters then a colon. Left(...,3) then goes through CInt inside the
                    ' database, so those three characters must be digits. With F_Leng 6, "012:abc"
                    ' becomes "00012:" after the cut.
                    dbwCmd.CommandText = sSQL
                    dbwCmd.ExecuteNonQuery()
                End If
            Next

            ' DHData adds Print_Date, which defaults to the insert time, and W_No, filled from
            ' PublNo.
            Try
                '過去にあった場合は削除
                sSQL = "Drop Table DHData"
                dbwCmd.CommandText = sSQL
                dbwCmd.ExecuteNonQuery()
            Catch ex As Exception

            End Try

            'テーブル作成 
            sSQL = "CREATE TABLE DHData (AutoNo INTEGER IDENTITY(1,1) PRIMARY KEY,Print_Date DATETIME Null DEFAULT Now(),W_No INTEGER,D_No INTEGER" _
                        & sTmp & ")"
            dbwCmd.CommandText = sSQL
            dbwCmd.ExecuteNonQuery()

            sSQL = "CREATE INDEX Print_Date ON DHData (Print_Date)"
            dbwCmd.CommandText = sSQL
            dbwCmd.ExecuteNonQuery()

            sSQL = "CREATE INDEX W_No ON DHData (W_No)"
            dbwCmd.CommandText = sSQL
            dbwCmd.ExecuteNonQuery()

            sSQL = "CREATE INDEX D_No ON DHData (D_No)"
            dbwCmd.CommandText = sSQL
            dbwCmd.ExecuteNonQuery()

            ' NifData rows are copied in PublNo order, with PublNo going to W_No and DataNo to
            ' D_No. NifData needs the same DataF columns as MstData, and this insert has no Try
            ' either.
            sSQL = "INSERT INTO DHData (W_No,D_No" & sFdList & ") Select PublNo,DataNo" & DataFN & " From NifData In '" & sMotoDat _
                     & "' ORDER BY PublNo"
            dbwCmd.CommandText = sSQL
            dbwCmd.ExecuteNonQuery()

            For ii = 0 To MemArr.Length - 1
                If 0 < InStr(sFdList, MemArr(ii)) Then
                    ' This is the same three-characters-and-colon rewrite as for DMData.
                    sSQL = "UPDATE DHData SET " + MemArr(ii) + " = Left(Format(CInt(Left([" + MemArr(ii) + "],3)),'00000') & Mid([" + MemArr(ii) + "],4)," + CStr(MemArrLen(ii)) + ") WHERE " + MemArr(ii) + " Like '___:%'"
                    dbwCmd.CommandText = sSQL
                    dbwCmd.ExecuteNonQuery()
                End If
            Next

            ' DWData and DRData get the shared columns but receive no rows here.
            Try
                '過去にあった場合は削除
                sSQL = "Drop Table DWData"
                ' Each table follows the same pattern: drop any existing copy and ignore the
                ' failure, then create the table from the shared column list.
                dbwCmd.CommandText = sSQL
                dbwCmd.ExecuteNonQuery()
            Catch ex As Exception

            End Try

            'テーブル作成
            sSQL = "CREATE TABLE DWData (AutoNo INTEGER IDENTITY(1,1) PRIMARY KEY,W_No INTEGER,D_No INTEGER" _
                        & sTmp & ")"
            ' The conversion leaves DWData empty.
            dbwCmd.CommandText = sSQL
            dbwCmd.ExecuteNonQuery()

            sSQL = "CREATE INDEX W_No ON DWData (W_No)"
            dbwCmd.CommandText = sSQL
            dbwCmd.ExecuteNonQuery()

            sSQL = "CREATE INDEX D_No ON DWData (D_No)"
            dbwCmd.CommandText = sSQL
            dbwCmd.ExecuteNonQuery()

            Try
                '過去にあった場合は削除
                sSQL = "Drop Table DRData"
                dbwCmd.CommandText = sSQL
                dbwCmd.ExecuteNonQuery()
            Catch ex As Exception

            End Try

            'テーブル作成
            sSQL = "CREATE TABLE DRData (AutoNo INTEGER IDENTITY(1,1) PRIMARY KEY,W_No INTEGER,D_No INTEGER" _
                        & sTmp & ")"
            dbwCmd.CommandText = sSQL
            dbwCmd.ExecuteNonQuery()

            sSQL = "CREATE INDEX W_No ON DRData (W_No)"
            dbwCmd.CommandText = sSQL
            dbwCmd.ExecuteNonQuery()

            sSQL = "CREATE INDEX D_No ON DRData (D_No)"
            dbwCmd.CommandText = sSQL
            dbwCmd.ExecuteNonQuery()

            ' DYData and DigitData add update-tracking columns after the shared ones and start
            ' empty.
            Try
                '過去にあった場合は削除
                sSQL = "Drop Table DYData"
                dbwCmd.CommandText = sSQL
                dbwCmd.ExecuteNonQuery()
            Catch ex As Exception

            End Try

            'テーブル作成
            sSQL = "CREATE TABLE DYData (AutoNo INTEGER IDENTITY(1,1) PRIMARY KEY,D_No INTEGER" _
                        & sTmp & ",Update_Date DATETIME NULL,Update_Text NVARCHAR(100) NULL,Set_Date DATETIME NULL,Update_Check BIT DEFAULT 0)"
            ' The four tracking columns come after the shared field columns, so the field columns
            ' are in the same order in every table.
            dbwCmd.CommandText = sSQL
            dbwCmd.ExecuteNonQuery()

            sSQL = "CREATE INDEX D_No ON DYData (D_No)"
            dbwCmd.CommandText = sSQL
            dbwCmd.ExecuteNonQuery()

            Try
                '過去にあった場合は削除
                sSQL = "Drop Table DigitData"
                dbwCmd.CommandText = sSQL
                dbwCmd.ExecuteNonQuery()
            Catch ex As Exception

            End Try

            'テーブル作成
            sSQL = "CREATE TABLE DigitData (AutoNo INTEGER IDENTITY(1,1) PRIMARY KEY,D_No INTEGER" _
                        & sTmp & ",Update_Date DATETIME NULL,Update_Text NVARCHAR(100) NULL,Set_Date DATETIME NULL,Update_Check BIT DEFAULT 0)"
            dbwCmd.CommandText = sSQL
            dbwCmd.ExecuteNonQuery()

            sSQL = "CREATE INDEX D_No ON DigitData (D_No)"
            dbwCmd.CommandText = sSQL
            dbwCmd.ExecuteNonQuery()

            'マスクリストのデータテーブル作成

            sSQL = "Select * From SMMask Where F_Dnp=true ORDER BY F_No"
            ' This is the same column build as above, for multi-line fields only. The *Lines
            ' tables are created only when at least one such field exists.
            dbwAdpInOut = New OleDb.OleDbDataAdapter(sSQL, dbw)
            dbwTblInOut = New DataTable()
            dbwAdpInOut.Fill(dbwTblInOut)
            ' The lists start empty again, so only multi-line fields go into the line tables.
            sTmp = ""
            DataFN = ""
            sFdList = ""

            For YYCnt = 0 To dbwTblInOut.Rows.Count - 1

                '項目名称
                sFdList = sFdList & ",F" & Format(CInt(dbwTblInOut.Rows(YYCnt).Item("F_No").ToString()), "000") & " "
                DataFN = DataFN & ",DataF" & dbwTblInOut.Rows(YYCnt).Item("F_No").ToString() & " "
                sTmp = sTmp & ",F" & Format(CInt(dbwTblInOut.Rows(YYCnt).Item("F_No").ToString()), "000") & " "

                Select Case dbwTblInOut.Rows(YYCnt).Item("F_Type").ToString()
                    Case "数値"
                        sTmp = sTmp & "FLOAT NULL"
                    Case "チェック"
                        sTmp = sTmp & "BIT DEFAULT 0"
                    Case "日付", "日時"
                        sTmp = sTmp & "DATETIME NULL"
                    Case "メモ"
                        sTmp = sTmp & "NTEXT NULL"
                    Case Else
                        sTmp = sTmp & "NVARCHAR(" & dbwTblInOut.Rows(YYCnt).Item("F_Leng").ToString() & ") NULL"
                End Select
            Next

            ' Rows.Count is read after the loop. With no multi-line field, the lists are empty and
            ' no line table is dropped or created.
            If dbwTblInOut.Rows.Count > 0 Then

                labelFileName.Text = "複数行データ変換"
                labelFileName.Refresh()

                Try
                    '過去にあった場合は削除
                    sSQL = "Drop Table DMDataLines"
                    dbwCmd.CommandText = sSQL
                    dbwCmd.ExecuteNonQuery()
                Catch ex As Exception

                End Try

                'テーブル作成
                sSQL = "CREATE TABLE DMDataLines (AutoNo INTEGER IDENTITY(1,1) PRIMARY KEY,D_No INTEGER,L_No INTEGER" _
                            & sTmp & ")"
                ' Line tables carry L_No for the line position next to D_No.
                dbwCmd.CommandText = sSQL
                dbwCmd.ExecuteNonQuery()

                sSQL = "CREATE INDEX D_No ON DMDataLines (D_No)"
                dbwCmd.CommandText = sSQL
                dbwCmd.ExecuteNonQuery()

                sSQL = "CREATE INDEX L_No ON DMDataLines (L_No)"
                dbwCmd.CommandText = sSQL
                dbwCmd.ExecuteNonQuery()

                ' Lines keep their record number in D_No and their position in L_No, copied in
                ' record order, then line order.
                sSQL = "INSERT INTO DMDataLines (D_No,L_No" & sFdList & ") Select DataNoS,LineNo" & DataFN & " From MstDnp In '" & sMotoDat _
                         & "' ORDER BY DataNoS,LineNo"
                dbwCmd.CommandText = sSQL
                ' MstDnp must have a DataF column for each multi-line field, and this insert has
                ' no Try.
                dbwCmd.ExecuteNonQuery()

                For ii = 0 To MemArr.Length - 1
                    If 0 < InStr(sFdList, MemArr(ii)) Then
                        ' Unlike the single-row tables, every non-null value in these memo
                        ' columns is rewritten. Each one must start with three numeric
                        ' characters. Anything else makes CInt fail inside Access, outside any
                        ' Try, which ends the whole routine.
                        sSQL = "UPDATE DMDataLines SET " + MemArr(ii) + " = Left(Format(CInt(Left([" + MemArr(ii) + "],3)),'00000') & Mid([" + MemArr(ii) + "],4)," + CStr(MemArrLen(ii)) + ") WHERE " + MemArr(ii) + " Is Not Null"
                        dbwCmd.CommandText = sSQL
                        dbwCmd.ExecuteNonQuery()
                    End If
                Next

                Try
                    '過去にあった場合は削除
                    sSQL = "Drop Table DHDataLines"
                    dbwCmd.CommandText = sSQL
                    dbwCmd.ExecuteNonQuery()
                Catch ex As Exception

                End Try

                'テーブル作成
                sSQL = "CREATE TABLE DHDataLines (AutoNo INTEGER IDENTITY(1,1) PRIMARY KEY,W_No INTEGER,D_No INTEGER,L_No INTEGER" _
                            & sTmp & ")"
                dbwCmd.CommandText = sSQL
                dbwCmd.ExecuteNonQuery()

                sSQL = "CREATE INDEX W_No ON DHDataLines (W_No)"
                dbwCmd.CommandText = sSQL
                dbwCmd.ExecuteNonQuery()

                sSQL = "CREATE INDEX D_No ON DHDataLines (D_No)"
                dbwCmd.CommandText = sSQL
                dbwCmd.ExecuteNonQuery()

                sSQL = "CREATE INDEX L_No ON DHDataLines (L_No)"
                dbwCmd.CommandText = sSQL
                dbwCmd.ExecuteNonQuery()

                ' DnpData rows are ordered by record and line, not by PublNoS, even though PublNoS
                ' fills W_No.
                sSQL = "INSERT INTO DHDataLines (W_No,D_No,L_No" & sFdList & ") Select PublNoS,DataNoS,LineNo" & DataFN & " From DnpData In '" & sMotoDat _
                         & "' ORDER BY DataNoS,LineNo"
                dbwCmd.CommandText = sSQL
                dbwCmd.ExecuteNonQuery()

                For ii = 0 To MemArr.Length - 1
                    If 0 < InStr(sFdList, MemArr(ii)) Then
                        ' This is the same rewrite of every non-null value as for DMDataLines.
                        sSQL = "UPDATE DHDataLines SET " + MemArr(ii) + " = Left(Format(CInt(Left([" + MemArr(ii) + "],3)),'00000') & Mid([" + MemArr(ii) + "],4)," + CStr(MemArrLen(ii)) + ") WHERE " + MemArr(ii) + " Is Not Null"
                        dbwCmd.CommandText = sSQL
                        dbwCmd.ExecuteNonQuery()
                    End If
                Next

                Try
                    '過去にあった場合は削除
                    sSQL = "Drop Table DRDataLines"
                    dbwCmd.CommandText = sSQL
                    dbwCmd.ExecuteNonQuery()
                Catch ex As Exception

                End Try

                'テーブル作成
                sSQL = "CREATE TABLE DRDataLines (AutoNo INTEGER IDENTITY(1,1) PRIMARY KEY,W_No INTEGER,D_No INTEGER,L_No INTEGER" _
                            & sTmp & ")"
                ' DRDataLines and DWDataLines are created empty.
                dbwCmd.CommandText = sSQL
                dbwCmd.ExecuteNonQuery()

                sSQL = "CREATE INDEX W_No ON DRDataLines (W_No)"
                dbwCmd.CommandText = sSQL
                dbwCmd.ExecuteNonQuery()

                sSQL = "CREATE INDEX D_No ON DRDataLines (D_No)"
                dbwCmd.CommandText = sSQL
                dbwCmd.ExecuteNonQuery()

                sSQL = "CREATE INDEX L_No ON DRDataLines (L_No)"
                dbwCmd.CommandText = sSQL
                dbwCmd.ExecuteNonQuery()

                Try
                    '過去にあった場合は削除
                    sSQL = "Drop Table DWDataLines"
                    dbwCmd.CommandText = sSQL
                    dbwCmd.ExecuteNonQuery()
                Catch ex As Exception

                End Try

                'テーブル作成
                sSQL = "CREATE TABLE DWDataLines (AutoNo INTEGER IDENTITY(1,1) PRIMARY KEY,W_No INTEGER,D_No INTEGER,L_No INTEGER" _
                            & sTmp & ")"
                dbwCmd.CommandText = sSQL
                dbwCmd.ExecuteNonQuery()

                sSQL = "CREATE INDEX W_No ON DWDataLines (W_No)"
                dbwCmd.CommandText = sSQL
                dbwCmd.ExecuteNonQuery()

                sSQL = "CREATE INDEX D_No ON DWDataLines (D_No)"
                dbwCmd.CommandText = sSQL
                dbwCmd.ExecuteNonQuery()

                sSQL = "CREATE INDEX L_No ON DWDataLines (L_No)"
                dbwCmd.CommandText = sSQL
                dbwCmd.ExecuteNonQuery()

                'テーブル作成
                sSQL = "CREATE TABLE DYDataLines (AutoNo INTEGER IDENTITY(1,1) PRIMARY KEY,D_No INTEGER,L_No INTEGER" _
                            & sTmp & ",Update_No Integer Default 0)"
                dbwCmd.CommandText = sSQL
                dbwCmd.ExecuteNonQuery()

                sSQL = "CREATE INDEX Update_No ON DYDataLines (Update_No)"
                dbwCmd.CommandText = sSQL
                dbwCmd.ExecuteNonQuery()

                sSQL = "CREATE INDEX D_No ON DYDataLines (D_No)"
                dbwCmd.CommandText = sSQL
                dbwCmd.ExecuteNonQuery()

                sSQL = "CREATE INDEX L_No ON DYDataLines (L_No)"
                dbwCmd.CommandText = sSQL
                dbwCmd.ExecuteNonQuery()

                'テーブル作成
                sSQL = "CREATE TABLE DigitDataLines (AutoNo INTEGER IDENTITY(1,1) PRIMARY KEY,D_No INTEGER,L_No INTEGER" _
                            & sTmp & ")"
                dbwCmd.CommandText = sSQL
                dbwCmd.ExecuteNonQuery()

                sSQL = "CREATE INDEX D_No ON DigitDataLines (D_No)"
                dbwCmd.CommandText = sSQL
                dbwCmd.ExecuteNonQuery()

                sSQL = "CREATE INDEX L_No ON DigitDataLines (L_No)"
                dbwCmd.CommandText = sSQL
                dbwCmd.ExecuteNonQuery()

            End If

            ' This is logged once the line tables, if there are any, are done.
            S_TEXTREC(strOutputFileName, Now & "," & aryData(i) & ",データテーブル変換終了")

            '計算式設定テーブル作成
            Try
                labelFileName.Text = "計算式設定変換"
                labelFileName.Refresh()

                ' Formulas are appended to SMKeisan in the source's SumID order, without their
                ' old SumID. The rewrite below reads them back by the new SumID. Any failure
                ' in this block is logged, and the list moves on to the input/output settings.
                Dim sKekaTmp As String = ""

                'テーブル作成
                sSQL = "INSERT INTO SMKeisan ( Siki, Keka, RecCk ) " _
                       & "SELECT Siki, Keka, RecCk " _
                       & "FROM HrSysKeisan In '" & sMotoDat & "' " _
                       & "ORDER BY SumID;"
                dbwCmd.CommandText = sSQL
                dbwCmd.ExecuteNonQuery()

                'テーブルデータの取得
                sSQL = "Select * From SMKeisan  ORDER BY SumID"
                dbwAdpInOut = New OleDb.OleDbDataAdapter(sSQL, dbw)
                dbwTblInOut = New DataTable()
                dbwAdpInOut.Fill(dbwTblInOut)

                For YYCnt = 0 To dbwTblInOut.Rows.Count - 1

                    '計算項目部
                    sSiki = ""
                    ' Every "[" starts a two-digit field number that is widened to three:
                    ' "[01]+[12]" becomes "[001]+[012]". Setting iFor + 3 inside the loop,
                    ' plus the loop's own step, moves past the four characters "[nn]". A
                    ' bracket not followed by two digits makes CInt throw, which ends this
                    ' step.
                    For iFor = 1 To Len(dbwTblInOut.Rows(YYCnt).Item("Siki").ToString())
                        If "[" = Mid(dbwTblInOut.Rows(YYCnt).Item("Siki").ToString(), iFor, 1) Then
                            sSiki = sSiki & "[" & Format(CInt(Mid(dbwTblInOut.Rows(YYCnt).Item("Siki").ToString(), iFor + 1, 2)), "000") & "]"
                            iFor = iFor + 3
                        Else
                            ' Characters outside brackets are copied one at a time, so operators
                            ' and constants pass through unchanged.
                            sSiki = sSiki & Mid(dbwTblInOut.Rows(YYCnt).Item("Siki").ToString(), iFor, 1)
                        End If
                    Next

                    '計算項目部
                    sKekaTmp = ""
                    ' Keka is rewritten by the same bracket rule as Siki.
                    For iFor = 1 To Len(dbwTblInOut.Rows(YYCnt).Item("Keka").ToString())
                        If "[" = Mid(dbwTblInOut.Rows(YYCnt).Item("Keka").ToString(), iFor, 1) Then
                            sKekaTmp = sKekaTmp & "[" & Format(CInt(Mid(dbwTblInOut.Rows(YYCnt).Item("Keka").ToString(), iFor + 1, 2)), "000") & "]"
                            iFor = iFor + 3
                        Else
                            ' The column is named "keka" here. DataTable column lookup falls back
                            ' to a case-insensitive match, so this still reads the Keka column.
                            sKekaTmp = sKekaTmp & Mid(dbwTblInOut.Rows(YYCnt).Item("keka").ToString(), iFor, 1)
                        End If
                    Next

                    ' The rewritten text goes into single-quoted literals. A formula holding a
                    ' single quote makes this update fail, and the whole formula step is logged as
                    ' one error.
                    sSQL = "Update SMKeisan Set Siki='" & sSiki & "',Keka='" & sKekaTmp & "' Where SumID=" & dbwTblInOut.Rows(YYCnt).Item("SumID").ToString()
                    dbwCmd.CommandText = sSQL
                    dbwCmd.ExecuteNonQuery()

                Next
                S_TEXTREC(strOutputFileName, Now & "," & aryData(i) & ",計算式設定変換終了")
            Catch ex As Exception
                ' A failure leaves the formulas already inserted, and any rewrites that ran before
                ' it, in place.
                S_TEXTREC(strOutputFileName, Now & "," & aryData(i) & ",計算式設定変換,エラー")
            End Try

            '入出力設定テーブル作成
            Try
                labelFileName.Text = "入出力設定変換"
                labelFileName.Refresh()

                ' Rows with InOutNo 0 hold the old import/export option flags in InOutName.
                ' This step runs only when at least one such row exists. It reads them
                ' directly through the source connection opened for the version check.
                sSQL = "SELECT InOutNo,InOutName,InOutType,InOutFdNo,InOutSbNo,InOutKbn,InOutKNm " _
                        & "FROM HrSysInOut Where InOutNo=0 ORDER BY InOutNo;"
                ' This read goes through the source connection directly, instead of an IN clause
                ' on the destination.
                dbdAdp = New OleDb.OleDbDataAdapter(sSQL, dbd)
                dbdTbl = New DataTable()
                dbdAdp.Fill(dbdTbl)
                If 0 < dbdTbl.Rows.Count Then
                    ' The two menu entries MS0101 and MS0401 each get the converted settings
                    ' as entry 1.
                    sSQL = "INSERT INTO SWInOut (MenuRet,InOutNo,InOutName,InOutType,DefaultCheck) " _
                            & "Values('MS0101',1,'荷札工房より変換','TextCsv',True)"
                    dbwCmd.CommandText = sSQL
                    dbwCmd.ExecuteNonQuery()

                    sSQL = "INSERT INTO SWInOut (MenuRet,InOutNo,InOutName,InOutType,DefaultCheck) " _
                            & "Values('MS0401',1,'荷札工房より変換','TextCsv',True)"
                    dbwCmd.CommandText = sSQL
                    dbwCmd.ExecuteNonQuery()

                    ' sSQL is reused to collect the SET list. It starts empty, so the first item
                    ' gets no leading comma.
                    sSQL = ""
                    ' Each flag row becomes one SET item. chekDa, chekName and CkFileDel
                    ' switch on their options, chekPublNo adds nothing, and any other value
                    ' becomes the entry name.
                    For iFor = 0 To dbdTbl.Rows.Count - 1
                        ' A flag value that matches none of the three names exactly falls to Case
                        ' Else and becomes the entry name.
                        Select Case dbdTbl.Rows(iFor).Item("InOutName").ToString()
                            Case "chekDa"
                                If sSQL <> "" Then
                                    sSQL = sSQL & ","
                                End If
                                sSQL = sSQL & "InOutDNoAdd=True"
                            Case "chekName"
                                If sSQL <> "" Then
                                    sSQL = sSQL & ","
                                End If
                                sSQL = sSQL & "InOutHeader=True"
                            Case "chekPublNo"
                            Case "CkFileDel"
                                If sSQL <> "" Then
                                    sSQL = sSQL & ","
                                End If
                                sSQL = sSQL & "InOutFileDelete=True"
                            Case Else
                                If sSQL <> "" Then
                                    sSQL = sSQL & ","
                                End If
                                ' The name is written in double quotes, which Access reads as a
                                ' text literal.
                                sSQL = sSQL & "InOutName=""" & dbdTbl.Rows(iFor).Item("InOutName").ToString() & """"
                        End Select

                    Next

                    ' There is no WHERE clause, so the SET applies to every SWInOut row,
                    ' including both rows just inserted.
                    sSQL = "Update SWInOut Set " & sSQL
                    ' When every flag row is chekPublNo, the SET list is empty and the statement
                    ' fails. The outer Catch then logs the step, and the two entries already
                    ' inserted stay.
                    dbwCmd.CommandText = sSQL
                    dbwCmd.ExecuteNonQuery()

                    ' The field reference becomes a column name. 'DataNo' gives D_No and
                    ' 'PublNo' gives W_No. Anything else reads a number from the sixth
                    ' character, so "DataF7" gives "F007". InOutFdNo is stored in InOutName,
                    ' and InOutSbNo in InOutLines.
                    sSQL = "INSERT INTO SWInOutList ( InOutOrder, InOutDsp, InOutType, InOutName, InOutLines, MenuRet, InOutNo ) " _
                            & "SELECT InOutNo, InOutName, InOutType, " _
                            & "IIF(InOutFdNo = 'DataNo', 'D_No', IIF(InOutFdNo = 'PublNo', 'W_No', 'F' & Format(CInt(Mid([InOutFdNo],6)),'000'))) AS FdNo, " _
                            & "InOutSbNo, 'MS0101' AS MenuRet, 1 AS ID FROM HrSysInOut In '" & sMotoDat & "' " _
                            & "WHERE InOutNo>0 Order By InOutNo"
                    ' Every HrSysInOut row after the flag rows is copied once for each menu entry,
                    ' in InOutNo order, which becomes InOutOrder. The field conversion runs inside
                    ' the database, so a field reference with no digits from the sixth character
                    ' fails the insert and the step.
                    dbwCmd.CommandText = sSQL
                    dbwCmd.ExecuteNonQuery()

                    sSQL = "INSERT INTO SWInOutList ( InOutOrder, InOutDsp, InOutType, InOutName, InOutLines, MenuRet, InOutNo ) " _
                            & "SELECT InOutNo, InOutName, InOutType, " _
                            & "IIF(InOutFdNo = 'DataNo', 'D_No', IIF(InOutFdNo = 'PublNo', 'W_No', 'F' & Format(CInt(Mid([InOutFdNo],6)),'000'))) AS FdNo, " _
                            & "InOutSbNo, 'MS0401' AS MenuRet, 1 AS ID FROM HrSysInOut In '" & sMotoDat & "' " _
                            & "WHERE InOutNo>0 Order By InOutNo"
                    dbwCmd.CommandText = sSQL
                    dbwCmd.ExecuteNonQuery()

                    ' All SWInOutList rows are read back, both menu copies included, so each of
                    ' them gets its length filled.
                    sSQL = "SELECT * FROM SWInOutList;"
                    dbwAdpInOut = New OleDb.OleDbDataAdapter(sSQL, dbw)
                    dbwTblInOut = New DataTable()
                    dbwAdpInOut.Fill(dbwTblInOut)

                    ' This fills InOutLeng from the field definitions. D_No and W_No get a
                    ' fixed length of 8 and no lines. Other rows read the F_No back out of the
                    ' name ("F007" gives 7) and take its F_Leng.
                    For iFor = 0 To dbwTblInOut.Rows.Count - 1
                        ' Rows with no column name are left as they are.
                        If "" <> dbwTblInOut.Rows(iFor).Item("InOutName").ToString() Then
                            Select Case dbwTblInOut.Rows(iFor).Item("InOutName").ToString()
                                Case "D_No", "W_No"
                                    ' D_No and W_No also get their lines reset to 0.
                                    dbwTblInOut.Rows(iFor).Item("InOutLeng") = 8
                                    dbwTblInOut.Rows(iFor).Item("InOutLines") = 0
                                Case Else
                                    ' An empty InOutLines is written back as 0, together with the
                                    ' length.
                                    If "" = dbwTblInOut.Rows(iFor).Item("InOutLines").ToString() Then
                                        iLines = 0
                                    Else
                                        ' DirectCast needs InOutLines to be a 32-bit integer
                                        ' column.
                                        iLines = DirectCast(dbwTblInOut.Rows(iFor).Item("InOutLines"), Integer)
                                    End If

                                    ' Mid from the second character drops the F, so "F007" gives
                                    ' 7. This CInt sits outside the inner Try, so a name it cannot
                                    ' read sends the step to the outer Catch, and no length is
                                    ' saved for any row.
                                    sSQL = "Select F_Leng From SMMask Where F_No=" & CInt(Mid(dbwTblInOut.Rows(iFor).Item("InOutName").ToString(), 2))

                                    ' A failed length lookup leaves this row unchanged.
                                    Try
                                        dbwCmd.CommandText = sSQL
                                        ' sTmp, no longer needed for column definitions, receives
                                        ' the length. When the lookup fails, neither column of the
                                        ' row changes.
                                        sTmp = dbwCmd.ExecuteScalar()
                                        dbwTblInOut.Rows(iFor).Item("InOutLeng") = sTmp
                                        dbwTblInOut.Rows(iFor).Item("InOutLines") = iLines
                                    Catch ex As Exception

                                    End Try

                            End Select
                        End If

                    Next

                    ' The command builder derives the UPDATE from the SELECT * above, which
                    ' needs SWInOutList to have a primary key.
                    dbwCmdBldInOut = New OleDb.OleDbCommandBuilder(dbwAdpInOut)
                    ' Update writes back only the rows whose values changed.
                    dbwAdpInOut.Update(dbwTblInOut)

                    S_TEXTREC(strOutputFileName, Now & "," & aryData(i) & ",入出力設定変換終了")

                End If
            Catch ex As Exception
                S_TEXTREC(strOutputFileName, Now & "," & aryData(i) & ",入出力設定変換,エラー" & Err.Description)

            End Try

            '印刷書式設定テーブル作成

            iSaisho = 0


            ' Print layouts get one PPTable row per old report, then one or two printer
            ' settings each. Sizes are scaled by 0.01, so a margin of 1500 becomes 15.
            ' NextPrintNo is set to 0 where the source had none.
            Try
                labelFileName.Text = "印刷書式設定変換"
                labelFileName.Refresh()

                ' Report columns map to PPTable by position. RepNo goes to FormNo, RepName to
                ' FormName, RepPcnt to FormPcnt, RepRec to FormUpdate, hNextNo and hNextCk to
                ' NextPrintNo and NextPrintCheck, hRecNam to UpdateName and hClass0 to Class.
                sSQL = "INSERT INTO PPTable (FormNo,FormName,FormPcnt,FormUpdate,Renban,RepNns,LstKbn,NextPrintNo,NextPrintCheck,UpdateName,Class) " _
                    & "SELECT RepNo,RepName,RepPcnt,RepRec,Renban,RepNns,LstKbn,hNextNo,hNextCk,hRecNam,hClass0 FROM HrSysReport In '" & sMotoDat & "' " _
                    & "ORDER BY RepNo;"
                dbwCmd.CommandText = sSQL
                dbwCmd.ExecuteNonQuery()

                'Null値を0に設定
                sSQL = "UpDate PPTable Set NextPrintNo=0 Where NextPrintNo Is Null"
                dbwCmd.CommandText = sSQL
                dbwCmd.ExecuteNonQuery()

                ' PrnOrien 1 maps to Landscape 0, and every other value maps to 1. The second
                ' setting is added only for reports that have PrnName2.
                sSQL = "INSERT INTO PPPrinter (PFormNo,PFormName,SettingNo,PrinterName,PaperName,SourceName,MarginTop,MarginLeft,Landscape,ImpositionVartical,ImpositionHorizontal,LabelSizeHeight,LabelSizeWidth,SpacingVartical,SpacingHorizontal,PaperHeight,PaperWidht,DefaultCheck) " _
                    & "SELECT RepNo,RepName, 1 AS sNo, PrnName, PapName, BinName, [MrgTop]*0.01 AS MarginTop, [MrgLeft]*0.01 AS MarginLeft, IIf([PrnOrien]=1,0,1) AS Landscape,LblTate,LblYoko, [PitTate]*0.01 AS LSH, [PitYoko]*0.01 AS LSW, [PitTate]*0.01 AS LSH2, [PitYoko]*0.01 AS LSW2, [PaperX]*0.01 AS PH, [PaperY]*0.01 AS PW, True As DefaultCheck " _
                    & "FROM HrSysReport In '" & sMotoDat & "' ORDER BY RepNo;"
                ' Every report gets setting 1, marked as the default. The label pitches fill both
                ' the label size and the spacing, so a PitTate of 2500 gives 25 for both
                ' LabelSizeHeight and SpacingVartical. PaperX goes to PaperHeight and PaperY to
                ' PaperWidht.
                dbwCmd.CommandText = sSQL
                dbwCmd.ExecuteNonQuery()

                sSQL = "INSERT INTO PPPrinter (PFormNo,PFormName,SettingNo,PrinterName,PaperName,SourceName,MarginTop,MarginLeft,Landscape,ImpositionVartical,ImpositionHorizontal,LabelSizeHeight,LabelSizeWidth,SpacingVartical,SpacingHorizontal,PaperHeight,PaperWidht ) " _
                    & "SELECT RepNo, RepName, 2 AS sNo, PrnName2, PapName2, BinName2, [MrgTop2]*0.01 AS MarginTop, [MrgLeft2]*0.01 AS MarginLeft, IIf([PrnOrien2]=1,0,1) AS Landscape, LblTate, LblYoko, [PitTate]*0.01 AS LSH, [PitYoko]*0.01 AS LSW, [PitTate]*0.01 AS LSH2, [PitYoko]*0.01 AS LSW2, [PaperX2]*0.01 AS PH, [PaperY2]*0.01 AS PW " _
                    & "FROM HrSysReport In '" & sMotoDat & "' WHERE PrnName2 Is Not Null ORDER BY HrSysReport.RepNo;"
                ' Setting 2 takes the second printer, paper, bin, margins, orientation and paper
                ' size. It shares the label values with setting 1 and is not marked as the
                ' default.
                dbwCmd.CommandText = sSQL
                dbwCmd.ExecuteNonQuery()

                sSQL = "Select * From PPTable Order By FormNo"
                dbwAdpInOut = New OleDb.OleDbDataAdapter(sSQL, dbw)
                dbwTblInOut = New DataTable()
                dbwAdpInOut.Fill(dbwTblInOut)

                ' Each form runs in its own Try, so a form that fails is logged and the other
                ' forms still convert.
                For YYCnt = 0 To dbwTblInOut.Rows.Count - 1
                    Try

                        ' Form 7 writes to "PPImg00007" and reads "HrImg007". The source name
                        ' is padded to three digits, so a form number of 1000 or more reads a
                        ' four-digit name.
                        sFdList = "PPImg" & Format(CInt(dbwTblInOut.Rows(YYCnt).Item("FormNo").ToString()), "00000") '印刷イメージテーブル名
                        DataFN = "HrImg" & Format(CInt(dbwTblInOut.Rows(YYCnt).Item("FormNo").ToString()), "000") '元印刷イメージテーブル名

                        'テーブル作成
                        sSQL = "SELECT * INTO " & sFdList & " FROM PPImg"
                        ' SELECT INTO creates the table with PPImg's columns and copies any rows
                        ' PPImg holds. If the table already exists, the statement fails, and the
                        ' per-form Catch logs the form and skips its elements.
                        dbwCmd.CommandText = sSQL
                        dbwCmd.ExecuteNonQuery()

                        ' AutoNo is added after the copy. Rows are inserted in ImgTop, then
                        ' ImgLeft order, so AutoNo follows each element's place on the layout.
                        sSQL = "Alter Table " & sFdList & " add Column AutoNo INTEGER IDENTITY(1,1) PRIMARY KEY"
                        dbwCmd.CommandText = sSQL
                        dbwCmd.ExecuteNonQuery()

                        sSQL = "Select * From " & DataFN & " Order By ImgTop,ImgLeft"
                        dbdAdp = New OleDb.OleDbDataAdapter(sSQL, dbd)
                        dbdTbl = New DataTable()
                        ' HrImg tables are read through the source connection. A form with no such
                        ' table fails here, and the whole form is logged.
                        dbdAdp.Fill(dbdTbl)

                        ' Each element runs in its own Try, so a failing element is logged and the
                        ' next one is still inserted.
                        For iFor = 0 To dbdTbl.Rows.Count - 1
                            Try
                                'データNo
                                bMemo = False
                                bMemoLine = 0
                                bMemoSect = False

                                ' The column list is the same for every element. Only the values
                                ' that follow change.
                                sSQL = "INSERT INTO " & sFdList & " ( ImgSect, ImgTop, ImgLeft, ImgHeight, ImgWidth, ImgFontName, ImgFontSize, ImgType, ImgDataNo, ImgAlign, ImgText, " _
                                        & "ImgHenpei, ImgKakudo, ImgBold, ImgColor, ImgAutoSet, ImgPich, ImgLine, ImgHuka, ImgSiki, ImgBarType, ImgBarHeight, ImgBarElementWidth, " _
                                        & "ImgBarBlackRatio, ImgBarWidth, ImgBarBarRatio, ImgBarCharGap, ImgBarRotate, ImgBarCheckSet, ImgBarMessageSet, ImgBarCharHeight, ImgBarCharWidth, ImgBamsft, " _
                                        & "ImgBarCode128Start, ImgBarItfShowBearer, ImgBarNw7Checksum, ImgBarFlatHeight, ImgBarStartStop, ImgBarYubinPoint, " _
                                        & "ImgBarQRModel, ImgBarQRVersion, ImgBarQRLevel, ImgBarQRMask, ImgFormat, ImgItalic, ImgUnderL, ImgStrike , ImgBmpFile, ImgBmpHeight, ImgBmpWidth, ImgAutoWidth, ImgAutoLines, ImgAutoBegin, ImgGraphicType, ImgGraphicFill, ImgGraphicLine, ImgGraphicColor, ImgGraphicSlope, ImgZOrder, ImgLock ) "
                                ' The values must follow the column list above exactly. First
                                ' come the type/data/align triple and the text, then the
                                ' style, barcode, QR and graphic values in fixed order. If a
                                ' branch adds too few or too many values, the INSERT fails and
                                ' only this element is logged. ImgSect is always 0 for print
                                ' layouts.
                                sSQL = sSQL & "Values(0,"
                                ' Positions and sizes are divided by 56.7, so 567 becomes 10
                                ' and 1000 becomes about 17.64. An empty value makes CType to
                                ' Long throw, and the element is logged.
                                sSQL = sSQL & (S_VAL(CType(dbdTbl.Rows(iFor).Item("ImgTop").ToString(), Long), False) / 56.7) & ","
                                sSQL = sSQL & (S_VAL(CType(dbdTbl.Rows(iFor).Item("ImgLeft").ToString(), Long), False) / 56.7) & ","
                                sSQL = sSQL & (S_VAL(CType(dbdTbl.Rows(iFor).Item("ImgHeight").ToString(), Long), False) / 56.7) & ","
                                sSQL = sSQL & (S_VAL(CType(dbdTbl.Rows(iFor).Item("ImgWidth").ToString(), Long), False) / 56.7) & ","
                                ' S_VAL is called with True for text values, such as the font
                                ' name, text, format and ImgBasted, and with False for numbers.
                                sSQL = sSQL & S_VAL(dbdTbl.Rows(iFor).Item("ImgFontName").ToString(), True) & ","
                                sSQL = sSQL & S_VAL(dbdTbl.Rows(iFor).Item("ImgFontSize").ToString(), False) & ","
                                ' The thousands digit of ImgDataNo picks the kind of element,
                                ' and the last three digits pick the item: 1012 is band 1,
                                ' item 12. Bands map to ImgType as follows: band 0 gives 0 or
                                ' 7, band 1 gives 1, band 2 gives 3, band 3 gives 4, band 4
                                ' gives 5, and band 5 gives 2.
                                Select Case Int(CInt(dbdTbl.Rows(iFor).Item("ImgDataNo").ToString()) * 0.001)
                                    Case 0
                                        '単独項目
                                        Select Case CInt(dbdTbl.Rows(iFor).Item("ImgDataNo").ToString())
                                            Case 0 'フリーテキスト
                                                sSQL = sSQL & "0,0,0,"
                                            Case 1 'メモ画像
                                                ' bMemoLine picks how the graphic columns are filled
                                                ' near the end of the statement. It is reset to 0
                                                ' for each element above.
                                                bMemoLine = 1
                                                bMemo = True
                                                sSQL = sSQL & "7,0,0,"
                                            Case 2 'メモテキスト
                                                bMemoLine = 2
                                                bMemo = True
                                                sSQL = sSQL & "7,0,0,"
                                        End Select
                                        ' Band-0 elements keep their own text.
                                        sSQL = sSQL & S_VAL(dbdTbl.Rows(iFor).Item("ImgText").ToString(), True) & ","

                                    Case 1
                                        'マスクリスト内対象項目

                                        'データ番号
                                        iSaisho = CInt(S_VAL(dbdTbl.Rows(iFor).Item("ImgDataNo").ToString(), False)) Mod 1000
                                        Select Case iSaisho
                                            ' Item 0 and item 999 map to fixed entries. Item 0
                                            ' gets data number 0 with the text 登録番号. Item 999
                                            ' gets 501 with the text 作業連番. The list-layout group
                                            ' fields use the same 501 for PublNo.
                                            Case 0  '登録番号
                                                sSQL = sSQL & "1," & 0 & "," & S_VAL(dbdTbl.Rows(iFor).Item("ImgAlign").ToString(), False) & ","
                                                sSQL = sSQL & """登録番号"","
                                            Case 999 '作業連番
                                                sSQL = sSQL & "1," & 501 & "," & S_VAL(dbdTbl.Rows(iFor).Item("ImgAlign").ToString(), False) & ","
                                                sSQL = sSQL & """作業連番"","
                                            Case Else
                                                Dim magFound As Boolean = False

                                                ' ImgImg 1, 2 or 3 marks an element printed as an
                                                ' image when its font name is 画像 or its item is a
                                                ' memo-image field. Those get ImgAlign = ImgImg + 4,
                                                ' so 2 becomes 6, and they keep their own text.
                                                sFdData = dbdTbl.Rows(iFor).Item("ImgImg").ToString()
                                                Select Case sFdData
                                                    '任意印刷
                                                    Case "1", "2", "3"
                                                        If "画像" = dbdTbl.Rows(iFor).Item("ImgFontName").ToString() Then
                                                            magFound = True
                                                        ElseIf 0 < MemArrNo.Length Then
                                                            If MemArrNo.Contains(iSaisho) Then
                                                                magFound = True
                                                            End If
                                                        End If
                                                End Select

                                                If magFound = True Then
                                                    ' The alignment here is ImgImg plus 4, computed as a
                                                    ' Double, so an ImgImg of 1 writes 5.
                                                    sSQL = sSQL & "1," & iSaisho.ToString & "," & (CDbl(S_VAL(dbdTbl.Rows(iFor).Item("ImgImg").ToString(), False)) + 4) & ","
                                                    sSQL = sSQL & S_VAL(dbdTbl.Rows(iFor).Item("ImgText").ToString(), True) & ","
                                                Else
                                                    ' ExecuteScalar returns Nothing when SMMask has no
                                                    ' row for the item, so ToString throws, and this
                                                    ' Catch writes the 作業連番 entry instead. Bands 2 and 5
                                                    ' have no such Catch, so the same case fails the
                                                    ' whole element there.
                                                    Try
                                                        ' The F_Name lookup runs on the destination
                                                        ' connection, against the SMMask rows written
                                                        ' earlier for this list.
                                                        dbwCmd.CommandText = "Select F_Name From SMMASK Where F_NO = " & iSaisho.ToString
                                                        sFdData = dbwCmd.ExecuteScalar().ToString()
                                                        sSQL = sSQL & "1," & iSaisho.ToString & "," & S_VAL(dbdTbl.Rows(iFor).Item("ImgAlign").ToString(), False) & ","
                                                        ' The field's current name replaces the old label
                                                        ' text. An empty name keeps the label.
                                                        If "" = sFdData Then
                                                            sSQL = sSQL & S_VAL(dbdTbl.Rows(iFor).Item("ImgText").ToString(), True) & ","
                                                        Else
                                                            sSQL = sSQL & """" & sFdData & ""","
                                                        End If

                                                    Catch ex As Exception
                                                        sSQL = sSQL & "1," & 501 & "," & S_VAL(dbdTbl.Rows(iFor).Item("ImgAlign").ToString(), False) & ","
                                                        sSQL = sSQL & """作業連番"","
                                                    End Try
                                                End If
                                        End Select

                                    Case 2
                                        'フリーエリア内項目

                                        'データNo
                                        iSaisho = CInt(S_VAL(dbdTbl.Rows(iFor).Item("ImgDataNo").ToString(), False)) Mod 1000

                                        Select Case CInt(S_VAL(dbdTbl.Rows(iFor).Item("ImgDataNo").ToString(), False)) Mod 1000
                                            Case 0  '登録番号
                                                ' Band 2 writes type 3. The rest of the band follows
                                                ' the band-1 rules, except for the missing fallback.
                                                sSQL = sSQL & "3," & 0 & "," & S_VAL(dbdTbl.Rows(iFor).Item("ImgAlign").ToString(), False) & ","
                                                sSQL = sSQL & """登録番号"","
                                            Case 999 '作業連番
                                                sSQL = sSQL & "3," & 501 & "," & S_VAL(dbdTbl.Rows(iFor).Item("ImgAlign").ToString(), False) & ","
                                                sSQL = sSQL & """作業連番"","
                                            Case Else
                                                Dim magFound As Boolean = False
                                                sFdData = dbdTbl.Rows(iFor).Item("ImgImg").ToString()
                                                Select Case sFdData
                                                    '任意印刷
                                                    Case "1", "2", "3"
                                                        If "画像" = dbdTbl.Rows(iFor).Item("ImgFontName").ToString() Then
                                                            magFound = True
                                                        ElseIf 0 < MemArrNo.Length Then
                                                            If MemArrNo.Contains(iSaisho) Then
                                                                magFound = True
                                                            End If
                                                        End If
                                                End Select

                                                If magFound = True Then

                                                    sSQL = sSQL & "3," & iSaisho.ToString & "," & (CDbl(S_VAL(dbdTbl.Rows(iFor).Item("ImgImg").ToString(), False)) + 4) & ","
                                                    sSQL = sSQL & S_VAL(dbdTbl.Rows(iFor).Item("ImgText").ToString(), True) & ","
                                                Else
                                                    sSQL = sSQL & "3," & iSaisho.ToString & "," & S_VAL(dbdTbl.Rows(iFor).Item("ImgAlign").ToString(), False) & ","
                                                    dbwCmd.CommandText = "Select F_Name From SMMASK Where F_NO = " & iSaisho.ToString
                                                    sFdData = dbwCmd.ExecuteScalar().ToString()
                                                    If "" = sFdData Then
                                                        sSQL = sSQL & S_VAL(dbdTbl.Rows(iFor).Item("ImgText").ToString(), True) & ","
                                                    Else
                                                        sSQL = sSQL & """" & sFdData & ""","
                                                    End If
                                                End If


                                        End Select

                                    Case 3
                                        'メモ対象
                                        'データNo
                                        sSQL = sSQL & "4," & CInt(S_VAL(dbdTbl.Rows(iFor).Item("ImgDataNo").ToString(), False)) Mod 1000 & ","

                                        ' Memo items are looked up in SHFMemo through
                                        ' dbwCmdInOut. That is the connection to the copied
                                        ' _hojyo.mdb, opened in the auxiliary step and closed
                                        ' only after every list. If that step never opened it,
                                        ' or MEM_NO has no row, the lookup throws and the
                                        ' element is logged. A memo that has a file gets
                                        ' ImgAlign = ImgImg + 4.
                                        dbwCmdInOut.CommandText = "Select MEM_FILE From SHFMemo Where MEM_NO = " & CInt(S_VAL(dbdTbl.Rows(iFor).Item("ImgDataNo").ToString(), False)) Mod 1000
                                        If "" = dbwCmdInOut.ExecuteScalar.ToString Then
                                            sSQL = sSQL & S_VAL(dbdTbl.Rows(iFor).Item("ImgAlign").ToString(), False) & ","
                                        Else
                                            bMemoSect = True
                                            sSQL = sSQL & (CInt(S_VAL(dbdTbl.Rows(iFor).Item("ImgImg").ToString(), False)) + 4) & ","
                                        End If

                                        ' When MEM_TEXT is set, it replaces the element's
                                        ' text. An empty one keeps the label.
                                        dbwCmdInOut.CommandText = "Select MEM_TEXT From SHFMemo Where MEM_NO = " & CInt(S_VAL(dbdTbl.Rows(iFor).Item("ImgDataNo").ToString(), False)) Mod 1000
                                        sFdData = dbwCmdInOut.ExecuteScalar.ToString
                                        If "" = sFdData Then
                                            sSQL = sSQL & S_VAL(dbdTbl.Rows(iFor).Item("ImgText").ToString(), True) & ","
                                        Else
                                            sSQL = sSQL & """" & sFdData & ""","
                                        End If

                                    Case 4
                                        'SMD内対象項目
                                        Select Case CInt(S_VAL(dbdTbl.Rows(iFor).Item("ImgDataNo").ToString(), False))
                                            ' Band 4 checks the full number. 4001 and 4002 map to
                                            ' 101 and 102. Other numbers below 4300 lose 4200, so
                                            ' 4215 gives 15. Numbers of 4300 and up keep their
                                            ' last three digits, so 4305 gives 305. The type is 5
                                            ' in every case.
                                            Case 4001
                                                sSQL = sSQL & "5,101," & S_VAL(dbdTbl.Rows(iFor).Item("ImgAlign").ToString(), False) & ","
                                            Case 4002
                                                sSQL = sSQL & "5,102," & S_VAL(dbdTbl.Rows(iFor).Item("ImgAlign").ToString(), False) & ","
                                            Case Is < 4300
                                                sSQL = sSQL & "5," & (CInt(S_VAL(dbdTbl.Rows(iFor).Item("ImgDataNo").ToString(), False)) - 4200) & "," & S_VAL(dbdTbl.Rows(iFor).Item("ImgAlign").ToString(), False) & ","
                                            Case Else
                                                sSQL = sSQL & "5," & CInt(S_VAL(dbdTbl.Rows(iFor).Item("ImgDataNo").ToString(), False)) Mod 1000 & "," & S_VAL(dbdTbl.Rows(iFor).Item("ImgAlign").ToString(), False) & ","
                                        End Select
                                        ' Band-4 elements keep their own text.
                                        sSQL = sSQL & S_VAL(dbdTbl.Rows(iFor).Item("ImgText").ToString(), True) & ","

                                    Case 5
                                        'フリーエリア＆マスクリストにない固定項目

                                        iSaisho = CInt(S_VAL(dbdTbl.Rows(iFor).Item("ImgDataNo").ToString(), False)) Mod 1000
                                        Select Case iSaisho
                                            Case 0  '登録番号
                                                ' Band 5 writes type 2 and otherwise follows the
                                                ' band-2 rules.
                                                sSQL = sSQL & "2," & 0 & "," & S_VAL(dbdTbl.Rows(iFor).Item("ImgAlign").ToString(), False) & ","
                                                sSQL = sSQL & """登録番号"","
                                            Case 999 '作業連番
                                                sSQL = sSQL & "2," & 501 & "," & S_VAL(dbdTbl.Rows(iFor).Item("ImgAlign").ToString(), False) & ","
                                                sSQL = sSQL & """作業連番"","
                                            Case Else
                                                Dim magFound As Boolean = False
                                                sFdData = dbdTbl.Rows(iFor).Item("ImgImg").ToString()
                                                Select Case sFdData
                                                    '任意印刷
                                                    Case "1", "2", "3"
                                                        If "画像" = dbdTbl.Rows(iFor).Item("ImgFontName").ToString() Then
                                                            magFound = True
                                                        ElseIf 0 < MemArrNo.Length Then
                                                            If MemArrNo.Contains(iSaisho) Then
                                                                magFound = True
                                                            End If
                                                        End If
                                                End Select

                                                If magFound = True Then
                                                    sSQL = sSQL & "2," & iSaisho.ToString & "," & (CDbl(S_VAL(dbdTbl.Rows(iFor).Item("ImgImg").ToString(), False)) + 4) & ","
                                                    sSQL = sSQL & S_VAL(dbdTbl.Rows(iFor).Item("ImgText").ToString(), True) & ","
                                                Else
                                                    sSQL = sSQL & "2," & iSaisho.ToString & "," & S_VAL(dbdTbl.Rows(iFor).Item("ImgAlign").ToString(), False) & ","
                                                    dbwCmd.CommandText = "Select F_Name From SMMASK Where F_NO = " & iSaisho.ToString
                                                    sFdData = dbwCmd.ExecuteScalar().ToString()
                                                    If "" = sFdData Then
                                                        sSQL = sSQL & S_VAL(dbdTbl.Rows(iFor).Item("ImgText").ToString(), True) & ","
                                                    Else
                                                        sSQL = sSQL & """" & sFdData & ""","
                                                    End If
                                                End If

                                        End Select
                                End Select
                                sSQL = sSQL & S_VAL(dbdTbl.Rows(iFor).Item("ImgHenpei").ToString(), False) & ","

                                'ImgKakudo
                                Select Case CInt(S_VAL(dbdTbl.Rows(iFor).Item("ImgKakudo").ToString(), False))
                                    ' ImgKakudo is in tenths of a degree and turns the other way:
                                    ' 900 becomes 270, and 2700 becomes 90. Any angle other than
                                    ' the three listed becomes 0.
                                    Case 900
                                        sSQL = sSQL & "270,"
                                    Case 1800
                                        sSQL = sSQL & "180,"
                                    Case 2700
                                        sSQL = sSQL & "90,"
                                    Case Else
                                        sSQL = sSQL & "0,"
                                End Select

                                'ImgBold
                                sSQL = sSQL & dbdTbl.Rows(iFor).Item("ImgBold").ToString() & ","

                                'ImgCol
                                If "" = dbdTbl.Rows(iFor).Item("ImgCol").ToString() Then
                                    ' FromWin32 reads a Win32 colour in 0x00BBGGRR order, so
                                    ' 255 gives red, and ToArgb then gives -65536.
                                    ' FromWin32(0) is black with ToArgb -16777216, the number
                                    ' written here, so an empty value and "0" both end as
                                    ' black.
                                    sSQL = sSQL & "-16777216,"
                                Else
                                    If "0" = dbdTbl.Rows(iFor).Item("ImgCol").ToString() Then
                                        sSQL = sSQL & "-16777216,"
                                    Else
                                        sSQL = sSQL & System.Drawing.ColorTranslator.FromWin32(S_VAL(dbdTbl.Rows(iFor).Item("ImgCol").ToString(), False)).ToArgb() & ","
                                    End If
                                End If

                                'ImgAutoset,ImgBahe,ImgBaelwi,ImgBaelri,ImgPich,ImgLine,""
                                'ImgBacs,ImgBapBa,ImgBabawi,ImgBabari,ImgBagap,ImgBapitch,ImgBart,ImgBasted,ImgBaybpt,ImgBahyo,ImgBaKeisu,ImgBacc
                                sSQL = sSQL & IIf(dbdTbl.Rows(iFor).Item("ImgBox").ToString() = "True", 1, 0) & ","
                                ' The preceding value, ImgAutoSet, is 1 only when ImgBox is
                                ' True. The pitch uses the same 56.7 divisor as the positions.
                                sSQL = sSQL & CType(S_VAL(dbdTbl.Rows(iFor).Item("ImgPich").ToString(), False), Long) / 56.7 & ","
                                sSQL = sSQL & S_VAL(dbdTbl.Rows(iFor).Item("ImgLine").ToString(), False) & ","

                                'ImgHuka
                                If "" = dbdTbl.Rows(iFor).Item("ImgHuka").ToString() Then
                                    ' An empty value becomes the bare separator "/~/".
                                    ' Otherwise the first letter decides which side of "/~/"
                                    ' the rest goes on. "L0abc" gives "/~/0abc", "R1abc" gives
                                    ' "1abc/~/", and "S0ab~cd" splits at "~" into "0ab/~/0cd".
                                    ' Any other prefix writes no value, which leaves the
                                    ' INSERT one value short.
                                    sSQL = sSQL & """/~/"","
                                Else
                                    ' For S0 and S1, the first part runs from the third character
                                    ' up to the tilde. In "S0ab~cd" the tilde is the fifth
                                    ' character, so 5 - 3 = 2 characters, "ab", are taken, and
                                    ' "cd" follows the separator. With no tilde, InStr gives 0,
                                    ' the length goes negative and Mid throws.
                                    Select Case Strings.Left(dbdTbl.Rows(iFor).Item("ImgHuka").ToString(), 2)
                                        Case "L0"
                                            sSQL = sSQL & """/~/0" & Mid(dbdTbl.Rows(iFor).Item("ImgHuka").ToString(), 3) & ""","
                                        Case "L1"
                                            sSQL = sSQL & """/~/1" & Mid(dbdTbl.Rows(iFor).Item("ImgHuka").ToString(), 3) & ""","
                                        Case "R0"
                                            sSQL = sSQL & """0" & Mid(dbdTbl.Rows(iFor).Item("ImgHuka").ToString(), 3) & "/~/"","
                                        Case "R1"
                                            sSQL = sSQL & """1" & Mid(dbdTbl.Rows(iFor).Item("ImgHuka").ToString(), 3) & "/~/"","
                                        Case "S0"
                                            sSQL = sSQL & """0" & Mid(dbdTbl.Rows(iFor).Item("ImgHuka").ToString(), 3, InStr(dbdTbl.Rows(iFor).Item("ImgHuka").ToString(), "~") - 3) & "/~/0" & Mid(dbdTbl.Rows(iFor).Item("ImgHuka").ToString(), InStr(dbdTbl.Rows(iFor).Item("ImgHuka").ToString(), "~") + 1) & ""","
                                        Case "S1"
                                            sSQL = sSQL & """1" & Mid(dbdTbl.Rows(iFor).Item("ImgHuka").ToString(), 3, InStr(dbdTbl.Rows(iFor).Item("ImgHuka").ToString(), "~") - 3) & "/~/1" & Mid(dbdTbl.Rows(iFor).Item("ImgHuka").ToString(), InStr(dbdTbl.Rows(iFor).Item("ImgHuka").ToString(), "~") + 1) & ""","
                                    End Select
                                End If

                                'ImgSiki
                                sSiki = dbdTbl.Rows(iFor).Item("ImgSiki").ToString()
                                ' An empty formula becomes Null. A 漢数字 formula keeps its first
                                ' four characters and gets the field's F_Leng as three digits:
                                ' a length of 8 gives the first four characters plus "008漢数字",
                                ' and a null length gives "000".
                                If "" = sSiki Then
                                    sSQL = sSQL & "Null,"
                                Else
                                    If sSiki.IndexOf("漢数字") > -1 Then
                                        sSQL = sSQL & """" & Strings.Left(sSiki, 4)
                                        ' The length comes from the field numbered by ImgDataNo
                                        ' Mod 1000, whatever band the element is in. With no such
                                        ' field, ExecuteScalar returns Nothing, ToString throws,
                                        ' and the element is logged.
                                        dbwCmd.CommandText = "Select F_Leng From SMMASK Where F_NO = " & CInt(S_VAL(dbdTbl.Rows(iFor).Item("ImgDataNo").ToString(), False)) Mod 1000
                                        sFdData = dbwCmd.ExecuteScalar().ToString()
                                        If "" = sFdData Then
                                            sSQL = sSQL & "000漢数字"","
                                        Else
                                            sSQL = sSQL & Format(CInt(sFdData), "000") & "漢数字"","
                                        End If
                                    Else
                                        If sSiki.IndexOf("特殊") > -1 Then
                                            sFdData = ""
                                            ' 特殊 formulas keep their first nine characters as
                                            ' they are and are rewritten from the tenth on.
                                            ' [s…], [m…] and [p…] become [SR], [DR] and [PC] and
                                            ' skip four characters. Any other bracket reads
                                            ' every digit up to "]", so "[5]" becomes "[005]".
                                            ' Double quotes are doubled because the whole value
                                            ' sits in a double-quoted literal. A formula shorter
                                            ' than nine characters makes Substring throw, and
                                            ' the element is logged.
                                            For iSql = 9 To sSiki.Length - 1
                                                If "[" = sSiki.Substring(iSql, 1) Then
                                                    Select Case sSiki.Substring(iSql + 1, 1).ToLower()
                                                        Case "s"
                                                            sFdData = sFdData & "[SR]"
                                                            iSql = iSql + 3
                                                        Case "m"
                                                            sFdData = sFdData & "[DR]"
                                                            iSql = iSql + 3
                                                        Case "p"
                                                            sFdData = sFdData & "[PC]"
                                                            iSql = iSql + 3
                                                        Case Else
                                                            ' The search for "]" starts just after the bracket,
                                                            ' so "[12]" reads "12". The step of IndexOf + 1,
                                                            ' plus the loop's own step, lands after the closing
                                                            ' bracket, so "[12]" becomes "[012]". A bracket with
                                                            ' no "]" after it makes IndexOf return -1, and
                                                            ' Substring throws.
                                                            sFdData = sFdData & "[" & Format(CInt(sSiki.Substring(iSql + 1, sSiki.Substring(iSql + 1).IndexOf("]"))), "000") & "]"
                                                            iSql = iSql + (sSiki.Substring(iSql + 1).IndexOf("]") + 1)
                                                    End Select
                                                Else
                                                    If """" = sSiki.Substring(iSql, 1) Then
                                                        sFdData = sFdData & """"""
                                                    Else
                                                        ' This reads the character from the row again, which
                                                        ' is the same text as sSiki.
                                                        sFdData = sFdData & dbdTbl.Rows(iFor).Item("ImgSiki").ToString().Substring(iSql, 1)
                                                    End If

                                                End If
                                            Next
                                            ' The first nine characters are written back as they
                                            ' are, so any double quote among them is not doubled.
                                            sSQL = sSQL & """" & dbdTbl.Rows(iFor).Item("ImgSiki").ToString().Substring(0, 9) & sFdData & ""","

                                        Else
                                            ' Other formulas are copied whole inside double quotes
                                            ' without doubling, so a formula holding a double
                                            ' quote ends the literal early and the element fails.
                                            sSQL = sSQL & """" & dbdTbl.Rows(iFor).Item("ImgSiki").ToString() & ""","
                                        End If
                                    End If
                                End If

                                'ImgBacs,ImgBapBa,ImgBabawi,ImgBabari,ImgBagap,ImgBapitch,ImgBart,ImgBasted,ImgBaybpt,ImgBahyo,ImgBaKeisu,ImgBacc
                                If "" = dbdTbl.Rows(iFor).Item("ImgBatp").ToString() Then
                                    ' An empty barcode type gives 0. Every stored type moves
                                    ' up by one, so a stored 0 becomes 1 and stays distinct
                                    ' from empty.
                                    sSQL = sSQL & "0,"
                                Else
                                    sSQL = sSQL & (CInt(S_VAL(dbdTbl.Rows(iFor).Item("ImgBatp").ToString(), False)) + 1) & ","
                                End If
                                ' These barcode sizes are scaled by 0.01, so 250 becomes 2.5.
                                sSQL = sSQL & (S_VAL(dbdTbl.Rows(iFor).Item("ImgBahe").ToString(), False) * 0.01) & ","
                                ' The element width and ratios are copied as stored. Only the
                                ' values scaled by 0.01 change.
                                sSQL = sSQL & S_VAL(dbdTbl.Rows(iFor).Item("ImgBaelwi").ToString(), False) & ","
                                sSQL = sSQL & S_VAL(dbdTbl.Rows(iFor).Item("ImgBaelri").ToString(), False) & ","
                                sSQL = sSQL & (S_VAL(dbdTbl.Rows(iFor).Item("ImgBabawi").ToString(), False) * 0.01) & ","
                                sSQL = sSQL & S_VAL(dbdTbl.Rows(iFor).Item("ImgBabari").ToString(), False) & ","
                                sSQL = sSQL & (S_VAL(dbdTbl.Rows(iFor).Item("ImgBagap").ToString(), False) * 0.01) & ","
                                sSQL = sSQL & S_VAL(dbdTbl.Rows(iFor).Item("ImgBart").ToString(), False) & ","

                                ' ImgBacc "0" and "1" become 1 and 2. Any other value passes
                                ' through, so a stored 2 also ends as 2.
                                If "0" = dbdTbl.Rows(iFor).Item("ImgBacc").ToString() Then
                                    sSQL = sSQL & 1
                                ElseIf "1" = dbdTbl.Rows(iFor).Item("ImgBacc").ToString() Then
                                    sSQL = sSQL & 2
                                Else
                                    sSQL = sSQL & S_VAL(dbdTbl.Rows(iFor).Item("ImgBacc").ToString(), False)
                                End If
                                sSQL = sSQL & ","

                                sSQL = sSQL & S_VAL(dbdTbl.Rows(iFor).Item("ImgBamsmd").ToString(), False) & ","
                                ' The message height and width are scaled by 0.01 as well, so 300
                                ' gives 3.
                                sSQL = sSQL & (S_VAL(dbdTbl.Rows(iFor).Item("ImgBamshe").ToString(), False) * 0.01) & ","
                                sSQL = sSQL & (S_VAL(dbdTbl.Rows(iFor).Item("ImgBamswi").ToString(), False) * 0.01) & ","
                                sSQL = sSQL & S_VAL(dbdTbl.Rows(iFor).Item("ImgBamsft").ToString(), False) & ","
                                sSQL = sSQL & S_VAL(dbdTbl.Rows(iFor).Item("ImgBacs").ToString(), False) & ","
                                sSQL = sSQL & S_VAL(dbdTbl.Rows(iFor).Item("ImgBabr").ToString(), False) & ","
                                sSQL = sSQL & S_VAL(dbdTbl.Rows(iFor).Item("ImgBacp").ToString(), False) & ","
                                sSQL = sSQL & S_VAL(dbdTbl.Rows(iFor).Item("ImgBafl").ToString(), False) & ","
                                ' ImgBasted is written as text.
                                sSQL = sSQL & S_VAL(dbdTbl.Rows(iFor).Item("ImgBasted").ToString(), True) & ","
                                sSQL = sSQL & S_VAL(dbdTbl.Rows(iFor).Item("ImgBaybpt").ToString(), False) & ","

                                'ImgBaQRmd,ImgBaQRtp,ImgBaQRlv,ImgBaQRms,

                                If "" = dbdTbl.Rows(iFor).Item("ImgBaQRmd").ToString() Then
                                    ' QR model and level move up by one only when ImgBaQRmd is
                                    ' set. The level's shift depends on whether the model is
                                    ' empty, so a set model needs a level that Integer.Parse
                                    ' can read, or the element fails.
                                    sSQL = sSQL & S_VAL(dbdTbl.Rows(iFor).Item("ImgBaQRmd").ToString(), False) & ","
                                Else
                                    ' Integer.Parse(...) + 1 is computed before the & joins the
                                    ' text, so a stored model of 1 writes 2.
                                    sSQL = sSQL & Integer.Parse(S_VAL(dbdTbl.Rows(iFor).Item("ImgBaQRmd").ToString(), False)) + 1 & ","
                                End If
                                ' The QR version is copied as stored.
                                sSQL = sSQL & S_VAL(dbdTbl.Rows(iFor).Item("ImgBaQRtp").ToString(), False) & ","

                                If "" = dbdTbl.Rows(iFor).Item("ImgBaQRmd").ToString() Then
                                    sSQL = sSQL & S_VAL(dbdTbl.Rows(iFor).Item("ImgBaQRlv").ToString(), False) & ","
                                Else
                                    ' When the model is set, a stored level of 0 becomes 1.
                                    sSQL = sSQL & Integer.Parse(S_VAL(dbdTbl.Rows(iFor).Item("ImgBaQRlv").ToString(), False)) + 1 & ","
                                End If

                                sSQL = sSQL & S_VAL(dbdTbl.Rows(iFor).Item("ImgBaQRms").ToString(), False) & ","

                                sSQL = sSQL & S_VAL(dbdTbl.Rows(iFor).Item("ImgFormat").ToString(), True) & ","
                                sSQL = sSQL & S_VAL(dbdTbl.Rows(iFor).Item("ImgItalic").ToString(), False) & ","
                                sSQL = sSQL & S_VAL(dbdTbl.Rows(iFor).Item("ImgUnderL").ToString(), False) & ","
                                sSQL = sSQL & S_VAL(dbdTbl.Rows(iFor).Item("ImgStrike").ToString(), False) & ","

                                'ImgPathファイル名
                                sSQL = sSQL & " Null, 0, 0, "

                                ' When ImgBox is True, ImgAutoWidth comes from the box size,
                                ' using the height instead of the width for 900 and 2700.
                                ' ImgAutoLines 0 and ImgAutoBegin Null follow. Without a box,
                                ' all three columns get 0, 0, Null.
                                If "True" = dbdTbl.Rows(iFor).Item("ImgBox").ToString() Then

                                    Select Case CInt(S_VAL(dbdTbl.Rows(iFor).Item("ImgKakudo").ToString, False))
                                        Case 900, 2700
                                            ' For 900 and 2700 the box is turned, so its height
                                            ' gives the width, scaled by the same 56.7.
                                            sSQL = sSQL & (S_VAL(CType(dbdTbl.Rows(iFor).Item("ImgHeight").ToString(), Long), False) / 56.7) & ","
                                        Case Else
                                            sSQL = sSQL & (S_VAL(CType(dbdTbl.Rows(iFor).Item("ImgWidth").ToString(), Long), False) / 56.7) & ","
                                    End Select

                                    sSQL = sSQL & " 0, Null,"
                                Else
                                    sSQL = sSQL & " 0, 0, Null,"
                                End If
                                ' These are the five graphic columns: type, fill, line,
                                ' colour, slope. A memo image (bMemoLine 1) gets a line width
                                ' of font size × 0.3, so 0 maps to 0.3 and 10 to 3. Its slope
                                ' compares the old coordinates. Equal top and height give 2,
                                ' and equal left and width give 3. Otherwise the slope is 1
                                ' when the top is greater, and 0 if not. The equality checks
                                ' are on text, and the top is compared as a number.
                                Select Case bMemoLine
                                    Case 1
                                        sSQL = sSQL & "0,0,"
                                        If "0" = S_VAL(dbdTbl.Rows(iFor).Item("ImgFontSize").ToString, False) Then
                                            sSQL = sSQL & "0.3,"
                                        Else
                                            ' The font size goes through CInt before the 0.3
                                            ' factor, so a size of 10.5 reads as 10 under CInt's
                                            ' round-half-to-even.
                                            sSQL = sSQL & CInt(S_VAL(dbdTbl.Rows(iFor).Item("ImgFontSize").ToString, False)) * 0.3F & ","
                                        End If
                                        ' Unlike the colour column earlier, only the exact text 0
                                        ' is written as black here. Other values go through S_VAL
                                        ' and FromWin32.
                                        If "0" = dbdTbl.Rows(iFor).Item("ImgCol").ToString() Then
                                            sSQL = sSQL & "-16777216,"
                                        Else
                                            sSQL = sSQL & System.Drawing.ColorTranslator.FromWin32(S_VAL(dbdTbl.Rows(iFor).Item("ImgCol").ToString(), False)).ToArgb() & ","
                                        End If
                                        If dbdTbl.Rows(iFor).Item("ImgTop").ToString() = dbdTbl.Rows(iFor).Item("ImgHeight").ToString() Then
                                            sSQL = sSQL & "2,"
                                        Else
                                            If dbdTbl.Rows(iFor).Item("ImgLeft").ToString() = dbdTbl.Rows(iFor).Item("ImgWidth").ToString() Then
                                                sSQL = sSQL & "3,"
                                            Else
                                                ' CLng of an empty top or height fails here, and the
                                                ' element is logged.
                                                If CLng(dbdTbl.Rows(iFor).Item("ImgTop").ToString()) > CLng(dbdTbl.Rows(iFor).Item("ImgHeight").ToString()) Then
                                                    sSQL = sSQL & "1,"
                                                Else
                                                    sSQL = sSQL & "0,"
                                                End If
                                            End If
                                        End If
                                    ' Memo text gets graphic type 2 for ImgAlign 2 or 3, and 1
                                    ' otherwise. The fill comes from bold, and the slope is 0.
                                    Case 2 'メモ処理
                                        'ImgAlign
                                        Select Case dbdTbl.Rows(iFor).Item("ImgAlign").ToString()
                                            Case "2", "3"
                                                sSQL = sSQL & "2,"
                                            Case Else
                                                sSQL = sSQL & "1,"
                                        End Select
                                        'ImgBold
                                        If dbdTbl.Rows(iFor).Item("ImgBold").ToString() = "True" Then
                                            sSQL = sSQL & "1,"
                                        Else
                                            sSQL = sSQL & "0,"
                                        End If
                                        If "0" = S_VAL(dbdTbl.Rows(iFor).Item("ImgFontSize").ToString, False) Then
                                            sSQL = sSQL & "0.3,"
                                        Else
                                            sSQL = sSQL & CInt(S_VAL(dbdTbl.Rows(iFor).Item("ImgFontSize").ToString, False)) * 0.3F & ","
                                        End If
                                        If "0" = dbdTbl.Rows(iFor).Item("ImgCol").ToString() Then
                                            sSQL = sSQL & "-16777216,"
                                        Else
                                            sSQL = sSQL & System.Drawing.ColorTranslator.FromWin32(S_VAL(dbdTbl.Rows(iFor).Item("ImgCol").ToString(), False)).ToArgb() & ","
                                        End If
                                        sSQL = sSQL & "0,"

                                    Case Else
                                        ' All other elements write 0 for the five graphic columns.
                                        sSQL = sSQL & "0,0,0,0,0,"

                                End Select

                                'ImgAutoLines,ImgAutoBegin,ImgGraphicType,ImgGraphicFill,ImgGraphicLine,ImgGraphicColor,ImgGraphicSlope
                                sSQL = sSQL & "0,False ) "
                                ' The last two values are ImgZOrder 0 and ImgLock False.
                                dbwCmd.CommandText = sSQL
                                dbwCmd.ExecuteNonQuery()

                            Catch ex As Exception
                                ' Debug.Print writes the failed statement to the debug output, and
                                ' only in debug builds.
                                Debug.Print(sSQL)
                                ' This logs the form, the one-based element number and the
                                ' SQL, then goes on with the next element.
                                S_TEXTREC(strOutputFileName, Now & "," & aryData(i) & ",印刷書式=" & CInt(dbwTblInOut.Rows(YYCnt).Item("FormNo").ToString()) & "/行番号=" & (iFor + 1) & " 変換,エラー," & sSQL)
                            End Try

                        Next

                    Catch ex As Exception
                        ' This Catch covers failures before the elements, such as an existing
                        ' destination table or a missing source table. The element loop's own
                        ' Catch handles each element.
                        S_TEXTREC(strOutputFileName, Now & "," & aryData(i) & ",印刷書式=" & CInt(dbwTblInOut.Rows(YYCnt).Item("FormNo").ToString()) & " 変換,エラー")

                    End Try
                Next

                System.Threading.Thread.Sleep(500)
                'ImageテーブルのデータNoを調整
                For YYCnt = 0 To dbwTblInOut.Rows.Count - 1

                    ' This pass has no per-form Try. An Update on a table the loop above
                    ' failed to create throws into the outer Catch, and all later forms skip
                    ' this pass.
                    sFdList = "PPImg" & Format(CInt(dbwTblInOut.Rows(YYCnt).Item("FormNo").ToString()), "00000") '印刷イメージテーブル名

                    ' Elements whose font name starts with 基本, ＤＡ or 複行 are staged: ImgText
                    ' gets the marker 'MiteNor' plus the font name. ImgBmpHeight and
                    ' ImgBmpWidth take the size as it is before the extent conversion below.
                    sSQL = "Update " & sFdList & " Set ImgText = 'MiteNor' & [ImgFontName], ImgAutoSet = 0, ImgBmpHeight = [ImgHeight], ImgBmpWidth = [ImgWidth]  Where ImgFontName Like '基本%' Or ImgFontName Like 'ＤＡ%' Or ImgFontName Like '複行%'"
                    dbwCmd.CommandText = sSQL
                    dbwCmd.ExecuteNonQuery()

                    ' This finishes the staging. Marked rows get the ＭＳ ゴシック font, and ImgText
                    ' loses the nine-character marker, leaving the old font name. The two
                    ' statements must stay in this order. Any text already starting with
                    ' 'MiteNor' is changed the same way.
                    sSQL = "Update " & sFdList & " Set ImgFontName = 'ＭＳ ゴシック', ImgText = Mid([ImgText], 10)  Where Left([ImgText], 9) = 'MiteNor' "
                    dbwCmd.CommandText = sSQL
                    dbwCmd.ExecuteNonQuery()

                    ' For type 7 with graphic type 0, Height and Width hold the far corner,
                    ' and subtracting gives the extents. Top 20 and Height 5 give Height -15.
                    sSQL = "Update " & sFdList & " Set ImgHeight = [ImgHeight] - [ImgTop], ImgWidth = [ImgWidth] - [ImgLeft] Where ImgType=7 And ImgGraphicType=0"
                    dbwCmd.CommandText = sSQL
                    dbwCmd.ExecuteNonQuery()
                    ' Negative extents are normalised here. Top moves to Top + Height (20 +
                    ' -15 = 5) before the sign flips, which is why the top update runs first.
                    ' Left and Width follow the same order.
                    sSQL = "Update " & sFdList & " Set ImgTop = [ImgTop] + [ImgHeight] Where ImgType=7 And ImgHeight<0"
                    dbwCmd.CommandText = sSQL
                    dbwCmd.ExecuteNonQuery()
                    sSQL = "Update " & sFdList & " Set ImgHeight = [ImgHeight] * -1 Where ImgType=7 And ImgHeight<0"
                    dbwCmd.CommandText = sSQL
                    dbwCmd.ExecuteNonQuery()
                    sSQL = "Update " & sFdList & " Set ImgLeft = [ImgLeft] + [ImgWidth] Where ImgType=7 And ImgWidth<0"
                    dbwCmd.CommandText = sSQL
                    dbwCmd.ExecuteNonQuery()
                    sSQL = "Update " & sFdList & " Set ImgWidth = [ImgWidth] * -1 Where ImgType=7 And ImgWidth<0"
                    dbwCmd.CommandText = sSQL
                    dbwCmd.ExecuteNonQuery()

                Next

                ' This is logged only if the adjustment pass finished for every form.
                S_TEXTREC(strOutputFileName, Now & "," & aryData(i) & ",印刷書式設定変換完了")


            Catch ex As Exception
                ' An error in the PPTable inserts, the PPTable read or the adjustment pass ends
                ' the print step for this list, and the list goes on to the list layouts.
                S_TEXTREC(strOutputFileName, Now & "," & aryData(i) & ",印刷書式設定変換,エラー")
            End Try



            ' In list layouts, group and total field references become numbers. Null gives -1,
            ' DataNo gives 0 and PublNo gives 501, and "DataF12" gives 12 from the sixth
            ' character on. Header, footer and detail heights are scaled by 0.01.
            Try
                labelFileName.Text = "リスト書式設定変換"
                labelFileName.Refresh()

                ' Group levels Lag, Mid and Sml map to Group1, Group2 and Group3, each with its
                ' Chk flag as the Page column. Switch returns the numbers as text, and CInt turns
                ' them into numbers.
                sSQL = "INSERT INTO PLTable ( FormNo, FormName, LstKbn, Class, AllHead, AllFoot, PageHead, PageFoot, Group1Head, Group1Foot," _
                        & " Group2Head, Group2Foot, Group3Head, Group3Foot, Details, Group1Item, Group1Page, Group2Item, Group2Page, Group3Item, Group3Page," _
                        & " TotalItem1, TotalItem2, TotalItem3 ) " _
                        & "SELECT RepNo, RepName, LstKbn, hClass0, AllHed*0.01 As Ahed, AllFut*0.01 As AFut, PagHed*0.01 As PHed, PagFut*0.01 As PFut," _
                        & " LagHed*0.01 As LHed, LagFut*0.01 As LFut, MidHed*0.01 As MHed, MidFut*0.01 As MFut, SmlHed*0.01 As SHed, SmlFut*0.01 As SFut," _
                        & " Meisai*0.01 As MSAI, CInt(Switch(LagFld Is Null, '-1', LagFld = 'DataNo', '0', LagFld = 'PublNo', '501', True, Mid(LagFld, 6))) As LagF," _
                        & " LagChk, Cint(Switch(MidFld Is Null, '-1', MidFld = 'DataNo', '0', MidFld = 'PublNo', '501', True, Mid(MidFld, 6))) As MidF," _
                        & " MidChk, Cint(Switch(SmlFld Is Null, '-1', SmlFld = 'DataNo', '0', SmlFld = 'PublNo', '501', True, Mid(SmlFld, 6))) As SmlF," _
                        & " SmlChk, CInt(Switch(SumFld1 Is Null, '-1', SumFld1 = 'DataNo', '0', SumFld1 = 'PublNo', '501', True, Mid(SumFld1, 6))) As Sum1," _
                        & " CInt(Switch(SumFld2 Is Null, '-1', SumFld2 = 'DataNo', '0', SumFld2 = 'PublNo', '501', True, Mid(SumFld2, 6))) As Sum2," _
                        & " CInt(Switch(SumFld3 Is Null, '-1', SumFld3 = 'DataNo', '0', SumFld3 = 'PublNo', '501', True, Mid(SumFld3, 6))) As Sum3" _
                        & " FROM HrSysList In '" & sMotoDat _
                        & "' ORDER BY RepNo;"
                dbwCmd.CommandText = sSQL
                ' This insert, like the rest of the step, sits inside the step's Try. A failure
                ' logs the list-layout step and skips the rest of it for this list.
                dbwCmd.ExecuteNonQuery()

                ' This uses the same printer mapping as the print layouts, without the label
                ' and pitch columns.
                sSQL = "INSERT INTO PLPrinter ( PFormNo, PFormName, SettingNo, PrinterName, PaperName, SourceName, MarginTop, MarginLeft, Landscape, PaperHeight, PaperWidht, DefaultCheck ) " _
                    & "SELECT RepNo, RepName, 1 AS sNo, PrnName, PapName, BinName, [MrgTop]*0.01 AS MarginTop, [MrgLeft]*0.01 AS MarginLeft, IIf([PrnOrien]=1,0,1) AS Landscape, [PaperX]*0.01 AS PH, [PaperY]*0.01 AS PW, True As DefaultCheck  " _
                    & "FROM HrSysList In '" & sMotoDat & "' ORDER BY RepNo;"
                ' List layouts get the printer, paper, bin, margins, orientation and paper size
                ' only.
                dbwCmd.CommandText = sSQL
                dbwCmd.ExecuteNonQuery()

                sSQL = "INSERT INTO PLPrinter (PFormNo,PFormName,SettingNo,PrinterName,PaperName,SourceName,MarginTop,MarginLeft,Landscape,PaperHeight,PaperWidht ) " _
                    & "SELECT RepNo, RepName, 2 AS sNo, PrnName2, PapName2, BinName2, [MrgTop2]*0.01 AS MarginTop, [MrgLeft2]*0.01 AS MarginLeft, IIf([PrnOrien2]=1,0,1) AS Landscape, [PaperX2]*0.01 AS PH, [PaperY2]*0.01 AS PW " _
                    & "FROM HrSysList In '" & sMotoDat & "' WHERE PrnName2 Is Not Null ORDER BY HrSysList.RepNo;"
                dbwCmd.CommandText = sSQL
                ' Setting 2 is added only where PrnName2 is set, and it is not marked as the
                ' default.
                dbwCmd.ExecuteNonQuery()

                sSQL = "Select * From PLTable Order By FormNo"
                dbwAdpInOut = New OleDb.OleDbDataAdapter(sSQL, dbw)
                dbwTblInOut = New DataTable()
                dbwAdpInOut.Fill(dbwTblInOut)

                ' Each list form runs in its own Try, as in the print pass.
                For YYCnt = 0 To dbwTblInOut.Rows.Count - 1
                    Try

                        ' List tables are named PLImg with five digits, and their sources HrLst
                        ' with three, so form 7 gives PLImg00007 and HrLst007.
                        sFdList = "PLImg" & Format(CInt(dbwTblInOut.Rows(YYCnt).Item("FormNo").ToString()), "00000") '印刷イメージテーブル名
                        DataFN = "HrLst" & Format(CInt(dbwTblInOut.Rows(YYCnt).Item("FormNo").ToString()), "000") '元印刷イメージテーブル名

                        'テーブル作成
                        sSQL = "SELECT * INTO " & sFdList & " FROM PLImg"
                        dbwCmd.CommandText = sSQL
                        ' PLImg is the pattern for each list table and is copied the same way as
                        ' PPImg, including any rows it holds.
                        dbwCmd.ExecuteNonQuery()

                        sSQL = "Alter Table " & sFdList & " add Column AutoNo INTEGER IDENTITY(1,1) PRIMARY KEY"
                        dbwCmd.CommandText = sSQL
                        dbwCmd.ExecuteNonQuery()

                        sSQL = "Select * From " & DataFN & " Order By ImgTop,ImgLeft"
                        dbdAdp = New OleDb.OleDbDataAdapter(sSQL, dbd)
                        dbdTbl = New DataTable()
                        dbdAdp.Fill(dbdTbl)

                        For iFor = 0 To dbdTbl.Rows.Count - 1
                            Try
                                'データNo
                                bMemo = False
                                bMemoLine = 0
                                bMemoSect = False

                                sSQL = "INSERT INTO " & sFdList & " ( ImgSect, ImgTop, ImgLeft, ImgHeight, ImgWidth, ImgFontName, ImgFontSize, ImgType, ImgDataNo, ImgAlign, ImgText, " _
                                        & "ImgHenpei, ImgKakudo, ImgBold, ImgColor, ImgAutoSet, ImgPich, ImgLine, ImgHuka, ImgSiki, ImgBarType, ImgBarHeight, ImgBarElementWidth, " _
                                        & "ImgBarBlackRatio, ImgBarWidth, ImgBarBarRatio, ImgBarCharGap, ImgBarRotate, ImgBarCheckSet, ImgBarMessageSet, ImgBarCharHeight, ImgBarCharWidth, ImgBamsft, " _
                                        & "ImgBarCode128Start, ImgBarItfShowBearer, ImgBarNw7Checksum, ImgBarFlatHeight, ImgBarStartStop, ImgBarYubinPoint, " _
                                        & "ImgBarQRModel, ImgBarQRVersion, ImgBarQRLevel, ImgBarQRMask, ImgFormat, ImgItalic, ImgUnderL, ImgStrike , ImgBmpFile, ImgBmpHeight, ImgBmpWidth, ImgAutoWidth, ImgAutoLines, ImgAutoBegin, ImgGraphicType, ImgGraphicFill, ImgGraphicLine, ImgGraphicColor, ImgGraphicSlope, ImgZOrder, ImgLock ) "
                                sSQL = sSQL & "Values("
                                ' List ImgSect: empty gives 0, and 1 to 4 stay as they are. 5
                                ' becomes 7, and 6 and up move by 4 (6 gives 10).
                                If "" = dbdTbl.Rows(iFor).Item("ImgSect").ToString() Then
                                    sSQL = sSQL & "0,"
                                Else
                                    ' Case Is < 5 also passes 0 and negative sections through as
                                    ' they are.
                                    Select Case CInt(dbdTbl.Rows(iFor).Item("ImgSect").ToString())
                                        Case Is < 5
                                            sSQL = sSQL & CInt(dbdTbl.Rows(iFor).Item("ImgSect").ToString()) & ","
                                        Case 5
                                            sSQL = sSQL & "7,"
                                        Case Is > 5
                                            sSQL = sSQL & CInt(dbdTbl.Rows(iFor).Item("ImgSect").ToString()) + 4 & ","
                                    End Select
                                End If
                                ' Positions and sizes use the same 56.7 divisor as the print pass.
                                sSQL = sSQL & (S_VAL(CType(dbdTbl.Rows(iFor).Item("ImgTop").ToString(), Long), False) / 56.7) & ","
                                sSQL = sSQL & (S_VAL(CType(dbdTbl.Rows(iFor).Item("ImgLeft").ToString(), Long), False) / 56.7) & ","
                                sSQL = sSQL & (S_VAL(CType(dbdTbl.Rows(iFor).Item("ImgHeight").ToString(), Long), False) / 56.7) & ","
                                sSQL = sSQL & (S_VAL(CType(dbdTbl.Rows(iFor).Item("ImgWidth").ToString(), Long), False) / 56.7) & ","
                                sSQL = sSQL & S_VAL(dbdTbl.Rows(iFor).Item("ImgFontName").ToString(), True) & ","
                                sSQL = sSQL & S_VAL(dbdTbl.Rows(iFor).Item("ImgFontSize").ToString(), False) & ","
                                Select Case Int(CInt(dbdTbl.Rows(iFor).Item("ImgDataNo").ToString()) * 0.001)
                                    Case 0

                                        '単独項目
                                        Select Case CInt(dbdTbl.Rows(iFor).Item("ImgDataNo").ToString())
                                            Case 0 'フリーテキスト
                                                ' Item 0 sets bMemoLine to 0 explicitly, although it
                                                ' is already 0 for each element.
                                                bMemoLine = 0
                                                sSQL = sSQL & "0,0,0,"
                                            Case 1 'メモ画像
                                                bMemoLine = 1
                                                bMemo = True
                                                sSQL = sSQL & "7,0,0,"
                                            Case 2 'メモテキスト
                                                bMemoLine = 2
                                                bMemo = True
                                                sSQL = sSQL & "7,0,0,"
                                        End Select
                                        sSQL = sSQL & S_VAL(dbdTbl.Rows(iFor).Item("ImgText").ToString(), True) & ","

                                    Case 1
                                        'マスクリスト内対象項目

                                        'データ番号
                                        iSaisho = CInt(S_VAL(dbdTbl.Rows(iFor).Item("ImgDataNo").ToString(), False)) Mod 1000
                                        Select Case iSaisho
                                            Case 0  '登録番号
                                                sSQL = sSQL & "1," & 0 & "," & S_VAL(dbdTbl.Rows(iFor).Item("ImgAlign").ToString(), False) & ","
                                                sSQL = sSQL & """登録番号"","
                                            Case 999 '作業連番
                                                sSQL = sSQL & "1," & 501 & "," & S_VAL(dbdTbl.Rows(iFor).Item("ImgAlign").ToString(), False) & ","
                                                sSQL = sSQL & """作業連番"","
                                            Case Else
                                                Dim magFound As Boolean = False
                                                sFdData = dbdTbl.Rows(iFor).Item("ImgImg").ToString()
                                                Select Case sFdData
                                                    '任意印刷
                                                    Case "1", "2", "3"
                                                        If "画像" = dbdTbl.Rows(iFor).Item("ImgFontName").ToString() Then
                                                            magFound = True
                                                        ElseIf 0 < MemArrNo.Length Then
                                                            If MemArrNo.Contains(iSaisho) Then
                                                                magFound = True
                                                            End If
                                                        End If
                                                End Select

                                                If magFound = True Then
                                                    sSQL = sSQL & "1," & iSaisho.ToString & "," & (CDbl(S_VAL(dbdTbl.Rows(iFor).Item("ImgImg").ToString(), False)) + 4) & ","
                                                    sSQL = sSQL & S_VAL(dbdTbl.Rows(iFor).Item("ImgText").ToString(), True) & ","
                                                Else
                                                    ' The band-1 fallback to 作業連番 with 501 applies here
                                                    ' as it does in the print pass.
                                                    Try
                                                        dbwCmd.CommandText = "Select F_Name From SMMASK Where F_NO = " & iSaisho.ToString
                                                        sFdData = dbwCmd.ExecuteScalar().ToString()
                                                        sSQL = sSQL & "1," & iSaisho.ToString & "," & S_VAL(dbdTbl.Rows(iFor).Item("ImgAlign").ToString(), False) & ","
                                                        If "" = sFdData Then
                                                            sSQL = sSQL & S_VAL(dbdTbl.Rows(iFor).Item("ImgText").ToString(), True) & ","
                                                        Else
                                                            sSQL = sSQL & """" & sFdData & ""","
                                                        End If

                                                    Catch ex As Exception
                                                        sSQL = sSQL & "1," & 501 & "," & S_VAL(dbdTbl.Rows(iFor).Item("ImgAlign").ToString(), False) & ","
                                                        sSQL = sSQL & """作業連番"","
                                                    End Try

                                                End If
                                        End Select

                                    Case 2
                                        'フリーエリア内項目

                                        'データNo
                                        iSaisho = CInt(S_VAL(dbdTbl.Rows(iFor).Item("ImgDataNo").ToString(), False)) Mod 1000

                                        Select Case iSaisho
                                            Case 0  '登録番号
                                                sSQL = sSQL & "3," & 0 & "," & S_VAL(dbdTbl.Rows(iFor).Item("ImgAlign").ToString(), False) & ","
                                                sSQL = sSQL & """登録番号"","
                                            Case 999 '作業連番
                                                sSQL = sSQL & "3," & 501 & "," & S_VAL(dbdTbl.Rows(iFor).Item("ImgAlign").ToString(), False) & ","
                                                sSQL = sSQL & """作業連番"","
                                            Case Else
                                                Dim magFound As Boolean = False
                                                sFdData = dbdTbl.Rows(iFor).Item("ImgImg").ToString()
                                                Select Case sFdData
                                                    '任意印刷
                                                    Case "1", "2", "3"
                                                        If "画像" = dbdTbl.Rows(iFor).Item("ImgFontName").ToString() Then
                                                            magFound = True
                                                        ElseIf 0 < MemArrNo.Length Then
                                                            If MemArrNo.Contains(iSaisho) Then
                                                                magFound = True
                                                            End If
                                                        End If
                                                End Select

                                                If magFound = True Then
                                                    sSQL = sSQL & "3," & iSaisho.ToString & "," & (CDbl(S_VAL(dbdTbl.Rows(iFor).Item("ImgImg").ToString(), False)) + 4) & ","
                                                    sSQL = sSQL & S_VAL(dbdTbl.Rows(iFor).Item("ImgText").ToString(), True) & ","
                                                Else
                                                    sSQL = sSQL & "3," & iSaisho.ToString & "," & S_VAL(dbdTbl.Rows(iFor).Item("ImgAlign").ToString(), False) & ","
                                                    dbwCmd.CommandText = "Select F_Name From SMMASK Where F_NO = " & iSaisho.ToString
                                                    sFdData = dbwCmd.ExecuteScalar().ToString()
                                                    If "" = sFdData Then
                                                        sSQL = sSQL & S_VAL(dbdTbl.Rows(iFor).Item("ImgText").ToString(), True) & ","
                                                    Else
                                                        sSQL = sSQL & """" & sFdData & ""","
                                                    End If
                                                End If

                                        End Select

                                    Case 3
                                        'メモ対象
                                        'データNo
                                        sSQL = sSQL & "4," & CInt(S_VAL(dbdTbl.Rows(iFor).Item("ImgDataNo").ToString(), False)) Mod 1000 & ","
                                        dbwCmdInOut.CommandText = "Select MEM_FILE From SHFMemo Where MEM_NO = " & CInt(S_VAL(dbdTbl.Rows(iFor).Item("ImgDataNo").ToString(), False)) Mod 1000
                                        ' The memo lookups use the auxiliary connection, as in the
                                        ' print pass, and fail in the same way when it has none.
                                        If "" = dbwCmdInOut.ExecuteScalar().ToString Then
                                            sSQL = sSQL & S_VAL(dbdTbl.Rows(iFor).Item("ImgAlign").ToString(), False) & ","
                                        Else
                                            bMemoSect = True
                                            sSQL = sSQL & (CInt(S_VAL(dbdTbl.Rows(iFor).Item("ImgImg").ToString(), False)) + 4) & ","
                                        End If
                                        dbwCmdInOut.CommandText = "Select MEM_TEXT From SHFMemo Where MEM_NO = " & CInt(S_VAL(dbdTbl.Rows(iFor).Item("ImgDataNo").ToString(), False)) Mod 1000
                                        sFdData = dbwCmdInOut.ExecuteScalar().ToString
                                        If "" = sFdData Then
                                            sSQL = sSQL & S_VAL(dbdTbl.Rows(iFor).Item("ImgText").ToString(), True) & ","
                                        Else
                                            sSQL = sSQL & """" & sFdData & ""","
                                        End If

                                    Case 4 'SMD

                                        'SMD内対象項目
                                        'データNo
                                        Select Case CInt(S_VAL(dbdTbl.Rows(iFor).Item("ImgDataNo").ToString(), False))
                                            ' Band 4 uses the same number mapping as the print
                                            ' pass.
                                            Case 4001
                                                sSQL = sSQL & "5,101," & S_VAL(dbdTbl.Rows(iFor).Item("ImgAlign").ToString(), False) & ","
                                            Case 4002
                                                sSQL = sSQL & "5,102," & S_VAL(dbdTbl.Rows(iFor).Item("ImgAlign").ToString(), False) & ","
                                            Case Is < 4300
                                                sSQL = sSQL & "5," & (CInt(S_VAL(dbdTbl.Rows(iFor).Item("ImgDataNo").ToString(), False)) - 4200) & "," & S_VAL(dbdTbl.Rows(iFor).Item("ImgAlign").ToString(), False) & ","
                                            Case Else
                                                sSQL = sSQL & "5," & CInt(S_VAL(dbdTbl.Rows(iFor).Item("ImgDataNo").ToString(), False)) Mod 1000 & "," & S_VAL(dbdTbl.Rows(iFor).Item("ImgAlign").ToString(), False) & ","
                                        End Select
                                        sSQL = sSQL & S_VAL(dbdTbl.Rows(iFor).Item("ImgText").ToString(), True) & ","

                                    Case 5 'フリーエリア＆マスクリストにない固定項目

                                        'データNo
                                        iSaisho = S_VAL(dbdTbl.Rows(iFor).Item("ImgDataNo").ToString(), False) Mod 1000
                                        Select Case iSaisho
                                            Case 0  '登録番号
                                                sSQL = sSQL & "2," & 0 & "," & S_VAL(dbdTbl.Rows(iFor).Item("ImgAlign").ToString(), False) & ","
                                                sSQL = sSQL & """登録番号"","
                                            Case 999 '作業連番
                                                sSQL = sSQL & "2," & 501 & "," & S_VAL(dbdTbl.Rows(iFor).Item("ImgAlign").ToString(), False) & ","
                                                sSQL = sSQL & """作業連番"","
                                            Case Else
                                                Dim magFound As Boolean = False
                                                sFdData = dbdTbl.Rows(iFor).Item("ImgImg").ToString()
                                                Select Case sFdData
                                                    '任意印刷
                                                    Case "1", "2", "3"
                                                        If "画像" = dbdTbl.Rows(iFor).Item("ImgFontName").ToString() Then
                                                            magFound = True
                                                        ElseIf 0 < MemArrNo.Length Then
                                                            If MemArrNo.Contains(iSaisho) Then
                                                                magFound = True
                                                            End If
                                                        End If
                                                End Select

                                                If magFound = True Then
                                                    sSQL = sSQL & "2," & iSaisho.ToString & "," & (CDbl(S_VAL(dbdTbl.Rows(iFor).Item("ImgImg").ToString(), False)) + 4) & ","
                                                    sSQL = sSQL & S_VAL(dbdTbl.Rows(iFor).Item("ImgText").ToString(), True) & ","
                                                Else
                                                    sSQL = sSQL & "2," & iSaisho.ToString & "," & S_VAL(dbdTbl.Rows(iFor).Item("ImgAlign").ToString(), False) & ","
                                                    dbwCmd.CommandText = "Select F_Name From SMMASK Where F_NO = " & iSaisho.ToString
                                                    sFdData = dbwCmd.ExecuteScalar().ToString()
                                                    If "" = sFdData Then
                                                        sSQL = sSQL & S_VAL(dbdTbl.Rows(iFor).Item("ImgText").ToString(), True) & ","
                                                    Else
                                                        sSQL = sSQL & """" & sFdData & ""","
                                                    End If
                                                End If


                                        End Select
                                End Select
                                sSQL = sSQL & S_VAL(dbdTbl.Rows(iFor).Item("ImgHenpei").ToString(), False) & ","

                                'ImgKakudo
                                Select Case CInt(S_VAL(dbdTbl.Rows(iFor).Item("ImgKakudo").ToString(), False))
                                    Case 900
                                        sSQL = sSQL & "270,"
                                    Case 1800
                                        sSQL = sSQL & "180,"
                                    Case 2700
                                        sSQL = sSQL & "90,"
                                    Case Else
                                        sSQL = sSQL & "0,"
                                End Select

                                'ImgBold
                                sSQL = sSQL & dbdTbl.Rows(iFor).Item("ImgBold").ToString() & ","

                                'ImgCol
                                If "" = dbdTbl.Rows(iFor).Item("ImgCol").ToString() Then
                                    sSQL = sSQL & "-16777216,"
                                Else
                                    If "0" = dbdTbl.Rows(iFor).Item("ImgCol").ToString() Then
                                        sSQL = sSQL & "-16777216,"
                                    Else
                                        sSQL = sSQL & System.Drawing.ColorTranslator.FromWin32(S_VAL(dbdTbl.Rows(iFor).Item("ImgCol").ToString(), False)).ToArgb() & ","
                                    End If
                                End If

                                'ImgAutoset,ImgBahe,ImgBaelwi,ImgBaelri,ImgPich,ImgLine,""
                                'ImgBacs,ImgBapBa,ImgBabawi,ImgBabari,ImgBagap,ImgBapitch,ImgBart,ImgBasted,ImgBaybpt,ImgBahyo,ImgBaKeisu,ImgBacc
                                sSQL = sSQL & IIf(dbdTbl.Rows(iFor).Item("ImgBox").ToString() = "True", 1, 0) & ","
                                sSQL = sSQL & CType(S_VAL(dbdTbl.Rows(iFor).Item("ImgPich").ToString(), False), Long) / 56.7 & ","
                                sSQL = sSQL & S_VAL(dbdTbl.Rows(iFor).Item("ImgLine").ToString(), False) & ","

                                'ImgHuka
                                If "" = dbdTbl.Rows(iFor).Item("ImgHuka").ToString() Then
                                    sSQL = sSQL & """/~/"","
                                Else
                                    Select Case Strings.Left(dbdTbl.Rows(iFor).Item("ImgHuka").ToString(), 2)
                                        Case "L0"
                                            sSQL = sSQL & """/~/0" & Mid(dbdTbl.Rows(iFor).Item("ImgHuka").ToString(), 3) & ""","
                                        Case "L1"
                                            sSQL = sSQL & """/~/1" & Mid(dbdTbl.Rows(iFor).Item("ImgHuka").ToString(), 3) & ""","
                                        Case "R0"
                                            sSQL = sSQL & """0" & Mid(dbdTbl.Rows(iFor).Item("ImgHuka").ToString(), 3) & "/~/"","
                                        Case "R1"
                                            sSQL = sSQL & """1" & Mid(dbdTbl.Rows(iFor).Item("ImgHuka").ToString(), 3) & "/~/"","
                                        Case "S0"
                                            sSQL = sSQL & """0" & Mid(dbdTbl.Rows(iFor).Item("ImgHuka").ToString(), 3, InStr(dbdTbl.Rows(iFor).Item("ImgHuka").ToString(), "~") - 3) & "/~/0" & Mid(dbdTbl.Rows(iFor).Item("ImgHuka").ToString(), InStr(dbdTbl.Rows(iFor).Item("ImgHuka").ToString(), "~") + 1) & ""","
                                        Case "S1"
                                            sSQL = sSQL & """1" & Mid(dbdTbl.Rows(iFor).Item("ImgHuka").ToString(), 3, InStr(dbdTbl.Rows(iFor).Item("ImgHuka").ToString(), "~") - 3) & "/~/1" & Mid(dbdTbl.Rows(iFor).Item("ImgHuka").ToString(), InStr(dbdTbl.Rows(iFor).Item("ImgHuka").ToString(), "~") + 1) & ""","
                                    End Select
                                End If

                                'ImgSiki
                                If "" = dbdTbl.Rows(iFor).Item("ImgSiki").ToString() Then
                                    sSQL = sSQL & "Null,"
                                Else
                                    If dbdTbl.Rows(iFor).Item("ImgSiki").ToString().IndexOf("漢数字") > -1 Then
                                        ' Substring needs at least four characters, whereas the
                                        ' print pass's Left takes whatever there is. A formula of
                                        ' only the three characters 漢数字 makes Substring throw, and
                                        ' the element is logged.
                                        sSQL = sSQL & """" & dbdTbl.Rows(iFor).Item("ImgSiki").ToString().Substring(0, 4)
                                        dbwCmd.CommandText = "Select F_Leng From SMMASK Where F_NO = " & CInt(S_VAL(dbdTbl.Rows(iFor).Item("ImgDataNo").ToString(), False)) Mod 1000
                                        sFdData = dbwCmd.ExecuteScalar().ToString()
                                        If "" = sFdData Then
                                            sSQL = sSQL & "000漢数字"","
                                        Else
                                            sSQL = sSQL & Format(CInt(sFdData), "000") & "漢数字"","
                                        End If

                                    Else
                                        If dbdTbl.Rows(iFor).Item("ImgSiki").ToString().IndexOf("特殊") > -1 Then
                                            '特殊計算式
                                            '桁指定変換
                                            sFdData = ""
                                            ' Here every bracket, numbers included, is taken as
                                            ' four characters, so a number must be exactly two
                                            ' digits: "[05]" becomes "[005]". A single digit
                                            ' such as "[5]" makes CInt fail on "5]", and the
                                            ' element is logged. The print pass reads numbers of
                                            ' any length.
                                            For iSql = 9 To dbdTbl.Rows(iFor).Item("ImgSiki").ToString.Length - 1
                                                If "[" = dbdTbl.Rows(iFor).Item("ImgSiki").ToString.Substring(iSql, 1) Then
                                                    Select Case dbdTbl.Rows(iFor).Item("ImgSiki").ToString.Substring(iSql + 1, 1).ToLower()
                                                        Case "s"
                                                            sFdData = sFdData & "[SR]"
                                                        Case "m"
                                                            sFdData = sFdData & "[DR]"
                                                        Case "p"
                                                            sFdData = sFdData & "[PC]"
                                                        Case Else
                                                            sFdData = sFdData & "[" & Format(CInt(dbdTbl.Rows(iFor).Item("ImgSiki").ToString.Substring(iSql + 1, 2)), "000") & "]"
                                                    End Select
                                                    iSql = iSql + 3
                                                Else
                                                    If """" = dbdTbl.Rows(iFor).Item("ImgSiki").ToString.Substring(iSql, 1) Then
                                                        sFdData = sFdData & """"""
                                                    Else
                                                        sFdData = sFdData & dbdTbl.Rows(iFor).Item("ImgSiki").ToString().Substring(iSql, 1)
                                                    End If
                                                End If
                                            Next
                                            sSQL = sSQL & """" & dbdTbl.Rows(iFor).Item("ImgSiki").ToString().Substring(0, 9) & sFdData & ""","
                                        Else
                                            sSQL = sSQL & """" & dbdTbl.Rows(iFor).Item("ImgSiki").ToString() & ""","
                                        End If
                                    End If
                                End If

                                'ImgBacs,ImgBapBa,ImgBabawi,ImgBabari,ImgBagap,ImgBapitch,ImgBart,ImgBasted,ImgBaybpt,ImgBahyo,ImgBaKeisu,ImgBacc
                                If "" = dbdTbl.Rows(iFor).Item("ImgBatp").ToString() Then
                                    sSQL = sSQL & "0,"
                                Else
                                    ' ImgBatp goes through CInt directly, not through S_VAL, so a
                                    ' stored 0 gives 1.
                                    sSQL = sSQL & CInt(dbdTbl.Rows(iFor).Item("ImgBatp").ToString()) + 1 & ","
                                End If
                                ' Unlike the print pass, these barcode values, ImgBacc and the
                                ' QR values are copied as stored, with no scaling or shifting.
                                sSQL = sSQL & S_VAL(dbdTbl.Rows(iFor).Item("ImgBahe").ToString(), False) & ","
                                sSQL = sSQL & S_VAL(dbdTbl.Rows(iFor).Item("ImgBaelwi").ToString(), False) & ","
                                sSQL = sSQL & S_VAL(dbdTbl.Rows(iFor).Item("ImgBaelri").ToString(), False) & ","
                                sSQL = sSQL & S_VAL(dbdTbl.Rows(iFor).Item("ImgBabawi").ToString(), False) & ","
                                sSQL = sSQL & S_VAL(dbdTbl.Rows(iFor).Item("ImgBabari").ToString(), False) & ","
                                sSQL = sSQL & S_VAL(dbdTbl.Rows(iFor).Item("ImgBagap").ToString(), False) & ","
                                sSQL = sSQL & S_VAL(dbdTbl.Rows(iFor).Item("ImgBart").ToString(), False) & ","
                                sSQL = sSQL & S_VAL(dbdTbl.Rows(iFor).Item("ImgBacc").ToString(), False) & ","
                                sSQL = sSQL & S_VAL(dbdTbl.Rows(iFor).Item("ImgBamsmd").ToString(), False) & ","
                                sSQL = sSQL & S_VAL(dbdTbl.Rows(iFor).Item("ImgBamshe").ToString(), False) & ","
                                sSQL = sSQL & S_VAL(dbdTbl.Rows(iFor).Item("ImgBamswi").ToString(), False) & ","
                                sSQL = sSQL & S_VAL(dbdTbl.Rows(iFor).Item("ImgBamsft").ToString(), False) & ","
                                sSQL = sSQL & S_VAL(dbdTbl.Rows(iFor).Item("ImgBacs").ToString(), False) & ","
                                sSQL = sSQL & S_VAL(dbdTbl.Rows(iFor).Item("ImgBabr").ToString(), False) & ","
                                sSQL = sSQL & S_VAL(dbdTbl.Rows(iFor).Item("ImgBacp").ToString(), False) & ","
                                sSQL = sSQL & S_VAL(dbdTbl.Rows(iFor).Item("ImgBafl").ToString(), False) & ","
                                sSQL = sSQL & S_VAL(dbdTbl.Rows(iFor).Item("ImgBasted").ToString(), True) & ","
                                sSQL = sSQL & S_VAL(dbdTbl.Rows(iFor).Item("ImgBaybpt").ToString(), False) & ","

                                sSQL = sSQL & S_VAL(dbdTbl.Rows(iFor).Item("ImgBaQRmd").ToString(), False) & ","
                                sSQL = sSQL & S_VAL(dbdTbl.Rows(iFor).Item("ImgBaQRtp").ToString(), False) & ","
                                sSQL = sSQL & S_VAL(dbdTbl.Rows(iFor).Item("ImgBaQRlv").ToString(), False) & ","
                                sSQL = sSQL & S_VAL(dbdTbl.Rows(iFor).Item("ImgBaQRms").ToString(), False) & ","
                                sSQL = sSQL & S_VAL(dbdTbl.Rows(iFor).Item("ImgFormat").ToString(), True) & ","
                                sSQL = sSQL & S_VAL(dbdTbl.Rows(iFor).Item("ImgItalic").ToString(), False) & ","
                                sSQL = sSQL & S_VAL(dbdTbl.Rows(iFor).Item("ImgUnderL").ToString(), False) & ","
                                sSQL = sSQL & S_VAL(dbdTbl.Rows(iFor).Item("ImgStrike").ToString(), False) & ","
                                'ImgPathファイル名
                                sSQL = sSQL & " Null, 0, 0, "

                                If "True" = dbdTbl.Rows(iFor).Item("ImgBox").ToString() Then

                                    Select Case CInt(S_VAL(dbdTbl.Rows(iFor).Item("ImgKakudo").ToString, False))
                                        Case 900, 2700
                                            sSQL = sSQL & (S_VAL(CType(dbdTbl.Rows(iFor).Item("ImgHeight").ToString(), Long), False) / 56.7) & ","
                                        Case Else
                                            sSQL = sSQL & (S_VAL(CType(dbdTbl.Rows(iFor).Item("ImgWidth").ToString(), Long), False) / 56.7) & ","
                                    End Select

                                    sSQL = sSQL & " 0, Null,"
                                Else
                                    sSQL = sSQL & " 0, 0, Null,"
                                End If

                                Select Case bMemoLine
                                    Case 1
                                        sSQL = sSQL & "0,0,"
                                        If "0" = S_VAL(dbdTbl.Rows(iFor).Item("ImgFontSize").ToString, False) Then
                                            sSQL = sSQL & "0.3,"
                                        Else
                                            sSQL = sSQL & CInt(S_VAL(dbdTbl.Rows(iFor).Item("ImgFontSize").ToString, False)) * 0.3F & ","
                                        End If
                                        ' Here an empty ImgCol is also written as black. The print
                                        ' pass's memo-image branch does not check for empty.
                                        If "" = dbdTbl.Rows(iFor).Item("ImgCol").ToString() Then
                                            sSQL = sSQL & "-16777216,"
                                        Else
                                            If "0" = dbdTbl.Rows(iFor).Item("ImgCol").ToString() Then
                                                sSQL = sSQL & "-16777216,"
                                            Else
                                                sSQL = sSQL & System.Drawing.ColorTranslator.FromWin32(S_VAL(dbdTbl.Rows(iFor).Item("ImgCol").ToString(), False)).ToArgb() & ","
                                            End If
                                        End If
                                        If dbdTbl.Rows(iFor).Item("ImgTop").ToString() = dbdTbl.Rows(iFor).Item("ImgHeight").ToString() Then
                                            sSQL = sSQL & "2,"
                                        Else
                                            If dbdTbl.Rows(iFor).Item("ImgLeft").ToString() = dbdTbl.Rows(iFor).Item("ImgWidth").ToString() Then
                                                sSQL = sSQL & "3,"
                                            Else
                                                If CLng(dbdTbl.Rows(iFor).Item("ImgTop").ToString()) > CLng(dbdTbl.Rows(iFor).Item("ImgHeight").ToString()) Then
                                                    sSQL = sSQL & "1,"
                                                Else
                                                    sSQL = sSQL & "0,"
                                                End If
                                            End If
                                        End If

                                    Case 2 'メモ処理
                                        'ImgAlign
                                        Select Case dbdTbl.Rows(iFor).Item("ImgAlign").ToString()
                                            Case "2", "3"
                                                sSQL = sSQL & "2,"
                                            Case Else
                                                sSQL = sSQL & "1,"
                                        End Select
                                        'ImgBold
                                        If dbdTbl.Rows(iFor).Item("ImgBold").ToString() = "True" Then
                                            sSQL = sSQL & "1,"
                                        Else
                                            sSQL = sSQL & "0,"
                                        End If
                                        If "0" = S_VAL(dbdTbl.Rows(iFor).Item("ImgFontSize").ToString, False) Then
                                            sSQL = sSQL & "0.3,"
                                        Else
                                            sSQL = sSQL & CInt(S_VAL(dbdTbl.Rows(iFor).Item("ImgFontSize").ToString, False)) * 0.3F & ","
                                        End If
                                        ' Memo text checks only the exact text 0, as in the print
                                        ' pass.
                                        If "0" = dbdTbl.Rows(iFor).Item("ImgCol").ToString() Then
                                            sSQL = sSQL & "-16777216,"
                                        Else
                                            sSQL = sSQL & System.Drawing.ColorTranslator.FromWin32(S_VAL(dbdTbl.Rows(iFor).Item("ImgCol").ToString(), False)).ToArgb() & ","
                                        End If
                                        sSQL = sSQL & "0,"

                                    Case Else

                                        sSQL = sSQL & "0,0,0,0,0,"
                                End Select

                                'ImgAutoLines,ImgAutoBegin,ImgGraphicType,ImgGraphicFill,ImgGraphicLine,ImgGraphicColor,ImgGraphicSlope
                                sSQL = sSQL & "0,False ) "
                                dbwCmd.CommandText = sSQL
                                dbwCmd.ExecuteNonQuery()
                            Catch ex As Exception
                                ' The list error line names the form and the one-based element
                                ' number, as the print pass does.
                                S_TEXTREC(strOutputFileName, Now & "," & aryData(i) & ",リスト書式=" & CInt(dbwTblInOut.Rows(YYCnt).Item("FormNo").ToString()) & "/行番号=" & (iFor + 1) & " 変換,エラー," & sSQL)
                            End Try
                        Next
                    Catch ex As Exception
                        S_TEXTREC(strOutputFileName, Now & "," & aryData(i) & ",リスト書式=" & CInt(dbwTblInOut.Rows(YYCnt).Item("FormNo").ToString()) & " 変換,エラー")

                    End Try
                Next

                System.Threading.Thread.Sleep(500)
                'ImageテーブルのデータNoを調整
                For YYCnt = 0 To dbwTblInOut.Rows.Count - 1

                    ' The list tables get the same staging and extent normalisation as the print
                    ' tables, in the same order and for the same reasons. This loop has no
                    ' per-form Try either.
                    sFdList = "PLImg" & Format(CInt(dbwTblInOut.Rows(YYCnt).Item("FormNo").ToString()), "00000") '印刷イメージテーブル名
                    sSQL = "Update " & sFdList & " Set ImgText = 'MiteNor' & [ImgFontName], ImgAutoSet = 0, ImgBmpHeight = [ImgHeight], ImgBmpWidth = [ImgWidth]  Where ImgFontName Like '基本%' Or ImgFontName Like 'ＤＡ%' Or ImgFontName Like '複行%'"
                    dbwCmd.CommandText = sSQL
                    dbwCmd.ExecuteNonQuery()

                    sSQL = "Update " & sFdList & " Set ImgFontName = 'ＭＳ ゴシック', ImgText = Mid([ImgText], 10)  Where Left([ImgText], 9) = 'MiteNor' "
                    dbwCmd.CommandText = sSQL
                    dbwCmd.ExecuteNonQuery()

                    sSQL = "Update " & sFdList & " Set ImgHeight = [ImgHeight] - [ImgTop], ImgWidth = [ImgWidth] - [ImgLeft] Where ImgType=7 And ImgGraphicType=0"
                    dbwCmd.CommandText = sSQL
                    dbwCmd.ExecuteNonQuery()
                    sSQL = "Update " & sFdList & " Set ImgTop = [ImgTop] + [ImgHeight] Where ImgType=7 And ImgHeight<0"
                    dbwCmd.CommandText = sSQL
                    dbwCmd.ExecuteNonQuery()
                    sSQL = "Update " & sFdList & " Set ImgHeight = [ImgHeight] * -1 Where ImgType=7 And ImgHeight<0"
                    dbwCmd.CommandText = sSQL
                    dbwCmd.ExecuteNonQuery()
                    sSQL = "Update " & sFdList & " Set ImgLeft = [ImgLeft] + [ImgWidth] Where ImgType=7 And ImgWidth<0"
                    dbwCmd.CommandText = sSQL
                    dbwCmd.ExecuteNonQuery()
                    sSQL = "Update " & sFdList & " Set ImgWidth = [ImgWidth] * -1 Where ImgType=7 And ImgWidth<0"
                    dbwCmd.CommandText = sSQL
                    dbwCmd.ExecuteNonQuery()

                Next

                S_TEXTREC(strOutputFileName, Now & "," & aryData(i) & ",リスト書式設定変換完了")


            Catch ex As Exception
                ' Unlike the print step, this log line includes the last statement held in sSQL.
                S_TEXTREC(strOutputFileName, Now & "," & aryData(i) & ",リスト書式設定変換,エラー," & sSQL)
            End Try

            ' The per-list connections close here, after every step has run or been logged. The
            ' auxiliary connection stays open for the next list.
            If dbd.State = ConnectionState.Open Then
                dbd.Close()
            End If
            dbd.Dispose()
            If dbw.State = ConnectionState.Open Then
                dbw.Close()
            End If
            ' dbwCmd still refers to this disposed connection until the next list or the final
            ' pass gives it a new one.
            dbw.Dispose()
        Next

        '外部参照設定の変換
        If dbwCmdInOut.Connection IsNot Nothing Then
            ' The _hojyo.mdb connection closes only now, because the memo lookups in both
            ' layout passes use it for every list.
            dbwCmdInOut.Connection.Close()
        End If

        ' Outside references are resolved against the converted files in the save folder once
        ' every list exists there, since one list can refer to another.
        For ii = 0 To aryData.Length - 1
            ' The final pass opens the converted files. A list skipped above for a missing source
            ' has no file in the save folder and is passed over.
            sMotoDat = customSaveFolder & aryData(ii) & ".mdb"
            If Not PF_FILEEXISTS(sMotoDat) Then
                Continue For
            End If
            labelBackup.Text = aryData(ii) & " 終了処理(" & CStr(ii + 1) & "/" & aryData.Length & ")"
            Refresh()
            Try
                ' dbd now points at each converted file in turn, and dbdCmd follows it.
                dbd = New OleDb.OleDbConnection("PROVIDER=Microsoft.ACE.OLEDB.12.0;Data Source=" & sMotoDat)
                dbd.Open()
                dbdCmd.Connection = dbd

                sSQL = "Select * From SMOutsideData"
                dbdAdp = New OleDb.OleDbDataAdapter(sSQL, dbd)
                dbdTbl = New DataTable()
                ' The adapter keeps its SELECT, so the command builder can later derive the UPDATE
                ' from it.
                dbdAdp.Fill(dbdTbl)

                ' Continue For here moves on to the next list, and Finally still closes the
                ' connection.
                If dbdTbl.Rows.Count = 0 Then
                    Continue For
                End If
                ' Each SMOutsideData row is resolved in turn against the referenced list's
                ' single-row fields.
                For YYCnt = 0 To dbdTbl.Rows.Count - 1


                    ' OutsideName still holds the raw name written from hSubMask, with its
                    ' one-character prefix.
                    sFdData = dbdTbl.Rows(YYCnt).Item("OutsideName").ToString()
                    ' The first character of the stored name picks the leading key. "0" adds
                    ' none, and "1" adds 登録番号 with D_No. Any other first character, including
                    ' an empty name padded to a space, marks the row for deletion. The rest of
                    ' the name is the referenced list's file name.
                    Select Case sFdData.PadRight(1).Substring(0, 1)
                        Case "0"
                            ' With prefix 0, the stored fields and SQL start empty, so the name
                            ' lists below begin straight with the referenced list's fields.
                            dbdTbl.Rows(YYCnt).Item("OutsideFields") = DBNull.Value
                            dbdTbl.Rows(YYCnt).Item("OutsideSQL") = DBNull.Value
                        Case "1"
                            dbdTbl.Rows(YYCnt).Item("OutsideFields") = "登録番号"
                            dbdTbl.Rows(YYCnt).Item("OutsideSQL") = "D_No"
                        Case Else
                            ' This Continue For moves to the next SMOutsideData row, not the next
                            ' list, because it sits in the inner loop.
                            dbdTbl.Rows(YYCnt).Item("OutsideName") = DBNull.Value
                            Continue For
                    End Select

                    'Outside(chk)設定変換
                    sFdData = sFdData.Substring(1)
                    ' A referenced list that is missing from the save folder, or that has no
                    ' single-row fields, is logged, and its row is marked for deletion.
                    If Not PF_FILEEXISTS(customSaveFolder & sFdData & ".mdb") Then
                        Me.S_TEXTREC(strOutputFileName, _
                             Now & "," & aryData(ii) & ",外部参照設定変換,エラー,外部参照=" & YYCnt.ToString & "/" & sFdData & ",外部参照ファイルが見つかりません。")
                        dbdTbl.Rows(YYCnt).Item("OutsideName") = DBNull.Value
                        Continue For
                    End If
                    ' From here on, the row keeps the bare file name.
                    dbdTbl.Rows(YYCnt).Item("OutsideName") = sFdData

                    sSakiDat = customSaveFolder & sFdData & ".mdb"
                    dbw = New OleDb.OleDbConnection("PROVIDER=Microsoft.ACE.OLEDB.12.0;Data Source=" & sSakiDat)
                    dbwCmd.Connection = dbw
                    ' dbw is opened briefly on the referenced list, only to read its SMMask, and
                    ' it is closed right after.
                    dbwCmd.Connection.Open()

                    'テーブルデータの取得
                    sSQL = "Select * From SMMask Where F_Dnp = False Order By F_No"
                    dbwAdpInOut = New OleDb.OleDbDataAdapter(sSQL, dbw)
                    dbwTblInOut = New DataTable()
                    dbwAdpInOut.Fill(dbwTblInOut)
                    dbw.Close()
                    dbw.Dispose()

                    If dbwTblInOut.Rows.Count = 0 Then
                        Me.S_TEXTREC(strOutputFileName, _
                             Now & "," & aryData(ii) & ",外部参照設定変換,エラー,外部参照=" & YYCnt.ToString & "/" & sFdData & ",外部参照ファイルに項目設定テーブルが見つかりません。")
                        dbdTbl.Rows(YYCnt).Item("OutsideName") = DBNull.Value
                        Continue For
                    End If

                    ' Both start as Nothing, so the first ";" or "," added in the loop leads each
                    ' list.
                    DATAFNL = Nothing
                    DATAFDL = Nothing
                    ' This builds ";"-separated field names and ","-separated columns from the
                    ' referenced list, such as ";名前;住所" and ",F001,F002".
                    For iFork = 0 To dbwTblInOut.Rows.Count - 1

                        '項目名称
                        DATAFNL = DATAFNL & ";" & dbwTblInOut.Rows(iFork).Item("F_Name").ToString()
                        ' ToString("000") pads the number, so F_No 2 gives F002.
                        DATAFDL = DATAFDL & ",F" & CInt(dbwTblInOut.Rows(iFork).Item("F_No").ToString()).ToString("000")
                    Next
                    ' In VB a string compared with Nothing equals "", so a DBNull cell counts
                    ' as empty. When empty, the leading separator is stripped. Otherwise the
                    ' key is prepended, giving "登録番号;名前;住所" and "D_No,F001,F002".
                    If Nothing = dbdTbl.Rows(YYCnt).Item("OutsideFields").ToString Then
                        ' Substring(1) drops the leading ";", so ";名前;住所" becomes "名前;住所".
                        DATAFNL = DATAFNL.Substring(1)
                    Else
                        DATAFNL = dbdTbl.Rows(YYCnt).Item("OutsideFields").ToString() & DATAFNL
                    End If
                    ' "Outsidesql" finds the OutsideSQL column through DataTable's
                    ' case-insensitive lookup.
                    If Nothing = dbdTbl.Rows(YYCnt).Item("Outsidesql").ToString Then
                        DATAFDL = DATAFDL.Substring(1)
                    Else
                        DATAFDL = dbdTbl.Rows(YYCnt).Item("Outsidesql").ToString() & DATAFDL
                    End If
                    ' The built lists replace the prefix values set for this row above.
                    dbdTbl.Rows(YYCnt).Item("OutsideFields") = DATAFNL
                    dbdTbl.Rows(YYCnt).Item("OutsideSQL") = DATAFDL
                Next

                ' The command builder needs SMOutsideData to have a primary key to generate
                ' the UPDATE.
                dbdCmdBld = New OleDb.OleDbCommandBuilder(dbdAdp)
                ' Update sends every changed row, including those whose name was set to Null.
                dbdAdp.Update(dbdTbl)
                dbdCmdBld.Dispose()

                ' Rows marked with a null name are removed after the update is saved.
                sSQL = "Delete * From SMOutsideData Where OutsideName Is Null"
                dbdCmd.CommandText = sSQL
                dbdCmd.ExecuteNonQuery()

            Catch ex As Exception
                ' Err.Description is the message of the caught exception. It is logged together
                ' with the last statement.
                Me.S_TEXTREC(strOutputFileName, _
                     Now & "," & aryData(ii) & ",外部参照設定変換,エラー," & Err.Description & "," & sSQL)
            Finally
                ' Any error above skips the rest of this list and is logged. The
                ' connection is closed either way.
                If Not dbd.State = ConnectionState.Closed Then
                    'データベースの切断
                    dbd.Close()

                End If

            End Try
        Next ii

' L1 is reached after the final pass, and also through GoTo from a failed version check.
L1:
        ' On the GoTo path, dbd is still open on the source list, and this closes it.
        If dbd.State <> ConnectionState.Closed Then dbd.Close()
        ' The auxiliary connection is closed again here. A second Close on a closed connection
        ' does nothing.
        If dbwCmdInOut.Connection IsNot Nothing Then dbwCmdInOut.Connection.Close()
        ' For a form shown with ShowDialog, Close only hides it and ends the modal loop. Disposing
        ' is left to the line after.
        Me.Close()
        ' Disposed from the message loop: Mono's ShowDialog still reads the Handle after this Enter handler returns.
        Me.BeginInvoke(New MethodInvoker(AddressOf Dispose))
    End Sub

End Class
