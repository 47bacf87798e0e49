' Runs batch maintenance on the Access databases named in a Shift_JIS list file in
' customSaveFolder, with this progress form showing the work. S_RET_PAPERRESET opens each listed
' .mdb through the ACE OLE DB provider. For every row in PPPrinter and then PLPrinter, it rebuilds
' the stored printer driver data (a DEVMODE block) against the installed printer and writes the
' rows back. S_RET_VERCLEAR sets VERSION_INFO to 0 in each database's SSSetting. Both show
' progress in labelBackup, log outcomes through S_TEXTREC to a timestamped history file, skip a
' database that is missing or will not open, and end by closing and then disposing the form.
Imports System.IO
Imports System.Text
Imports System.Data.OleDb
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices

Partial Public Class dRCProgres
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' For each listed database, replays each printer row's stored DriverData on its printer,
    ''' reselects the stored paper size and source by name, and stores the DEVMODE the driver then
    ''' produces, so the saved data matches the installed driver. Rows whose printer is absent or
    ''' whose DriverData is empty stay unchanged.
    ''' </summary>
    Private Sub S_RET_PAPERRESET()
        Dim adpMax As OleDbDataAdapter
        Dim dcbMax As OleDbCommandBuilder
        Dim dbConnMax As New OleDb.OleDbConnection()
        dcbMax = New OleDb.OleDbCommandBuilder
        adpMax = New OleDb.OleDbDataAdapter
        Dim psS As PaperSize
        Dim psrcS As PaperSource
        Dim gllhDevMode, gllpDevMode, gllDevMode As IntPtr
        Dim lpData As Byte()
        Dim enc As Encoding
        Dim nBytes As Integer
        Dim ParBase As Integer
        Dim lines() As String
        Dim gllhPrinter As IntPtr
        Dim gllhPrintTray, gllpPrintTray As IntPtr
        Dim lpdataX() As Byte
        Dim dtMax As New DataTable
        Dim sSql As String, sSqlM As String, sBuckSqM As String, sPath As String, sM As String, sTempPath As String
        Dim sSt As String


        sSql = ""
        sSqlM = ""
        sM = ""
        ' History file path; the yyyyMMdd-HHmmss- prefix gives each run its own file, to the
        ' second. Every record passed to S_TEXTREC has three comma-separated fields: time,
        ' message, and OK or Err. customSaveFolder is joined without a separator, so it must
        ' already end with one.
        sBuckSqM = customSaveFolder & Format(Now, "yyyyMMdd-HHmmss-") & "用紙情報調整履歴.csv"

        ' マウスカーソルを待機にする
        Me.Cursor = Cursors.WaitCursor

        ' The list holds one database base name per line, and ".mdb" is appended below.
        ' ReadAllLines sits outside any Try, so a missing list file throws out of this method
        ' before any database is opened.
        sPath = customSaveFolder & "_MaskList.Ap"
        enc = System.Text.Encoding.GetEncoding("shift_jis")
        'ファイルをすべて読み込む
        lines = IO.File.ReadAllLines(sPath, enc)
        sSt = ""
        sTempPath = ""

        ParBase = lines.Length

        ' One PrintDocument serves every row of every database. The size and source loops assign
        ' only on a match, and SetHdevmode is skipped when the stored data is larger than the
        ' driver reports. In those cases the row falls back to the printer's defaults, since its
        ' settings are reset first.
        Dim psX As New System.Drawing.Printing.PrintDocument()
        psS = Nothing
        psrcS = Nothing

        gllhDevMode = IntPtr.Zero
        gllpDevMode = IntPtr.Zero
        gllhPrintTray = IntPtr.Zero
        gllpPrintTray = IntPtr.Zero
        gllhPrinter = IntPtr.Zero
        gllDevMode = IntPtr.Zero

        For I As Integer = 0 To lines.Length - 1
            ' DoEvents lets the form handle input so S_CANCEL can change. It is checked only here,
            ' between databases, so a cancel takes effect after the current database is fully
            ' processed, and the close at the end still runs.
            Application.DoEvents()
            If S_CANCEL = True Then
                Exit For
            End If
            ' Progress shows the base name and its position; for example, the second of five lines
            ' reads "(2/5)".
            labelBackup.Text = lines(I) & " 用紙情報調整(" & (I + 1) & "/" & lines.Length & ")"
            labelFileName.Text = ""
            Me.Refresh()
            sTempPath = customSaveFolder & lines(I) & ".mdb"
            ' A missing file is logged and the loop moves on to the next name.
            If PF_FILEEXISTS(sTempPath) = False Then
                'ファイルが存在しない場合、履歴に書き込む
                S_TEXTREC(sBuckSqM, Now & ",リストにあるデータ(" & lines(I) & ")が保存先フォルダに存在しません。,Err")
            Else
                Try
                    ' OLE DBでACCESSに接続する
                    dbConnMax = New OleDb.OleDbConnection("PROVIDER=Microsoft.ACE.OLEDB.12.0;Data Source=" & sTempPath)
                    ' データベースのオープン
                    dbConnMax.Open()

                Catch ex As Exception
                    'オープンできない場合、履歴に書き込む
                    S_TEXTREC(sBuckSqM, Now & ",(" & lines(I) & ")がオープンできません。,Err")
                    ' Jumps to the label just before Next, skipping both tables of this database.
                    GoTo nextsyori
                End Try

                Try
                    ' Rows are processed, and logged, in PFormNo then SettingNo order. Any failure
                    ' in this block, including a missing table or a failed Update, lands in the
                    ' Catch below, and the PLPrinter pass still runs.
                    sSqlM = "Select * From PPPrinter Order By PFormNo, SettingNo"
                    adpMax = New OleDb.OleDbDataAdapter(sSqlM, dbConnMax)
                    dtMax = New DataTable
                    adpMax.Fill(dtMax)
                    ' With no rows the Update step is skipped, but the table and adapter are still
                    ' disposed.
                    If 0 < dtMax.Rows.Count Then
                        For j As Integer = 0 To dtMax.Rows.Count - 1
                            labelFileName.Text = dtMax.Rows(j).Item("PFormNo").ToString & ":" & dtMax.Rows(j).Item("PFormName").ToString
                            labelFileName.Refresh()
                            ' An uninstalled printer leaves the row's DriverData as it was, and no
                            ' printer handle is opened for it.
                            If S_PRINTERCHECK(dtMax.Rows(j).Item("PrinterName").ToString) = False Then
                                S_TEXTREC(sBuckSqM, Now & ",(" & lines(I) & ")の印刷書式 = " & dtMax.Rows(j).Item("PFormNo").ToString & "のプリンタ「" & dtMax.Rows(j).Item("PrinterName").ToString & "」がインストールされていません。,Err")
                            Else
                                ' Fresh settings for each row, so nothing from the previous row's
                                ' printer, DEVMODE, size or source carries over; the page settings
                                ' are then built from them.
                                psX.PrinterSettings = New PrinterSettings()
                                psX.PrinterSettings.PrinterName = dtMax.Rows(j).Item("PrinterName").ToString
                                psX.DefaultPageSettings = New PageSettings(psX.PrinterSettings)
                                ' A DBNull column gives "" from ToString, so this catches rows
                                ' with no stored data. A Byte() value gives its type name instead
                                ' and passes on.
                                If "" = dtMax.Rows(j).Item("DriverData").ToString Then
                                    S_TEXTREC(sBuckSqM, Now & ",(" & lines(I) & ")の印刷書式 = " & dtMax.Rows(j).Item("PFormNo").ToString & "の用紙情報が保存されていません。,Err")
                                Else
                                    Try
                                        ' Reset so that the Finally closes only a handle that
                                        ' OpenPrinter set for this row.
                                        gllhPrinter = IntPtr.Zero
                                        ' A DriverData value that is not a byte array throws here
                                        ' and is logged by the outer Catch as data that could not
                                        ' be read.
                                        lpdataX = CType(dtMax.Rows(j).Item("DriverData"), Byte())
                                        'Byte配列をIntPtr型へ変換する。
                                        If OpenPrinter(dtMax.Rows(j).Item("PrinterName").ToString, gllhPrinter, IntPtr.Zero) = False Then
                                            'プリンタがオープンできない場合は履歴に書き込む
                                            S_TEXTREC(sBuckSqM, Now & ",(" & lines(I) & ")の印刷書式 = " & dtMax.Rows(j).Item("PFormNo").ToString & "のプリンタ「" & dtMax.Rows(j).Item("PrinterName").ToString & "」がオープンできません。,Err")
                                        Else
                                            ' With null buffers and mode 0, DocumentProperties
                                            ' returns the number of bytes the driver's full
                                            ' DEVMODE needs. That size both gates the stored data
                                            ' and sets the length written back.
                                            nBytes = DocumentProperties(Me.Handle, gllhPrinter, dtMax.Rows(j).Item("PrinterName").ToString, IntPtr.Zero, IntPtr.Zero, 0)

                                            ' The stored settings are applied only when they fit
                                            ' within the size the installed driver reports.
                                            ' Otherwise the row is rebuilt from the printer's
                                            ' default settings.
                                            If lpdataX.Length <= nBytes Then
                                                ' The buffer is sized to the driver's full size, but
                                                ' only the stored bytes are copied in; it is freed
                                                ' right after SetHdevmode returns.
                                                gllDevMode = Marshal.AllocHGlobal(nBytes)
                                                Marshal.Copy(lpdataX, 0, gllDevMode, lpdataX.Length)
                                                psX.PrinterSettings.SetHdevmode(gllDevMode)
                                                Marshal.FreeHGlobal(gllDevMode)
                                            End If

                                            '用紙サイズ
                                            For Each psS In psX.PrinterSettings.PaperSizes
                                                ' Names are compared as exact strings and the first
                                                ' match wins. A paper name the driver no longer
                                                ' lists leaves the size the DEVMODE or printer
                                                ' default gave.
                                                If psS.PaperName.ToString = dtMax.Rows(j).Item("PaperName").ToString Then
                                                    psX.DefaultPageSettings.PaperSize = psS
                                                    Exit For
                                                End If
                                            Next
                                            'ビンの種類が定型の場合の取り出し口
                                            For Each psrcS In psX.PrinterSettings.PaperSources
                                                ' Same rule for the source, matched on SourceName.
                                                If psrcS.SourceName.ToString = dtMax.Rows(j).Item("SourceName").ToString Then
                                                    psX.DefaultPageSettings.PaperSource = psrcS
                                                    Exit For
                                                End If
                                            Next
                                            '設定の取得
                                            Try
                                                ' Each GetHdevmode call returns a new global memory
                                                ' handle, built from the current printer and page
                                                ' settings, that the caller must free. Two handles
                                                ' are taken and both are unlocked and freed below,
                                                ' but only the second one's bytes are copied.
                                                gllhDevMode = psX.PrinterSettings.GetHdevmode(psX.DefaultPageSettings)
                                                gllhPrintTray = psX.PrinterSettings.GetHdevmode(psX.DefaultPageSettings)
                                                '　オブジェクトにアドレスを割り当てる
                                                gllpDevMode = GlobalLock(gllhDevMode)
                                                gllpPrintTray = GlobalLock(gllhPrintTray)


                                                ' For example, with 220 stored bytes and a driver
                                                ' reporting 256, the stored data is applied and 256
                                                ' bytes are written back. With 300 stored bytes
                                                ' against 256, the stored data is ignored, defaults
                                                ' plus the name matches are used, and 256 bytes are
                                                ' still written. On success DriverData therefore
                                                ' takes the current driver's size.
                                                lpData = New Byte(nBytes - 1) {}
                                                '　アドレスをコピーし、バイト配列に書き込む
                                                Marshal.Copy(gllpPrintTray, lpData, 0, nBytes)
                                                '　バイト配列型でプロパティを更新する
                                                dtMax.Rows(j).Item("DriverData") = lpData

                                                GlobalUnlock(gllhDevMode)
                                                GlobalFree(gllhDevMode)
                                                GlobalUnlock(gllhPrintTray)
                                                GlobalFree(gllhPrintTray)
                                                ' Success record. An exception from GetHdevmode up
                                                ' to this assignment is logged by the inner Catch
                                                ' instead, and the row keeps its old data.
                                                S_TEXTREC(sBuckSqM, Now & ",(" & lines(I) & ")の印刷書式 = " & dtMax.Rows(j).Item("PFormNo").ToString & "の用紙情報更新,OK")
                                            Catch ex As Exception
                                                S_TEXTREC(sBuckSqM, Now & ",(" & lines(I) & ")の印刷書式 = " & dtMax.Rows(j).Item("PFormNo").ToString & "の用紙情報の更新ができません。,Err")
                                            End Try
                                        End If
                                    Catch ex As Exception
                                        S_TEXTREC(sBuckSqM, Now & ",(" & lines(I) & ")の印刷書式 = " & dtMax.Rows(j).Item("PFormNo").ToString & "の用紙情報が取得できません。,Err")
                                    Finally
                                        ' Runs for every row that reached OpenPrinter, whatever
                                        ' happened after, so a printer handle is closed before the
                                        ' next row opens one.
                                        If gllhPrinter <> IntPtr.Zero Then
                                            ClosePrinter(gllhPrinter)
                                            gllhPrinter = IntPtr.Zero
                                        End If
                                    End Try
                                End If
                            End If
                        Next
                        'データを更新する
                        dcbMax = New OleDb.OleDbCommandBuilder(adpMax)
                        adpMax.Update(dtMax)
                        dcbMax.Dispose()
                    End If
                    dtMax.Dispose()
                    adpMax.Dispose()
                Catch ex As Exception
                    ' The message speaks of a missing table, but Fill, builder and Update errors
                    ' all land here too.
                    S_TEXTREC(sBuckSqM, Now & ",(" & lines(I) & ")の印刷書式情報テーブルが見つかりません。,Err")
                End Try

                Try
                    ' Second pass over the list-form table, with the same steps as PPPrinter. Its
                    ' success and table-failure records use list-form wording, and its own Try
                    ' means a PPPrinter failure does not stop it.
                    sSqlM = "Select * From PLPrinter Order By PFormNo, SettingNo"
                    adpMax = New OleDb.OleDbDataAdapter(sSqlM, dbConnMax)
                    dtMax = New DataTable
                    adpMax.Fill(dtMax)
                    If 0 < dtMax.Rows.Count Then
                        For j As Integer = 0 To dtMax.Rows.Count - 1
                            labelFileName.Text = dtMax.Rows(j).Item("PFormNo").ToString & ":" & dtMax.Rows(j).Item("PFormName").ToString
                            labelFileName.Refresh()
                            If S_PRINTERCHECK(dtMax.Rows(j).Item("PrinterName").ToString) = False Then
                                S_TEXTREC(sBuckSqM, Now & ",(" & lines(I) & ")の印刷書式 = " & dtMax.Rows(j).Item("PFormNo").ToString & "のプリンタ「" & dtMax.Rows(j).Item("PrinterName").ToString & "」がインストールされていません。,Err")
                            Else
                                psX.PrinterSettings = New PrinterSettings()
                                psX.PrinterSettings.PrinterName = dtMax.Rows(j).Item("PrinterName").ToString
                                psX.DefaultPageSettings = New PageSettings(psX.PrinterSettings)
                                If "" = dtMax.Rows(j).Item("DriverData").ToString Then
                                    S_TEXTREC(sBuckSqM, Now & ",(" & lines(I) & ")の印刷書式 = " & dtMax.Rows(j).Item("PFormNo").ToString & "の用紙情報が保存されていません。,Err")
                                Else
                                    Try
                                        gllhPrinter = IntPtr.Zero
                                        lpdataX = CType(dtMax.Rows(j).Item("DriverData"), Byte())
                                        'Byte配列をIntPtr型へ変換する。
                                        If OpenPrinter(dtMax.Rows(j).Item("PrinterName").ToString, gllhPrinter, IntPtr.Zero) = False Then
                                            'プリンタがオープンできない場合は履歴に書き込む
                                            S_TEXTREC(sBuckSqM, Now & ",(" & lines(I) & ")の印刷書式 = " & dtMax.Rows(j).Item("PFormNo").ToString & "のプリンタ「" & dtMax.Rows(j).Item("PrinterName").ToString & "」がオープンできません。,Err")
                                        Else
                                            nBytes = DocumentProperties(Me.Handle, gllhPrinter, dtMax.Rows(j).Item("PrinterName").ToString, IntPtr.Zero, IntPtr.Zero, 0)

                                            ' Same size gate as above: stored data is applied only
                                            ' when it fits within the driver's reported size.
                                            If lpdataX.Length <= nBytes Then
                                                gllDevMode = Marshal.AllocHGlobal(nBytes)
                                                Marshal.Copy(lpdataX, 0, gllDevMode, lpdataX.Length)
                                                psX.PrinterSettings.SetHdevmode(gllDevMode)
                                                Marshal.FreeHGlobal(gllDevMode)
                                            End If

                                            '用紙サイズ
                                            For Each psS In psX.PrinterSettings.PaperSizes
                                                If psS.PaperName.ToString = dtMax.Rows(j).Item("PaperName").ToString Then
                                                    psX.DefaultPageSettings.PaperSize = psS
                                                    Exit For
                                                End If
                                            Next
                                            'ビンの種類が定型の場合の取り出し口
                                            For Each psrcS In psX.PrinterSettings.PaperSources
                                                If psrcS.SourceName.ToString = dtMax.Rows(j).Item("SourceName").ToString Then
                                                    psX.DefaultPageSettings.PaperSource = psrcS
                                                    Exit For
                                                End If
                                            Next
                                            '設定の取得
                                            Try
                                                gllhDevMode = psX.PrinterSettings.GetHdevmode(psX.DefaultPageSettings)
                                                ' Same two-handle pattern; the second handle's bytes
                                                ' become the new DriverData.
                                                gllhPrintTray = psX.PrinterSettings.GetHdevmode(psX.DefaultPageSettings)
                                                '　オブジェクトにアドレスを割り当てる
                                                gllpDevMode = GlobalLock(gllhDevMode)
                                                gllpPrintTray = GlobalLock(gllhPrintTray)


                                                lpData = New Byte(nBytes - 1) {}
                                                '　アドレスをコピーし、バイト配列に書き込む
                                                Marshal.Copy(gllpPrintTray, lpData, 0, nBytes)
                                                '　バイト配列型でプロパティを更新する
                                                dtMax.Rows(j).Item("DriverData") = lpData

                                                GlobalUnlock(gllhDevMode)
                                                GlobalFree(gllhDevMode)
                                                GlobalUnlock(gllhPrintTray)
                                                GlobalFree(gllhPrintTray)
                                                S_TEXTREC(sBuckSqM, Now & ",(" & lines(I) & ")のリスト書式 = " & dtMax.Rows(j).Item("PFormNo").ToString & "の用紙情報更新,OK")
                                            Catch ex As Exception
                                                S_TEXTREC(sBuckSqM, Now & ",(" & lines(I) & ")の印刷書式 = " & dtMax.Rows(j).Item("PFormNo").ToString & "の用紙情報の更新ができません。,Err")
                                            End Try
                                        End If
                                    Catch ex As Exception
                                        S_TEXTREC(sBuckSqM, Now & ",(" & lines(I) & ")の印刷書式 = " & dtMax.Rows(j).Item("PFormNo").ToString & "の用紙情報が取得できません。,Err")
                                    Finally
                                        If gllhPrinter <> IntPtr.Zero Then
                                            ClosePrinter(gllhPrinter)
                                            gllhPrinter = IntPtr.Zero
                                        End If
                                    End Try
                                End If
                            End If
                        Next
                        'データを更新する
                        dcbMax = New OleDb.OleDbCommandBuilder(adpMax)
                        ' Writes this table's changed rows back in one call.
                        adpMax.Update(dtMax)
                        dcbMax.Dispose()
                    End If
                    dtMax.Dispose()
                    adpMax.Dispose()
                Catch ex As Exception
                    S_TEXTREC(sBuckSqM, Now & ",(" & lines(I) & ")のリスト書式情報テーブルが見つかりません。,Err")
                End Try
                ' Closed after both passes, whether either one succeeded.
                dbConnMax.Close()
                dbConnMax.Dispose()
            End If
