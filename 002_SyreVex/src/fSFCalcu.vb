''' <summary>
''' Lets the user edit the calculation rows of table SMKeisan in gridCalcu. Each row's Siki formula
''' and Keka result are built from operator buttons, rounding buttons and "[NNN]" field tokens taken
''' from the SMMask list in gridField. Load fills S_TBLCALCU through S_ADAPTER, adds a primary key
''' to SMKeisan when it has none, binds the table to gridCalcu and wires the menu and buttons to
''' shared handlers. Menu items reach S_FUNCTION_RET through their Tag text, which adds, deletes,
''' saves or closes. S_RET_SAVE checks every row's syntax, asks for confirmation and writes the
''' table back; FormClosing calls it when the grid differs from the database, so S_ADAPTER and
''' S_TBLCALCU must stay alive until FormClosed disposes them.
''' </summary>
Friend Class fSFCalcu

    Private Const C_DGVC = "gridCalcu"
    Private Const C_DGVF = "gridField"
    ''' <summary>
    ''' Replaced in Load by an adapter on "Select * From SMKeisan Order By SumID"; S_RET_SAVE builds
    ''' its update commands from that select, so it must stay the adapter that filled S_TBLCALCU.
    ''' </summary>
    Private S_ADAPTER As New OleDb.OleDbDataAdapter
    ''' <summary>
    ''' Bound to gridCalcu in Load; grid edits, additions and removals land in this table, and
    ''' S_RET_SAVE writes its changes back to SMKeisan.
    ''' </summary>
    Private S_TBLCALCU As New DataTable

    ''' <summary>
    ''' Row and column of the gridCalcu cell last entered, set by gridCalcu_CellEnter.
    ''' </summary>
    Private S_ROWIDX As Integer = 0
    Private S_COLIDX As Integer = 0
    ''' <summary>
    ''' Filled in Load with the error message shown when PF_FORMCONTROLSET fails.
    ''' </summary>
    Private sMsg As PD_XML_MSGBOX_TYPE = Nothing

    '------------------------------------------------------------------------------------------------------------------
    '　機能：メニュークリックイベント
    '  引数：As ToolStripMenuItem sender　 :メニューオブジェクト
    '      ：As EventArgs         e        :イベント
    '  戻値：無し
    '------------------------------------------------------------------------------------------------------------------
    Public Sub fncMenu_Click(ByVal Sender As Object,
           ByVal e As EventArgs)

        ' The clicked item's Tag text picks the action; Load attaches this handler to top-level
        ' and drop-down items alike.
        S_FUNCTION_RET(CType(Sender, ToolStripMenuItem).Tag.ToString)

    End Sub
    '------------------------------------------------------------------------------------------------------------------
    '　機能：メニュー機能処理ルーチン
    '  引数：As String            strRetSyori :処理名
    '  戻値：なし
    '------------------------------------------------------------------------------------------------------------------
    Private Sub S_FUNCTION_RET(Optional ByVal strRetSyori As String = Nothing)
        ' Tags other than the four listed, and the default Nothing, fall through with no action.
        Select Case strRetSyori
            Case "AddNew"
                S_RET_ADDNEW()
            Case "Delete"
                S_RET_DELETE()
            Case "Save"
                S_RET_SAVE()
            Case "Close"
                ' Close raises FormClosing, which may show the save prompt before the form is
                ' disposed; a close it cancels (a formula with a defect) keeps the screen.
                PD_SYORI.sMenuRet = "MM0101"
                Me.Close()
                ' Visible is still True only when FormClosing set e.Cancel, so the form is
                ' disposed only after a completed close.
                If Not Me.Visible Then Me.Dispose()
        End Select
    End Sub
    ''' <summary>
    ''' Shared Click handler for the eight operator buttons wired in Load; the button's Name chooses
    ''' the text appended to the end of the current row's Siki. Example: Siki "[001]" with
    ''' buttonKasan gives "[001]+", and buttonMod then gives "[001]+ Mod ".
    ''' </summary>
    Private Sub buttonEnzan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' With no rows there is no current row to edit, so only the message is shown.
        If gridCalcu.RowCount = 0 Then

            '計算項目データが１件もありません。
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage",
                                Me.Name, "MsgBox" & PF_XMLSTRING_INDEX("CalcuRowNothing"))

        Else

            Dim btnTemp As Button = CType(sender, Button)

            Dim strBtnData As String = ""

            Select Case btnTemp.Name
                Case "buttonKasan"
                    strBtnData = "+"
                Case "buttonGensan"
                    strBtnData = "-"
                Case "buttonJyouzan"
                    strBtnData = "*"
                Case "buttonJyosan"
                    strBtnData = "/"
                Case "buttonMod"
                    strBtnData = " Mod "
                Case "buttonSum"
                    strBtnData = "Sum"
                Case "buttonLeft"
                    strBtnData = "("
                Case "buttonRight"
                    strBtnData = ")"
            End Select

            With gridCalcu

                ' FormattedValue gives the displayed text, so an empty cell is extended from empty
                ' text.
                .Rows(.CurrentRow.Index).Cells("Siki").Value =
                        .Rows(.CurrentRow.Index).Cells("Siki").FormattedValue.ToString & strBtnData

            End With

        End If

    End Sub
    ''' <summary>
    ''' Shared Click handler for the three rounding buttons. "&lt;" for buttonKirisute, "&gt;" for
    ''' buttonKiriage and "=" for buttonRound becomes the first character of the current row's Keka,
    ''' the form S_RET_SAVE requires. Example: Keka "&lt;[005]" with buttonRound gives "=[005]".
    ''' </summary>
    Private Sub buttonMaru_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)

        If gridCalcu.RowCount = 0 Then

            '計算項目データが１件もありません。
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage",
                                Me.Name, "MsgBox" & PF_XMLSTRING_INDEX("CalcuRowNothing"))

        Else

            Dim btnTemp As Button = CType(eventSender, Button)

            Dim strBtnData As String = Nothing

            Select Case btnTemp.Name
                Case "buttonKirisute"
                    strBtnData = "<"
                Case "buttonKiriage"
                    strBtnData = ">"
                Case "buttonRound"
                    strBtnData = "="
            End Select

            With gridCalcu

                ' A VB string compared with Nothing equals "", so this branch runs for an empty
                ' Keka and sets the mark alone.
                If Nothing = .Rows(.CurrentRow.Index).Cells("Keka").FormattedValue.ToString Then

                    .Rows(.CurrentRow.Index).Cells("Keka").Value = strBtnData

                Else
                    ' When Keka holds a field token, everything from the first "[" is kept behind
                    ' the new mark; otherwise the whole text is replaced, so "abc" becomes just
                    ' the mark.
                    If .Rows(.CurrentRow.Index).Cells("Keka").FormattedValue.ToString.IndexOf("[") > -1 Then
                        .Rows(.CurrentRow.Index).Cells("Keka").Value = strBtnData &
                            .Rows(.CurrentRow.Index).Cells("Keka").FormattedValue.ToString.Substring(.Rows(.CurrentRow.Index).Cells("Keka").FormattedValue.ToString.IndexOf("["))
                    Else
                        .Rows(.CurrentRow.Index).Cells("Keka").Value = strBtnData
                    End If
                End If

            End With

        End If

    End Sub
    ''' <summary>
    ''' Runs after FormClosing has had its chance to save; from here S_TBLCALCU and S_ADAPTER are
    ''' disposed, so no save can follow.
    ''' </summary>
    Private Sub fSFCalcu_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        Me.WindowState = FormWindowState.Normal

        S_TBLCALCU.Dispose()
        S_ADAPTER.Dispose()

        'メインフォームの非表示を解除
        For Each tmsTEMP As ToolStripMenuItem In FMMain.FncMenu.Items
            tmsTEMP.Enabled = True
        Next

        PD_PRINTIMAGE_COPY = Nothing

    End Sub
    ''' <summary>
    ''' Decides whether unsaved edits exist by reading SMKeisan again into a separate table and
    ''' comparing it with gridCalcu. It compares row counts first, then cell by cell with grid
    ''' column j matched to table column j, so the grid's column order must follow the table's.
    ''' Cells compare as text, so DBNull on both sides ("" against "") counts as equal.
    ''' </summary>
    Private Sub fSFCalcu_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        Dim blnSaveFlg As Boolean = False

        PD_SQLWORK = "Select * From SMKeisan Order By SumID"
        Dim oleadpTemp As New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
        Dim tblTemp As New DataTable
        oleadpTemp.Fill(tblTemp)

        '更新処理と行数比較
        If tblTemp.Rows.Count = gridCalcu.Rows.Count Then

            For rowidx As Integer = 0 To gridCalcu.Rows.Count - 1

                If True = blnSaveFlg Then
                    Exit For
                End If

                If tblTemp.Rows.Count < rowidx + 1 Then

                    blnSaveFlg = True
                    Exit For

                Else

                    For j As Integer = 0 To gridCalcu.ColumnCount - 1
                        ' Only the first differing cell matters; Exit For leaves the column loop,
                        ' and the check at the top of the row loop then leaves the row loop.
                        If gridCalcu.Rows(rowidx).Cells(j).Value.ToString <>
                                tblTemp.Rows(rowidx).Item(j).ToString Then

                            blnSaveFlg = True
                            Exit For

                        End If
                    Next

                End If

            Next

        Else

            ' A row added by S_RET_ADDNEW or removed by S_RET_DELETE changes the count, e.g. 4
            ' grid rows against 3 in SMKeisan, and that alone calls for a save.
            blnSaveFlg = True

        End If

        tblTemp.Dispose()
        oleadpTemp.Dispose()

        ' Identical contents close without any prompt.
        If False = blnSaveFlg Then
            Exit Sub
        End If

        ' S_RET_SAVE is False only after a defect message, which cancels the close and keeps the
        ' edits on screen. If the user answers No to its confirmation, it returns True and the
        ' form closes without writing.
        If False = S_RET_SAVE() Then
            e.Cancel = True
        End If

    End Sub
    ''' <summary>
    ''' Builds the form in a fixed order: texts and fonts from the XML settings, then the two grids
    ''' and their data, then the size, menu and button handlers.
    ''' </summary>
    Private Sub fSFCalcu_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Name is the key for every XML lookup below and in the handlers, so it is set before any
        ' of them.
        Me.Name = "fSFCalcu"

        '-----------------------------------------------------------------------
        '　フォームコントロール名称,ツールチップス設定
        '-----------------------------------------------------------------------
        '　フォームタイトルを設定
        Me.Text = PF_GETXMLNODESTRING(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Form", "Text").ToString

        '　フォントの設定
        Me.Font = PD_FONT_POPUP

        ' A failed control setup only shows a message; loading continues.
        If False = PF_FORMCONTROLSET(PD_SYSTEM_SETTING.sDspMessageXML, Me.Name, Me, ToolTip1) Then

            sMsg = PF_GETXMLMSGBOX(PD_SYSTEM_SETTING.sErrMessageXML, "ErrMessage",
                                   "MsgBox" & PF_XMLSTRING_INDEX("FormControlSetErr"))

            MsgBox(sMsg.sMSGTEXT, sMsg.sMSGSTYLE, sMsg.sMSGTITLE & "(" & Me.Name & ")")

        End If
        '-----------------------------------------------------------------------
        'データグリッドビュー(データ項目)をセット
        '-----------------------------------------------------------------------
        With gridField
            .ScrollBars = ScrollBars.Both
            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
            .ColumnHeadersHeight = CInt(PF_TEXTHEIGHT(.Font) * 1.2)
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .AlternatingRowsDefaultCellStyle.BackColor = Color.LightGray
            .AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.None
            .RowHeadersWidth = PF_FORM_STRINGSIZE(Me, .Font, 4).Width
            .EditMode = DataGridViewEditMode.EditOnEnter
            .ReadOnly = True
            .AllowDrop = False
            .MultiSelect = False
            .SelectionMode = DataGridViewSelectionMode.RowHeaderSelect
        End With
        PS_FORM_GRIDSET(gridField, Me.Name, "Field")

        Dim TblTemp As New DataTable
        Dim DtaTemp As New OleDb.OleDbDataAdapter

        PD_SQLWORK = "Select F_No,F_Name From SMMask Order By F_No"

        DtaTemp = New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
        DtaTemp.Fill(TblTemp)
        ' gridField is read-only and lists the field numbers F_No; double-clicking one inserts its
        ' "[NNN]" token.
        gridField.DataSource = TblTemp

        TblTemp.Dispose()
        DtaTemp.Dispose()

        '-----------------------------------------------------------------------
        '　計算項目データグリッドビューをセット
        '-----------------------------------------------------------------------
        With gridCalcu
            .ScrollBars = ScrollBars.Both
            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
            .ColumnHeadersHeight = CInt(PF_TEXTHEIGHT(.Font) * 1.2)
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = True
            .AlternatingRowsDefaultCellStyle.BackColor = Color.LightGray
            .AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.None
            .RowHeadersWidth = PF_FORM_STRINGSIZE(Me, .Font, 4).Width
            .EditMode = DataGridViewEditMode.EditOnEnter
            .AllowDrop = False
            .MultiSelect = False
            .SelectionMode = DataGridViewSelectionMode.RowHeaderSelect
        End With

        PS_FORM_GRIDSET(gridCalcu, Me.Name, "Calcu")

        '-----------------------------------------------------------------------
        '　計算項目データベースより表示
        '-----------------------------------------------------------------------
        PD_SQLWORK = "Select * From SMKeisan Order By SumID"

        S_ADAPTER = New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
        ' AddWithKey brings SMKeisan's primary key into S_TBLCALCU. The key lets the command
        ' builder in S_RET_SAVE generate update and delete commands, and it is what the PrimaryKey
        ' test below reads.
        S_ADAPTER.MissingSchemaAction = MissingSchemaAction.AddWithKey
        S_ADAPTER.Fill(S_TBLCALCU)

        '(SMKeisan)に主キーが設定されていない場合の処理---------------------------------
        If 0 = S_TBLCALCU.PrimaryKey.Length Then

            S_TBLCALCU.Dispose()
            S_ADAPTER.Dispose()

            '主キーの設定(SMKeisan)
            PD_SQLWORK = "ALTER TABLE SMKeisan" &
                         " ADD CONSTRAINT SumID PRIMARY KEY(SumID)"
            PF_EXECUTENONQUERY(PD_SQLWORK, 0, False)

            PD_SQLWORK = "Select * From SMKeisan Order By SumID"

            S_ADAPTER = New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
            S_ADAPTER.MissingSchemaAction = MissingSchemaAction.AddWithKey
            S_ADAPTER.Fill(S_TBLCALCU)

        End If

        ' From here gridCalcu edits go into S_TBLCALCU.
        gridCalcu.DataSource = S_TBLCALCU

        'コントロール・フォームサイズ自動調整(最後に行う)
        Me.ClientSize = New System.Drawing.Size(gridField.Right + 10,
                                                gridField.Bottom + 10)
        '------------------------------------------------------------------------
        '　メニューファンクションをセット
        '------------------------------------------------------------------------
        fncMenu.Font = PD_FONT_MENUSTRIP
        ' A failed menu setup only shows a message; loading continues.
        If False = PF_MENUSTRIPSET(PD_SYSTEM_SETTING.sDspMessageXML,
                                   Me.Name, "", fncMenu, True) Then
            MsgBox("Function Set Err")
        End If

        Dim intItemCnt As Integer
        Dim intItemCnt2 As Integer

        With Me.fncMenu
            For intItemCnt = 0 To .Items.Count - 1
                ' Click is attached to every top-level item and each of its direct drop-down
                ' items, so any of them with a Tag reaches S_FUNCTION_RET. The CType requires
                ' every top-level item to be a ToolStripMenuItem.
                AddHandler .Items(intItemCnt).Click, AddressOf fncMenu_Click

                For intItemCnt2 = 0 To CType(.Items(intItemCnt),
                            ToolStripMenuItem).DropDownItems.Count - 1

                    AddHandler CType(.Items(intItemCnt),
                        ToolStripMenuItem).DropDownItems(intItemCnt2).Click,
                        AddressOf fncMenu_Click
                Next

            Next
        End With

        Me.fncMenu.SendToBack()

        ' These buttons get their handlers here rather than through Handles, once per Load;
        ' buttonString uses Handles instead.
        AddHandler buttonGensan.Click, AddressOf buttonEnzan_Click
        AddHandler buttonJyosan.Click, AddressOf buttonEnzan_Click
        AddHandler buttonJyouzan.Click, AddressOf buttonEnzan_Click
        AddHandler buttonKasan.Click, AddressOf buttonEnzan_Click
        AddHandler buttonLeft.Click, AddressOf buttonEnzan_Click
        AddHandler buttonRight.Click, AddressOf buttonEnzan_Click
        AddHandler buttonMod.Click, AddressOf buttonEnzan_Click
        AddHandler buttonSum.Click, AddressOf buttonEnzan_Click
        AddHandler buttonKiriage.Click, AddressOf buttonMaru_Click
        AddHandler buttonKirisute.Click, AddressOf buttonMaru_Click
        AddHandler buttonRound.Click, AddressOf buttonMaru_Click

    End Sub
    ''' <summary>
    ''' Enables the button groups that fit the entered column, matched by DataPropertyName without
    ''' regard to case: Siki allows operators and the string mark, Keka allows only rounding, and
    ''' RecCk allows none. The hint text is read from the XML under the chosen key.
    ''' </summary>
    Private Sub gridCalcu_CellEnter(sender As Object, e As DataGridViewCellEventArgs) Handles gridCalcu.CellEnter

        S_COLIDX = e.ColumnIndex
        S_ROWIDX = e.RowIndex

        Dim strBoxKey As String = Nothing

        Select Case gridCalcu.Columns(e.ColumnIndex).DataPropertyName.ToUpper
            Case "SIKI"

                strBoxKey = "Calcu"
                groupEnzan.Enabled = True
                groupMarume.Enabled = False
                groupString.Enabled = True

            Case "KEKA"

                strBoxKey = "Field"
                groupEnzan.Enabled = False
                groupMarume.Enabled = True
                groupString.Enabled = False

            Case "RECCK"
                strBoxKey = "Save"
                groupEnzan.Enabled = False
                groupMarume.Enabled = False
                groupString.Enabled = False

        End Select

        ' Other columns leave the groups and the hint as they were.
        If Nothing = strBoxKey Then
            Exit Sub
        End If
        textHint.Text = PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage",
                                                                     Me.Name, "TextBox" & PF_XMLSTRING_INDEX(strBoxKey)).InnerText

    End Sub
    ''' <summary>
    ''' Puts "文" in front of the current row's Siki; it is among the first characters S_RET_SAVE
    ''' accepts. "[003]" becomes "文[003]", and each further click adds another "文".
    ''' </summary>
    Private Sub buttonString_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonString.Click

        If gridCalcu.RowCount = 0 Then

            '計算項目データが１件もありません。
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage",
                                Me.Name, "MsgBox" & PF_XMLSTRING_INDEX("CalcuRowNothing"))

        Else

            With gridCalcu
                '　文字列の計算が開始されることを宣言
                .Rows(.CurrentRow.Index).Cells("Siki").Value =
                    "文" & .Rows(.CurrentRow.Index).Cells("Siki").FormattedValue.ToString
            End With

        End If

    End Sub
    ''' <summary>
    ''' Double-clicking a field row appends its number as a three-digit token to the current
    ''' gridCalcu cell: F_No 7 gives "[007]". The target is whatever cell is current, not only Siki.
    ''' </summary>
    Private Sub gridField_CellDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles gridField.CellDoubleClick

        If gridCalcu.RowCount = 0 Then

            '計算項目データが１件もありません。
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage",
                                Me.Name, "MsgBox" & PF_XMLSTRING_INDEX("CalcuRowNothing"))
        Else

            Dim strItem As String = ""

            With gridField
                strItem = "[" & CInt(.Rows(.CurrentRow.Index).Cells("F_No").Value).ToString("000") & "]"
            End With

            With gridCalcu

                ' A current cell in column index 2 receives nothing.
                If 2 = .CurrentCell.ColumnIndex Then
                    Exit Sub
                End If

                ' The token is appended only when the first selected cell is not below the current
                ' cell's row.
                If .SelectedCells.Item(0).RowIndex > .CurrentCell.RowIndex Then
                Else
                    ' Value.ToString turns DBNull into "", so an empty cell gets just the token.
                    .CurrentCell.Value = .CurrentCell.Value.ToString & strItem
                End If

            End With
        End If

    End Sub
    ''' <summary>
    ''' Adds a row to S_TBLCALCU with RecCk False and every other column, SumID included, left
    ''' empty; the binding shows it in gridCalcu. Focus moves to the first cell of the last grid
    ''' row, which is the new row while the grid keeps table order.
    ''' </summary>
    Private Sub S_RET_ADDNEW()
        Dim rowTemp As DataRow = S_TBLCALCU.NewRow

        rowTemp.Item("RecCk") = False

        S_TBLCALCU.Rows.Add(rowTemp)

        '追加行にフォーカス
        With gridCalcu
            .CurrentCell =
                .Rows(.Rows.Count - 1).Cells(0)
        End With

    End Sub
    Private Sub S_RET_DELETE()

        ' Any run-time error, e.g. no current row on an empty grid, jumps to the end, and the
        ' delete ends without a message.
        On Error GoTo LOCAL_EXIT

        If MsgBoxResult.No =
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage",
                            Me.Name, "Function", "Item" & PF_XMLSTRING_INDEX("Delete"),
                            "MsgBox" & PF_XMLSTRING_INDEX("Run")) Then
            Exit Sub
        End If

        With gridCalcu
            ' With no whole row selected, only the current row goes; otherwise each selected row
            ' except the new-row placeholder is removed. Removing a bound grid row deletes its
            ' DataRow, so rows already in SMKeisan are deleted there on the next save.
            If 0 = .SelectedRows.Count Then
                .Rows.RemoveAt(.CurrentRow.Index)
            Else
                Dim DrwSel As DataGridViewRow
                Dim blkTemp As DataTable

                blkTemp = CType(gridCalcu.DataSource, DataTable)

                For Each DrwSel In gridCalcu.SelectedRows
                    If False = DrwSel.IsNewRow Then
                        gridCalcu.Rows.Remove(DrwSel)
                    End If
                Next

            End If
        End With
