Option Strict On
Option Explicit On

Imports System.Data.OleDb
Imports System.Drawing
Imports System.Windows.Forms
''' <summary>
''' Shows the rows of the DRData work table in a grid built at load time, next to a small read-only
''' grid listing the row count per print-layout value under an all-rows line. Choosing a row in that
''' small grid fetches DRData again, filtered by that value. Clicks on the main window's function
''' menu reach FncMenu_Click and then FUNCTION_RET, which first writes pending grid edits through a
''' command-builder Update and then hands off to delete, update, line detail, search, printing,
''' layout save or reset, data linkage, recalculation or close. The rows and their adapter are
''' shared module fields (PD_DATATABLE_RESERVE, PDADAPTER_RESERVE) that several methods replace,
''' always as a pair built from one query, so a later Update writes to the same rows it read. Child
''' windows disable this form, and when it is enabled again EnabledChanged goes back to search,
''' closes, or reinstalls the menu handlers, according to CsProSearch and PD_SYORI.sMenuRet.
''' </summary>
Friend Class FRReserve
    Inherits System.Windows.Forms.Form

    'FOR内のサーチ画面からの復帰か？
    Public Property CsProSearch As Boolean = False

    Dim SADPDATA As OleDbDataAdapter
    ' RET_CLOSE が実行中か？
    Dim SBolClose As Boolean

    ''' <summary>
    ''' The constructor makes FMMain the MDI parent and shows it, so this form is hosted inside the
    ''' main window from creation; Load assigns the same parent again.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
        Me.MdiParent = FMMain
        FMMain.Show()
    End Sub

#Region "共通処理"
    ''' <summary>
    ''' Rebuilds FMMain's function menu for this form and attaches FncMenu_Click to every top-level
    ''' item and every first-level drop-down item, only while the form is enabled; the handler loops
    ''' run after PF_MENUSTRIPSET so they cover whatever items it leaves in FncMenu.
    ''' </summary>
    Private Sub SMenuSet()
        If Me.Enabled Then
            Call PF_MENUSTRIPSET(PD_SYSTEM_SETTING.sRunMessageXML, Me.Name, "", FMMain.FncMenu, True)

            For i As Integer = 0 To FMMain.FncMenu.Items.Count - 1 Step 1
                AddHandler FMMain.FncMenu.Items(i).Click, AddressOf FncMenu_Click
                ' Each top-level item is cast to ToolStripMenuItem, so a separator or any other
                ' item type at that level throws InvalidCastException here.
                For ii As Integer = 0 To CType(FMMain.FncMenu.Items(i), ToolStripMenuItem).DropDownItems.Count - 1 Step 1
                    AddHandler CType(FMMain.FncMenu.Items(i), ToolStripMenuItem).DropDownItems(ii).Click, AddressOf FncMenu_Click
                Next
            Next
        End If
    End Sub
    ''' <summary>
    ''' Runs each time a child window re-enables this form, and picks one of three routes: back from
    ''' search, leaving on the exit path, or an ordinary return that needs the menu handlers again.
    ''' </summary>
    Private Sub FRReserve_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.EnabledChanged
        If Me.Enabled Then
            ' With CsProSearch set, FUNCTION_RET("Search") saves pending edits, shows FRFind and
            ' closes this form.
            If CsProSearch Then
                '検索より復帰
                Call FUNCTION_RET("Search")
            Else
                ' "MM0101" in sMenuRet is the value RET_CLOSE, RET_DELETE, RET_UPDATE and
                ' RET_LAYOUTRESET store before closing; BeginInvoke queues RET_CLOSE on the UI
                ' thread, so this handler returns before the close begins.
                If PD_SYORI.sMenuRet = "MM0101" Then
                    '終了経路から戻りできたら終了
                    ' After the window that gave the list back (明細 FRLines) has gone, as the card does.
                    BeginInvoke(New MethodInvoker(AddressOf RET_CLOSE))
                Else
                    '他画面からの戻りの場合
                    Call PF_MENUSTRIPSET(PD_SYSTEM_SETTING.sRunMessageXML, Me.Name, "", FMMain.FncMenu, True)
                    '画面毎処理書き込み
                    For i As Integer = 0 To FMMain.FncMenu.Items.Count - 1 Step 1
                        ' The menu was rebuilt for this form by PF_MENUSTRIPSET just above, so the
                        ' click handlers are attached again in the same way as in Load.
                        AddHandler FMMain.FncMenu.Items(i).Click, AddressOf FncMenu_Click
                        For ii As Integer = 0 To CType(FMMain.FncMenu.Items(i), ToolStripMenuItem).DropDownItems.Count - 1 Step 1
                            AddHandler CType(FMMain.FncMenu.Items(i), ToolStripMenuItem).DropDownItems(ii).Click, AddressOf FncMenu_Click
                        Next
                    Next
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' KeyPreview, set in Load, lets the form see keys before the focused grid, and Tab switches
    ''' focus between the two grids instead of moving between cells.
    ''' </summary>
    Private Sub FRReserve_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        'イベントを処理したことにする
        Select Case e.KeyCode
            'TABキーが押された時
            Case Keys.Tab
                ' Marking the key handled in the form's preview stops the focused grid from also
                ' acting on Tab.
                e.Handled = True
                ' Any active control other than gridData, gridLayout included, sends focus to
                ' gridData; ActiveControl must not be Nothing when Tab arrives.
                Select Case ActiveControl.Name
                    Case "gridData"
                        CType(Controls("gridLayout"), DataGridView).Select()
                        CType(Controls("gridLayout"), DataGridView).Focus()
                    Case Else
                        CType(Controls("gridData"), DataGridView).Select()
                        CType(Controls("gridData"), DataGridView).Focus()
                End Select
        End Select
    End Sub

    ''' <summary>
    ''' The order of steps matters: gridData is created and placed from gridLayout's design width,
    ''' gridLayout is then filled and resized to its columns, and only then is gridData moved to the
    ''' new right edge of gridLayout.
    ''' </summary>
    Private Sub FRReserve_Load(ByVal Sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.MdiParent = FMMain  '親をメイン画面とする
        Me.KeyPreview = True
        Me.FormBorderStyle = Windows.Forms.FormBorderStyle.None
        Me.Dock = DockStyle.Fill
        ' The window title is read from the message XML under this form's name, so renaming the
        ' form changes which entry is used.
        Me.Text = PF_GETXMLSTRING(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name,
                 "Form", "Text",
                 Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)

        Me.Font = PD_FONT_CARD
        Call PF_MENUSTRIPSET(PD_SYSTEM_SETTING.sRunMessageXML, Me.Name, "", FMMain.FncMenu, True)
        For i As Integer = 0 To FMMain.FncMenu.Items.Count - 1 Step 1
            AddHandler FMMain.FncMenu.Items(i).Click, AddressOf FncMenu_Click
            For ii As Integer = 0 To CType(FMMain.FncMenu.Items(i), ToolStripMenuItem).DropDownItems.Count - 1 Step 1
                AddHandler CType(FMMain.FncMenu.Items(i), ToolStripMenuItem).DropDownItems(ii).Click, AddressOf FncMenu_Click
            Next
        Next

        Dim dtGrid As New DataTable
        ' The adapter is kept in a shared field because later Update calls take their
        ' SelectCommand from it; OleDbCommandBuilder can only generate UPDATE and DELETE when this
        ' query returns a primary key or unique column.
        PD_SQLWORK = "Select * From DRData Order by W_No"
        PDADAPTER_RESERVE = New OleDbDataAdapter(PD_SQLWORK, PD_connection_WORK)
        PD_DATATABLE_RESERVE = New DataTable
        PDADAPTER_RESERVE.Fill(PD_DATATABLE_RESERVE)

        '荷札登録データ表示
        ' PD_DATATABLE_RESERVEをコントロールに表示
        Dim dgc As New CS_DATAGRIDVIEW
        ' Every later lookup goes through Controls("gridData"), so this name must stay the same.
        dgc.Name = "gridData"
        dgc.Font = PD_FONT_LIST
        dgc.DataSource = PD_DATATABLE_RESERVE

        ' Placed to the right of gridLayout with a 10 px gap, running to the bottom with a 20 px
        ' right margin; for example, client width 1000 with gridLayout.Right 250 gives Left 260
        ' and Width 1000 - 260 - 20 = 720.
        dgc.Top = gridLayout.Top
        dgc.Left = gridLayout.Right + 10
        dgc.Height = Me.ClientSize.Height - dgc.Top
        dgc.Width = Me.ClientSize.Width - dgc.Left - 20

        Me.Controls.Add(dgc)
        ' Called after Controls.Add, so the named lookup already finds the new grid.
        Call PS_GRIDLOAD(Me, CType(Controls("gridData"), CS_DATAGRIDVIEW), PD_DATATABLE_MASKBAS)

        With CType(Controls("gridData"), CS_DATAGRIDVIEW)
            ' The grid is created in code, so its event handlers must be attached here rather than
            ' through Handles clauses.
            AddHandler .CellValidated, AddressOf GridView_CellValidated
            AddHandler .CellValidating, AddressOf GridView_CellValidating
            AddHandler .CellEnter, AddressOf GridView_CellEnter
            AddHandler .CellPainting, AddressOf GridView_CellPainting
            AddHandler .EditingControlShowing, AddressOf GridView_EditingControlShowing
            AddHandler .DataError, AddressOf GridView_DataError
        End With

        ' PD_DATATABLE_LAYOUTデータ作成
        PD_SQLWORK = "SELECT '全件印刷' AS 印刷レイアウト名, Count(AutoNo) AS 件数 From DRData UNION ALL " &
                     "SELECT " & PD_SYSTEM_SETTING.sPrintLayoutName & ", Count(AutoNo) AS kensu From DRData GROUP BY " & PD_SYSTEM_SETTING.sPrintLayoutName
        ' The query returns one row labelled "全件印刷" with the total count, then one row per
        ' distinct value of the column named in sPrintLayoutName; for example, three rows with A
        ' and two with B give (全件印刷,5), (A,3), (B,2). Rows with no value form a Null group, which
        ' GridLayout_CellEnter handles, and the column names come from the first SELECT.
        Dim adaptLayout As New OleDbDataAdapter(PD_SQLWORK, PD_connection_WORK)
        adaptLayout.Fill(dtGrid)
        '
        gridLayout.DataSource = dtGrid
        ' Disposing the DataTable does not remove its rows, so the bound grid keeps showing them.
        dtGrid.Dispose()
        '
        Dim sWidth As Integer = 0
        With gridLayout
            .Font = New Font(PD_FONT_LIST.Name, 10)
            '-- 列ヘッダー --
            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
            ' Header height is 1.2 font heights, rounded by CType; a font height of 14 gives 16.8,
            ' rounded to 17.
            .ColumnHeadersHeight = CType(.Font.Height * 1.2, Integer)
            .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            '-- 行 --
            .AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.None
            ' Row height is the measured text height plus 4 px of padding, and AutoSizeRowsMode
            ' None keeps it fixed.
            .RowTemplate.Height = PF_TEXTHEIGHT(.Font) + 4
            '-- 機能 --
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            ' Read-only, because this grid only chooses the filter for gridData and is never
            ' edited.
            .ReadOnly = True
            '-- 列 --
            .Columns(0).Width = .Font.Height * 10
            .Columns(1).Width = .Font.Height * 3
            .Columns(1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

            ' Width is the sum of the column widths plus the row headers, the vertical scrollbar
            ' and 10 px; with columns 150 + 45, row headers 41 and a 17 px scrollbar this gives
            ' 263.
            .Height = Me.ClientSize.Height - .Top
            '-- スクロールバーなどを除いた表示域の幅を設定 --
            For i As Integer = 0 To .ColumnCount - 1
                sWidth = sWidth + .Columns(i).Width
            Next
            sWidth = sWidth + .RowHeadersWidth
            .Width = sWidth + SystemInformation.VerticalScrollBarWidth + 10
        End With

        'gridData位置設定
        With CType(Controls("gridData"), CS_DATAGRIDVIEW)
            ' gridLayout's width has just changed, so gridData is moved and resized again from the
            ' new right edge, keeping the same 10 px gap and 20 px margin.
            .Left = gridLayout.Right + 10
            .Width = Me.ClientSize.Width - .Left - 20
        End With
        adaptLayout.Dispose()

        ' sReserve stays True while this form is open; FormClosed sets it back to False.
        PD_SYORI.sReserve = True

        Call PS_SETSTATUS(0, "TABｷｰで件数ﾘｽﾄと内容ﾘｽﾄ間の移動が出来ます。")

    End Sub
    ''' <summary>
    ''' Always clears sReserve; only on the exit path ("MM0101") does it release the shared work
    ''' table and adapter, reset the function menu and show FMMenu, so a close on the way to search
    ''' does not show the menu.
    ''' </summary>
    Private Sub FRReserve_FormClosed(ByVal Sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        PD_SYORI.sReserve = False
        Me.WindowState = FormWindowState.Normal
        If PD_SYORI.sMenuRet = "MM0101" Then
            Try
                ' The empty Catch below drops any failure in this cleanup, and the menu reset and
                ' FMMenu.Show still run.
                PD_DATATABLE_WORK.Clear()
                PD_DATATABLE_WORK.Reset()
                PD_DATATABLE_WORK.Dispose()
                If PD_DATATABLE_WORK IsNot Nothing Then
                    PD_DATATABLE_DATA = Nothing
                End If
                If PD_adapter_WORK IsNot Nothing Then
                    PD_adapter_WORK.Dispose()
                End If
            Catch ex As Exception
            End Try
            Call PS_FORM_FUNCTIONSET()
            FMMenu.Show()
        End If
    End Sub
#End Region

#Region "個別処理"
    ''' <summary>
    ''' Does nothing unless line detail is enabled with a positive line count; otherwise loads the
    ''' DRDataLines rows of the current DRData row, in L_No order, into the shared lines table and
    ''' adapter, then opens FRLines.
    ''' </summary>
    Private Sub RET_LINES()
        If PD_SYSTEM_SETTING.sLinesCheck = False OrElse PD_SYSTEM_SETTING.sLinesCount <= 0 Then Exit Sub

        Dim iWno As Integer = 0
        With CType(Controls("gridData"), CS_DATAGRIDVIEW)
            ' Needs a current cell, and W_No must convert to Integer; a null W_No makes CInt
            ' throw.
            iWno = CInt(.Rows(.CurrentCell.RowIndex).Cells("W_No").Value)
        End With
        ' W_No is an Integer here, so it goes into the SQL without quotes.
        PD_SQLWORK = "Select * From DRDataLines Where W_No=" & iWno & " Order By L_No"
        PD_DATATABLE_LINES = New DataTable
        PDADAPTER_LINES = New OleDbDataAdapter(PD_SQLWORK, PD_connection_WORK)
        PDADAPTER_LINES.Fill(PD_DATATABLE_LINES)

        PintSubCol = 4

        Me.Text = "LinesOpen"
        PD_SYORI.sDblFrm = True
        Try
            ' Owner name, owner form and Owner link FRLines back to this form so it can return
            ' here.
            Dim frmLinesOpen As FRLines = New FRLines()
            With frmLinesOpen
                .CustomOwnerName = Me.Name
                .CustomOwnerForm = Me
                .Owner = Me
            End With
            ' The form is disabled before FRLines opens; when it is enabled again, EnabledChanged
            ' decides whether to close or to reinstall the menu handlers.
            Me.Enabled = False
            ' The parent set before Show, as for FRList in FMMenu.SMenuRet.
            frmLinesOpen.MdiParent = FMMain
            frmLinesOpen.Show()
        Catch exObject As Exception
            Call PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "FRLines", _
                              "Form", "MsgBox" & PF_XMLSTRING_INDEX("GridOpen"), _
                              Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' After confirmation, deletes the chosen rows. Detail lines are removed at once by SQL, while
    ''' the DRData rows are only marked deleted in the shared table and reach the database in the
    ''' Update that follows. The screen then closes if DRData is empty, or both grids are reloaded.
    ''' </summary>
    Private Sub RET_DELETE()
        If MsgBoxResult.No = PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, _
                                          "Function", "Item" & PF_XMLSTRING_INDEX("Delete"), _
                                          "MsgBox" & PF_XMLSTRING_INDEX("Run"), _
                                          Nothing, Nothing, Nothing, Nothing, Nothing, Nothing) Then
            Exit Sub
        End If

        Dim iWno As Integer = 0
        ' Checked once before the loop, so a missing DRDataLines table skips every detail
        ' deletion.
        Dim bLines As Boolean = PF_TABLEEXISTS("DRDataLines", 1, Nothing, False)
        Dim Cb As OleDbCommandBuilder
        Dim rsgridData As Integer
        With CType(Controls("gridData"), CS_DATAGRIDVIEW)
            ' With no whole rows selected, only the current row is deleted, so CurrentRow must
            ' exist.
            If .SelectedRows.Count = 0 Then
                iWno = .CurrentRow.Index
                '関連段取り明細データも削除する
                If bLines Then
                    ' The detail lines are deleted immediately, while the DRData row is only
                    ' removed from the database by the Update below.
                    PD_SQLWORK = "Delete * From DRDataLines Where W_No=" & .Rows(iWno).Cells("W_No").Value.ToString
                    Call PF_EXECUTENONQUERY(PD_SQLWORK, 1, False)
                End If
                CType(.Rows(iWno).DataBoundItem, DataRowView).Delete()
            Else
                ' Walks SelectedRows from its end, since deleting a bound row removes it from the
                ' grid and shrinks the collection.
                For i As Integer = .SelectedRows.Count - 1 To 0 Step -1
                    iWno = .SelectedRows(i).Index
                    '関連段取り明細データも削除する
                    If bLines Then
                        PD_SQLWORK = "Delete * From DRDataLines Where W_No=" & .Rows(iWno).Cells("W_No").Value.ToString
                        Call PF_EXECUTENONQUERY(PD_SQLWORK, 1, False)
                    End If
                    CType(.Rows(iWno).DataBoundItem, DataRowView).Delete()
                Next
            End If
        End With
        '更新
        Cb = New OleDbCommandBuilder(PDADAPTER_RESERVE)
        PDADAPTER_RESERVE.Update(PD_DATATABLE_RESERVE)
        Cb.Dispose()

        ' Counted in the database after the Update, so the result reflects the deletions just
        ' written.
        rsgridData = CInt(PF_EXECUTESCALAR("Select Count(W_No) As 件数 From DRData", 1, False))
        If rsgridData = 0 Then
            PD_SYSTEM_SETTING.sReserveCount = 0
            Call PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, _
                              "Function", "Item" & PF_XMLSTRING_INDEX("Delete"), _
                              "MsgBox" & PF_XMLSTRING_INDEX("DataNothing"), _
                              Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            ' "MM0101" makes FormClosed release the work data and show FMMenu.
            PD_SYORI.sMenuRet = "MM0101"
            Me.Close()
            Me.Dispose()
        Else
            Dim dtGrid As New DataTable
            PD_SQLWORK = "SELECT '全件印刷' AS 印刷レイアウト名, Count(AutoNo) AS 件数 From DRData UNION ALL " &
                         "SELECT " & PD_SYSTEM_SETTING.sPrintLayoutName & ", Count(AutoNo) AS kensu From DRData GROUP BY " & PD_SYSTEM_SETTING.sPrintLayoutName
            Dim adaptLayout As New OleDbDataAdapter(PD_SQLWORK, PD_connection_WORK)
            adaptLayout.Fill(dtGrid)
            gridLayout.DataSource = dtGrid
            dtGrid.Dispose()

            PD_SQLWORK = "Select * From DRData Order by W_No"
            ' The full, unfiltered DRData is read again into a new adapter and table pair, so the
            ' next Update works on this table.
            PDADAPTER_RESERVE = New OleDbDataAdapter(PD_SQLWORK, PD_connection_WORK)
            PD_DATATABLE_RESERVE = New DataTable
            PDADAPTER_RESERVE.Fill(PD_DATATABLE_RESERVE)
            CType(Controls("gridData"), CS_DATAGRIDVIEW).DataSource = PD_DATATABLE_RESERVE
        End If

    End Sub
    ''' <summary>
    ''' Writes pending edits through the adapter, then handles the result like RET_DELETE: an empty
    ''' DRData closes the screen on the exit path, otherwise both grids are reloaded.
    ''' </summary>
    Private Sub RET_UPDATE()
        Dim Cb As OleDbCommandBuilder
        Cb = New OleDbCommandBuilder(PDADAPTER_RESERVE)
        PDADAPTER_RESERVE.Update(PD_DATATABLE_RESERVE)
        Cb.Dispose()

        Dim rsgridData As Integer = CInt(PF_EXECUTESCALAR("Select Count(W_No) As 件数 From DRData", 1, False))
        If rsgridData = 0 Then
            Call PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, _
                              "Function", "Item" & PF_XMLSTRING_INDEX("Delete"), _
                              "MsgBox" & PF_XMLSTRING_INDEX("DataNothing"), _
                              Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            PD_SYORI.sMenuRet = "MM0101"
            Me.Close()
            Me.Dispose()
        Else
            Dim dtGrid As New DataTable
            PD_SQLWORK = "SELECT '全件印刷' AS 印刷レイアウト名, Count(AutoNo) AS 件数 From DRData UNION ALL " &
                         "SELECT " & PD_SYSTEM_SETTING.sPrintLayoutName & ", Count(AutoNo) AS kensu From DRData GROUP BY " & PD_SYSTEM_SETTING.sPrintLayoutName
            Dim adaptLayout As New OleDbDataAdapter(PD_SQLWORK, PD_connection_WORK)
            adaptLayout.Fill(dtGrid)
            gridLayout.DataSource = dtGrid
            dtGrid.Dispose()

            PD_SQLWORK = "Select * From DRData Order by W_No"
            PDADAPTER_RESERVE = New OleDbDataAdapter(PD_SQLWORK, PD_connection_WORK)
            PD_DATATABLE_RESERVE = New DataTable
            PDADAPTER_RESERVE.Fill(PD_DATATABLE_RESERVE)
            CType(Controls("gridData"), CS_DATAGRIDVIEW).DataSource = PD_DATATABLE_RESERVE
        End If

    End Sub
