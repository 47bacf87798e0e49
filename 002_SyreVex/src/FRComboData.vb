' Edits the entries of one drop-down list, which are the SHFDropList rows whose ListNo equals
' CustomListNo, in a grid whose columns are built from XML field definitions. Load creates the
' grid, fills SCOBTABLE through the adapter held in PDADAPTER_HOJYO, and attaches a command
' builder so that Update can write changes back. Clicks on the main form's function menu reach
' FncMenu_Click, and FUNCTION_RET dispatches them by the item's Tag to new-row, delete, save,
' sort, close, import and export handlers. Closing the form re-reads the database and saves if the
' grid differs from it. FormClosed then disposes the data objects and hands control back to
' CustomOwnerForm.
Option Strict Off
Option Explicit On
Imports System.Xml
Imports System.Data.OleDb

Public Class FRComboData
    ''' <summary>
    ''' Name given to the grid in Load. Every handler finds the grid through Me.Controls(SDGV), so
    ''' the grid can only be reached once Load has added it.
    ''' </summary>
    Const SDGV As String = "gridComboData"
    ''' <summary>
    ''' Must be set before the form loads, because Load puts it into the SELECT filter. It also
    ''' fills new rows, the title, and the export and import settings.
    ''' </summary>
    Public Property CustomListNo As Integer
    Public Property CustomListName As String
    ''' <summary>
    ''' FormClosed restores this form's window and re-enables it.
    ''' </summary>
    Public Property CustomOwnerForm As Form

    ''' <summary>
    ''' Table bound to the grid. Load and RET_SORT fill it from the database, and RET_SAVE and
    ''' RET_SORT reassign it from the grid's DataSource before calling Update.
    ''' </summary>
    Dim SCOBTABLE As DataTable
    ''' <summary>
    ''' Supplies the insert, update and delete commands to the adapter it was built on. RET_SORT
    ''' builds a new one whenever it replaces the adapter.
    ''' </summary>
    Dim SCOMDBLD As OleDb.OleDbCommandBuilder

    Dim sMsg As PD_XML_MSGBOX_TYPE

    ''' <summary>
    ''' DataGridView reuses one editing control across cells. The KeyPress handler is therefore
    ''' removed first, so it is never attached twice, and it is re-added only for column 3. Editing
    ''' a cell in column 1, for example, leaves the control with no filter.
    ''' </summary>
    Private Sub GridView_EditingControlShowing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs)

        '実行する動作が、テキストボックス列に対するものでなければ、終了
        If TypeOf e.Control Is DataGridViewTextBoxEditingControl = False Then Exit Sub

        Dim myView As DataGridView = DirectCast(sender, DataGridView)
        Dim myEdit As DataGridViewTextBoxEditingControl = DirectCast(e.Control, DataGridViewTextBoxEditingControl)

        'KeyPressイベントハンドラを削除してから、追加する
        RemoveHandler myEdit.KeyPress, AddressOf GridViewTextBox_KeyPress

        If myView.CurrentCell.OwningColumn.Index = 3 Then
            AddHandler myEdit.KeyPress, AddressOf GridViewTextBox_KeyPress

        End If

    End Sub

    ''' <summary>
    ''' Marking the event handled drops the character, so only digits, the minus sign and Backspace
    ''' reach the cell text.
    ''' </summary>
    Private Sub GridViewTextBox_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
        '押されたキーが 0～9とマイナス、バックスペース以外の時は、イベントをキャンセルする

        Select Case e.KeyChar
            '-----------------------------------------------------------------
            '化学物質規制管理システム追加部分 ＜ST＞
            Case "0"c To "9"c, "-"c   '半角の数値
                '化学物質規制管理システム追加部分 ＜ED＞
                '-----------------------------------------------------------------
            Case ControlChars.Back
                '押されたキーが "Backspace"キーの時
            Case Else
                'それ以外の時はイベントをキャンセルする。
                e.Handled = True
        End Select

    End Sub

    ''' <summary>
    ''' The clicked item's Tag carries the command name. Option Strict Off lets the Object Tag pass
    ''' as the String parameter.
    ''' </summary>
    Private Sub FncMenu_Click(ByVal Sender As Object, ByVal e As System.EventArgs)
        FUNCTION_RET(DirectCast(Sender, ToolStripMenuItem).Tag)
    End Sub

    ''' <summary>
    ''' A Tag that matches no case does nothing. Any run-time error in the chosen handler jumps to
    ''' the empty label, so the call ends without a message.
    ''' </summary>
    Private Sub FUNCTION_RET(Optional ByVal strRetSyori As String = Nothing)
        On Error GoTo ERR_FUNCTIONRET

        Select Case strRetSyori
            Case "NewRecord"
                RET_NEWRECORD()

            Case "Delete"
                RET_DELETE()

            Case "Save"
                RET_SAVE()

            Case "Sort"
                RET_SORT()

            Case "Close"
                ' Close raises FormClosing, which may save, and then FormClosed, before the form
                ' is disposed.
                Me.Close()
                Me.Dispose()

            Case "DataInput"
                RET_DATAIN()

            Case "DataOutput"
                RET_DATAOUT()

        End Select

        Exit Sub

