''' <summary>
''' Wraps file and folder dialogs, existence checks and deletion, and holds the schema upgrade
''' routines for the main data database and two others. PS_VERUP reads VERSION_INFO from SSSetting
''' and jumps to the first upgrade label for that version. It then falls through every later label,
''' so an older database gets every later change in order. It writes new version numbers only at the
''' last three stages. All three upgrade subs build SQL in shared module-level globals (PD_SQLWORK,
''' the command and connection objects), open their connection if it is closed, and tolerate reruns
''' by checking first or catching errors. PS_VERUPHOJYO and PS_VERUPYBFILE add missing tables and
''' columns on the PDCONNECTION_HOJYO and PDCONNECTION_POST connections.
''' </summary>
Module basFile
    '-- 関数名       : Function PF_FILESAVE
    '-- 機能         : ファイル保存ダイアログを表示し、保存するファイルパスを取得する①
    '-- 返り値       : ファイルパス
    '-- 機能説明     : ファイル保存ダイアログを開き、フォルダ・ファイル選択中にキャンセルボタン選択でnullを返す。
    '--              : 同時に、選択フォルダ、選択ファイル、選択フィルタを更新する
    '-- 備考         : なし
    Public Function PF_FILESAVE(ByRef finFrm As Form, _
                                ByRef finFilter As String, _
                                ByRef finTitle As String, _
                                Optional ByRef finFileName As String = Nothing) As String
        ' Only finTitle and finFilter shape the dialog, and the caller gets back only the chosen
        ' path string.
        Dim objSaveFileDialog As New SaveFileDialog
        With objSaveFileDialog
            .Title = finTitle
            ' Browsing always starts at the drive root, whatever path was used last.
            .InitialDirectory = "c:\"
            .Filter = finFilter
            ' FilterIndex is 1-based, so the first description/pattern pair in finFilter is
            ' preselected.
            .FilterIndex = 1
            ' RestoreDirectory puts the process's current directory back after the dialog closes,
            ' so relative paths used elsewhere keep resolving the same way.
            .RestoreDirectory = True
            ' Cancel or closing the window gives any result other than OK, and the function
            ' returns Nothing; callers must test for Nothing before using the path.
            If objSaveFileDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
                Return objSaveFileDialog.FileName
            Else
                Return Nothing
            End If
        End With

    End Function

    '-- 関数名 : Function PF_GETFOLDERNAME
    '-- 機    能 : 開始フォルダ指定でフォルダー選択ダイアログの表示
    '-- 返り値 : フォルダのフルパス
    '-- 機能説明 : パラメータにフォルダを指定すれば、そのフォルダからブラウズが始まる
    '--            空白の場合は、"c:\"から始まる
    '-- 備    考 : なし
    Public Function PF_GETFOLDERNAME(ByVal strPath As String) As String
        Dim objBrowserDialog As New FolderBrowserDialog
        ' In Visual Basic a Nothing string compares equal to "", so both an empty and a missing
        ' argument start browsing at the c:\ root.
        If strPath = "" Then
            objBrowserDialog.SelectedPath = "c:\"
        Else
            objBrowserDialog.SelectedPath = strPath
        End If
        ' Without the new-folder button the user can only pick a folder that already exists.
        objBrowserDialog.ShowNewFolderButton = False        '新しいフォルダーの作成を不許可
        objBrowserDialog.Description = "下記から希望のプログラムのフォルダを選択して下さい。"
        ' Cancel returns Nothing, so callers must handle a Nothing result as well as a path.
        If objBrowserDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Return objBrowserDialog.SelectedPath
        Else
            Return Nothing
        End If
    End Function

    '関数名   : Public Function PF_FileExists
    '機能     : 指定したファイルが存在するか調べる、オリジナル関数
    '返り値   : ブール値
    '機能説明 : 指定されたファイルの存在をVisualBasicのディレクトリー関数を使用してTRUE/FALSEで返す。
    Public Function PF_FILEEXISTS(ByVal prmFilePath As String) As Boolean
        ' File.Exists returns False rather than raising for a Nothing, empty or malformed path and
        ' for a directory path, so False does not prove the name is free.
        Return System.IO.File.Exists(prmFilePath)
    End Function

    '-- 関数名 : Function PF_FILEDELETE
    '-- 機能         : 指定したファイルをごみ箱に送る
    '-- 返り値 : Boolean
    '-- 機能説明     : 指定されたファイルをbasFileのDeleteFileを使用してTRUEを返す
    '-- 備考         : なし
    Public Function PF_FILEDELETE(ByVal sFileName As String, _
                                   Optional ByVal sRecycle As Boolean = False) As Boolean
        ' Stays False unless DeleteFile returns without raising, so any failure reports False.
        Dim mRet As Boolean                             'リターン値
        Try
            ' True sends the file to the Recycle Bin; the default False removes it permanently.
            If sRecycle Then
                ' OnlyErrorDialogs lets Windows show its own error dialogs, and DoNothing means a
                ' user cancel does not raise, so a cancelled delete still reaches mRet = True.
                My.Computer.FileSystem.DeleteFile( _
                sFileName, _
                FileIO.UIOption.OnlyErrorDialogs, _
                FileIO.RecycleOption.SendToRecycleBin, _
                FileIO.UICancelOption.DoNothing)
            Else
                My.Computer.FileSystem.DeleteFile( _
                sFileName, _
                FileIO.UIOption.OnlyErrorDialogs, _
                FileIO.RecycleOption.DeletePermanently, _
                FileIO.UICancelOption.DoNothing)
            End If
            ' Reached only when DeleteFile returned without an exception.
            mRet = True
        Catch ex As Exception
            'エラー処理
            Err.Clear()
            ' Every exception, such as a missing file, a locked file or a denied path, becomes a
            ' False result; Err.Clear also resets the legacy Err object so later Err checks see no
            ' error.
            mRet = False
        End Try
        Return mRet
    End Function

    '-- 関数名       : Public Function PF_FolderExists
    '-- 機能         : 指定したフォルダが存在するか調べる、オリジナル関数
    '-- 返り値       : ブール値
    '-- 機能説明     : 指定されたファイルの存在をVisualBasicのディレクトリー関数を使用してTRUE/FALSEで返す。
    Public Function PF_FOLDEREXISTS(ByVal prmFolderPath As String) As Boolean
        ' Directory.Exists returns False for Nothing, empty or invalid paths and for a path that
        ' names a file, so it never raises here.
        Return System.IO.Directory.Exists(prmFolderPath)
    End Function

    ''' <summary>
    ''' Upgrades the main data database in steps keyed to the stored version. Each label below ends
    ''' by running straight into the next, so entering at any label runs that step and every later
    ''' one. Failures inside the many empty Catch blocks are ignored, while statements outside a Try
    ''' raise out of the sub and leave VERSION_INFO unchanged.
    ''' </summary>
    Public Sub PS_VERUP()
        Dim sTableData As New DataTable
        Dim dataAdapter As New OleDb.OleDbDataAdapter
        ' Set by the SMCARDFORM check: True when CtlType is already a 32-bit integer, so no column
        ' change is needed.
        Dim mDataChk As Boolean = False
        Dim sGetTable As New DataTable
        Dim sTableName As String = Nothing
        Dim sFileType As String = Nothing
        Dim sVerNo As String
        Dim i As Integer
        'ここから現在のバージョンのチェックを始める
        PD_SQLWORK = "select VERSION_INFO From SSSetting"                  'SQL文作成
        ' Reads the current schema version from SSSetting, which drives the jump below.
        sVerNo = PF_EXECUTESCALAR(PD_SQLWORK, 0, True)                                    'SQL文実行
        ' An empty result is treated as version 0, so the database is upgraded from the first
        ' step.
        If sVerNo = "" Then                                                                         'もしゼロならば
            sVerNo = "0"                                                                              'データを作る
        End If
        ' Cases are tested top to bottom and the first true one wins. Values below 100.0069 hit an
        ' empty case and fall out of the Select into ComOut1, the full upgrade. For example
        ' 100.0085 fails the first two tests, passes "< 100.0089" and jumps to COMOUT3. A value of
        ' 101.0230 reaches COMOUT14. At 101.0246 or above nothing runs. No case jumps to COMOUT13,
        ' which is only reached by falling through from COMOUT12.
        Select Case CDbl(sVerNo)                                                                    '現在のバージョンNO(データベース ＝sVerNo)
            'ここから変更が必要なバージョンNO
            Case Is < 100.0069                                                                      '100.0069以下の場合には、下のステップへ
            Case Is < 100.0081                                                                      '100.0081以下の場合には下のステップへ
                GoTo COMOUT2                                                                        '82ページツールサブメニュー変更(82ページ)
            Case Is < 100.0089
                GoTo COMOUT3
            Case Is < 100.0093
                GoTo COMOUT4
            Case Is < 100.0094
                GoTo COMOUT5
            Case Is < 101.0203
                GoTo COMOUT6
            Case Is < 101.0206
                GoTo COMOUT7
            Case Is < 101.0207
                GoTo COMOUT8
            Case Is < 101.021
                GoTo COMOUT9
            Case Is < 101.0217
                GoTo COMOUT10                                                                      '101.0217以下の場合には下のステップへ
            Case Is < 101.022
                GoTo COMOUT11                                                                      '101.022以下の場合には下のステップへ
            Case Is < 101.0226
                GoTo COMOUT12
            Case Is < 101.0237
                GoTo COMOUT14
            Case Is < 101.0245
                GoTo COMOUT15
            Case Is < 101.0246
                GoTo COMOUT16
            ' The database already has every change this sub knows, so nothing is touched.
            Case Else                                                                           'もう変換の必要はなし
                Exit Sub
        End Select
        '
        'ここからバージョンの変更が必要なデータベース
        'ここからは最終バージョン以外のアップデートプログラムを記載して行きます。
        '最終バージョンに反映するのと同じ手順
        '
        'バージョン１.0プロトタイプ１.0からの変更
        'ここでは、ver1.0のProtoType0.0069までを
        'ProType0.0081に変更する作業を記載
        'VERSION100.0081に変更する
ComOut1:
        ' Each label reopens the connection if needed because a jump may skip the earlier labels
        ' that opened it.
        If PD_connection_DATA.State = ConnectionState.Closed Then PD_connection_DATA.Open()
        ' The base PPImg table serves as a marker. If it already has ImgTransparent, the loop over
        ' all image tables is skipped.
        If PF_TABLE_FIELDCHECK("PPImg", "ImgTransparent", 0, Nothing) = False Then          '背面色透過チェック
            sGetTable = PD_connection_DATA.GetSchema("Tables")                              'テーブル一覧の格納
            For i = 0 To sGetTable.Rows.Count - 1                                               'テーブル数分ループ
                ' Left(..., 5) matches every table whose name starts with PPImg or PLImg, so
                ' suffixed copies of the image tables get the column too.
                Select Case Left(sGetTable.Rows(i).Item("TABLE_NAME").ToString, 5)                  '文字列が5文字のチェック
                    Case "PPImg", "PLImg"                                                           '項目追加を行う
                        ' Each matching table is checked on its own, so tables that already have
                        ' the column are left alone even when the base table did not.
                        If PF_TABLE_FIELDCHECK(sGetTable.Rows(i).Item("TABLE_NAME").ToString, _
                                                "ImgTransparent", 0, Nothing) = False Then      '該当のテーブルに項目がなければ
                            ' Errors from this ALTER are swallowed, so one table that cannot be
                            ' altered does not stop the others.
                            PD_SQLWORK = "Alter Table " & sGetTable.Rows(i).Item("TABLE_NAME").ToString & _
                            " Add Column ImgTransparent Bit Default 0"                          '追加プログラム
                            Try
                                PD_command_DATA.CommandText = PD_SQLWORK                     '追加用コマンド
                                PD_command_DATA.ExecuteNonQuery()                              '追加用コマンドの実行
                            Catch ux As Exception
                            End Try
                        End If
                End Select
            Next
            sGetTable.Dispose()
            sGetTable = Nothing
        End If
        '印刷字送り調整対応　2014/02/26
        If PF_TABLE_FIELDCHECK("UserCondition", "OrderBy", 0, Nothing) = False Then
            ' Not wrapped in Try: an error here raises out of PS_VERUP.
            PD_SQLWORK = "ALTER TABLE UserCondition ADD COLUMN OrderBy Nvarchar(255) Null"
            PD_command_DATA.CommandText = PD_SQLWORK
            PD_command_DATA.ExecuteNonQuery()
        End If
        'ver1.0.0082までの変更点
        If PF_TABLE_FIELDCHECK("PLTable", "NextPrintNo", 0, Nothing) = False Then          'PLtable次ページ項目の追加
            ' The three new columns must exist before the UPDATE below copies hNextCk and hNextNo
            ' into them, and the copy must run before those old columns are dropped, or their
            ' values are lost.
            PD_SQLWORK = "ALTER TABLE PLTable ADD COLUMN NextPrintNo INTEGER DEFAULT 0"
            PD_command_DATA.CommandText = PD_SQLWORK
            PD_command_DATA.ExecuteNonQuery()
            PD_SQLWORK = "ALTER TABLE PLTable ADD COLUMN NextPrintCheck Bit DEFAULT 0"
            PD_command_DATA.CommandText = PD_SQLWORK
            PD_command_DATA.ExecuteNonQuery()
            PD_SQLWORK = "ALTER TABLE PLTable ADD COLUMN UpdateName NVARCHAR(50) NULL"
            PD_command_DATA.CommandText = PD_SQLWORK
            PD_command_DATA.ExecuteNonQuery()
            ' Moves values row by row: NextPrintCheck takes hNextCk and NextPrintNo takes hNextNo.
            PD_SQLWORK = "UPDATE PLTable SET PLTable.NextPrintCheck = [hNextCk], PLTable.NextPrintNo = [hNextNo];"
            PD_command_DATA.CommandText = PD_SQLWORK
            PD_command_DATA.ExecuteNonQuery()
            ' hRecNam is dropped with no copy; UpdateName is added empty, not filled from it.
            PD_SQLWORK = "ALTER TABLE PLTable Drop COLUMN hNextCk"
            PD_command_DATA.CommandText = PD_SQLWORK
            PD_command_DATA.ExecuteNonQuery()
            PD_SQLWORK = "ALTER TABLE PLTable Drop COLUMN hNextNo"
            PD_command_DATA.CommandText = PD_SQLWORK
            PD_command_DATA.ExecuteNonQuery()
            PD_SQLWORK = "ALTER TABLE PLTable Drop COLUMN hRecNam"
            PD_command_DATA.CommandText = PD_SQLWORK
            PD_command_DATA.ExecuteNonQuery()
        End If
        ' These five DEFAULT changes run on every pass through ComOut1, not only when columns were
        ' added, and are not in Try, so a failure here ends the sub.
        PD_SQLWORK = "ALTER TABLE PLTable Alter Group1Item Set DEFAULT -1"
        PD_command_DATA.CommandText = PD_SQLWORK
        PD_command_DATA.ExecuteNonQuery()
        PD_SQLWORK = "ALTER TABLE PLTable Alter Group2Item Set DEFAULT -1"
        PD_command_DATA.CommandText = PD_SQLWORK
        PD_command_DATA.ExecuteNonQuery()
        PD_SQLWORK = "ALTER TABLE PLTable Alter Group3Item Set DEFAULT -1"
        PD_command_DATA.CommandText = PD_SQLWORK
        PD_command_DATA.ExecuteNonQuery()
        PD_SQLWORK = "ALTER TABLE PLTable Alter Group4Item Set DEFAULT -1"
        PD_command_DATA.CommandText = PD_SQLWORK
        PD_command_DATA.ExecuteNonQuery()
        PD_SQLWORK = "ALTER TABLE PLTable Alter Group5Item Set DEFAULT -1"
        PD_command_DATA.CommandText = PD_SQLWORK
        PD_command_DATA.ExecuteNonQuery()
        'ver1.0.0088までの変更点
        If PF_TABLE_FIELDCHECK("SWInOut", "InOutBlankLine", 0, Nothing) = False Then         '空行の削除項目の追加
            ' Adds InOutBlankLine only when it is missing, so reruns skip the ALTER.
            PD_SQLWORK = "ALTER TABLE SWInOut ADD COLUMN InOutBlankLine BIT DEFAULT 0"
            PD_command_DATA.CommandText = PD_SQLWORK
            PD_command_DATA.ExecuteNonQuery()
        End If
        'ver1.0.094以降の変更点
        If PF_TABLE_FIELDCHECK("SSSetting", "AutoNo", 0, Nothing) = False Then                   'オートナンバーの追加（２つ手順あり）
            ' The identity column must exist before the next statement can make it the primary
            ' key, so the two ALTERs must stay in this order.
            PD_SQLWORK = "ALTER TABLE SSSetting ADD COLUMN AutoNo INTEGER IDENTITY(1,1)"
            PD_command_DATA.CommandText = PD_SQLWORK
            PD_command_DATA.ExecuteNonQuery()
            PD_SQLWORK = "ALTER TABLE SSSetting ADD CONSTRAINT AutoNo PRIMARY KEY(AutoNo)"
            PD_command_DATA.CommandText = PD_SQLWORK
            PD_command_DATA.ExecuteNonQuery()
        End If
        'バージョン1.0.1.8以降の変更点
        If PF_TABLE_FIELDCHECK("PPPrinter", "DriverData", 0, Nothing) = False Then          'インストールされているプリンタードライバー自動取得機能の追加
            ' PPPrinter's ALTER is unguarded, while the PLPrinter one below is in a Try because
            ' that table may already have DriverData.
            PD_SQLWORK = "Alter Table PPPrinter Add Column DriverData LONGBINARY Null"
            PD_command_DATA.CommandText = PD_SQLWORK
            PD_command_DATA.ExecuteNonQuery()
            Try
                PD_SQLWORK = "Alter Table PLPrinter Add Column DriverData LONGBINARY Null"
                PD_command_DATA.CommandText = PD_SQLWORK
                PD_command_DATA.ExecuteNonQuery()
            Catch ex As Exception
                'すでに登録されていたらエラーになるだけなので、キャッチする
            End Try

            Dim sDataPath As String                                                             '文字型データパス
            ' For example, with sDataFolder "D:\Data\" and sMdbName "Main", the settings folder is
            ' "D:\Data\_PrinterSetting\Main\".
            sDataPath = PD_SYSTEM_SETTING.sDataFolder & "_PrinterSetting\" _
                & PD_SYSTEM_SETTING.sMdbName & "\"                                            'かり印刷設定ファイルを取得し、空のレコードに格納する
            ' Without the folder only this block's copying is skipped; the added columns stay empty
            ' and the later steps still run.
            If Not PF_FOLDEREXISTS(sDataPath) Then GoTo PRINTERSET_END                              '該当のフォルダーが無ければ、処理せず抜ける
            Dim sFilePath As String = ""                                                            'ファイルパスの格納
            Dim sFormNo As Integer = 0                                                         '帳票NOの取得
            Dim sSetNo As Integer = 0                                                          '設定項目NOの取得
            '共通処理　帳票やラベルの設定項目にある、プリンター設定の更新処理
            sTableName = "PPPrinter"
            sFileType = "Form"
            PD_SQLWORK = "SELECT * FROM " & sTableName
            ' The adapter is rebuilt for each table, and its SELECT * lets the command builder
            ' below generate the UPDATE used by dataAdapter.Update.
            dataAdapter = New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)            'テーブルからデータをセットアップする
            ' Without the command builder the adapter would have no UpdateCommand, and Update
            ' would fail once a row had been changed.
            Dim sysBuilder As New OleDb.OleDbCommandBuilder(dataAdapter)                                    'データfa更新用に設定する
            sGetTable = New DataTable
            dataAdapter.Fill(sGetTable)
            If sGetTable.Rows.Count > 0 Then
                Dim ix As Integer
                For ix = 0 To sGetTable.Rows.Count - 1
                    ' CInt of the ToString text raises if PFormNo or SettingNo is empty or not
                    ' numeric.
                    sFormNo = CInt(sGetTable.Rows(ix).Item("PFormNo").ToString)
                    sSetNo = CInt(sGetTable.Rows(ix).Item("SettingNo").ToString)
                    ' Builds the file name from the type prefix, a 5-digit form number and a
                    ' 3-digit setting number. For example, PFormNo 12 and SettingNo 3 give
                    ' "Form00012003.dat".
                    sFilePath = IO.Path.Combine(sDataPath, sFileType & sFormNo.ToString("00000") & sSetNo.ToString("000") & ".dat")
                    If System.IO.File.Exists(sFilePath) Then
                        ' Rows whose file is missing keep DriverData empty, and only rows with a
                        ' file are changed.
                        Dim fsReadData As New System.IO.FileStream( _
                            sFilePath, IO.FileMode.Open, IO.FileAccess.Read)
                        Try
                            ' An upper bound of Length - 1 gives an array of exactly Length bytes,
                            ' enough for the whole file.
                            Dim bin As Byte() = _
                                New Byte(fsReadData.Length - 1) {}
                            fsReadData.Read(bin, 0, CInt(fsReadData.Length))
                            fsReadData.Close()
                            ' Assigning the byte array marks the row as modified, and Update
                            ' writes it back to the LONGBINARY column.
                            sGetTable.Rows(ix).Item("DriverData") = bin
                        Finally
                            If Not fsReadData Is Nothing Then _
                                fsReadData.Dispose()
                        End Try
                    End If
                Next
            End If
            ' Sends only the changed rows back to PPPrinter; unchanged rows produce no SQL.
            dataAdapter.Update(sGetTable)
            ' Repeats the same load, fill and update for PLPrinter, with the "List" prefix in
            ' place of "Form".
            sTableName = "PLPrinter"
            sFileType = "List"
            PD_SQLWORK = "SELECT * FROM " & sTableName
            dataAdapter = New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)            'テーブルからデータをセットアップする
            sysBuilder = New OleDb.OleDbCommandBuilder(dataAdapter)                                    'データfa更新用に設定する
            sGetTable = New DataTable
            dataAdapter.Fill(sGetTable)
            If sGetTable.Rows.Count > 0 Then
                Dim ix As Integer
                For ix = 0 To sGetTable.Rows.Count - 1
                    sFormNo = CInt(sGetTable.Rows(ix).Item("PFormNo").ToString)
                    sSetNo = CInt(sGetTable.Rows(ix).Item("SettingNo").ToString)
                    sFilePath = IO.Path.Combine(sDataPath, sFileType & sFormNo.ToString("00000") & sSetNo.ToString("000") & ".dat")
                    If System.IO.File.Exists(sFilePath) Then
                        Dim fsReadData As New System.IO.FileStream( _
                            sFilePath, IO.FileMode.Open, IO.FileAccess.Read)
                        Try
                            Dim bin As Byte() = _
                                New Byte(fsReadData.Length - 1) {}
                            fsReadData.Read(bin, 0, CInt(fsReadData.Length))
                            fsReadData.Close()
                            sGetTable.Rows(ix).Item("DriverData") = bin
                        Finally
                            If Not fsReadData Is Nothing Then _
                                fsReadData.Dispose()
                        End Try
                    End If
                Next
            End If
            ' The table, builder and adapter are disposed only on this path; the jump to
            ' PRINTERSET_END leaves them as they are.
            dataAdapter.Update(sGetTable)
            sGetTable.Dispose()
            sysBuilder.Dispose()
            dataAdapter.Dispose()
        End If