' Target of the GoTo taken when a database will not open.
nextsyori:
        Next

        ' マウスカーソルを戻す
        Me.Cursor = Cursors.Default
        ' Reached whether the loop finished or was cancelled, so the form closes itself when the
        ' work ends.
        Me.Close()
        ' Disposed from the message loop: Mono's ShowDialog still reads the Handle after this Enter handler returns.
        Me.BeginInvoke(New MethodInvoker(AddressOf Dispose))
    End Sub

    ''' <summary>
    ''' Sets VERSION_INFO to 0 in every SSSetting row of each listed database. It uses the same list
    ''' file and skip rules as S_RET_PAPERRESET but its own history file. It neither changes the
    ''' cursor nor checks S_CANCEL, so the loop cannot be stopped part way.
    ''' </summary>
    Private Sub S_RET_VERCLEAR()
        Dim adpMax As OleDbDataAdapter
        Dim dcbMax As OleDbCommand
        Dim dbConnMax As New OleDb.OleDbConnection()
        dcbMax = New OleDb.OleDbCommand
        adpMax = New OleDb.OleDbDataAdapter
        Dim enc As Encoding
        Dim ParBase As Integer

        Dim lines() As String
        Dim dtMax As New DataTable
        Dim sSql As String, sSqlM As String, sBuckSqM As String, sPath As String, sM As String, sTempPath As String
        Dim sSt As String


        sSql = ""
        sSqlM = ""
        sM = ""
        ' Separate history file, timestamped to the second like the paper reset log, with records
        ' in the same time, message, status form.
        sBuckSqM = customSaveFolder & Format(Now, "yyyyMMdd-HHmmss-") & "バージョン情報クリア履歴.csv"

        ' As in the paper reset, a missing list file throws out of this method uncaught.
        sPath = customSaveFolder & "_MaskList.Ap"
        enc = System.Text.Encoding.GetEncoding("shift_jis")
        'ファイルをすべて読み込む
        lines = IO.File.ReadAllLines(sPath, enc)
        sSt = ""
        sTempPath = ""

        'ディレクトリの指定はすでに行われているものとする ※上書き保護しない
        ParBase = lines.Length

        For I As Integer = 0 To lines.Length - 1
            labelBackup.Text = lines(I) & " バージョン情報クリア(" & (I + 1) & "/" & lines.Length & ")"
            ' Refresh repaints the label, but without DoEvents other input waits until the loop
            ' ends.
            Me.Refresh()
            sTempPath = customSaveFolder & lines(I) & ".mdb"
            If PF_FILEEXISTS(sTempPath) = False Then
                'ファイルが存在しない場合、履歴に書き込む
                S_TEXTREC(sBuckSqM, Now & ",リストにあるデータ(" & lines(I) & ")が保存先フォルダに存在しません。,Err")
            Else
                Try
                    ' OLE DBでACCESSに接続する
                    dbConnMax = New OleDb.OleDbConnection("PROVIDER=Microsoft.ACE.OLEDB.12.0;Data Source=" & sTempPath)
                    ' データベースのオープン
                    dbConnMax.Open()

                Catch ex As Exception
                    'オープンできない場合、履歴に書き込む
                    S_TEXTREC(sBuckSqM, Now & ",(" & lines(I) & ")がオープンできません。,Err")
                    GoTo nextsyori
                End Try
                ' A new command for each database, bound to the connection just opened.
                dcbMax = New OleDb.OleDbCommand
                dcbMax.Connection = dbConnMax

                Try
                    ' With no WHERE clause, every row is cleared. The affected-row count is
                    ' ignored, so an empty table logs nothing.
                    sSqlM = "Update SSSetting Set VERSION_INFO = 0"
                    dcbMax.CommandText = sSqlM
                    dcbMax.ExecuteNonQuery()

                Catch ex As Exception
                    ' Covers a missing table or column and any other execution error; the
                    ' connection is still closed below.
                    S_TEXTREC(sBuckSqM, Now & ",(" & lines(I) & ")のバージョン情報クリア中にエラーが発生しました。,Err")
                End Try
                ' Disposed whether or not the update succeeded, before the next database is
                ' opened.
                dcbMax.Dispose()
                dbConnMax.Close()
                dbConnMax.Dispose()
            End If
nextsyori:
        Next

        ' Closes once every listed name has been handled.
        Me.Close()
        ' Disposed from the message loop: Mono's ShowDialog still reads the Handle after this Enter handler returns.
        Me.BeginInvoke(New MethodInvoker(AddressOf Dispose))
    End Sub


End Class
