' Turns a command name from the print menu into an action and carries out the dot-measurement and
' settings-edit commands itself. FunctionRet is the single entry point, and any other name,
' including Nothing, matches no Case and does nothing. The handlers share form-level state: the
' range fields SArrayID, SIndexStart and SIndexEnd, the measurement flag SDotCheck, the
' list/format switch SListCheck, and SFormNo and SSettingNo, which RetEdit fills from the screen
' before the dialog opens and clears afterwards.
Imports System.Data.OleDb

Partial Public Class DrPrintMenu
    Inherits System.Windows.Forms.Form

    '------------------------------------------------------------------------------------------------
    '　　機能： 書式印刷制御用ファンクション
    '　引数 IN： strRetSyori――処理名:Select Case に使用
    '　戻り値： なし
    '------------------------------------------------------------------------------------------------
    Private Sub FunctionRet(Optional ByVal strRetSyori As String = Nothing)
        ' Exceptions from every branch are caught here and their message is shown to the user.
        Try
            '処理名
            Select Case strRetSyori

                '印刷実行
                Case "PrintGo"
                    '印刷範囲選択解除
                    TextFormNo.Focus()
                    ' Dropping SArrayID and resetting both indices to their CS_ constants discards
                    ' any earlier range, so this print is not limited by a previous selection.
                    SArrayID = Nothing
                    SIndexStart = CS_IndexStart
                    SIndexEnd = CS_IndexEnd
                    '印刷実行処理
                    RetPrintGo(False, 0)

                'Close
                Case "Close"
                    Me.Close()

                '移動数
                Case "SystemCount"
                    ' Both counts go through RetNumber, with only the kind string telling them
                    ' apart.
                    RetNumber("System")
                Case "DataCount"
                    RetNumber("Data")

                '計測
                Case "DotCount"
                    RetDotCount()

                '設定変更
                Case "Edit"
                    RetEdit()

                '範囲指定
                Case "RangeSet"
                    ' SArrayID is cleared first so that RetRangeSet starts from no selection.
                    SArrayID = Nothing
                    RetRangeSet()

                '座標指定
                Case "Pointing"
                    RetPointingSet()
                ' RetPageChange takes False for up and True for down.
                Case "PageUp"       'ページアップ
                    RetPageChange(False)
                Case "PageDown"     'ページダウン
                    RetPageChange(True)


            End Select

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    '------------------------------------------------------------------------------------------------
    '　　機能： 計測　処理
    '　引数 IN：なし
    '　戻り値：なし
    '------------------------------------------------------------------------------------------------
    Private Sub RetDotCount()
        'ワーク初期化
        PD_BMPDOT = Nothing

        'ドット計測モードON
        SDotCheck = True

        'プレビュー
        Preparetion(False)

        '取得した値を展開
        Dim fDotSize As New dRDotCount With {
             .CSP_PRN_DPIX = SPrintDoc.DefaultPageSettings.PrinterResolution.X,
             .CSP_PRN_DPIY = SPrintDoc.DefaultPageSettings.PrinterResolution.Y,
            .StartPosition = FormStartPosition.CenterParent
        }
        '表示
        fDotSize.ShowDialog(Me)
        ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here once
        ' the printer resolution it was given is no longer needed.
        fDotSize.Dispose()

        'ドット計測モードOFF
        SDotCheck = False

    End Sub

    '------------------------------------------------------------------------------------------------
    '　　機能： 設定変更　処理
    '　引数 IN：なし
    '　戻り値：なし
    '------------------------------------------------------------------------------------------------
    Private Sub RetEdit()
        Dim iGrid As Integer
        Dim iPFormNo As Integer
        Dim sPFormName As String
        Dim sTitle As String
        Dim iPSettingNo As Integer
        Dim cds As DataTable
        Dim wBuff() As Byte
        Dim wPrinterName As String
        Dim sTable As String

        '処理対象：フォームNo, 
        '選択行取得
        iGrid = GridFormList.CurrentRow.Index

        '書式No/設定NOを保持
        SFormNo = Integer.Parse(TextFormNo.Text)
        ' Integer.Parse throws on non-numeric text. When reached through FunctionRet, that
        ' exception ends the edit with an error message.
        SSettingNo = Integer.Parse(ComboPrinter.Text)

        '書式NO,書式名取得
        iPFormNo = SFormNo
        ' iGrid, the current row index, is kept so that the same row can be passed back to
        ' Grid_CurrentChanged after the dialog closes.
        sPFormName = GridFormList.Rows(iGrid).Cells("FormName").FormattedValue.ToString

        ' SListCheck picks the source table, PLPrinter for lists or PPPrinter for formats, and
        ' only rows marked DefaultCheck are read. The form number goes into the SQL as an integer,
        ' so the text appended is digits only.
        If SListCheck = True Then
            'リスト選択ON
            sTitle = "リスト設定: "
            PD_SQLWORK = "SELECT * FROM PLPrinter Where DefaultCheck=True And PFormNo = " & iPFormNo.ToString
        Else
            'リスト選択OFF
            sTitle = "書式設定: "
            PD_SQLWORK = "SELECT * FROM PPPrinter Where DefaultCheck=True And PFormNo = " & iPFormNo.ToString
        End If

        'FO設定　----------------------------------------------------------------
        cds = New DataTable
        Using cds
            ' If several default rows match, only the first row is used.
            Using dCmd As New OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
                dCmd.Fill(cds)
                '設定有無チェック
                If cds.Rows.Count = 0 Then
                    'ありえない？
                    PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "MsgBox" + PF_XMLSTRING_INDEX("ErrPrinterSettingGet"))
                    ' Exit Sub inside the Using blocks still disposes the adapter and the table.
                    Exit Sub
                Else
                    'データ待避
                    Try
                        ' A DBNull SettingNo makes CInt throw, and the local Catch shows the same
                        ' setting-get error.
                        iPSettingNo = CInt(cds.Rows(0).Item("SettingNo"))
                        'プリンタ存在チェック
                        If cds.Rows(0).Item("DriverData").ToString = Nothing Then
                            'ありえない？
                            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "MsgBox" + PF_XMLSTRING_INDEX("ErrPrinterSettingGet"))
                            Exit Sub
                        End If
                        wPrinterName = cds.Rows(0).Item("PrinterName").ToString
                        ' The stored printer must exist on this machine before its driver data is
                        ' checked against it.
                        If PF_PRINTERCHECK(wPrinterName) = False Then
                            'プリンタが無い
                            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "MsgBox" + PF_XMLSTRING_INDEX("PrinterNot"))
                            Exit Sub
                        End If
                        ' A value that is not a Byte array fails this assignment and ends in the
                        ' Catch.
                        wBuff = cds.Rows(0).Item("DriverData")
                        'プロパティサイズチェック　マシン毎用紙サイズはランダム
                        If FPropetySize(wBuff, wPrinterName) = False Then
                            'プロパティサイズが不正
                            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "MsgBox" + PF_XMLSTRING_INDEX("PropetySize"))
                            Exit Sub
                        End If

                    Catch ex As Exception
                        PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "MsgBox" + PF_XMLSTRING_INDEX("ErrPrinterSettingGet"))
                        Exit Sub
                    End Try
                End If
            End Using
        End Using

        ' For example, form 12 named Invoice with lists off gives "書式設定: [12] Invoice".
        sTitle &= "[" & iPFormNo.ToString & "] " & sPFormName

        '書式設定テーブル名
        sTable = "PPImg"
        If SListCheck = True Then
            '書式設定テーブル名
            sTable = "PLImg"
        End If
        ' The "00000" format pads to five digits, so form 12 gives PPImg00012, or PLImg00012 for a
        ' list.
        sTable &= Format(iPFormNo, "00000")

        ' The settings dialog opens only if the per-form layout table exists.
        If PF_TABLEEXISTS(sTable, 0, Nothing, False) Then
            '画面表示
            Dim fSetting As New FSFormat With {
                .CS_FormatTable = sTable,
                .CS_FormNo = iPFormNo,
                .CS_FormName = sPFormName,
                .Text = sTitle,
                .StartPosition = FormStartPosition.CenterParent
            }
            ' The dialog is modal without an owner. Afterwards SFormNo is reset to Nothing, which
            ' is 0 for an Integer, and the saved row is refreshed.
            fSetting.ShowDialog()

            '初期化
            SFormNo = Nothing

            '帳票一覧更新
            Grid_CurrentChanged(iGrid)
        Else
            ' This message uses sDspMessageXML and the fixed name "fSIset", unlike the other
            ' messages, which use sRunMessageXML and Me.Name.
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", "fSIset", "Form", "MsgBox" + PF_XMLSTRING_INDEX("ErrLayoutSet"))
        End If

    End Sub

End Class
