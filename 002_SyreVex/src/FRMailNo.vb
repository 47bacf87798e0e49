Imports System.Data.OleDb
Public Class FRMailNo
    Private Const SDGV As String = "gridMailNo"
    Private SADP As New OleDbDataAdapter
    ''' <summary>GridViewのデータをUpdateするときに使うテーブル変数</summary>
    Private SCOBTABLE As DataTable
    ''' <summary>ファンクションメニュークリック時のイベント処理</summary>
    ''' <param name="Sender"></param>
    ''' <param name="e"></param>
    Private Sub FncMenu_Click(ByVal Sender As System.Object, ByVal e As System.EventArgs)
        ' The menu item's Tag picks the action. Only "Delete", "Save" and "Close" do anything; any
        ' other tag is ignored.
        FUNCTION_RET(CType(Sender, System.Windows.Forms.ToolStripMenuItem).Tag.ToString)
    End Sub
    ''' <summary>ファンクションメニュー</summary>
    ''' <param name="strRetSyori">戻り先コード</param>
    Private Sub FUNCTION_RET(Optional ByVal strRetSyori As String = Nothing)
        ' RET_SAVE shows only its update's errors, so any other error it raises from the menu ends
        ' here without a message.
        On Error GoTo PG_ERR
        Select Case strRetSyori
            Case "Delete"
                RET_DELETE()
            Case "Save"
                RET_SAVE()
            Case "Close"
                ' Close raises FormClosing, which runs RET_SAVE. Closing from the menu therefore
                ' asks to save first; a save refused by its checks keeps the form open.
                Me.Close() : If Not Visible Then MyBase.Dispose()
        End Select
        Exit Sub