PRINTERSET_END:
        ' Unlike the ImgTransparent block, no per-table check is made here, so any table that
        ' already has ImgLock just raises inside the empty Catch.
        If PF_TABLE_FIELDCHECK("PPImg", "ImgLock", 0, Nothing) = False Then          'ロックカラムフィールドチェック
            sGetTable = PD_connection_DATA.GetSchema("Tables")                              'テーブル一覧の格納
            For i = 0 To sGetTable.Rows.Count - 1                                               'テーブル数分ループ
                Select Case Left(sGetTable.Rows(i).Item("TABLE_NAME").ToString, 5)                  '文字列が5文字のチェック
                    Case "PPImg", "PLImg"                                                           '項目追加を行う
                        ' The column is added with default 0 to each table whose name starts with
                        ' PPImg or PLImg.
                        PD_SQLWORK = "Alter Table " & sGetTable.Rows(i).Item("TABLE_NAME").ToString & _
                        " Add Column ImgLock Bit Default 0"                                 '追加プログラム
                        Try
                            PD_command_DATA.CommandText = PD_SQLWORK                     '追加用コマンド
                            PD_command_DATA.ExecuteNonQuery()                              '追加用コマンドの実行
                        Catch ux As Exception
                        End Try
                End Select
            Next
            sGetTable.Dispose()
            sGetTable = Nothing
        End If
        ' Fills SMCARDFORM only to read the .NET type of CtlType. Int32 means the column is
        ' already an integer, so the ALTER is skipped.
        If PF_TABLEEXISTS("SMCARDFORM", 0, Nothing, True) Then
            dataAdapter = New OleDb.OleDbDataAdapter("Select * From SMCARDFORM", PD_connection_DATA)
            sTableData = New DataTable
            dataAdapter.Fill(sTableData)
            If sTableData.Columns("CtlType").DataType.Name = "Int32" Then
                mDataChk = True
            Else
                mDataChk = False
            End If
            sTableData.Dispose()
            dataAdapter.Dispose()
            If Not mDataChk Then                     '該当のテーブルに項目がなければ
                Try
                    ' Any error in the type change is ignored, and the upgrade goes on.
                    PD_SQLWORK = "Alter Table SMCARDFORM Alter Column CtlType Integer Default 0"
                    PD_command_DATA.CommandText = PD_SQLWORK                     '追加用コマンド
                    PD_command_DATA.ExecuteNonQuery()                              '追加用コマンドの実行
                Catch ex As Exception
                End Try
            End If
        End If
        ' One Try covers both Update_No additions. If the DYData step raises, the DYDataLines step
        ' is skipped, and the error is cleared and ignored.
        Try
            If PF_TABLE_FIELDCHECK("DYData", "Update_No", 0, Nothing) = False Then
                PD_SQLWORK = "Alter Table DYData Add Column Update_No Integer Default 0"
                PD_command_DATA.CommandText = PD_SQLWORK                     '追加用コマンド
                PD_command_DATA.ExecuteNonQuery()                              '追加用コマンドの実行
            End If
            If PF_TABLEEXISTS("DYDataLines", 0, Nothing, True) Then
                If PF_TABLE_FIELDCHECK("DYDataLines", "Update_No", 0, Nothing) = False Then
                    PD_SQLWORK = "Alter Table DYDataLines Add Column Update_No Integer Default 0"
                    PD_command_DATA.CommandText = PD_SQLWORK                     '追加用コマンド
                    PD_command_DATA.ExecuteNonQuery()                              '追加用コマンドの実行
                End If
            End If
        Catch ex As Exception
            Err.Clear()
        End Try
