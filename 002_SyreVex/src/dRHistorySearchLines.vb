' Shows the lines stored in DHDataLines for one W_No (customWNo) in a read-only grid that is built
' at load time and sized so the form fits around it. On Load the form takes its title and menu
' from the run-message XML and hooks every menu item's Click to fncMenu_Click. S_LOAD_MULTIDEFAULT
' then builds the columns from the field definitions in PD_DATATABLE_MASKDBL, binds the query
' result and resizes the grid and the form. A menu click passes the item's Tag to S_FUNCTION_RET,
' where only "Close" does anything. customWNo must be set before the form loads, because the query
' reads it during Load.
Imports System.Data.OleDb
Public Class dRHistorySearchLines
    Public Property customFORMSET As Boolean = False
    ''' <summary>
    ''' Line number filter for the DHDataLines query in S_LOAD_MULTIDEFAULT; it is read once, at
    ''' Load, so later changes have no effect on the shown rows.
    ''' </summary>
    Public Property customWNo As Integer = 0
    Dim S_MENUSET As String = ""
    ''' <summary>
    ''' Name given to the grid created in S_LOAD_MULTIDEFAULT.
    ''' </summary>
    Const S_DGV As String = "LineGrid"

    ''' <summary>
    ''' Draws a 1-based row number in each row header, right-aligned and vertically centred, inset
    ''' by 2 pixels from the cell edges.
    ''' </summary>
    Private Sub GridView_CellPainting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs)
        ' A negative column index means the row-header cell, and a non-negative row index leaves
        ' out the column-header row and the top-left corner cell.
        If e.ColumnIndex < 0 And e.RowIndex >= 0 Then

            ' The default parts are painted first so that the number is drawn on top of the header
            ' background.
            e.Paint(e.ClipBounds, DataGridViewPaintParts.All)

            Dim rect As Drawing.Rectangle = e.CellBounds
            rect.Inflate(-2, -2)  '内側に縮める

            TextRenderer.DrawText(e.Graphics, (e.RowIndex + 1).ToString(), e.CellStyle.Font, rect, e.CellStyle.ForeColor, TextFormatFlags.Right Or TextFormatFlags.VerticalCenter)

            ' Marking the event handled stops the grid from painting the cell again over the
            ' number.
            e.Handled = True
        End If
    End Sub

    Private Sub FRLines_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' フォントの設定
        Me.Text = PF_GETXMLSTRING(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "Text")
        Me.Font = PD_FONT_LIST

        ' メニューの設定
        PF_MENUSTRIPSET(PD_SYSTEM_SETTING.sRunMessageXML, Me.Name, "", fncMenu)

        ' メニュー、ナビゲーションのステップイベントを設定
        With fncMenu
            ' Both top-level items and their direct drop-down items go to the same handler, and
            ' the Tag decides the action; deeper sub-menus are not wired.
            For li_lp As Integer = 0 To .Items.Count - 1
                AddHandler .Items(li_lp).Click, AddressOf fncMenu_Click

                For li_lp1 As Integer = 0 To CType(.Items(li_lp), ToolStripMenuItem).DropDownItems.Count - 1
                    AddHandler CType(.Items(li_lp), ToolStripMenuItem).DropDownItems(li_lp1).Click, AddressOf fncMenu_Click
                Next
            Next
        End With

        'ヘッダー情報
        S_LOAD_MULTIDEFAULT()
    End Sub

    ''' <summary>
    ''' メニュー制御処理
    ''' </summary>
    ''' <param name="Sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub fncMenu_Click(ByVal Sender As Object, ByVal e As EventArgs)
        ' The clicked item's Tag string is the command name passed on to S_FUNCTION_RET.
        S_FUNCTION_RET(CType(Sender, System.Windows.Forms.ToolStripMenuItem).Tag.ToString)
    End Sub

    ''' <summary>
    ''' ファンクション処理部分
    ''' </summary>
    ''' <param name="strRetSyori">処理引数</param>
    ''' <remarks></remarks>
    Private Sub S_FUNCTION_RET(Optional strRetSyori As String = Nothing)
        ' Only "Close" is handled; any other Tag, or Nothing, matches no case and does nothing.
        Select Case strRetSyori
            Case "Close"
                ' 終了
                Me.Close()
                Me.Dispose()
        End Select
    End Sub

    ''' <summary>
    ''' 物件情報ヘッダーのセット
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub S_LOAD_MULTIDEFAULT()
        Dim drMax As New DataTable
        Dim li_lp1, li_MaxRows As Integer

        Dim LI_JUSIZE As Integer = 0
        Dim li_Height As Integer = 0
        Dim lmn_CDC As New CS_DATAGRIDVIEW

        Dim FCell As DataGridViewColumn
        Dim txtCol As DataGridViewTextBoxColumn
        Dim ChkCol As DataGridViewCheckBoxColumn
        Dim Cell As DataGridViewColumn
        Dim li_no As Integer = 0
        Dim Lc_MenuDef As String
        Dim lm As New ToolStripMenuItem

        lmn_CDC.Font = Me.Font
        lmn_CDC.EditMode = DataGridViewEditMode.EditOnEnter
        lmn_CDC.Name = S_DGV
        With lmn_CDC
            ' The grid joins the form before the Try, so it stays on the form even if column setup
            ' or the query fails.
            Me.Controls.Add(lmn_CDC)
        End With

        Try

            With lmn_CDC
                .Enabled = True
                .ScrollBars = ScrollBars.Both
                .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
                li_Height = .ColumnHeadersHeight
                .AllowUserToAddRows = False
                .AllowUserToDeleteRows = False
                .AlternatingRowsDefaultCellStyle.BackColor = Color.LightGray
                .AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCellsExceptHeaders
                .EditMode = DataGridViewEditMode.EditOnEnter

                txtCol = New DataGridViewTextBoxColumn()
                .Columns.Add(txtCol)

                FCell = .Columns(.Columns.Count - 1)
                With FCell
                    .Name = "AutoNo"
                    .DataPropertyName = "AutoNo"
                    .Visible = False
                End With

                If PD_SYORI.sMenuRet <> "MS0401" Then
                    'プレミアムでない場合、W_No入力不要
                    txtCol = New DataGridViewTextBoxColumn()
                    FCell = .Columns(.Columns.Count - 1)
                    With FCell
                        .Name = "W_No"
                        .DataPropertyName = "W_No"
                        .Visible = False
                    End With

                End If

                txtCol = New DataGridViewTextBoxColumn()
                FCell = .Columns(.Columns.Count - 1)
                With FCell
                    .Name = "D_No"
                    .DataPropertyName = "D_No"
                    .Visible = False
                End With

                txtCol = New DataGridViewTextBoxColumn()
                FCell = .Columns(.Columns.Count - 1)
                With FCell
                    .Name = "L_No"
                    .DataPropertyName = "L_No"
                    .Visible = False
                End With

                ' Each row of this table defines one data column: F_No, F_Name, F_Type, F_Leng and
                ' F_InputMask drive name, header, kind, width and format.
                drMax = PD_DATATABLE_MASKDBL

                For li_lp1 = 0 To drMax.Rows.Count - 1

                    'カラム定義
                    li_no = drMax.Rows(li_lp1)("F_No").ToString
                    Lc_MenuDef = drMax.Rows(li_lp1)("F_Setting").ToString

                    If drMax.Rows(li_lp1)("F_Type").ToString = "チェック" Then
                        ' The value 4 only marks a check-type field so that the Select below
                        ' creates a checkbox column; every other type gets a text column.
                        li_MaxRows = 4
                    Else
                        li_MaxRows = 1
                    End If

                    Select Case li_MaxRows
                        Case 4
                            ChkCol = New DataGridViewCheckBoxColumn()
                            ChkCol.FlatStyle = FlatStyle.Flat
                            .Columns.Add(ChkCol)
                        Case Else
                            txtCol = New DataGridViewTextBoxColumn()
                            .Columns.Add(txtCol)
                    End Select

                    Cell = .Columns(.Columns.Count - 1)
                    With Cell
                        ' Name and DataPropertyName are "F" plus F_No padded to three digits (F_No
                        ' 7 gives F007), so the column binds to the DHDataLines field of that
                        ' name.
                        .Name = "F" & Format(CInt(drMax.Rows(li_lp1)("F_No").ToString), "000")
                        .HeaderText = drMax.Rows(li_lp1)("F_Name").ToString
                        .DataPropertyName = "F" & Format(CInt(drMax.Rows(li_lp1)("F_No").ToString), "000")
                        ' Width comes from PF_FORM_STRINGSIZE for F_Leng characters in the form
                        ' font, and the widths are summed for the grid width.
                        .Width = PF_FORM_STRINGSIZE(Me, Me.Font, CInt(drMax.Rows(li_lp1)("F_Leng").ToString)).Width
                        LI_JUSIZE = LI_JUSIZE + .Width
                        Select Case drMax.Rows(li_lp1)("F_Type").ToString
                            Case "数値"
                                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                            Case "日付"
                                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                                .DefaultCellStyle.Format = "yyyy/MM/dd"
                            Case "チェック"
                                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                            Case Else
                                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                        End Select

                        ' A non-empty input mask replaces any format set above, including the
                        ' yyyy/MM/dd date format.
                        If drMax.Rows(li_lp1)("F_InputMask").ToString <> "" Then
                            .DefaultCellStyle.Format = drMax.Rows(li_lp1)("F_InputMask").ToString
                        End If

                        .ReadOnly = False

                        .SortMode = DataGridViewColumnSortMode.NotSortable
                        ' Tag keeps the integer F_No of the column.
                        .Tag = li_no
                    End With

                    ' The shared PD_CONTROLCOUNT rises by one per defined field.
                    PD_CONTROLCOUNT = PD_CONTROLCOUNT + 1
                Next

                ' バリデート用関連付け
                Dim lc_Table As New DataTable
                Dim lc_SQL As String
                Dim LM_data As OleDbDataAdapter

                ' 一覧定義の取得
                lc_SQL = "Select * From DHDataLines Where W_No=" & customWNo & " Order By L_No"
                ' Rows come ordered by L_No for the W_No in customWNo, through the shared data
                ' connection.
                LM_data = New OleDbDataAdapter(lc_SQL, PD_connection_DATA)
                LM_data.Fill(lc_Table)

                .DataSource = lc_Table

                For li_lp1 = 0 To .ColumnCount - 1
                    Select Case .Columns(li_lp1).DataPropertyName
                        Case "AutoNo", "D_No", "L_No", "W_No", StrConv("W_No", VbStrConv.Uppercase)
                            .Columns(li_lp1).Visible = False
                    End Select
                Next

                'ヘッダーの高さ
                .ColumnHeadersHeight = .Rows(0).Height

                ' The header row is first set to the height of the first data row, so an empty
                ' result raises an exception here and the Catch shows it. The width adds the row
                ' header and one pixel per column to the field widths: fields of 100 and 80, a
                ' header of 41 and 10 columns give 231.
                LI_JUSIZE = LI_JUSIZE + .RowHeadersWidth + .ColumnCount
                ' Every row is counted at the first row's height: 5 rows of 22 plus a 22 header
                ' give 132, before the scroll bar is added.
                li_Height = (.RowCount * .Rows(0).Height) + .ColumnHeadersHeight

                ' Placing the grid at the menu's height keeps it just below the menu strip.
                .Top = fncMenu.Height
                .Size = New Size(LI_JUSIZE + SystemInformation.VerticalScrollBarWidth, li_Height + SystemInformation.HorizontalScrollBarHeight)
                .Refresh()
                ' The columns were set editable during the build, but the grid as a whole ends up
                ' read-only.
                .ReadOnly = True
            End With
            ' The form's client area is the grid's size plus PD_PANELMARGIN, with the menu height
            ' included vertically.
            ClientSize = New Size(lmn_CDC.Width + PD_PANELMARGIN, lmn_CDC.Height + PD_PANELMARGIN + lmn_CDC.Top)

        Catch ex As Exception
            ' Any failure in building or filling the grid is shown with the form title, and the
            ' form stays open.
            MessageBox.Show(ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try
    End Sub


End Class
