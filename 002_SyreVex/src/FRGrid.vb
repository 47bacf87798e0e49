' Shows a read-only search-result list as a full-size MDI child and turns the user's choice into
' the next screen. The first Shown fills the shared PD_DATATABLE_DATA on a worker thread from the
' SQL captured at load, and later showings rebind that table and reselect the row stored in
' PD_SYORI.sGridRow. Menu items, Enter and double-click route through FUNCTION_RET or RET_DATARET.
' These stage a new row in the shared work table over DWData, set PD_SYORI.sCurrentRow and open a
' card form before closing this one. Setting PD_SYORI.sMenuRet to "MM0101" before closing makes
' FormClosed show the menu panel instead, and makes Shown skip loading.
Imports System.Data.OleDb
Partial Friend Class FRGrid
    Inherits System.Windows.Forms.Form

    Private WithEvents DgvRead As New CS_DATAGRIDVIEW

	''' <summary>
	''' Copied from PD_SQLWORK in Load because RET_ADDNEW, RET_DATARET and RET_LAYOUTSAVE reuse
	''' PD_SQLWORK for their own SQL, so the search query must be kept here for Shown.
	''' </summary>
	Private SSELECTSQL As String = ""
	'CLOSE用
	Dim SCLOSECHECK As Boolean = False
    ''' <summary>
    ''' Form-level loop counters shared by RET_DATARET and RET_LAYOUTSAVE; neither calls the other,
    ''' so the shared values do not clash.
    ''' </summary>
    Private i As Integer = 0
	Private iEndWrk As Integer = 0
	Private iEndRow As Integer = 0
	Private WrkAble As String
	Dim HrNowIdx As Integer
	Dim wBolActive As Boolean = False

	''' <summary>
	''' The form attaches itself to FMMain and shows it as soon as it is created, before Load runs.
	''' </summary>
	Public Sub New()
		InitializeComponent()
		Me.MdiParent = FMMain
		FMMain.Show()
	End Sub

	''' <summary>
	''' Processes a command key.
	''' </summary>
	''' <param name="keyData">One of the <see cref="T:System.Windows.Forms.Keys" /> values that represents the key to process.</param>
	''' <returns>true if the character was processed by the control; otherwise, false.</returns>
	<System.Security.Permissions.UIPermission(System.Security.Permissions.SecurityAction.Demand, Window:=System.Security.Permissions.UIPermissionWindow.AllWindows)>
	Protected Overrides Function ProcessDialogKey(ByVal keyData As Keys) As Boolean
		' Enter without Alt or Ctrl moves focus as Tab does, and Shift+Enter moves backwards;
		' Ctrl+Enter or Alt+Enter falls through to the base handling.
		If ((keyData And Keys.KeyCode) = Keys.Enter) AndAlso ((keyData And (Keys.Alt Or Keys.Control)) = 0) Then
			Me.ProcessTabKey((keyData And Keys.Shift) <> Keys.Shift)
			Return True
		End If
		Return MyBase.ProcessDialogKey(keyData)
	End Function
	''' <summary>
	''' GridView_CellEnter
	''' </summary>
	''' <param name="sender"></param>
	''' <param name="e"></param>
	''' <remarks></remarks>
	Private Sub GridView_CellEnter(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)

		If Not TypeOf sender Is DataGridView Then Exit Sub

		Dim GridView As DataGridView = CType(sender, System.Windows.Forms.DataGridView)
		' Each column's Tag must hold an integer index into BasConst.PD_CARD_CONTROL; a missing or
		' non-numeric Tag makes the parse throw.
		Dim IX As Integer = Integer.Parse(GridView.Columns(GridView.CurrentCell.ColumnIndex).Tag.ToString())

		With GridView
			'IME
			Select Case BasConst.PD_CARD_CONTROL(IX).sIMEMODE
				' Either the numeric code or the Japanese label selects a mode, so "5" and "全角英数"
				' both give AlphaFull. Anything unlisted, including an empty string, turns the IME
				' off.
				Case "2", "ひらがな"
					.ImeMode = System.Windows.Forms.ImeMode.Hiragana
				Case "3", "全角カタカナ", "全角ｶﾀｶﾅ"
					.ImeMode = System.Windows.Forms.ImeMode.Katakana
				Case "4", "半角カタカナ", "半角ｶﾀｶﾅ"
					.ImeMode = System.Windows.Forms.ImeMode.KatakanaHalf
				Case "5", "全角英数"
					.ImeMode = System.Windows.Forms.ImeMode.AlphaFull
				Case "6", "半角英数"
					.ImeMode = System.Windows.Forms.ImeMode.Alpha
				Case Else
					.ImeMode = System.Windows.Forms.ImeMode.Off
			End Select
		End With
		GridView = Nothing
	End Sub
	Private Sub GridView_CellDoubleClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)

		Call RET_DATARET()

	End Sub
	''' <summary>
	''' The number drawn is the display position plus one, so after a sort the header still shows 1,
	''' 2, 3 down the screen whichever record each row holds.
	''' </summary>
	Private Sub DgvRecd_CellPainting(ByVal sender As Object, ByVal e As DataGridViewCellPaintingEventArgs)

		'行ヘッダか調べる
		If e.ColumnIndex < 0 And e.RowIndex >= 0 Then
			'背景などを描画する
			e.Paint(e.ClipBounds, DataGridViewPaintParts.All)
			'セルの内容を描画する領域を決定する
			Dim indexRect As Rectangle = e.CellBounds
			indexRect.Inflate(-2, -2) '少し小さくする
			'行番号を描画する
			TextRenderer.DrawText(e.Graphics, (e.RowIndex + 1).ToString(), e.CellStyle.Font, indexRect, e.CellStyle.ForeColor, TextFormatFlags.VerticalCenter Or TextFormatFlags.Right)
			'描画が完了したことを知らせる
			e.Handled = True
		End If

	End Sub

	''' <summary>
	''' Rebinding on every activation makes the grid show whatever table is currently in
	''' PD_DATATABLE_DATA, including one replaced by Shown. The lookup by "DgvRead" finds the grid
	''' named "dgvRead" because Controls key lookups ignore case.
	''' </summary>
	Private Sub FRGrid_Activated(sender As Object, e As EventArgs) Handles Me.Activated

		wBolActive = True

		Dim SDATAGRID As DataGridView = CType(Me.Controls("DgvRead"), DataGridView)
		'ﾃｰﾌﾞﾙを再表示-一覧に表示してるﾃｰﾌﾞﾙ
		SDATAGRID.DataSource = PD_DATATABLE_DATA
		SDATAGRID = Nothing
	End Sub

	Private Sub FRGrid_Load(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MyBase.Load
		Dim idx As Integer
		wBolActive = False

		' Name is also the key passed to PF_MENUSTRIPSET and PF_XMLMSGBOX, so menu and message
		' texts are looked up under "FRGrid".
		Name = "FRGrid"
		Font = PD_FONT_LIST

		'ｸﾞﾘｯﾄﾞ検索用SQL
		SSELECTSQL = PD_SQLWORK

		'**************************************************************************
		'MENUSTRIP
		'**************************************************************************
		PF_MENUSTRIPSET(PD_SYSTEM_SETTING.sRunMessageXML, Name, "", FMMain.FncMenu, False)
		' Every top-level item and each of its drop-down items gets FncMenu_Click, which
		' dispatches on the item's Tag.
		For Each mu As ToolStripMenuItem In FMMain.FncMenu.Items
			AddHandler mu.Click, AddressOf FncMenu_Click
			For Each smu As ToolStripDropDownItem In mu.DropDownItems
				AddHandler smu.Click, AddressOf FncMenu_Click
			Next
		Next
		'**************************************************************************

		Me.MdiParent = FMMain
		Me.Size = FMMain.ClientSize
		Me.Dock = DockStyle.Fill
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None

		'-ﾃﾞｰﾀｸﾞﾘｯﾄﾞ
		'---名称
		DgvRead.Dock = DockStyle.Fill
		' The Me.Controls("dgvRead") lookups elsewhere in the form depend on this name.
		DgvRead.Name = "dgvRead"
		DgvRead.Visible = False
		'---ｺﾝﾄﾛｰﾙの追加
		Me.Controls.Add(DgvRead)
		'---位置、大きさの調整
		Call PS_SEARCHGRIDLOAD(Me, DgvRead)
		With DgvRead
			.ReadOnly = True
			' Removing before adding keeps one subscription per event even if this setup runs more
			' than once.
			RemoveHandler .CellPainting, AddressOf DgvRecd_CellPainting
			AddHandler .CellPainting, AddressOf DgvRecd_CellPainting

			RemoveHandler .CellEnter, AddressOf GridView_CellEnter
			AddHandler .CellEnter, New DataGridViewCellEventHandler(AddressOf GridView_CellEnter)
			RemoveHandler .CellDoubleClick, AddressOf GridView_CellDoubleClick
			AddHandler .CellDoubleClick, New DataGridViewCellEventHandler(AddressOf GridView_CellDoubleClick)
		End With
		DgvRead.Visible = True
	End Sub

	Private Sub FRGrid_FormClosed(ByVal Sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        On Error Resume Next
        ' Only the Close and LayoutReset actions set "MM0101" first, so only they return to the
        ' menu panel; the other actions open their next form themselves.
        Me.WindowState = System.Windows.Forms.FormWindowState.Normal

		'ﾒﾆｭｰパネルへ

		If PD_SYORI.sMenuRet = "MM0101" Then
			Call PS_FORM_FUNCTIONSET()
			FMMenu.Show()
		End If
	End Sub

	Public Sub FncMenu_Click(ByVal Sender As System.Object, ByVal e As System.EventArgs)
		'-FUNCTION
		Call FUNCTION_RET(CType(Sender, System.Windows.Forms.ToolStripMenuItem).Tag)
	End Sub
	Private Sub FUNCTION_RET(Optional ByVal strRetSyori As String = Nothing)

		' Any error in a menu action is shown and ends the handler.
		On Error GoTo FUNCTION_ERR

		' The value is the clicked item's Tag; an unmatched Tag does nothing.
		Select Case strRetSyori
			Case "AddNew"		'新規
				Call RET_ADDNEW()

			Case "DataRet"		'ﾃﾞｰﾀ戻し（グリッドがカード物理行選択）
				Call RET_DATARET()

			Case "Search"		'再検索
				Call RET_SEARCH()

			Case "Close"		'閉じる
				' Must be set before Close so that FormClosed sees it and shows the menu panel.
				PD_SYORI.sMenuRet = "MM0101"
				Call Me.Close()
				MyBase.Dispose()
			Case "LayoutSave"	'レイアウト保存
				Call RET_LAYOUTSAVE()

			Case "LayoutReset"	'レイアウト初期化
				Call RET_LAYOUTRESET()

		End Select

		Exit Sub
FUNCTION_ERR:
		MsgBox(Err.Description, MsgBoxStyle.Exclamation, Application.ProductName)
	End Sub
	Private Sub RET_ADDNEW()

		' Loads all of DWData so the appended row's index is known. With 40 existing rows the new
		' row gets index 40, which is stored in PD_SYORI.sCurrentRow for the card form. The row is
		' only staged here; nothing is written to the database in this method.
		PD_SQLWORK = "select * From DWData"
		PD_DATATABLE_WORK = New DataTable
		PD_adapter_WORK = New OleDbDataAdapter(PD_SQLWORK, PD_connection_WORK)
		PD_adapter_WORK.Fill(PD_DATATABLE_WORK)

		PD_DATATABLE_WORK.Rows.Add()
		PD_SYORI.sCurrentRow = PD_DATATABLE_WORK.Rows.Count - 1

		'データ初期値

		PD_DATATABLE_WORK.Rows(PD_SYORI.sCurrentRow)("D_No") = 0

		Call PS_DATADEFAULT(PD_DATATABLE_WORK.Rows(PD_SYORI.sCurrentRow), Nothing)

		FRCard.Show()
		Me.Close()

	End Sub
	Private Sub RET_DATARET()

		Dim tableWork As DataTable

		Try
			'行
			If CType(Me.Controls("dgvRead"), DataGridView).RowCount < 1 Then Exit Sub
			' Mapping through the bound DataRowView gives the record's index in PD_DATATABLE_DATA,
			' which stays correct when the grid is sorted. An empty grid or no current row ends
			' the method silently.
			PD_SYORI.sGridRow = PD_DATATABLE_DATA.Rows.IndexOf(CType(CType(Me.Controls("dgvRead"), DataGridView).CurrentRow.DataBoundItem, DataRowView).Row)
		Catch ex As Exception
			Exit Sub
		End Try


		'------------------------------------------------------------------------------DB書く
		PD_SQLWORK = "select * From DWData"
		PD_DATATABLE_WORK = New DataTable
		PD_adapter_WORK = New OleDbDataAdapter(PD_SQLWORK, PD_connection_WORK)
		PD_adapter_WORK.Fill(PD_DATATABLE_WORK)

		PD_DATATABLE_WORK.Rows.Add()
		PD_SYORI.sCurrentRow = PD_DATATABLE_WORK.Rows.Count - 1

		'-ﾃﾞｰﾀﾃｰﾌﾞﾙ-普通のテーブル
		tableWork = PD_DATATABLE_DATA

		iEndWrk = tableWork.Columns.Count - 1
		' Copies by column name, so the work table needs every column of the list table except
		' AutoNo, which is skipped. A column the work table lacks shows a message, and the loop
		' goes on with the next one.
		For i = 0 To iEndWrk
			If "AutoNo" = tableWork.Columns(i).ColumnName Then
			Else
				Try
					PD_DATATABLE_WORK.Rows(PD_SYORI.sCurrentRow)(tableWork.Columns(i).ColumnName) = tableWork.Rows(PD_SYORI.sGridRow).Item(i)
				Catch ex As Exception
					MsgBox(Err.Description)
				End Try
			End If
		Next
		tableWork = Nothing

		PD_DATATABLE_WORK.Rows(PD_SYORI.sCurrentRow).EndEdit()

		Call PS_DATADEFAULT(PD_DATATABLE_WORK.Rows(PD_SYORI.sCurrentRow), Nothing)

		PD_DATATABLE_WORK.Rows(PD_SYORI.sCurrentRow).EndEdit()

		' The builder must exist before Update so the adapter can generate the INSERT for the
		' added row from its select of DWData.
		Dim CurrentBuilder As New OleDbCommandBuilder(PD_adapter_WORK)

		Try
			PD_adapter_WORK.Update(PD_DATATABLE_WORK)
		Catch moe As Exception
			' Non-OleDb errors map to 0 and take the Case Else path. The listed code shows the
			' configured ErrDataRet message and leaves this form open without opening a card.
			Select Case If(TypeOf moe Is OleDbException, CType(moe, OleDbException).ErrorCode, 0)
				'キー項目でいれる
				Case -2147217833		'Duplicate エントリー書き込み時追加データのキー項目が既存のレコードと重複してる（型ミス）
					Call PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Name, "Function", "Item" & PF_XMLSTRING_INDEX("DataRet"),
								   "MsgBox" & PF_XMLSTRING_INDEX("ErrDataRet"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
					Exit Sub
				Case Else
					' Other errors only show a message; the card form is still opened below.
					MsgBox(moe.Message.ToString, MsgBoxStyle.Exclamation, Application.ProductName)
			End Select
		End Try

		CurrentBuilder.Dispose()

        ' An sSyskbn of 3 picks the simplified card form; any other value opens the full card.
        If PD_SYSTEM_SETTING.sSyskbn = 3 Then FRCardSimp.Show() Else FRCard.Show()
		Me.Close()

	End Sub
	Private Sub RET_SEARCH()

		'再表示
        FRFind.Show()

		Me.Close()

	End Sub
	Private Sub FRGrid_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
		Select Case e.KeyCode
			Case System.Windows.Forms.Keys.Return
				e.Handled = True
				Call RET_DATARET()
		End Select
	End Sub
	Private Sub RET_LAYOUTSAVE()

		Dim DgvWork As CS_DATAGRIDVIEW

		' An empty grid is skipped because the saved row height is read from Rows(0).
		If CType(Me.Controls("dgvRead"), CS_DATAGRIDVIEW).Rows.Count = 0 Then Exit Sub

		'レイアウト保存の確認メッセージ
		If MsgBoxResult.No = PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Name, "Function", "Item" & PF_XMLSTRING_INDEX("Other"),
									   "DropDownItem" & PF_XMLSTRING_INDEX("LayoutSave"), "MsgBox" & PF_XMLSTRING_INDEX("Run"), Nothing, Nothing, Nothing, Nothing, Nothing) Then
			Exit Sub
		End If

		Call PS_GRIDLAYOUT_TABLE()

		'データベースがクローズしてれば
		If PD_connection_DATA.State = ConnectionState.Closed Then PD_connection_DATA.Open()
		' All saved layout rows for the current sMenuRet are deleted first, so the inserts below
		' replace the layout rather than add to it.
		PD_command_DATA.CommandText = "Delete From SMGridLayout Where MenuRet='" & Replace(PD_SYORI.sMenuRet, "'", "''") & "'"
		PD_command_DATA.ExecuteNonQuery()

		DgvWork = CType(Me.Controls("dgvRead"), CS_DATAGRIDVIEW)

		With DgvWork
			Try
				' A header-height record with ColumnID -1 is stored in addition to one record per
				' column, so a grid with 3 columns yields 4 records.
				PD_command_DATA.CommandText = "INSERT INTO SMGridLayout (MenuRet,ColumnID,ColumnName,RowHeight,ColumnWidth,ColumnVew) VALUES ('" & Replace(PD_SYORI.sMenuRet, "'", "''") & "',-1,'HeaderHeight'," & .ColumnHeadersHeight & ",0,0)"
				PD_command_DATA.ExecuteNonQuery()

				' The placeholders are {0} column index, {1} column name with quotes doubled, {2}
				' width, {3} visibility as True or False, and {4} display index. The first row's
				' height is fixed into the template for every column.
				PD_SQLWORK = "INSERT INTO SMGridLayout (MenuRet,ColumnID,ColumnName,RowHeight,ColumnWidth,ColumnVew,DspID) VALUES ('" & Replace(PD_SYORI.sMenuRet, "'", "''") & "', {0}, '{1}', " & .Rows(0).Height & ", {2}, {3}, {4}) "

				iEndWrk = .Columns.Count - 1
				For i = 0 To iEndWrk
					PD_command_DATA.CommandText = String.Format(PD_SQLWORK, i.ToString, Replace(.Columns(i).Name, "'", "''"), .Columns(i).Width.ToString, .Columns(i).Visible.ToString, .Columns(i).DisplayIndex.ToString)
					PD_command_DATA.ExecuteNonQuery()
				Next
			Catch ex As Exception
				MsgBox(Err.Description)
				Exit Sub
			End Try
		End With
		DgvWork = Nothing

		'レイアウト保存の完了メッセージ
		Call PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Name, "Function", "Item" & PF_XMLSTRING_INDEX("Other"),
							 "DropDownItem" & PF_XMLSTRING_INDEX("LayoutSave"), "MsgBox" & PF_XMLSTRING_INDEX("End"), Nothing, Nothing, Nothing, Nothing, Nothing)

	End Sub
	Private Sub RET_LAYOUTRESET()
		'レイアウト初期化の確認メッセージ
		If MsgBoxResult.No = PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Name, "Function", "Item" & PF_XMLSTRING_INDEX("Other"),
									   "DropDownItem" & PF_XMLSTRING_INDEX("LayoutReset"), "MsgBox" & PF_XMLSTRING_INDEX("Run"), Nothing, Nothing, Nothing, Nothing, Nothing) Then
			Exit Sub
		End If
		'---レイアウト保存
		Call PS_GRIDLAYOUT_TABLE()
		' The delete uses the current sMenuRet, so it must run before that key is overwritten with
		' "MM0101" two lines below.
		PD_SQLWORK = "Delete From SMGridLayout Where MenuRet='" & Replace(PD_SYORI.sMenuRet, "'", "''") & "'"
		Call PF_EXECUTENONQUERY(PD_SQLWORK, 0, False)
		PD_SYORI.sMenuRet = "MM0101"
		Call Me.Close()
	End Sub

	Private Async Sub fRGrid_Shown(sender As Object, e As EventArgs) Handles Me.Shown
		Dim loadTask As Task
		Dim dgv As DataGridView
		Dim MaxString As Integer
		' A form closed by Close or LayoutReset before being shown does not load.
		If PD_SYORI.sMenuRet = "MM0101" Then Exit Sub

		Me.Cursor = Cursors.WaitCursor

		' Reload only when no grid row is remembered. When the card returns with a stored row, the
		' table already in PD_DATATABLE_DATA is shown again and the selection is restored below.
		' A fill error is shown after the load, and the grid is then empty.
		If PD_SYORI.sGridRow < 0 Then
			Dim loadTable As New DataTable
			Dim loadAdapter As New OleDbDataAdapter(Me.SSELECTSQL, PD_connection_DATA)
			Dim loadError As Exception = Nothing
			' Fill runs on a thread-pool thread, and any error is kept in loadError rather than
			' thrown. After Await the code resumes on the UI thread, where the shared table and
			' adapter are replaced even when the fill failed.
			loadTask = Task.Run(Sub()
								Try
									loadAdapter.Fill(loadTable)
								Catch ex As Exception
									loadError = ex
								End Try
							End Sub)
			Await loadTask
			PD_DATATABLE_DATA = loadTable
			PDADAPTER_DATA = loadAdapter
			If loadError IsNot Nothing Then MsgBox(loadError.Message, MsgBoxStyle.Exclamation, Application.ProductName)
		End If

		'------------------------------------------------------------------------------
		If PD_SYORI.sMenuRet = "MM0101" Then
		Else
			'POP UP SELECT TO FORM SELECT DATA

			'-ｸﾞﾘｯﾄﾞ

			Try
				'-ﾃﾞｰﾀ格納

				dgv = CType(Me.Controls("dgvRead"), DataGridView)
				MaxString = PD_DATATABLE_DATA.Rows.Count
				' The row header width grows with the row count. For example, 250 rows pass 5 to
				' PF_STRINGWIDTH, while 100000 rows or more leave the width unchanged.
				If MaxString < 100 Then
					dgv.RowHeadersWidth = PF_STRINGWIDTH(dgv.Font, "", 4)
				ElseIf MaxString < 1000 Then
					dgv.RowHeadersWidth = PF_STRINGWIDTH(dgv.Font, "", 5)
				ElseIf MaxString < 10000 Then
					dgv.RowHeadersWidth = PF_STRINGWIDTH(dgv.Font, "", 6)
				ElseIf MaxString < 100000 Then
					dgv.RowHeadersWidth = PF_STRINGWIDTH(dgv.Font, "", 8)
				Else
					'無し
				End If

				dgv.DataSource = PD_DATATABLE_DATA
				dgv = Nothing
			Catch ex As Exception
			End Try

			'指定した位置に
			If PD_SYORI.sMenuRet <> "MM0101" Then
				Try
					If PD_SYORI.sGridRow >= 0 Then
						' Column 1 of the row that shows record sGridRow (the list may be sorted) is the
						' cell selected, so the grid needs at least two columns. A failure is reported, not raised.
						Me.DgvRead.CurrentCell = DgvRead.Rows.Cast(Of DataGridViewRow)().First(Function(r) CType(r.DataBoundItem, DataRowView).Row Is PD_DATATABLE_DATA.Rows(PD_SYORI.sGridRow)).Cells(1)
					End If
				Catch ex As Exception
					MsgBox("検索一覧行移動エラー" & Err.Description)
				End Try

				' Restores the cursor set above once the grid is bound and the stored row
				' reselected.
				Me.Cursor = Cursors.Default
			End If
		End If

	End Sub

End Class