' Entry point for databases from 100.0069 up to below 100.0081.
COMOUT2:

        If PD_connection_DATA.State = ConnectionState.Closed Then PD_connection_DATA.Open()
        If PF_TABLEEXISTS("PLTable", 0, Nothing, True) Then
            Try
                ' Resizes 13 PLTable height columns to Single. All 13 share one Try, so the first
                ' failure skips the rest of them.
                PD_SQLWORK = "Alter Table PLTable Alter Column AllHead Single Default 0"
                PD_command_DATA.CommandText = PD_SQLWORK                     '追加用コマンド
                PD_command_DATA.ExecuteNonQuery()                              '追加用コマンドの実行
                PD_SQLWORK = "Alter Table PLTable Alter Column AllFoot Single Default 0"
                PD_command_DATA.CommandText = PD_SQLWORK                     '追加用コマンド
                PD_command_DATA.ExecuteNonQuery()                              '追加用コマンドの実行
                PD_SQLWORK = "Alter Table PLTable Alter Column PageHead Single Default 0"
                PD_command_DATA.CommandText = PD_SQLWORK                     '追加用コマンド
                PD_command_DATA.ExecuteNonQuery()                              '追加用コマンドの実行
                PD_SQLWORK = "Alter Table PLTable Alter Column PageFoot Single Default 0"
                PD_command_DATA.CommandText = PD_SQLWORK                     '追加用コマンド
                PD_command_DATA.ExecuteNonQuery()                              '追加用コマンドの実行
                PD_SQLWORK = "Alter Table PLTable Alter Column Group1Head Single Default 0"
                PD_command_DATA.CommandText = PD_SQLWORK                     '追加用コマンド
                PD_command_DATA.ExecuteNonQuery()                              '追加用コマンドの実行
                PD_SQLWORK = "Alter Table PLTable Alter Column Group1Foot Single Default 0"
                PD_command_DATA.CommandText = PD_SQLWORK                     '追加用コマンド
                PD_command_DATA.ExecuteNonQuery()                              '追加用コマンドの実行
                PD_SQLWORK = "Alter Table PLTable Alter Column Group2Head Single Default 0"
                PD_command_DATA.CommandText = PD_SQLWORK                     '追加用コマンド
                PD_command_DATA.ExecuteNonQuery()                              '追加用コマンドの実行
                PD_SQLWORK = "Alter Table PLTable Alter Column Group2Foot Single Default 0"
                PD_command_DATA.CommandText = PD_SQLWORK                     '追加用コマンド
                PD_command_DATA.ExecuteNonQuery()                              '追加用コマンドの実行
                PD_SQLWORK = "Alter Table PLTable Alter Column Group3Head Single Default 0"
                PD_command_DATA.CommandText = PD_SQLWORK                     '追加用コマンド
                PD_command_DATA.ExecuteNonQuery()                              '追加用コマンドの実行
                PD_SQLWORK = "Alter Table PLTable Alter Column Group3Foot Single Default 0"
                PD_command_DATA.CommandText = PD_SQLWORK                     '追加用コマンド
                PD_command_DATA.ExecuteNonQuery()                              '追加用コマンドの実行
                PD_SQLWORK = "Alter Table PLTable Alter Column Group4Head Single Default 0"
                PD_command_DATA.CommandText = PD_SQLWORK                     '追加用コマンド
                PD_command_DATA.ExecuteNonQuery()                              '追加用コマンドの実行
                PD_SQLWORK = "Alter Table PLTable Alter Column Group4Foot Single Default 0"
                PD_command_DATA.CommandText = PD_SQLWORK                     '追加用コマンド
                PD_command_DATA.ExecuteNonQuery()                              '追加用コマンドの実行
                PD_SQLWORK = "Alter Table PLTable Alter Column Group5Head Single Default 0"
                PD_command_DATA.CommandText = PD_SQLWORK                     '追加用コマンド
                PD_command_DATA.ExecuteNonQuery()                              '追加用コマンドの実行
                PD_SQLWORK = "Alter Table PLTable Alter Column Group5Foot Single Default 0"
                PD_command_DATA.CommandText = PD_SQLWORK                     '追加用コマンド
                PD_command_DATA.ExecuteNonQuery()                              '追加用コマンドの実行
                PD_SQLWORK = "Alter Table PLTable Alter Column Details Single Default 0"
                PD_command_DATA.CommandText = PD_SQLWORK                     '追加用コマンド
                PD_command_DATA.ExecuteNonQuery()                              '追加用コマンドの実行
            Catch ex As Exception

            End Try
        End If
