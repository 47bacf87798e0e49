' Records print history and drives the page handlers for list, single and all-item printing and
' previews. SHistoryRec copies printed rows into the DHData header table and, when the detail
' table exists, into DHDataLines. In the MS0201 menu mode it does this with set-based SQL against
' a work database; in every other mode it goes row by row through a data adapter. The page
' handlers share form-level state (SPageNumber, SPrintPages, SSetIndex, SIndexStart, SArrayID,
' PD_FONTNOTHING) that each call advances, and each sets HasMorePages to tell the print loop
' whether to call it again. Every handler clears PD_FONTNOTHING before drawing and reports missing
' fonts afterwards; the print handlers do so only when sPreviewMenu is 1.
Imports System.Data.OleDb

Partial Public Class DrPrintMenu
    Inherits System.Windows.Forms.Form

    '[ｸﾞﾛｰﾊﾞﾙ変数]*********************************************************************************************************************

    '印刷履歴登録　Sub *****************************************[SHistoryRec]
    Private Sub SHistoryRec(sRecString As String, sRecField As String)

        ' iWNO holds the current row's W_No in the row-by-row branch. sWNOs collects a
        ' comma-separated W_No list that both branches put into SQL IN clauses.
        Dim iWNO As Integer = 0
        Dim sFieldName As String = ""
        Dim sMASKDBL As String = ""
        Dim sTableDBL As String = ""
        Dim sTablenName As String = ""
        Dim sWNOs As String = Nothing

        '伝票印刷済フラグ(W_No) PrintFlag

        Dim bExists_DHDataLines As Boolean = PF_TABLEEXISTS("DRDataLines", 1, Nothing, False)

        ' sTableDBL, the work-database detail table read in the row-by-row branch, is set only
        ' when the existence check succeeds. That branch reads it only under the same flag, so it
        ' is never used empty.
        If bExists_DHDataLines = True Then
            If PD_SYORI.sReserve = True Then
                sTableDBL = "DRDataLines"
            Else
                sTableDBL = "DWDataLines"
            End If
        End If

        Try

            ' The MS0201 mode copies all selected rows at once with four set-based statements
            ' against the work database. Every other mode walks the rows one by one through a data
            ' adapter.
            If "MS0201" = PD_SYORI.sMenuRet Then

                sWNOs = Nothing

                '件数より選択データ全件のリストを作成
                '⓪データリスト(WNOs)を作成

                If Me.SArrayID Is Nothing Then

                    ' With no SArrayID the selection is the contiguous PD_DATATABLE_PRINT range
                    ' SIndexStart..SIndexEnd; otherwise SArrayID holds the row indexes to use.
                    For I = SIndexStart To SIndexEnd
                        sWNOs &= "," & PD_DATATABLE_PRINT.Rows(I).Item("W_No").ToString()
                    Next
                Else

                    IEnd_i = SArrayID.Length - 1
                    For I = 0 To IEnd_i
                        sWNOs &= "," & PD_DATATABLE_PRINT.Rows(SArrayID(I)).Item("W_No").ToString()
                    Next

                End If
                ' Drops the leading comma that each append added, so ",12,15" becomes "12,15".
                ' With an empty selection sWNOs is still Nothing, so Substring throws and the
                ' Catch shows the ErrHistoryRec message before any SQL runs.
                sWNOs = sWNOs.Substring(1)


                '***************************************************************************************
                '②ﾃﾞｰﾀﾃ-ﾌﾞﾙをレコード毎に登録する文に分割　初期化

                'データベースのオープン
                If PD_connection_DATA.State = ConnectionState.Closed Then
                    ' The connection is opened only if it is closed, and it is closed again at the
                    ' end of the branch, so both branches leave it closed on success.
                    PD_connection_DATA.Open()
                End If

                'ワークファイルのコピーSQL
                PD_SQLWORK = "UPDATE DHData INNER JOIN [" & PD_SYSTEM_SETTING.sWorkFolder & "_work.mdb].[DWData]" &
                    " ON [DHData].[W_No] = [DWData].[W_No]" &
                    " SET DHData.Print_Date = Now(), DHData.D_No = [DWData].[D_No]"

                ' Updates headers already in DHData: Print_Date becomes now, and D_No and every
                ' mask field are copied from the work table. Field names come from F_No padded to
                ' three digits, so F_No 7 gives column F007.
                IEnd_i = PD_DATATABLE_MASKBAS.Rows.Count - 1
                For I = 0 To IEnd_i
                    sFieldName = "F" & CInt(PD_DATATABLE_MASKBAS.Rows(I).Item("F_No")).ToString("000")
                    PD_SQLWORK &= ", DHData." & sFieldName & " = [DWData].[" & sFieldName & "]"
                Next

                ' In VB an empty string compares equal to Nothing here, so the W_No filter is
                ' dropped only when the list came out empty, and the statement would then touch
                ' every joined row.
                If sWNOs <> Nothing Then
                    PD_SQLWORK &= " Where DWData.W_No In (" & sWNOs & ")"
                End If

                PD_command_DATA.CommandText = PD_SQLWORK
                PD_command_DATA.ExecuteNonQuery()

                ' Detail rows are handled before the header INSERT. The detail INSERT below picks
                ' only lines whose W_No has no DHData row yet. Once the header INSERT has run
                ' those W_No values would have one, and their lines would never be copied.
                If bExists_DHDataLines = True Then
                    'ワークファイルのコピーSQL
                    PD_SQLWORK = "UPDATE DHDataLines INNER JOIN [" & PD_SYSTEM_SETTING.sWorkFolder & "_work.mdb].[DWDataLines]" &
                        " ON (DHDataLines.L_No = DWDataLines.L_No) AND (DHDataLines.W_No = DWDataLines.W_No) SET "

                    ' Builds the SET list from PD_DATATABLE_MASKDBL; the first item gets no
                    ' leading comma. IEnd_i keeps this row count for the two INSERT loops below,
                    ' which reuse it without resetting it.
                    IEnd_i = PD_DATATABLE_MASKDBL.Rows.Count - 1
                    For I = 0 To IEnd_i
                        If I <> 0 Then
                            PD_SQLWORK &= ", "
                        End If
                        sFieldName = "F" & CInt(PD_DATATABLE_MASKDBL.Rows(I).Item("F_No")).ToString("000")
                        PD_SQLWORK &= "DHDataLines." & sFieldName & " = [DWDataLines].[" & sFieldName & "]"

                    Next

                    If sWNOs <> Nothing Then
                        PD_SQLWORK &= " Where DWDataLines.W_No In (" & sWNOs & ")"
                    End If

                    PD_command_DATA.CommandText = PD_SQLWORK
                    PD_command_DATA.ExecuteNonQuery()

                    Rem 明細ファイル　登録SQL
                    PD_SQLWORK = "INSERT INTO DHDataLines ( W_No, D_No, L_No"
                    ' The column list and the select list are built in the same order from the
                    ' same mask rows, so each F### value lands in the matching DHDataLines column.
                    For I = 0 To IEnd_i
                        sFieldName = "F" & CInt(PD_DATATABLE_MASKDBL.Rows(I).Item("F_No")).ToString("000")
                        PD_SQLWORK &= ", " & sFieldName
                    Next
                    PD_SQLWORK &= " ) Select DWDataLines.W_No, "
                    PD_SQLWORK &= "DWDataLines.D_No, DWDataLines.L_No"

                    For I = 0 To IEnd_i
                        sFieldName = "F" & CInt(PD_DATATABLE_MASKDBL.Rows(I).Item("F_No")).ToString("000")
                        PD_SQLWORK &= ", DWDataLines." & sFieldName
                    Next

                    PD_SQLWORK &= " From ([" & PD_SYSTEM_SETTING.sWorkFolder & "_work.mdb].[DWData] "
                    PD_SQLWORK &= "Left Join DHData On DWData.W_No = DHData.W_No) "
                    PD_SQLWORK &= "Inner Join [" & PD_SYSTEM_SETTING.sWorkFolder & "_work.mdb].[DWDataLines] On DWData.W_No = DWDataLines.W_No "
                    ' The left join leaves DHData.AutoNo null only for W_No values that have no
                    ' header row yet. This inserts detail lines just for new documents; existing
                    ' ones were refreshed by the UPDATE above.
                    PD_SQLWORK &= "Where DHData.AutoNo Is Null "

                    If sWNOs <> Nothing Then
                        PD_SQLWORK &= "And (DWData.W_No In (" & sWNOs & ")) "
                    End If

                    PD_SQLWORK &= "Order By DWDataLines.W_No,DWDataLines.L_No"

                    'データの実行
                    PD_command_DATA.CommandText = PD_SQLWORK
                    PD_command_DATA.ExecuteNonQuery()

                End If

                'ヘッダーファイルデータについても"Insert文"を作成
                PD_SQLWORK = "INSERT INTO DHData ( Print_Date, W_No, D_No"
                ' Headers are inserted last. The right join with AutoNo Is Null keeps only work
                ' rows whose W_No is missing from DHData, so rows updated above are not inserted a
                ' second time.
                IEnd_i = PD_DATATABLE_MASKBAS.Rows.Count - 1
                For I = 0 To IEnd_i
                    sFieldName = "F" & CInt(PD_DATATABLE_MASKBAS.Rows(I).Item("F_No")).ToString("000")
                    PD_SQLWORK &= ", " & sFieldName
                Next
                PD_SQLWORK &= " ) Select Now() As Print_Date, DWData.W_No, DWData.D_No"
                For I = 0 To IEnd_i
                    sFieldName = "F" & CInt(PD_DATATABLE_MASKBAS.Rows(I).Item("F_No")).ToString("000")
                    PD_SQLWORK &= ", DWData." & sFieldName

                Next
                PD_SQLWORK &= " FROM DHData RIGHT JOIN [" & PD_SYSTEM_SETTING.sWorkFolder & "_work.mdb].[DWData]" &
                    " ON DHData.W_No = DWData.W_No WHERE DHData.AutoNo  Is Null "

                If sWNOs <> Nothing Then
                    PD_SQLWORK &= " And (DWData.W_No In (" & sWNOs & ")) "

                End If
                PD_SQLWORK &= "Order By DWData.W_No"
                'データの実行
                PD_command_DATA.CommandText = PD_SQLWORK
                PD_command_DATA.ExecuteNonQuery()

                If PD_connection_DATA.State = ConnectionState.Open Then
                    PD_connection_DATA.Close()
                End If

            Else

                ' Row-by-row mode reads DHData into dataTableDHData in blocks of W_No values. Each
                ' print row either updates its matching history row or adds a new one, and the
                ' adapter writes the change back before the next row.
                Dim oledbDataAdapterDHData As New OleDbDataAdapter()
                Dim oledbCommandBuilderDHData As New OleDbCommandBuilder()
                Dim dataTableDHData As New DataTable()
                Dim dataRowNew As DataRow = Nothing
                Dim sPrintColumns As String() = New String(PD_DATATABLE_PRINT.Columns.Count - 1) {}
                ' A one-element array marks the history column list as not yet read. It is filled
                ' from the first loaded DHData table and reused for every later block.
                Dim sHistoryColumns As String() = New String(0) {}
                Dim iColumnIndex As Integer = -1
                Dim iRowIndex As Integer = -1
                ' iBlockEnd is the row index at which the next block of DHData rows must be
                ' loaded. Starting it at SIndexStart forces a load on the first row.
                Dim iBlockEnd As Integer = SIndexStart

                '印字データの列名リスト
                IEnd_i = PD_DATATABLE_PRINT.Columns.Count - 1
                For I = 0 To IEnd_i
                    sPrintColumns(I) = PD_DATATABLE_PRINT.Columns(I).ColumnName
                Next

                Dim dataTablePrint As DataTable = PD_DATATABLE_PRINT

                'データベースのオープン
                If PD_connection_DATA.State = ConnectionState.Closed Then
                    PD_connection_DATA.Open()
                End If

                For I = SIndexStart To SIndexEnd
                    iWNO = CInt(dataTablePrint.Rows(I).Item("W_No"))

                    '100件毎に履歴データを読み込み
                    If I = iBlockEnd Then
                        iBlockEnd += 100
                        sWNOs = Nothing
                        For II = I To iBlockEnd
                            If II > SIndexEnd Then
                                Exit For
                            End If
                            sWNOs &= "," & dataTablePrint.Rows(II).Item("W_No").ToString()
                        Next

                        ' A fresh adapter and command builder are made for each block, so the
                        ' builder generates INSERT and UPDATE commands for this SELECT. The Update
                        ' call below relies on them.
                        PD_SQLWORK = "Select * From DHData Where W_No In (" & sWNOs.Substring(1) & ")"
                        oledbDataAdapterDHData = New OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
                        oledbCommandBuilderDHData = New OleDbCommandBuilder(oledbDataAdapterDHData)
                        dataTableDHData = New DataTable()
                        oledbDataAdapterDHData.Fill(dataTableDHData)
                    End If

                    If sHistoryColumns.Length = 1 Then
                        IEnd_ii = dataTableDHData.Columns.Count - 1
                        sHistoryColumns = New String(IEnd_ii) {}
                        For II = 0 To IEnd_ii
                            sHistoryColumns(II) = dataTableDHData.Columns(II).ColumnName
                        Next
                    End If

                    ' Finds the W_No column by name and compares values as strings. The first
                    ' loaded history row with the same W_No is the one updated; -1 means no such
                    ' row was loaded.
                    iColumnIndex = Array.IndexOf(sHistoryColumns, "W_No")
                    iRowIndex = -1
                    If dataTableDHData.Rows.Count > 0 Then
                        IEnd_ii = dataTableDHData.Rows.Count - 1
                        For II = 0 To IEnd_ii
                            If dataTableDHData.Rows(II).Item(iColumnIndex).ToString() = iWNO.ToString() Then
                                iRowIndex = II
                                Exit For
                            End If
                        Next
                    End If

                    If -1 < iRowIndex Then
                        '既存データの更新
                        dataTableDHData.Rows(iRowIndex).BeginEdit()
                        IEnd_ii = dataTablePrint.Columns.Count - 1
                        For II = 0 To IEnd_ii
                            Select Case dataTablePrint.Columns(II).ColumnName
                                ' Select Case takes the first matching case. These four columns
                                ' are never copied, even if sRecField names one of them, and
                                ' sRecField wins over the Print_Date case when it is "Print_Date".
                                Case "AutoNo", "Kugiri", "KuwakeNo", "PrintNo"
                                ' sRecString is written only if the print table has a column named
                                ' sRecField; otherwise the history row keeps its old value.
                                Case sRecField
                                    dataTableDHData.Rows(iRowIndex).Item(sRecField) = sRecString
                                Case "Print_Date"
                                    ' Existing rows get the date as a yyyy/MM/dd string, while new
                                    ' rows below get the full current date and time.
                                    dataTableDHData.Rows(iRowIndex).Item("Print_Date") = Now.ToString("yyyy/MM/dd")
                                Case Else
                                    ' Copying by column name throws if DHData lacks a print
                                    ' column, which ends the whole loop in the Catch. The new-row
                                    ' path below skips such columns instead.
                                    dataTableDHData.Rows(iRowIndex).Item(dataTablePrint.Columns(II).ColumnName) = dataTablePrint.Rows(I).Item(II)
                            End Select
                        Next
                        dataTableDHData.Rows(iRowIndex).EndEdit()
                    Else
                        '新規データの追加
                        dataRowNew = dataTableDHData.NewRow()
                        IEnd_ii = sPrintColumns.Length - 1
                        For II = 0 To IEnd_ii
                            Select Case sPrintColumns(II)
                                Case "AutoNo", "Kugiri", "KuwakeNo", "PrintNo"
                                Case sRecField
                                    dataRowNew.Item(sRecField) = sRecString
                                Case "Print_Date"
                                    dataRowNew.Item("Print_Date") = Now
                                Case Else
                                    ' Only print columns that also exist in DHData are copied,
                                    ' matched by name through the saved history column list.
                                    iColumnIndex = Array.IndexOf(sHistoryColumns, sPrintColumns(II))
                                    If iColumnIndex > -1 Then
                                        dataRowNew.Item(iColumnIndex) = dataTablePrint.Rows(I).Item(II)
                                    End If
                            End Select
                        Next
                        dataTableDHData.Rows.Add(dataRowNew)
                    End If

                    ' Update runs once per print row on the whole block table and writes only rows
                    ' added or changed since the last call. An added row stays in the table, so a
                    ' later row with the same W_No in the same block updates it.
                    oledbDataAdapterDHData.Update(dataTableDHData)

                    ' Detail lines follow the header decision: an existing header means its lines
                    ' are updated from sTableDBL, and a new header means its lines are inserted.
                    If bExists_DHDataLines = True Then
                        If -1 < iRowIndex Then
                            sTablenName = PD_MASKLIST_LINE
                            sFieldName = ""
                            ' Splits PD_MASKLIST_LINE on commas into SET items. For example,
                            ' "F001, F002" with DWDataLines gives ",DHDataLines.F001 =
                            ' [DWDataLines].[F001],DHDataLines.F002 = [DWDataLines].[F002]", and
                            ' the leading comma is cut when the statement is built.
                            Do While sTablenName <> ""
                                If Not sTablenName.Contains(",") Then
                                    sMASKDBL = sTablenName.Trim()
                                    sTablenName = ""
                                Else
                                    sMASKDBL = sTablenName.Substring(0, sTablenName.IndexOf(",")).Trim()
                                    sTablenName = sTablenName.Substring(sTablenName.IndexOf(",") + 1)
                                End If
                                sFieldName &= ",DHDataLines." & sMASKDBL & " = [" & sTableDBL & "].[" & sMASKDBL & "]"
                            Loop

                            ' The join matches both L_No and W_No, and the WHERE limits it to the
                            ' current W_No, so only this document's lines change. Lines that exist
                            ' only in the work table are not added by this statement.
                            PD_SQLWORK = "UPDATE [" & PD_SYSTEM_SETTING.sWorkFolder & "_work.mdb].[" & sTableDBL & "] INNER JOIN DHDataLines " & vbCrLf &
                                "ON (" & sTableDBL & ".L_No = DHDataLines.L_No) " & vbCrLf &
                                "And (" & sTableDBL & ".W_No = DHDataLines.W_No) " & vbCrLf &
                                "SET " & sFieldName.Substring(1) & " " & vbCrLf &
                                "Where " & sTableDBL & ".W_No = " & iWNO.ToString()
                        Else
                            ' The IN clause reads sTableDBL straight from the work database file.
                            ' PD_MASKLIST_LINE is used verbatim as both column lists, so its names
                            ' must exist in both tables.
                            PD_SQLWORK = "Insert Into DHDataLines (W_No,D_No,L_No," & PD_MASKLIST_LINE & ") " & vbCrLf &
                                "Select W_No,D_No,L_No," & PD_MASKLIST_LINE & " From " & sTableDBL & " In '" & PD_SYSTEM_SETTING.sWorkFolder & "_work.mdb' " & vbCrLf &
                                "Where W_No=" & iWNO.ToString()
                        End If

                        PD_command_DATA.CommandText = PD_SQLWORK
                        PD_command_DATA.ExecuteNonQuery()
                    End If
                Next

                If PD_connection_DATA.State = ConnectionState.Open Then
                    PD_connection_DATA.Close()
                End If

                ' Clears only the local reference; PD_DATATABLE_PRINT itself keeps its rows.
                dataTablePrint = Nothing

            End If

        Catch ex As Exception
            ' Any failure in either branch ends here with the ErrHistoryRec message. Statements
            ' already executed and rows already written by Update stay in the database.
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "DrPrintMenu", "Form", "MsgBox" & PF_XMLSTRING_INDEX("ErrHistoryRec"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            Exit Sub
        End Try

    End Sub
    '一覧プレビュー関連****************************************************************************************[SListPrintPreview]
    ' The fonts a preview page named and this machine lacks, told once the page is made (Mono: its preview makes its
    ' pages again on each repaint until they are made, so a box opened while they were made opened another on every
    ' repaint behind it).
    Private Sub SFontNothing()
        ' PD_FONTNOTHING holds the missing font names gathered while drawing; an empty value means
        ' there is nothing to report.
        If PD_FONTNOTHING = "" Then Exit Sub
        Dim MsgData As PD_XML_MSGBOX_TYPE = PF_GETXMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "MsgBox" & PF_XMLSTRING_INDEX("FontNothing"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
        ' The names are copied before posting because every page handler clears PD_FONTNOTHING
        ' when it starts, and the box is shown later.
        Dim sFonts As String = PD_FONTNOTHING
        ' BeginInvoke queues the box on the form's message loop, so it opens after the current
        ' page handler returns instead of blocking inside it.
        BeginInvoke(Sub() MsgBox(MsgData.sMSGTEXT & vbNewLine & sFonts, MsgData.sMSGSTYLE, MsgData.sMSGTITLE))
    End Sub

    Private Sub SListPrintPreview(sender As Object, e As System.Drawing.Printing.PrintPageEventArgs)

        ' Cleared first so that only fonts missing on this page are reported.
        PD_FONTNOTHING = ""
        ' Set True before drawing, so a False seen afterwards comes from this page rather than an
        ' earlier one.
        SFileCheck = True                                                                       'ファイルチェック初期化
        SNnsCode = TextNinusiNo.Text
        SPageNumber += 1                                                                        'ページ番号に１を加算

        SListPage(e.Graphics)
        ' The list preview is always a single page, so the print loop stops after this call.
        e.HasMorePages = False
        ' The image-file message is shown only when printing; in preview a failed check is not
        ' reported.
        If SPrintOrPreview <> True Then                                                         '印刷の場合
            If SFileCheck <> True Then                                                          'ファイルチェックがエラーの場合
                PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "MsgBox" & PF_XMLSTRING_INDEX("NotImageFile"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            End If
        End If
        'フォントが存在しない場合
        SFontNothing()
        '全て印字完了⇒印刷中フラグを終了に書き換え
        SPreview = False

    End Sub
    '一覧印刷関連****************************************************************************************[SListPrintPrint]
    Private Sub SListPrintPrint(sender As Object, e As System.Drawing.Printing.PrintPageEventArgs)

        '--------------------------------------------------------
        '<メッセージ設定>のプレビュー表示をしない場合にPD_FONTNOTHINGに
        'エラーメッセージを設定し、そのままfor-nextループを回すため
        'for-nextループに入る前にPD_FONTNOTHINGを初期化する
        '--------------------------------------------------------
        PD_FONTNOTHING = ""

        ' Drawing errors are swallowed with no message. HasMorePages is then left unset and the
        ' job stops after this page.
        Try

            Rem イメージ印字用に処理
            SPageNumber += 1                                                 'ページ番号に１を加算
            SListPage(e.Graphics)
            ' SListEndCheck controls the page count: another page is requested until it becomes
            ' True.
            If SListEndCheck <> True Then
                e.HasMorePages = True
            Else
                e.HasMorePages = False
            End If


        Catch ex As Exception
        End Try

        'フォントが存在しない場合、
        If PD_SYSTEM_SETTING.sPreviewMenu = 1 AndAlso PD_FONTNOTHING <> "" Then
            ' The font message appears only when sPreviewMenu is 1. Unlike in the preview
            ' handlers, it is shown directly inside the page handler.
            Dim MsgData As PD_XML_MSGBOX_TYPE = PF_GETXMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "MsgBox" & PF_XMLSTRING_INDEX("FontNothing"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            MsgBox(MsgData.sMSGTEXT & vbNewLine & PD_FONTNOTHING, MsgData.sMSGSTYLE, MsgData.sMSGTITLE)
        End If

    End Sub
    '単状プレビュー関連****************************************************************************************[SSinglePrintPreview]
    Private Sub SSinglePrintPreview(sender As Object, e As System.Drawing.Printing.PrintPageEventArgs)

        ' An empty TextStart gives a sequence start of 0. Non-numeric text also gives 0, because
        ' TryParse sets its output to 0 when it fails.
        If TextStart.Text = Nothing Then
            SPrintRenban = 0
        Else
            Integer.TryParse(TextStart.Text, SPrintRenban)                                                '単状印字連番開始No
        End If

        ' The step is read the same way: 0 when empty or not a number.
        If TextStep.Text = Nothing Then
            SRenbanStep = 0
        Else
            Integer.TryParse(TextStep.Text, SRenbanStep)                                                  '単状印字連番増分
        End If

        SFileCheck = True                                                                       'ファイルチェック初期化
        PD_FONTNOTHING = ""
        ' The sequence start comes from the Renban column of the menu row under the grid's current
        ' row, with "000" when the value is empty. This runs outside the Try, so an error here is
        ' not caught by the handler below.
        SRenbanStart = PD_DATATABLE_PRINTMENU.Rows(GridFormList.CurrentRow.Index).Item("Renban").ToString
        If SRenbanStart = "" Then
            SRenbanStart = "000"
        End If

        Try

            SPageNumber += 1                                                                        'ページ番号に１を加算

            SPrintPage(e.Graphics)
            ' Preview shows one page per call.
            e.HasMorePages = False
            If SPrintOrPreview <> True Then                                                         '印刷の場合
                If SFileCheck <> True Then                                                          'ファイルチェックがエラーの場合
                    PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "MsgBox" & PF_XMLSTRING_INDEX("NotImageFile"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                End If
            End If

        Catch ex As Exception
            ' Errors show two boxes, first the raw error text and then the ErrPreviewSet message.
            ' The font report and the SPreview reset still run afterwards.
            MsgBox("SSinglePrintPreview:" & Err.Description, MsgBoxStyle.OkOnly)
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "DrPrintMenu", "Form", "MsgBox" & PF_XMLSTRING_INDEX("ErrPreviewSet"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
        End Try
        'フォントが存在しない場合
        SFontNothing()
        '全て印字完了⇒印刷中フラグを終了に書き換え
        SPreview = False

    End Sub

    '単状印刷関連****************************************************************************************[SSinglePrintPrint]
    Private Sub SSinglePrintPrint(sender As Object, e As System.Drawing.Printing.PrintPageEventArgs)

        '--------------------------------------------------------
        '<メッセージ設定>のプレビュー表示をしない場合にPD_FONTNOTHINGに
        'エラーメッセージを設定し、そのままfor-nextループを回すため
        'for-nextループに入る前にPD_FONTNOTHINGを初期化する
        '--------------------------------------------------------
        PD_FONTNOTHING = ""

        ' Unlike preview, this handler does not read the sequence fields; SPrintRenban and
        ' SRenbanStep keep whatever values they already had.
        Try

            SPageNumber += 1                                                 'ページ番号に１を加算

            SPrintPage(e.Graphics)

            'プリントカウント
            '枚数があった場合はHasMorePagesをTrueとする(Loop)
            ' ない場合はHasMorePagesをFalseにする(Endloop)
            If SPrintPages > 0 Then
                ' Paging continues while SPrintPages is above zero after the page has been drawn;
                ' this handler never changes SPrintPages itself.
                e.HasMorePages = True
            Else
                e.HasMorePages = False
            End If

        Catch ex As Exception
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "DrPrintMenu", "Form", "MsgBox" & PF_XMLSTRING_INDEX("ErrSinglePrint"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
        End Try


        'フォントが存在しない場合、
        If PD_SYSTEM_SETTING.sPreviewMenu = 1 AndAlso PD_FONTNOTHING <> "" Then
            Dim MsgData As PD_XML_MSGBOX_TYPE = PF_GETXMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "MsgBox" & PF_XMLSTRING_INDEX("FontNothing"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            MsgBox(MsgData.sMSGTEXT & vbNewLine & PD_FONTNOTHING, MsgData.sMSGSTYLE, MsgData.sMSGTITLE)
        End If

    End Sub
    '全件印刷関連****************************************************************************************[SAllPrintPrint]
    Private Sub SAllPrintPrint(sender As Object, e As System.Drawing.Printing.PrintPageEventArgs)

        '--------------------------------------------------------
        '<メッセージ設定>のプレビュー表示をしない場合にPD_FONTNOTHINGに
        'エラーメッセージを設定し、そのままfor-nextループを回すため
        'for-nextループに入る前にPD_FONTNOTHINGを初期化する
        '--------------------------------------------------------
        PD_FONTNOTHING = ""

        Dim MsgData As PD_XML_MSGBOX_TYPE

        Try
            SPageNumber += 1                                                 'ページ番号に１を加算

            SPrintPage(e.Graphics)

            ' For the SKushizashi layout without SArrayID, SSetIndex jumps forward every SKumisu
            ' pages by SKumisu times one less than the slot count. For example, SKumisu 2 with
            ' SImpositionV 2 and SImpositionH 3 adds 2*(6-1) = 10 on pages 2, 4, 6 and so on.
            If SKushizashi = True Then

                If Me.SArrayID Is Nothing Then
                    If SPageNumber Mod SKumisu = 0 Then
                        SSetIndex += SKumisu * (SImpositionV * SImpositionH - 1)
                    End If
                End If
            End If

            'プリントカウント
            '枚数があった場合はHasMorePagesをTrueとする(Loop)
            ' ない場合はHasMorePagesをFalseにする(Endloop)
            If SPrintPages > 0 Then
                ' Copies of the current item remain, so this handler does not move to a new row
                ' before the next call.
                e.HasMorePages = True
            Else
                If SArrayID Is Nothing Then
                    If SKushizashi <> True Then
                        ' Plain mode advances to the next row until it reaches SIndexEnd, then
                        ' reloads the copy count for that row.
                        If SSetIndex < SIndexEnd Then
                            SSetIndex += 1

                            ' Copy count precedence: a number in TextPages applies to every row.
                            ' Otherwise the row's sPrintPagesField value is used, with a blank
                            ' value meaning 1, and with no field configured the count is 1.
                            ' Non-numeric TextPages makes Integer.Parse throw, which lands in the
                            ' ErrAllPrint Catch.
                            If TextPages.Text <> Nothing Then
                                SPrintPages = Integer.Parse(TextPages.Text)
                            Else
                                If BasConst.PD_SYSTEM_SETTING.sPrintPagesField <> Nothing Then
                                    If BasConst.PD_DATATABLE_PRINT.Rows(SSetIndex).Item(BasConst.PD_SYSTEM_SETTING.sPrintPagesField).ToString() = Nothing Then
                                        SPrintPages = 1
                                    Else
                                        SPrintPages = CInt(BasConst.PD_DATATABLE_PRINT.Rows(SSetIndex).Item(BasConst.PD_SYSTEM_SETTING.sPrintPagesField))
                                    End If
                                Else
                                    SPrintPages = 1
                                End If
                            End If

                            e.HasMorePages = True
                        Else
                            e.HasMorePages = False
                        End If
                    Else
                        ' SKushizashi without SArrayID runs by page number up to SPageEnd, one
                        ' copy per page, stepping SSetIndex by one.
                        If SPageNumber < SPageEnd Then
                            SSetIndex += 1
                            SPrintPages = 1
                            e.HasMorePages = True
                        Else
                            e.HasMorePages = False
                        End If
                    End If
                Else
                    ' With SArrayID set, SIndexStart serves as a cursor into SArrayID and is
                    ' changed by these calls.
                    If SKushizashi <> True Then
                        ' This case is bounded by SIndexEnd, while the SKushizashi case below is
                        ' bounded by SArrayID.Length.
                        If SIndexStart < SIndexEnd Then
                            SIndexStart += 1
                            ' Each SArrayID entry is scaled by the slots per sheet. For example,
                            ' SImpositionV 2, SImpositionH 2 and entry 3 give SSetIndex 12.
                            SSetIndex = SImpositionV * SImpositionH * SArrayID(SIndexStart)
                            SPrintPages = 1
                            e.HasMorePages = True
                        Else
                            e.HasMorePages = False
                        End If
                    Else
                        SIndexStart += 1

                        If SIndexStart < SArrayID.Length Then
                            ' Maps the SArrayID entry to a starting SSetIndex; take SKumisu 3 and
                            ' SImpositionV*SImpositionH = 4. Entry 2 is below SKumisu and gives 1.
                            ' Entry 6 is a multiple of 3 and gives 3*4*(2-1)+3-1 = 14. Entry 7
                            ' gives 3*4*2 + 1 - 1 = 24.
                            If SKumisu > SArrayID(SIndexStart) Then
                                SSetIndex = SArrayID(SIndexStart) - 1
                            Else
                                If SArrayID(SIndexStart) <> 0 AndAlso SArrayID(SIndexStart) Mod SKumisu = 0 Then
                                    SSetIndex = (SKumisu * SImpositionV * SImpositionH * ((SArrayID(SIndexStart) \ SKumisu) - 1)) + SKumisu - 1
                                Else
                                    SSetIndex = (SKumisu * SImpositionV * SImpositionH * (SArrayID(SIndexStart) \ SKumisu)) + SArrayID(SIndexStart) Mod SKumisu - 1
                                End If
                            End If
                            ' SPageNumber is set to the entry and raised by one at the start of
                            ' the next call, so that page is drawn with SPageNumber equal to the
                            ' entry plus one.
                            SPageNumber = SArrayID(SIndexStart)
                            e.HasMorePages = True
                        Else
                            e.HasMorePages = False
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "DrPrintMenu", "Form", "MsgBox" & PF_XMLSTRING_INDEX("ErrAllPrint"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
        End Try

        'フォントが存在しない場合、
        If PD_SYSTEM_SETTING.sPreviewMenu = 1 AndAlso PD_FONTNOTHING <> "" Then
            ' Same font report as the other print handlers, shown only when sPreviewMenu is 1.
            MsgData = PF_GETXMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "MsgBox" & PF_XMLSTRING_INDEX("FontNothing"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            MsgBox(MsgData.sMSGTEXT & vbNewLine & PD_FONTNOTHING, MsgData.sMSGSTYLE, MsgData.sMSGTITLE)
        End If

    End Sub

End Class
