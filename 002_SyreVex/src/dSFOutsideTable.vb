''' <summary>
''' Lets the user edit a table of numbered entries, each pairing a number with a data name picked
''' from a list, plus field settings, and hands the edited table back through csOutTbl when the
''' dialog closes with OK. The load handler builds the grid, hint label and buttons at run time from
''' the message XML, binds a copy of csOutTbl and wires the grid events. Every handler then finds
''' the grid again by the name kept in S_DGVOUTSIDE. Entering the name column stores the current
''' name in S_DATANAME, so validation can detect a change and offer to clear that row's field and
''' SQL settings. OK checks the rows, reports whether anything changed and replaces csOutTbl with
''' the edited copy; Cancel leaves csOutTbl as it was.
''' </summary>
Public Class dSFOutsideTable

    ''' <summary>
    ''' Input and output of the dialog: the caller sets it before showing the form, the load handler
    ''' binds only a copy of it, and OK replaces it with the grid's edited table.
    ''' </summary>
    Public Property csOutTbl As DataTable = Nothing '汎用リレーションテーブル
    ''' <summary>
    ''' Written by dgvItem_CellEnter whenever the name column is entered, and compared by
    ''' GridView_CellValidating with the newly typed name.
    ''' </summary>
    Private S_DATANAME As String = Nothing '変更前のデータ名（リレーション変更の場合に使用）
    Private Const S_HINTTEXT As String = "lblHINT"
    Private Const S_SETTINGBUTTON As String = "btnSETTING"
    Private Const S_OKBUTTON As String = "btnOK"
    Private Const S_CANCELBUTTON As String = "btnCANCEL"
    Private Const S_ADDNEWBUTTON As String = "btnADDNEW"
    Private Const S_DELETEBUTTON As String = "btnDELETE"
    ''' <summary>
    ''' Empty until the load handler reads the grid name from the message XML; every handler after
    ''' that looks up the grid in Me.Controls by this name.
    ''' </summary>
    Private S_DGVOUTSIDE As String = ""
    Private S_OLE_ADAPTER_OUTSIDE As System.Data.OleDb.OleDbDataAdapter
    Private S_DATATABLE_OUTSIDE As System.Data.DataTable
    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub

    ''' <summary>
    ''' テーブルタブからEnterを押した場合の処理（次の項目へ）
    ''' </summary>
    ''' <param name="keyData"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.Security.Permissions.UIPermission(System.Security.Permissions.SecurityAction.Demand, Window:=System.Security.Permissions.UIPermissionWindow.AllWindows)> _
    Protected Overrides Function ProcessDialogKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean
        'SHIFTキーが押されているかどうか調べる
        If (keyData And Keys.KeyCode) = Keys.Enter AndAlso
            ((keyData And (Keys.Control Or Keys.Alt)) = 0) Then
            ' Enter without Ctrl or Alt moves focus the way Tab does: the argument is True,
            ' meaning forward, unless Shift is held, so Shift+Enter moves backward.
            Me.ProcessTabKey((keyData And Keys.Shift) <> Keys.Shift)
            ' Returning True consumes the key, so the base class never handles this Enter.
            Return True
        End If

        Return MyBase.ProcessDialogKey(keyData)
    End Function

    ''' <summary>
    ''' 入力された値が選択リストになかった場合の処理（追加する）
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub GridView_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs)
        ' Raised when a combo box column gets a value that is not among its items, for example a
        ' saved data name that is missing from the list file.
        Dim sValue As String = ""
        Dim dgv As DataGridView = sender
        Dim dgvcb As DataGridViewComboBoxColumn = TryCast(dgv.Columns(e.ColumnIndex), DataGridViewComboBoxColumn)
        If dgvcb IsNot Nothing Then
            sValue = dgv.Rows(e.RowIndex).Cells(e.ColumnIndex).Value.ToString
            ' Adds the missing value to the column's items and writes it back, so the cell keeps
            ' the value and shows it without raising the error again.
            dgvcb.Items.Add(sValue) 'ここでアイテムに追加します.
            dgv(e.ColumnIndex, e.RowIndex).Value = sValue
        End If
    End Sub


    ''' <summary>
    ''' OK処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub OK_Button_Click(sender As System.Object, e As System.EventArgs)
        Dim csGrid As CS_DATAGRIDVIEW = DirectCast(Me.Controls(S_DGVOUTSIDE), CS_DATAGRIDVIEW)
        Dim iRow As Integer = 0
        Dim iNewNum As Integer = 0
        Dim sMsg As String = ""
        Dim bTChange As Boolean = False
        Dim bSChange As Boolean = False
        Dim bAdd As Boolean = False
        Dim bDel As Boolean = False
        Dim csRow As DataGridViewRow
        ' Commits any cell still being edited, so the checks below see the value the user typed
        ' last.
        csGrid.EndEdit()
        If (csGrid.Rows.Count > 0) Then
            '行のチェック
            For iRow = 0 To csGrid.Rows.Count - 1
                csRow = csGrid.Rows(iRow)
                '同じ番号がないかチェック
                If (IsNumeric(csRow.Cells("OutsideNo").Value) = False OrElse iNewNum = CInt(csRow.Cells("OutsideNo").Value.ToString)) Then
                    PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Button",
                         "Item" & PF_XMLSTRING_INDEX("OK"), "MsgBox" & PF_XMLSTRING_INDEX("Exp_No"))
                    Exit Sub
                End If
                'データ名がnullかどうか
                If (csRow.Cells("OutsideName").Value.ToString = Nothing) Then
                    PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Button",
                         "Item[@Index='OK']", "MsgBox[@Index='Exp_Data']")
                    Exit Sub
                End If
                ' Keeps this row's number so the next row can be compared with it.
                iNewNum = csRow.Cells("OutsideNo").Value.ToString
                csRow = Nothing
            Next iRow
        End If
        ' Nothing is saved unless the user answers Yes to the run confirmation.
        If (MsgBoxResult.Yes = PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Button",
                             "Item" & PF_XMLSTRING_INDEX("OK"), "MsgBox" & PF_XMLSTRING_INDEX("Run"))) Then
            '変更の有無をチェック
            Dim csDt As DataTable = csGrid.DataSource
            For iRow = 0 To csOutTbl.Rows.Count - 1
                Try
                    ' Compares by position with the grid's bound table, whose row order is not
                    ' changed by sorting, and stops after its last row. Deleted rows shift the
                    ' positions and so count as changes. Any error on a row is ignored and the loop
                    ' moves on.
                    If (iRow >= csDt.Rows.Count) Then Exit For
                    If (csOutTbl.Rows(iRow)("OutsideNo").ToString <> csDt.Rows(iRow)("OutsideNo").ToString) Then
                        bTChange = True
                    End If
                    If (csOutTbl.Rows(iRow)("OutsideName").ToString <> csDt.Rows(iRow)("OutsideName").ToString) Then
                        bSChange = True
                    End If
                    If (csOutTbl.Rows(iRow)("OutsideFields").ToString <> csDt.Rows(iRow)("OutsideFields").ToString) Then
                        bSChange = True
                    End If
                Catch ex As Exception
                End Try
            Next iRow
            ' Row counts settle added or deleted rows: if csOutTbl had 3 rows and the grid's table
            ' has 4, bAdd is set. This works because the delete handler accepts its deletions,
            ' which removes those rows from the copy.
            bAdd = (csDt.Rows.Count > csOutTbl.Rows.Count)
            bDel = (csDt.Rows.Count < csOutTbl.Rows.Count)
            If (bTChange = True OrElse bSChange = True) OrElse
                 (bAdd = True OrElse bDel = True) Then
                ' Only tells the user that changes were found; the dialog closes with OK whether
                ' or not anything changed.
                PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Button",
                                 "Item" & PF_XMLSTRING_INDEX("OK"), "MsgBox" & PF_XMLSTRING_INDEX("Change"))
            End If
            ' The caller gets the grid's edited copy in place of the table it passed in.
            csOutTbl = csGrid.DataSource
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' 取消処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Cancel_Button_Click(sender As System.Object, e As System.EventArgs)
        ' Answering No keeps the dialog open. Otherwise it closes with Cancel, and csOutTbl is
        ' left as it was because the grid only ever edited a copy.
        If (MsgBoxResult.No = PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Button",
                             "Item" & PF_XMLSTRING_INDEX("Cancel"), "MsgBox" & PF_XMLSTRING_INDEX("Run"))) Then
            Exit Sub
        End If
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' 設定処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Setting_Button_Click(sender As System.Object, e As System.EventArgs)
        Dim csGrid As CS_DATAGRIDVIEW = DirectCast(Me.Controls(S_DGVOUTSIDE), CS_DATAGRIDVIEW)
        Dim csDia As dSFOutsideTableField
        Dim csDr As DataGridViewRow
        Dim sName As String = Nothing
        ' Works on the current row, and needs both its number and its name to be filled in.
        If (0 = csGrid.Rows.Count) Then Exit Sub
        csDr = csGrid.Rows(csGrid.CurrentRow.Index)
        sName = csDr.Cells("OutSideName").FormattedValue.ToString
        If (csDr.Cells("OutSideNo").FormattedValue.ToString = Nothing OrElse sName = Nothing) Then
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Button",
                             "Item" & PF_XMLSTRING_INDEX("Setting"), "MsgBox" & PF_XMLSTRING_INDEX("Exp"))
            Exit Sub
        End If
        ' The data name must match a file named after it with the .mdb extension in the data
        ' folder, for example a name X needs X.mdb there.
        If (PF_FILEEXISTS(PD_SYSTEM_SETTING.sDataFolder & sName & ".mdb") = False) Then
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Button",
                             "Item" & PF_XMLSTRING_INDEX("Setting"), "MsgBox" & PF_XMLSTRING_INDEX("Err"))
            Exit Sub
        End If
        csDr = Nothing
        csDia = New dSFOutsideTableField
        ' Hands the field dialog the database path and the grid itself.
        csDia.csMDBNAME = PD_SYSTEM_SETTING.sDataFolder & sName & ".mdb"
        csDia.csOwnGrid = csGrid
        If (DialogResult.OK = csDia.ShowDialog(Me)) Then

        End If
        ' The field dialog is disposed here whatever result it returned.
        csDia.Dispose()
    End Sub

    ''' <summary>
    ''' 新規明細作成処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub AddNew_Button_Click(sender As System.Object, e As System.EventArgs)
        Dim csGrid As CS_DATAGRIDVIEW = DirectCast(Me.Controls(S_DGVOUTSIDE), CS_DATAGRIDVIEW)
        If (MsgBoxResult.Yes = PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Button",
                             "Item" & PF_XMLSTRING_INDEX("AddNew"), "MsgBox" & PF_XMLSTRING_INDEX("Run"))) Then
            ' Next number is one above the largest numeric number shown: with 1, 3 and 7 the new
            ' row gets 8. With no rows, or no numeric ones, it gets 1. Non-numeric cells are
            ' skipped.
            Dim iSecNum As Integer = 0
            For iRow As Integer = 0 To csGrid.Rows.Count - 1
                If (IsNumeric(csGrid.Rows(iRow).Cells("OutsideNo").FormattedValue) = True) Then
                    If (iSecNum < CInt(csGrid.Rows(iRow).Cells("OutsideNo").FormattedValue)) Then
                        iSecNum = CInt(csGrid.Rows(iRow).Cells("OutsideNo").FormattedValue)
                    End If
                End If
            Next iRow
            Dim csDt As DataTable = csGrid.DataSource
            Dim csDr As DataRow = csDt.NewRow
            csDr("OutsideNo") = iSecNum + 1
            ' The row goes into the bound DataTable, not straight into the grid, because the grid
            ' is data-bound and its users cannot add rows.
            csDt.Rows.Add(csDr)
            csGrid.CurrentCell = csGrid.Rows(csGrid.Rows.Count - 1).Cells("OutsideNo")
            csGrid.EndEdit()
        End If
        ' Focus goes back to the grid whether or not the user confirmed.
        Me.ActiveControl = DirectCast(Me.Controls(S_DGVOUTSIDE), CS_DATAGRIDVIEW)
    End Sub

    ''' <summary>
    ''' 明細削除処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Delete_Button_Click(sender As System.Object, e As System.EventArgs)
        ' Any runtime error in this handler jumps to ERR_PROC, which shows the error text.
        On Error GoTo ERR_PROC
        Dim csGrid As CS_DATAGRIDVIEW = DirectCast(Me.Controls(S_DGVOUTSIDE), CS_DATAGRIDVIEW)
        ' Only whole selected rows count; a selected single cell does not make a row selected.
        If (0 = csGrid.SelectedRows.Count) Then
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Button",
                             "Item[@Index='Delete']", "MsgBox[@Index='Count0']")
            Exit Sub
        End If
        If (MsgBoxResult.Yes = PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Button",
                             "Item" & PF_XMLSTRING_INDEX("Delete"), "MsgBox" & PF_XMLSTRING_INDEX("Run"))) Then

            Dim csDt As DataTable = csGrid.DataSource
            For Each row As DataGridViewRow In csGrid.SelectedRows
                If row.IsNewRow Then
                Else
                    ' Deletes the DataRow behind each selected grid row; the empty new-row
                    ' placeholder has no data row and is skipped.
                    DirectCast(row.DataBoundItem, DataRowView).Row.Delete()
                End If
            Next
            ' Accepting changes removes the deleted rows from the copy for good, so Rows.Count
            ' drops and OK's count comparison sees the deletion.
            csDt.AcceptChanges()
            csGrid.EndEdit()
        End If
        Me.ActiveControl = DirectCast(Me.Controls(S_DGVOUTSIDE), CS_DATAGRIDVIEW)
        Exit Sub
