''' <summary>
''' A pick-list form that runs the SQL in PpStrSQL, shows the result read-only in a grid it builds
''' at load time, and copies the chosen row into PpDataRow. Load sets the title, menu and grid and
''' wires the handlers. Shown then fills the shared PD_DATATABLE_DATA on a worker thread and binds
''' it, except when PD_SYORI.sMenuRet is "MM0101". Enter, a double-click, or the "DataRet" or "Run"
''' menu item all go through S_RET_DATARET, which copies the row's values by column name, sets
''' DialogResult to OK and closes. "Close" closes without a result. PD_SYORI.sGridRow holds the
''' returned row's position and is used again to place the current cell the next time the list is
''' shown.
''' </summary>
Public Class dRListSelect
    Public Property PpStrSQL As String = ""
    Public Property PpDataRow As DataRow = Nothing
    ''' <summary>
    ''' Created with the form and added to Controls in Load. Later code reaches it both through this
    ''' field and through Me.Controls("DgvData"), so the Name set in Load must stay "DgvData".
    ''' </summary>
    Private WithEvents DgvData As New CS_DATAGRIDVIEW
    ''' <summary>
    ''' Copied from PpStrSQL during Load, so PpStrSQL must be set before the form loads. A change
    ''' made after Load does not reach the query run in Shown.
    ''' </summary>
    Private S_SELECTSQL As String = ""


    '*****************************************************************
    '処理内容:フォームがロードされたときの処理
    '*****************************************************************
    Private Sub dRListSelect_Load(Sender As Object, e As EventArgs) Handles MyBase.Load
        '共通クラスの設定
        Me.Name = "dRListSelect"
        ' The title is looked up in the message XML under the form Name set on the line above, so
        ' the Name must be assigned first.
        Me.Text = basXML.PF_GETXMLSTRING(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "Text")
        Me.Font = PD_FONT_LIST
        '検索
        S_SELECTSQL = PpStrSQL
        '**********
        ' MENU 
        '**********
        fncMenu.Font = PD_FONT_MENUSTRIP
        'メニューストリップ共通設定
        If PF_MENUSTRIPSET(PD_SYSTEM_SETTING.sRunMessageXML, Me.Name, "", fncMenu, True) = False Then
            ' A failed menu setup only shows a message; loading continues and handlers are
            ' attached to whatever items exist.
            MsgBox("Function Set Err")
        End If
        'ファンクションボタンデフォルトイベント処理
        With fncMenu
            ' Each top-level item and its direct drop-down items route to FncMenu_Click, whose Tag
            ' picks the action. Deeper sub-menus are not wired.
            For Each toolMenuitem As ToolStripMenuItem In .Items
                AddHandler toolMenuitem.Click, AddressOf FncMenu_Click
                For Each toolmenuitem2 As ToolStripDropDownItem In toolMenuitem.DropDownItems
                    AddHandler toolmenuitem2.Click, AddressOf FncMenu_Click
                Next
            Next
        End With
        '******************
        ' Add Gridview 
        '******************
        DgvData.Name = "DgvData"
        DgvData.Dock = DockStyle.Fill
        DgvData.Font = PD_FONT_LIST
        ' Kept hidden while it is configured, and shown only after every handler below is
        ' attached.
        DgvData.Visible = False
        '一覧表追加
        Me.Controls.Add(DgvData)
        'データグリッドビュー設定
        PS_GRIDLOAD(Me, CType(Me.Controls("DgvData"), CS_DATAGRIDVIEW), PD_DATATABLE_MASKBAS)
        'データグリッドビュー設定(個別)
        With CType(Me.Controls("DgvData"), CS_DATAGRIDVIEW)
            '読み取り専用
            .ReadOnly = True
            'イベントプロシージャ
            ' CellEnter	フォーカスが新しいセルに移動する(セル単位)
            AddHandler .CellEnter, AddressOf GridView_CellEnter
            ' KeyDown on the grid itself, so pressing Enter on a row returns it through
            ' S_RET_DATARET.
            AddHandler .KeyDown, AddressOf GridView_EditingControl_KeyDown
            ' CellPainting	セルのペイント処理が必要となる
            AddHandler .CellPainting, AddressOf GridView_CellPainting
            ' After a cell is validated, the form is recalculated if that column's data number
            ' calls for it.
            AddHandler .CellValidated, AddressOf GridView_CellValidated
            ' CellValidating	データ検証が必要な場合(検証完了前)
            AddHandler .CellValidating, AddressOf GridView_CellValidating
            ' DataError	セルに形式の異なるデータが入力された場合
            AddHandler .DataError, AddressOf GridView_DataError
            ' Double-click is another path that returns the current row.
            AddHandler .CellDoubleClick, AddressOf GridView_CellDoubleClick
            ' EditingControlShowing	DataGridViewイベント「編集」用のコントロールが表示される
            AddHandler .EditingControlShowing, AddressOf GridView_EditingControlShowing
        End With
        'DataGridView表示
        DgvData.Visible = True
        'メニューを表示最背面(非表示BOX(txtinput)より後方(メニューを使用可能にする)
        fncMenu.SendToBack()
    End Sub

    '*****************************************************************
    '処理内容:グリッドビュー と関連したイベント処理
    '*****************************************************************
    '
    '処理内容:DataGridViewのセルにフォーカスが移動した場合
    Private Sub GridView_CellEnter(sender As Object, e As DataGridViewCellEventArgs)
        '入力客与え処理(20050509)
        Me.Refresh()
        ' Records the row, sets the IME from the column's control settings, and may open the
        ' reference form for that column.
        If (TypeOf sender Is DataGridView) Then
            '
            PD_SYORI.sCurrentRow = e.RowIndex
            'DataGridView取得
            Dim objDataGridView As DataGridView = CType(sender, DataGridView)
            objDataGridView.BeginEdit(False)
            'IME MODE 変更 2020/10/28 ImeMode.Off以外設定しないとIME処理されない
            Dim CtrlID As Integer = objDataGridView.Columns(objDataGridView.CurrentCell.ColumnIndex).Tag

            'ひらがな、全角カタカナ、半角カタカナ、全角英数、半角英数

            Select Case PD_CARD_CONTROL(CtrlID).sIMEMODE
                ' The column's Tag is the index into PD_CARD_CONTROL. sIMEMODE may be a code or a
                ' Japanese name: for example, "3" or "全角カタカナ" both give Katakana. Any unmatched
                ' value, including an empty one, turns the IME off.
                Case "2", "ひらがな"
                    'ひらがな
                    objDataGridView.ImeMode = System.Windows.Forms.ImeMode.Hiragana
                Case "3", "全角カタカナ", "全角ｶﾀｶﾅ"
                    '全角カタカナ
                    objDataGridView.ImeMode = System.Windows.Forms.ImeMode.Katakana
                Case "4", "半角カタカナ", "半角ｶﾀｶﾅ"
                    '半角カタカナ
                    objDataGridView.ImeMode = System.Windows.Forms.ImeMode.KatakanaHalf
                Case "5", "全角英数"
                    '全角英数
                    objDataGridView.ImeMode = System.Windows.Forms.ImeMode.AlphaFull
                Case "6", "半角英数"
                    '半角英数
                    objDataGridView.ImeMode = System.Windows.Forms.ImeMode.Alpha
                Case Else
                    'IMEオフ
                    objDataGridView.ImeMode = System.Windows.Forms.ImeMode.Off
            End Select

            'call IME 
            PS_CHANGEIMEMODE(objDataGridView.Handle, objDataGridView.ImeMode, True)

            '参照画面起動フラグON(参照起動中)
            If PD_SYORI.sReferenceOpen = False Then
                '参照OPEN
                Select Case Microsoft.VisualBasic.Left(PD_CARD_CONTROL(CtrlID).sINPUTSUPPORT, 1)
                    ' Only the first character of sINPUTSUPPORT is tested. "2" to "5" open the
                    ' reference form, which receives the full string as CustomSansyo. This happens
                    ' only while PD_SYORI.sReferenceOpen is False.
                    Case "2", "3", "4", "5"
                        Dim SansyoForm As New DrReference
                        Dim CurrRow As Integer = objDataGridView.CurrentCell.RowIndex
                        Dim CurrColumn As Integer = objDataGridView.CurrentCell.ColumnIndex
                        SansyoForm.CustomSansyo = PD_CARD_CONTROL(CtrlID).sINPUTSUPPORT
                        ' The current cell's text becomes the initial search text of the reference
                        ' form.
                        SansyoForm.CustomSearch = objDataGridView.Rows(CurrRow).Cells(CurrColumn).Value.ToString
                        SansyoForm.CustomRowIndex = CurrRow
                        SansyoForm.CustomOwnerForm = Me
                        SansyoForm.CustomCardCheck = False
                        SansyoForm.CsImeMode = objDataGridView.ImeMode
                        SansyoForm.Owner = Me
                        ' Modeless, with this form as Owner, so it stays above the list while the
                        ' list keeps running.
                        ' The parent set before Show, as for FRList in FMMenu.SMenuRet.
                        SansyoForm.MdiParent = FMMain
                        ' Show returns at once, so nothing here waits for the reference form's
                        ' result.
                        SansyoForm.Show()
                End Select
            End If
            objDataGridView = Nothing
        End If
    End Sub

    '==========================================================================================================
    '処理内容：データグリッドビューの行番号を設定する ___クラス情報のサンプルCellPaintingイベント
    '==========================================================================================================
    Private Sub GridView_CellPainting(sender As Object, e As DataGridViewCellPaintingEventArgs)

        ' Only row-header cells (ColumnIndex -1) of data rows match. The column-header row
        ' (RowIndex -1) keeps default painting.
        If e.ColumnIndex < 0 And e.RowIndex >= 0 Then
            ' Background and borders are painted first, then a 1-based number is drawn over them:
            ' RowIndex 0 shows "1", RowIndex 41 shows "42".
            e.Paint(e.ClipBounds, DataGridViewPaintParts.All)
            Dim rect As Rectangle = e.CellBounds

            ' Shrinks the text area by 2 pixels on each side, so the right-aligned number keeps
            ' clear of the border.
            rect.Inflate(-2, -2)
            TextRenderer.DrawText(e.Graphics, (e.RowIndex + 1).ToString, e.CellStyle.Font, rect, e.CellStyle.ForeColor, TextFormatFlags.Right Or TextFormatFlags.VerticalCenter)
            ' Handled stops the default header painting, which would otherwise draw over the
            ' number.
            e.Handled = True
        End If

    End Sub

    '==========================================================================================================
    '処理内容：データグリッドビュー関連イベント
    '==========================================================================================================
    '検証完了前(CellValidating) セルの値が入れ替わった直後実行される
    Private Sub GridView_CellValidating(sender As Object, e As DataGridViewCellValidatingEventArgs)
        Dim objDataGridView As DataGridView = CType(sender, DataGridView)

        ' Only combo box columns are handled; other columns keep their typed value unchanged.
        If Not TypeOf objDataGridView.Columns(e.ColumnIndex) Is DataGridViewComboBoxColumn Then
            Return
        End If
        Dim cbo As DataGridViewComboBoxColumn = CType(objDataGridView.Columns(e.ColumnIndex), DataGridViewComboBoxColumn)

        ' A typed value missing from the list is added before it is stored; typing "ABC" adds
        ' "ABC" to the items and puts it in the cell. Contains prevents duplicates, but the item
        ' list only ever grows.
        If Not cbo.Items.Contains(e.FormattedValue) Then
            cbo.Items.Add(e.FormattedValue)
        End If
        objDataGridView.Item(e.ColumnIndex, e.RowIndex).Value = e.FormattedValue

    End Sub

    '==========================================================================================================
    '処理内容：データグリッドビュー関連イベント
    '==========================================================================================================
    '検証完了(CellValidated) セルの値が入れ替わった後実行される
    Private Sub GridView_CellValidated(sender As Object, e As DataGridViewCellEventArgs)
        Dim objDataGridView As DataGridView = CType(sender, DataGridView)
        ' The Tag gives the PD_CARD_CONTROL index, which is then replaced by that entry's sDATANO.
        ' PF_CALCUCHECK therefore receives the data number, not the control index.
        Dim lngCtrlID As Integer = objDataGridView.Columns(e.ColumnIndex).Tag
        lngCtrlID = PD_CARD_CONTROL(lngCtrlID).sDATANO
        If PF_CALCUCHECK(lngCtrlID, False) = True Then
            ' Recalculates across the whole form, passing -1 as the second argument.
            basKeisan.PF_FORM_CALCUl(Me, -1, False, Nothing)
        End If
        objDataGridView = Nothing
    End Sub

    '==========================================================================================================
    '処理内容:データグリッドビュー関連イベント
    '==========================================================================================================
    Private Sub GridView_DataError(sender As Object, e As DataGridViewDataErrorEventArgs)
        Dim objDataGridView As DataGridView = CType(sender, DataGridView)

        ' Data errors in non-combo columns return without any handling here.
        If Not TypeOf objDataGridView.Columns(e.ColumnIndex) Is DataGridViewComboBoxColumn Then
            Return
        End If
        Dim cbo As DataGridViewComboBoxColumn = CType(objDataGridView.Columns(e.ColumnIndex), DataGridViewComboBoxColumn)

        ' The cell's current value, as text, is added to the combo items so the cell can display a
        ' value the list did not hold.
        Dim value As String = objDataGridView.Item(e.ColumnIndex, e.RowIndex).Value.ToString()

        If Not cbo.Items.Contains(value) Then
            cbo.Items.Add(value)
        End If
        objDataGridView.Item(e.ColumnIndex, e.RowIndex).Value = value
    End Sub

    '====================
    ' Grid CellDoubleClick 
    '====================
    Private Sub GridView_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs)

        '返却処理
        S_RET_DATARET()

    End Sub

    '======================================================================================================
    '処理内容:生産実績入力　プロパティ設定 _a
    '======================================================================================================
    'DataGridView内で、DataGridViewComboBoxCell 、DataGridViewTextBoxCellなど、
    '編集中に選択する項目が表示されるコントロールが表示される際によばれます。
    Private Sub GridView_EditingControlShowing(sender As Object, e As DataGridViewEditingControlShowingEventArgs)

        '変更処理(データグリッドビュー)
        If TypeOf e.Control Is DataGridViewComboBoxEditingControl Then
            'データグリッドビュー取得
            Dim objDataGridView As DataGridView = CType(sender, DataGridView)
            'コンボボックス取得
            Dim cmbBox As DataGridViewComboBoxEditingControl = CType(e.Control, DataGridViewComboBoxEditingControl)
            ' The editing control can be reused between edits. Removing before adding keeps
            ' exactly one KeyDown handler, so Enter does not run the return path more than once.
            RemoveHandler cmbBox.KeyDown, AddressOf GridView_EditingControl_KeyDown
            ' DropDown style lets the user type a value that is not in the list; CellValidating
            ' then adds it to the items.
            cmbBox.DropDownStyle = ComboBoxStyle.DropDown
            AddHandler cmbBox.KeyDown, AddressOf GridView_EditingControl_KeyDown
        End If
    End Sub

    'キー入力処理
    Private Sub GridView_EditingControl_KeyDown(sender As Object, e As KeyEventArgs)
        '***************************
        '
        '***************************
        ' Sender Object 定義
        Dim objDataGridView As DataGridView = CType(Me.Controls("DgvData"), DataGridView)
        Dim objUsersDatagrids As DataGridView = CType(sender, DataGridView)
        Select Case e.KeyCode
            ' Only Enter acts; every other key falls through unchanged.
            Case Keys.Enter
                '返却処理
                S_RET_DATARET()
        End Select
        objUsersDatagrids = Nothing
    End Sub

    ''' <summary>
    ''' The clicked item's Tag string selects the action in S_FUNCTION_RET.
    ''' </summary>
    Public Sub FncMenu_Click(Sender As Object, e As EventArgs)
        'クリック処理
        S_FUNCTION_RET(CType(Sender, ToolStripMenuItem).Tag.ToString)
    End Sub

    '*********************************************************************************
    '処理名称:ファンクションボタンの処理
    '処理説明:呼び出しもとが検索行為のとき一覧表示を行う
    '　　　　：呼び出しもとが登録時は一覧の情報をグリッドに設定する
    '*********************************************************************************
    Private Sub S_FUNCTION_RET(Optional ByVal strRetSyori As String = Nothing)
        ' An error in any of the three actions jumps to the empty label at the end and is dropped
        ' without a message.
        On Error GoTo Err_Renamed
        ' A Tag matching none of these, or Nothing, does nothing.
        Select Case strRetSyori
            Case "DataRet"
                S_RET_DATARET()
            Case "Run"
                S_RET_DATARET()
            Case "Close"
                S_RET_CLOSE()
        End Select
        Exit Sub

        'エラートラップ
Err_Renamed:
    End Sub

    '*********************************************************************************
    '処理名称:編集中データ処理
    '処理説明:表示オフセットを取得し親画面インスタンスへ返す(applications.windows)
    '*********************************************************************************
    Private Sub S_RET_CLOSE()
        'クローズ表示
        Me.Close()

        '***************
        '基ページ必須
        '***************
        'フォームを解放する
        MyBase.Dispose()
    End Sub
    ''' <summary>
    ''' Copies every column except AutoNo from the selected data row into PpDataRow by name, then
    ''' closes with DialogResult OK. PpDataRow must hold a row whose columns carry matching names.
    ''' </summary>
    Private Sub S_RET_DATARET()

        'Master更新処理へ続く場合　セッティング(グリッドを保持)
        Dim curGridRow As DataGridViewRow = CType(Me.Controls("DgvData"), System.Windows.Forms.DataGridView).CurrentRow
        ' With no current row, for example an empty grid, it returns without setting DialogResult
        ' and the form stays open.
        If curGridRow Is Nothing Then Exit Sub
        ' Maps the grid row back through its DataBoundItem to its position in PD_DATATABLE_DATA,
        ' so a re-sorted grid still copies the row the user picked. The same index places the
        ' current cell on the next show.
        PD_SYORI.sGridRow = PD_DATATABLE_DATA.Rows.IndexOf(CType(curGridRow.DataBoundItem, DataRowView).Row)
        Dim dtGridData As DataTable = CType(DgvData.DataSource, DataTable)
        Dim dt As DataTable = PD_DATATABLE_DATA
        For i As Integer = 0 To dt.Columns.Count - 1
            ' AutoNo is never copied, so PpDataRow keeps its own AutoNo value.
            If Not "AutoNo" = dt.Columns(i).ColumnName Then
                Try
                    ' The bound row's position in PD_DATATABLE_DATA is used as the row
                    ' index. A PpDataRow column missing for a name raises, shows a
                    ' message for that column, and the loop goes on with the next column.
                    PpDataRow(dt.Columns(i).ColumnName) = dt.Rows(PD_SYORI.sGridRow).Item(i)
                Catch ex As Exception
                    ' Err.Description holds the exception's message inside this Catch, so a
                    ' message appears once for each failing column.
                    MsgBox(Err.Description)
                End Try
            End If
        Next
        dt = Nothing
        ' OK lets a caller that used ShowDialog tell a chosen row apart from the Close path, which
        ' leaves DialogResult unset.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        'Close
        Me.Close()

    End Sub

    '*****************************************************************
    '処理名称:データグリッドビュー と関連したイベント処理
    '処理説明:表示が行われる際に処理を行う
    '*****************************************************************
    Private Async Sub dRListSelect_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        'GirdDataBind
        If PD_SYORI.sMenuRet <> "MM0101" Then
            ' The wait cursor is reset to the default only at the end of the nested block below.
            Me.Cursor = Cursors.WaitCursor
            ' The query runs on a worker thread so the form can paint meanwhile. A failed Fill is
            ' reported, and the grid then shows whatever rows arrived before the failure,
            ' possibly none.
            Dim fillErr As Exception = Nothing
            ' The table and adapter are created on the worker thread and stored in shared fields.
            ' The code after Await reads those fields back on the form's thread.
            Await System.Threading.Tasks.Task.Run(
            Sub()
                '処理データーTable 定義
                PD_DATATABLE_DATA = New DataTable
                '処理データーDataAdapter 定義
                PDADAPTER_DATA = New OleDb.OleDbDataAdapter(S_SELECTSQL, PD_connection_DATA)
                'フィル
                Try
                    PDADAPTER_DATA.Fill(PD_DATATABLE_DATA)
                Catch ex As Exception
                    fillErr = ex
                End Try
            End Sub)
            If fillErr IsNot Nothing Then
                MsgBox(fillErr.Message)
            End If

            '↓処理が完了した後に自動でコールバックされる↓
            If PD_SYORI.sMenuRet <> "MM0101" Then
                Dim objUsersDatagrids As DataGridView = CType(Me.Controls("DgvData"), System.Windows.Forms.DataGridView)
                Try
                    '行数
                    Dim intRowCount As Integer = PD_DATATABLE_DATA.Rows.Count
                    ' The header width follows the digit count of the largest row number plus
                    ' room: 250 rows falls under 1000 and gets a width of 5 characters. At 100000
                    ' rows or more the width is left as it is.
                    If intRowCount < 100 Then
                        '3
                        objUsersDatagrids.RowHeadersWidth = PF_STRINGWIDTH(objUsersDatagrids.Font, "", 4)
                    ElseIf intRowCount < 1000 Then
                        '4
                        objUsersDatagrids.RowHeadersWidth = PF_STRINGWIDTH(objUsersDatagrids.Font, "", 5)
                    ElseIf intRowCount < 10000 Then
                        '5
                        objUsersDatagrids.RowHeadersWidth = PF_STRINGWIDTH(objUsersDatagrids.Font, "", 6)
                    ElseIf intRowCount < 100000 Then
                        '6
                        objUsersDatagrids.RowHeadersWidth = PF_STRINGWIDTH(objUsersDatagrids.Font, "", 8)
                    Else
                        '7
                    End If
                    ' Binding happens after the header width is set. Any exception in this block
                    ' is caught and ignored without a message.
                    objUsersDatagrids.DataSource = PD_DATATABLE_DATA
                    objUsersDatagrids = Nothing
                Catch ex As Exception
                End Try
                If PD_SYORI.sMenuRet <> "MM0101" Then
                    '検索一覧移動
                    Try
                        If PD_SYORI.sGridRow >= 0 Then
                            ' Moves to column 1 of the row returned last time, held in
                            ' PD_SYORI.sGridRow. An index past the loaded rows raises, and the
                            ' error message is shown.
                            DgvData.CurrentCell = DgvData.Item(1, PD_SYORI.sGridRow)
                        End If
                    Catch ex As Exception
                        MsgBox("検索一覧行移動エラー" & Err.Description)
                    End Try
                    ' Resets the cursor after loading, binding and row placement are done.
                    Me.Cursor = Cursors.Default
                End If
            End If
        End If
    End Sub

End Class