' Each printer table gets its own Try, so a failure on PPPrinter does not stop the PLPrinter
' change.
COMOUT3:
        If PD_connection_DATA.State = ConnectionState.Closed Then PD_connection_DATA.Open()
        If PF_TABLEEXISTS("PPPrinter", 0, Nothing, True) Then
            Try
                ' Changes margintop to Single with default 0 when the table exists.
                PD_SQLWORK = "Alter Table PPPrinter Alter Column margintop Single Default 0"
                PD_command_DATA.CommandText = PD_SQLWORK                     '追加用コマンド
                PD_command_DATA.ExecuteNonQuery()                              '追加用コマンドの実行
            Catch ex As Exception
            End Try
        End If
        If PF_TABLEEXISTS("PLPrinter", 0, Nothing, True) Then
            Try
                PD_SQLWORK = "Alter Table PLPrinter Alter Column margintop Single Default 0"
                PD_command_DATA.CommandText = PD_SQLWORK                     '追加用コマンド
                PD_command_DATA.ExecuteNonQuery()                              '追加用コマンドの実行
            Catch ex As Exception
            End Try
        End If
' Adds the Required text column. Each table has its own Try, so an existing column only raises an
' ignored error.
COMOUT4:
        If PD_connection_DATA.State = ConnectionState.Closed Then PD_connection_DATA.Open()
        If PF_TABLEEXISTS("PPTable", 0, Nothing, True) Then
            Try
                PD_SQLWORK = "Alter Table PPTable ADD Column Required NVARCHAR(250) NULL"
                PD_command_DATA.CommandText = PD_SQLWORK                     '追加用コマンド
                PD_command_DATA.ExecuteNonQuery()                              '追加用コマンドの実行
            Catch ex As Exception
            End Try
        End If
        If PF_TABLEEXISTS("PLPrinter", 0, Nothing, True) Then
            Try
                PD_SQLWORK = "Alter Table PLTable add Column  Required NVARCHAR(250) NULL"
                PD_command_DATA.CommandText = PD_SQLWORK                     '追加用コマンド
                PD_command_DATA.ExecuteNonQuery()                              '追加用コマンドの実行
            Catch ex As Exception
            End Try
        End If