PG_ERR:
    End Sub
    ''' <summary>ディグリッドからデータ削除時の処理</summary>
    Private Sub RET_DELETE()
        On Error GoTo ERROR_EXIT
        Dim CDGV As CS_DATAGRIDVIEW = CType(Me.Controls(SDGV), CS_DATAGRIDVIEW)

        If MsgBoxResult.Yes = basXML.PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function", "Item" & basXML.PF_XMLSTRING_INDEX("Delete"), "MsgBox" & basXML.PF_XMLSTRING_INDEX("Run"), _
                                                  Nothing, Nothing, Nothing, Nothing, Nothing, Nothing) Then
            ' With no whole row selected, the row holding the current cell is removed. Because
            ' the grid is bound to SCOBTABLE, the row is marked deleted and only leaves the
            ' database on the next Update.
            PS_GRID_DELETEROWS(CDGV)
        End If
        Exit Sub
ERROR_EXIT:
    End Sub
    ''' <summary>データをデータベースに保存</summary>
    ''' <returns>False when a check refuses the data or the update fails</returns>
    Private Function RET_SAVE() As Boolean
        ' Only a No answer stops the save; any other result goes on.
        If MsgBoxResult.No = basXML.PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function", "Item" & basXML.PF_XMLSTRING_INDEX("Save"), "MsgBox" & basXML.PF_XMLSTRING_INDEX("Run"), _
                                                 Nothing, Nothing, Nothing, Nothing, Nothing, Nothing) Then Return True
        ' EndEdit commits the cell being edited so its value is included in the checks below.
        CType(Me.Controls(SDGV), CS_DATAGRIDVIEW).EndEdit() : Dim CGDV As CS_DATAGRIDVIEW = CType(Me.Controls(SDGV), CS_DATAGRIDVIEW)

        ' Rows whose key (column 1) is blank are skipped, including the new row. On a keyed row,
        ' every column from 2 on must be filled. The first blank found stops the save, and the
        ' message names the row and the field's caption looked up by DataPropertyName.
        For ROW As Integer = 0 To CGDV.Rows.Count - 1 'Null値をチェック
            ' In Visual Basic, comparing a String with Nothing treats Nothing as "", so this is a
            ' non-empty test.
            If Nothing <> CGDV.Rows(ROW).Cells(1).FormattedValue.ToString Then
                For COL As Integer = 2 To CGDV.ColumnCount - 1
                    If Nothing = CGDV.Rows(ROW).Cells(COL).FormattedValue.ToString Then
                        Dim nMSGSTR As String = basXML.PF_GETXMLSELECTNODESINNERTEXT(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function", _
                                                                    "Item" & basXML.PF_XMLSTRING_INDEX("Save"), _
                                                                    "Item" & basXML.PF_XMLSTRING_INDEX(CGDV.Columns(COL).DataPropertyName.ToString), _
                                                                    Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                        Dim MSGITEM As basXML.PD_XML_MSGBOX_TYPE = basXML.PF_GETXMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function", _
                                                                                          "Item" & basXML.PF_XMLSTRING_INDEX("Save"), "MsgBox" & basXML.PF_XMLSTRING_INDEX("NullValue"), _
                                                                                          Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                        MsgBox(MSGITEM.sMSGTEXT.Replace("_LINE_", CStr(ROW + 1)).Replace("_ITEM_", nMSGSTR), MSGITEM.sMSGSTYLE, MSGITEM.sMSGTITLE)
                        Exit Function
                    End If
                Next
            End If
        Next : CGDV = Nothing

        With CType(Me.Controls(SDGV), CS_DATAGRIDVIEW)

            ' A keyed row must satisfy column 3 <= column 5 <= column 4. For example, 100/200/150
            ' passes. Column 3 = 300 with column 4 = 200 fails RuleOut1. Column 5 = 250 with
            ' 100/200 fails RuleOut2. The first loop has already rejected blanks in these columns,
            ' so CDbl never sees an empty string here.
            For ROW As Integer = 0 To .Rows.Count - 1 'Null値をチェック
                If Nothing <> .Rows(ROW).Cells(1).FormattedValue.ToString Then
                    For COL As Integer = 2 To .ColumnCount - 1
                        If CDbl(.Rows(ROW).Cells(3).FormattedValue.ToString) > CDbl(.Rows(ROW).Cells(4).FormattedValue.ToString) Then
                            Dim MSG As basXML.PD_XML_MSGBOX_TYPE = basXML.PF_GETXMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function", _
                                    "Item" & basXML.PF_XMLSTRING_INDEX("Save"), "MsgBox" & basXML.PF_XMLSTRING_INDEX("RuleOut1"), _
                                    Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                            MsgBox(MSG.sMSGTEXT.Replace("_LINE_", CStr(ROW + 1)), MSG.sMSGSTYLE, MSG.sMSGTITLE)
                            Exit Function
                        ElseIf CDbl(.Rows(ROW).Cells(3).FormattedValue.ToString) > CDbl(.Rows(ROW).Cells(5).FormattedValue.ToString) OrElse _
                                CDbl(.Rows(ROW).Cells(5).FormattedValue.ToString) > CDbl(.Rows(ROW).Cells(4).FormattedValue.ToString) Then
                            Dim MSG As basXML.PD_XML_MSGBOX_TYPE = basXML.PF_GETXMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function", _
                                    "Item" & basXML.PF_XMLSTRING_INDEX("Save"), "MsgBox" & basXML.PF_XMLSTRING_INDEX("RuleOut2"), _
                                    Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                            MsgBox(MSG.sMSGTEXT.Replace("_LINE_", CStr(ROW + 1)), MSG.sMSGSTYLE, MSG.sMSGTITLE)
                            Exit Function
                        End If
                    Next
                End If
            Next
        End With

        '空行の削除
        ' The current cell leaves the rows first: Mono keeps it on a row deleted below (the move at the save then fails),
        ' and refuses to leave a key cell left empty, whose "" it cannot store as a number. It goes to no row: Mono adds
        ' the new row as a row when it is entered (.NET adds none until typed into), as row 0 is when no range is kept.
        ' Its row is committed first: Mono's grid commits a row only when another row becomes current, which neither this
        ' nor the move to row 0 below does for row 0 (a range typed there was saved as NULLs, an edit of it dropped).
        With CType(Me.Controls(SDGV), CS_DATAGRIDVIEW) : .CancelEdit() : .BindingContext(.DataSource).EndCurrentEdit() : .CurrentCell = Nothing : End With
        For Each ROW As DataGridViewRow In CType(Me.Controls(SDGV), CS_DATAGRIDVIEW).Rows.Cast(Of DataGridViewRow).ToArray()
            ' Rows with a blank key are dropped before Update so they are never inserted. Removing
            ' the new row throws, and the Try ignores that. The row's DataRow is deleted (Mono's grid
            ' leaves it in the table when a bound row is removed), from a copy of the list of rows.
            If Nothing = ROW.Cells(1).FormattedValue.ToString Then
                Try
                    CType(ROW.DataBoundItem, DataRowView).Delete()
                Catch ex As Exception

                End Try
            End If
        Next
        '**************************************************
        'データベースに保存
        '**************************************************
        CType(Me.Controls(SDGV), CS_DATAGRIDVIEW).EndEdit()
        ' Row 0 always exists because AllowUserToAddRows keeps the new row. Moving the current
        ' cell pushes the edited row's values into SCOBTABLE before Update (not onto the new row, which Mono would add).
        If Not CType(Me.Controls(SDGV), CS_DATAGRIDVIEW).Rows(0).IsNewRow Then CType(Me.Controls(SDGV), CS_DATAGRIDVIEW).CurrentCell = CType(Me.Controls(SDGV), CS_DATAGRIDVIEW).Item(1, 0)
        Try
            ' OleDbCommandBuilder builds INSERT, UPDATE and DELETE from the adapter's SELECT. This
            ' needs that SELECT to return a primary or unique key. An Update failure is shown.
            Dim COB As New OleDbCommandBuilder(SADP)
            ' PS_GRID_USERADDEDROW binds the grid to a copy of the table: the copy is the one saved.
            SCOBTABLE = CType(Me.Controls(SDGV), CS_DATAGRIDVIEW).DataSource
            SADP.Update(SCOBTABLE) : COB.Dispose()
            Return True
        Catch ex As Exception
            MsgBox("更新エラー" + ex.Message)
        End Try
    End Function
    ''' <summary>数値項目以外はマスク</summary>
    ''' <param name="sender">呼出元</param>
    ''' <param name="e">KeyPressコントロール</param>
    Private Sub GridView_EditingControlShowing(ByVal sender As Object, ByVal e As DataGridViewEditingControlShowingEventArgs)
        '操作を行っているコントロールのTypeがDataGridViewTextBoxEditingControlならイベントハンドラを追加
        If TypeOf (e.Control) Is DataGridViewTextBoxEditingControl Then
            Dim DGV As DataGridView = CType(sender, DataGridView)
            Dim TEXTBOX As DataGridViewTextBoxEditingControl = CType(e.Control, DataGridViewTextBoxEditingControl)

            ' 2回目以降実行時の2回起動を回避
            RemoveHandler TEXTBOX.KeyPress, AddressOf DataGridViewTextBox_KeyPress

            ' セル位置で分岐
            Select Case DGV.CurrentCell.ColumnIndex
                ' Columns 1, 3, 4 and 5 accept digits only. The editing TextBox is reused across
                ' cells, so the RemoveHandler above is what leaves column 2 unfiltered.
                Case 1, 3 To 5      ' 数値フィールドに数値以外の入力を抑止
                    AddHandler TEXTBOX.KeyPress, AddressOf DataGridViewTextBox_KeyPress
                Case Else
                    '指定以外のセル
            End Select
        End If
    End Sub
    Private Sub DataGridViewTextBox_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
        ' Only 0-9 and Backspace pass, so signs and decimal points cannot be typed. The Delete key
        ' raises no KeyPress and still works.
        If (e.KeyChar < "0"c Or e.KeyChar > "9"c) AndAlso e.KeyChar <> ControlChars.Back Then e.Handled = True
    End Sub
    Private Sub GridView_CellEnter(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)
        If Not TypeOf sender Is DataGridView Then Exit Sub
        Dim DGV As DataGridView = CType(sender, DataGridView)

        Select Case e.ColumnIndex
            Case 2
            Case Else
                ' Column 2 keeps the current IME mode. All other columns switch the IME off so
                ' input arrives as half-width characters.
                DGV.ImeMode = ImeMode.Off : PS_CHANGEIMEMODE(DGV.Handle, DGV.ImeMode, True)
        End Select
        DGV = Nothing
    End Sub
    Private Sub GridView_CellValidating(ByVal sender As Object, ByVal e As DataGridViewCellValidatingEventArgs)
        If PF_GRID_REFUSEDAGAIN(sender, e) Then Exit Sub   ' Mono validates a refused cell again after its message (BasForm.MonoWorkarounds)
        Dim MSGITEM As basXML.PD_XML_MSGBOX_TYPE = Nothing
        ' The checks below run on every data row; the new row is skipped.
        Dim DGV As CS_DATAGRIDVIEW = CType(Me.Controls(SDGV), CS_DATAGRIDVIEW)
        '入力行の場合
        If DGV.CurrentRow.Index <> DGV.NewRowIndex Then
            'Primary KeyのColumn SKeyに対して行う
            If e.ColumnIndex = 1 Then
                'PrimaryKeyがNullの場合は、業務行がNullかどうかに分岐
                If Nothing = DGV.Rows(e.RowIndex).Cells(2).FormattedValue.ToString And Nothing = DGV.Rows(e.RowIndex).Cells(3).FormattedValue.ToString And _
                     Nothing = DGV.Rows(e.RowIndex).Cells(4).FormattedValue.ToString And Nothing = DGV.Rows(e.RowIndex).Cells(5).FormattedValue.ToString Then
                    '業務行がNullならPrimaryKeyはNullでも許可
                Else
                    ' e.FormattedValue is the value being committed; the cell itself still holds
                    ' the old value.
                    If Nothing = e.FormattedValue.ToString Then
                        '業務行が入力済みでPrimaryKeyがNullなら例外
                        basXML.PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "DataGridView", _
                        "Field" & basXML.PF_XMLSTRING_INDEX("1"), "MsgBox" & basXML.PF_XMLSTRING_INDEX("IDNoNull"), _
                        Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                        '値を再入力するようにフォーカスをセルに戻す
                        e.Cancel = True : Exit Sub
                    End If
                End If

                ' A blank key is accepted on a row with no other data. The save later drops such
                ' rows.
                If Nothing = e.FormattedValue.ToString Then Exit Sub

                Dim ROW As Integer
                ' The key must fit in Integer (at most 2147483647). A longer digit string is refused
                ' as an empty key is.
                Dim SKey As Integer
                If Not Integer.TryParse(e.FormattedValue.ToString, SKey) Then
                    basXML.PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "DataGridView", _
                    "Field" & basXML.PF_XMLSTRING_INDEX("1"), "MsgBox" & basXML.PF_XMLSTRING_INDEX("IDNoNull"), _
                    Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                    e.Cancel = True : Exit Sub
                End If
                'Primary Keyが入力されている場合 PrimaryKeyの重複をチェック
                For ROW = 0 To DGV.Rows.Count - 1 'ROW
                    If ROW <> e.RowIndex Then
                        'PrimaryKeyはNullは無視
                        If Nothing = DGV.Rows(ROW).Cells(1).FormattedValue.ToString Then Continue For
                        ' Other rows are compared by their stored Value, not by their formatted
                        ' text.
                        If SKey = CInt(DGV.Rows(ROW).Cells(1).Value) Then
                            'PrimaryKeyが重複しているなら例外
                            basXML.PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "DataGridView", _
                            "Field" & basXML.PF_XMLSTRING_INDEX("1"), "MsgBox" & basXML.PF_XMLSTRING_INDEX("Overlap"), _
                            Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                            '値を再入力するようにフォーカスをセルに戻す
                            e.Cancel = True : Exit Sub
                        End If
                    End If
                Next 'ROW
            ElseIf e.ColumnIndex = 3 Then
                If Nothing <> e.FormattedValue.ToString Then
                    If Nothing = DGV.Rows(e.RowIndex).Cells(4).FormattedValue.ToString Then
                        If Nothing = DGV.Rows(e.RowIndex).Cells(5).FormattedValue.ToString Then
                            ' When column 3 is entered and columns 4 and 5 are empty, column 5
                            ' defaults to the same value converted to narrow characters, e.g. "１２"
                            ' becomes "12". Column 4 must still be filled before saving.
                            DGV.Rows(e.RowIndex).Cells(5).Value = StrConv(e.FormattedValue.ToString, VbStrConv.Narrow)
                        End If
                    End If
                End If
            End If
        End If
        DGV = Nothing
    End Sub
    ''' <summary>フォームクロース時の処理</summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub FRMailNo_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        WindowState = FormWindowState.Normal

        'ファンクションメニュー項目を有効化
        For Each TSMITEM As ToolStripMenuItem In FMMain.FncMenu.Items
            ' The function menu belongs to FMMain, so its items are re-enabled here for the next
            ' screen.
            TSMITEM.Enabled = True
        Next : SADP.Dispose()
        PD_PRINTIMAGE_COPY = Nothing : PS_FORM_FUNCTIONSET()
        FMMenu.Show() : Exit Sub
    End Sub
    ''' <summary>フォームクロース前の処理</summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub FRMailNo_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Every close path runs the save prompt. A No answer closes without saving; a failed check
        ' or update cancels the close, so the changes can be mended.
        e.Cancel = Not RET_SAVE()
    End Sub
    Private Sub FRMailNo_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Name = "FRMailNo"
        Dim nXmlDataGridViewTextBoxColumn As DataGridViewTextBoxColumn = Nothing
        Dim nXmlDataGridViewCheckBoxColumn As DataGridViewCheckBoxColumn = Nothing
        Dim XmlELEMENT As System.Xml.XmlElement = Nothing
        Dim COMBWIDTH As Integer = 0
        Dim GRIDWIDTH As Integer = 0
        MdiParent = FMMain : Font = PD_FONT_POPUP
        Text = basXML.PF_GETXMLSTRING(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "Text", _
                                      Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
        '**************************************************
        'DataGridView設定開始
        '**************************************************
        Dim CDGV As New CS_DATAGRIDVIEW
        With CDGV
            .Dock = DockStyle.Fill
            ' The name must equal SDGV, because every later lookup uses Me.Controls(SDGV).
            .EditMode = DataGridViewEditMode.EditOnEnter : .Name = SDGV
            Me.Controls.Add(CDGV) : End With
        With CDGV
            .ScrollBars = ScrollBars.Both
            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing  ' ヘッダー大きさを変更できない
            ' The header height is 1.2 times the height of one character in the grid font.
            .ColumnHeadersHeight = CInt(PF_TEXTHEIGHT(.Font) * 1.2R)  ' ヘッダーの高さを調節
            .AllowUserToAddRows = True : .AllowUserToDeleteRows = True
            .AlternatingRowsDefaultCellStyle.BackColor = Color.LightGray
            .AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.None
            .RowHeadersWidth = PF_FORM_STRINGSIZE(Me, .Font, 4, Nothing).Width
            .EditMode = DataGridViewEditMode.EditOnEnter : .AllowDrop = False
            .MultiSelect = True : .SelectionMode = DataGridViewSelectionMode.RowHeaderSelect
            Dim XmlNODELIST As System.Xml.XmlNodeList = basXML.PF_GETXMLNODELIST(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "DataGridView", "Field", _
                                                                                 Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            Dim COLUMN As DataGridViewColumn
            ' Columns are added in XML Field order. The fixed indexes 1-5 used in the checks
            ' depend on that order.
            For I As Integer = 0 To XmlNODELIST.Count - 1
                XmlELEMENT = CType(XmlNODELIST(I), System.Xml.XmlElement)
                Select Case XmlELEMENT.GetAttribute("Style")
                    Case "TextBox"
                        nXmlDataGridViewTextBoxColumn = New DataGridViewTextBoxColumn
                        .Columns.Add(nXmlDataGridViewTextBoxColumn)
                    Case "CheckBox"
                        nXmlDataGridViewCheckBoxColumn = New DataGridViewCheckBoxColumn
                        .Columns.Add(nXmlDataGridViewCheckBoxColumn)
                End Select
                ' This assumes every Field has Style TextBox or CheckBox. Any other style adds no
                ' column, and .Columns(I) then points at the wrong column or is out of range.
                COLUMN = .Columns(I)
                COLUMN.SortMode = DataGridViewColumnSortMode.Programmatic
                For COL As Integer = 0 To XmlNODELIST(I).ChildNodes.Count - 1
                    Select Case XmlNODELIST(I).ChildNodes(COL).Name
                        Case "Digit"
                            COLUMN.Width = PF_FORM_STRINGSIZE(Me, CType(Me.Controls(SDGV), CS_DATAGRIDVIEW).Font, CInt(XmlNODELIST(I).ChildNodes(COL).InnerText), Nothing).Width
                            ' A Digit of 0 hides the column and leaves it out of the form width.
                            If CInt(XmlNODELIST(I).ChildNodes(COL).InnerText) = 0 Then
                                COLUMN.Visible = False
                            Else
                                COLUMN.Visible = True : GRIDWIDTH = GRIDWIDTH + COLUMN.Width
                            End If
                        Case "Name"
                            COLUMN.Name = XmlNODELIST(I).ChildNodes(COL).InnerText
                        Case "Text"
                            COLUMN.HeaderText = XmlNODELIST(I).ChildNodes(COL).InnerText
                        Case "Mapping"
                            COLUMN.DataPropertyName = XmlNODELIST(I).ChildNodes(COL).InnerText
                        Case "ToolTip"
                            COLUMN.ToolTipText = XmlNODELIST(I).ChildNodes(COL).InnerText
                        Case "Alignment"
                            Select Case XmlNODELIST(I).ChildNodes(COL).InnerText
                                Case "右"
                                    COLUMN.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                                Case "中"
                                    COLUMN.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                                Case Else
                                    COLUMN.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                            End Select
                    End Select
                Next
                COLUMN = Nothing
            Next : End With
        '**************************************************
        'GridView用データテーブルの設定
        '**************************************************
        SCOBTABLE = New DataTable
        '**************************************************
        'データセットの取得(SQL発行)
        '**************************************************
        PD_SQLWORK = "Select * From YMT_QNO Order By YMT_ID"
        ' The rows are ordered by YMT_ID. The command builder in RET_SAVE derives its commands
        ' from this SELECT.
        SADP = New OleDb.OleDbDataAdapter(PD_SQLWORK, PDCONNECTION_HOJYO)
        'データビューへセット
        SADP.Fill(SCOBTABLE) : With CType(Me.Controls(SDGV), CS_DATAGRIDVIEW)
            .DataSource = SCOBTABLE
            ' Mono's check box cell gives an unset (DBNull) value as "", which the save takes for a missing entry (.NET
            ' shows it unchecked): a new row takes No, the table's default.
            SCOBTABLE.Columns("LoopOK").DefaultValue = False
            'DAtaGridのEventを追加
            AddHandler .CellValidating, AddressOf GridView_CellValidating
            AddHandler .CellEnter, AddressOf GridView_CellEnter
            AddHandler .EditingControlShowing, AddressOf GridView_EditingControlShowing
            AddHandler .UserAddedRow, AddressOf PS_GRID_USERADDEDROW
            ' Form width = two row-header widths + visible column widths + one vertical scroll
            ' bar.
            Me.Width = (.RowHeadersWidth * 2) + GRIDWIDTH + SystemInformation.VerticalScrollBarWidth
        End With
        Me.Height = CInt(FMMain.ClientSize.Height * 0.7R) : Me.Location = New Point(0, 0)
        If Not PF_MENUSTRIPSET(PD_SYSTEM_SETTING.sRunMessageXML, Me.Name, "", FMMain.FncMenu, True) Then MsgBox("Function Set Err")
        '*****************************************************************************************************************
        'ファンクションメニュー項目にクリックイベントをセット
        '*****************************************************************************************************************
        With FMMain.FncMenu
            For MENU As Integer = 0 To .Items.Count - 1
                AddHandler .Items(MENU).Click, AddressOf FncMenu_Click
                For ITEM As Integer = 0 To CType(.Items(MENU), System.Windows.Forms.ToolStripMenuItem).DropDownItems.Count - 1
                    AddHandler CType(.Items(MENU), System.Windows.Forms.ToolStripMenuItem).DropDownItems(ITEM).Click, AddressOf FncMenu_Click
                Next
            Next : End With
        ' Editing starts in the current cell only when rows were loaded.
        If Not SCOBTABLE.Rows.Count = 0 Then CType(Me.Controls(SDGV), CS_DATAGRIDVIEW).BeginEdit(True)
        ' FMMenu is closed while this screen is open; FormClosed shows it again.
        FMMenu.Close() : FMMenu.Dispose()
    End Sub
End Class