ERR_PROC:
        MsgBox(Err.Description)
    End Sub

    ''' <summary>
    ''' フォームロード処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub dSFOutsideTable_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim iR As Integer = 0
        Dim iC As Integer = 0
        Me.Font = PD_FONT_POPUP
        Me.Text = PF_GETXMLSTRING(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Form", "Text")

        ' The grid is created here, not by the designer. Its name comes from the XML and its
        ' columns are added by PS_FORM_GRIDSET.
        Dim csGrid As CS_DATAGRIDVIEW = New CS_DATAGRIDVIEW
        With csGrid
            .Dock = DockStyle.Top
            .EditMode = DataGridViewEditMode.EditOnEnter
            .Font = Me.Font
            S_DGVOUTSIDE = PF_GETXMLSTRING(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "DataGridView", "Name")
            .Name = S_DGVOUTSIDE
            .RowHeadersWidth = PF_STRINGWIDTH(.Font, "", 3)
            ' Users cannot add or delete rows in the grid itself; the AddNew and Delete buttons
            ' are the only way.
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
        End With
        Me.Controls.Add(csGrid)
        PS_FORM_GRIDSET(csGrid, Me.Name, "", PD_SYSTEM_SETTING.sDspMessageXML)

        'データ名を変更する場合は、フィールドをクリア
        '（加えて、プロパティにデータ名を保持して変更時にはデータ選択エラーとする）
        Dim dgvcb As DataGridViewComboBoxColumn = csGrid.Columns.Item("OutsideName")
        ' The list file is read as Shift_JIS, one name per line, and sorted, so the drop-down is
        ' in alphabetical order.
        Dim csList() As String = System.IO.File.ReadAllLines(PD_SYSTEM_SETTING.sDataFolder & "_MaskList.Ap", System.Text.Encoding.GetEncoding("shift_jis"))
        Array.Sort(csList)
        For iI As Integer = 0 To csList.Length - 1
            ' Leaves out the name equal to PD_SYSTEM_SETTING.sMdbName, so that database cannot be
            ' picked as an outside table.
            If (csList(iI) = PD_SYSTEM_SETTING.sMdbName) Then Continue For
            dgvcb.Items.Add(csList(iI))
        Next
        dgvcb.FlatStyle = FlatStyle.Flat

        ' Handlers are attached once here, before any data is bound.
        With DirectCast(Me.Controls(S_DGVOUTSIDE), CS_DATAGRIDVIEW)
            AddHandler .CellEnter, AddressOf dgvItem_CellEnter
            AddHandler .CellToolTipTextNeeded, AddressOf dgvItem_CellToolTipTextNeeded
            AddHandler .CellValueChanged, AddressOf dgvItem_CellValueChanged
            AddHandler .CellValidating, AddressOf GridView_CellValidating
            AddHandler .EditingControlShowing, AddressOf dgvItem_EditingControlShowing
            AddHandler .KeyPress, AddressOf dgvItem_KeyPress
            AddHandler .DataError, AddressOf GridView_DataError
            .Sort(.Columns(0), System.ComponentModel.ListSortDirection.Ascending)
        End With

        'Add Hint Line
        Dim csLabel As Label = New Label
        csLabel.Name = S_HINTTEXT
        csLabel.Text = "    "
        csLabel.Left = 5
        ' The hint label sits just below the grid; dgvItem_CellEnter later finds it by S_HINTTEXT
        ' and shows the current column's hint in it.
        csLabel.Top = csGrid.Height + 5
        csLabel.AutoSize = True
        Me.Controls.Add(csLabel)

        'Add Button RowSetting
        Dim csButton As Button = New Button
        ' Each button takes its Text and ToolTip from child nodes of its XML item; any other child
        ' node is ignored.
        Dim csNode As Xml.XmlNode = PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Button", "Item[@Index='Setting']")
        csButton.AutoSize = True
        For iR = 0 To csNode.ChildNodes.Count - 1
            Select Case csNode.ChildNodes(iR).Name
                Case "Text"
                    csButton.Text = csNode.ChildNodes(iR).InnerText
                Case "ToolTip"
                    ToolTip1.SetToolTip(csButton, csNode.ChildNodes(iR).InnerText)
                Case Else
            End Select
        Next iR
        ' Buttons are laid out from the shared label position: Setting, AddNew and Delete from the
        ' left, OK and Cancel from the right edge of the client area.
        csButton.Left = (csButton.Width * 2) + 30
        csButton.Top = csLabel.Top + (csLabel.Height * 3)
        Me.Controls.Add(csButton)
        AddHandler csButton.Click, AddressOf Setting_Button_Click
        ' For these two menu codes the Setting, AddNew and Delete buttons are hidden, leaving only
        ' OK and Cancel.
        If (PD_SYORI.sMenuRet = "MS8101" OrElse PD_SYORI.sMenuRet = "MS8201") Then
            csButton.Visible = False
        End If

        'Add Button OK
        csButton = New Button
        csNode = PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Button", "Item[@Index='OK']")
        csButton.AutoSize = True
        For iR = 0 To csNode.ChildNodes.Count - 1
            Select Case csNode.ChildNodes(iR).Name
                Case "Text"
                    csButton.Text = csNode.ChildNodes(iR).InnerText
                Case "ToolTip"
                    ToolTip1.SetToolTip(csButton, csNode.ChildNodes(iR).InnerText)
                Case Else
            End Select
        Next iR
        csButton.Left = Me.ClientSize.Width - (csButton.Width * 2) - 30
        csButton.Top = csLabel.Top + (csLabel.Height * 3)
        Me.Controls.Add(csButton)
        AddHandler csButton.Click, AddressOf OK_Button_Click

        'Add Button Cancel
        csButton = New Button
        csNode = PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Button", "Item[@Index='Cancel']")
        csButton.AutoSize = True
        For iR = 0 To csNode.ChildNodes.Count - 1
            Select Case csNode.ChildNodes(iR).Name
                Case "Text"
                    csButton.Text = csNode.ChildNodes(iR).InnerText
                Case "ToolTip"
                    ToolTip1.SetToolTip(csButton, csNode.ChildNodes(iR).InnerText)
                Case Else
            End Select
        Next iR
        csButton.Left = Me.ClientSize.Width - (csButton.Width * 1) - 20
        csButton.Top = csLabel.Top + (csLabel.Height * 3)
        Me.Controls.Add(csButton)
        AddHandler csButton.Click, AddressOf Cancel_Button_Click

        'Add Button AddNew
        csButton = New Button
        csNode = PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Button", "Item[@Index='AddNew']")
        csButton.AutoSize = True
        For iR = 0 To csNode.ChildNodes.Count - 1
            Select Case csNode.ChildNodes(iR).Name
                Case "Text"
                    csButton.Text = csNode.ChildNodes(iR).InnerText
                Case "ToolTip"
                    ToolTip1.SetToolTip(csButton, csNode.ChildNodes(iR).InnerText)
                Case Else
            End Select
        Next iR
        csButton.Left = 10
        csButton.Top = csLabel.Top + (csLabel.Height * 3)
        Me.Controls.Add(csButton)
        AddHandler csButton.Click, AddressOf AddNew_Button_Click
        If (PD_SYORI.sMenuRet = "MS8101" OrElse PD_SYORI.sMenuRet = "MS8201") Then
            csButton.Visible = False
        End If

        'Add Button Delete
        csButton = New Button
        csNode = PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Button", "Item[@Index='Delete']")
        csButton.AutoSize = True
        For iR = 0 To csNode.ChildNodes.Count - 1
            Select Case csNode.ChildNodes(iR).Name
                Case "Text"
                    csButton.Text = csNode.ChildNodes(iR).InnerText
                Case "ToolTip"
                    ToolTip1.SetToolTip(csButton, csNode.ChildNodes(iR).InnerText)
                Case Else
            End Select
        Next iR
        csButton.Left = csButton.Width + 20
        csButton.Top = csLabel.Top + (csLabel.Height * 3)
        Me.Controls.Add(csButton)
        AddHandler csButton.Click, AddressOf Delete_Button_Click
        If (PD_SYORI.sMenuRet = "MS8101" OrElse PD_SYORI.sMenuRet = "MS8201") Then
            csButton.Visible = False
        End If

        ' Form height follows the last button added, Delete, plus a fixed margin.
        Me.Height = csButton.Top + csButton.Height + 50
        ' Binds a copy rather than csOutTbl itself, so edits, additions and deletions stay local
        ' until OK. This runs after the columns, handlers and buttons exist, and the bound rows
        ' are then sorted on column 0.
        csGrid.DataSource = csOutTbl.Copy
        csGrid.Sort(csGrid.Columns(0), System.ComponentModel.ListSortDirection.Ascending)
    End Sub

    ''' <summary>
    ''' フォーカスが明細に移った場合の処理（ヒント及びフォーマットの表示）
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub dgvItem_CellEnter(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)
        Dim csGrid As CS_DATAGRIDVIEW = DirectCast(Me.Controls(S_DGVOUTSIDE), CS_DATAGRIDVIEW)
        Dim iColumnIndex As Integer = DirectCast(sender, CS_DATAGRIDVIEW).CurrentCell.ColumnIndex
        Dim csControl As Control
        Dim csNode As Xml.XmlNode
        ' Shows the hint text of the column just entered in the label under the grid.
        DirectCast(Me.Controls(S_HINTTEXT), Label).Text = DirectCast(Me.Controls(S_DGVOUTSIDE), CS_DATAGRIDVIEW).Columns(iColumnIndex).ToolTipText.ToString
        csControl = DirectCast(Me.Controls(S_DGVOUTSIDE), CS_DATAGRIDVIEW)
        ' Sets the IME mode from the column's Input entry in the XML, matched by column index.
        PS_IMEMODE(csControl, PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage",
                  Me.Name, "DataGridView", "Field" & PF_XMLSTRING_INDEX(iColumnIndex.ToString), "Input").InnerText)
        csNode = PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage",
                  Me.Name, "DataGridView", "Field" & PF_XMLSTRING_INDEX(iColumnIndex.ToString), "Type")
        ' Stores the column's input type in the shared global PD_INPUT_TYPE.
        PD_INPUT_TYPE = csNode.InnerText
        Dim csGridView As CS_DATAGRIDVIEW = DirectCast(sender, CS_DATAGRIDVIEW)
        If (csGridView.Columns(e.ColumnIndex).Name.ToString = "OutsideName") Then
            ' Records the name as it was on entering the cell, before any edit, so
            ' GridView_CellValidating can tell whether it changed.
            S_DATANAME = csGridView.Rows(e.RowIndex).Cells(e.ColumnIndex).Value.ToString()
        End If
    End Sub

    ''' <summary>
    ''' マウスを当てた場合のステータスヘルプ(ToolTip)の表示
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub dgvItem_CellToolTipTextNeeded(ByVal sender As Object, ByVal e As DataGridViewCellToolTipTextNeededEventArgs)
        Try
            ' Header cells have a negative row or column index and get no tooltip. A missing XML
            ' entry raises an error, which is caught so the tooltip simply stays empty.
            If (e.RowIndex < 0) Then Exit Sub
            If (e.ColumnIndex < 0) Then Exit Sub
            e.ToolTipText = PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage",
             Me.Name, "DataGridView", "Field" & PF_XMLSTRING_INDEX(e.ColumnIndex.ToString), "ToolTip").InnerText
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' データ名が変更された場合の確認処理（フィールド設定をクリアする）
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub GridView_CellValidating(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs)
        Dim csGrid As CS_DATAGRIDVIEW = sender
        ' Only the name column is checked, and only when the new text differs from the name
        ' recorded on entry.
        If (csGrid.Columns(e.ColumnIndex).Name.ToString <> "OutsideName") Then Exit Sub
        If (e.FormattedValue.ToString = S_DATANAME) Then Exit Sub
        ' A row with no field settings has nothing to lose, so the change is accepted without
        ' asking.
        If (csGrid.Rows(e.RowIndex).Cells("OutsideFields").Value.ToString = Nothing) Then Exit Sub
        If (MsgBoxResult.No = PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "DataGridView",
            "Field" & PF_XMLSTRING_INDEX("1"), "MsgBox" & PF_XMLSTRING_INDEX("Change"))) Then
            ' Refusing the change cancels validation and puts the old name back into the editor,
            ' so focus stays on the cell.
            e.Cancel = True
            csGrid.EditingControl.Text = S_DATANAME
        Else
            ' Accepting the new name clears the row's field and SQL settings.
            csGrid.Rows(e.RowIndex).Cells("OutsideFields").Value = DBNull.Value
            csGrid.Rows(e.RowIndex).Cells("OutsideSQL").Value = DBNull.Value
        End If

    End Sub

    ''' <summary>
    ''' 値が変わった場合に行が移動するのでフォーカスを行移動に伴い移す。
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub dgvItem_CellValueChanged(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)
        ' Only edits in column 0 re-sort the grid, so rows are kept in order of that column.
        If e.ColumnIndex <> 0 Then Exit Sub
        Dim csGrid As CS_DATAGRIDVIEW = DirectCast(Me.Controls(S_DGVOUTSIDE), CS_DATAGRIDVIEW)
        csGrid.Sort(csGrid.Columns(0), System.ComponentModel.ListSortDirection.Ascending)
    End Sub


    ''' <summary>
    ''' 文字列カラムの場合に全選択させてキー入力を許可した時にキーイベントを捕まえる。
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub dgvItem_EditingControlShowing(ByVal sender As Object, ByVal e As DataGridViewEditingControlShowingEventArgs)
        If TypeOf e.Control Is DataGridViewTextBoxEditingControl Then
            Dim iC As CS_DATAGRIDVIEW = DirectCast(sender, CS_DATAGRIDVIEW)
            Dim iT As DataGridViewTextBoxEditingControl = DirectCast(e.Control, DataGridViewTextBoxEditingControl)
            ' Detaching before attaching keeps exactly one handler on the editing control, which
            ' the grid reuses between cells.
            RemoveHandler iT.KeyPress, AddressOf dgvItem_KeyPress
            AddHandler iT.KeyPress, AddressOf dgvItem_KeyPress
        End If
    End Sub

    ''' <summary>
    ''' コンボボックスで選択された場合の処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub dataGridViewComboBox_SelectedIndexChanged(ByVal sender As Object,
                                                  ByVal e As System.EventArgs)

        Dim comboBox As System.Windows.Forms.DataGridViewComboBoxEditingControl =
            CType(sender, DataGridViewComboBoxEditingControl)

        ' Writes the selected item to the console and changes nothing.
        System.Console.WriteLine(comboBox.SelectedItem)

    End Sub

    Private Sub dgvItem_KeyPress(sender As Object, e As KeyPressEventArgs)
        ' PF_KEYPRESS decides from the typed character whether the key is swallowed; True blocks
        ' it.
        e.Handled = PF_KEYPRESS(1, e.KeyChar)
    End Sub
End Class