' Adds F_Simplicity to SMMask only when that table exists, and ignores any error.
COMOUT5:
        If PD_connection_DATA.State = ConnectionState.Closed Then PD_connection_DATA.Open()
        If PF_TABLEEXISTS("SMMask", 0, Nothing, True) Then
            Try
                PD_SQLWORK = "Alter Table SMMask ADD Column F_Simplicity NVARCHAR(10) NULL"
                PD_command_DATA.CommandText = PD_SQLWORK                     '追加用コマンド
                PD_command_DATA.ExecuteNonQuery()                              '追加用コマンドの実行
            Catch ex As Exception
            End Try
        End If
' Adds the Invisible flag to both report tables. Each is in its own Try, so reruns against
' existing columns are tolerated.
COMOUT6:
        If PD_connection_DATA.State = ConnectionState.Closed Then PD_connection_DATA.Open()
        If PF_TABLEEXISTS("PPTable", 0, Nothing, True) Then
            Try
                PD_SQLWORK = "Alter Table PPTable ADD Column Invisible bit  Default 0"
                PD_command_DATA.CommandText = PD_SQLWORK                     '追加用コマンド
                PD_command_DATA.ExecuteNonQuery()                              '追加用コマンドの実行
            Catch ex As Exception
            End Try
        End If
        If PF_TABLEEXISTS("PLTable", 0, Nothing, True) Then
            Try
                PD_SQLWORK = "Alter Table PLTable ADD Column Invisible bit  Default 0"
                PD_command_DATA.CommandText = PD_SQLWORK                     '追加用コマンド
                PD_command_DATA.ExecuteNonQuery()                              '追加用コマンドの実行
            Catch ex As Exception
            End Try
        End If
' No table check here: if SWInOut lacks a column or already has it, the ALTER just fails inside
' its Try.
COMOUT7:
        If PD_connection_DATA.State = ConnectionState.Closed Then PD_connection_DATA.Open()

        ' Two separate Try blocks, so InOutDigitCut is still tried when InOutSpaceCut already
        ' exists.
        Try
            PD_SQLWORK = "ALTER TABLE SWInOut ADD COLUMN InOutSpaceCut BIT DEFAULT 0"
            PD_command_DATA.CommandText = PD_SQLWORK                     '追加用コマンド
            PD_command_DATA.ExecuteNonQuery()                              '追加用コマンドの実行
        Catch ex As Exception
        End Try
        Try
            PD_SQLWORK = "ALTER TABLE SWInOut ADD COLUMN InOutDigitCut BIT DEFAULT 0"
            PD_command_DATA.CommandText = PD_SQLWORK                     '追加用コマンド
            PD_command_DATA.ExecuteNonQuery()                              '追加用コマンドの実行
        Catch ex As Exception
        End Try
' Adds InOutFieldCut to SWInOut and ignores the error if it is already present.
COMOUT8:
        If PD_connection_DATA.State = ConnectionState.Closed Then PD_connection_DATA.Open()

        Try
            PD_SQLWORK = "ALTER TABLE SWInOut ADD COLUMN InOutFieldCut BIT DEFAULT 0"
            PD_command_DATA.CommandText = PD_SQLWORK                     '追加用コマンド
            PD_command_DATA.ExecuteNonQuery()                              '追加用コマンドの実行
        Catch ex As Exception
        End Try