ERR_FUNCTIONRET:

    End Sub

    ''' <summary>
    ''' With AllowUserToAddRows on, the last grid row is the blank new row, so this puts the cursor
    ''' in its column 3 ready for input. If the grid has no rows at all, the index is -1 and the
    ''' error message is shown instead.
    ''' </summary>
    Private Sub RET_NEWRECORD()
        Try
            Dim cdgvs = DirectCast(Me.Controls(SDGV), CS_DATAGRIDVIEW)

            With cdgvs
                Dim lastRow = .Rows.Count - 1
                .CurrentCell = cdgvs.Rows(lastRow).Cells(3)
            End With

        Catch ex As Exception
            MsgBox(Me.Name & ":F1(新規行)" & vbCrLf &
                       ex.Message.ToString, vbOKOnly, PD_APPTITLE) '障害コード出力10.23
        End Try

    End Sub

    ''' <summary>
    ''' The confirmation comes first. Nothing here writes to the database; the change is stored only
    ''' by RET_SAVE, RET_SORT or the check in FormClosing.
    ''' </summary>
    Private Sub RET_DELETE()

        Dim cdgvs = DirectCast(Me.Controls(SDGV), CS_DATAGRIDVIEW)

        If MsgBoxResult.No = PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function", "Item" & PF_XMLSTRING_INDEX("Delete"), "MsgBox" & PF_XMLSTRING_INDEX("Run"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing) Then Exit Sub

        Try
            ' With RowHeaderSelect, a cell selection leaves SelectedRows empty, so the current row
            ' is deleted instead.
            PS_GRID_DELETEROWS(cdgvs)  '1行だけの選択解除に対応
        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Exports the grid's bound table through the dRProgres dialog. A file that is being replaced
    ''' is kept aside until the export either completes or is abandoned.
    ''' </summary>
    Private Sub RET_DATAOUT()
        Dim cdgvs = DirectCast(Me.Controls(SDGV), CS_DATAGRIDVIEW)

        If cdgvs.Rows.Count = 0 Then
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function", "Item" & PF_XMLSTRING_INDEX("Other"), "DropDownItem" & PF_XMLSTRING_INDEX("DataOutput"), "MsgBox" & PF_XMLSTRING_INDEX("DataNothing"), Nothing, Nothing, Nothing, Nothing, Nothing)
            Exit Sub
        End If
        ' Commits the cell being edited so the exported table includes it.
        cdgvs.EndEdit()

        cdgvs = Nothing

        Dim WKExists As Boolean = False
        Dim WKSaveFileName As String = ""

        If MsgBoxResult.No = PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function", "Item" & PF_XMLSTRING_INDEX("Other"), "DropDownItem" & PF_XMLSTRING_INDEX("DataOutput"), "MsgBox" & PF_XMLSTRING_INDEX("Run"), Nothing, Nothing, Nothing, Nothing, Nothing) Then Exit Sub

        Dim dialog As New SaveFileDialog()
        dialog.Filter = "ﾃｷｽﾄFile(*.csv)|*.csv|ﾃｷｽﾄFile(*.txt)|*.txt|ExcelFile(*.xls/*.xlsx)|*.xls;*.xlsx"
        ' The built-in overwrite prompt is off because the code asks its own FileUpdateCheck
        ' question below.
        dialog.OverwritePrompt = False

        Dim sRet As DialogResult = dialog.ShowDialog(Me)

        If sRet = Windows.Forms.DialogResult.OK Then
            WKSaveFileName = dialog.FileName

            If PF_FILEEXISTS(WKSaveFileName) Then
                WKExists = True

                If MsgBoxResult.No = PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function", "Item" & PF_XMLSTRING_INDEX("Other"), "DropDownItem" & PF_XMLSTRING_INDEX("DataOutput"), "MsgBox" & PF_XMLSTRING_INDEX("FileUpdateCheck"), Nothing, Nothing, Nothing, Nothing, Nothing) Then Exit Sub

                Try
                    ' The existing file is moved to the work folder as ___temp, after any earlier
                    ' ___temp is removed. This lets a cancelled export put the original back.
                    System.IO.File.Delete(PD_SYSTEM_SETTING.sWorkFolder & "___temp")
                    System.IO.File.Move(WKSaveFileName, PD_SYSTEM_SETTING.sWorkFolder & "___temp")

                Catch ex As Exception
                    MsgBox(Err.Description, vbOKOnly, "Text データ出力エラー")
                    Exit Sub
                End Try

            End If

            ' The progress dialog performs the export itself. Its result is read from CustomSet
            ' after ShowDialog returns.
            Dim dr As dRProgres = New dRProgres
            dr.CustomSetFileName = dialog.FileName
            ' Sheet name, list number and title are the open list's (an empty list's first grid row is the new row).
            dr.CustomSetSheetName = CustomListName        'Excel－シート名追加
            dr.CustomOwnerForm = Me
            dr.CustomMenuRet = PD_SYORI.sMenuRet
            dr.CustomBunruiNo = CustomListNo
            dr.CustomBunruiTitle = CustomListName
            dr.CustomDatatable = DirectCast(Me.Controls(SDGV), CS_DATAGRIDVIEW).DataSource
            dr.CS_DGV = DirectCast(Me.Controls(SDGV), CS_DATAGRIDVIEW) 'doubleBuffer 高速化

            ' The format is picked from the last three characters, and the comparison is
            ' case-sensitive. "csv" gives type 0 and "txt" gives type 1; any other ending, such as
            ' xls, lsx from xlsx, or an upper-case CSV, gives Excel type 2.
            Select Case Strings.Right(dialog.FileName, 3)
                Case "csv"
                    dr.CustomSetFileType = 0
                    dr.CustomSyori = "TextOutput"

                Case "txt"
                    dr.CustomSetFileType = 1
                    dr.CustomSyori = "TextOutput"

                Case Else
                    dr.CustomSetFileType = 2
                    dr.CustomSyori = "ExcelOutput"

            End Select

            dr.ShowDialog(Me)

            ' Any result other than Complete is handled as a cancel.
            Select Case dr.CustomSet
                Case clsdRProgres.CustomSet.Complete
                    System.IO.File.Delete(PD_SYSTEM_SETTING.sWorkFolder & "___temp")
                    PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function", "Item" & PF_XMLSTRING_INDEX("Other"), "DropDownItem" & PF_XMLSTRING_INDEX("DataOutput"), "MsgBox" & PF_XMLSTRING_INDEX("Complet"), Nothing, Nothing, Nothing, Nothing, Nothing)

                Case Else    'キャンセル
                    ' On cancel, the partly written file is deleted. When a file was replaced, the
                    ' saved ___temp copy is moved back under the chosen name.
                    If WKExists = True Then
                        Try
                            System.IO.File.Delete(WKSaveFileName)
                            System.IO.File.Move(PD_SYSTEM_SETTING.sWorkFolder & "___temp", WKSaveFileName)

                        Catch ex As Exception
                            MsgBox(Err.Description, vbOKOnly, Nothing)
                        End Try

                    Else
                        System.IO.File.Delete(WKSaveFileName)

                    End If

                    PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function", "Item" & PF_XMLSTRING_INDEX("Other"), "DropDownItem" & PF_XMLSTRING_INDEX("DataOutput"), "MsgBox" & PF_XMLSTRING_INDEX("Cancel"), Nothing, Nothing, Nothing, Nothing, Nothing)

            End Select

        End If

    End Sub

    ''' <summary>
    ''' Imports a file into the grid's bound table through dRProgres, using the same
    ''' extension-to-type rules as RET_DATAOUT. Nothing is written to the database until a save.
    ''' </summary>
    Private Sub RET_DATAIN()
        If MsgBoxResult.No = PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function", "Item" & PF_XMLSTRING_INDEX("Other"), "DropDownItem" & PF_XMLSTRING_INDEX("DataInput"), "MsgBox" & PF_XMLSTRING_INDEX("Run"), Nothing, Nothing, Nothing, Nothing, Nothing) Then Exit Sub

        Dim dialog As New OpenFileDialog()
        dialog.Filter = "ﾃｷｽﾄFile(*.csv)|*.csv|ﾃｷｽﾄFile(*.txt)|*.txt|ExcelFile(*.xls/*.xlsx)|*.xls;*.xlsx"

        Dim sRet As DialogResult = dialog.ShowDialog(Me)

        If sRet = Windows.Forms.DialogResult.OK Then
            Dim dr As dRProgres = New dRProgres
            dr.CustomSetFileName = dialog.FileName
            dr.CustomSetSheetName = CustomListName        'Excel－シート名追加
            dr.CustomOwnerForm = Me
            dr.CustomMenuRet = PD_SYORI.sMenuRet
            dr.CustomBunruiNo = CustomListNo
            dr.CustomBunruiTitle = CustomListName
            ' Import writes straight into the bound table, so the grid shows the rows after
            ' Refresh without a reload (PS_GRID_USERADDEDROW binds the grid to a copy of SCOBTABLE).
            dr.CustomDatatable = DirectCast(Me.Controls(SDGV), CS_DATAGRIDVIEW).DataSource

            ' The comparison is case-sensitive, so an upper-case extension such as CSV selects
            ' Excel input.
            Select Case Strings.Right(dialog.FileName, 3)
                Case "csv"
                    dr.CustomSetFileType = 0
                    dr.CustomSyori = "TextInput"

                Case "txt"
                    dr.CustomSetFileType = 1
                    dr.CustomSyori = "TextInput"

                Case Else
                    dr.CustomSetFileType = 2
                    dr.CustomSyori = "ExcelInput"

            End Select

            dr.ShowDialog(Me)

            Select Case dr.CustomSet
                Case clsdRProgres.CustomSet.Complete
                    PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function", "Item" & PF_XMLSTRING_INDEX("Other"), "DropDownItem" & PF_XMLSTRING_INDEX("DataInput"), "MsgBox" & PF_XMLSTRING_INDEX("Complet"), Nothing, Nothing, Nothing, Nothing, Nothing)

                Case Else    'キャンセル
                    PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function", "Item" & PF_XMLSTRING_INDEX("Other"), "DropDownItem" & PF_XMLSTRING_INDEX("DataInput"), "MsgBox" & PF_XMLSTRING_INDEX("Cancel"), Nothing, Nothing, Nothing, Nothing, Nothing)

            End Select

            '再表示
            DirectCast(Me.Controls(SDGV), CS_DATAGRIDVIEW).Refresh()

        End If

    End Sub


    ''' <summary>
    ''' Pushes the grid's added, changed and deleted rows to the database. When called from
    ''' FormClosing, answering No closes the form without saving.
    ''' </summary>
    Private Sub RET_SAVE()
        If MsgBoxResult.No = PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function", "Item" & PF_XMLSTRING_INDEX("Save"), "MsgBox" & PF_XMLSTRING_INDEX("Run"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing) Then Exit Sub

        Dim cdgvs = DirectCast(Me.Controls(SDGV), CS_DATAGRIDVIEW)
        ' EndEdit commits the open cell. SCOBTABLE is then taken from the grid, so Update writes
        ' the table the grid actually shows.
        cdgvs.EndEdit() : PS_GRID_DROPBLANK(cdgvs) : SCOBTABLE = cdgvs.DataSource
        ' Moving the current cell to row 0 takes the grid out of the row being edited, so that
        ' row's values reach the bound table.
        cdgvs.CurrentCell = cdgvs(3, 0)

        With DirectCast(Me.Controls(SDGV), CS_DATAGRIDVIEW)
            ' The current row is now 0. The guard skips the extra row EndEdit when the table is
            ' empty, in which case row 0 is the grid's new row.
            If .CurrentRow.Index < SCOBTABLE.Rows.Count Then SCOBTABLE.Rows(.CurrentRow.Index).EndEdit()
        End With

        ' Update runs the command builder's commands for each added, modified or deleted row. Its
        ' return value is not checked, and an error is not caught here.
        PDADAPTER_HOJYO.Update(SCOBTABLE)

    End Sub

    ''' <summary>
    ''' Saves exactly as RET_SAVE does. It then re-reads the list so the database's Order By DropNo,
    ''' ID fixes the row order, and rebinds the grid.
    ''' </summary>
    Private Sub RET_SORT()
        If MsgBoxResult.No = PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function", "Item" & PF_XMLSTRING_INDEX("Sort"), "MsgBox" & PF_XMLSTRING_INDEX("Run"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing) Then Exit Sub

        Dim cdgvs = DirectCast(Me.Controls(SDGV), CS_DATAGRIDVIEW)
        cdgvs.EndEdit() : PS_GRID_DROPBLANK(cdgvs) : SCOBTABLE = cdgvs.DataSource
        cdgvs.CurrentCell = cdgvs(3, 0)

        With DirectCast(Me.Controls(SDGV), CS_DATAGRIDVIEW)
            If .CurrentRow.Index < SCOBTABLE.Rows.Count Then SCOBTABLE.Rows(.CurrentRow.Index).EndEdit()
        End With

        PDADAPTER_HOJYO.Update(SCOBTABLE)

        'データの再取得。
        SCOBTABLE = New DataTable
        ' For list 5, for example, the query reads "Where ListNo = 5 And ...". Rows whose DropNo
        ' equals -999999999 are left out, and rows with a null DropNo are kept.
        PD_SQLWORK = "Select * From SHFDropList Where ListNo = " & CustomListNo & " And (DropNo Is Null Or Not -999999999 = DropNo) Order By DropNo,ID"
        ' A new adapter has no insert, update or delete commands, so a new command builder is
        ' attached to it straight after the Fill.
        PDADAPTER_HOJYO = New OleDbDataAdapter(PD_SQLWORK, PDCONNECTION_HOJYO)
        PDADAPTER_HOJYO.Fill(SCOBTABLE)
        SCOMDBLD = New OleDb.OleDbCommandBuilder(PDADAPTER_HOJYO)

        With DirectCast(Me.Controls(SDGV), CS_DATAGRIDVIEW)
            .DataSource = SCOBTABLE
        End With

    End Sub

    ''' <summary>
    ''' New rows are stamped with this list's number and name so they are read back by the ListNo
    ''' filter. This needs grid columns named ListNo and ListNam from the XML Name nodes.
    ''' </summary>
    Private Sub GridView_DefaultValuesNeeded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowEventArgs)
        e.Row.Cells("ListNo").Value = CustomListNo
        e.Row.Cells("ListNam").Value = CustomListName

    End Sub

    Private Sub FRComboData_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Me.WindowState = FormWindowState.Normal
        SCOBTABLE.Dispose()
        SCOMDBLD.Dispose()
        ' PDADAPTER_HOJYO is not a member of this class, yet it is disposed here. The next Load or
        ' RET_SORT creates a new one.
        PDADAPTER_HOJYO.Dispose()

        '親画面
        PS_MDINORMAL(Me.CustomOwnerForm)   ' Mono leaves it minimised otherwise (BasForm.MonoWorkarounds)
        Me.CustomOwnerForm.Enabled = True

    End Sub

    ''' <summary>
    ''' Detects unsaved work by comparing the grid with a fresh read of the same query, then calls
    ''' RET_SAVE when they differ. e.Cancel is never set, so the form closes whether or not the user
    ''' agrees to save.
    ''' </summary>
    Private Sub FRComboData_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Dim chg As Boolean = False
        Dim dt As New DataTable

        PD_SQLWORK = "Select * From SHFDropList Where ListNo = " & CustomListNo & " And (DropNo Is Null Or Not -999999999 = DropNo) Order By DropNo,ID"
        Dim da = New OleDbDataAdapter(PD_SQLWORK, PDCONNECTION_HOJYO)
        da.Fill(dt)
        ' Mono's grid adds a row when its new row is entered (.NET's adds none until typed into): a row left blank goes.
        DirectCast(Me.Controls(SDGV), CS_DATAGRIDVIEW).EndEdit() : PS_GRID_DROPBLANK(DirectCast(Me.Controls(SDGV), CS_DATAGRIDVIEW))
        With DirectCast(Me.Controls(SDGV), CS_DATAGRIDVIEW)
            ' RowCount includes the grid's new row, hence the minus one. For example, 3 database
            ' rows and 4 grid rows lead to a cell-by-cell comparison, while 5 grid rows count as a
            ' change at once.
            If .RowCount - 1 = dt.Rows.Count Then
                For i = 0 To dt.Rows.Count - 1
                    '末尾行の場合
                    If i = .NewRowIndex Then
                        chg = True
                        Exit For
                    Else
                        For w = 0 To dt.Columns.Count - 1
                            Try
                                ' Cells are looked up by each database column's name, so every
                                ' database column needs a grid column with that Name. A missing
                                ' column, or a cell whose Value is Nothing, throws and is counted
                                ' as a change. Both sides are compared as text.
                                If dt.Rows(i)(w).ToString <> .Rows(i).Cells(dt.Columns(w).ColumnName).Value.ToString Then
                                    chg = True
                                    Exit For
                                End If
                            Catch ex As Exception
                                chg = True
                                Exit For

                            End Try
                        Next
                    End If

                    ' Leaves the row loop as soon as one difference is found.
                    If chg = True Then Exit For

                Next

            Else
                chg = True

            End If

        End With
        dt.Dispose()
        da.Dispose()

        If chg Then
            Call RET_SAVE()
            '中止
            Exit Sub

        End If

    End Sub

    Private Sub FRComboData_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The XML lookups for the title, columns and menu are keyed on Me.Name, so it is set
        ' before any of them run.
        Me.Name = "FRComboData"

        Dim MaxW As Integer = 0
        Dim wkAllWidth As Integer = 0

        Dim nodeList As XmlNodeList
        Dim wkstring As String
        Dim nodeName As String

        Me.MdiParent = FMMain
        Me.Font = PD_FONT_POPUP


        Me.Text = PF_GETXMLSTRING(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "Text", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)

        'データグリッドビューの設定
        Dim dgv As New CS_DATAGRIDVIEW

        dgv.Dock = DockStyle.Fill
        dgv.EditMode = DataGridViewEditMode.EditOnEnter
        dgv.Name = SDGV
        ' The grid is added to Controls before the column loop, which finds it again by name to
        ' measure widths.
        Me.Controls.Add(dgv)

        With dgv
            .ScrollBars = ScrollBars.Both

            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
            .ColumnHeadersHeight = (PF_TEXTHEIGHT(.Font) * 1.2)

            .AllowUserToAddRows = True
            .AllowUserToDeleteRows = True
            .AlternatingRowsDefaultCellStyle.BackColor = Color.LightGray
            .AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.None
            ' The row header width comes from the same string-size helper, given 4, that the
            ' column Digit values are passed to.
            .RowHeadersWidth = PF_FORM_STRINGSIZE(Me, .Font, 4, Nothing).Width     'DatagridViewの幅
            .EditMode = DataGridViewEditMode.EditOnEnter
            .AllowDrop = False
            .MultiSelect = True
            .SelectionMode = DataGridViewSelectionMode.RowHeaderSelect

            nodeList = PF_GETXMLNODELIST(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "DataGridView", "Field", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)

            ' Only fields with Style TextBox add a column, while .Columns(i) pairs the i-th field
            ' with the i-th column. Every field must therefore be a TextBox for the pairing to
            ' hold.
            For i = 0 To nodeList.Count - 1
                Dim elm As XmlElement = CType(nodeList.Item(i), XmlElement)

                wkstring = elm.GetAttribute("Style")

                Select Case wkstring
                    Case "TextBox"
                        Dim tb As New DataGridViewTextBoxColumn
                        .Columns.Add(tb)

                End Select

                With .Columns(i)
                    .SortMode = DataGridViewColumnSortMode.Programmatic  'ソートモード

                    ' Column 2 is read-only. Column 3 is the one RET_NEWRECORD, RET_SAVE and the
                    ' key filter work with.
                    If i = 2 Then
                        .ReadOnly = True

                    End If

                    For n = 0 To nodeList(i).ChildNodes.Count - 1
                        nodeName = nodeList(i).ChildNodes(n).Name
                        Select Case nodeName
                            Case "Digit"
                                ' Width is measured from the Digit text in the grid font. A value
                                ' of 0 hides the column and leaves it out of wkAllWidth, which
                                ' sizes the form. The text must convert with CInt.
                                .Width = PF_FORM_STRINGSIZE(Me, DirectCast(Me.Controls(SDGV), CS_DATAGRIDVIEW).Font, nodeList(i).ChildNodes(n).InnerText, Nothing).Width
                                'サイズがゼロだったら非表示にする
                                If CInt(nodeList(i).ChildNodes(n).InnerText) = 0 Then
                                    .Visible = False

                                Else
                                    .Visible = True
                                    wkAllWidth = wkAllWidth + .Width

                                End If

                            Case "Name"
                                ' The column Name must equal the database column name for the
                                ' FormClosing comparison, and equal ListNo or ListNam for the
                                ' default values.
                                .Name = nodeList(i).ChildNodes(n).InnerText

                            Case "Text"
                                .HeaderText = nodeList(i).ChildNodes(n).InnerText

                            Case "Mapping"
                                ' Binds the column to the table column of this name.
                                .DataPropertyName = nodeList(i).ChildNodes(n).InnerText

                            Case "ToolTip"
                                .ToolTipText = nodeList(i).ChildNodes(n).InnerText

                            Case "Alignment"
                                Select Case nodeList(i).ChildNodes(n).InnerText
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

        '------------------------------------------------------------------------------

        SCOBTABLE = New DataTable
        PD_SQLWORK = "Select * From SHFDropList Where ListNo = " & CustomListNo & " And (DropNo Is Null Or Not -999999999 = DropNo) Order By DropNo,ID"
        PDADAPTER_HOJYO = New OleDbDataAdapter(PD_SQLWORK, PDCONNECTION_HOJYO)

        PDADAPTER_HOJYO.Fill(SCOBTABLE)
        SCOMDBLD = New OleDb.OleDbCommandBuilder(PDADAPTER_HOJYO)

        With DirectCast(Me.Controls(SDGV), CS_DATAGRIDVIEW)
            .DataSource = SCOBTABLE

            AddHandler .DefaultValuesNeeded, AddressOf GridView_DefaultValuesNeeded
            AddHandler .EditingControlShowing, AddressOf GridView_EditingControlShowing
            AddHandler .UserAddedRow, AddressOf PS_GRID_USERADDEDROW

            ' For example, a 40-pixel row header, 300 pixels of visible columns and a 17-pixel
            ' scroll bar give a width of 80 + 300 + 17 = 397.
            Me.Width = .RowHeadersWidth * 2 + wkAllWidth + SystemInformation.VerticalScrollBarWidth
        End With

        ' For example, a main client height of 800 gives a height of 560.
        Me.Height = FMMain.ClientSize.Height * 0.7
        Me.Location = New Point(0, 0)

        '-----------------------------------
        If PF_MENUSTRIPSET(PD_SYSTEM_SETTING.sRunMessageXML, Me.Name, "", FMMain.FncMenu, True) = False Then
            MsgBox("Function Set Err")
        End If

        Dim fncMenuStrip = FMMain.FncMenu

        For i = 0 To fncMenuStrip.Items.Count - 1
            'メニュー全部にハンドラー追加
            AddHandler fncMenuStrip.Items(i).Click, AddressOf FncMenu_Click

            ' The DirectCast requires every top-level menu item to be a ToolStripMenuItem. Its
            ' drop-down items are wired to the same dispatcher.
            For n = 0 To DirectCast(fncMenuStrip.Items(i), ToolStripMenuItem).DropDownItems.Count - 1
                AddHandler DirectCast(fncMenuStrip.Items(i), ToolStripMenuItem).DropDownItems(n).Click, AddressOf FncMenu_Click

            Next

        Next

        Me.Text = Me.Text & "  (番号 = " & CustomListNo & " : 分類名 = " & CustomListName & ")"

    End Sub




    ''' <summary>
    ''' Activating the form and focusing the grid sends keyboard input to the grid once the form is
    ''' visible.
    ''' </summary>
    Private Sub FRComboData_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown

        '初期処理
        Me.Activate()
        'grid フォーカス
        DirectCast(Me.Controls(SDGV), CS_DATAGRIDVIEW).Focus()

    End Sub

End Class
