''' <summary>
''' A read-only history grid of DHData records for one registration number (customDNO). It lets the
''' user filter them, open their line details, or return one work number (customWNO) to the caller.
''' Load sets the caption, the size and the menu handlers. Shown builds the grid: fixed columns plus
''' one column per PD_DATATABLE_MASKALL row. It then applies any saved layout from SMGridLayout and
''' fills S_TBL; if no record exists, the form closes at once. Menu items send their Tag text
''' through fncMenu_Click to S_FUNCTION_RET. The search, copy and lines commands read the current
''' grid cell or row. Layout save and reset write to or clear the same SMGridLayout rows that Shown
''' reads back.
''' </summary>
Public Class dRHistorySearch
    Private WithEvents dgvRead As New CS_DATAGRIDVIEW
    Public Property customDNO As Integer = 0
    Public Property customWNO As Integer = 0
    Private S_TBL As DataTable
    Private Const C_SYORI As String = "HistorySearch"

    Private Sub dRFindHistory_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        '項目名設定
        Me.Text = PF_GETXMLSTRING(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "Text")
        '画面精製設定
        Me.Font = PD_FONT_POPUP
        ' The default size is 200 pixels smaller than the main form's client area in each
        ' direction. The offset of 100 starts the form inside the main window; a saved layout
        ' applied in Shown can replace both.
        Me.Size = New Drawing.Size(FMMain.ClientSize.Width - 200, FMMain.ClientSize.Height - 200)
        Me.Location = New Drawing.Point(FMMain.Location.X + 100, FMMain.Location.Y + 100)
        ' The Lines item is removed before the handler loop, so only the items that remain get
        ' wired.
        PF_MENUSTRIPSET(PD_SYSTEM_SETTING.sRunMessageXML, Me.Name, "", Me.fncMenu, False)
        If PD_SYSTEM_SETTING.sLinesCheck = False Then Me.fncMenu.Items.RemoveByKey("Lines")
        With Me.fncMenu
            ' Wires the top-level items and one level of their drop-down items to the same click
            ' handler; deeper submenus are not wired here.
            For i1 As Integer = 0 To .Items.Count - 1
                AddHandler .Items(i1).Click, AddressOf fncMenu_Click
                For i2 As Integer = 0 To CType(.Items(i1), ToolStripMenuItem).DropDownItems.Count - 1
                    AddHandler CType(.Items(i1), ToolStripMenuItem).DropDownItems(i2).Click, AddressOf fncMenu_Click
                Next
            Next
        End With
    End Sub

    ''' <summary>
    ''' Keeps the grid filling the client area below the menu strip whenever the form is resized,
    ''' including after a saved size is applied in Shown.
    ''' </summary>
    Private Sub dRHistorySearch_Resize(sender As Object, e As EventArgs) Handles MyBase.Resize
        dgvRead.Width = Me.ClientSize.Width
        dgvRead.Height = Me.ClientSize.Height - Me.fncMenu.Height
    End Sub


    Private Sub dRHistorySearch_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        Dim TMP_TBL As New DataTable
        Dim BASENO As Integer = 0
        Dim ScrooBar As Integer = 0
        Dim ScrooBarHeight As Integer = 0
        Dim strBUFF As New ToolStripMenuItem
        Dim PSMASKID As Integer = 0

        ' The name is set so that later code can look the grid up through Me.Controls("dgvRead").
        dgvRead.Name = "dgvRead"
        Me.Controls.Add(dgvRead)
        dgvRead.Top = Me.fncMenu.Height
        dgvRead.Width = Me.ClientSize.Width
        dgvRead.Height = Me.ClientSize.Height - Me.fncMenu.Height
        'datagridview初期設定
        dgvRead.Font = PD_FONT_LIST
        dgvRead.EditMode = DataGridViewEditMode.EditOnEnter
        With dgvRead
            .Enabled = True
            .ReadOnly = True
            .ScrollBars = ScrollBars.Both
            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
            ScrooBarHeight = .ColumnHeadersHeight
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .AlternatingRowsDefaultCellStyle.BackColor = Color.LightGray
            .AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.None
            ' Each row of this mask table becomes one grid column, in table order, between the
            ' registration number column and the work number column.
            TMP_TBL = PD_DATATABLE_MASKALL
            Dim CF As DataGridViewTextBoxColumn
            '==============================================================
            '画面表示列構築
            '==============================================================
            '----------------------------------------------
            '印刷日時列作成------------------------------
            CF = New DataGridViewTextBoxColumn
            ' Every column is bound through DataPropertyName, so it fills only when the query in
            ' Shown or S_RET_SEARCH returns a field with that exact name.
            .Columns.Add(CF)
            With .Columns(.Columns.Count - 1)
                .Name = "Print_Date"
                .HeaderText = "印刷日時"
                .DisplayIndex = BASENO
                .DataPropertyName = "Print_Date"
                .DefaultCellStyle.Format = "yyyy/MM/dd"
                .Width = PF_FORM_STRINGSIZE(Me, PD_FONT_LIST, 12).Width
                ScrooBar += .Width
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                .SortMode = DataGridViewColumnSortMode.Automatic
                .Tag = 506
            End With
            BASENO += 1
            '----------------------------------------------
            '登録番号列作成------------------------------
            CF = New DataGridViewTextBoxColumn
            .Columns.Add(CF)
            With .Columns(.Columns.Count - 1)
                .Name = "D_No"
                .DisplayIndex = BASENO
                .HeaderText = "登録番号"
                .DataPropertyName = "D_No"
                .Width = PF_FORM_STRINGSIZE(Me, PD_FONT_LIST, 8).Width
                ScrooBar += .Width
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                .ReadOnly = True
                .SortMode = DataGridViewColumnSortMode.Automatic
                .Tag = PSMASKID
            End With
            BASENO += 1
            '----------------------------------------------
            '帳票項目の分繰り返し
            For Cnt As Integer = 0 To TMP_TBL.Rows.Count - 1
                ' F_No is read through ToString and CInt, so a null or non-numeric value throws
                ' here and stops the grid build.
                Dim sMASKID As Integer = CInt(TMP_TBL.Rows(Cnt).Item("F_No").ToString)
                Dim sLYOUty As Integer = 1
                CF = New DataGridViewTextBoxColumn
                .Columns.Add(CF)
                With .Columns(.Columns.Count - 1)
                    ' The name and bound field are F plus the three-digit F_No; for example F_No 7
                    ' gives F007. S_RET_SEARCH builds the same name when it filters on this field.
                    .Name = "F" & Format(CInt(TMP_TBL.Rows(Cnt).Item("F_No").ToString), "000")
                    .DisplayIndex = BASENO
                    .HeaderText = TMP_TBL.Rows(Cnt).Item("F_Name").ToString
                    .DataPropertyName = "F" & Format(CInt(TMP_TBL.Rows(Cnt).Item("F_No").ToString), "000")
                    ' The width comes from PF_FORM_STRINGSIZE given the field's F_Leng character
                    ' count in the list font.
                    .Width = PF_FORM_STRINGSIZE(Me, PD_FONT_LIST, CInt(TMP_TBL.Rows(Cnt).Item("F_Leng").ToString)).Width
                    ScrooBar += .Width
                    ' The alignment follows F_Type: numeric right, date and date-time centred,
                    ' everything else left. The checkbox type keeps the default alignment.
                    Select Case TMP_TBL.Rows(Cnt).Item("F_Type").ToString
                        Case "数値"
                            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                        Case "日付"
                            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                        Case "チェック"
                        Case "日時"
                            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                        Case Else
                            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                    End Select
                    .SortMode = DataGridViewColumnSortMode.NotSortable
                    Select Case sLYOUty
                        Case 6, 7, 8
                    End Select
                    ' Tag holds the field's F_No. The fixed columns get 506, 0, 501 and 999.
                    .Tag = sMASKID
                End With
                BASENO += 1
            Next
            '----------------------------------------------
            '作業連番列作成------------------------------
            PSMASKID = 501
            CF = New DataGridViewTextBoxColumn
            .Columns.Add(CF)
            With .Columns(.Columns.Count - 1)
                .Name = "W_No"
                .DisplayIndex = BASENO
                .HeaderText = "作業連番"
                .DataPropertyName = "W_No"
                .Width = PF_FORM_STRINGSIZE(Me, PD_FONT_LIST, 8).Width
                ScrooBar += .Width
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                .ReadOnly = True
                .SortMode = DataGridViewColumnSortMode.NotSortable
                .Tag = PSMASKID
            End With
            BASENO += 1
            '----------------------------------------------
            'AutoNo作成----------------------------------
            PSMASKID = 999
            CF = New DataGridViewTextBoxColumn
            .Columns.Add(CF)
            With .Columns(.Columns.Count - 1)
                .Name = "AutoNo"
                .DisplayIndex = BASENO
                .HeaderText = "AutoNo"
                .DataPropertyName = "AutoNo"
                .Width = PF_FORM_STRINGSIZE(Me, PD_FONT_LIST, 8).Width
                ScrooBar += .Width
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                .ReadOnly = True
                .SortMode = DataGridViewColumnSortMode.NotSortable
                .Tag = PSMASKID
                .Visible = False
            End With
        End With

        'GRIDのレイアウト設定読込み
        If PD_SYSTEM_SETTING.sGridLayout = True Then
            Dim tblGrid As New DataTable
            ' Rows are read in ColumnID order, so the size (-11) and location (-12) rows come
            ' before the column rows 0, 1, 2 and so on written by S_RET_LAYOUTSAVE.
            PD_SQLWORK = "SELECT * FROM SMGridLayout Where MenuRet='HistorySearch' Order By ColumnID"
            Dim TMP_ADP As New System.Data.OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
            Dim ColID As Integer
            Dim ColNM As String = ""
            TMP_ADP.Fill(tblGrid)
            If tblGrid.Rows.Count > 0 Then
                Try
                    For Cnt As Integer = 0 To tblGrid.Rows.Count - 1
                        ColID = CInt(tblGrid.Rows(Cnt).Item("ColumnID").ToString)
                        ColNM = tblGrid.Rows(Cnt).Item("ColumnName").ToString
                        Debug.Print(ColNM)
                        Select Case ColID
                            Case -11
                                ' S_RET_LAYOUTSAVE stores the form width in ColumnWidth and the
                                ' height in RowHeight, so the pairing here matches.
                                Me.Width = CInt(tblGrid.Rows(Cnt).Item("ColumnWidth").ToString)
                                Me.Height = CInt(tblGrid.Rows(Cnt).Item("RowHeight").ToString)
                            Case -12
                                ' The X position is stored in ColumnWidth and the Y position in
                                ' RowHeight, so Point(ColumnWidth, RowHeight) restores (X, Y).
                                Me.Location = New Point(CInt(tblGrid.Rows(Cnt).Item("ColumnWidth").ToString), CInt(tblGrid.Rows(Cnt).Item("RowHeight").ToString))
                            Case 0
                                ' ColumnID 0 is the first grid column and is applied without the
                                ' W_No check in the other branch.
                                dgvRead.Columns(ColNM).Width = CInt(tblGrid.Rows(Cnt).Item("ColumnWidth").ToString)
                                dgvRead.Columns(ColNM).Visible = CBool(tblGrid.Rows(Cnt).Item("ColumnVew").ToString)
                            Case Else
                                '作業連番非表示
                                If PD_SYORI.sMenuRet = "MS0101" AndAlso ColNM = "W_No" Then

                                Else
                                    ' A column is found by its saved name, not its ID. If the name
                                    ' no longer exists, the Nothing result throws, the Catch ends
                                    ' the loop, and no later saved rows are applied.
                                    dgvRead.Columns(ColNM).Width = CInt(tblGrid.Rows(Cnt).Item("ColumnWidth").ToString)
                                    dgvRead.Columns(ColNM).Visible = CBool(tblGrid.Rows(Cnt).Item("ColumnVew").ToString)
                                End If


                        End Select
                    Next
                Catch ex As Exception

                End Try
                dgvRead.Columns("AutoNo").Visible = False
            End If
            tblGrid.Dispose()
            TMP_ADP.Dispose()
        End If

        S_TBL = New DataTable
        Dim S_SQL As String = ""
        If PD_SYSTEM_SETTING.sLinesCheck = True Then
            ' With lines enabled, the LEFT JOIN plus the L_No=1 filter keeps only records joined
            ' to a line numbered 1. Records without such a line drop out.
            S_SQL = "SELECT DHData.AutoNo, DHData.Print_Date, DHData.D_No," & PD_MASKLIST_ALL & ",DHData.W_No From DHData LEFT JOIN DHDataLines ON DHData.W_No = DHDataLines.W_No Where (DHDataLines.L_No=1) And (DHData.D_No=" & customDNO & ") Order by DHData.Print_Date Desc"
        Else
            S_SQL = "SELECT DHData.AutoNo, DHData.Print_Date, DHData.D_No," & PD_MASKLIST_ALL & ",DHData.W_No From DHData Where (DHData.D_No=" & customDNO & ") Order by DHData.Print_Date Desc"
        End If
        Dim S_ADP As New System.Data.OleDb.OleDbDataAdapter(S_SQL, PD_connection_DATA)
        ' Results are newest first by Print_Date. The grid's sortable columns, Print_Date and
        ' D_No, can be re-sorted by the user.
        S_ADP.Fill(S_TBL)
        If S_TBL.Rows.Count = 0 Then
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function", "Item" & PF_XMLSTRING_INDEX("Search"), "MsgBox" & PF_XMLSTRING_INDEX("RowsNothing"))
            ' With no history for customDNO, the user gets the no-rows message and the form closes
            ' from inside its own Shown event.
            Me.Close()
        Else
            With CType(Me.Controls("dgvRead"), DataGridView)
                .DataSource = S_TBL
                .ReadOnly = True
            End With
        End If

    End Sub

    '************************************************************************************************

    Private Sub fncMenu_Click(sender As Object, e As EventArgs)
        Try
            ' The clicked item's Tag is the command key. A missing Tag or non-menu sender throws
            ' and is swallowed, so the click does nothing.
            S_FUNCTION_RET(CType(sender, ToolStripMenuItem).Tag.ToString)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub S_FUNCTION_RET(Optional ByVal strRetSyori As String = Nothing)

        ' Tags that match no case are ignored.
        Select Case strRetSyori
            Case "Copy" : S_RET_COPY()
            Case "Lines" : S_RET_LINES()
            Case "Search" : S_RET_SEARCH()
            Case "LayoutSave" : S_RET_LAYOUTSAVE()
            Case "LayoutReset" : S_RET_LAYOUTRESET()
            Case "Close" : Me.Close() : Me.Dispose()
        End Select

    End Sub

    Private Sub S_RET_LAYOUTSAVE()

        ' Exits on an empty grid, because the column loop reads Rows(0).Height for every saved
        ' column.
        If CType(Me.Controls("dgvRead"), CS_DATAGRIDVIEW).Rows.Count = 0 Then Exit Sub
        If MsgBoxResult.No = PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function", "Item" & PF_XMLSTRING_INDEX("Other"), "DropDownItem" & PF_XMLSTRING_INDEX("LayoutSave"), "MsgBox" & PF_XMLSTRING_INDEX("Run")) Then Exit Sub
        'DBに保存
        '一旦前のを消す
        PS_GRIDLAYOUT_TABLE()
        ' All earlier rows for this screen are deleted first, so each save leaves one FormSize
        ' row, one FormLocation row and one row per column.
        PD_SQLWORK = "Delete From SMGridLayout Where MenuRet='HistorySearch'"
        PF_EXECUTENONQUERY(PD_SQLWORK)
        With CType(Me.Controls("dgvRead"), CS_DATAGRIDVIEW)
            Try
                'フォームの最終を記録
                PD_SQLWORK = "INSERT INTO SMGridLayout (MenuRet,ColumnID,ColumnName,RowHeight,ColumnWidth,ColumnVew) "
                ' The form height goes to RowHeight and the width to ColumnWidth, which is the
                ' pairing Shown reads back for ID -11.
                PD_SQLWORK = PD_SQLWORK & "VALUES ('HistorySearch',-11,'FormSize'," & Me.Height & "," & Me.Width & ",0)"
                PF_EXECUTENONQUERY(PD_SQLWORK)
                '画面の座標も
                PD_SQLWORK = "INSERT INTO SMGridLayout (MenuRet,ColumnID,ColumnName,RowHeight,ColumnWidth,ColumnVew) "
                PD_SQLWORK = PD_SQLWORK & "VALUES ('HistorySearch',-12,'FormLocation'," & Me.Location.Y.ToString & "," & Me.Location.X.ToString & ",0)"
                PF_EXECUTENONQUERY(PD_SQLWORK)
                '列幅を記録
                For iCnt As Integer = 0 To .Columns.Count - 1
                    PD_SQLWORK = "INSERT INTO SMGridLayout (MenuRet,ColumnID,ColumnName,RowHeight,ColumnWidth,ColumnVew) "
                    ' ColumnID is the column's index in the Columns collection, not its display
                    ' position. Visible is written as its Boolean text, which Shown converts back
                    ' with CBool.
                    PD_SQLWORK = PD_SQLWORK & "VALUES ('HistorySearch'," & iCnt & ",'" & .Columns(iCnt).Name & "'," & .Rows(0).Height & "," & .Columns(iCnt).Width & "," & .Columns(iCnt).Visible & ")"
                    PF_EXECUTENONQUERY(PD_SQLWORK)
                Next
            Catch ex As Exception
                ' An insert failure stops the remaining inserts. The completion message at the end
                ' is still shown, and the rows deleted above are not restored.
                MsgBox(Err.Description)
            End Try
        End With

        PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function", "Item" & PF_XMLSTRING_INDEX("Other"), "DropDownItem" & PF_XMLSTRING_INDEX("LayoutSave"), "MsgBox" & PF_XMLSTRING_INDEX("End"))

    End Sub

    Private Sub S_RET_LAYOUTRESET()

        If MsgBoxResult.No = PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function", "Item" & PF_XMLSTRING_INDEX("Other"), "DropDownItem" & PF_XMLSTRING_INDEX("LayoutReset"), "MsgBox" & PF_XMLSTRING_INDEX("Run")) Then Exit Sub
        'DBのレイアウト消去
        PS_GRIDLAYOUT_TABLE()
        ' Only the saved rows are removed. The form closes, and the next opening uses the default
        ' layout built in Load and Shown.
        PD_SQLWORK = "Delete From SMGridLayout Where MenuRet='HistorySearch'"
        PF_EXECUTENONQUERY(PD_SQLWORK)
        Me.Close()
        Me.Dispose()

    End Sub

    Private Sub S_RET_COPY()

        If MsgBoxResult.No = PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function", "Item" & PF_XMLSTRING_INDEX("Copy"), "MsgBox" & PF_XMLSTRING_INDEX("Run")) Then Exit Sub
        With dgvRead
            ' The work number is taken from the current row, so sorting or filtering does not
            ' change which record is returned.
            Me.customWNO = CInt(.Rows(.CurrentRow.Index).Cells("W_No").Value.ToString)
        End With
        ' The OK result, with customWNO set just above, is how the chosen work number reaches
        ' whoever opened this form.
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
        Me.Dispose()

    End Sub

    Private Sub S_RET_LINES()
        If PD_SYSTEM_SETTING.sLinesCheck = True Then
            Dim dLIN As New dRHistorySearchLines
            Try
                With dgvRead
                    ' FormattedValue is used as the W_No text. A missing current row or a
                    ' non-numeric value throws and shows the grid-open message instead of the
                    ' lines dialog.
                    dLIN.customWNo = CInt(.Rows(.CurrentRow.Index).Cells("W_No").FormattedValue.ToString)
                End With
                dLIN.ShowDialog()
            Catch ex As Exception
                PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "FRLines", "Form", "MsgBox" & PF_XMLSTRING_INDEX("GridOpen"))
            End Try
        End If
    End Sub

    Private Sub S_RET_SEARCH()

        If CType(Me.Controls("dgvRead"), DataGridView).Rows.Count = 0 Then PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function", "Item" & PF_XMLSTRING_INDEX("Search"), "MsgBox" & PF_XMLSTRING_INDEX("RowsNothing")) : Exit Sub
        Dim dFSRC As New dRHistorySearchFind
        Try
            With dgvRead
                ' The find dialog starts with the bound field name of the current column, for
                ' example D_No or F007.
                dFSRC.customField = .Columns(.CurrentCell.ColumnIndex).DataPropertyName
            End With
            If Windows.Forms.DialogResult.OK = dFSRC.ShowDialog Then
                Dim wDNP As Boolean = False
                Dim wCOLNM As String = ""
                Dim wDATATYPE As String = ""
                Dim wCODE As String = ""
                ' The fixed cases match the header texts of the fixed columns. Any other value is
                ' looked up by F_Name, which is also each mask column's HeaderText, to get its
                ' Fnnn name, type and F_Dnp flag.
                Select Case dFSRC.customField
                    Case "登録番号"
                        wCOLNM = "DHData.D_No" : wDATATYPE = "数値"
                    Case "印刷日時"
                        wCOLNM = "Print_Date" : wDATATYPE = "日付"
                    Case "作業連番"
                        wCOLNM = "DHData.W_No" : wDATATYPE = "数値"
                    Case Else
                        For Cnt As Integer = 0 To PD_DATATABLE_MASKALL.Rows.Count - 1
                            If PD_DATATABLE_MASKALL.Rows(Cnt).Item("F_Name").ToString = dFSRC.customField Then
                                wCOLNM = "F" & CInt(PD_DATATABLE_MASKALL.Rows(Cnt).Item("F_No").ToString).ToString("000")
                                wDATATYPE = PD_DATATABLE_MASKALL.Rows(Cnt).Item("F_Type").ToString
                                If PD_DATATABLE_MASKALL.Rows(Cnt).Item("F_Dnp").ToString = "True" Then wDNP = True
                                Exit For
                            End If
                        Next
                End Select
                ' wSEN collects the WHERE condition and starts as the bare column name. wCOLNM
                ' stays the bare name for the added Is Null clauses.
                Dim wSEN As String = wCOLNM
                Dim wQUOTE As String = ""
                ' wQUOTE is never put into the SQL. It only tells S_SEARCHVALUE which type to
                ' convert the value to: # for dates, an empty string for numbers and unlisted
                ' types.
                Select Case wDATATYPE
                    Case "文字列", "メモ", "メモ画像"
                        wQUOTE = "'"
                    Case "日付", "日時"
                        wQUOTE = "#"
                End Select

                Dim wPARAM As Object = Nothing
                Select Case dFSRC.customEnzan
                    Case "一致"
                        ' A checkbox comparison is written into the SQL directly as a True or
                        ' False literal, so no parameter is added for it.
                        If wDATATYPE = "チェック" Then
                            If dFSRC.customString = "チェックなし" Then
                                wSEN = wSEN & " = False"
                            Else
                                wSEN = wSEN & " = True"
                            End If
                        Else
                            wSEN = wSEN & " = ?"
                            wPARAM = S_SEARCHVALUE(wQUOTE, dFSRC.customString)
                        End If
                    Case "不一致"
                        ' Each negated or upper-bound case also adds "Or column Is Null", so
                        ' records with an empty field are included.
                        wSEN = wSEN & " <> ?" & " Or " & wCOLNM & " Is Null"
                        wPARAM = S_SEARCHVALUE(wQUOTE, dFSRC.customString)
                    Case "先頭一致"
                        wSEN = wSEN & " Like ?"
                        ' Pattern cases pass the raw text with % wildcards as the single ?
                        ' parameter. For example, "AB" gives "AB%" for a starts-with match and
                        ' "%AB%" for a contains match.
                        wPARAM = dFSRC.customString & "%"
                    Case "先頭不一致"
                        wSEN = wSEN & " Not Like ?" & " Or " & wCOLNM & " Is Null"
                        wPARAM = dFSRC.customString & "%"
                    Case "後方一致"
                        wSEN = wSEN & " Like ?"
                        wPARAM = "%" & dFSRC.customString
                    Case "後方不一致"
                        wSEN = wSEN & " Not Like ?" & " Or " & wCOLNM & " Is Null"
                        wPARAM = "%" & dFSRC.customString
                    Case "含む"
                        wSEN = wSEN & " Like ?"
                        wPARAM = "%" & dFSRC.customString & "%"
                    Case "含まない"
                        wSEN = wSEN & " Not Like ?" & " Or " & wCOLNM & " Is Null"
                        wPARAM = "%" & dFSRC.customString & "%"
                    Case "以上"
                        wSEN = wSEN & " >= ?"
                        wPARAM = S_SEARCHVALUE(wQUOTE, dFSRC.customString)
                    Case "以下"
                        wSEN = wSEN & " <= ?" & " Or " & wCOLNM & " Is Null"
                        wPARAM = S_SEARCHVALUE(wQUOTE, dFSRC.customString)
                    Case "超過"
                        wSEN = wSEN & " > ?"
                        wPARAM = S_SEARCHVALUE(wQUOTE, dFSRC.customString)
                    Case "未満"
                        wSEN = wSEN & " < ?" & " Or " & wCOLNM & " Is Null"
                        wPARAM = S_SEARCHVALUE(wQUOTE, dFSRC.customString)
                    Case "空白"
                        wSEN = wSEN & " Is Null"
                    Case "年で選択"
                        wSEN = "Year(" & wSEN & ") = Cint(?)"
                        ' Appending an empty string keeps wPARAM a non-Nothing String even when
                        ' customString is Nothing, so a parameter is always added. Cint in the SQL
                        ' converts it, so typing 12 for the month case compares Month(field) with
                        ' 12.
                        wPARAM = dFSRC.customString & ""
                    Case "月で選択"
                        wSEN = "Month(" & wSEN & ") = Cint(?)"
                        wPARAM = dFSRC.customString & ""
                    Case "日で選択"
                        wSEN = "Day(" & wSEN & ") = Cint(?)"
                        wPARAM = dFSRC.customString & ""
                End Select

                S_TBL = New DataTable
                Dim S_SQL As String = ""
                If PD_SYSTEM_SETTING.sLinesCheck = True Then
                    ' For fields flagged F_Dnp, the condition is tested against DHDataLines rows
                    ' of the same D_No. A record is kept when any of its lines match, while the
                    ' L_No=1 join still gives one grid row per record.
                    If wDNP = True Then
                        S_SQL = "SELECT DHData.AutoNo, DHData.Print_Date, DHData.D_No," & PD_MASKLIST_ALL & ",DHData.W_No From DHData LEFT JOIN DHDataLines ON DHData.W_No = DHDataLines.W_No Where (DHDataLines.L_No=1) And (DHData.D_No=" & customDNO & ") " & _
                            " And (DHData.W_No In (Select W_No From DHDataLines Where (D_No=" & customDNO & ") And (" & wSEN & "))) Order by DHData.Print_Date Desc"
                    Else
                        S_SQL = "SELECT DHData.AutoNo, DHData.Print_Date, DHData.D_No," & PD_MASKLIST_ALL & ",DHData.W_No From DHData LEFT JOIN DHDataLines ON DHData.W_No = DHDataLines.W_No Where (DHDataLines.L_No=1) And (DHData.D_No=" & customDNO & ") " & _
                            " And (" & wSEN & ") Order by DHData.Print_Date Desc"
                    End If
                Else
                    S_SQL = "SELECT DHData.AutoNo, DHData.Print_Date, DHData.D_No," & PD_MASKLIST_ALL & ",DHData.W_No From DHData Where (DHData.D_No=" & customDNO & ") And (" & wSEN & ") Order by DHData.Print_Date Desc"
                End If

                Dim S_ADP As New System.Data.OleDb.OleDbDataAdapter(S_SQL, PD_connection_DATA)
                ' OleDb parameters bind by position, so the single ? in wSEN takes this value
                ' whatever name is given.
                If wPARAM IsNot Nothing Then S_ADP.SelectCommand.Parameters.AddWithValue("?", wPARAM)
                S_ADP.Fill(S_TBL)
                ' With no match, the message appears and the grid keeps its previous rows,
                ' although S_TBL now refers to the new empty table.
                If S_TBL.Rows.Count = 0 Then
                    PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function", "Item" & PF_XMLSTRING_INDEX("Search"), "MsgBox" & PF_XMLSTRING_INDEX("RowsNothing"))
                Else
                    With CType(Me.Controls("dgvRead"), DataGridView)
                        .DataSource = S_TBL
                        .ReadOnly = True
                    End With
                End If
            End If
        Catch ex As Exception
            MsgBox("検索表示" & Err.Description)
        End Try

    End Sub

    '検索値をデータ型に合わせて変換
    Private Function S_SEARCHVALUE(ByVal strQuote As String, ByVal strValue As String) As Object
        If strValue Is Nothing Then Return ""
        ' A date-like value with # becomes a Date, and a numeric value with an empty quote becomes
        ' a Double. For example, "12.5" gives 12.5. Anything else, including text for the ' type,
        ' returns the original string unchanged.
        Select Case strQuote
            Case "#"
                If IsDate(strValue) Then Return CDate(strValue)
            Case ""
                If IsNumeric(strValue) Then Return CDbl(strValue)
        End Select
        Return strValue
    End Function

End Class