' Handles PPImg and PLImg in turn. i = 0 selects PPImg and i = 1 selects PLImg.
COMOUT9:
        If PD_connection_DATA.State = ConnectionState.Closed Then PD_connection_DATA.Open()
        ' Order matters. ImgTransparent is dropped, the AutoNo identity and key are added, then
        ' ImgTransparent is added again, so it ends up after AutoNo and every row's value goes
        ' back to default 0.
        For i = 0 To 1
            If i = 0 Then
                sTableName = "PPImg"
            Else
                sTableName = "PLImg"
            End If
            PD_SQLWORK = "Alter Table " & sTableName & " Drop Column ImgTransparent"
            Try
                PD_command_DATA.CommandText = PD_SQLWORK
                PD_command_DATA.ExecuteNonQuery()
            Catch ex As Exception
            End Try
            ' AutoNo must exist before the constraint below can refer to it. Each step has its own
            ' Try, so reruns where it exists fail quietly.
            PD_SQLWORK = "ALTER TABLE " & sTableName & " ADD COLUMN AutoNo INTEGER IDENTITY(1,1)"
            Try
                PD_command_DATA.CommandText = PD_SQLWORK
                PD_command_DATA.ExecuteNonQuery()
            Catch ex As Exception
            End Try
            ' The constraint uses the same name as the column, matching the SSSetting step above.
            PD_SQLWORK = "ALTER TABLE " & sTableName & " ADD CONSTRAINT AutoNo PRIMARY KEY(AutoNo)"
            Try
                PD_command_DATA.CommandText = PD_SQLWORK
                PD_command_DATA.ExecuteNonQuery()
            Catch ex As Exception
            End Try
            PD_SQLWORK = "Alter Table " & sTableName & " ADD Column ImgTransparent bit  Default 0"
            Try
                PD_command_DATA.CommandText = PD_SQLWORK                     '追加用コマンド
                PD_command_DATA.ExecuteNonQuery()                              '追加用コマンドの実行
            Catch ex As Exception
            End Try
        Next
        ' The later column-type changes reach every table whose name starts with PPImg or PLImg,
        ' not only the two base tables handled above.
        sGetTable = PD_connection_DATA.GetSchema("Tables")                              'テーブル一覧の格納
        For i = 0 To sGetTable.Rows.Count - 1                                               'テーブル数分ループ
            Select Case Left(sGetTable.Rows(i).Item("TABLE_NAME").ToString, 5)                  '文字列が5文字のチェック
                Case "PPImg", "PLImg"                                                           '項目追加を行う
                    ' Five ALTERs per image table, each in its own Try, so one failure does not
                    ' skip the remaining columns.
                    PD_SQLWORK = "Alter Table " & sGetTable.Rows(i).Item("TABLE_NAME").ToString & _
                    " Alter Column ImgFontSize Single Default 0"
                    Try
                        PD_command_DATA.CommandText = PD_SQLWORK                     '追加用コマンド
                        PD_command_DATA.ExecuteNonQuery()                              '追加用コマンドの実行
                    Catch ux As Exception
                    End Try
                    PD_SQLWORK = "Alter Table " & sGetTable.Rows(i).Item("TABLE_NAME").ToString & _
                    " Alter Column ImgLine Integer Default 0"
                    Try
                        PD_command_DATA.CommandText = PD_SQLWORK                     '追加用コマンド
                        PD_command_DATA.ExecuteNonQuery()                              '追加用コマンドの実行
                    Catch ux As Exception
                    End Try
                    PD_SQLWORK = "Alter Table " & sGetTable.Rows(i).Item("TABLE_NAME").ToString & _
                    " Alter Column ImgBarElementWidth Single Default 0"
                    Try
                        PD_command_DATA.CommandText = PD_SQLWORK                     '追加用コマンド
                        PD_command_DATA.ExecuteNonQuery()                              '追加用コマンドの実行
                    Catch ux As Exception
                    End Try
                    PD_SQLWORK = "Alter Table " & sGetTable.Rows(i).Item("TABLE_NAME").ToString & _
                    " Alter Column ImgBarWidth Single Default 0"
                    Try
                        PD_command_DATA.CommandText = PD_SQLWORK                     '追加用コマンド
                        PD_command_DATA.ExecuteNonQuery()                              '追加用コマンドの実行
                    Catch ux As Exception
                    End Try
                    PD_SQLWORK = "Alter Table " & sGetTable.Rows(i).Item("TABLE_NAME").ToString & _
                    " Alter Column ImgBarCharGap Single Default 0"
                    Try
                        PD_command_DATA.CommandText = PD_SQLWORK                     '追加用コマンド
                        PD_command_DATA.ExecuteNonQuery()                              '追加用コマンドの実行
                    Catch ux As Exception
                    End Try
            End Select
        Next
        sGetTable.Dispose()
        sGetTable = Nothing
' Entry point for databases from 101.021 up to below 101.0217.
COMOUT10:
        If PD_connection_DATA.State = ConnectionState.Closed Then PD_connection_DATA.Open()

        ' Runs the same linkage-column steps for PPTable and then PLTable.
        For i = 0 To 1
            If i = 0 Then
                sTableName = "PPTable"
            Else
                sTableName = "PLTable"
            End If
            ' Each column add has its own Try, so the UPDATE below still runs when the columns
            ' already exist.
            PD_SQLWORK = "Alter Table " & sTableName & " Add Column LinkageSetting Long Default 0"
            Try
                PD_command_DATA.CommandText = PD_SQLWORK
                PD_command_DATA.ExecuteNonQuery()
            Catch ex As Exception
            End Try
            PD_SQLWORK = "ALTER TABLE " & sTableName & " ADD Column OutputPrinter Bit Default 1"
            Try
                PD_command_DATA.CommandText = PD_SQLWORK
                PD_command_DATA.ExecuteNonQuery()
            Catch ex As Exception
            End Try
            ' Sets every existing row, not only new ones, because adding a column with a default
            ' leaves existing rows NULL in this database engine.
            PD_SQLWORK = "Update " & sTableName & " Set LinkageSetting = 0, OutputPrinter = True"
            Try
                PD_command_DATA.CommandText = PD_SQLWORK
                PD_command_DATA.ExecuteNonQuery()
            Catch ex As Exception
            End Try
            ' Changes only the default for new rows; existing NULL Class values are filled by the
            ' next statement.
            PD_SQLWORK = "ALTER TABLE " & sTableName & " ALTER Class SET DEFAULT ""1234567890"""
            Try
                PD_command_DATA.CommandText = PD_SQLWORK
                PD_command_DATA.ExecuteNonQuery()
            Catch ex As Exception
            End Try
            ' Only rows where Class is NULL get the value, so rows that already have a Class keep
            ' it.
            PD_SQLWORK = "Update " & sTableName & " Set Class = 1234567890 Where IsNull(Class)"
            Try
                PD_command_DATA.CommandText = PD_SQLWORK
                PD_command_DATA.ExecuteNonQuery()
            Catch ex As Exception
            End Try
        Next
        ' Creates the linkage header table in one statement. If the table already exists, CREATE
        ' fails inside the Try and the existing table is kept.
        PD_SQLWORK = "CREATE TABLE SWDataLinkage ( ID  INTEGER IDENTITY(1,1) PRIMARY KEY, "
        PD_SQLWORK += "LinkageNo Long Null Default 0, "
        PD_SQLWORK += "LinkageName NvarChar(255) Null, "
        PD_SQLWORK += "LinkagePath NvarChar(255) Null, "
        PD_SQLWORK += "LinkageTimeStamp Byte Null Default 0, "
        PD_SQLWORK += "LinkageType Byte Null Default 0, "
        PD_SQLWORK += "LinkageFieldDelimiter Byte Null Default 0, "
        PD_SQLWORK += "LinkageTextDelimiter Byte Null Default 0, "
        PD_SQLWORK += "LinkageHeader Byte Null Default 0, "
        PD_SQLWORK += "LinkageWriting Byte Null Default 0, "
        PD_SQLWORK += "LinkageComment NvarChar(255) Null, "
        PD_SQLWORK += "LinkageCode Byte Null Default 0)"
        Try
            PD_command_DATA.CommandText = PD_SQLWORK
            PD_command_DATA.ExecuteNonQuery()
        Catch ex As Exception
        End Try
        ' The child table for linkage fields shares LinkageNo with SWDataLinkage, and LinkageOrder
        ' gives the field order.
        PD_SQLWORK = "CREATE TABLE SWDataLinkageField ( ID  INTEGER IDENTITY(1,1) PRIMARY KEY, "
        PD_SQLWORK += "LinkageNo Long Null Default 0, "
        PD_SQLWORK += "LinkageOrder Long Null Default 0, "
        PD_SQLWORK += "LinkageField NvarChar(255) Null, "
        PD_SQLWORK += "LinkageCharacter Byte Null Default 1, "
        PD_SQLWORK += "LinkageFullHalf Byte Null Default 0, "
        PD_SQLWORK += "LinkageDigit Long Null Default 0, "
        PD_SQLWORK += "LinkageType Byte Null Default 0, "
        PD_SQLWORK += "LinkageValue NvarChar(255) Null)"
        Try
            PD_command_DATA.CommandText = PD_SQLWORK
            PD_command_DATA.ExecuteNonQuery()
        Catch ex As Exception
        End Try