LOCAL_EXIT:
    End Sub
    ''' <summary>
    ''' Returns False only after showing the defect message; both a finished save and a No at the
    ''' confirmation return True. Each row's Siki and Keka are scanned into a normalized copy
    ''' strKeka, where each "[n]" becomes "[nnn]". The copy is only checked, never written back.
    ''' </summary>
    Private Function S_RET_SAVE() As Boolean

        S_RET_SAVE = True

        ' Pushes a cell still being edited into its value so the checks and the update see it.
        gridCalcu.CommitEdit(DataGridViewDataErrorContexts.Commit)

        Dim strSiki As String = Nothing
        Dim strKeka As String = Nothing
        Dim strWork As String = Nothing

        Dim intAPPS As Integer = 0
        Dim intFNoS As Integer = 0

        With gridCalcu

            '計算式に指定の書式になっているか検証[ff]の書式
            For rowidx As Integer = 0 To .Rows.Count - 1

                ' A DBNull cell becomes "", and an empty Siki skips the scan.
                strSiki = .Rows(rowidx).Cells("Siki").Value.ToString
                If Nothing <> strSiki Then

                    strWork = strSiki
                    strKeka = Nothing

                    For i As Integer = 0 To strWork.Length - 1

                        If "[" = strWork.Substring(i, 1) Then

                            ' Length of the text between "[" and the next "]"; with no "]" IndexOf
                            ' gives -1, making this negative. Example: "[12]+3" at i=0 finds "]"
                            ' at 3, so 3-0-1 = 2 and the number read is "12".
                            intAPPS = strWork.IndexOf("]"c, i + 1) - i - 1

                            '[があり、]がない場合
                            If 0 > intAPPS Then
                                GoTo LOCAL_EXIT
                            End If

                            ' The bracketed text must be a number from 1 to 200: "12" becomes
                            ' "[012]", while "[0]", "[201]" or "[ab]" is a defect.
                            If IsNumeric(strWork.Substring(i + 1, intAPPS)) Then

                                intFNoS = CInt(strWork.Substring(i + 1, intAPPS))

                                If 1 > intFNoS Or 200 < intFNoS Then

                                    '[文字列] Err
                                    GoTo LOCAL_EXIT

                                Else

                                    '数字で123.0の数値の場合
                                    strKeka &= "[" & intFNoS.ToString("000") & "]"

                                End If

                            Else
                                '[文字列] Err
                                GoTo LOCAL_EXIT
                            End If

                            ' Moves i to the "]"; the loop's Next then steps past it. In the
                            ' example i goes from 0 to 3, and the scan resumes at "+" (index 4).
                            i += intAPPS + 1

                        Else

                            ' Text outside brackets is copied unchanged.
                            strKeka &= strWork.Substring(i, 1)

                        End If

                    Next

                End If

                '計算項目に文字列がある場合
                If strKeka <> Nothing Then

                    '最後の文字
                    Dim strGet As String = strKeka.Substring(strKeka.Length - 1, 1).ToUpper

                    ' The normalized formula must end in ")", "]" or a digit; "[001]+" ends in "+"
                    ' and is a defect.
                    Select Case strGet
                        Case ")", "]", "0", "1", "2", "3", "4", "5", "6", "7", "8", "9", "SMDtCnt"
                        Case Else
                            GoTo LOCAL_EXIT
                    End Select

                    '最初の文字
                    strGet = strKeka.Substring(0, 1).ToUpper

                    ' A formula may start only with "(", "[", one of the letters listed, a
                    ' digit, or the "文" that 文字列計算 puts in front.
                    Select Case strGet
                        Case "文", "(", "[", "I", "F", "T", "L", "R", "H", "S", "M", "0", "1", "2", "3", "4", "5", "6", "7", "8", "9", "SMDtCnt"
                        Case Else
                            GoTo LOCAL_EXIT
                    End Select

                    ' Counts brackets of both kinds together; an odd total such as "[001]]"
                    ' (three) is a defect.
                    intAPPS = 0
                    For i As Integer = 0 To strKeka.Length - 1
                        Select Case strKeka.Substring(i, 1)
                            Case "[", "]"
                                intAPPS += 1
                            Case Else
                        End Select
                    Next

                    If intAPPS Mod 2 = 1 Then
                        GoTo LOCAL_EXIT
                    End If

                    If strKeka <> Nothing Then

                        ' Same test for parentheses, where only the total is counted: "([001]+2"
                        ' has one, an odd total, and is a defect.
                        intAPPS = 0
                        For i As Integer = 0 To strKeka.Length - 1
                            Select Case strKeka.Substring(i, 1)
                                Case "(", ")"
                                    intAPPS += 1
                                Case Else
                            End Select
                        Next

                        If intAPPS Mod 2 = 1 Then
                            GoTo LOCAL_EXIT
                        End If

                    End If

                End If

                ' Keka goes through the same scan; an empty Keka needs no check, and the next row
                ' starts.
                strSiki = .Rows(rowidx).Cells("keka").Value.ToString
                If Nothing = strSiki Then
                    Continue For
                End If

                strWork = strSiki
                strKeka = Nothing

                For i As Integer = 0 To strWork.Length - 1

                    If "[" = strWork.Substring(i, 1) Then

                        intAPPS = strWork.IndexOf("]"c, i + 1) - i - 1

                        '[があり、]がない場合
                        If 0 > intAPPS Then
                            GoTo LOCAL_EXIT
                        End If

                        If IsNumeric(strWork.Substring(i + 1, intAPPS)) Then

                            intFNoS = CInt(strWork.Substring(i + 1, intAPPS))

                            ' An out-of-range number here clears strKeka, which the test after the
                            ' loop reports as a defect, the same outcome as in the Siki scan.
                            If 1 > intFNoS Or 200 < intFNoS Then

                                '[文字列] Err
                                strKeka = Nothing
                                Exit For

                            Else

                                '数字で123.0の数値の場合
                                strKeka &= "[" & intFNoS.ToString("000") & "]"

                            End If

                        Else
                            '[文字列] Err
                            GoTo LOCAL_EXIT
                        End If

                        i += intAPPS + 1

                    Else

                        strKeka &= strWork.Substring(i, 1)

                    End If

                Next

                If Nothing = strKeka Then
                    GoTo LOCAL_EXIT
                End If

                '計算項目に文字列がある場合
                Select Case strKeka.Substring(strKeka.Length - 1, 1).ToUpper
                    ' Keka must end in "]" or a digit and start with "[" or one of the rounding
                    ' marks "=", ">", "<" that buttonMaru_Click writes, so "<[010]" passes and
                    ' "[010]+" fails.
                    Case "]", "0", "1", "2", "3", "4", "5", "6", "7", "8", "9"
                    Case Else
                        GoTo LOCAL_EXIT
                End Select

                Select Case strKeka.Substring(0, 1).ToUpper
                    Case "[", "=", ">", "<"
                    Case Else
                        GoTo LOCAL_EXIT
                End Select

            Next

        End With

        '[var]エラーチェックor[文字列]Err or 計算式に不備がある場合
        If MsgBoxResult.No =
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage",
                            Me.Name, "Function", "Item" & PF_XMLSTRING_INDEX("Save"),
                            "MsgBox" & PF_XMLSTRING_INDEX("Run")) Then
            ' A No leaves the table unwritten, and the function still returns True.
            Exit Function
        End If

        With gridCalcu
            If .RowCount > 0 Then
                ' Ends the edit on the current DataRow so its values count as changed before
                ' Update.
                CType(.CurrentRow.DataBoundItem, DataRowView).Row.EndEdit()
            End If
        End With

        ' The builder derives INSERT, UPDATE and DELETE commands from the adapter's select and the
        ' table key, and Update applies added, changed and deleted rows to SMKeisan.
        Dim cmdbTemp As New OleDb.OleDbCommandBuilder(S_ADAPTER)

        S_ADAPTER.Update(S_TBLCALCU)
        cmdbTemp.Dispose()

        '印刷等のコピー用DataTable
        '変数に格納
        PD_DATATABLE_CALCU = New DataTable
        ' The copy is taken after Update, so PD_DATATABLE_CALCU holds the rows as saved.
        PD_DATATABLE_CALCU = S_TBLCALCU.Copy
        Exit Function

LOCAL_EXIT:

        ' Every defect in any row ends here after one message, before any write; FormClosing turns
        ' the False into a cancelled close.
        PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage",
                    Me.Name, "Function", "Item" & PF_XMLSTRING_INDEX("Save"),
                    "MsgBox" & PF_XMLSTRING_INDEX("Defect"))
        Return False

    End Function

End Class
