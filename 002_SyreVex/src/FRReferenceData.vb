' Shows one category's rows of SHFDataList in a grid built at load time, edits them, and writes
' them back through PDADAPTER_HOJYO. Load creates the grid and its columns from the form's XML
' field definitions, fills SCOBTABLE, binds it, and hooks every item of the main form's function
' menu to FncMenu_Click, which dispatches by Tag in FUNCTION_RET. Save and Sort both commit the
' grid's pending edits, drop blank rows and call Update; Sort then re-reads and rebinds the rows.
' On closing, the stored rows are read again and compared with the grid, and any difference leads
' to RET_SAVE. FormClosed then releases the table, builder and adapter and gives control back to
' the owner form.
Option Explicit On
Option Infer Off
Imports VB = Microsoft.VisualBasic

Public Class FRReferenceData

#Region "   Custom Property"
    ''' <summary>
    ''' Selects the rows to show, since every query filters on ListNo equal to it.
    ''' DefaultValuesNeeded also writes it into each new row, and it appears in the window title.
    ''' </summary>
    Public Property CustomListNo As Integer                     ' 分類№
    ''' <summary>
    ''' Written into the ListNam cell of new rows, appended to the title, and passed as sheet name
    ''' and title to the import and export dialogs.
    ''' </summary>
    Public Property CustomListName As String                    ' 分類名称
    ''' <summary>
    ''' FormClosed restores and re-enables this form, so it must be set before the form closes.
    ''' </summary>
    Public Property CustomOwnerForm As Form                     ' オーナーフォーム
#End Region

#Region "   変数定義"
    ''' <summary>
    ''' Every handler finds the grid through Me.Controls(SDGV), and Load gives the grid this Name,
    ''' so the two must stay equal.
    ''' </summary>
    Const SDGV As String = "gridReferenceData"                  ' Grid名
    ''' <summary>
    ''' Filled from PDADAPTER_HOJYO in Load and Sort and bound to the grid. Save and Sort reassign
    ''' it from the grid's DataSource before Update, so Update always gets the table the grid
    ''' actually edits.
    ''' </summary>
    Private SCOBTABLE As DataTable                              ' オブジェクトテーブル（データグリッド用）
    ''' <summary>
    ''' Attached to PDADAPTER_HOJYO so that Update can generate insert, update and delete commands
    ''' from the adapter's Select. It is tied to the adapter it was built with, so it is rebuilt
    ''' each time a new adapter is created.
    ''' </summary>
    Private SCMDBLD As OleDb.OleDbCommandBuilder                ' コマンドビルダー
    Private sMsg As PD_XML_MSGBOX_TYPE ' メッセージ
#End Region

#Region "   機能メニュークリック時処理"
    ''' <summary>
    ''' Load attaches this to every top-level item of FMMain.FncMenu and to their direct dropdown
    ''' items. The item's Tag is passed as the function key, and an item without a Tag passes
    ''' Nothing, which matches no case.
    ''' </summary>
    Private Sub FncMenu_Click(ByVal Sender As Object, ByVal e As System.EventArgs)
        '**************************************************************
        '   機能      : 機能メニュークリック時処理
        '   返り値    : なし
        '   機能説明  : 
        '   備考      : 
        '**************************************************************
        FUNCTION_RET(CType(Sender, System.Windows.Forms.ToolStripMenuItem).Tag)
    End Sub
#End Region