COMOUT11:

        If PD_connection_DATA.State = ConnectionState.Closed Then PD_connection_DATA.Open()
        ' These columns depend on SWDataLinkage, which is created at COMOUT10, so entering here on
        ' a database without it just raises ignored errors.
        PD_SQLWORK = "Alter TABLE SWDataLinkage Add Column LinkageAlertTime Single Default 0"
        Try
            PD_command_DATA.CommandText = PD_SQLWORK
            PD_command_DATA.ExecuteNonQuery()
        Catch ex As Exception
        End Try
        ' Default -1 is applied to existing rows by the UPDATE below.
        PD_SQLWORK = "Alter TABLE SWDataLinkage Add Column LinkageTimeStampField Long Default -1"
        Try
            PD_command_DATA.CommandText = PD_SQLWORK
            PD_command_DATA.ExecuteNonQuery()
        Catch ex As Exception
        End Try
        ' Sets both new columns on every existing row, since adding a column with a default does
        ' not fill existing rows.
        PD_SQLWORK = "Update SWDataLinkage Set LinkageTimeStampField = -1, LinkageAlertTime = 0"
        Try
            PD_command_DATA.CommandText = PD_SQLWORK
            PD_command_DATA.ExecuteNonQuery()
        Catch ex As Exception
        End Try
' Adds PostalNormal only when SWDropSetting exists, and ignores any error.
COMOUT12:
        If PD_connection_DATA.State = ConnectionState.Closed Then PD_connection_DATA.Open()
        If PF_TABLEEXISTS("SWDropSetting", 0, Nothing, True) Then
            PD_SQLWORK = "Alter Table SWDropSetting Add Column PostalNormal Bit Default 0"
            Try
                PD_command_DATA.CommandText = PD_SQLWORK
                PD_command_DATA.ExecuteNonQuery()
            Catch ex As Exception
            End Try
        End If
' Reached only by falling through from COMOUT12, since no case in the version Select jumps here.
COMOUT13:
        ' Rebuilds WarifuImage on the PDCONNECTION_HOJYO side when its column count differs from
        ' PPImg in the data database, using the count as a sign that the layout has changed.
        If PF_TABLEEXISTS("WarifuImage", 2, Nothing, False) Then
            PD_SQLWORK = "Select * From PPImg"
            dataAdapter = New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
            sTableData = New DataTable
            dataAdapter.Fill(sTableData)
            ' intA is PPImg's column count from the data connection, and intB below is
            ' WarifuImage's column count from PDCONNECTION_HOJYO.
            Dim intA As Integer = sTableData.Columns.Count
            PD_SQLWORK = "Select * From WarifuImage"
            dataAdapter = New OleDb.OleDbDataAdapter(PD_SQLWORK, PDCONNECTION_HOJYO)
            sTableData = New DataTable
            dataAdapter.Fill(sTableData)
            Dim intB As Integer = sTableData.Columns.Count
            Dim strSELECT As String = ""
            ' Builds the column list used to copy old rows back, leaving out AutoNo and Lengs. For
            ' example, columns AutoNo, ImgName and ImgX give "ImgName, ImgX".
            For i = 0 To sTableData.Columns.Count - 1
                Select Case sTableData.Columns(i).ColumnName.ToString
                    ' AutoNo is left out so the rebuilt table assigns its own identity values, and
                    ' Lengs is not carried over.
                    Case "AutoNo", "Lengs"
                    Case Else
                        If "" <> strSELECT Then strSELECT &= ", "
                        strSELECT &= sTableData.Columns(i).ColumnName.ToString
                End Select
            Next

            sTableData.Dispose()
            dataAdapter.Dispose()
            ' Equal counts leave WarifuImage alone, even if the column names differ.
            If intA <> intB Then
                If PDCONNECTION_HOJYO.State = ConnectionState.Closed Then PDCONNECTION_HOJYO.Open()
                ' The backup must be made before the drop. The old rows are reinserted from it and
                ' it is dropped last.
                PD_SQLWORK = "Select * Into WarifuImage_Back From WarifuImage"
                Call PF_EXECUTENONQUERY(PD_SQLWORK, 2, True)
                PD_SQLWORK = "Drop Table WarifuImage"
                Call PF_EXECUTENONQUERY(PD_SQLWORK, 2, True)
                ' The [path.mdb].[table] form reads PPImg straight from the data database file, so
                ' WarifuImage takes PPImg's current column layout.
                PD_SQLWORK = "Select * Into WarifuImage From [" & PD_SYSTEM_SETTING.sDataFolder & PD_SYSTEM_SETTING.sMdbName & ".mdb].[PPImg]"
                Call PF_EXECUTENONQUERY(PD_SQLWORK, 2, True)
                ' Copies back only the columns listed in strSELECT, so every one of them must also
                ' exist in the new layout or the INSERT fails.
                PD_SQLWORK = "Insert Into WarifuImage (" & strSELECT & ") Select " & strSELECT & " From WarifuImage_Back"
                Call PF_EXECUTENONQUERY(PD_SQLWORK, 2, True)
                ' ImgBarType has no value in the reinserted old rows, so NULLs are set to 0.
                PD_SQLWORK = "Update WarifuImage Set ImgBarType = 0 Where ImgBarType Is Null"
                Call PF_EXECUTENONQUERY(PD_SQLWORK, 2, True)
                ' Removes the backup only after the reinsert and the ImgBarType fix have both run.
                PD_SQLWORK = "Drop Table WarifuImage_Back"
                Call PF_EXECUTENONQUERY(PD_SQLWORK, 2, True)
                If PDCONNECTION_HOJYO.State = ConnectionState.Open Then PDCONNECTION_HOJYO.Close()
            End If
        End If
' Entry point for databases from 101.0226 up to below 101.0237.
COMOUT14:
        'Ver1.0.1.0237 add sta <2016.02.19 ファイルを出力設定による連結項目設定>
        If PD_connection_DATA.State = ConnectionState.Closed Then PD_connection_DATA.Open()
        If PF_TABLEEXISTS("SWInOut", 0, Nothing, True) Then
            PD_SQLWORK = "Alter Table SWInOut Add Column InOutNotQuotation Bit Default 0"
            Try
                PD_command_DATA.CommandText = PD_SQLWORK
                PD_command_DATA.ExecuteNonQuery()
            Catch ex As Exception
            End Try
        End If
        ' First point where VERSION_INFO is written. It is not in Try, so a failure ends the sub
        ' before any later step.
        PD_SQLWORK = "Update SSSetting Set VERSION_INFO=101.0237"
        PD_command_DATA.CommandText = PD_SQLWORK
        PD_command_DATA.ExecuteNonQuery()
        'Ver1.0.1.0237 add end <2016.02.19 ファイルを出力設定による連結項目設定>
COMOUT15:
        '行番号ゼロパディング対応バージョンアップ
        If PD_connection_DATA.State = ConnectionState.Closed Then PD_connection_DATA.Open()
        ' Adds InOutPrintNoZeroPad to SWInOut when the table exists, and ignores the error if the
        ' column is already there.
        If PF_TABLEEXISTS("SWInOut", 0, Nothing, True) Then
            PD_SQLWORK = "Alter Table SWInOut Add Column InOutPrintNoZeroPad  NvarChar(2) Default '" & "'"
            Try
                PD_command_DATA.CommandText = PD_SQLWORK
                PD_command_DATA.ExecuteNonQuery()
            Catch ex As Exception
            End Try
        End If
        ' Records 101.0245 before the final step, so if COMOUT16 fails, the next run enters at
        ' COMOUT16.
        PD_SQLWORK = "Update SSSetting Set VERSION_INFO=101.0245"
        PD_command_DATA.CommandText = PD_SQLWORK
        PD_command_DATA.ExecuteNonQuery()