#End Region

#Region "ファンクション部"
    ''' <summary>
    ''' Each menu item's Tag holds the keyword for FUNCTION_RET, so a Tag of Nothing throws at
    ''' ToString.
    ''' </summary>
    Private Sub FncMenu_Click(ByVal Sender As System.Object, ByVal e As System.EventArgs)
        Call FUNCTION_RET(CType(Sender, ToolStripMenuItem).Tag.ToString)
    End Sub
    ''' <summary>
    ''' grid.EndEdit moves the text being edited into its cell, and Row.EndEdit moves the row's
    ''' proposed version into the DataRow; without both, the Update below would miss the edit in
    ''' progress.
    ''' </summary>
    Private Sub FUNCTION_RET(Optional ByVal strRetSyori As String = Nothing)
        Dim cs As CS_DATAGRIDVIEW
        cs = CType(Controls("gridData"), CS_DATAGRIDVIEW)
        cs.EndEdit()
        If cs.CurrentRow IsNot Nothing AndAlso TypeOf cs.CurrentRow.DataBoundItem Is DataRowView Then
            CType(cs.CurrentRow.DataBoundItem, DataRowView).Row.EndEdit()
        End If
        cs = Nothing

        ' Runs before the dispatch for every keyword, including ones that match no case, so any
        ' menu action saves edits first.
        Dim Cb As New OleDbCommandBuilder(PDADAPTER_RESERVE)
        PDADAPTER_RESERVE.Update(PD_DATATABLE_RESERVE)
        Cb.Dispose()

        ' The error trap starts here, so a failure in the Update above is not caught in this
        ' method; an error in a dispatched method shows its description.
        On Error GoTo PROC_ERR
        '
        'Select Case Function Key
        Select Case strRetSyori
            Case "Update"
                Call RET_UPDATE()
            Case "Delete"
                Call RET_DELETE()
            Case "Lines"
                '明細行表示(DR)
                Call RET_LINES()
            ' sMenuRet is not set to "MM0101" here, so FormClosed does not show FMMenu unless it
            ' already held that value.
            Case "Search"
                ' 検索
                FRFind.Show()
                Me.Close()
                Me.Dispose()
            Case "SinglePrint"
                '単一印刷(DR)
                Call Me.RET_SINGLEPRINT()
            Case "AllPrint"
                'オールプリント(DR)
                Call Me.RET_ALLPRINT()
            Case "Close"
                'クローズ(DR)
                Call Me.RET_CLOSE()
            Case "LayoutSave"
                'レイアウト保存
                Call RET_LAYOUTSAVE()
            Case "LayoutReset"
                'レイアウト初期化
                Call RET_LAYOUTRESET()
            Case "DataLinkage"
                ' データ連携
                RET_DATALINKAGE()
            Case "AllSum"
                '全件再計算処理
                Call Me.RET_ALLSUM()
        End Select
PROC_EXIT:
        Exit Sub
PROC_ERR:
        MsgBox(Err.Description)
    End Sub
    ''' <summary>
    ''' Saves edits; if DRData still has rows, asks whether to delete the data. Yes empties DRData
    ''' and DRDataLines, No leaves them in the database. Either way the form closes on the exit
    ''' path.
    ''' </summary>
    Private Sub RET_CLOSE()
        ' Under Mono the question raises EnabledChanged again while it is open, which on 明細's way back comes here
        ' again: the close already under way asks once.
        If SBolClose Then Exit Sub
        ' Set before any dialog opens, so a second call while the question is showing returns at
        ' once; the form is disposed at the end, so the flag is never reset.
        SBolClose = True
        Dim Cb As New OleDbCommandBuilder(PDADAPTER_RESERVE)
        PDADAPTER_RESERVE.Update(PD_DATATABLE_RESERVE)
        Cb.Dispose()

        PD_SQLWORK = "Select Count(AutoNo) As 件数 From DRData"
        Dim rsgridData As Integer = CInt(PF_EXECUTESCALAR(PD_SQLWORK, 1, False))
        If rsgridData > 0 Then
            If MsgBoxResult.Yes = PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, _
                                               "Function", "Item" & PF_XMLSTRING_INDEX("Close"), _
                                               "MsgBox" & PF_XMLSTRING_INDEX("Reserve"), _
                                               Nothing, Nothing, Nothing, Nothing, Nothing, Nothing) Then
                'DRData,DRDataLinesを削除する
                PD_SYSTEM_SETTING.sReserveCount = 0
                ' Deleted by direct SQL, not through the adapter; the in-memory table still holds
                ' the rows, but the form closes right after.
                PD_SQLWORK = "Delete * From DRData"
                Call PF_EXECUTENONQUERY(PD_SQLWORK, 1, False)
                If PF_TABLEEXISTS("DRDataLines", 1, Nothing, False) Then
                    PD_SQLWORK = "Delete * From DRDataLines"
                    Call PF_EXECUTENONQUERY(PD_SQLWORK, 1, False)
                End If
            End If
        End If

        PD_SYORI.sMenuRet = "MM0101"
        Me.Close()
        Me.Dispose()
    End Sub
    ''' <summary>
    ''' Copies the grid's rows, in their displayed order, into PD_DATATABLE_PRINT, sets the print
    ''' field IDs, and opens the data-linkage dialog modally with "Reserve".
    ''' </summary>
    Private Function RET_DATALINKAGE() As Boolean
        Dim VIEW As New DataView

        With CType(Controls("gridData"), DataGridView)
            ' The sort state is compared through the enum names, so "None" means the user has not
            ' clicked a column header.
            If .SortOrder.ToString <> "None" Then
                VIEW = New DataView(CType(.DataSource, DataTable))
                If .SortOrder.ToString = "Descending" Then
                    ' The sorted column's Name is used as the DataView sort expression, so it must
                    ' match the DataTable column name; ToTable then gives a separate table in that
                    ' order.
                    VIEW.Sort = .SortedColumn.Name & " DESC"
                Else
                    VIEW.Sort = .SortedColumn.Name & " ASC"
                End If
                PD_DATATABLE_PRINT = VIEW.ToTable
            Else
                ' Without a sort, the bound table itself is handed over rather than a copy.
                PD_DATATABLE_PRINT = CType(.DataSource, DataTable)
            End If
        End With

        Call PS_PRINTFIELDID()

        Dim FRMDATA As New dRDataLinkage
        FRMDATA.customSyori = "Reserve"
        FRMDATA.ShowDialog()
        FRMDATA.Dispose()

    End Function
    ''' <summary>
    ''' Saves edits to the shared table first, because the table is replaced below; if that save
    ''' fails, the message is shown and gridData keeps its current rows.
    ''' </summary>
    Private Sub GridLayout_CellEnter(sender As Object, e As DataGridViewCellEventArgs) Handles gridLayout.CellEnter
        '
        Try
            Dim Cb As OleDbCommandBuilder
            Cb = New OleDbCommandBuilder(PDADAPTER_RESERVE)
            PDADAPTER_RESERVE.Update(PD_DATATABLE_RESERVE)
            Cb.Dispose()
        Catch ex As Exception
            MsgBox(ex.Message)
            Exit Sub

        End Try

        With DirectCast(sender, DataGridView)
            ' A negative row index (a header cell) stops here, after the save has already run.
            If 0 > e.RowIndex Then
                Exit Sub
            End If
            '
            'レイアウト中項目ボタン変更時の処理
            PD_SQLWORK = "Select * From DRData"
            ' A DBNull in the name column is the Null group from the layout query, matched with
            ' "Is Null".
            If .Rows(e.RowIndex).Cells(0).Value Is DBNull.Value Then
                PD_SQLWORK = PD_SQLWORK & " Where " & PD_SYSTEM_SETTING.sPrintLayoutName & " Is Null Order By W_No"
            Else
                ' A layout value that is literally "全件印刷" is treated as the all-rows entry.
                Select Case .Rows(e.RowIndex).Cells(0).Value.ToString
                    Case "全件印刷"
                        PD_SQLWORK = PD_SQLWORK & " Order By W_No"
                    Case Else
                        ' Apostrophes are doubled for the SQL literal, so O'Neil becomes
                        ' 'O''Neil'.
                        PD_SQLWORK = PD_SQLWORK & " Where " & PD_SYSTEM_SETTING.sPrintLayoutName & "='" & .Rows(e.RowIndex).Cells(0).Value.ToString.Replace("'", "''") &
                            "' Order By W_No"
                End Select
            End If
        End With
        Try
            ' The adapter is rebuilt with the filtered query, so later Updates and command
            ' builders work from it.
            PDADAPTER_RESERVE = New OleDbDataAdapter(PD_SQLWORK, PD_connection_WORK)
            PD_DATATABLE_RESERVE = New DataTable
            PDADAPTER_RESERVE.Fill(PD_DATATABLE_RESERVE)
            CType(Controls("gridData"), CS_DATAGRIDVIEW).DataSource = PD_DATATABLE_RESERVE
        Catch ex As Exception
            MsgBox(Err.Description)
        End Try


    End Sub

