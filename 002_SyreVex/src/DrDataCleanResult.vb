''' <summary>
''' Shows the rows returned by a SQL query in a read-only grid, in a form placed relative to the
''' main window, and lets the user export those rows or close the form. The caller sets PpStrSQL,
''' CustomSize and CustomLocation before showing the form. Load copies the SQL, builds the menu and
''' grid, wires the grid handlers and sizes the form; Shown then fills the shared
''' PD_DATATABLE_DATACLEAN on a worker thread and binds it to the grid. Menu clicks pass each item's
''' Tag to S_FUNCTION_RET, which dispatches to export or close. Entering a cell sets the IME mode
''' from the column's card control and may open a DrReference window.
''' </summary>
Public Class DrDataCleanResult

    ''' <summary>
    ''' Query text that is read once in Load, so setting it after Load does not change what Shown
    ''' runs.
    ''' </summary>
    Public Property PpStrSQL As String = ""

    ''' <summary>
    ''' Applied in Load as the form size; CustomLocation is an offset from the top-left of FMMain's
    ''' client area, in screen coordinates.
    ''' </summary>
    Public Property CustomSize As Size
    Public Property CustomLocation As Point

    ''' <summary>
    ''' Created with the form but only added to Controls in Load; later code finds it again by the
    ''' name DgvData through Me.Controls.
    ''' </summary>
    Private WithEvents DgvData As New CS_DATAGRIDVIEW

    ''' <summary>
    ''' Copy of PpStrSQL taken in Load and used by Shown as the adapter's SELECT command.
    ''' </summary>
    Dim S_SELECTSQL As String = ""
    Private Sub DrDataCleanResult_Load(Sender As Object, e As EventArgs) Handles MyBase.Load

        ' タイトル
        Me.Text = PF_GETXMLSTRING(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "Text", Nothing)

        ' フォント
        Me.Font = PD_FONT_LIST

        S_SELECTSQL = PpStrSQL

        '--- メニュー集
        fncMenu.Font = PD_FONT_MENUSTRIP
        ' Builds the menu items from the message XML for this form's name; if that fails, a
        ' message is shown but loading continues.
        If Not PF_MENUSTRIPSET(PD_SYSTEM_SETTING.sRunMessageXML, Me.Name, "", fncMenu, True) Then
            MsgBox("Function Set Err")
        End If
        ' Every top-level item and each of its direct drop-down items gets FncMenu_Click, which
        ' takes the action from the item's Tag; deeper levels are not wired.
        For Each itm As ToolStripMenuItem In fncMenu.Items
            AddHandler itm.Click, AddressOf FncMenu_Click
            For Each subitm As ToolStripDropDownItem In itm.DropDownItems
                AddHandler subitm.Click, AddressOf FncMenu_Click
            Next
        Next

        ' グリッドデータの設定
        DgvData.Name = "DgvData"
        'DataGridViewのDock等の設定
        DgvData.Dock = DockStyle.Fill
        DgvData.Font = PD_FONT_LIST

        ' The grid stays hidden while it is added, set up by PS_GRIDLOAD and wired, and is shown
        ' only at the end.
        DgvData.Visible = False
        Me.Controls.Add(DgvData)
        PS_GRIDLOAD(Me, CType(Me.Controls("DgvData"), CS_DATAGRIDVIEW), PD_DATATABLE_MASKBAS)
        ' 変更不可
        With CType(Me.Controls("DgvData"), CS_DATAGRIDVIEW)
            .ReadOnly = True

            ' 行番号を表示できるようにする
            AddHandler .CellEnter, AddressOf GridView_CellEnter
            AddHandler .KeyDown, AddressOf GridView_EditingControl_KeyDown
            AddHandler .CellPainting, AddressOf GridView_CellPainting

            AddHandler .CellValidated, AddressOf GridView_CellValidated
            AddHandler .CellValidating, AddressOf GridView_CellValidating
            AddHandler .DataError, AddressOf GridView_DataError
            AddHandler .CellDoubleClick, AddressOf GridView_CellDoubleClick
            AddHandler .EditingControlShowing, AddressOf GridView_EditingControlShowing

        End With
        DgvData.Visible = True

        ' frmの定型サイズにする
        fncMenu.SendToBack()
        ' Sending the menu and status bar to the back makes them dock first, so the Fill-docked
        ' grid takes the space left between them.
        sbStatusBar.SendToBack()

        ' Example: if FMMain's client origin is at screen (100, 50) and CustomLocation is (20,
        ' 30), the form is placed at (120, 80).
        Dim BasePoint As Point = FMMain.PointToScreen(FMMain.ClientRectangle.Location)
        Me.Size = CustomSize
        Me.Location = New Point(BasePoint.X + Me.CustomLocation.X, BasePoint.Y + Me.CustomLocation.Y)

    End Sub
    ''' <summary>
    ''' Records the row and sets the grid's IME mode from the entered column's Tag, an index into
    ''' PD_CARD_CONTROL. Unless a reference window is flagged open, it also opens a DrReference for
    ''' input-support codes starting with 2 to 5.
    ''' </summary>
    Private Sub GridView_CellEnter(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)
        Refresh()

        If (TypeOf sender Is DataGridView) Then
        Else
            Exit Sub
        End If
        ' スタート処理
        PD_SYORI.sCurrentRow = e.RowIndex

        With DirectCast(sender, DataGridView)

            .BeginEdit(False)
            ' The column Tag must convert to an integer that is a valid index into
            ' PD_CARD_CONTROL.
            Dim tag = CInt(.Columns(.CurrentCell.ColumnIndex).Tag)

            ' Either the numeric code or its Japanese label selects the mode; any other value,
            ' including empty, turns the IME off.
            Select Case PD_CARD_CONTROL(tag).sIMEMODE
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
            ' Pushes the chosen mode to the grid's window handle through PS_CHANGEIMEMODE.
            PS_CHANGEIMEMODE(.Handle, .ImeMode)

            If PD_SYORI.sReferenceOpen Then
                Exit Sub
            End If

            ' Only the first character of the input-support code is checked, so a code of 21 opens
            ' the window, while 1 or an empty code returns.
            Select Case Strings.Left(PD_CARD_CONTROL(tag).sINPUTSUPPORT, 1)
                Case "2", "3", "4", "5"
                Case Else
                    Exit Sub
            End Select

            Dim NewDr As DrReference

            NewDr = New DrReference
            Dim cx As Integer = .CurrentCell.RowIndex
            Dim cy As Integer = .CurrentCell.ColumnIndex

            NewDr.CustomSansyo = PD_CARD_CONTROL(tag).sINPUTSUPPORT
            ' The current cell's text is passed as the search value, together with the row, the
            ' owner and the IME mode.
            NewDr.CustomSearch = .Rows(cx).Cells(cy).Value.ToString
            NewDr.CustomRowIndex = cx
            NewDr.CustomOwnerForm = Me
            NewDr.CustomCardCheck = False
            NewDr.CsImeMode = .ImeMode
            NewDr.Owner = Me
            ' The parent set before Show, as for FRList in FMMenu.SMenuRet.
            NewDr.MdiParent = FMMain
            NewDr.Show()

        End With
    End Sub
    ' 行番号の描画
    Private Sub GridView_CellPainting(ByVal sender As Object, ByVal e As DataGridViewCellPaintingEventArgs)

        ' 列ヘッダーでない場合
        If e.ColumnIndex < 0 And e.RowIndex >= 0 Then
            ' Paints the row header normally first, then draws the one-based row number
            ' right-aligned in a rectangle shrunk by two pixels per side, so row index 0 shows 1;
            ' Handled stops the default painting from covering it.
            e.Paint(e.ClipBounds, DataGridViewPaintParts.All)
            Dim rect As Rectangle = e.CellBounds
            rect.Inflate(-2, -2)

            TextRenderer.DrawText(e.Graphics, (e.RowIndex + 1).ToString, e.CellStyle.Font, rect, e.CellStyle.ForeColor, TextFormatFlags.Right Or TextFormatFlags.VerticalCenter)
            e.Handled = True
        End If

    End Sub
    Private Sub GridView_CellValidating(
        ByVal sender As Object,
        ByVal e As DataGridViewCellValidatingEventArgs)

        Dim dgv As DataGridView = CType(sender, DataGridView)

        ' For combo-box columns, a typed value that is not in the list is added to the items
        ' before it is stored in the cell, so free text is accepted.
        If TypeOf dgv.Columns(e.ColumnIndex) Is DataGridViewComboBoxColumn Then
            Dim cb As DataGridViewComboBoxColumn = _
              CType(dgv.Columns(e.ColumnIndex), DataGridViewComboBoxColumn)

            If Not cb.Items.Contains(e.FormattedValue) Then
                cb.Items.Add(e.FormattedValue)
            End If
            dgv(e.ColumnIndex, e.RowIndex).Value = e.FormattedValue
        End If
    End Sub
    Private Sub GridView_CellValidated(ByVal sender As Object,
                                    ByVal e As DataGridViewCellEventArgs)
        Dim dgv As DataGridView = CType(sender, DataGridView)
        ' Maps the column Tag to its card control and takes that control's data number; when
        ' PF_CALCUCHECK reports it as a calculation input, the form's calculations are rerun.
        Dim lngdata As Integer = CInt(dgv.Columns(e.ColumnIndex).Tag)
        lngdata = PD_CARD_CONTROL(lngdata).sDATANO

        If PF_CALCUCHECK(lngdata) Then
            ' 入力されたデータが計算項目の場合、計算実行
            PF_FORM_CALCUl(Me)
        End If
    End Sub
    Private Sub GridView_DataError(ByVal sender As Object,
    ByVal e As DataGridViewDataErrorEventArgs)

        Dim dgv As DataGridView = CType(sender, DataGridView)

        ' A combo cell whose value is not among the items raises a data error; adding the value to
        ' the items lets the grid display it.
        If TypeOf dgv.Columns(e.ColumnIndex) Is DataGridViewComboBoxColumn Then
            Dim cb As DataGridViewComboBoxColumn =
                CType(dgv.Columns(e.ColumnIndex), DataGridViewComboBoxColumn)
            Dim value As String = dgv(e.ColumnIndex, e.RowIndex).Value.ToString

            If Not cb.Items.Contains(value) Then
                cb.Items.Add(value)
            End If
            dgv(e.ColumnIndex, e.RowIndex).Value = value
        End If
    End Sub
    Private Sub GridView_CellDoubleClick(ByVal sender As Object,
    ByVal e As DataGridViewCellEventArgs)


    End Sub
    Private Sub GridView_EditingControlShowing(ByVal sender As Object,
        ByVal e As DataGridViewEditingControlShowingEventArgs)
        If (TypeOf e.Control Is DataGridViewComboBoxEditingControl) Then
            With CType(sender, DataGridView)
                ' キー入力ハンドラー付け替え
                Dim c As DataGridViewComboBoxEditingControl = CType(e.Control, DataGridViewComboBoxEditingControl)
                ' Removing the handler before adding it keeps a single KeyDown subscription when
                ' the grid reuses the same editing control for later edits.
                RemoveHandler c.KeyDown, AddressOf GridView_EditingControl_KeyDown
                ' DropDown style lets the user type text that is not in the list, which the
                ' validating handler then adds.
                c.DropDownStyle = ComboBoxStyle.DropDown
                AddHandler c.KeyDown, AddressOf GridView_EditingControl_KeyDown
            End With
        End If

    End Sub
    Private Sub GridView_EditingControl_KeyDown(ByVal sender As Object,
    ByVal e As KeyEventArgs)

        With CType(Me.Controls("DgvData"), DataGridView)
            With CType(sender, DataGridView)
                Select Case e.KeyCode
                    Case Keys.Enter

                End Select
            End With
        End With

    End Sub
    Public Sub FncMenu_Click(ByVal Sender As System.Object, ByVal e As System.EventArgs)

        ' The item's Tag text is the action key passed to S_FUNCTION_RET.
        S_FUNCTION_RET(CType(Sender, ToolStripMenuItem).Tag.ToString)

    End Sub
    Private Sub S_FUNCTION_RET(Optional ByVal strRetSyori As String = Nothing)

        ' Any error raised by a menu action is reported to the user.
        On Error GoTo L2
        ' Action keys other than DataOutput and Close, including Nothing, fall through without any
        ' effect.
        Select Case strRetSyori
            Case "DataOutput"
                S_RET_DATAOUTPUT()
            Case "Close"
                S_RET_CLOSE()
            Case Else
        End Select

        Exit Sub
L2:
        MsgBox(Err.Description)
    End Sub
    ' 終了処理
    Private Sub S_RET_CLOSE()
        Me.Close()
        MyBase.Dispose()
    End Sub
    ''' <summary>
    ''' Asks for a target file and moves any existing file at that path aside to ___temp in the work
    ''' folder. It then runs the export through a modal dRProgres with the DataCleanOutput action.
    ''' On success the backup is deleted; otherwise the original is restored or the partial output
    ''' is removed, and a message chosen by the error number is shown.
    ''' </summary>
    Private Sub S_RET_DATAOUTPUT()
        Dim strFileName As String = ""
        Dim saveFileDialog1 As New SaveFileDialog()

        saveFileDialog1.Filter =
            "ExcelFile(*.xlsx)|*.xlsx|ﾃｷｽﾄFile(*.csv)|*.csv|ﾃｷｽﾄFile(*.txt)|*.txt|ExcelFile(*.xls)|*.xls"

        'ダイアログを表示する
        If System.Windows.Forms.DialogResult.OK = saveFileDialog1.ShowDialog(Me) Then

            Dim booFileExists As Boolean = False

            If PF_FILEEXISTS(saveFileDialog1.FileName) Then
                booFileExists = True
                Try
                    ' Any older backup is deleted first so that Move does not fail on an existing
                    ' target; if either step fails, the export stops before anything is written.
                    IO.File.Delete(PD_SYSTEM_SETTING.sWorkFolder & "___temp")
                    IO.File.Move(saveFileDialog1.FileName, PD_SYSTEM_SETTING.sWorkFolder & "___temp")
                Catch ex As Exception
                    MsgBox(Err.Description, , "Text データ出力エラー")
                    Exit Sub
                End Try
            End If

            Dim dr As New dRProgres()
            dr.CustomOwnerForm = Me
            dr.CustomSetFileName = saveFileDialog1.FileName.ToString
            dr.CustomSyori = "DataCleanOutput"
            ' ShowDialog blocks until the progress dialog finishes, so CustomSet and PpErrNumber
            ' hold their final values when read below.
            dr.ShowDialog()
            Select Case dr.CustomSet
                Case clsdRProgres.CustomSet.Complete
                    ' 正常終了
                    IO.File.Delete(PD_SYSTEM_SETTING.sWorkFolder & "___temp")
                    PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "dRDataReadWrite", "MsgBox" & PF_XMLSTRING_INDEX("OutputComplete"))
                Case Else
                    ' When a file was moved aside, the new output is deleted and the backup is
                    ' moved back to the chosen name.
                    If booFileExists Then
                        Try
                            IO.File.Delete(saveFileDialog1.FileName)
                            IO.File.Move(PD_SYSTEM_SETTING.sWorkFolder & "___temp", saveFileDialog1.FileName)
                        Catch ex As Exception
                            MsgBox(Err.Description)
                        End Try
                    Else
                        IO.File.Delete(saveFileDialog1.FileName)
                    End If

                    Select Case dr.PpErrNumber
                        ' Error number 5 shows this form's FieldNameError message; every other
                        ' failure or cancel shows the generic OutputCancel message.
                        Case 5
                            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "MsgBox" & PF_XMLSTRING_INDEX("FieldNameError"))

                        Case Else
                            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "dRDataReadWrite", "MsgBox" & PF_XMLSTRING_INDEX("OutputCancel"))
                    End Select

            End Select

            dr.Dispose()
        End If
    End Sub
    Private Async Sub DrDataCleanResult_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Returns at once when the menu return code is MM0101, leaving the grid without data.
        If PD_SYORI.sMenuRet = "MM0101" Then
            Exit Sub
        End If
        Cursor = Cursors.WaitCursor

        ' A new table replaces the shared one each time the form is shown, so other code reading
        ' PD_DATATABLE_DATACLEAN sees only this query's rows.
        PD_DATATABLE_DATACLEAN = New DataTable
        Dim CustomDAtaAdapter As New OleDb.OleDbDataAdapter(S_SELECTSQL, PD_connection_WORK)
        ' Fill runs on a worker thread; any error is reported after it returns and nothing is
        ' shown.
        Dim fillErr As Exception = Nothing
        ' The lambda stores the exception instead of throwing it, so the await resumes on the UI
        ' thread and the error is handled there.
        Await Task.Run(Sub()
                           Try
                               CustomDAtaAdapter.Fill(PD_DATATABLE_DATACLEAN)
                           Catch ex As Exception
                               fillErr = ex
                           End Try
                       End Sub)
        If fillErr IsNot Nothing Then
            Cursor = Cursors.Default
            MsgBox(fillErr.Message)
            Exit Sub
        End If

        With Me.sbStatusBar

            ' If the status bar has no items, the method ends here and the table is not bound to
            ' the grid.
            If .Items.Count = 0 Then
                Exit Sub
            Else
                ' The _ROWCOUNT_ placeholder in the XML status text is replaced by the row count;
                ' for example, 250 rows puts 250 in its place.
                .Items(0).Text =
                    Replace(PF_GETXMLSELECTNODESINNERTEXT(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage",
                            Me.Name, "Form", "StatusText" & PF_XMLSTRING_INDEX("Select")),
                            "_ROWCOUNT_", CStr(PD_DATATABLE_DATACLEAN.Rows.Count))
                .Refresh()
            End If
        End With

        If PD_SYORI.sMenuRet = "MM0101" Then
            ' データ表示なし
            Exit Sub
        End If

        Try
            Dim gri As DataGridView
            Dim NumCount As Integer
            gri = CType(Me.Controls("DgvData"), DataGridView)
            NumCount = PD_DATATABLE_DATACLEAN.Rows.Count
            ' Row header width grows with the digits of the largest row number: 99 rows get room
            ' for 4 characters, 500 rows 5, 5000 rows 6, 50000 rows 8, and 100000 or more keep the
            ' current width.
            If NumCount < 100 Then
                gri.RowHeadersWidth = PF_STRINGWIDTH(gri.Font, "", 4)
            ElseIf NumCount < 1000 Then
                gri.RowHeadersWidth = PF_STRINGWIDTH(gri.Font, "", 5)
            ElseIf NumCount < 10000 Then
                gri.RowHeadersWidth = PF_STRINGWIDTH(gri.Font, "", 6)
            ElseIf NumCount < 100000 Then
                gri.RowHeadersWidth = PF_STRINGWIDTH(gri.Font, "", 8)
            Else
            End If

            ' Binding the filled table shows the rows; an exception during sizing or binding is
            ' caught without a message, and the cursor is still reset afterwards.
            gri.DataSource = PD_DATATABLE_DATACLEAN
        Catch ex As Exception

        End Try

        Cursor = Cursors.Default

    End Sub
End Class
