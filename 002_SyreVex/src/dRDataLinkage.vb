' Shows the rows of the SWDataLinkage table in a grid and, for the selected row, opens a dRProgres
' dialog that runs the linkage for its LinkageNo. Load first builds the grid columns from the
' Field entries in the settings XML, then binds the query result, so each column's Mapping must
' match a table column name. The PrintGo menu item and the OK button both lead to S_SMALL_LINKAGE.
' After the form is shown, S_FIELDID records column positions of PD_DATATABLE_PRINT and
' PD_DATATABLE_LINES in shared fields on a background task that nothing here awaits.
Imports VB = Microsoft.VisualBasic

Public Class dRDataLinkage

    Dim S_SETTINGNO As Integer = 0
    Public Property customSyori As String = ""
    Public Property customOwnerForm As Form

    Dim S_ADP As New OleDb.OleDbDataAdapter
    ''' <summary>
    ''' Filled once in Load and bound to the grid, so S_SMALL_LINKAGE reads LinkageNo back through
    ''' each row's DataRowView.
    ''' </summary>
    Dim S_TBLMENU As New DataTable
    Dim S_TBL As New DataTable

    ''' <summary>
    ''' Receives keys pressed in child controls because Load sets KeyPreview; number-pad keys and F5
    ''' leave without action, Up, Down and Return go to BasForm.PS_FORMKEYDOWN, and F12 closes the
    ''' form.
    ''' </summary>
    Private Sub dRDataLinkage_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown

        Select Case e.KeyCode
            Case Keys.NumPad0 To Keys.NumPad9
                Exit Sub
            Case Keys.Up, Keys.Down, Keys.Return
                Call BasForm.PS_FORMKEYDOWN(e, Me)
            Case Keys.F5
                Exit Sub
            Case Keys.F10
                e.Handled = True
            Case Keys.F12
                Me.Close()
        End Select

    End Sub

    Private Sub dRDataLinkage_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        '    xmlの取得（フォーム）
        Me.Name = "dRDataLinkage"

        Me.Font = BasConst.PD_FONT_PMENU
        ' Without this the form-level KeyDown handler would not see keys typed into the grid or
        ' buttons.
        Me.KeyPreview = True

        ' XMLからフォームタイトルの取得
        Me.Text = basXML.PF_GETXMLSELECTNODES(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "Text", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing).InnerText

        ' フォームの表示位置置とサイズ等を設定
        Call BasForm.PF_FORMCONTROLSET(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, Me.Name, Me, ToolTip1, Nothing)

        ' メニューを設定し、クリック時の処理を登録する
        Try
            Me.fncMenu.Font = Me.Font
            ' The result is ignored, so the handlers below are still attached to whatever items
            ' exist.
            If BasForm.PF_MENUSTRIPSET(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, Me.Name, "", Me.fncMenu, True) = False Then
            End If

            With Me.fncMenu
                ' Handlers go on top-level menu items and one level of their drop-down items;
                ' separators and other non-menu items are skipped, and every wired click passes
                ' the item's Tag to S_FUNCTION_RET.
                For Each ctr As ToolStripItem In .Items
                    If (TypeOf ctr Is ToolStripMenuItem) = False Then Continue For

                    AddHandler ctr.Click, AddressOf fncMenu_Click
                    For Each ctrM As ToolStripItem In DirectCast(ctr, ToolStripMenuItem).DropDownItems
                        If (TypeOf ctrM Is ToolStripMenuItem) = False Then Continue For
                        AddHandler ctrM.Click, AddressOf fncMenu_Click
                    Next
                Next
            End With
        Catch ex As Exception

        End Try

        ' グリッドの列の書式を設定
        Dim cnt As Integer
        Dim gridCol As DataGridViewTextBoxColumn
        Dim nodeGrd As Xml.XmlElement
        Dim lstNodeGrd As Xml.XmlNodeList

        ' One Field node per grid column, added in the order returned.
        lstNodeGrd = basXML.PF_GETXMLNODELIST(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name,
                                                "DataGridView", "Field", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
        cnt = 0

        ' 1文字あたりのサイズを算出 フォント幅に合わせる
        Dim strSize As Size = PF_FORMCONTROLSIZE(BasConst.PD_FONT_LIST, CN_CONTROLSIZE_CHECKSTRING, 0, Nothing)
        ' Average pixel width of one character, rounded to a whole pixel; for example, a check
        ' string of 10 characters measuring 80 px gives 8.
        Dim strwidths As Integer = strSize.Width / CN_CONTROLSIZE_CHECKSTRING.Length

        With gridLinkageList
            .Enabled = True

            .ScrollBars = ScrollBars.Both

            'ヘッダー表示フォント
            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
            ' For example, a 15 px list text gives an 18 px header.
            .ColumnHeadersHeight = PF_TEXTHEIGHT(PD_FONT_LIST) * 1.2

            ' ヘッダーの折り返し文字列の設定
            .ColumnHeadersDefaultCellStyle.WrapMode = DataGridViewTriState.False

            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .AlternatingRowsDefaultCellStyle.BackColor = Color.WhiteSmoke
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect
            ' Only the XML-defined columns appear; table columns without a matching Mapping stay
            ' hidden.
            .AutoGenerateColumns = False
            .AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.None

            For i As Integer = 0 To lstNodeGrd.Count - 1
                nodeGrd = lstNodeGrd(i)

                gridCol = New DataGridViewTextBoxColumn

                For j As Integer = 0 To lstNodeGrd(i).ChildNodes.Count - 1
                    Select Case lstNodeGrd(i).ChildNodes(j).Name
                        Case "Digit"
                            ' Width is characters times per-character width, for example 6 × 8 =
                            ' 48 px; a Digit of 0 keeps the column but hides it.
                            gridCol.Width = strwidths * CInt(lstNodeGrd(i).ChildNodes(j).InnerText)
                            If CInt(lstNodeGrd(i).ChildNodes(j).InnerText) = 0 Then
                                gridCol.Visible = False
                            Else
                                gridCol.Visible = True
                            End If

                        Case "Name"
                            ' The column Name is what the lookups by "LinkageNo" and "FormNo" use
                            ' later.
                            gridCol.Name = lstNodeGrd(i).ChildNodes(j).InnerText
                        Case "Text"
                            gridCol.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                            gridCol.HeaderText = lstNodeGrd(i).ChildNodes(j).InnerText
                        Case "Mapping"
                            ' Links the column to the table column of this name once DataSource is
                            ' set below.
                            gridCol.DataPropertyName = lstNodeGrd(i).ChildNodes(j).InnerText
                        Case "ToolTip"
                            gridCol.ToolTipText = lstNodeGrd(i).ChildNodes(j).InnerText
                        Case "Alignment"
                            ' "右" right-aligns and "中" centers; any other value, including an
                            ' empty one, left-aligns.
                            Select Case lstNodeGrd(i).ChildNodes(j).InnerText
                                Case "右"
                                    gridCol.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                                Case "中"
                                    gridCol.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                                Case Else
                                    gridCol.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                            End Select

                    End Select
                Next
                .Columns.Add(gridCol)
            Next

        End With
        ' フォームの表示位置置とサイズ等を設定
        ClientSize = New Size(gridLinkageList.Right + 8, gridLinkageList.Bottom + 10)
        Dim fmSize = FMMain.ClientSize

        Dim fmLocation = FMMain.PointToScreen(FMMain.ClientRectangle.Location)
        ' Caps the form at FMMain's client size and turns on scrolling for the clipped direction.
        If Me.Height > fmSize.Height Then
            Me.AutoSize = False
            Me.Height = fmSize.Height
            Me.VScroll = True
        End If
        If Me.Width > fmSize.Width Then
            Me.AutoSize = False
            Me.Width = fmSize.Width
            Me.HScroll = True
        End If
        ' Centers on FMMain's client area; for example, a client width of 1000 and a form width of
        ' 600 place the form 200 px in from its left edge.
        Me.Location = New Point(fmLocation.X + CInt((fmSize.Width - Me.Width) * 0.5), fmLocation.Y + CInt((fmSize.Height - Me.Height) * 0.5))

        ' リンケージ設定データを取得
        BasConst.PD_SQLWORK = "Select * From SWDataLinkage Order By LinkageNo"
        ' Rows arrive sorted by LinkageNo, so the grid and its first row follow that order.
        S_ADP = New OleDb.OleDbDataAdapter(BasConst.PD_SQLWORK, BasConst.PD_connection_DATA)
        S_ADP.Fill(S_TBLMENU)
        gridLinkageList.DataSource = S_TBLMENU

        ' The filled table stays bound after the adapter is disposed.
        S_ADP.Dispose()

        ' 先頭行へ
        Dim strSelectGrid As String = ""
        ' With no rows there is no current cell, and S_SMALL_LINKAGE then does nothing.
        If gridLinkageList.RowCount > 0 Then
            gridLinkageList.CurrentCell = gridLinkageList.Rows(0).Cells("LinkageNo")
        End If
        ' Keeps the grid out of the Tab order so Tab moves only between the other controls.
        gridLinkageList.TabStop = False

        ' Fill leaves the connection in the state it found it, so an already open connection is
        ' closed here.
        If PD_connection_DATA.State = ConnectionState.Open Then PD_connection_DATA.Close()

    End Sub


    Private Sub fncMenu_Click(Sender As Object, e As EventArgs)
        ' The Tag text is the command name matched in S_FUNCTION_RET, so menu Tags in the XML must
        ' use those exact names.
        S_FUNCTION_RET(DirectCast(Sender, ToolStripMenuItem).Tag.ToString)
    End Sub

    Private Sub S_FUNCTION_RET(Optional strRetSyori As String = Nothing)

        Try
            ' Unknown tags do nothing. Any exception from a run is shown in a message box.
            Select Case strRetSyori
                Case "PrintGo"
                    S_RET_LINKAGEGO()
                Case "Close"
                    Call Me.Close()
            End Select
        Catch ex As Exception
            MessageBox.Show(ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Shared by the PrintGo menu command and the OK button.
    ''' </summary>
    Private Sub S_RET_LINKAGEGO()

        ' リンケージする

        S_SMALL_LINKAGE()

    End Sub

    Private Sub S_SMALL_LINKAGE()

        Dim L_lngLinkageNo As Integer
        Dim L_I As Integer

        If gridLinkageList.CurrentCell Is Nothing Then Exit Sub

        L_I = gridLinkageList.CurrentCell.RowIndex
        ' Read from the bound row, not the cell, so this works even if the LinkageNo column is
        ' hidden; DirectCast needs the stored value to be a boxed Integer.
        L_lngLinkageNo = DirectCast(DirectCast(gridLinkageList.Rows(L_I).DataBoundItem, DataRowView)("LinkageNo"), Integer)

        Dim FMProgres As New dRProgres
        FMProgres.CustomOwnerForm = Me
        FMProgres.CustomSyori = "Linkage"
        FMProgres.CsLinkageSetting = L_lngLinkageNo
        FMProgres.CsLinkageAll = True
        ' Modal, so control returns here only after dRProgres closes.
        FMProgres.ShowDialog()

    End Sub


    ''' <summary>
    ''' Same action as the PrintGo menu item, but it is not wrapped in S_FUNCTION_RET's Try block.
    ''' </summary>
    Private Sub buttonOK_Click(sender As System.Object, e As System.EventArgs) Handles buttonOK.Click
        S_RET_LINKAGEGO()
    End Sub

    ''' <summary>
    ''' The form has already seen Enter through KeyPreview; marking it handled stops the grid's own
    ''' Enter handling, which would move to the next row.
    ''' </summary>
    Private Sub gridFormList_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles gridLinkageList.KeyDown
        Select Case e.KeyCode
            Case Keys.Enter
                e.Handled = True
        End Select

    End Sub


    Private Sub buttonOK_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles buttonOK.KeyDown
        Select Case e.KeyCode
            Case Keys.Enter
                e.Handled = True
        End Select

    End Sub

    ''' <summary>
    ''' Selects the first row whose displayed FormNo equals the typed text; if none matches, or the
    ''' grid is empty, focus goes back to the text box.
    ''' </summary>
    Private Sub textFormNo_Validated(sender As Object, e As EventArgs)

        Dim intI As Integer
        Dim intRowCnt As Integer = gridLinkageList.Rows.Count - 1

        For intI = 0 To intRowCnt
            If textFormNo.Text = gridLinkageList.Rows(intI).Cells("FormNo").FormattedValue.ToString Then
                gridLinkageList.CurrentCell = gridLinkageList.Rows(intI).Cells("FormNo")
                Exit Sub
            End If
        Next

        textFormNo.Focus()

    End Sub

    Private Sub textBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)

        ' Marking these characters handled keeps Return and Escape from being processed as typed
        ' input.
        If e.KeyChar = Chr(Keys.Return) OrElse e.KeyChar = Chr(Keys.Escape) Then
            e.Handled = True
            Return
        End If

    End Sub

    Private Sub textBox_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs)

        'テキストボックスに入ったら、すべて選択された状態にする
        Dim tb As TextBox = DirectCast(sender, TextBox)
        ' Selecting all lets the next keystroke replace the whole value.
        tb.SelectAll()

    End Sub

    Private Sub dRDataLinkage_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        ' Async Sub returns at its first Await, so Shown finishes before the column scan does.
        S_FIELDID()
    End Sub

    Private Async Sub S_FIELDID()

        ' Gives indices 0 to the mask row count; for example, 5 mask rows give slots 0 to 5, so
        ' columns F0 to F5 can be stored.
        ReDim PD_FNO(0 To PD_DATATABLE_MASKALL.Rows.Count)

        ' Runs on a thread-pool thread and writes shared fields that other code reads.
        Await Task.Run(Sub()
                           With PD_DATATABLE_PRINT
                               For Each cl As DataColumn In .Columns
                                   Select Case cl.ColumnName
                                       Case "D_No"
                                           PD_DATAFIELD_DNO = cl.Ordinal
                                       Case "W_No"
                                           PD_DATAFIELD_WNO = cl.Ordinal
                                       Case Else
                                           ' A column such as "F12" stores its ordinal in
                                           ' PD_FNO(12); names like "Flag" fail IsNumeric and are
                                           ' skipped.
                                           If cl.ColumnName.Substring(0, 1) = "F" Then
                                               If IsNumeric(cl.ColumnName.Substring(1)) Then
                                                   PD_FNO(cl.ColumnName.Substring(1)) = cl.Ordinal
                                               End If
                                           End If
                                   End Select
                               Next
                           End With

                           ' PD_DATATABLE_LINES is optional; when present its F columns are
                           ' scanned second, so for a field number found in both tables its
                           ' ordinal here replaces the one from PD_DATATABLE_PRINT.
                           If PD_DATATABLE_LINES Is Nothing = False Then
                               With PD_DATATABLE_LINES
                                   For Each cl As DataColumn In .Columns
                                       Select Case cl.ColumnName
                                           Case "L_No"
                                               PD_DATAFIELD_LNO = cl.Ordinal
                                           Case Else
                                               If cl.ColumnName.Substring(0, 1) = "F" Then
                                                   If IsNumeric(cl.ColumnName.Substring(1)) Then
                                                       PD_FNO(cl.ColumnName.Substring(1)) = cl.Ordinal
                                                   End If
                                               End If
                                       End Select
                                   Next
                               End With


                           End If

                       End Sub)

    End Sub

End Class
