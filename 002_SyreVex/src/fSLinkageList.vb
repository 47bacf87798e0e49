' Lists the rows of the SWDataLinkage table in a read-only grid inside the FMMain MDI window, and
' turns function-menu clicks into add, edit, delete, change/copy, read/write and close actions.
' Load hooks every menu item to fncMenu_Click, whose Tag string S_FUNCTION_RET dispatches on. Add
' and edit open fSLinkageField, and S_GRIDUPDATE then re-queries the table and moves the current
' cell to the returned number. Change, copy and delete run SQL on SWDataLinkage and then
' SWDataLinkageField, so field rows follow their parent number. These open the shared
' PD_connection_DATA when it is closed and close it again afterward.
Option Strict On
Option Explicit On
Imports System.Data.OleDb
Friend Class fSLinkageList
    Inherits System.Windows.Forms.Form
    Private strImgName As String

    ''' <summary>
    ''' Load assigns this name to the grid control.
    ''' </summary>
    Const C_DGV As String = "GrdList"
    ''' <summary>
    ''' The only grid on the form; every handler reads its rows and current row.
    ''' </summary>
    Dim S_DGV As New CS_DATAGRIDVIEW
    Dim S_CLOSECHEACK As Boolean = False
    Dim S_TBLDEF As DataTable
    ''' <summary>
    ''' Attaches the form to FMMain as an MDI child as soon as it is created. Load assigns MdiParent
    ''' again.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        Me.MdiParent = FMMain
        FMMain.Show()
    End Sub

    ''' <summary>
    ''' Re-runs the list query, rebinds the grid, then makes the first cell of the row whose
    ''' LinkageNo equals intNo current. If no row matches, the current cell stays wherever rebinding
    ''' left it.
    ''' </summary>
    Private Sub S_GRIDUPDATE(ByVal intNo As Integer)
        BasConst.PD_SQLWORK = "Select LinkageNo, LinkageName, LinkageComment From SWDataLinkage ORDER BY LinkageNo"
        Dim adp As New OleDbDataAdapter(BasConst.PD_SQLWORK, BasConst.PD_connection_DATA)
        Dim tbl As New DataTable
        adp.Fill(tbl)
        S_DGV.DataSource = tbl
        tbl.Dispose()
        adp.Dispose()
        For intCnt As Integer = 0 To S_DGV.Rows.Count - 1
            ' DirectCast needs LinkageNo to come back as a boxed Integer.
            If intNo = DirectCast(S_DGV.Rows(intCnt).Cells("LinkageNo").Value, Integer) Then
                S_DGV.CurrentCell = S_DGV(0, intCnt)
                Exit For
            End If
        Next

    End Sub
    Private Sub fSLinkageList_Load(eventSender As Object, eventArgs As EventArgs) Handles MyBase.Load
        ' Any failing step in Load is skipped, and the rest of the setup still runs.
        On Error Resume Next

        Dim intWidth As Integer = 0
        MdiParent = FMMain
        '入力画面サイズ
        WindowState = FormWindowState.Minimized
        Font = BasConst.PD_FONT_POPUP
        Text = basXML.PF_GETXMLSELECTNODES(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Name, "Form", "Text", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing).InnerText
        ' A False result only shows a message; loading carries on.
        If BasForm.PF_MENUSTRIPSET(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, Me.Name, "", FMMain.FncMenu, True) = False Then
            MsgBox("Function Set Err")
        End If
        ' Hooks each top item and its direct drop-down items to fncMenu_Click. Every top item is
        ' cast to ToolStripMenuItem.
        With FMMain.FncMenu
            For intCnt As Integer = 0 To .Items.Count - 1
                AddHandler .Items.Item(intCnt).Click, AddressOf fncMenu_Click
                For intCnt2 As Integer = 0 To CType(.Items.Item(intCnt), ToolStripMenuItem).DropDownItems.Count - 1
                    AddHandler CType(.Items.Item(intCnt), ToolStripMenuItem).DropDownItems(intCnt2).Click, AddressOf fncMenu_Click
                Next
            Next
        End With
        ' Closes the menu form while this list is open; FormClosed shows FMMenu again.
        FMMenu.Close()
        FMMenu.Dispose()
        With S_DGV
            .Dock = DockStyle.Fill
            .Name = C_DGV
            .ReadOnly = True
            .ScrollBars = ScrollBars.Both
            .Font = Me.Font
            .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
            ' Header height is 1.2 times the text height, so a text height of 12 gives 14.
            .ColumnHeadersHeight = CType(PF_TEXTHEIGHT(.Font) * 1.2, Integer)
            .AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.DisplayedCells
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .AlternatingRowsDefaultCellStyle.BackColor = Color.LightGray
            ' Rows are the text height plus 4, so a 12-pixel text height gives 16-pixel rows.
            .RowTemplate.Height = PF_TEXTHEIGHT(.Font) + 4
        End With
        BasForm.PS_FORM_GRIDSET(S_DGV, Me.Name, "", Nothing)

        ' Same query as S_GRIDUPDATE; a change to the columns must be made in both places.
        BasConst.PD_SQLWORK = "Select LinkageNo, LinkageName, LinkageComment From SWDataLinkage ORDER BY LinkageNo"
        Dim adp As New OleDbDataAdapter(BasConst.PD_SQLWORK, BasConst.PD_connection_DATA)
        Dim tbl As New DataTable
        adp.Fill(tbl)
        S_DGV.DataSource = tbl
        tbl.Dispose()
        adp.Dispose()
        Me.Controls.Add(S_DGV)

        Dim dgv As DataGridView = S_DGV
        With dgv
            AddHandler .CellMouseDoubleClick, AddressOf grdRecd_DoubleClick
            AddHandler .KeyDown, AddressOf grdRecd_KeyDown
            ' Sums the column widths and the row header width, so the form can be sized to show
            ' every column.
            For intCnt As Integer = 0 To .Columns.Count - 1
                intWidth = intWidth + .Columns(intCnt).Width
            Next
            intWidth = intWidth + .RowHeadersWidth
        End With

        'データグリッドビュー
        WindowState = FormWindowState.Normal   '通常の表示・・・FormWindowState.Normal
        ' Adds 50 to the width and fixes the height at 600. For example, columns of 80, 200 and
        ' 300 plus a 41-pixel row header give 621, so the form is 671 wide.
        Size = New Size(intWidth + 50, 600)
        ' Too wide for the MDI client area means the form width becomes client width minus 100. A
        ' 1200-wide form in a 1000-wide client becomes 900.
        If Width > FMMain.ClientSize.Width Then
            Width = FMMain.ClientSize.Width - 100
        End If
        Location = New Point(10, 10)

    End Sub
    ''' <summary>
    ''' Opens the field form with number 0 for a new record, then reads back the number it ends
    ''' with. Any exception is swallowed.
    ''' </summary>
    Private Sub S_RET_ADDNEW()
        Try
            Dim fsInput As New fSLinkageField
            fsInput.CS_LINKAGENO = 0
            fsInput.StartPosition = FormStartPosition.CenterParent
            fsInput.ShowDialog()
            Dim intNO As Integer = fsInput.CS_LINKAGENO
            fsInput.Dispose()
            ' An Integer equal to Nothing is 0, so the grid is refreshed only when the dialog left
            ' a non-zero number.
            If intNO = Nothing Then
            Else
                S_GRIDUPDATE(intNO)
            End If
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Edits the current row, taking its number from the first cell. Without a current row it does
    ''' nothing. After the dialog it always refreshes and selects the returned number.
    ''' </summary>
    Private Sub S_RET_EDIT()
        Dim intNO As Integer
        With S_DGV
            If .CurrentRow Is Nothing Then Exit Sub
            intNO = CType(.Rows(.CurrentRow.Index).Cells(0).Value, Integer)
        End With
        Try
            Dim fsInput As New fSLinkageField
            fsInput.CS_LINKAGENO = intNO
            fsInput.StartPosition = FormStartPosition.CenterParent
            fsInput.ShowDialog()
            intNO = fsInput.CS_LINKAGENO
            fsInput.Dispose()
            S_GRIDUPDATE(intNO)
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Needs a current row. Passes that row's number and name to the copy dialog, and on OK either
    ''' renumbers/renames the record or copies it under the new number and name.
    ''' </summary>
    Private Sub S_RET_CHANGE()
        Dim fsInput As New dSPrintFormCopy
        Dim intRow As Integer = S_DGV.CurrentRow.Index
        Dim intKey As Integer = DirectCast(S_DGV.Rows(intRow).Cells(0).Value, Integer)
        Dim strName As String = S_DGV.Rows(intRow).Cells(1).Value.ToString
        fsInput.customClass = "Linkage"
        fsInput.customFormNo = intKey
        fsInput.customFormName = strName
        If DialogResult.OK = fsInput.ShowDialog(Me) Then
            Try
                If PD_connection_DATA.State = ConnectionState.Closed Then
                    PD_connection_DATA.Open()
                End If
                Select Case fsInput.customSyori
                    Case "Change"
                        ' Quotes in the name are doubled for the SQL literal, so A'B becomes A''B.
                        PD_SQLWORK = "Update SWDataLinkage Set LinkageNo = " & fsInput.customFormNo.ToString & ", LinkageName = '" & fsInput.customFormName.Replace("'", "''") & "' " & _
                            "Where LinkageNo = " & intKey.ToString
                        ' If the parent update reports -1, Exit Try skips the field update and the
                        ' grid refresh.
                        If -1 = PF_EXECUTENONQUERY(PD_SQLWORK, 0, True) Then Exit Try

                        ' Moves the field rows to the new number so they stay attached to their
                        ' parent.
                        PD_SQLWORK = "Update SWDataLinkageField Set LinkageNo = " & fsInput.customFormNo.ToString & " " & _
                            "Where LinkageNo = " & intKey.ToString
                        PF_EXECUTENONQUERY(PD_SQLWORK, 0, True)

                    Case "Copy"
                        ' INSERT ... SELECT copies every other column of the source record and
                        ' puts in the new number and name.
                        PD_SQLWORK = "Insert Into SWDataLinkage ( LinkageNo, LinkageName, LinkagePath, LinkageTimeStamp, LinkageType, LinkageFieldDelimiter, LinkageTextDelimiter, LinkageHeader, LinkageWriting,LinkageComment, LinkageCode ) "
                        PD_SQLWORK = PD_SQLWORK &
                        "Select " &
                            fsInput.customFormNo.ToString & " As Cnt, " &
                            "'" & fsInput.customFormName.Replace("'", "''") & "' as Nam, " &
                            "LinkagePath, LinkageTimeStamp, LinkageType, LinkageFieldDelimiter, LinkageTextDelimiter, LinkageHeader, LinkageWriting, LinkageComment, LinkageCode "
                        PD_SQLWORK = PD_SQLWORK &
                        "From SWDataLinkage "
                        PD_SQLWORK = PD_SQLWORK &
                            "Where LinkageNo = " & CType(intKey, String)
                        If -1 = PF_EXECUTENONQUERY(PD_SQLWORK, 0, True) Then Exit Try

                        ' Copies every field row of the source record under the new number.
                        PD_SQLWORK = "Insert Into SWDataLinkageField ( LinkageNo, LinkageOrder, LinkageField, LinkageCharacter,LinkageFullHalf, LinkageDigit, LinkageType, LinkageValue ) "
                        PD_SQLWORK = PD_SQLWORK &
                        "Select " &
                            fsInput.customFormNo.ToString & " As Cnt, " &
                            "LinkageOrder, LinkageField, LinkageCharacter, LinkageFullHalf, LinkageDigit, LinkageType, LinkageValue "
                        PD_SQLWORK = PD_SQLWORK &
                        "From SWDataLinkageField "
                        PD_SQLWORK = PD_SQLWORK &
                            "Where LinkageNo = " & CType(intKey, String) & " "
                        PD_SQLWORK = PD_SQLWORK &
                            "Order By LinkageOrder "
                        PF_EXECUTENONQUERY(PD_SQLWORK, 0, True)
                End Select
                ' Reached only if neither statement failed with -1 or threw; selects the new or
                ' changed number.
                S_GRIDUPDATE(fsInput.customFormNo)

            Catch ex As Exception

            End Try
            If PD_connection_DATA.State = ConnectionState.Open Then
                PD_connection_DATA.Close()
            End If
        End If
        fsInput.Dispose()
    End Sub

    ''' <summary>
    ''' Deletes the selected rows one by one with a confirmation for each. With no rows selected, it
    ''' deletes only the current row.
    ''' </summary>
    Private Sub S_RET_DELETE()
        Dim udtMsgBox As New basXML.PD_XML_MSGBOX_TYPE
        Dim intRow As Integer = 0
        Dim intKey As Integer = 0
        Dim strName As String = ""
        Dim strMsg As String = Nothing

        If 0 < S_DGV.SelectedRows.Count Then
            '選択リスト持っているかチェック
            ' 行ごとの処理
            udtMsgBox = basXML.PF_GETXMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Function",
                                                    "Item" & PF_XMLSTRING_INDEX("Delete"),
                                                    "MsgBox" & PF_XMLSTRING_INDEX("RunMulti"),
                                                    Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            If PD_connection_DATA.State = ConnectionState.Closed Then
                PD_connection_DATA.Open()
            End If
            Try
                Dim dgr As DataGridViewRow
                ' Walks SelectedRows from the end. Removing a row from the grid also drops it from
                ' SelectedRows, so the indexes still to be visited stay valid.
                For intCnt As Integer = S_DGV.SelectedRows.Count - 1 To 0 Step -1
                    dgr = S_DGV.SelectedRows(intCnt)
                    intKey = CType(dgr.Cells(0).Value.ToString, Integer)
                    strName = dgr.Cells(1).Value.ToString
                    ' The message template's _NO_ and _NAME_ placeholders are filled with this
                    ' row's number and name.
                    strMsg = udtMsgBox.sMSGTEXT.Replace("_NO_", intKey.ToString)
                    strMsg = strMsg.Replace("_NAME_", strName)
                    ' Yes goes on to delete, No skips this row, and Cancel stops at the rows
                    ' already handled.
                    Select Case MsgBox(strMsg, udtMsgBox.sMSGSTYLE, udtMsgBox.sMSGTITLE)
                        Case MsgBoxResult.Yes
                        Case MsgBoxResult.No
                            Continue For
                        Case MsgBoxResult.Cancel
                            Exit For
                    End Select

                    PD_SQLWORK = "Delete * From SWDataLinkage Where LinkageNo = " & intKey.ToString
                    ' A -1 result from the parent delete leaves the loop through Exit Try, so
                    ' later rows are not deleted.
                    If -1 = PF_EXECUTENONQUERY(PD_SQLWORK, 0, True) Then Exit Try
                    PD_SQLWORK = "Delete * From SWDataLinkageField Where LinkageNo = " & intKey.ToString
                    PF_EXECUTENONQUERY(PD_SQLWORK, 0, True)

                    ' The row is removed from the grid directly instead of re-querying the table.
                    S_DGV.Rows.Remove(dgr)
                Next
            Catch ex As Exception

            End Try
            If PD_connection_DATA.State = ConnectionState.Open Then
                PD_connection_DATA.Close()
            End If
        Else
            '既存処理
            udtMsgBox = basXML.PF_GETXMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Function",
                                                    "Item" & PF_XMLSTRING_INDEX("Delete"),
                                                    "MsgBox" & PF_XMLSTRING_INDEX("Run"),
                                                    Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)

            ' Needs a current row.
            intRow = S_DGV.CurrentRow.Index
            intKey = CType(S_DGV.Rows(intRow).Cells(0).Value, Integer)
            strName = S_DGV.Rows(intRow).Cells(1).Value.ToString
            udtMsgBox.sMSGTEXT = Replace(udtMsgBox.sMSGTEXT, "_NO_", intKey.ToString)
            udtMsgBox.sMSGTEXT = Replace(udtMsgBox.sMSGTEXT, "_NAME_", strName)
            ' Only a No answer stops the delete.
            If MsgBoxResult.No = MsgBox(udtMsgBox.sMSGTEXT, udtMsgBox.sMSGSTYLE, udtMsgBox.sMSGTITLE) Then
                Exit Sub
            End If

            If PD_connection_DATA.State = ConnectionState.Closed Then
                PD_connection_DATA.Open()
            End If
            Try
                PD_SQLWORK = "Delete * From SWDataLinkage Where LinkageNo = " & intKey.ToString
                If -1 = PF_EXECUTENONQUERY(PD_SQLWORK, 0, True) Then Exit Try

                PD_SQLWORK = "Delete * From SWDataLinkageField Where LinkageNo = " & intKey.ToString
                PF_EXECUTENONQUERY(PD_SQLWORK, 0, True)
                ' Removes the deleted row from the grid without re-querying.
                S_DGV.Rows.Remove(S_DGV.CurrentRow)
            Catch ex As Exception

            End Try
            If PD_connection_DATA.State = ConnectionState.Open Then
                PD_connection_DATA.Close()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens the read/write dialog for linkages, and reloads the grid only when it returns Yes.
    ''' </summary>
    Private Sub S_RET_READWRITE()
        Dim fsInput As New dSLayoutReadWrite
        fsInput.customMenu = "Linkage"
        fsInput.StartPosition = FormStartPosition.CenterParent
        If DialogResult.Yes = fsInput.ShowDialog(Me) Then
            ' Passing 0 means the cell moves only if a row numbered 0 exists.
            S_GRIDUPDATE(0)
        End If
        fsInput.Dispose()
    End Sub

    ''' <summary>
    ''' The clicked item's Tag is the command string, so each hooked item needs a non-null Tag.
    ''' </summary>
    Private Sub fncMenu_Click(Sender As Object, e As EventArgs)
        S_FUNCTION_RET(CType(Sender, ToolStripMenuItem).Tag.ToString)
    End Sub
    ''' <summary>
    ''' Unknown strings, and "Other", do nothing.
    ''' </summary>
    Private Sub S_FUNCTION_RET(Optional ByVal strRetSyori As String = Nothing)
        Select Case strRetSyori
            Case "AddNew"
                S_RET_ADDNEW()
            Case "Edit"
                S_RET_EDIT()
            Case "Delete"
                S_RET_DELETE()
            Case "Other"

            Case "ReadWrite"
                S_RET_READWRITE()
            Case "ChangeCopy"
                S_RET_CHANGE()
            Case "Close"
                Me.Close()
                MyBase.Dispose()
        End Select

    End Sub

    Private Sub grdRecd_DoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs)
        ' A row index below 0 is the column header, so header double-clicks are ignored.
        If 0 > e.RowIndex Then Exit Sub
        S_RET_EDIT()
    End Sub
    Private Sub grdRecd_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        Select Case e.KeyCode
            ' Enter on the grid edits the current row, like a double-click.
            Case System.Windows.Forms.Keys.Return
                S_RET_EDIT()
        End Select
    End Sub

    Private Sub fSLinkageList_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Errors during cleanup are skipped, so every later step still runs.
        On Error Resume Next
        Me.WindowState = System.Windows.Forms.FormWindowState.Normal

        '全てのトップメニューを使用可能に
        For Each mnItem As ToolStripMenuItem In FMMain.FncMenu.Items
            mnItem.Enabled = True
        Next
        ' Clears the shared print-image copy value.
        PD_PRINTIMAGE_COPY = Nothing
        Call BasForm.PS_FORM_FUNCTIONSET()
        ' Brings back the menu form that Load closed.
        FMMenu.Show()
    End Sub
End Class
