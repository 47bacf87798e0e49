' Runs a borderless MDI child search screen with ten numbered condition rows, each a comboFieldN
' field picker, a textWhereN value box and a comboWhereN operator list. Picking a field enables
' its row and offers 指定なし in the next row. It also derives a check type and an IME mode, from
' fixed field names or the PD_DATATABLE_MASKALL table, and the check type picks the operator list
' read from the message XML. Picking 指定なし clears and disables that row and every later row.
' RET_MENUSTRIPSET builds the shared FMMain.FncMenu, routes every item to FncMenu_Click and
' enables items by whether PD_DATATABLE_DATA holds rows.
Partial Public Class FRSelectBox
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The sender's Tag holds its row number, 1 to 10, which is joined to the control-name prefixes
    ''' to reach the matching textWhere, comboWhere and comboField controls; a Tag outside that
    ''' range makes Me.Controls return Nothing and the CType blocks throw.
    ''' </summary>
    Private Sub ComboField_SelectedIndexChanged(sender As Object, e As EventArgs)
        Dim II As Integer = 0
        Dim IX As Integer = 0
        Dim IJ As Integer = 0
        Dim SCHECKTYPE As String = ""
        Dim SJPTYPE As String = ""
        If CType(sender, ComboBox).Text = "指定なし" Then
            '指定クリア
            IX = CInt(CType(sender, ComboBox).Tag)
            With CType(Me.Controls("textWhere" & IX), TextBox)
                .Text = ""
                .Enabled = False
            End With
            With CType(Me.Controls("comboWhere" & IX), ComboBox)
                .Text = ""
                .Enabled = False
            End With
            '以降指定クリア
            IX = IX + 1
            ' Later rows lose their field picker too, so the conditions always stay a gap-free run
            ' from row 1 up to the last row with a chosen field.
            For II = IX To 10
                With CType(Me.Controls("comboField" & II), ComboBox)
                    .Text = ""
                    .Enabled = False
                End With
                With CType(Me.Controls("textWhere" & II), TextBox)
                    .Text = ""
                    .Enabled = False
                End With
                With CType(Me.Controls("comboWhere" & II), ComboBox)
                    .Text = ""
                    .Enabled = False
                End With
            Next
        Else
            IX = CInt(CType(sender, ComboBox).Tag)
            With CType(Me.Controls("textWhere" & IX), TextBox)
                .Text = ""
                .Enabled = True
            End With
            With CType(Me.Controls("comboWhere" & IX), ComboBox)
                .Text = ""
                .Enabled = True
            End With
            ' Row 10 has no successor, so the next-row prompt is only set for rows 1 to 9.
            If IX < 10 Then
                With CType(Me.Controls("comboField" & IX + 1), ComboBox)
                    .Text = "指定なし"
                    .Enabled = True
                End With
            End If
            Select Case CType(sender, ComboBox).Text
                ' These fixed fields skip the mask lookup and always force IME off; the four here
                ' take numeric input and the two below take string input.
                Case "登録番号", "作業連番", "区分番号", "印刷順番"
                    SCHECKTYPE = "Numeric"
                    SJPTYPE = "ｵﾌ"
                Case "区分分類", "着店/仕分CD"
                    SCHECKTYPE = "String"
                    SJPTYPE = "ｵﾌ"
                Case Else
                    '項目毎のチェックタイプモード
                    For IJ = 0 To PD_DATATABLE_MASKALL.Rows.Count - 1
                        If PD_DATATABLE_MASKALL.Rows(IJ)("F_Name").ToString = CType(sender, ComboBox).Text Then
                            SJPTYPE = PD_DATATABLE_MASKALL.Rows(IJ)("F_Ime").ToString
                            ' Example: a field whose F_Type is 日付 yields Date, and a type missing
                            ' from these cases, or empty, falls back to String.
                            With PD_DATATABLE_MASKALL.Rows(IJ)("F_Type").ToString
                                Select Case .ToString
                                    Case "数値"
                                        SCHECKTYPE = "Numeric"
                                    Case "日付"
                                        SCHECKTYPE = "Date"
                                    Case "チェック"
                                        SCHECKTYPE = "Check"
                                    Case Else
                                        SCHECKTYPE = "String"
                                End Select
                            End With
                            Exit For
                        End If
                    Next
            End Select
            With CType(Me.Controls("textWhere" & IX), TextBox)
                ' The check type is kept in the value box's Tag, so it travels with the row for
                ' whatever code later reads that box.
                .Tag = SCHECKTYPE
                ' An IME label not listed here leaves ImeMode unchanged rather than resetting it.
                Select Case SJPTYPE
                    Case "ｵﾌ"
                        .ImeMode = ImeMode.Off
                    Case "ひらがな"
                        .ImeMode = ImeMode.Hiragana
                    Case "全角ｶﾀｶﾅ"
                        .ImeMode = ImeMode.Katakana
                    Case "半角ｶﾀｶﾅ"
                        .ImeMode = ImeMode.KatakanaHalf
                    Case "全角英数"
                        .ImeMode = ImeMode.AlphaFull
                    Case "半角英数"
                        .ImeMode = ImeMode.Alpha
                End Select
            End With
            ' The operator choices depend on the check type: its index from PF_XMLSTRING_INDEX
            ' picks which ComboBoxList node under this form's DspMessage entry is read. For a Date
            ' field in row 3, comboWhere3 is refilled with the Date list.
            Dim NS = PF_GETXMLSELECTNODELIST(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "ComboBoxList" & PF_XMLSTRING_INDEX(SCHECKTYPE), "Item")
            IX = CInt(CType(sender, ComboBox).Tag)
            With CType(Me.Controls("comboWhere" & IX), ComboBox)
                .Items.Clear()
                For II = 0 To NS.Count - 1
                    ' Each Item node contributes the inner text of its first child, so an Item
                    ' without child nodes would throw here.
                    .Items.Add(NS.Item(II).FirstChild.InnerText)
                Next
            End With
        End If
    End Sub
    ''' <summary>
    ''' Takes no event arguments. Only for menu code MM0101 does it tear down the search state and
    ''' return to the menu.
    ''' </summary>
    Private Sub DrSelectBox_FormClosed()
        Me.WindowState = FormWindowState.Normal
        If PD_SYORI.sMenuRet = "MM0101" Then
            ' Any failure while freeing the table or emptying the work tables is swallowed, so the
            ' menu functions are still reset and the menu is still shown.
            Try
                '検索データテーブルの閉じ
                If PD_DATATABLE_DATA IsNot Nothing Then
                    PD_DATATABLE_DATA.Clear()
                    PD_DATATABLE_DATA.Dispose()
                    PD_DATATABLE_DATA = Nothing
                End If
                '更新用Adapter開放
                If PD_adapter_WORK IsNot Nothing Then
                    PD_adapter_WORK.Dispose()
                End If
                'DWData Tableの初期化
                PD_SQLWORK = "Delete From DWData"
                ' Both deletes run against connection 1, and DWDataLines is checked first because
                ' it may not exist.
                PF_EXECUTENONQUERY(PD_SQLWORK, 1, False)
                'DWDataLines Tableの初期化
                If PF_TABLEEXISTS("DWDataLines", 1, Nothing, False) Then
                    PD_SQLWORK = "Delete From DWDataLines"
                    PF_EXECUTENONQUERY(PD_SQLWORK, 1, False)
                End If
            Catch ex As Exception
            End Try
            PS_FORM_FUNCTIONSET()
            ' Load disposed FMMenu; the VB default form instance creates a fresh one when it is
            ' next accessed after disposal, so Show works here.
            FMMenu.Show()
        End If
    End Sub
    Private Sub FncMenu_Click(Sender As Object, e As EventArgs)
        ' Every wired menu item must carry a Tag naming its function, because ToString on a
        ' missing Tag throws.
        SFunctionRet(CType(Sender, ToolStripMenuItem).Tag.ToString)
    End Sub
    Private Sub FRSelectBox_EnabledChanged(sender As Object, e As EventArgs) Handles Me.EnabledChanged
        If Me.Enabled Then
            If "MM0101" = PD_SYORI.sMenuRet Then
                ' Closed after the window that gave the screen back (明細 FRLines) has gone: Mono throws when the
                ' screen disposes inside the closing of the MDI window it owns (as FRCard does).
                BeginInvoke(New MethodInvoker(AddressOf RET_CLOSE))
            Else
                ' The grid is looked up by the name stored in CDGV. Toggling Enabled off and on
                ' before focusing is meant to bring it back into an editable state, and
                ' BeginEdit(True) selects the current cell's contents for typing.
                With CType(Me.Controls(CDGV), CS_DATAGRIDVIEW)
                    .Enabled = False
                    .Enabled = True
                    .Focus()
                    .BeginEdit(True)
                End With
            End If
        End If
    End Sub
    Private Sub FRSelectBox_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The run button starts disabled when the screen loads.
        Me.buttonRun.Enabled = False
        Me.MdiParent = FMMain
        ' Mono sets off a resize loop between this docked screen's AutoSize and the main window's scroll bars (seconds
        ' to minutes before it shows); the screen fills the main window anyway.
        Me.AutoSize = False
        '割り込みハンドルオン
        Me.KeyPreview = True
        'メニューの表示
        Me.FormBorderStyle = FormBorderStyle.None
        ' Together with the removed border and the MDI parent, this fills the main window's client
        ' area.
        Me.Dock = DockStyle.Fill
        Me.Font = PD_FONT_CARD
        ' The menu form is closed and disposed while this screen is open; the MM0101 close path
        ' shows it again.
        FMMenu.Close()
        FMMenu.Dispose()
        '初期画面（ステータス制御）
        If SSTATUSTEXT = Nothing Then SSTATUSTEXT = Space(10)
        Application.DoEvents()
    End Sub
    Private Sub ButtonRun_Click(sender As Object, e As EventArgs)
        Call RET_SELECT()
    End Sub
    Private Sub RET_MENUSTRIPSET()
        Dim vdLines As Boolean = False
        '起動メニュー作成
        Select Case PD_SYORI.sMenuRet
            Case "MS0201"
                SMENU = "Select"
            Case "MS0301"
                SMENU = "History"
            Case "MS0401"
                SMENU = "Master"
        End Select
        PF_MENUSTRIPSET(PD_SYSTEM_SETTING.sRunMessageXML, Me.Name, SMENU, FMMain.FncMenu, True)
        ' For system class 2, the list-print and recalculation entries under Other are removed.
        ' The cast assumes PF_MENUSTRIPSET created an Other item, otherwise .DropDownItems throws.
        If PD_SYSTEM_SETTING.sSyskbn = 2 Then
            With CType(FMMain.FncMenu.Items("Other"), ToolStripMenuItem)
                If .DropDownItems.ContainsKey("ListPrint") Then
                    .DropDownItems.RemoveByKey("ListPrint")
                End If
                If .DropDownItems.ContainsKey("ReCalcu") Then
                    .DropDownItems.RemoveByKey("ReCalcu")
                End If
            End With
        End If
        If PD_SYSTEM_SETTING.sLinesCheck = False Then
            '単票化
            FMMain.FncMenu.Items.RemoveByKey("Lines")
            With FMMain.FncMenu
NEXT_KENSAKU:
                ' The For bound is fixed when the loop starts, and each removal shifts the
                ' indexes. The GoTo therefore restarts the scan after every deletion, for example
                ' items A, "", B, "" are removed at index 1, then at index 2 on the restarted
                ' scan.
                For I As Integer = 0 To .Items.Count - 1
                    If .Items(I).Name = "" Then
                        FMMain.FncMenu.Items.RemoveAt(I)
                        GoTo NEXT_KENSAKU
                    End If
                Next
            End With
            FMMain.FncMenu.Refresh()
        End If
        '自動入力に0件以下は非表示
        vdLines = False
        ' AutoInput is only left enabled when the SWInOut table on connection 0 exists and the
        ' count of its DefaultCheck rows passes this comparison with "0".
        If PF_TABLEEXISTS("SWInOut", 0, Nothing, False) Then
            If "0" < PF_EXECUTESCALAR("Select Count(ID) As cc From SWInOut Where DefaultCheck=True", 0, False) Then vdLines = True
        End If
        'メニューエンベント
        With FMMain.FncMenu
            For intI As Integer = 0 To .Items.Count - 1
                ' Every top-level and drop-down item shares FncMenu_Click, which tells them apart
                ' by Tag.
                AddHandler .Items(intI).Click, AddressOf FncMenu_Click
                For intJ As Integer = 0 To CType(.Items(intI), ToolStripMenuItem).DropDownItems.Count - 1
                    AddHandler CType(.Items(intI), ToolStripMenuItem).DropDownItems.Item(intJ).Click, AddressOf FncMenu_Click
                    ' With no search table, or one with zero rows, only the listed
                    ' always-available functions are enabled and everything else is disabled.
                    ' AutoInput keeps its built state when auto-input rows exist. When rows are
                    ' present, states stay as PF_MENUSTRIPSET built them.
                    If PD_DATATABLE_DATA Is Nothing Then
                        '判断選択すべてで再決定
                        Select Case CType(.Items(intI), ToolStripMenuItem).DropDownItems.Item(intJ).Name
                            Case "Close", "ConditionRec", "Other", "DataInput", "OrSearch", "WorkNoSet", "DuplicateSearch", "NumberEdit", "DataNoSet"
                                CType(.Items(intI), ToolStripMenuItem).DropDownItems.Item(intJ).Enabled = True
                            Case "AutoInput"
                                If vdLines = False Then CType(.Items(intI), ToolStripMenuItem).DropDownItems.Item(intJ).Enabled = False
                            Case Else
                                CType(.Items(intI), ToolStripMenuItem).DropDownItems.Item(intJ).Enabled = False
                        End Select
                    Else
                        If PD_DATATABLE_DATA.Rows.Count = 0 Then
                            '判断選択すべてで再決定
                            Select Case CType(.Items(intI), ToolStripMenuItem).DropDownItems.Item(intJ).Name
                                Case "Close", "ConditionRec", "Other", "DataInput", "OrSearch", "WorkNoSet", "DuplicateSearch", "NumberEdit", "DataNoSet"
                                    CType(.Items(intI), ToolStripMenuItem).DropDownItems.Item(intJ).Enabled = True
                                Case "AutoInput"
                                    If vdLines = False Then CType(.Items(intI), ToolStripMenuItem).DropDownItems.Item(intJ).Enabled = False
                                Case Else
                                    CType(.Items(intI), ToolStripMenuItem).DropDownItems.Item(intJ).Enabled = False
                            End Select
                        End If
                    End If
                Next
                ' The same rules then apply to the top-level item itself. If evaluating them
                ' throws, the Catch applies the no-data rules so the item still ends in a defined
                ' state.
                Try
                    '取り敢えず全部がいと
                    If PD_DATATABLE_DATA Is Nothing Then
                        '判断選択すべてで再決定
                        Select Case .Items(intI).Name
                            Case "Close", "ConditionRec", "Other", "DataInput", "OrSearch", "WorkNoSet", "DuplicateSearch", "NumberEdit", "DataNoSet"
                                .Items(intI).Enabled = True
                            Case "AutoInput"
                                If vdLines = False Then .Items(intI).Enabled = False
                            Case Else
                                .Items(intI).Enabled = False
                        End Select
                    Else
                        If PD_DATATABLE_DATA.Rows.Count = 0 Then
                            '判断選択すべてで再決定
                            Select Case .Items(intI).Name
                                Case "Close", "ConditionRec", "Other", "DataInput", "OrSearch", "WorkNoSet", "DuplicateSearch", "NumberEdit", "DataNoSet"
                                    .Items(intI).Enabled = True
                                Case "AutoInput"
                                    If vdLines = False Then .Items(intI).Enabled = False
                                Case Else
                                    .Items(intI).Enabled = False
                            End Select
                        End If
                    End If
                Catch ex As Exception
                    '判断選択すべてで再決定
                    Select Case .Items(intI).Name
                        Case "Close", "ConditionRec", "Other", "DataInput", "OrSearch", "WorkNoSet", "DuplicateSearch", "NumberEdit", "DataNoSet"
                            .Items(intI).Enabled = True
                        Case "AutoInput"
                            If vdLines = False Then .Items(intI).Enabled = False
                        Case Else
                            .Items(intI).Enabled = False
                    End Select
                End Try
            Next
        End With
    End Sub
End Class
