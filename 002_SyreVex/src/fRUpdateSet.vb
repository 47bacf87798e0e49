' Shows the pending-update work table DYData in a grid so that its rows can be reviewed, edited
' and applied to DMData, and to DMDataLines when line details are enabled. Load creates DYData
' (and DYDataLines) from the master tables the first time it is needed, binds unprocessed rows
' through the shared PDADAPTER_DATA and PD_DATATABLE_WORK, and wires up the grid and menu events.
' Each main-menu click reaches S_FUNCTION_RET through the item's Tag, and S_FUNCTION_RET
' dispatches to the S_RET_* routines. Those routines reload or write back the shared work table
' and set the menu items to match the row count and S_CHECK. Line details are edited in a copy of
' DYDataLines that S_RET_LINESDATAUP rebuilds in the _work.mdb file, and Save copies them back.
' Grid events handle IME mode, reference lookups, typed combo values, and the postal, barcode and
' calculation follow-ups after a cell changes.
Imports System.Data.OleDb
Imports System.Runtime.InteropServices

Public Class fRUpdateSet
    ''' <summary>
    ''' Declared WithEvents so that dgvRead_CellDoubleClick can attach with Handles; Load adds it to
    ''' Controls under the name S_DGV.
    ''' </summary>
    Private WithEvents dgvRead As New CS_DATAGRIDVIEW
    ''' <summary>
    ''' False while the grid shows rows with Update_Check = False, and True while it shows processed
    ''' rows; S_RET_CHECKSELECT flips it, and the menu code disables Update when it is True.
    ''' </summary>
    Dim S_CHECK As Boolean
    ''' <summary>
    ''' Reference popup; dgvSelect_CellEnter disposes it and creates a new one before each use, so
    ''' no search state carries over between lookups.
    ''' </summary>
    Dim frmR As New DrReference
    ''' <summary>
    ''' CellValueChanged sets this and the end of GridView_CellValidated clears it, so the
    ''' validation follow-ups run only when an edit actually happened.
    ''' </summary>
    Dim S_CHANGE As Boolean
    ''' <summary>
    ''' Control name given to the grid; every routine finds the grid again with Controls(S_DGV)
    ''' instead of the field.
    ''' </summary>
    Private Const S_DGV As String = "gridUpdateSet"

    '　コントロールフォーカス時の処理（DataGridView）
    Private Sub dgvSelect_CellEnter(sender As Object, e As DataGridViewCellEventArgs)

        ' Runs on every cell entry; it returns at once while the application is ending, so no
        ' popup or IME change is attempted on a closing form.
        If PD_SYORI.sAppEnd Then Exit Sub

        ' If a reference popup owned by this form is still open, it is brought back to the front
        ' instead of leaving focus with the grid.
        If 0 < Me.OwnedForms.Length Then
            frmR.Activate()
            frmR.Select()
        End If

        If TypeOf sender Is DataGridView Then
            ' Stored globally so that Load can put the cursor back on this row the next time the
            ' screen opens.
            PD_SYORI.sCurrentRow = e.RowIndex

            '項目入力文字制限処理
            Dim dsender As DataGridView
            dsender = DirectCast(sender, DataGridView)
            ' Each column's Tag holds an index into PD_CARD_CONTROL, and every per-column setting
            ' below is read through that index.
            Dim tPos As Integer = CInt(dsender.Columns(e.ColumnIndex).Tag)

            '実際のＩＭＥセット処理
            Select Case PD_CARD_CONTROL(tPos).sIMEMODE
                ' sIMEMODE may hold either the mode name or its digit code, so both are matched;
                ' for example "3" or 全角カタカナ gives Katakana, and an unrecognised or empty value
                ' turns the IME off.
                Case "ひらがな", "2"
                    dsender.ImeMode = ImeMode.Hiragana
                Case "全角カタカナ", "3", "全角ｶﾀｶﾅ"
                    dsender.ImeMode = ImeMode.Katakana
                Case "半角カタカナ", "4", "半角ｶﾀｶﾅ"
                    dsender.ImeMode = ImeMode.KatakanaHalf
                Case "全角英数", "5"
                    dsender.ImeMode = ImeMode.AlphaFull
                Case "半角英数", "6"
                    dsender.ImeMode = ImeMode.Alpha
                Case Else
                    dsender.ImeMode = ImeMode.Off
            End Select

            '照会チェック
            If PD_CARD_CONTROL(tPos).sINPUTSUPPORT Is Nothing Then Exit Sub
            ' No lookup is started while a reference screen is already open, so a second popup
            ' cannot stack on the first.
            If PD_SYORI.sReferenceOpen = True Then Exit Sub

            Dim tINPUTSUPPORT As String     '項目入力支援（PD_CARD_CONTROL）
            tINPUTSUPPORT = PD_CARD_CONTROL(tPos).sINPUTSUPPORT
            ' PadRight(1) turns an empty setting into a single space so that Substring(0, 1)
            ' cannot fail; only a first character of 2 to 5 opens the lookup.
            Select Case tINPUTSUPPORT.PadRight(1).Substring(0, 1)
                Case "2", "3", "4", "5"
                    frmR.Dispose()
                    frmR = New DrReference
                    ' The popup is seeded with the current cell's text and row index and then
                    ' shown with ShowDialog, so this handler blocks until the popup closes.
                    Dim tRow As Integer = dsender.CurrentCell.RowIndex
                    Dim tCol As Integer = dsender.CurrentCell.ColumnIndex
                    With frmR
                        .CustomSansyo = tINPUTSUPPORT
                        .CustomSearch = dsender.Rows(tRow).Cells(tCol).Value.ToString
                        .CustomRowIndex = tRow
                        .CustomOwnerForm = Me
                        .CustomCardCheck = False                        '照会選択結果処理をするかどうか
                        .CsImeMode = dsender.ImeMode
                        .Owner = Me
                        .ShowDialog()
                    End With
            End Select

            dsender = Nothing

        End If

    End Sub

    Private Sub GridView_EditingControlShowing(sender As Object, e As DataGridViewEditingControlShowingEventArgs)

        If PD_SYORI.sAppEnd Then Exit Sub

        ' コンボボックス列の場合
        If TypeOf e.Control Is DataGridViewComboBoxEditingControl Then
            Dim dgv As DataGridView = DirectCast(sender, DataGridView)
            ' もしイベントハンドラを追加している場合削除
            Dim combo As DataGridViewComboBoxEditingControl = DirectCast(e.Control, DataGridViewComboBoxEditingControl)
            ' The grid reuses one editing control for combo cells, so the handler is removed
            ' before it is added; that leaves exactly one KeyDown subscription however often
            ' editing starts.
            RemoveHandler combo.KeyDown, AddressOf GridViewEditingControl_KeyDown
            ' DropDown style lets the user type a value that is not in the list;
            ' GridView_CellValidating then adds that value to the column's items.
            combo.DropDownStyle = ComboBoxStyle.DropDown
            ' （再び）イベントハンドラの追加
            AddHandler combo.KeyDown, AddressOf GridViewEditingControl_KeyDown
        End If
    End Sub
    ' 入力値検証に失敗した場合のイベント
    Private Sub GridView_DataError(sender As Object, e As DataGridViewDataErrorEventArgs)
        If PD_SYORI.sAppEnd Then Exit Sub

        Dim ExName As String = ""
        Dim dgv As DataGridView = DirectCast(sender, DataGridView)

        ' コンボボックス列の場合
        If TypeOf dgv.Columns(e.ColumnIndex) Is DataGridViewComboBoxColumn Then
            ' Raised when a bound value is missing from the combo column's items; the cell's value
            ' is added to the items and assigned again so the row can display it.
            Dim cbc As DataGridViewComboBoxColumn = DirectCast(dgv.Columns(e.ColumnIndex), DataGridViewComboBoxColumn)
            ExName = dgv.Rows(e.RowIndex).Cells(e.ColumnIndex).Value.ToString()
            cbc.Items.Add(ExName)
            dgv(e.ColumnIndex, e.RowIndex).Value = ExName
        End If
    End Sub
    ' 入力値検証の際に新しい値を追加可能にするための処理
    Private Sub GridView_CellValidating(sender As Object, e As DataGridViewCellValidatingEventArgs)
        If PD_SYORI.sAppEnd Then Exit Sub

        Dim dgv As DataGridView = DirectCast(sender, DataGridView)
        ' コンボボックス列の場合
        If TypeOf dgv.Columns(e.ColumnIndex) Is DataGridViewComboBoxColumn Then
            Dim cbc As DataGridViewComboBoxColumn = DirectCast(dgv.Columns(e.ColumnIndex), DataGridViewComboBoxColumn)
            ' A typed value not yet in the column's list is added before it is stored, so the
            ' combo cell accepts it instead of raising DataError.
            If Not cbc.Items.Contains(e.FormattedValue) Then
                cbc.Items.Add(e.FormattedValue)
            End If
            ' Writes the formatted text into the cell so that the new entry is kept.
            dgv(e.ColumnIndex, e.RowIndex).Value = e.FormattedValue
        End If
    End Sub

    Private Sub GridView_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs)
        S_CHANGE = True
    End Sub
    ' 入力値検証完了時の処理
    Private Sub GridView_CellValidated(sender As Object, e As DataGridViewCellEventArgs)

        If PD_SYORI.sAppEnd Then Exit Sub

        Dim dgv As DataGridView = DirectCast(sender, DataGridView)
        ' Two-step lookup: the column Tag gives a PD_CARD_CONTROL index, and that entry's sDATANO
        ' is the index used for the postal, barcode and calculation settings below.
        Dim tPos As Integer = CInt(dgv.Columns(e.ColumnIndex).Tag)
        Dim tDATALEN As Integer = 0                                 'データ長
        Dim tVALUE As String = dgv.CurrentCell.Value.ToString
        Dim tDATANO As Integer

        tDATANO = PD_CARD_CONTROL(tPos).sDATANO

        ' Nothing is done when the cell was left without its value changing.
        If Not S_CHANGE Then
            Exit Sub
        End If

        S_CHANGE = True

        '郵便番号セット処理
        If PD_CARD_CONTROL(tDATANO).sYUBINSET > 0 Then
            ' The low three digits of sYUBINSET give the data length; for example, 1007 Mod 1000
            ' gives 7. A setting of zero or less skips the postal step.
            tDATALEN = CInt(PD_CARD_CONTROL(tDATANO).sYUBINSET Mod 1000)
            BasForm.PF_POSTALSUPPOTGRID(CType(sender, CS_DATAGRIDVIEW), tVALUE, tDATALEN, PD_CARD_CONTROL(tDATANO).sYUBINSET, "")
        End If

        With dgv
            'バーコードの設定  
            If PD_DATATABLE_POSTBAR.Rows.Count <> 0 Then

            '郵便番号項目かのチェック
            Dim tDATANO2 As String
            ' The data number is formatted with three digits, so 12 becomes "012", and is then
            ' matched as a substring of each row's GetID.
            tDATANO2 = PD_CARD_CONTROL(tDATANO).sDATANO.ToString("000")
            Dim tGETID As String = Nothing

            For i As Integer = 0 To PD_DATATABLE_POSTBAR.Rows.Count - 1
                tGETID = PD_DATATABLE_POSTBAR.Rows(i)("GetID").ToString
                ' In VB a string compared with = to Nothing is also equal when it is empty, so
                ' rows with a blank GetID are skipped.
                If tGETID = Nothing Then
                    Continue For
                End If
                If tGETID.IndexOf(tDATANO2) > -1 Then
                    ' Only the first matching barcode row is applied; EndEdit then commits the
                    ' grid's current edit.
                    PF_POSTALBARSET(Me, PD_DATATABLE_POSTBAR.Rows(i)("SetID").ToString, tGETID)
                    CType(sender, System.Windows.Forms.DataGridView).EndEdit()
                    Exit For
                End If
            Next
            End If

            '計算チェック
            '連続かつgridview非対応なのでここでチェック
            If PF_CALCUCHECK(tDATANO, False) Then
                ' PF_CALCUCHECK decides whether this data number takes part in a calculation; if
                ' it does, the whole form is recalculated.
                PF_FORM_CALCUl(Me, -1, False, Nothing)
            End If

        End With

        ' Cleared last, so the next validation runs its follow-ups only after a fresh change.
        S_CHANGE = False


    End Sub
    ' ドロップダウン時のキーイベント
    Private Sub GridViewEditingControl_KeyDown(sender As Object, e As KeyEventArgs)
        ' The grid is found by name rather than through sender, because sender here is the combo
        ' editing control.
        Dim dgv As DataGridView = CType(Controls(S_DGV), DataGridView)
        Dim c As Integer = dgv.CurrentCell.ColumnIndex
        Dim r As Integer = dgv.CurrentCell.RowIndex
        Dim cbx As DataGridViewComboBoxEditingControl = CType(sender, DataGridViewComboBoxEditingControl)
        Select Case e.KeyCode
            Case Keys.Down
                ' Arrow keys move between rows only while the list is closed; with the list open
                ' they keep choosing items.
                If cbx.DroppedDown = False Then
                    ' The row stays in range: with 5 rows and the cursor on index 4, Down leaves r
                    ' at 4, but the key is still consumed.
                    If r + 1 < dgv.RowCount Then
                        r = r + 1
                    End If
                    ' 矢印はフォームへの移動に使われないようにする
                    e.Handled = True
                    ' セルを更新させない
                    e.SuppressKeyPress = True
                    dgv.CurrentCell = dgv(c, r)
                End If
            Case Keys.Up
                If cbx.DroppedDown = False Then
                    If 0 < r Then
                        r = r - 1
                    End If
                    ' 矢印はフォームへの移動に使われないようにする
                    e.Handled = True
                    ' セルを更新させない
                    e.SuppressKeyPress = True
                    dgv.CurrentCell = dgv(c, r)
                End If
        End Select
        cbx = Nothing
    End Sub

    ''' <summary>
    ''' The menu for this form is set up again each time it becomes enabled. Mono also disables and enables the form
    ''' around every message box and dialog: the strip is then still this screen's, as Load and the commands set it.
    ''' </summary>
    Private Sub fRUpdateSet_EnabledChanged(sender As Object, e As System.EventArgs) Handles Me.EnabledChanged
        '画面の表示指定の前に行うこと
        '使用するメニューの設定
        'アクティブになったらメニューをセットする
        If Me.Enabled = False OrElse FMMain.FncMenu.Items.ContainsKey("CheckSelect") Then
        Else
            ' Reached only when the form is enabled and the main menu has no CheckSelect item; the
            ' strip is rebuilt for this form, and every item and drop-down item is routed to
            ' fncMenu_Click.
            PF_MENUSTRIPSET(PD_SYSTEM_SETTING.sRunMessageXML, Me.Name, "", FMMain.FncMenu, False)
            With FMMain.FncMenu
                For i As Integer = 0 To .Items.Count - 1
                    AddHandler .Items(i).Click, AddressOf fncMenu_Click
                    For ii As Integer = 0 To CType(.Items(i), ToolStripMenuItem).DropDownItems.Count - 1
                        AddHandler CType(.Items(i), ToolStripMenuItem).DropDownItems(ii).Click, AddressOf fncMenu_Click
                    Next
                Next
            End With
        End If

    End Sub
    Private Sub fRUpdateSet_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' The name is set explicitly because PF_MENUSTRIPSET and the XML message lookups are
        ' passed Me.Name.
        Me.Name = "fRUpdateSet"

        '品に設定
        Me.Font = PD_FONT_LIST
        '親フォームを決定
        Me.MdiParent = FMMain
        Me.Size = FMMain.ClientSize

        Me.Dock = DockStyle.Fill
        Me.FormBorderStyle = FormBorderStyle.None


        '共通　サブメニューが表示されていない時
        '使用するメニューの設定
        PF_MENUSTRIPSET(PD_SYSTEM_SETTING.sRunMessageXML, Me.Name, "", FMMain.FncMenu, False)

        'コード検索画面の子画面を閉じる
        FMMenu.Close()
        ' The menu screen is closed while this one is up; FormClosed shows it again.
        FMMenu.Dispose()

        'Lines情報の有無をチェック
        If PD_SYSTEM_SETTING.sLinesCheck = True Then
            '初期化は起動時に１回のみ
            PD_SQLWORK = "Delete * From DWDataLines"
            ' Index 1 is the same connection index that S_RET_LINESDATAUP uses for its copy of
            ' DYDataLines.
            PF_EXECUTENONQUERY(PD_SQLWORK, 1, False)
        End If

        'ワークファイルテーブル作成
        If PF_TABLEEXISTS("DYData", 0, Nothing, False) = False Then
            ' SELECT INTO copies DMData's columns and rows but not its key or indexes, so those
            ' are added by the statements that follow; the AutoNo key is also what
            ' OleDbCommandBuilder needs to generate the update and delete commands used by Save
            ' and Update.
            PD_SQLWORK = "SELECT DMData.* INTO DYData FROM DMData;"
            PF_EXECUTENONQUERY(PD_SQLWORK, 0, False)
            '更新データに必要な項目を追加する
            PD_SQLWORK = "Alter Table DYData Add Column Update_No Integer default 0, Update_Date Datetime Null, Update_Text Nvarchar(100) Null,Set_Date Datetime Null, Update_Check Bit Default 0"
            ' Update_Check marks a row as already applied to DMData; the default grid view and the
            ' Update command both test it.
            PF_EXECUTENONQUERY(PD_SQLWORK, 0, False)

            PD_SQLWORK = "ALTER TABLE DYData ADD CONSTRAINT AutoNo PRIMARY KEY(AutoNo)"
            PF_EXECUTENONQUERY(PD_SQLWORK, 0, False)

            PD_SQLWORK = "CREATE INDEX D_No ON DYData (D_No)"
            PF_EXECUTENONQUERY(PD_SQLWORK, 0, False)

            PD_SQLWORK = "CREATE INDEX Update_No ON DYData (Update_No)"
            PF_EXECUTENONQUERY(PD_SQLWORK, 0, False)
            ' DYDataLines is created only together with a new DYData and only when DMDataLines
            ' exists; otherwise the later Lines paths find no table and skip their work.
            If PF_TABLEEXISTS("DYDataLines", 0, Nothing, False) = False Then
                If PF_TABLEEXISTS("DMDataLines", 0, Nothing, False) = True Then
                    'ＬｉｎｅｓデータをＤＭＤａｔａからコピーする
                    PD_SQLWORK = "SELECT DMDataLines.* INTO DYDataLines FROM DMDataLines;"
                    PF_EXECUTENONQUERY(PD_SQLWORK, 0, False)

                    '更新データに必要な項目を追加する
                    PD_SQLWORK = "Alter Table DYDataLines Add Column Update_No Integer default 0"
                    PF_EXECUTENONQUERY(PD_SQLWORK, 0, False)

                    PD_SQLWORK = "ALTER TABLE DYDataLines ADD CONSTRAINT AutoNo PRIMARY KEY(AutoNo)"
                    PF_EXECUTENONQUERY(PD_SQLWORK, 0, False)

                    PD_SQLWORK = "CREATE INDEX Update_No ON DYDataLines (Update_No)"
                    PF_EXECUTENONQUERY(PD_SQLWORK, 0, False)
                End If
            End If
        End If

        With FMMain.FncMenu
            For i As Integer = 0 To .Items.Count - 1
                AddHandler .Items(i).Click, AddressOf fncMenu_Click
                For ii As Integer = 0 To CType(.Items(i), ToolStripMenuItem).DropDownItems.Count - 1
                    AddHandler CType(.Items(i), ToolStripMenuItem).DropDownItems(ii).Click, AddressOf fncMenu_Click
                Next
            Next
        End With


        dgvRead.Dock = DockStyle.Fill
        dgvRead.Name = S_DGV
        Me.Controls.Add(dgvRead)

        'グリッドの描画
        PS_GRIDLOAD(Me, CType(Me.Controls(S_DGV), CS_DATAGRIDVIEW), PD_DATATABLE_MASKBAS)

        'データの設定
        PD_SQLWORK = "Select * From DYData Where Update_Check = False Order By Update_Date Desc"
        ' PDADAPTER_DATA and PD_DATATABLE_WORK are shared with Save, Update and the reload
        ' routines, which replace both together whenever the view changes.
        PDADAPTER_DATA = New OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
        PD_DATATABLE_WORK = New DataTable

        'グリッドへアップデータテーブル
        PDADAPTER_DATA.Fill(PD_DATATABLE_WORK)
        S_CHECK = False
        With CType(Me.Controls(S_DGV), DataGridView)
            .MultiSelect = False
            .DataSource = PD_DATATABLE_WORK
            AddHandler .CellPainting, AddressOf dgvRecd_CellPainting
            AddHandler .CellEnter, AddressOf dgvSelect_CellEnter
            AddHandler .DataError, AddressOf GridView_DataError
            AddHandler .CellValueChanged, AddressOf GridView_CellValueChanged
            AddHandler .CellValidated, AddressOf GridView_CellValidated
            AddHandler .CellValidating, AddressOf GridView_CellValidating
            AddHandler .EditingControlShowing, AddressOf GridView_EditingControlShowing
        End With

        With CType(Me.Controls(S_DGV), CS_DATAGRIDVIEW)
            For i As Integer = 0 To .Columns.Count - 1
                ' The Update_Check column is read-only in the grid, so a row is marked processed
                ' only through S_RET_UPDATE.
                If .Columns(i).DataPropertyName = "Update_Check" Then
                    .Columns(i).ReadOnly = True
                    Exit For
                End If
            Next
        End With

        '更新レコードがない場合は更新と保存メニューをdisable
        If PD_DATATABLE_WORK.Rows.Count = 0 Then
            ' With no pending rows there is nothing to save, delete or open lines for.
            With FMMain.FncMenu
                .Items("Save").Enabled = False
                .Items("Delete").Enabled = False
                .Items("Lines").Enabled = False
            End With
        End If
        If PD_SYSTEM_SETTING.sLinesCheck = False Then
            FMMain.FncMenu.Items("Lines").Enabled = False
        End If

        Try
            ' Restores the row remembered by dgvSelect_CellEnter; if that row no longer exists,
            ' the exception is swallowed and the grid keeps its default position.
            If 0 <= PD_SYORI.sCurrentRow Then
                CType(Controls(S_DGV), DataGridView).CurrentCell = CType(Controls(S_DGV), DataGridView)(1, PD_SYORI.sCurrentRow)
            End If
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Draws 1-based row numbers in the row header, so row index 0 shows 1; column headers and data
    ''' cells are left to the grid.
    ''' </summary>
    Private Sub dgvRecd_CellPainting(sender As Object, e As DataGridViewCellPaintingEventArgs)
        '行数追加
        If e.ColumnIndex < 0 And e.RowIndex >= 0 Then

            ''列の0番目のセルを描画する
            e.Paint(e.ClipBounds, DataGridViewPaintParts.All)

            ''行番号を描画する範囲を決定する
            Dim indexRect As Rectangle = e.CellBounds
            ' Shrinks the drawing area by 2 pixels on each side so that the number does not touch
            ' the header border.
            indexRect.Inflate(-2, -2)

            ''行番号を描画する
            TextRenderer.DrawText(e.Graphics,
                (e.RowIndex + 1).ToString(),
                e.CellStyle.Font,
                indexRect,
                e.CellStyle.ForeColor,
                TextFormatFlags.Right Or TextFormatFlags.VerticalCenter)

            ' Setting Handled stops the grid's own header painting from covering the number.
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Each menu item's Tag holds the command name that is passed to S_FUNCTION_RET.
    ''' </summary>
    Public Sub fncMenu_Click(Sender As Object, e As EventArgs)
        S_FUNCTION_RET(CStr(CType(Sender, System.Windows.Forms.ToolStripMenuItem).Tag))
    End Sub

    Private Sub fRUpdateSet_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed

        'メニューの解除
        Me.WindowState = FormWindowState.Normal
        ' Every top-level item is re-enabled, because this screen may have disabled Save, Delete,
        ' Update or Lines.
        For Each Menu As ToolStripMenuItem In FMMain.FncMenu.Items
            Menu.Enabled = True
        Next
        PD_PRINTIMAGE_COPY = Nothing
        PS_FORM_FUNCTIONSET()

        FMMenu.Show()

    End Sub
    Private Sub S_FUNCTION_RET(Optional strRetSyori As String = Nothing)

        ' A Nothing or unknown tag falls through to Case Else and does nothing.
        Select Case strRetSyori
            Case "CheckSelect"
                S_RET_CHECKSELECT()
            Case "Delete"
                S_RET_DELETE()
            Case "Save"
                S_RET_SAVE()
            Case "Update"
                S_RET_UPDATE()
            Case "Lines"
                S_RET_LINES()
            Case "Close"
                ' The return code is set before Close; S_RET_LINES checks for this same value
                ' after the line-detail screen closes.
                PD_SYORI.sMenuRet = "MM0101"
                Me.Close()
                MyBase.Dispose()
            Case "LayoutSave"
                S_RET_LAYOUTSAVE()
            Case "LayoutReset"
                S_RET_LAYOUTRESET()
            Case "FileInput"
                S_RET_DATAINPUT()
            Case Else
        End Select

    End Sub
    Private Sub S_RET_DATAINPUT()

        ' Drdatareadwrite is shown modally with CustomInOut True; the grid is refreshed only after
        ' it closes, and only when DYData then holds at least one row.
        Dim frmDB As New Drdatareadwrite
        frmDB.CustomOwnerForm = Me
        frmDB.CustomInOut = True
        frmDB.ShowDialog()

        Dim iCount As Integer
        iCount = CInt(PF_EXECUTESCALAR("Select Count(AutoNo) As Ct From DYData", 0, False))
        If iCount = 0 Then
            Exit Sub
        End If

        Dim tRetText As String = ""
        ' Returns the screen to the unprocessed view: S_CHECK is reset, and CheckSelect gets the
        ' same label that S_RET_CHECKSELECT sets when it switches to that view.
        tRetText = PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "Function" & PF_XMLSTRING_INDEX("True"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing).InnerText
        PD_SQLWORK = "Select * From DYData Where Update_Check = False Order By Update_Date Desc"
        S_CHECK = False
        FMMain.FncMenu.Items("CheckSelect").Text = tRetText

        PDADAPTER_DATA = New OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
        PD_DATATABLE_WORK = New DataTable
        PDADAPTER_DATA.Fill(PD_DATATABLE_WORK)
        With CType(Me.Controls(S_DGV), DataGridView)
            .DataSource = PD_DATATABLE_WORK
        End With

        If PD_DATATABLE_WORK.Rows.Count = 0 Then
            ''データがない場合には処理不能
            With FMMain.FncMenu
                .Items("Update").Enabled = False
                .Items("Save").Enabled = False
                .Items("Delete").Enabled = False
                .Items("Lines").Enabled = False
            End With
        Else
            With FMMain.FncMenu
                .Items("Update").Enabled = True
                .Items("Save").Enabled = True
                .Items("Delete").Enabled = True
                .Items("Lines").Enabled = True
            End With
        End If

        If S_CHECK Then
            With FMMain.FncMenu
                .Items("Update").Enabled = False
            End With
        Else
            With FMMain.FncMenu
                .Items("Update").Enabled = True
            End With
        End If
        If PD_SYSTEM_SETTING.sLinesCheck = False Then
            FMMain.FncMenu.Items("Lines").Enabled = False
        Else
            ' When the lines table exists, the _work.mdb copy is rebuilt so that line editing sees
            ' the freshly loaded data.
            If PF_TABLEEXISTS("DYDataLines", 0, Nothing, False) Then
                S_RET_LINESDATAUP()
            End If
        End If

    End Sub

    Private Sub S_RET_CHECKSELECT()

        Dim tRetText As String = ""

        ' Each call switches the grid between unprocessed and processed rows; the CheckSelect
        ' label comes from the XML message for the state being left, so it names what the next
        ' click will show.
        If S_CHECK = False Then
            tRetText = PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "Function" & PF_XMLSTRING_INDEX("False"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing).InnerText
            PD_SQLWORK = "Select * From DYData Where Update_Check = true Order By Update_Date Desc"
            S_CHECK = True
        Else
            tRetText = PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "Function" & PF_XMLSTRING_INDEX("True"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing).InnerText
            PD_SQLWORK = "Select * From DYData Where Update_Check = False Order By Update_Date Desc"
            S_CHECK = False
        End If
        FMMain.FncMenu.Items("CheckSelect").Text = tRetText

        ' A new adapter and table replace the shared ones, so a later Save writes back whichever
        ' view is shown at that moment.
        PDADAPTER_DATA = New OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
        PD_DATATABLE_WORK = New DataTable
        PDADAPTER_DATA.Fill(PD_DATATABLE_WORK)
        With CType(Me.Controls(S_DGV), DataGridView)
            .DataSource = PD_DATATABLE_WORK
        End With

        If PD_DATATABLE_WORK.Rows.Count = 0 Then
            ''データがない場合には処理不能
            With FMMain.FncMenu
                .Items("Update").Enabled = False
                .Items("Save").Enabled = False
                .Items("Delete").Enabled = False
                .Items("Lines").Enabled = False
            End With
        Else
            With FMMain.FncMenu
                .Items("Update").Enabled = True
                .Items("Save").Enabled = True
                .Items("Delete").Enabled = True
                .Items("Lines").Enabled = True
            End With
        End If

        ' Processed rows are not applied a second time, so Update is disabled in that view.
        If S_CHECK Then
            With FMMain.FncMenu
                .Items("Update").Enabled = False
            End With
        Else
            With FMMain.FncMenu
                .Items("Update").Enabled = True
            End With
        End If

        If PD_SYSTEM_SETTING.sLinesCheck = False Then
            FMMain.FncMenu.Items("Lines").Enabled = False
        Else
            'Linesテーブルが存在する場合にはワークにLines情報を持っている。
            'そのため、存在した場合に処理する。
            If PF_TABLEEXISTS("DYDataLines", 0, Nothing, False) Then
                S_RET_LINESDATAUP()
            End If
        End If

    End Sub
    Private Sub S_RET_DELETE()

        Dim dgv As CS_DATAGRIDVIEW = CType(Controls(S_DGV), CS_DATAGRIDVIEW)
        If dgv.Rows.Count = 0 Then
            Exit Sub
        End If
        Dim iAutono As Integer = 0
        Dim bLines As Boolean
        If PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function", "Item" & PF_XMLSTRING_INDEX("Delete"), "MsgBox" & PF_XMLSTRING_INDEX("Run"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing) = MsgBoxResult.Yes Then
            '削除実行
            'Databaseテーブルからデータを削除
            bLines = PD_SYSTEM_SETTING.sLinesCheck
            ' DYDataLines rows are deleted as well whenever PF_TABLEEXISTS reports that table.
            bLines = PF_TABLEEXISTS("DYDataLines", 0, Nothing, False)
            ' With no whole rows selected, the current cell's row is deleted; otherwise every
            ' selected row except the new-row placeholder is deleted.
            If dgv.SelectedRows.Count = 0 Then
                'セルがアクティブな場合
                Dim iRow As Integer = dgv.CurrentRow.Index
                iAutono = CInt(dgv.Rows(iRow).Cells("D_No").FormattedValue)
                '行の選択がされていない場合の処理
                PD_SQLWORK = "Delete * From DYData Where D_No = " & iAutono
                PF_EXECUTENONQUERY(PD_SQLWORK, 0, False)
                If bLines Then
                    PD_SQLWORK = "Delete * From DYDataLines Where D_No = " & iAutono
                    PF_EXECUTENONQUERY(PD_SQLWORK, 0, False)
                End If
                'グリッドからの削除
                Dim drDel As DataRow = CType(dgv.Rows(iRow).DataBoundItem, DataRowView).Row
                drDel.Delete()
                ' AcceptChanges after Delete drops the row from the DataTable, so the later
                ' PDADAPTER_DATA.Update in Save does not issue a second delete for it.
                If drDel.RowState = DataRowState.Deleted Then drDel.AcceptChanges()
            Else
                '行選択がされている場合
                Dim dt As DataTable = CType(dgv.DataSource, DataTable)
                For Each R As DataGridViewRow In dgv.SelectedRows
                    If R.IsNewRow = False Then
                        'Databaseテーブルからデータを削除
                        iAutono = CInt(R.Cells("D_No").FormattedValue)
                        PD_SQLWORK = "Delete * From DYData Where D_No = " & iAutono
                        PF_EXECUTENONQUERY(PD_SQLWORK, 0, False)
                        If bLines Then
                            PD_SQLWORK = "Delete * From DYDataLines Where D_No = " & iAutono
                            PF_EXECUTENONQUERY(PD_SQLWORK, 0, False)
                        End If

                        'グリッドからの削除
                        Dim drSel As DataRow = CType(R.DataBoundItem, DataRowView).Row
                        drSel.Delete()
                        If drSel.RowState = DataRowState.Deleted Then drSel.AcceptChanges()
                    End If
                Next
            End If
        End If

        ' Menu state is recomputed from the rows left in the grid; any exception here is ignored.
        Try
            If dgv.Rows.Count = 0 Then
                With FMMain.FncMenu
                    .Items("Save").Enabled = False
                    .Items("Delete").Enabled = False
                    .Items("Update").Enabled = False
                End With
            Else
                With FMMain.FncMenu
                    .Items("Save").Enabled = True
                    .Items("Delete").Enabled = True
                    .Items("Update").Enabled = True
                End With
            End If
        Catch ex As Exception

        End Try


    End Sub
    Private Sub S_RET_SAVE()


        ' Only a No answer cancels the save.
        If PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function", "Item" & PF_XMLSTRING_INDEX("Save"), "MsgBox" & PF_XMLSTRING_INDEX("Run"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing) = MsgBoxResult.No Then
            Exit Sub
        End If

        '保存　前画面の処理の移動時の保存処理と
        Dim dgv As CS_DATAGRIDVIEW = CType(Controls(S_DGV), CS_DATAGRIDVIEW)
        If dgv.Rows.Count = 0 Then
            Exit Sub
        End If
        ' The grid's EndEdit commits the open cell edit, and the row's EndEdit commits its pending
        ' edit, so Update below sees the change; the row is taken from the table at the grid's
        ' current index.
        dgv.EndEdit()
        PD_DATATABLE_WORK.Rows(dgv.CurrentRow.Index).EndEdit()
        dgv = Nothing

        ' The command builder derives INSERT, UPDATE and DELETE commands from the adapter's
        ' SELECT, so Update writes every changed, added or deleted row of the shared table back to
        ' DYData.
        Dim cbWork As New OleDbCommandBuilder(PDADAPTER_DATA)
        PDADAPTER_DATA.Update(PD_DATATABLE_WORK)
        cbWork.Dispose()

        'ワーク情報の保存　更新
        If PD_SYSTEM_SETTING.sLinesCheck = False Then
            Exit Sub
        End If

        'Linesテーブルが存在する場合にはワークにLinesテーブル情報を持っている。
        If PF_TABLEEXISTS("DYDataLines", 0, Nothing, False) Then


            '存在する場合には共通
            Dim pdSaveLines As New DataTable
            Dim adapter_Lines As OleDbDataAdapter
            Dim iAutoNo As Integer = 0
            Dim iUpdate_No As Integer = 0

            ' For each work row, its lines are read by Update_No through PD_connection_WORK, the
            ' connection S_RET_LINES loads them from, and each line is written back to DYDataLines
            ' with an UPDATE built by hand.
            For iGCount As Integer = 0 To PD_DATATABLE_WORK.Rows.Count - 1
                pdSaveLines = New DataTable
                PD_SQLWORK = "Select * From DYDataLines Where Update_No = " & PD_DATATABLE_WORK.Rows(iGCount)("Update_No").ToString & " Order By L_No"
                adapter_Lines = New OleDbDataAdapter(PD_SQLWORK, PD_connection_WORK)
                adapter_Lines.Fill(pdSaveLines)
                PD_SQLWORK = ""
                For iLCount As Integer = 0 To pdSaveLines.Rows.Count - 1
                    Try
                        PD_SQLWORK = ""
                        For ii As Integer = 0 To pdSaveLines.Columns.Count - 1
                            Select Case pdSaveLines.Columns(ii).ColumnName
                                ' Key columns are left out of the SET list; Update_No and L_No are
                                ' used in the WHERE clause instead.
                                Case "AutoNo", "W_No", "D_No", "L_No", "Update_No"
                                    Continue For
                                Case Else
                            End Select
                            ' Values are written as literals according to type; for example, a
                            ' String column Memo holding A'B and an empty Int32 column Qty give
                            ' Memo='A''B',Qty=Null, and a DateTime value is wrapped in # signs.
                            If "" <> PD_SQLWORK Then PD_SQLWORK &= ","
                            'データタイプで値の設定を切り分ける　３タイプ
                            Select Case pdSaveLines.Columns(ii).DataType.Name
                                Case "Double", "Int32"
                                    If pdSaveLines.Rows(iLCount)(ii).ToString = "" Then
                                        PD_SQLWORK &= pdSaveLines.Columns(ii).ColumnName & "=" & "Null"
                                    Else
                                        PD_SQLWORK &= pdSaveLines.Columns(ii).ColumnName & "=" & pdSaveLines.Rows(iLCount)(ii).ToString
                                    End If
                                Case "DateTime"
                                    If pdSaveLines.Rows(iLCount)(ii).ToString = "" Then
                                        PD_SQLWORK &= pdSaveLines.Columns(ii).ColumnName & "=" & "Null"
                                    Else
                                        PD_SQLWORK &= pdSaveLines.Columns(ii).ColumnName & "=" & "#" & pdSaveLines.Rows(iLCount)(ii).ToString & "#"
                                    End If
                                Case "Boolean"
                                    ' Boolean values are written unquoted as True or False.
                                    PD_SQLWORK &= pdSaveLines.Columns(ii).ColumnName & "=" & pdSaveLines.Rows(iLCount)(ii).ToString
                                Case Else
                                    'String 
                                    If pdSaveLines.Rows(iLCount)(ii).ToString = "" Then
                                        PD_SQLWORK &= pdSaveLines.Columns(ii).ColumnName & "=" & "Null"
                                    Else
                                        PD_SQLWORK &= pdSaveLines.Columns(ii).ColumnName & "=" & "'" & Replace(pdSaveLines.Rows(iLCount)(ii).ToString, "'", "''") & "'"
                                    End If
                            End Select
                        Next
                        ' Each statement touches one line, identified by Update_No and L_No, for
                        ' example Where Update_No = 5 and L_No = 2.
                        PD_SQLWORK = "Update DYDataLines Set " & PD_SQLWORK & " Where Update_No = " & pdSaveLines.Rows(iLCount)("Update_No").ToString & " and L_No = " & pdSaveLines.Rows(iLCount)("L_No").ToString
                        PF_EXECUTENONQUERY(PD_SQLWORK, 0, False)
                    Catch ex As Exception
                        ' A line that fails shows its error, and the loop carries on with the next
                        ' line.
                        MsgBox(Err.Description)
                    End Try
                Next
            Next

        End If


    End Sub
    Private Sub S_RET_LINES()

        If PD_SYSTEM_SETTING.sLinesCheck = True Then
            Dim iUpdate_No As Integer = 0
            'ワールドにコピーしたLines情報によりグリッドを表示
            'Lines情報の有無をチェック
            '選択されたデータから、Update_No を見つけ、ワークをセット

            Dim dgv As CS_DATAGRIDVIEW = CType(Controls(S_DGV), CS_DATAGRIDVIEW)
            If dgv.Rows.Count = 0 Then
                Exit Sub
            End If
            ' The current grid row's Update_No selects the lines loaded into the shared
            ' PD_DATATABLE_LINES and PDADAPTER_LINES before FRLines opens modally with this form
            ' as owner.
            iUpdate_No = CInt(PD_DATATABLE_WORK.Rows(dgv.CurrentRow.Index)("Update_No").ToString)
            dgv = Nothing
            PD_SQLWORK = "Select * From DYDataLines Where Update_No=" & iUpdate_No & " Order By L_No"
            PD_DATATABLE_LINES = New DataTable
            PDADAPTER_LINES = New OleDbDataAdapter(PD_SQLWORK, PD_connection_WORK)
            PDADAPTER_LINES.Fill(PD_DATATABLE_LINES)
            PD_SYORI.sDblFrm = True
            Dim frmLines As New FRLines
            Try
                Me.Text = "LinesOpen"
                frmLines.CustomOwnerName = Me.Name.ToString
                frmLines.CustomOwnerForm = Me
                frmLines.ShowDialog(Me)
                ' 明細's F12 goes back to the menu (MM0101), as from リスト: this screen closes too.
                If PD_SYORI.sMenuRet = "MM0101" Then S_FUNCTION_RET("Close")
            Catch ex As Exception
                ' If the line screen fails, the GridOpen message is taken from the FRLines section
                ' of the XML rather than from this form's section.
                PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "FRLines", "Form", "MsgBox" & PF_XMLSTRING_INDEX("GridOpen"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            End Try
            ' Disposed after the dialog returns and also after an exception.
            frmLines.Dispose()

        End If

    End Sub
    Private Sub S_RET_LINESDATAUP()
        ' Rebuilds the line copy that S_RET_LINES and Save use: any old DYDataLines on index 1 is
        ' dropped, the table is copied from index 0 into the _work.mdb file in sWorkFolder with
        ' SELECT INTO … IN, and the key that SELECT INTO does not carry over is added on index 1.
        If PF_TABLEEXISTS("DYDataLines", 0, Nothing, False) Then
            'worwk にテーブルがある場合は一度削除をして再作成
            If PF_TABLEEXISTS("DYDataLines", 1, Nothing, False) Then
                PD_SQLWORK = "Drop Table DYDataLines"
                PF_EXECUTENONQUERY(PD_SQLWORK, 1, False)
            End If
            'dbading ファイルを作成
            Try
                ' Errors from the copy or the key are swallowed, so callers continue whether or
                ' not the copy was made.
                PD_SQLWORK = "SELECT * INTO DYDataLines In '" & PD_SYSTEM_SETTING.sWorkFolder & "_work.mdb' FROM DYDataLines"
                PF_EXECUTENONQUERY(PD_SQLWORK, 0, False)

                PD_SQLWORK = "Alter Table DYDataLines Add Constraint Autono Primary Key(Autono)"
                PF_EXECUTENONQUERY(PD_SQLWORK, 1, False)

            Catch ex As Exception

            End Try
        End If


    End Sub
    Private Sub S_RET_UPDATE()

        '選択データを行数で取得
        '処理により、行の移動もあるため　日付を取得する
        Dim dUpdateDate As String = Nothing
        Dim sD_No As String = Nothing
        Dim iRowNo As Integer = 0
        Dim iUpdate_No As Integer = 0
        Dim bUpdate_Check As Boolean = False
        With CType(Me.Controls(S_DGV), CS_DATAGRIDVIEW)
            If .Rows.Count = 0 Then
                Exit Sub
            End If
            ' The key values are read from the current row before anything is written.
            dUpdateDate = .Rows(.CurrentRow.Index).Cells("Update_Date").FormattedValue.ToString
            sD_No = .Rows(.CurrentRow.Index).Cells("D_No").FormattedValue.ToString
            bUpdate_Check = CBool(.Rows(.CurrentRow.Index).Cells("Update_Check").Value)
            iRowNo = .CurrentRow.Index
        End With
        ' Update_No is read from the bound DataRow rather than from a grid cell.
        iUpdate_No = CInt(CType(CType(Me.Controls(S_DGV), CS_DATAGRIDVIEW).Rows(iRowNo).DataBoundItem, DataRowView).Row("Update_No").ToString)


        '選択しているデータが更新済み時の処理
        If bUpdate_Check Then
            ' A row already marked processed is refused with the Processed message.
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function", "Item" & PF_XMLSTRING_INDEX("Update"), "MsgBox" & PF_XMLSTRING_INDEX("Processed"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            Exit Sub
        End If

        If PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function", "Item" & PF_XMLSTRING_INDEX("Update"), "MsgBox" & PF_XMLSTRING_INDEX("Run"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing) = MsgBoxResult.No Then
            Exit Sub
        End If


        'ワークのデータを更新する
        Dim rowWork As DataRow
        rowWork = CType(CType(Me.Controls(S_DGV), CS_DATAGRIDVIEW).Rows(iRowNo).DataBoundItem, DataRowView).Row
        If rowWork Is Nothing Then
            Exit Sub
        End If
        Dim pdradapter_WorkData As OleDbDataAdapter
        Dim pdTable_UpData As DataTable
        Dim Cb As OleDbCommandBuilder
        ' The master record is fetched by D_No, using the cell's formatted text in the SQL.
        PD_SQLWORK = "Select * From DMData Where D_No=" & sD_No
        pdradapter_WorkData = New OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
        pdTable_UpData = New DataTable
        pdradapter_WorkData.Fill(pdTable_UpData)
        Cb = New OleDbCommandBuilder(pdradapter_WorkData)
        ' If no master row has that D_No, nothing is copied, but the work row is still marked
        ' processed further down.
        If 0 < pdTable_UpData.Rows.Count Then
            For ii As Integer = 0 To pdTable_UpData.Columns.Count - 1
                Select Case pdTable_UpData.Columns(ii).ColumnName
                    ' Key columns and Print_Date keep their DMData values; every other DMData
                    ' column is overwritten with the same-named value from the work row, which has
                    ' all DMData columns because DYData was created as a copy of DMData.
                    Case "AutoNo", "D_No", "L_No", "Print_Date", "W_No"
                        ''ワークには是不等新な内容がある場合があるため移さない
                        Continue For
                    Case Else
                End Select

                ' Only Rows(0) is written, so only the first master row found for that D_No is
                ' updated.
                pdTable_UpData.Rows(0)(ii) = rowWork(pdTable_UpData.Columns(ii).ColumnName)
            Next
            pdTable_UpData.Rows(0).EndEdit()
            pdradapter_WorkData.Update(pdTable_UpData)
        End If

        Cb.Dispose()
        pdTable_UpData.Dispose()
        pdradapter_WorkData.Dispose()


        If PD_SYSTEM_SETTING.sLinesCheck Then
            'Linesテーブルの更新
            If PF_TABLEEXISTS("DYDataLines", 0, Nothing, False) Then
                Dim sKOUMOKU As String = Nothing

                PD_SQLWORK = ""
                For i As Integer = 0 To PD_DATATABLE_MASKDBL.Rows.Count - 1
                    If PD_SQLWORK <> "" Then PD_SQLWORK &= ","
                    ' Each F_No in PD_DATATABLE_MASKDBL names a field column; F_No 7 becomes F007
                    ' and adds DMDataLines.F007 = [DYDataLines].[F007] to the SET list.
                    sKOUMOKU = "F" & Format(CInt(PD_DATATABLE_MASKDBL.Rows(i)("F_No").ToString), "000")
                    PD_SQLWORK &= "DMDataLines." & sKOUMOKU & " = [DYDataLines].[" & sKOUMOKU & "]"
                Next
                ' The join matches lines on D_No and L_No and is limited to this row's Update_No.
                ' It reads DYDataLines, so line edits made in the work copy reach DMDataLines only
                ' after Save has written them back.
                PD_SQLWORK = "Update DMDataLines Inner Join DYDataLines on (DMDataLines.D_No = DYDataLines.D_No) And (DMDataLines.L_No = DYDataLines.L_No) Set " & PD_SQLWORK & " Where DYDataLines.Update_No=" & iUpdate_No
                PF_EXECUTENONQUERY(PD_SQLWORK, 0, False)

            End If
        End If

        '選択しているレコードのTrueにする。
        Dim dgv As CS_DATAGRIDVIEW = CType(Controls(S_DGV), CS_DATAGRIDVIEW)
        ' Marking the row and saving the shared table through PDADAPTER_DATA records the update in
        ' DYData; the row stays visible until the view is reloaded, even though the current view
        ' filters on Update_Check = False.
        dgv.Rows(dgv.CurrentRow.Index).Cells("Update_Check").Value = True
        rowWork.EndEdit()
        dgv = Nothing
        Dim cbWork As New OleDbCommandBuilder(PDADAPTER_DATA)
        PDADAPTER_DATA.Update(PD_DATATABLE_WORK)
        cbWork.Dispose()
        PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function", "Item" & PF_XMLSTRING_INDEX("Update"), "MsgBox" & PF_XMLSTRING_INDEX("Complete"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)


    End Sub
    Private Sub fRUpdateSet_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown

        ' Each time the screen is shown with line details enabled, the _work.mdb copy is rebuilt
        ' from DYDataLines.
        If PD_SYSTEM_SETTING.sLinesCheck = False Then
            Exit Sub
        End If

        'Linesテーブルが存在する場合にはワークにLines情報を持っている。
        If PF_TABLEEXISTS("DYDataLines", 0, Nothing, False) Then
            S_RET_LINESDATAUP()
        End If

    End Sub
    Private Sub S_RET_LAYOUTSAVE()

        Dim iCount As Integer
        iCount = CType(Me.Controls(S_DGV), CS_DATAGRIDVIEW).Rows.Count
        ' At least one row is needed, because the saved row height is read from Rows(0).
        If iCount = 0 Then
            Exit Sub
        End If
        '確認メッセージの表示
        If PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function", "Item" & PF_XMLSTRING_INDEX("Other"), "DropDownItem" & PF_XMLSTRING_INDEX("LayoutSave"), "MsgBox" & PF_XMLSTRING_INDEX("Run"), Nothing, Nothing, Nothing, Nothing, Nothing) = MsgBoxResult.No Then
            Exit Sub
        End If

        '無い場合にはテーブル作成
        If PF_TABLEEXISTS("SMGridLayout", 0, Nothing, False) = False Then
            PD_SQLWORK = "CREATE TABLE SMGridLayout ( MenuRet Nvarchar(20) Null,ColumnID INTEGER DEFAULT 0, ColumnName Nvarchar(30) Null, RowHeight INTEGER DEFAULT 0, ColumnWidth Integer,ColumnVew Bit DEFAULT 0);"
            PF_EXECUTENONQUERY(PD_SQLWORK, 0, False)
        End If

        '既にレコードが登録されている場合には、登録情報をクリア
        PD_SQLWORK = "Delete From SMGridLayout Where MenuRet='" & PD_SYORI.sMenuRet & "'"
        ' Existing layout records for the current sMenuRet are deleted first, so each save
        ' replaces the stored layout instead of adding to it.
        PF_EXECUTENONQUERY(PD_SQLWORK, 0, False)

        'SMGridLayout　へ登録
        Dim dgr As CS_DATAGRIDVIEW
        dgr = CType(Me.Controls(S_DGV), CS_DATAGRIDVIEW)
        Try
            'Header
            PD_SQLWORK = "INSERT INTO SMGridLayout (MenuRet,ColumnID,ColumnName,RowHeight,ColumnWidth,ColumnVew) "
            ' A header record uses ColumnID -1 and the name HeaderHeight, and stores the
            ' column-header height in RowHeight.
            PD_SQLWORK &= "VALUES ('" & PD_SYORI.sMenuRet & "',-1,'HeaderHeight'," & dgr.ColumnHeadersHeight & ",0,0)"
            PF_EXECUTENONQUERY(PD_SQLWORK, 0, False)

            For i As Integer = 0 To dgr.Columns.Count - 1
                PD_SQLWORK = "INSERT INTO SMGridLayout (MenuRet,ColumnID,ColumnName,RowHeight,ColumnWidth,ColumnVew) "
                ' One record per column stores its index, name, the first row's height, its width
                ' and its visibility; Visible is concatenated as True or False, giving for example
                ' (…,2,'D_No',22,80,True).
                PD_SQLWORK &= "VALUES ('" & PD_SYORI.sMenuRet & "'," & i & ",'" & dgr.Columns(i).Name & "'," & dgr.Rows(0).Height & "," & dgr.Columns(i).Width & "," & dgr.Columns(i).Visible & ")"
                PF_EXECUTENONQUERY(PD_SQLWORK, 0, False)
            Next
        Catch ex As Exception
            ' An insert failure stops the remaining inserts and shows the error; the end message
            ' is still shown afterwards.
            MsgBox(Err.Description)
        End Try
        dgr = Nothing

        '確認メッセージの表示
        PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function", "Item" & PF_XMLSTRING_INDEX("Other"), "DropDownItem" & PF_XMLSTRING_INDEX("LayoutSave"), "MsgBox" & PF_XMLSTRING_INDEX("End"), Nothing, Nothing, Nothing, Nothing, Nothing)

    End Sub
    Private Sub S_RET_LAYOUTRESET()

        If PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function", "Item" & PF_XMLSTRING_INDEX("Other"), "DropDownItem" & PF_XMLSTRING_INDEX("LayoutReset"), "MsgBox" & PF_XMLSTRING_INDEX("Run"), Nothing, Nothing, Nothing, Nothing, Nothing) = MsgBoxResult.No Then
            Exit Sub
        End If

        '無い場合にはテーブル作成
        If PF_TABLEEXISTS("SMGridLayout", 0, Nothing, False) = False Then
            PD_SQLWORK = "CREATE TABLE SMGridLayout ( MenuRet Nvarchar(20) Null,ColumnID INTEGER DEFAULT 0, ColumnName Nvarchar(30) Null, RowHeight INTEGER DEFAULT 0, ColumnWidth Integer,ColumnVew Bit DEFAULT 0);"
            PF_EXECUTENONQUERY(PD_SQLWORK, 0, False)
        End If

        '既にレコードが登録されている場合には、登録情報をクリア
        PD_SQLWORK = "Delete From SMGridLayout Where MenuRet='" & PD_SYORI.sMenuRet & "'"
        ' Only the saved layout records for the current sMenuRet are removed.
        PF_EXECUTENONQUERY(PD_SQLWORK, 0, False)

        '立ち上げ時に初期値をセットしフォームロード後に再セットする
        'システムを立ち上げたときに設定　リセット後の処理は通常ＤＢから取得
        PD_SYORI.sMenuRet = "MM0101"

        ' The screen closes after the reset, with the same return code that the Close command
        ' sets.
        Me.Close()

    End Sub

    Private Sub dgvRead_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvRead.CellDoubleClick

        ' Double-clicking a cell applies that row, with the same processed check and confirmation
        ' as the Update menu command.
        S_RET_UPDATE()

    End Sub

End Class