' Entry point for databases from 101.0245 up to below 101.0246, and the last step for every other
' path.
COMOUT16:
        If PD_connection_DATA.State = ConnectionState.Closed Then PD_connection_DATA.Open()
        If PF_TABLEEXISTS("SWInOut", 0, Nothing, True) Then
            ' The four columns are added one at a time, each in its own Try, so the UPDATE below
            ' can run even if some already exist.
            PD_SQLWORK = "Alter Table SWInOut Add Column InOutFileType  NvarChar(5) Default " & "'" & "'"
            Try
                PD_command_DATA.CommandText = PD_SQLWORK
                PD_command_DATA.ExecuteNonQuery()
            Catch ex As Exception
            End Try
            PD_SQLWORK = "Alter Table SWInOut Add Column InOutKugiriMoji  NvarChar(5) Default " & "'" & "'"
            Try
                PD_command_DATA.CommandText = PD_SQLWORK
                PD_command_DATA.ExecuteNonQuery()
            Catch ex As Exception
            End Try
            PD_SQLWORK = "Alter Table SWInOut Add Column InOutQuotation  NvarChar(10) Default " & "'" & "'"
            Try
                PD_command_DATA.CommandText = PD_SQLWORK
                PD_command_DATA.ExecuteNonQuery()
            Catch ex As Exception
            End Try
            PD_SQLWORK = "Alter Table SWInOut Add Column InOutEncode NvarChar(10) Default " & "'" & "'"
            Try
                PD_command_DATA.CommandText = PD_SQLWORK
                PD_command_DATA.ExecuteNonQuery()
            Catch ex As Exception
            End Try
            ' Fills the new columns from the old ones. InOutType 'TextCsv' gives Text, ',' and
            ' Shift-JIS; 'TextTab' gives Text, 'Tab' and Unicode; 'Excel' gives Excel with empty
            ' delimiter and encoding. InOutNotQuotation = -1 (true in this engine) gives
            ' 'Nothing', and any other value gives a double-quote character, written as the
            ' doubled quote.
            PD_SQLWORK = "Update SWInOut Set " & _
                                " InoutFileType=IIf(InOutType ='Excel', 'Excel', 'Text')," & _
                                "InOutKugiriMoji=IIf(InOutType ='Excel', '', IIf(InOutType ='TextCsv', ',', 'Tab'))," & _
                                "InOutQuotation=IIf(InOutNotQuotation =-1, 'Nothing', '""')," & _
                                "InOutEncode=IIf(InOutType ='Excel', '', IIf(InOutType ='TextTab', 'Unicode', 'Shift-JIS'))"
            Try
                PD_command_DATA.CommandText = PD_SQLWORK
                PD_command_DATA.ExecuteNonQuery()
            Catch ex As Exception
            End Try
        End If
        ' Final version stamp. Any value at or above 101.0246 makes the next call exit at Case
        ' Else.
        PD_SQLWORK = "Update SSSetting Set VERSION_INFO=101.0246"
        PD_command_DATA.CommandText = PD_SQLWORK
        PD_command_DATA.ExecuteNonQuery()
        '宛先ファイル→出力ファイル対応 Up End 2018.07.13
    End Sub
    ''' <summary>
    ''' Brings the database on PDCONNECTION_HOJYO up to date with no version number. Each table and
    ''' column is checked for first, so the sub can run on every start.
    ''' </summary>
    Public Sub PS_VERUPHOJYO()
        Dim strSQL As String = Nothing
        Dim i As Integer
        ' Opened here and closed at the end of the sub, so callers need not hold this connection
        ' open.
        If PDCONNECTION_HOJYO.State = ConnectionState.Closed Then PDCONNECTION_HOJYO.Open()
        ' The seed rows are inserted only when the table is first created, so reruns do not add
        ' duplicates.
        If PF_TABLEEXISTS("MailSectionMove", 2, Nothing, True) = False Then
            strSQL = "CREATE TABLE MailSectionMove (ID INTEGER IDENTITY(1,1) PRIMARY KEY,MoveNumber NvarChar(10) Null)"
            PDCOMMAND_HOJYO.CommandText = strSQL
            PDCOMMAND_HOJYO.ExecuteNonQueryAsync()
            ' Seeds '00', '08' and '09' here, then '80' to '89' in the loop, 13 rows in all.
            strSQL = "Insert Into MailSectionMove (MoveNumber) Values('00')"
            PDCOMMAND_HOJYO.CommandText = strSQL
            PDCOMMAND_HOJYO.ExecuteNonQueryAsync()
            strSQL = "Insert Into MailSectionMove (MoveNumber) Values('08')"
            PDCOMMAND_HOJYO.CommandText = strSQL
            PDCOMMAND_HOJYO.ExecuteNonQueryAsync()
            strSQL = "Insert Into MailSectionMove (MoveNumber) Values('09')"
            PDCOMMAND_HOJYO.CommandText = strSQL
            PDCOMMAND_HOJYO.ExecuteNonQueryAsync()
            ' i.ToString gives two-digit text from 80 to 89, so the values match the zero-padded
            ' style of the rows above.
            For i = 80 To 89
                strSQL = "Insert Into MailSectionMove (MoveNumber) Values('" & i.ToString & "')"
                PDCOMMAND_HOJYO.CommandText = strSQL
                PDCOMMAND_HOJYO.ExecuteNonQueryAsync()
            Next
        End If
        ' Creates YMT_QNO with its range columns only when it is missing. The LoopOK check below
        ' runs either way.
        If PF_TABLEEXISTS("YMT_QNO", 2, Nothing, True) = False Then
            strSQL = "CREATE TABLE YMT_QNO " & _
                    "(ID INTEGER IDENTITY(1,1) PRIMARY KEY,YMT_ID Integer Null,YMT_TEXT NVARCHAR(50) NULL" & _
                    ",YMT_MIN FLOAT NULL DEFAULT 0,YMT_MAX FLOAT NULL DEFAULT 0,YMT_NO FLOAT NULL DEFAULT 0)"
            PDCOMMAND_HOJYO.CommandText = strSQL
            PDCOMMAND_HOJYO.ExecuteNonQueryAsync()
        End If
        ' An empty True branch means only a missing LoopOK leads to the ALTER.
        If PF_TABLE_FIELDCHECK("YMT_QNO", "LoopOK", 2, Nothing) = True Then
        Else
            strSQL = "Alter Table YMT_QNO Add Column LoopOK Bit Default 0"
            PDCOMMAND_HOJYO.CommandText = strSQL
            PDCOMMAND_HOJYO.ExecuteNonQueryAsync()
        End If

        ' Closed only if it is still open, so a connection already closed elsewhere does not raise
        ' here.
        If PDCONNECTION_HOJYO.State = ConnectionState.Open Then PDCONNECTION_HOJYO.Close()
    End Sub
    ''' <summary>
    ''' Adds the PrintJob table to the database on PDCONNECTION_POST if it is missing, then closes
    ''' that connection.
    ''' </summary>
    Public Sub PS_VERUPYBFILE()
        Dim strSQL As String = Nothing
        ' Holds any CREATE TABLE exception; it is stored and not read again, so the failure goes
        ' no further.
        Dim exIgnored As Exception
        If PDCONNECTION_POST.State = ConnectionState.Closed Then PDCONNECTION_POST.Open()
        ' Unlike the other existence checks here, this one passes the connection object itself as
        ' the third argument.
        If Not PF_TABLEEXISTS("PrintJob", 3, PDCONNECTION_POST, True) Then
            strSQL = "CREATE TABLE PrintJob (ID INTEGER IDENTITY(1,1) PRIMARY KEY," & _
                     "PrinterName Nvarchar(255) Null," & _
                     "JobName NVARCHAR(255) NULL," & _
                     "StartTime Datetime Null)"
            Try
                PDCOMMAND_POST.CommandText = strSQL
                PDCOMMAND_POST.ExecuteNonQuery()
            Catch ex As Exception
                exIgnored = ex
            End Try
        End If
        ' Closed on every path, whether the table was created, already existed, or creation
        ' failed.
        PDCONNECTION_POST.Close()
    End Sub

End Module