#End Region

#Region "GridView処理"
    ''' <summary>
    ''' Builds an UPDATE for one DRData cell, keyed by the row's W_No, and runs it directly rather
    ''' than through the adapter; the value's format depends on the column's ValueType name.
    ''' </summary>
    Private Sub GridData_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
        Dim vValue As String = Nothing
        Dim vText As String = Nothing
        With CType(Controls("gridData"), CS_DATAGRIDVIEW)
            PD_SQLWORK = "Update DRData Set " & .Columns(e.ColumnIndex).Name
            vValue = .Rows(e.RowIndex).Cells(e.ColumnIndex).Value.ToString
            vText = .Rows(e.RowIndex).Cells(e.ColumnIndex).FormattedValue.ToString
            Select Case .Columns(e.ColumnIndex).ValueType.Name
                Case "Boolean"
                    ' A Boolean becomes its True or False text without quotes.
                    PD_SQLWORK = PD_SQLWORK & " = " & .Rows(e.RowIndex).Cells(e.ColumnIndex).Value.ToString
                Case Else
                    ' VB treats an empty string as equal to Nothing, so both an empty cell and a
                    ' DBNull (whose ToString is empty) write Null.
                    If vValue = Nothing Then
                        PD_SQLWORK = PD_SQLWORK & " = Null"
                    Else
                        Select Case .Columns(e.ColumnIndex).ValueType.Name
                            Case "Double", "integer"
                                PD_SQLWORK = PD_SQLWORK & " = " & vValue
                            Case "DateTime"
                                ' Dates use the displayed text between # delimiters, the date
                                ' literal form of the OLE DB SQL used here.
                                PD_SQLWORK = PD_SQLWORK & " = #" & vText & "#"
                            Case Else
                                PD_SQLWORK = PD_SQLWORK & " = '" & vValue.Replace("'", "''") & "'"
                        End Select
                    End If
            End Select
            PD_SQLWORK = PD_SQLWORK & " Where W_No=" & .Rows(e.RowIndex).Cells("W_No").Value.ToString
            Call PF_EXECUTENONQUERY(PD_SQLWORK, 1, False)
        End With
    End Sub
    ''' <summary>
    ''' Draws a 1-based row number in each row header: RowIndex 0 shows "1". Column headers
    ''' (RowIndex -1) and data cells are left to normal painting.
    ''' </summary>
    Private Sub GridView_CellPainting(sender As Object, e As DataGridViewCellPaintingEventArgs)
        'ヘッダに行番号を表示
        '行ヘッダーセル以外は処理しない
        If e.ColumnIndex < 0 And e.RowIndex >= 0 Then
            ' The standard parts are painted first, then the number is drawn over them
            ' right-aligned, inside a 2 px inset.
            e.Paint(e.ClipBounds, DataGridViewPaintParts.All)
            Dim valueRect As Rectangle = e.CellBounds
            valueRect.Inflate(-2, -2)
            TextRenderer.DrawText(dc:=e.Graphics,
                    text:=(e.RowIndex + 1).ToString(),
                    font:=e.CellStyle.Font,
                    bounds:=valueRect,
                    foreColor:=e.CellStyle.ForeColor,
                    flags:=TextFormatFlags.Right Or
                           TextFormatFlags.VerticalCenter)
            ' Handled stops the grid's own painting, which would cover the number.
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' On each cell entry, records the row, opens the cell for editing, sets the IME mode from the
    ''' control table, and opens a DrReference window for columns whose input-support code is 2 to
    ''' 5.
    ''' </summary>
    Private Sub GridView_CellEnter(sender As Object, e As DataGridViewCellEventArgs)
        If Not TypeOf sender Is DataGridView Then Exit Sub

        PD_SYORI.sCurrentRow = e.RowIndex   '現在の行save

        With DirectCast(sender, DataGridView)
            'セル編集モードにする
            .BeginEdit(False)
            ' The column Tag is an index into PD_CARD_CONTROL; CInt of an empty Tag gives 0, so
            ' such a column uses entry 0.
            Dim vTag As Integer = CInt(.Columns(.CurrentCell.ColumnIndex).Tag)
            ' Accepts either a numeric code or a label: "3" and "全角カタカナ" both give Katakana, and
            ' any other value turns the IME off.
            Select Case PD_CARD_CONTROL(vTag).sIMEMODE
                Case "2", "ひらがな"
                    .ImeMode = ImeMode.Hiragana
                Case "3", "全角カタカナ", "全角ｶﾀｶﾅ"
                    .ImeMode = ImeMode.Katakana
                Case "4", "半角カタカナ", "半角ｶﾀｶﾅ"
                    .ImeMode = ImeMode.KatakanaHalf
                Case "5", "全角英数"
                    .ImeMode = ImeMode.AlphaFull
                Case "6", "半角英数"
                    .ImeMode = ImeMode.Alpha
                Case Else
                    .ImeMode = ImeMode.Off
            End Select

            'セル毎の入力補助
            'グリッドビューの現在のセル位置にIMEモード設定
            Call PS_CHANGEIMEMODE(.Handle, .ImeMode, True)

            ' sReferenceOpen is set True once the window opens, so later CellEnter events skip
            ' this block for as long as it stays True.
            If PD_SYORI.sReferenceOpen = False Then
                ' Only the first character counts, so a code of "3x" selects the reference window
                ' just as "3" does.
                Select Case Strings.Left(PD_CARD_CONTROL(vTag).sINPUTSUPPORT, 1)
                    Case "2", "3", "4", "5" '入力補助=参照
                        Dim rcol As Integer = .CurrentCell.RowIndex
                        Dim ccol As Integer = .CurrentCell.ColumnIndex
                        ' A DBNull cell gives an empty search string.
                        Dim vSearch As String = .Rows(rcol).Cells(ccol).Value.ToString
                        Dim FRREF As New DrReference
                        With FRREF
                            .CustomSansyo = PD_CARD_CONTROL(vTag).sINPUTSUPPORT
                            .CustomSearch = vSearch
                            .CustomRowIndex = rcol
                            .CustomOwnerForm = Me
                            .CustomCardCheck = False
                        End With
                        FRREF.CsImeMode = .ImeMode
                        ' The form is disabled while the reference window is open; when it is
                        ' enabled again, EnabledChanged reinstalls the menu handlers.
                        Me.Enabled = False
                        ' The parent set before Show, as for FRList in FMMenu.SMenuRet.
                        FRREF.MdiParent = FMMain
                        FRREF.Show()
                        FRREF.Focus()
                        PD_SYORI.sReferenceOpen = True
                End Select
            End If
        End With
    End Sub
    ''' <summary>
    ''' While a combo-box cell's list is closed, Up and Down move one row in the same column instead
    ''' of changing the chosen item, and stop at the first or last row. On the last of 5 rows (rcol
    ''' 4), 4 + 1 &lt; 5 is false, so the cell stays put but the key is still consumed.
    ''' </summary>
    Private Sub GridViewEditingControl_KeyDown(sender As Object, e As KeyEventArgs)
        With CType(Controls("gridData"), DataGridView)
            Dim ccol As Integer = .CurrentCell.ColumnIndex
            Dim rcol As Integer = .CurrentCell.RowIndex
            ' Safe to cast only because EditingControlShowing attaches this handler to combo-box
            ' editing controls alone.
            Dim ccb As DataGridViewComboBoxEditingControl = DirectCast(sender, DataGridViewComboBoxEditingControl)
            Select Case True
                Case e.KeyCode = Keys.Down  'if VK_DOWN
                    If Not ccb.DroppedDown Then
                        If rcol + 1 < .RowCount Then rcol = rcol + 1
                        e.Handled = True
                        e.SuppressKeyPress = True
                        .CurrentCell = .Item(ccol, rcol)
                    End If
                Case e.KeyCode = Keys.Up  'if VK_UP
                    If Not ccb.DroppedDown Then
                        If rcol > 0 Then rcol = rcol - 1
                        e.Handled = True
                        e.SuppressKeyPress = True
                        .CurrentCell = .Item(ccol, rcol)
                    End If
            End Select
        End With
    End Sub
    ''' <summary>
    ''' The combo editing control is reused from cell to cell, which is why the handler is removed
    ''' before being added again.
    ''' </summary>
    Private Sub GridView_EditingControlShowing(ByVal sender As Object, ByVal e As DataGridViewEditingControlShowingEventArgs)
        If TypeOf e.Control Is DataGridViewComboBoxEditingControl Then
            With CType(sender, DataGridView)
                Dim c As DataGridViewComboBoxEditingControl = DirectCast(e.Control, DataGridViewComboBoxEditingControl)
                '何度も登録されないように一度削除してから登録
                RemoveHandler c.KeyDown, AddressOf Me.GridViewEditingControl_KeyDown
                ' DropDown style lets the user type text that is not in the list; CellValidating
                ' then adds that text to the list.
                c.DropDownStyle = ComboBoxStyle.DropDown
                AddHandler c.KeyDown, AddressOf Me.GridViewEditingControl_KeyDown
            End With
        End If
    End Sub
    ''' <summary>
    ''' For combo-box columns, adds typed text to the column's shared Items, so every row of the
    ''' column can pick it, and writes it into the cell; without this the grid rejects values that
    ''' are not in the list.
    ''' </summary>
    Private Sub GridView_CellValidating(ByVal sender As Object, ByVal e As DataGridViewCellValidatingEventArgs)
        Dim GridView As DataGridView = DirectCast(sender, DataGridView)
        'コンボボックス列のセルならば
        If TypeOf GridView.Columns(e.ColumnIndex) Is DataGridViewComboBoxColumn Then
            Dim cell As DataGridViewComboBoxColumn = _
                DirectCast(GridView.Columns(e.ColumnIndex), DataGridViewComboBoxColumn)
            '入力された名前がリストに無かったら追加
            If cell.Items.Contains(e.FormattedValue) = False Then
                cell.Items.Add(e.FormattedValue)
            End If
            '編集中のセルに入力された値を設定
            GridView.Item(e.ColumnIndex, e.RowIndex).Value = e.FormattedValue
        End If
    End Sub
    ''' <summary>
    ''' Maps the column Tag to a control entry and its data number; if PF_CALCUCHECK reports that
    ''' the field takes part in a calculation, the form's calculations run again.
    ''' </summary>
    Private Sub GridView_CellValidated(sender As Object, e As DataGridViewCellEventArgs)
        Dim GridView As DataGridView = DirectCast(sender, DataGridView)
        Dim idx As Integer = CInt(GridView.Columns(e.ColumnIndex).Tag)
        idx = PD_CARD_CONTROL(idx).sDATANO
        If True = PF_CALCUCHECK(idx, False) Then
            PF_FORM_CALCUl(Me, -1, False, Nothing)
        End If
    End Sub
    ''' <summary>
    ''' Handling DataError keeps the grid's default error dialog from showing. For combo-box
    ''' columns, a stored value missing from Items (for example, one loaded from DRData) is added
    ''' and assigned again; a DBNull adds an empty entry.
    ''' </summary>
    Private Sub GridView_DataError(sender As Object, e As DataGridViewDataErrorEventArgs)
        Dim GridView As DataGridView = CType(sender, DataGridView)
        If TypeOf GridView.Columns(e.ColumnIndex) Is DataGridViewComboBoxColumn Then
            Dim Cell As DataGridViewComboBoxColumn =
                 CType(GridView.Columns(e.ColumnIndex), DataGridViewComboBoxColumn)
            Dim cellV = GridView.Item(e.ColumnIndex, e.RowIndex).Value.ToString
            '入力された名前がリストに無かったら追加
            If Cell.Items.Contains(cellV) = False Then
                Cell.Items.Add(cellV)
            End If
            '編集中のセルに入力された値を設定
            GridView.Item(e.ColumnIndex, e.RowIndex).Value = cellV
        End If
    End Sub
    ''' <summary>
    ''' Prints the current gridData row through DrPrintMenu, passing the same row as both start and
    ''' end index, along with layout, page and owner-related fields from that row.
    ''' </summary>
    Private Sub RET_SINGLEPRINT()
        If PF_LAYOUTLISTCHECK("Single") = False Then
            Call PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "DrPrintMenu", "Form", "MsgBox" & PF_XMLSTRING_INDEX("NotFormList"),
                              Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            Exit Sub
        End If

        PD_DATATABLE_PRINTMENU = New DataTable
        Call PS_PRINTMENUSET("Single")
        'メモリにレイアウトデータ保存
        Call PS_PRINTMEMORYSET()
        Dim FRMDATA As New DrPrintMenu
        Dim sLayoutName As String = Nothing
        Dim iCurrentIndex As Integer = 0
        Me.Refresh()
        Try
            With CType(Controls("gridData"), DataGridView)
                PD_DATATABLE_PRINT = CType(.DataSource, DataTable)
                ' The index comes from the underlying DataRow in the bound table, so it stays
                ' correct even when the grid is sorted.
                iCurrentIndex = PD_DATATABLE_PRINT.Rows.IndexOf(CType(.CurrentRow.DataBoundItem, DataRowView).Row)
                FRMDATA.CS_IndexStart = iCurrentIndex
                FRMDATA.CS_IndexEnd = iCurrentIndex
                FRMDATA.CS_OwnerForm = Me
            End With
            '印刷データ
            PD_DATATABLE_LINES = New DataTable
            If PD_SYSTEM_SETTING.sLinesCheck Then
                PD_SQLWORK = "Select * From DRDataLines Where W_No=" & PD_DATATABLE_PRINT.Rows(iCurrentIndex)("W_No").ToString & " Order By L_No"
                PDADAPTER_LINES = New OleDbDataAdapter(PD_SQLWORK, PD_connection_WORK)
                PDADAPTER_LINES.Fill(PD_DATATABLE_LINES)
            End If
            Call PS_PRINTFIELDID()

            FRMDATA.CS_Syori = "Single"
            FRMDATA.CS_OwnerName = Me.Name
            If "" <> PD_SYSTEM_SETTING.sPrintLayoutName Then
                FRMDATA.CS_LayoutName = PD_DATATABLE_PRINT.Rows(iCurrentIndex)(PD_SYSTEM_SETTING.sPrintLayoutName).ToString
            End If
            If "" <> PD_SYSTEM_SETTING.sPrintPagesField Then
                ' Pages are used only if numeric; CInt rounds half to even, so "12.5" becomes 12.
                If IsNumeric(PD_DATATABLE_PRINT.Rows(iCurrentIndex)(PD_SYSTEM_SETTING.sPrintPagesField).ToString) = True Then
                    FRMDATA.CS_PrintPage = CInt(PD_DATATABLE_PRINT.Rows(iCurrentIndex)(PD_SYSTEM_SETTING.sPrintPagesField).ToString)
                End If
            End If
            If "" <> PD_SYSTEM_SETTING.sNinusiNoField Then
                If IsNumeric(PD_DATATABLE_PRINT.Rows(iCurrentIndex)(PD_SYSTEM_SETTING.sNinusiNoField)) = True Then
                    ' A numeric value is used as is, and a DBNull becomes -1; any other value
                    ' leaves the property unset.
                    FRMDATA.CS_NinusiNo = CInt(PD_DATATABLE_PRINT.Rows(iCurrentIndex)(PD_SYSTEM_SETTING.sNinusiNoField).ToString)
                ElseIf PD_DATATABLE_PRINT.Rows(iCurrentIndex)(PD_SYSTEM_SETTING.sNinusiNoField) Is DBNull.Value Then
                    FRMDATA.CS_NinusiNo = -1
                End If
            End If
            If "" <> PD_SYSTEM_SETTING.sNinusiCDField Then
                ' Mid from position 2 drops the setting's first character, so a setting of "ABC"
                ' reads column "BC".
                FRMDATA.CS_NinusiCD = PD_DATATABLE_PRINT.Rows(iCurrentIndex)(Mid(PD_SYSTEM_SETTING.sNinusiCDField, 2)).ToString
            End If
            ' The print menu opens non-modal with this form disabled; re-enabling it later runs
            ' EnabledChanged.
            Me.Enabled = False
            ' The parent set before Show, as for FRList in FMMenu.SMenuRet.
            FRMDATA.MdiParent = FMMain
            FRMDATA.Show()
            '任意のｶﾚﾝﾄ行へ移動
            Dim gBase As DataGridView = CType(Controls("gridLayout"), DataGridView)
            ' The selected layout's text is remembered, so the same row can be found again after
            ' the counts are reloaded.
            Dim vVALUE As String = gBase.Rows(gBase.CurrentRow.Index).Cells(0).FormattedValue.ToString

            PD_SQLWORK = "SELECT '全件印刷' AS 印刷レイアウト名, Count(AutoNo) AS 件数 From DRData UNION ALL " &
                         "SELECT " & PD_SYSTEM_SETTING.sPrintLayoutName & ", Count(AutoNo) AS kensu From DRData GROUP BY " & PD_SYSTEM_SETTING.sPrintLayoutName
            Dim adaptLayout As New OleDbDataAdapter(PD_SQLWORK, PD_connection_WORK)
            Dim dtLayout As New DataTable
            adaptLayout.Fill(dtLayout)
            gBase.DataSource = dtLayout
            dtLayout.Dispose()
            adaptLayout.Dispose()
            Dim IndexRow As Integer = -1
            ' The loop does not stop at a match, so with duplicate text the last matching row
            ' wins.
            For iRow As Integer = 0 To gBase.Rows.Count - 1 Step 1
                If vVALUE = gBase(0, iRow).FormattedValue.ToString Then
                    IndexRow = iRow
                End If
            Next
            'IndexRow = -1は全件を意味する
            If -1 <> IndexRow Then gBase.CurrentCell = gBase(0, IndexRow)
        Catch ex As Exception
            Call PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "DrPrintMenu", "Form", "MsgBox" & PF_XMLSTRING_INDEX("ErrSinglePrint"),
                              Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Prints every gridData row in its displayed order. The start index is 0 and the end is the
    ''' last row, with a page total summed over all rows and the layout name taken when a specific
    ''' layout is selected.
    ''' </summary>
    Private Sub RET_ALLPRINT()
        If PF_LAYOUTLISTCHECK("All") = False Then
            Call PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "DrPrintMenu", "Form", "MsgBox" & PF_XMLSTRING_INDEX("NotFormList"),
                              Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            Exit Sub
        End If

        PD_DATATABLE_PRINTMENU = New DataTable
        Call PS_PRINTMENUSET("All")
        'メモリにレイアウトデータ保存
        Call PS_PRINTMEMORYSET()
        Try
            Dim VIEW As New DataView
            With CType(Controls("gridData"), DataGridView)
                If .SortOrder.ToString <> "None" Then
                    VIEW = New DataView(CType(.DataSource, DataTable))
                    If .SortOrder.ToString = "Descending" Then
                        VIEW.Sort = .SortedColumn.Name & " DESC"
                    Else
                        VIEW.Sort = .SortedColumn.Name & " ASC"
                    End If
                    PD_DATATABLE_PRINT = VIEW.ToTable
                Else
                    PD_DATATABLE_PRINT = CType(.DataSource, DataTable)
                End If
            End With
        Catch ex As Exception
            MsgBox(Err.Description)
        End Try

        PD_DATATABLE_LINES = New DataTable
        If PD_SYSTEM_SETTING.sLinesCheck Then
            ' Detail lines are read only for the first row, so an empty print table throws here,
            ' outside any Try.
            PD_SQLWORK = "Select * From DRDataLines Where W_No=" & PD_DATATABLE_PRINT.Rows(0)("W_No").ToString & " Order By L_No"
            PDADAPTER_LINES = New OleDbDataAdapter(PD_SQLWORK, PD_connection_WORK)
            PDADAPTER_LINES.Fill(PD_DATATABLE_LINES)
        End If

        '
        Call PS_PRINTFIELDID()

        Me.Text = "PrintOpen"
        Dim sLayout As String = Nothing
        Dim iLastIndex As Integer = 0
        Try
            iLastIndex = CType(Controls("gridData"), DataGridView).Rows.Count - 1
            Dim FRMDATA As New DrPrintMenu
            FRMDATA.CS_IndexStart = 0
            FRMDATA.CS_IndexEnd = iLastIndex
            FRMDATA.CS_Syori = "All"
            FRMDATA.CS_OwnerName = Me.Name
            FRMDATA.CS_OwnerForm = Me
            FRMDATA.CS_NinusiNo = -1

            With CType(Controls("gridLayout"), DataGridView)
                ' When a specific layout row is selected, the layout name comes from the last
                ' print row; once gridData is filtered to that layout, every row carries the same
                ' value.
                If .Rows(.CurrentRow.Index).Cells(0).Value.ToString <> "全件印刷" Then
                    If "" <> PD_SYSTEM_SETTING.sPrintLayoutName Then
                        FRMDATA.CS_LayoutName = PD_DATATABLE_PRINT.Rows(iLastIndex)(PD_SYSTEM_SETTING.sPrintLayoutName).ToString
                    End If
                End If
            End With

            If "" <> PD_SYSTEM_SETTING.sPrintPagesField Then
                Dim iTOTAL As Integer = 0
                ' Sums only numeric values: 2, empty and 3 give 5.
                For iScan As Integer = 0 To PD_DATATABLE_PRINT.Rows.Count - 1 Step 1
                    If IsNumeric(PD_DATATABLE_PRINT.Rows(iScan)(PD_SYSTEM_SETTING.sPrintPagesField).ToString) = True Then
                        iTOTAL = iTOTAL + CInt(PD_DATATABLE_PRINT.Rows(iScan)(PD_SYSTEM_SETTING.sPrintPagesField).ToString)
                    End If
                Next
                FRMDATA.CS_TOTALPAGE = iTOTAL
            End If
            Me.Enabled = False
            ' The parent set before Show, as for FRList in FMMenu.SMenuRet.
            FRMDATA.MdiParent = FMMain
            FRMDATA.Show()
            '任意のｶﾚﾝﾄ行へ移動
            Dim gBase As DataGridView = CType(Controls("gridLayout"), DataGridView)
            Dim vVALUE As String = gBase.Rows(gBase.CurrentRow.Index).Cells(0).FormattedValue.ToString

            PD_SQLWORK = "SELECT '全件印刷' AS 印刷レイアウト名, Count(AutoNo) AS 件数 From DRData UNION ALL " &
                         "SELECT " & PD_SYSTEM_SETTING.sPrintLayoutName & ", Count(AutoNo) AS kensu From DRData GROUP BY " & PD_SYSTEM_SETTING.sPrintLayoutName
            Dim adaptLayout As New OleDbDataAdapter(PD_SQLWORK, PD_connection_WORK)
            Dim dtLayout As New DataTable
            adaptLayout.Fill(dtLayout)
            gBase.DataSource = dtLayout
            dtLayout.Dispose()
            adaptLayout.Dispose()
            Dim IndexRow As Integer = -1
            For iRow As Integer = 0 To gBase.Rows.Count - 1 Step 1
                If vVALUE = gBase(0, iRow).FormattedValue.ToString Then
                    IndexRow = iRow
                End If
            Next
            'IndexRow = -1は全件を意味する
            If -1 <> IndexRow Then gBase.CurrentCell = gBase(0, IndexRow)
        Catch ex As Exception
            Call PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "DrPrintMenu", "Form", "MsgBox" & PF_XMLSTRING_INDEX("ErrAllPrint"),
                              Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Saves gridData's header height and each column's width and visibility to SMGridLayout under
    ''' the current sMenuRet, replacing any earlier save. It does nothing when the grid has no rows,
    ''' because the row height is read from row 0.
    ''' </summary>
    Private Sub RET_LAYOUTSAVE()

        Dim gDATA As CS_DATAGRIDVIEW
        gDATA = CType(Controls("gridData"), CS_DATAGRIDVIEW)

        If gDATA.Rows.Count = 0 Then Exit Sub

        If MsgBoxResult.No = PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name,
                                          "Function", "Item" & PF_XMLSTRING_INDEX("Other"),
                                          "DropDownItem" & PF_XMLSTRING_INDEX("LayoutSave"),
                                          "MsgBox" & PF_XMLSTRING_INDEX("Run"),
                                          Nothing, Nothing, Nothing, Nothing, Nothing) Then
            Exit Sub
        End If

        Call PS_GRIDLAYOUT_TABLE()

        '01/12/18以前はオフィスごとに登録していたため
        'オフィスユーザーが使われるとレイアウトが変わってしまう。
        'レイアウト保存は事務所単位のため事務所ユーザーは登録ユーザーが自分であっても
        '登録できないようにする
        PD_SQLWORK = "Delete From SMGridLayout Where MenuRet='" & PD_SYORI.sMenuRet & "'"
        ' The old rows are deleted first, so a save replaces the earlier one rather than adding to
        ' it.
        Call PF_EXECUTENONQUERY(PD_SQLWORK, 0, False)

        Try
            PD_SQLWORK = "INSERT INTO SMGridLayout (MenuRet,ColumnID,ColumnName,RowHeight,ColumnWidth,ColumnVew) "
            ' The header height is stored as a pseudo-column with ColumnID -1 and width and
            ' visibility of 0.
            PD_SQLWORK = PD_SQLWORK & "VALUES ('" & PD_SYORI.sMenuRet & "',-1,'HeaderHeight'," & gDATA.ColumnHeadersHeight & ",0,0)"
            Call PF_EXECUTENONQUERY(PD_SQLWORK, 0, False)

            ' One row per column, so three columns plus the header row give four inserted rows;
            ' every row gets row 0's height, and Visible is written as its True or False text.
            For i As Integer = 0 To gDATA.Columns.Count - 1 Step 1
                PD_SQLWORK = "INSERT INTO SMGridLayout (MenuRet,ColumnID,ColumnName,RowHeight,ColumnWidth,ColumnVew) "
                PD_SQLWORK = PD_SQLWORK & "VALUES ('" & PD_SYORI.sMenuRet & "'," & i & ",'" & gDATA.Columns(i).Name &
                              "'," & gDATA.Rows(0).Height & "," & gDATA.Columns(i).Width & "," & gDATA.Columns(i).Visible & ")"
                Call PF_EXECUTENONQUERY(PD_SQLWORK, 0, False)
            Next
        Catch ex As Exception
            ' A failed insert shows its error, yet the completion message below still appears, and
            ' rows deleted above stay deleted.
            MsgBox(Err.Description)
        End Try
        Call PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name,
                          "Function", "Item" & PF_XMLSTRING_INDEX("Other"),
                          "DropDownItem" & PF_XMLSTRING_INDEX("LayoutSave"),
                          "MsgBox" & PF_XMLSTRING_INDEX("End"),
                          Nothing, Nothing, Nothing, Nothing, Nothing)
    End Sub
    ''' <summary>
    ''' Removes the saved layout for the current sMenuRet and closes the form on the exit path.
    ''' </summary>
    Private Sub RET_LAYOUTRESET()
        If MsgBoxResult.No = PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name,
                                          "Function", "Item" & PF_XMLSTRING_INDEX("Other"),
                                          "DropDownItem" & PF_XMLSTRING_INDEX("LayoutReset"),
                                          "MsgBox" & PF_XMLSTRING_INDEX("Run"),
                                          Nothing, Nothing, Nothing, Nothing, Nothing) Then Exit Sub

        Call PS_GRIDLAYOUT_TABLE()

        '01/12/18以前はオフィスごとに登録していたため
        'オフィスユーザーが使われるとレイアウトが変わってしまう。
        'レイアウト保存は事務所単位のため事務所ユーザーは登録ユーザーが自分であっても
        '登録できないようにする
        PD_SQLWORK = "Delete From SMGridLayout Where MenuRet='" & PD_SYORI.sMenuRet & "'"
        ' The delete uses sMenuRet before it is overwritten with "MM0101" below, so these two
        ' steps cannot change order.
        Call PF_EXECUTENONQUERY(PD_SQLWORK, 0, False)

        PD_SYORI.sMenuRet = "MM0101"
        Me.Close()
    End Sub
    ''' <summary>
    ''' Reads the calculation settings from SMKeisan, which must not be empty. After confirmation,
    ''' dRProgres runs modally over every row; once it reports completion, the current row's edit is
    ''' committed and the shared table is written back.
    ''' </summary>
    Private Sub RET_ALLSUM()
        '全件再計算
        PD_SQLWORK = "SELECT * FROM SMKeisan"
        Dim adaptDATA As New OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
        Dim dtbDATA As New DataTable
        adaptDATA.Fill(dtbDATA)
        If dtbDATA.Rows.Count = 0 Then
            Call dtbDATA.Dispose()
            adaptDATA.Dispose()
            '計算式は設定されていません
            Call PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name,
                              "Function", "Item" & PF_XMLSTRING_INDEX("Other"),
                              "DropDownItem" & PF_XMLSTRING_INDEX("ReCalcu"),
                              "MsgBox" & PF_XMLSTRING_INDEX("Nothing"),
                              Nothing, Nothing, Nothing, Nothing, Nothing)
            Exit Sub
        End If
        '全件再計算を実行してもよいですか？
        If MsgBoxResult.No = PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name,
                                          "Function", "Item" & PF_XMLSTRING_INDEX("Other"),
                                          "DropDownItem" & PF_XMLSTRING_INDEX("AllSum"),
                                          "MsgBox" & PF_XMLSTRING_INDEX("Run"),
                                          Nothing, Nothing, Nothing, Nothing, Nothing) Then
            Exit Sub
        End If
        Dim FRMDATA As New dRProgres
        With FRMDATA
            .CustomSyori = "AllSum"
            .CustomOwnerForm = Me
            ' The progress form gets a copy, so the settings table here is not changed while it
            ' runs.
            .CustomDatatable = dtbDATA.Copy
            .ShowDialog()
        End With

        '全件再計算終了しました
        Try
            ' The save runs only when the progress form reports Complete; a cancelled or failed
            ' run leaves the database unchanged.
            If clsdRProgres.CustomSet.Complete = FRMDATA.CustomSet Then
                'CurrentCellがセットされていないと、GRIDが更新されない
                Dim iCELL As Integer = CType(Controls("GridData"), CS_DATAGRIDVIEW).CurrentCell.RowIndex
                ' Control names are matched without regard to case, so "GridData" finds gridData;
                ' if there is no current cell, the Catch below shows the error.
                CType(Controls("GridData"), CS_DATAGRIDVIEW).EndEdit()
                ' The grid's row index is used as the row index in PD_DATATABLE_RESERVE to end
                ' that row's edit before the Update.
                PD_DATATABLE_RESERVE.Rows(iCELL).EndEdit()
                Dim Cb As OleDbCommandBuilder
                Cb = New OleDbCommandBuilder(PDADAPTER_RESERVE)
                PDADAPTER_RESERVE.Update(PD_DATATABLE_RESERVE)
                Cb.Dispose()

                Call PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name,
                                  "Function", "Item" & PF_XMLSTRING_INDEX("Other"),
                                  "DropDownItem" & PF_XMLSTRING_INDEX("AllSum"),
                                  "MsgBox" & PF_XMLSTRING_INDEX("Complet"),
                                  Nothing, Nothing, Nothing, Nothing, Nothing)
            End If
        Catch ex As Exception
            MsgBox(Err.Description)
        End Try

        '開放処理
        FRMDATA.Dispose()
        dtbDATA.Dispose()
        adaptDATA.Dispose()
    End Sub
#End Region

End Class