#Region "   機能振り分け処理"
    ''' <summary>
    ''' Dispatches on the menu item's Tag. An unknown or Nothing tag does nothing. Any error raised
    ''' in a handler without its own Try, such as a failed update of Save or Sort, jumps to L17 and
    ''' is shown there.
    ''' </summary>
    Private Sub FUNCTION_RET(Optional strRetSyori As String = Nothing)
        Dim sReturn As String = strRetSyori                         ' 返り文字列

        ' オンエラー
        On Error GoTo L17

        Select Case sReturn
            Case "NewRecord"
                RET_NEWRECORD()                                     ' 追加処理
            Case "Search"
                RET_SEARCH()                                        ' 検索
            Case "Delete"
                RET_DELETE()                                        ' 削除
            Case "Save"
                RET_SAVE()                                          ' 保存
            Case "Sort"
                RET_SORT()                                          ' 再ソート
            Case "Close"
                ' Close raises FormClosing, which may save, and FormClosed, which disposes the
                ' data objects, before Dispose runs.
                Me.Close()                                          ' 終了（非表示）
                Me.Dispose()                                        ' 廃棄⇒メモリから削除
            Case "DataInput"
                RET_DATAIN()                                        ' データ入力
            Case "DataOutput"
                RET_DATAOUT()                                       ' データ出力
        End Select

        Exit Sub
L17:
        MsgBox("更新エラー" + Err.Description)
    End Sub
#End Region

#Region "   追加処理"
    Private Sub RET_NEWRECORD()
        '**************************************************************
        '   機能      : 追加処理
        '   返り値    : なし
        '   機能説明  : 
        '   備考      : 
        '**************************************************************
        Dim dgv As CS_DATAGRIDVIEW                  ' データグリッド
        Dim Idx As Integer                          ' Index

        Try
            dgv = Me.Controls(SDGV)
            ' When adding is allowed, the last grid row is the empty new-row placeholder. For
            ' example, 5 data rows give Count 6 and Idx 5, so the cursor goes to column 3 of the
            ' blank row, ready for typing.
            Idx = dgv.Rows.Count - 1
            dgv.CurrentCell = dgv.Rows(Idx).Cells(3)
            dgv = Nothing

        Catch ex As Exception
            MsgBox(Me.Name + ":F1(新規行)" + vbCrLf + ex.Message.ToString, , PD_APPTITLE)
        End Try
    End Sub
#End Region

#Region "   削除処理"
    Private Sub RET_DELETE()
        '**************************************************************
        '   機能      : 削除処理
        '   返り値    : なし
        '   機能説明  : 
        '   備考      : 
        '**************************************************************
        Dim dgv As CS_DATAGRIDVIEW                  ' データグリッド
        Dim rtn As MsgBoxResult                     ' 復帰値

        ' オンエラー
        On Error GoTo L0

        dgv = Me.Controls(SDGV)

        ' The confirmation text is looked up in the run-message XML by form name and the Delete
        ' item key. Any answer other than No goes on to delete.
        rtn = PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function", "Item" & PF_XMLSTRING_INDEX("Delete"), "MsgBox" & PF_XMLSTRING_INDEX("Run"))

        ' 削除（しない場合）
        If MsgBoxResult.No = rtn Then
            Exit Sub
        End If

        ' Delete only marks the rows, and they are removed from the database on the next save.
        PS_GRID_DELETEROWS(dgv)

        Exit Sub
L0:
    End Sub
#End Region

#Region "   検索処理"
    Private Sub RET_SEARCH()
        '**************************************************************
        '   機能      : 検索処理
        '   返り値    : なし
        '   機能説明  : 
        '   備考      : 
        '**************************************************************
        Dim SerData As String                           ' 検索データ
        Dim SortitemData As String                      ' ソートしている項目のデータ
        Dim dgv As DataGridView                         ' データグリッド
        Dim Idx As Integer                              ' 検索行index
        Dim CurIdx As Integer                           ' 現在行index
        Dim dtb As DataTable                            ' データテーブル
        Dim dvw As DataView                             ' データビュー
        Dim ColNam As String                            ' 項目名

        Try
            ' InputBox returns an empty string both for Cancel and for an empty entry, so either
            ' one ends the search with nothing changed.
            SerData = InputBox("項目１で検索します。", "参照データ検索", "")
            If SerData = "" Then
                Exit Sub
            End If

            SortitemData = ""
            dgv = Me.Controls(SDGV)
            ' Kept so the cursor can return to this row when the found value cannot be located
            ' again. A grid with no current row throws here and ends in the Catch.
            CurIdx = dgv.CurrentRow.Index
            ' Mono: a filter that leaves no row moves the current cell onto the new row, which Mono adds to the view, and the
            ' rows shown again then stay behind it; the open editor takes the filtered row's text and writes it over the row
            ' it stands on unfiltered. The typed edit goes into its row first, and the new row is off while the filter runs.
            dgv.EndEdit() : dgv.AllowUserToAddRows = False
            dtb = New DataTable
            dvw = New DataView
            ' The search works on the bound table's DefaultView. Because the grid shows that same
            ' view, each RowFilter set below also hides rows in the grid until it is cleared.
            dtb = dgv.DataSource                                ' テーブル接続

            dvw = dtb.DefaultView
            ' The key is table column 3. String columns and other columns are searched
            ' differently.
            ColNam = dtb.Columns(3).ColumnName
            If dtb.Columns(3).DataType.ToString = "System.String" Then
                ' The first attempt is a prefix match, with single quotes doubled so the input
                ' stays inside the literal. For example, input ab gives "Col Like 'ab%'", and the
                ' first row of the view in its current order supplies the value.
                dvw.RowFilter = ColNam & " Like '" & SerData.Replace("'", "''") & "%'"
                If dvw.Count > 0 Then
                    SortitemData = dvw(0)(ColNam).ToString   ' 一致するデータがある
                Else
                    ' With no prefix match, the first row whose key sorts at or after the input is
                    ' taken. Here the % is compared as an ordinary character, so "ac" qualifies
                    ' for input ab.
                    dvw.RowFilter = ColNam & " >= '" & SerData.Replace("'", "''") & "%'"
                    If dvw.Count > 0 Then
                        SortitemData = dvw(0)(ColNam).ToString   ' 一致するデータがある
                    End If
                End If
            Else
                ' For a non-string key, only numeric input is searched: first an exact match, then
                ' the first value at or above it. Non-numeric input leaves SortitemData empty, so
                ' the cursor does not move.
                If IsNumeric(SerData) Then
                    dvw.RowFilter = ColNam & " = " & SerData
                    If dvw.Count > 0 Then
                        SortitemData = dvw(0)(ColNam).ToString   ' 一致するデータがある
                    Else
                        dvw.RowFilter = ColNam & " >= " & SerData
                        If dvw.Count > 0 Then
                            SortitemData = dvw(0)(ColNam).ToString   ' 一致するデータがある
                        End If
                    End If
                End If
            End If
            dgv.EndEdit()
            ' Clearing the filter and re-enabling adding before the row is located makes the index
            ' from Find refer to the full set of rows the grid shows.
            dvw.RowFilter = ""                                      ' フィルター解除
            dgv.AllowUserToAddRows = True

            ' データが存在する
            If SortitemData <> vbNullString Then
                ' Find requires Sort to be set, and it returns a position in the sorted view. The
                ' grid shows this view, so that position is also the grid row. For keys b, a, c
                ' and input b, the view becomes a, b, c, Find returns 1, and row 1 is selected.
                ' The sort stays in place after the search.
                dvw.Sort = ColNam                                     ' 項目名でソーティング
                Idx = dvw.Find(SortitemData)                            ' 検索
                If Idx = -1 Then                                     ' データがない
                    Idx = CurIdx
                    Call PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function", "Item" & PF_XMLSTRING_INDEX("Search"), "MsgBox" & PF_XMLSTRING_INDEX("Run"))
                End If
                ' The found cell is scrolled to the top first, then made current so editing starts
                ' there.
                dgv.FirstDisplayedCell = dgv.Rows(Idx).Cells(3)
                dgv.CurrentCell = dgv.Rows(Idx).Cells(3)        ' 検索データをカレントに設定
            End If
            dgv = Nothing
        Catch ex As Exception
            MsgBox("検索エラー" + Err.Description)
        End Try
    End Sub
#End Region

#Region "   データ出力"
    Private Sub RET_DATAOUT()
        '**************************************************************
        '   機能      : データ出力
        '   返り値    : なし
        '   機能説明  : 
        '   備考      : 
        '**************************************************************
        Dim dgv As CS_DATAGRIDVIEW                          ' データグリッド
        Dim rtn As MsgBoxResult                             ' 復帰値
        Dim fdlg As SaveFileDialog                          ' 保存ファイルダイアログ
        Dim sFNam As String                                 ' スプレット出力ファイル情報
        Dim fchk As Boolean                                 ' 保存ファイル重複チェック
        Dim dgs As dRProgres                                 ' 進捗状況（データテーブル出力用）

        Dgv = CType(Me.Controls(SDGV), CS_DATAGRIDVIEW)
        ' An empty grid shows the no-data message for the output item and stops.
        If Dgv.Rows.Count = 0 Then
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function", "Item" & PF_XMLSTRING_INDEX("Other"), "DropDownItem" & PF_XMLSTRING_INDEX("DataOutput"), "MsgBox" & PF_XMLSTRING_INDEX("DataNothing"))
            Exit Sub
        End If

        ' セルの編集終了
        Dgv.EndEdit()
        Dgv = Nothing

        fchk = False                                        ' ファイル保存重複チェック初期化
        sFNam = ""                                          ' ファイル名初期化

        If MsgBoxResult.No = PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function", "Item" & PF_XMLSTRING_INDEX("Other"), "DropDownItem" & PF_XMLSTRING_INDEX("DataOutput"), "MsgBox" & PF_XMLSTRING_INDEX("Run")) Then
            Exit Sub
        End If

        fdlg = New SaveFileDialog                           ' 表示ダイアログサイズ

        fdlg.Filter = "ﾃｷｽﾄFile(*.csv)|*.csv|ﾃｷｽﾄFile(*.txt)|*.txt|ExcelFile(*.xls/*.xlsx)|*.xls;*.xlsx"
        ' The dialog's own overwrite prompt is off because the existing-file question is asked
        ' through the XML message below.
        fdlg.OverwritePrompt = False                        ' 上書きチェック
        rtn = fdlg.ShowDialog(Me)                           ' ファイル保存ダイアログ
        If rtn = DialogResult.OK Then                      ' 保存ファイルダイアログOKボタン
            ' データテーブル出力用CSVファイルチェック
            sFNam = fdlg.FileName
            ' An existing file is moved to ___temp in the work folder, after any older ___temp is
            ' deleted. This keeps it so it can be put back if the export does not complete. fchk
            ' records that a backup exists.
            If PF_FILEEXISTS(sFNam) Then
                fchk = True                                ' 同じファイル名のデータがある
                rtn = PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function", "Item" & PF_XMLSTRING_INDEX("Other"), "DropDownItem" & PF_XMLSTRING_INDEX("DataOutput"), "MsgBox" & PF_XMLSTRING_INDEX("FileUpdateCheck"))
                If MsgBoxResult.No = rtn Then                   ' 更新はしない
                    Exit Sub
                End If
                Try
                    System.IO.File.Delete(PD_SYSTEM_SETTING.sWorkFolder & "___temp")
                    System.IO.File.Move(sFNam, PD_SYSTEM_SETTING.sWorkFolder & "___temp")
                Catch ex As Exception
                    MsgBox(Err.Description, , "Text データ出力エラー")
                    Exit Sub
                End Try
            End If

            dgs = New dRProgres
            dgs.CustomSetFileName = fdlg.FileName
            dgs.CustomSetSheetName = CustomListName
            dgs.CustomOwnerForm = Me
            dgs.CustomMenuRet = PD_SYORI.sMenuRet
            dgs.CustomBunruiNo = CustomListNo
            dgs.CustomBunruiTitle = CustomListName
            dgs.CustomDatatable = CType(CType(Me.Controls(SDGV), CS_DATAGRIDVIEW).DataSource, DataTable)
            dgs.CS_DGV = CType(Me.Controls(SDGV), CS_DATAGRIDVIEW)
            ' The output type comes from the last three characters of the chosen name. For
            ' example, list.csv gives 0 and list.txt gives 1, both text output. book.xlsx ends in
            ' lsx and falls to 2, Excel output, as does any other ending.
            Select Case VB.Right(fdlg.FileName, 3)
                Case "csv"
                    dgs.CustomSetFileType = 0
                    dgs.CustomSyori = "TextOutput"
                Case "txt"
                    dgs.CustomSetFileType = 1
                    dgs.CustomSyori = "TextOutput"
                Case Else
                    dgs.CustomSetFileType = 2
                    dgs.CustomSyori = "ExcelOutput"
            End Select
            dgs.ShowDialog(Me)
            ' On Complete the backup is discarded. Otherwise the new file is deleted and, if a
            ' backup was made, moved back in its place, and then the cancel message is shown.
            Select Case dgs.CustomSet
                Case clsdRProgres.CustomSet.Complete
                    System.IO.File.Delete(PD_SYSTEM_SETTING.sWorkFolder & "___temp")
                    PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function", "Item" & PF_XMLSTRING_INDEX("Other"), "DropDownItem" & PF_XMLSTRING_INDEX("DataOutput"), "MsgBox" & PF_XMLSTRING_INDEX("Complet"))

                Case Else
                    If fchk Then
                        Try
                            System.IO.File.Delete(sFNam)
                            System.IO.File.Move(PD_SYSTEM_SETTING.sWorkFolder & "___temp", sFNam)
                        Catch ex As Exception
                            MsgBox(Err.Description)
                        End Try
                    Else
                        System.IO.File.Delete(sFNam)
                    End If
                    PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function", "Item" & PF_XMLSTRING_INDEX("Other"), "DropDownItem" & PF_XMLSTRING_INDEX("DataOutput"), "MsgBox" & PF_XMLSTRING_INDEX("Cancel"))
            End Select
        End If
    End Sub
#End Region

#Region "   データ入力"
    Private Sub RET_DATAIN()
        '**************************************************************
        '   機能      : データ入力処理
        '   返り値    : なし
        '   機能説明  : 
        '   備考      : 
        '**************************************************************
        Dim rtn As MsgBoxResult                                ' 復帰値
        Dim opf As OpenFileDialog
        Dim dgs As dRProgres

        ' データ入力
        If MsgBoxResult.No = PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function", "Item" & PF_XMLSTRING_INDEX("Other"), "DropDownItem" & PF_XMLSTRING_INDEX("DataInput"), "MsgBox" & PF_XMLSTRING_INDEX("Run")) Then
            Exit Sub
        End If

        opf = New OpenFileDialog
        opf.Filter = "ﾃｷｽﾄFile(*.csv)|*.csv|ﾃｷｽﾄFile(*.txt)|*.txt|ExcelFile(*.xls/*.xlsx)|*.xls;*.xlsx"
        rtn = opf.ShowDialog(Me)
        If rtn = DialogResult.OK Then                      ' テキスト出力ダイアログOKボタン
            dgs = New dRProgres
            dgs.CustomSetFileName = opf.FileName
            dgs.CustomSetSheetName = CustomListName
            dgs.CustomOwnerForm = Me
            dgs.CustomMenuRet = PD_SYORI.sMenuRet
            dgs.CustomBunruiNo = CustomListNo
            dgs.CustomBunruiTitle = CustomListName
            ' The import writes into the bound table itself (PS_GRID_USERADDEDROW binds the grid to a copy of
            ' SCOBTABLE). Imported rows stay unsaved until Save, Sort or closing.
            dgs.CustomDatatable = CType(Me.Controls(SDGV), CS_DATAGRIDVIEW).DataSource

            ' Same mapping from extension to type as in output: csv gives 0, txt gives 1, and
            ' anything else gives 2 with Excel input.
            Select Case VB.Right(opf.FileName, 3)
                Case "csv"
                    dgs.CustomSetFileType = 0
                    dgs.CustomSyori = "TextInput"
                Case "txt"
                    dgs.CustomSetFileType = 1
                    dgs.CustomSyori = "TextInput"
                Case Else
                    dgs.CustomSetFileType = 2
                    dgs.CustomSyori = "ExcelInput"
            End Select
            dgs.ShowDialog(Me)
            Select Case dgs.CustomSet
                Case clsdRProgres.CustomSet.Complete
                    PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function", "Item" & PF_XMLSTRING_INDEX("Other"), "DropDownItem" & PF_XMLSTRING_INDEX("DataInput"), "MsgBox" & PF_XMLSTRING_INDEX("Complet"))
                Case Else
                    PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function", "Item" & PF_XMLSTRING_INDEX("Other"), "DropDownItem" & PF_XMLSTRING_INDEX("DataInput"), "MsgBox" & PF_XMLSTRING_INDEX("Cancel"))
            End Select

            ' Redraws the grid so rows added to its bound table during the import become visible.
            CType(Me.Controls(SDGV), CS_DATAGRIDVIEW).Refresh()
        End If
    End Sub
#End Region

#Region "   保存処理"
    Private Sub RET_SAVE()
        '**************************************************************
        '   機能      : 保存処理
        '   返り値    : なし
        '   機能説明  : 
        '   備考      : 
        '**************************************************************
        Dim dgv As CS_DATAGRIDVIEW                  ' データグリッド
        Dim rtn As MsgBoxResult                     ' 復帰値

        ' Answering No leaves the edits in the grid unsaved.
        rtn = PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function", "Item" & PF_XMLSTRING_INDEX("Save"), "MsgBox" & PF_XMLSTRING_INDEX("Run"))

        ' 保存（しない場合）
        If MsgBoxResult.No = rtn Then
            Exit Sub
        End If

        ' 編集データを変更データテーブルに取り込む
        Dgv = CType(Me.Controls(SDGV), CS_DATAGRIDVIEW)
        ' EndEdit commits the open cell, PS_GRID_DROPBLANK removes blank rows, and SCOBTABLE is
        ' then pointed at the table the grid is bound to, so Update sees the grid's rows.
        Dgv.EndEdit() : PS_GRID_DROPBLANK(Dgv) : SCOBTABLE = Dgv.DataSource
        ' Moving the current cell to row 0 makes the grid leave the row being edited, which pushes
        ' that row's values into its DataRow. A grid with no rows throws here.
        Dgv.CurrentCell = Dgv.Item(3, 0)
        Dgv = CType(Me.Controls(SDGV), CS_DATAGRIDVIEW)
        ' The index check keeps the new-row placeholder, which has no DataRow, from being used as
        ' a table index. Any row edit still open on the current row is then ended.
        If Dgv.CurrentRow.Index < SCOBTABLE.Rows.Count Then
            SCOBTABLE.Rows(Dgv.CurrentRow.Index).EndEdit()
        End If
        Dgv = Nothing
        ' Update sends the table's added, changed and deleted rows, including rows marked by
        ' Delete, using SCMDBLD's commands. A failure raises an error that reaches FUNCTION_RET's
        ' handler when called from the menu.
        PDADAPTER_HOJYO.Update(SCOBTABLE)                                   ' 更新
    End Sub
#End Region

#Region "   再ソート(保存して再表示)"
    Private Sub RET_SORT()
        '**************************************************************
        '   機能      : 再ソート(保存して再表示)
        '   返り値    : なし
        '   機能説明  : 
        '   備考      : 
        '**************************************************************
        Dim dgv As CS_DATAGRIDVIEW                  ' データグリッド
        Dim rtn As MsgBoxResult                     ' 復帰値

        rtn = PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function", "Item" & PF_XMLSTRING_INDEX("Sort"), "MsgBox" & PF_XMLSTRING_INDEX("Run"))

        ' ディスプレイソート（しない場合）
        If MsgBoxResult.No = rtn Then
            Exit Sub
        End If

        ' 編集データを変更データテーブルに取り込む
        Dgv = CType(Me.Controls(SDGV), CS_DATAGRIDVIEW)
        ' Same commit-and-update sequence as RET_SAVE, so the re-read below also returns unsaved
        ' edits.
        Dgv.EndEdit() : PS_GRID_DROPBLANK(Dgv) : SCOBTABLE = Dgv.DataSource
        Dgv.CurrentCell = Dgv.Item(3, 0)
        Dgv = CType(Me.Controls(SDGV), CS_DATAGRIDVIEW)
        If Dgv.CurrentRow.Index < SCOBTABLE.Rows.Count Then
            SCOBTABLE.Rows(Dgv.CurrentRow.Index).EndEdit()
        End If
        Dgv = Nothing
        PDADAPTER_HOJYO.Update(SCOBTABLE)               ' 更新

        ' Rows come back from the database ordered by DSF_001 and then ID, and that is what puts
        ' the grid into key order. A new adapter and builder replace the old ones, and the grid is
        ' rebound to the fresh table.
        SCOBTABLE = New DataTable
        ' The Or Is Null keeps rows whose DSF_001 is null. For those rows the Not = test yields
        ' null rather than true, so they would otherwise be dropped along with the rows equal to
        ' the marker string.
        PD_SQLWORK = "Select * From SHFDataList Where ListNo = " & CustomListNo & " And (Not DSF_001 = '-Torbenor-DummyData-Torbenor-DummyData-' Or DSF_001 Is Null) Order By DSF_001,ID"               ' 品名マスターＳＱＬ文
        PDADAPTER_HOJYO = New OleDb.OleDbDataAdapter(PD_SQLWORK, PDCONNECTION_HOJYO)
        PDADAPTER_HOJYO.Fill(SCOBTABLE)                 ' テーブルコピー
        SCMDBLD = New System.Data.OleDb.OleDbCommandBuilder(PDADAPTER_HOJYO)

        Dgv = CType(Me.Controls(SDGV), CS_DATAGRIDVIEW)
        Dgv.DataSource = SCOBTABLE          ' データデーブル接続
        Dgv = Nothing
    End Sub
#End Region

#Region "   初期データセット"
    Private Sub GridView_DefaultValuesNeeded(ByVal sender As Object, ByVal e As DataGridViewRowEventArgs)
        ' Runs when the grid creates a new row. It stamps the row with this category so saved rows
        ' reappear under the same ListNo. It needs grid columns named ListNo and ListNam from the
        ' XML Name entries.
        e.Row.Cells("ListNo").Value = CustomListNo                  ' リスト番号
        e.Row.Cells("ListNam").Value = CustomListName               ' 分類名
    End Sub
#End Region

#Region "   閉じる時"
    Private Sub FRRefernceData_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        ' Releases the table, builder and adapter that Load or Sort created, then restores the
        ' owner form and re-enables it.
        WindowState = FormWindowState.Normal
        SCOBTABLE.Dispose()                                     ' テーブル開放
        SCMDBLD.Dispose()
        PDADAPTER_HOJYO.Dispose()
        PS_MDINORMAL(CustomOwnerForm)                           ' オーナーフォームの状態を元に戻す (Mono: BasForm.MonoWorkarounds)
        CustomOwnerForm.Enabled = True                          ' オーナーをアクティブに設定
    End Sub

    Private Sub FRRefernceData_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        Dim bsv As Boolean
        Dim BTableTmp As DataTable
        Dim SDA As OleDb.OleDbDataAdapter
        Dim dgv As CS_DATAGRIDVIEW

        ' bsv becomes true when the grid differs from the stored rows. Closing is never cancelled
        ' here: a difference only leads to RET_SAVE, whose No answer discards the edits.
        bsv = False
        BTableTmp = New DataTable
        ' 品名マスターから一旦データテーブルに読み込み
        PD_SQLWORK = "Select * From SHFDataList Where ListNo = " & CustomListNo & " And (Not DSF_001 = '-Torbenor-DummyData-Torbenor-DummyData-' Or DSF_001 Is Null) Order By DSF_001,ID"               ' 品名マスターＳＱＬ文
        SDA = New OleDb.OleDbDataAdapter(PD_SQLWORK, PDCONNECTION_HOJYO)
        SDA.Fill(BTableTmp)
        dgv = CType(Me.Controls(SDGV), CS_DATAGRIDVIEW)
        ' Mono's grid adds a row when its new row is entered (.NET's adds none until typed into): a row left blank goes.
        dgv.EndEdit() : PS_GRID_DROPBLANK(dgv)
        ' RowCount includes the new-row placeholder, so equal counts mean that no rows were added
        ' or removed. For example, 10 stored rows against 11 grid rows go on to the cell check,
        ' while 12 grid rows count as changed.
        If dgv.RowCount - 1 = BTableTmp.Rows.Count Then
            For ii As Integer = 0 To BTableTmp.Rows.Count - 1
                ' Reaching the placeholder inside the stored-row range means the rows no longer
                ' line up, so it counts as a change.
                If ii = dgv.NewRowIndex Then
                    bsv = True
                    Exit For
                End If
                For jj As Integer = 0 To BTableTmp.Columns.Count - 1
                    Try
                        ' Cells are compared as text, by position and column name. A grid showing
                        ' rows in an order other than DSF_001, ID therefore counts as changed, and
                        ' so does a column missing from the grid, which throws and is caught
                        ' below.
                        If BTableTmp.Rows(ii).Item(jj).ToString <> dgv.Rows(ii).Cells(BTableTmp.Columns(jj).ColumnName).Value.ToString Then
                            bsv = True
                            Exit For
                        End If
                    Catch ex As Exception
                        bsv = True
                        Exit For
                    End Try
                Next
                If bsv Then Exit For
            Next
        Else
            Console.WriteLine(dgv.RowCount)
            bsv = True
        End If
        dgv = Nothing
        BTableTmp.Dispose()                               ' テーブル開放
        SDA.Dispose()                                   ' データアダプタ開放

        If bsv Then
            ' Saves only when a difference was found, after the usual save confirmation.
            RET_SAVE()
        End If
    End Sub
#End Region

#Region "   初期処理(Load時)"
    Private Sub FRRefernceData_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        '**************************************************************
        '   機能      : 初期処理(Load時)
        '   返り値    : なし
        '   機能説明  : 
        '   備考      : 
        '**************************************************************
        Me.Name = "FRReferenceData"                                 ' フォーム名称
        Dim CS_DGV As CS_DATAGRIDVIEW                               ' DBGrid
        Dim tbsc As DataGridViewTextBoxColumn                       ' 列情報(TextBoxColumn)
        Dim dri As System.Xml.XmlElement                            ' Recードエレメント
        Dim vI, vI1 As Integer                                      ' Counter
        Dim fw As Integer                                           ' フィールド幅

        ' フィールド
        vI = 0
        fw = 0

        ' Opens the form as an MDI child of the main form.
        MdiParent = FMMain

        ' フォントの設定
        Font = PD_FONT_POPUP

        ' フォーム名
        Text = PF_GETXMLSTRING(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "Text")

        ' ================================================================================
        ' データグリッド設定
        ' ================================================================================
        CS_DGV = New CS_DATAGRIDVIEW
        CS_DGV.Dock = DockStyle.Fill
        CS_DGV.EditMode = DataGridViewEditMode.EditOnEnter      ' 編集開始キー
        CS_DGV.Name = SDGV                                      ' Grid名
        ' The grid is named and added before the column loop, because that loop reads its font
        ' back through Me.Controls(SDGV).
        Me.Controls.Add(CS_DGV)
        With CS_DGV
            .ScrollBars = System.Windows.Forms.ScrollBars.Both
            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing   ' 行のリサイズ(禁止)
            ' Header height is 1.2 times the text height of the grid font. For example, 15 gives
            ' 18.
            .ColumnHeadersHeight = PF_TEXTHEIGHT(.Font) * 1.2    ' 列項目行高さ

            .AllowUserToAddRows = True                              ' 行の追加
            .AllowUserToDeleteRows = True                           ' 行の削除
            .AlternatingRowsDefaultCellStyle.BackColor = Color.LightGray     ' 行の色
            .AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.None   ' 行サイズの自動設定(NONE)
            ' Wide enough for the width PF_FORM_STRINGSIZE returns for 4, the same measure used
            ' for the Digit widths below.
            .RowHeadersWidth = PF_FORM_STRINGSIZE(Me, .Font, 4).Width       ' 行ヘッダー幅
            .EditMode = DataGridViewEditMode.EditOnEnter            ' 行編集開始キー
            .AllowDrop = False                                      ' ドロップ
            .MultiSelect = True                                     ' 複数同時選択
            .SelectionMode = DataGridViewSelectionMode.RowHeaderSelect     ' 行選択
            Dim nl As System.Xml.XmlNodeList
            nl = PF_GETXMLNODELIST(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "DataGridView", "Field")
            ' Each Field element of the form's DataGridView node describes one column. Only Style
            ' TextBox adds a column, yet .Columns(vI) assumes field vI made column vI, so every
            ' field needs that style.
            For vI = 0 To nl.Count - 1
                dri = CType(nl(vI), System.Xml.XmlElement)

                Select Case dri.GetAttribute("Style")
                    Case "TextBox"
                        tbsc = New DataGridViewTextBoxColumn
                        .Columns.Add(tbsc)
                End Select

                With .Columns(vI)
                    .SortMode = DataGridViewColumnSortMode.Programmatic     ' ソートモード
                    ' The third column (index 2) cannot be edited.
                    If vI = 2 Then .ReadOnly = True
                    For vI1 = 0 To nl(vI).ChildNodes.Count - 1
                        Select Case nl(vI).ChildNodes(vI1).Name
                            ' Digit sets the width through the string-size measure. Zero hides the
                            ' column and leaves it out of fw, the running total of visible column
                            ' widths.
                            Case "Digit"
                                .Width = PF_FORM_STRINGSIZE(Me, CType(Me.Controls(SDGV), CS_DATAGRIDVIEW).Font, CType(nl(vI).ChildNodes(vI1).InnerText, Integer)).Width
                                If CType(nl(vI).ChildNodes(vI1).InnerText, Integer) = 0 Then
                                    .Visible = False
                                Else
                                    .Visible = True
                                    fw = fw + .Width
                                End If
                            Case "Name"
                                .Name = nl(vI).ChildNodes(vI1).InnerText
                            Case "Text"
                                .HeaderText = nl(vI).ChildNodes(vI1).InnerText
                            ' Ties the column to the table column of that name. It is set before
                            ' DataSource is assigned below, so binding fills these columns.
                            Case "Mapping"
                                .DataPropertyName = nl(vI).ChildNodes(vI1).InnerText
                            Case "ToolTip"
                                .ToolTipText = nl(vI).ChildNodes(vI1).InnerText
                            Case "Alignment"
                                ' 右 right-aligns the column, 中 centers it, and any other value
                                ' left-aligns it.
                                Select Case nl(vI).ChildNodes(vI1).InnerText
                                    Case "右"
                                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                                    Case "中"
                                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                                    Case Else
                                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                                End Select
                        End Select
                    Next
                End With
            Next

        End With

        ' 品名マスターから一旦データテーブルに読み込み
        SCOBTABLE = New DataTable
        ' Same query as Sort and closing, so all three see the same set of rows in the same order.
        PD_SQLWORK = "Select * From SHFDataList Where ListNo = " & CustomListNo & " And (Not DSF_001 = '-Torbenor-DummyData-Torbenor-DummyData-' Or DSF_001 Is Null) Order By DSF_001,ID"               ' 品名マスターＳＱＬ文
        PDADAPTER_HOJYO = New OleDb.OleDbDataAdapter(PD_SQLWORK, PDCONNECTION_HOJYO)
        PDADAPTER_HOJYO.Fill(SCOBTABLE)
        ' Without the builder, Update would have no commands to write the grid's changes.
        SCMDBLD = New OleDb.OleDbCommandBuilder(PDADAPTER_HOJYO)

        ' データグリッドビューにＤB接続
        With CType(Me.Controls(SDGV), CS_DATAGRIDVIEW)
            .DataSource = SCOBTABLE
            ' Both handlers are attached after binding. DefaultValuesNeeded stamps the category
            ' into new rows, and PS_GRID_USERADDEDROW handles a row the user starts adding.
            AddHandler .DefaultValuesNeeded, AddressOf GridView_DefaultValuesNeeded
            AddHandler .UserAddedRow, AddressOf PS_GRID_USERADDEDROW
        End With

        ' Starts at 80% of the main window's client width and 70% of its height, placed at the top
        ' left. For example, a 1000×800 client area gives 800×560.
        Me.Width = FMMain.ClientSize.Width * 0.8              ' 初期値表示サイズ
        Me.Height = FMMain.ClientSize.Height * 0.7            ' 初期値表示サイズ
        Me.Location = New Point(0, 0)

        Me.Text = Me.Text & "  (番号 = " & CustomListNo & " : 分類名 = " & CustomListName & ")"

        ' メニューストリップ設定
        If Not PF_MENUSTRIPSET(PD_SYSTEM_SETTING.sRunMessageXML, Me.Name, , FMMain.FncMenu, True) Then
            MsgBox("Function Set Err")
        End If

        ' クリックイベント設定
        With FMMain.FncMenu
            ' Every top-level item and each of its direct dropdown items gets FncMenu_Click. Items
            ' nested deeper get no handler.
            For vI = 0 To .Items.Count - 1
                AddHandler .Items(vI).Click, AddressOf FncMenu_Click
                For vI1 = 0 To CType(.Items(vI), ToolStripMenuItem).DropDownItems.Count - 1
                    AddHandler CType(.Items(vI), ToolStripMenuItem).DropDownItems(vI1).Click, AddressOf FncMenu_Click
                Next vI1
            Next vI
        End With
    End Sub
#End Region

#Region "   表示(Shown時)"
    Private Sub FRRefernceData_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        '**************************************************************
        '   機能      : 表示(Shown時)
        '   返り値    : なし
        '   機能説明  : 
        '   備考      : 
        '**************************************************************
        Call Activate()                                     ' フォームにフォーカス
        CType(Me.Controls(SDGV), CS_DATAGRIDVIEW).Focus()   ' データグリッドビューをアクティブ
    End Sub
#End Region
End Class
