' Shows a dialog with one grid row per dropped field name, where the user picks a kind for each
' field from combo columns. The columns' layout, headers, widths and choices all come from the
' run-message XML. Load builds the columns and the rows from csFIELDNAME. The OK handler checks
' the picked kinds against the honorific, postal-normalization and postal-bar options, asks for a
' final confirmation, and then writes one csTBL row per grid row plus up to three extra rows. The
' cell handlers make combo cells store the integer Key but show the Item text, and the file button
' lets csFiles and csSheets grow with further files whose field list matches.
Imports System.Xml
Public Class dRDropFieldSet
    ''' <summary>
    ''' Pipe-separated field names with one leading character, which Load removes before splitting,
    ''' so "|Name|Zip" gives the rows Name and Zip. After Load it holds the stripped form, and
    ''' buttonFile_Click compares new files against that stripped form.
    ''' </summary>
    Public Property csFIELDNAME As String = Nothing
    ''' <summary>
    ''' Result table. It is built only when the final confirmation in the OK handler is answered
    ''' with neither No nor Cancel; otherwise it keeps whatever value it had before.
    ''' </summary>
    Public Property csTBL As DataTable = Nothing
    ''' <summary>
    ''' Base file path. Its directory is the dialog's starting folder, and its extension picks the
    ''' file filter in buttonFile_Click.
    ''' </summary>
    Public Property csFILENAME As String = Nothing
    Public Property csSHEET As String = Nothing
    ''' <summary>
    ''' Files added through buttonFile_Click. When csSheets is not Nothing, the two arrays are read
    ''' index by index as file and sheet pairs.
    ''' </summary>
    Public Property csFiles As String() = Nothing
    Public Property csSheets As String() = Nothing
    ''' <summary>
    ''' Message text, style and title read from the error or run XML. Load, the OK handler and the
    ''' file button all reuse this field before each MsgBox.
    ''' </summary>
    Private sMsg As PD_XML_MSGBOX_TYPE
    ''' <summary>エンターキーをタブとする</summary>
    <System.Security.Permissions.UIPermission(System.Security.Permissions.SecurityAction.Demand, Window:=System.Security.Permissions.UIPermissionWindow.AllWindows)>
    Protected Overrides Function ProcessDialogKey(ByVal keyData As Keys) As Boolean
        ' When a button has focus, the base handling runs, so Enter still clicks the button.
        If TypeOf Me.ActiveControl Is Button Then
            '現在のコントロールがボタン
            'Enterキーが押されたときは、クリックしたことにする
            Return MyBase.ProcessDialogKey(keyData)
        ElseIf (keyData And Keys.KeyCode) = Keys.Enter AndAlso
            (keyData And (Keys.Control Or Keys.Alt)) = Keys.None Then
            ' Plain Enter moves focus forward; Shift+Enter passes forward=False and moves
            ' backward. Returning True stops the base class from also handling the key.
            Me.ProcessTabKey((keyData And Keys.Shift) <> Keys.Shift)
            Return True
        End If
        ' Ctrl+Enter, Alt+Enter and all other keys keep their default behaviour.
        Return MyBase.ProcessDialogKey(keyData)
    End Function
    Private Sub dRDropNewData_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        'フォントを決定
        Me.Font = PD_FONT_POPUP
        '表示された項目名称
        Me.Text = PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "Text").InnerText
        'フォームにコントロールを設定
        If PF_FORMCONTROLSET(PD_SYSTEM_SETTING.sRunMessageXML, Me.Name, Me, ToolTip1, Nothing) = False Then
            sMSG = PF_GETXMLMSGBOX(PD_SYSTEM_SETTING.sErrMessageXML, "ErrMessage", "MsgBox" & PF_XMLSTRING_INDEX("FormControlSetErr"))
            MsgBox(sMSG.sMSGTEXT, sMSG.sMSGSTYLE, sMSG.sMSGTITLE & "(" & Me.Name & ")")
        End If
        'グリッドの初期設定
        With gridList
            .Font = PD_FONT_POPUP
            .ScrollBars = ScrollBars.Both
            '文字高設定
            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
            ' Fixed header height of 1.2 times the text height, for example 18 pixels for a
            ' 15-pixel text.
            .ColumnHeadersHeight = CInt(PF_TEXTHEIGHT(.Font) * 1.2)
            '行ヘッダー幅設定
            .RowHeadersWidth = PF_STRINGWIDTH(.Font, "", 3)
            '行の追加と削除を禁止
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            '背景色設定
            .AlternatingRowsDefaultCellStyle.BackColor = Color.LightGray
            '行の高さは自動調整しない
            .AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.None
            'データのドロップ、複数行選択を禁止
            .AllowDrop = False
            .MultiSelect = False
            '列幅、値そのほかの設定
            Dim xNode As XmlElement
            ' Each Field node adds one column, in document order, and xI links the node to its
            ' column. Later code reads column 0 as the field name and column 1 as the chosen
            ' kind's Key, so the first two Field nodes must describe those columns.
            Dim xGridColumn As XmlNodeList = PF_GETXMLNODELIST(PD_SYSTEM_SETTING.sRunMessageXML,
                                                        "DspMessage", Me.Name, "DataGridView", "Field")
            For xI As Integer = 0 To xGridColumn.Count - 1
                xNode = xGridColumn(xI)
                Select Case xNode.GetAttribute("Style")
                    Case "TextBox"
                        '対象がテキストボックス
                        Dim xCol As New DataGridViewTextBoxColumn()
                        .Columns.Add(xCol)
                    ' DisplayMember "Item" and ValueMember "Key" match the column names of the
                    ' table that the ComboBoxList case builds below.
                    Case "ComboBox"
                        '対象がコンボボックス
                        Dim xCol As New DataGridViewComboBoxColumn()
                        '平らにする
                        xCol.FlatStyle = FlatStyle.Flat
                        '表示された項目名称を別名指定
                        xCol.DisplayMember = "Item"
                        '値を別名指定
                        xCol.ValueMember = "Key"
                        .Columns.Add(xCol)
                End Select
                'その他の設定
                With .Columns(xI)
                    '自動並び替え禁止
                    .SortMode = Windows.Forms.DataGridViewColumnSortMode.Programmatic
                    'ヘッダーは中央寄せ
                    .HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                    'その他の設定
                    For xJ As Integer = 0 To xGridColumn(xI).ChildNodes.Count - 1
                        Select Case xGridColumn(xI).ChildNodes(xJ).Name
                            ' The width comes from the digit count in the node text. A digit count
                            ' of 0 also hides the column, so "0" gives a column that exists but is
                            ' never shown.
                            Case "Digit"
                                '文字サイズでの幅で列オートフィット
                                .Width = PF_FORM_STRINGSIZE(Me,
                                    gridList.Font, CInt(xGridColumn(xI).ChildNodes(xJ).InnerText)).Width
                                If CInt(xGridColumn(xI).ChildNodes(xJ).InnerText) = 0 Then
                                    .Visible = False
                                Else
                                    .Visible = True
                                End If
                            Case "Name"
                                .Name = xGridColumn(xI).ChildNodes(xJ).InnerText
                            Case "Text"
                                .HeaderText = xGridColumn(xI).ChildNodes(xJ).InnerText
                            ' Mapping nodes are accepted but change nothing in this dialog.
                            Case "Mapping"
                            Case "ToolTip"
                                .ToolTipText = xGridColumn(xI).ChildNodes(xJ).InnerText
                            Case "Alignment"
                                ' "右" aligns cells right and "中" centres them; any other text,
                                ' including an empty one, aligns them left.
                                Select Case xGridColumn(xI).ChildNodes(xJ).InnerText
                                    Case "右"
                                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                                    Case "中"
                                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                                    Case Else
                                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                                End Select
                            Case "ComboBoxList"
                                ' Builds the choice list: each child node becomes a row whose Item
                                ' is the node text and whose Key is its Index attribute converted
                                ' with CInt. For example, a child with the text "郵便番号" and
                                ' Index="2" lets the cell store 2 while showing that text.
                                Dim xTbl As New DataTable()
                                xTbl.Columns.Add("Item", GetType(String))
                                xTbl.Columns.Add("Key", GetType(Integer))
                                For xK As Integer = 0 To xGridColumn(xI).ChildNodes(xJ).ChildNodes.Count - 1
                                    xNode = xGridColumn(xI).ChildNodes(xJ).ChildNodes(xK)
                                    ' The table is new, so the row just added is at position xK,
                                    ' which the next two lines index.
                                    xTbl.Rows.Add(xTbl.NewRow())
                                    xTbl.Rows(xK)(0) = xGridColumn(xI).ChildNodes(xJ).ChildNodes(xK).InnerText
                                    xTbl.Rows(xK)(1) = CInt(xNode.GetAttribute("Index"))
                                Next
                                ' The cast only succeeds when this Field's Style created a combo
                                ' column.
                                CType(gridList.Columns(xI), DataGridViewComboBoxColumn).DataSource = xTbl
                        End Select
                    Next
                End With
            Next
            '見出しテキスト中央寄せ
            .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        End With
        ' Any exception in this block, for example from a Nothing csFIELDNAME, is swallowed, and
        ' the grid keeps the rows added up to that point.
        Try
            With gridList
                'フィールド名を登録
                csFIELDNAME = csFIELDNAME.Substring(1)
                Dim xarrFIELD() As String = csFIELDNAME.Split("|")
                For xI As Integer = 0 To xarrFIELD.Length - 1
                    .Rows.Add()
                    .Rows(xI).Cells(0).Value = xarrFIELD(xI)
                    ' An empty kind cell means "not set". The OK handler detects this through an
                    ' empty FormattedValue and records key 0 for it.
                    .Rows(xI).Cells(1).Value = Nothing
                Next
            End With
        Catch ex As Exception
        End Try
        '敬称付加の初期設定
        checkKeisyo.Checked = False
        labelKeisyo.Enabled = False
        textKeisyo.Text = Nothing
        textKeisyo.Enabled = False
        ' Index 0 is later written to csTBL as AddressWide "Nothing".
        ComboAddressWide.SelectedIndex = 0
        gridList.Focus()
    End Sub
    ''' <summary>キャンセルボタン</summary>
    Private Sub buttonCancel_Click(sender As Object, e As EventArgs) Handles buttonCancel.Click
        ' The dialog closes without building csTBL.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Dispose()
    End Sub
    ''' <summary>ＯＫボタン</summary>
    Private Sub buttonOK_Click(sender As Object, e As EventArgs) Handles buttonOK.Click
        ' xFLG is reused as the "found" flag by each check below and is reset before every reuse.
        ' xHOSEIFLG marks that a customer-code row must be appended.
        Dim xFLG As Boolean = False
        Dim xHOSEIFLG As Boolean = False
        Dim Memo As String = ""
        '個人名付加文字が入力されているか確認
        If checkKeisyo.Checked Then
            '入力されていないのにチェックが入っている
            If Nothing = textKeisyo.Text Then
                ' No returns the user to the text box. Any other answer continues with the
                ' honorific still on and the text empty.
                If MsgBoxResult.No = PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage",
                Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("buttonOK"), "MsgBox" & PF_XMLSTRING_INDEX("KeisyoNothing")) Then
                    textKeisyo.Focus()
                    Return
                End If
            Else
                ' Looks for at least one row whose kind Key is 6, 7, 8, 10 or 11. If there is
                ' none, the user can go back or continue without the honorific.
                For xRowCnt As Integer = 0 To gridList.Rows.Count - 1
                    ' The same Nothing comparison makes this test mean "this row has a kind
                    ' picked", because an unpicked combo cell formats as an empty string.
                    If Nothing <> gridList.Rows(xRowCnt).Cells(1).FormattedValue.ToString() Then
                        Select Case CType(gridList.Rows(xRowCnt).Cells(1), DataGridViewComboBoxCell).Value.ToString()
                            Case "6", "7", "8", "10", "11"
                                xFLG = True
                                Exit For
                        End Select
                    End If
                Next
                If xFLG = False Then
                    If MsgBoxResult.No = PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage",
                        Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("buttonOK"), "MsgBox" & PF_XMLSTRING_INDEX("KeisyoSettingNothing")) Then
                        textKeisyo.Focus()
                        Return
                    Else
                        ' Unchecking raises checkKeisyo_CheckedChanged, which clears and disables
                        ' the text, so csTBL later records False and an empty honorific.
                        checkKeisyo.Checked = False
                    End If
                End If
                xFLG = False
            End If
        End If
        '何か設定されているかを確認
        For xRowCnt As Integer = 0 To gridList.Rows.Count - 1
            'すでに設定されている
            If Nothing <> gridList.Rows(xRowCnt).Cells(1).FormattedValue.ToString() Then
                xFLG = True
                Exit For
            End If
        Next
        If xFLG = False Then
            '項目が何も選択されていない
            If MsgBoxResult.No = PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage",
                Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("buttonOK"), "MsgBox" & PF_XMLSTRING_INDEX("SettingNothing")) Then
                gridList.Focus()
                Return
            End If
        End If
        '郵便番号正規化
        If checkPostalNomal.Checked Then
            xFLG = False
            For xRowCnt As Integer = 0 To gridList.Rows.Count - 1
                If Nothing <> gridList.Rows(xRowCnt).Cells(1).FormattedValue.ToString() Then
                    If "2" = gridList.Rows(xRowCnt).Cells(1).Value.ToString Then
                        Memo = gridList.Rows(xRowCnt).Cells(0).Value.ToString
                        xFLG = True
                        Exit For
                    End If
                End If
            Next
            If xFLG = False Then
                If MsgBoxResult.No = PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage",
                Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("buttonOK"), "MsgBox" & PF_XMLSTRING_INDEX("PostalCode")) Then
                    gridList.Focus()
                    Return
                Else
                    ' With the option turned off, neither Memo nor the extra row is used.
                    checkPostalNomal.Checked = False
                End If
            End If
        End If
        '郵便番号計算チェック
        If checkPostalBar.Checked Then
            xFLG = False
            For xRowCnt As Integer = 0 To gridList.Rows.Count - 1
                If Nothing <> gridList.Rows(xRowCnt).Cells(1).FormattedValue.ToString() Then
                    If "13" = gridList.Rows(xRowCnt).Cells(1).Value.ToString Then
                        xFLG = True
                        Exit For
                    End If
                End If
            Next
            '郵便番号をカスタマーコードで設定
            If xFLG = False Then
                If MsgBoxResult.No = PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage",
                     Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("buttonOK"), "MsgBox" & PF_XMLSTRING_INDEX("PostalBarAdd")) Then
                    gridList.Focus()
                    Return
                Else
                    xHOSEIFLG = True
                    xFLG = True
                End If
            End If
            If xFLG = True Then
                xFLG = False
                '郵便番号が選択されているか
                For xRowCnt As Integer = 0 To gridList.Rows.Count - 1
                    If Nothing <> gridList.Rows(xRowCnt).Cells(1).FormattedValue.ToString() Then
                        If "2" = gridList.Rows(xRowCnt).Cells(1).Value.ToString Then
                            xFLG = True
                            Exit For
                        End If
                    End If
                Next
            End If
            If xFLG = True Then
                xFLG = False
                '住所が選択されているか
                For xRowCnt As Integer = 0 To gridList.Rows.Count - 1
                    If Nothing <> gridList.Rows(xRowCnt).Cells(1).FormattedValue.ToString() Then
                        If ("3" = gridList.Rows(xRowCnt).Cells(1).Value.ToString) OrElse
                            ("15" = gridList.Rows(xRowCnt).Cells(1).Value.ToString) OrElse
                            ("16" = gridList.Rows(xRowCnt).Cells(1).Value.ToString) Then
                            xFLG = True
                            Exit For
                        End If
                    End If
                Next
            End If
            ' If the Key 2 row or the address row is missing, No returns to the grid, and any
            ' other answer keeps the option on.
            If xFLG = False Then
                If MsgBoxResult.No = PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage",
                    Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("buttonOK"), "MsgBox" & PF_XMLSTRING_INDEX("PostalBar")) Then
                    gridList.Focus()
                    Return
                End If
            End If
        End If
        '住所を確認する
        xFLG = False
        For xRowCnt As Integer = 0 To gridList.Rows.Count - 1
            If Nothing <> gridList.Rows(xRowCnt).Cells(1).FormattedValue.ToString() Then
                If ("15" = gridList.Rows(xRowCnt).Cells(1).Value.ToString) OrElse
                   ("16" = gridList.Rows(xRowCnt).Cells(1).Value.ToString) Then
                    If xFLG = False Then
                        xFLG = True
                    Else
                        'すでに選択している
                        PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage",
                            Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("buttonOK"), "MsgBox" & PF_XMLSTRING_INDEX("AddressOverlap"))
                        gridList.Focus()
                        Return
                    End If
                End If
            End If
        Next
        ' Walks the picked rows in grid order. State 0 lasts until the first Key 3, 4 or 5 (state
        ' 1) or the first Key 15 or 16 (state 2). For example, keys 3 then 15 are rejected in
        ' state 1, while 15 then 3 pass, because state 2 skips every row except another 15 or 16.
        Dim xStep As Byte = 0
        '住所の選択を確認する
        For xRowCnt As Integer = 0 To gridList.Rows.Count - 1
            If Nothing <> gridList.Rows(xRowCnt).Cells(1).FormattedValue.ToString() Then
                Select Case xStep
                    '住所にいない
                    Case 0
                        Select Case gridList.Rows(xRowCnt).Cells(1).Value.ToString
                            Case "15", "16"
                                xStep = 2
                            Case "3", "4", "5"
                                xStep = 1
                        End Select
                    '郵便番号で選択
                    Case 1
                        Select Case gridList.Rows(xRowCnt).Cells(1).Value.ToString
                            Case "15", "16"
                                'すでに選択している
                                PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage",
                                             Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("buttonOK"), "MsgBox" & PF_XMLSTRING_INDEX("AddressOverlap2"))
                                gridList.Focus()
                                Return
                        End Select
                    '住所で選択
                    Case 2
                        Select Case gridList.Rows(xRowCnt).Cells(1).Value.ToString
                            Case "15", "16"
                            Case Else
                                Continue For
                        End Select
                        'すでに選択している
                        PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage",
                                             Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("buttonOK"), "MsgBox" & PF_XMLSTRING_INDEX("AddressOverlap2"))
                        gridList.Focus()
                        Return
                End Select
            End If
        Next
        ' Final confirmation. No returns to the grid; Cancel closes without a table; any other
        ' answer builds csTBL and closes with OK.
        sMSG = PF_GETXMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage",
            Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("buttonOK"), "MsgBox" & PF_XMLSTRING_INDEX("Run"))
        Dim xColCnt As Integer = 0
        Select Case MsgBox(sMSG.sMSGTEXT, sMSG.sMSGSTYLE, sMSG.sMSGTITLE)
            Case MsgBoxResult.No
                gridList.Focus()
                Return
            Case MsgBoxResult.Cancel
                Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Case Else
                ' Every row of the table repeats the dialog-wide option values, so a reader can
                ' take them from any row.
                csTBL = New DataTable()
                csTBL.Columns.Add("ItemNam", GetType(String))
                csTBL.Columns.Add("keyNo", GetType(Integer))
                csTBL.Columns.Add("BarCode", GetType(Boolean))
                csTBL.Columns.Add("Digit", GetType(Integer))
                csTBL.Columns.Add("KeisyoSet", GetType(Boolean))
                csTBL.Columns.Add("KeisyoString", GetType(String))
                csTBL.Columns.Add("MailNoAdd", GetType(Boolean))
                csTBL.Columns.Add("FieldCheck", GetType(Boolean))
                csTBL.Columns.Add("PostalNormal", GetType(Boolean))
                csTBL.Columns.Add("AddressWide", GetType(String))
                Dim xWide = ""
                ' An index outside 0 to 2 leaves AddressWide as an empty string.
                Select Case ComboAddressWide.SelectedIndex
                    Case 0
                        xWide = "Nothing"
                    Case 1
                        xWide = "Wide"
                    Case 2
                        xWide = "Narrow"
                End Select
                For xRowCnt As Integer = 0 To gridList.Rows.Count - 1
                    csTBL.Rows.Add(csTBL.NewRow())
                    csTBL.Rows(xRowCnt)(0) = gridList.Item(0, xRowCnt).FormattedValue.ToString
                    ' A row with no kind gets keyNo 0. Otherwise the cell's Value, kept as the
                    ' integer Key by gridList_CellValueChanged, is converted back with CInt.
                    If Nothing = gridList.Item(1, xRowCnt).FormattedValue.ToString Then
                        csTBL.Rows(xRowCnt)(1) = 0
                    Else
                        csTBL.Rows(xRowCnt)(1) = CInt(gridList.Item(1, xRowCnt).Value.ToString)
                    End If
                    csTBL.Rows(xRowCnt)(2) = checkPostalBar.Checked()
                    ' Digit is always 0 here. FieldCheck below is True for rows taken from the
                    ' grid and False for every appended row.
                    csTBL.Rows(xRowCnt)(3) = 0
                    csTBL.Rows(xRowCnt)(4) = checkKeisyo.Checked()
                    csTBL.Rows(xRowCnt)(5) = textKeisyo.Text
                    csTBL.Rows(xRowCnt)(6) = checkMailField.Checked()
                    csTBL.Rows(xRowCnt)(7) = True
                    csTBL.Rows(xRowCnt)(8) = checkPostalNomal.Checked()
                    csTBL.Rows(xRowCnt)(9) = xWide
                Next
                'ドロップされたデータ列数
                xColCnt = gridList.Rows.Count
                If True = xHOSEIFLG Then
                    csTBL.Rows.Add(csTBL.NewRow())
                    csTBL.Rows(xColCnt)(0) = "ｶｽﾀﾏｺｰﾄﾞ"
                    csTBL.Rows(xColCnt)(1) = 13
                    csTBL.Rows(xColCnt)(2) = checkPostalBar.Checked()
                    csTBL.Rows(xColCnt)(3) = 0
                    csTBL.Rows(xColCnt)(4) = checkKeisyo.Checked()
                    csTBL.Rows(xColCnt)(5) = textKeisyo.Text
                    csTBL.Rows(xColCnt)(6) = checkMailField.Checked()
                    csTBL.Rows(xColCnt)(7) = False
                    csTBL.Rows(xColCnt)(8) = checkPostalNomal.Checked()
                    csTBL.Rows(xColCnt)(9) = xWide
                    xColCnt += 1
                End If
                'メール便番号
                If True = checkMailField.Checked Then
                    csTBL.Rows.Add(csTBL.NewRow())
                    csTBL.Rows(xColCnt)(0) = "メール便番号"
                    csTBL.Rows(xColCnt)(1) = 14
                    csTBL.Rows(xColCnt)(2) = checkPostalBar.Checked()
                    csTBL.Rows(xColCnt)(3) = 0
                    csTBL.Rows(xColCnt)(4) = checkKeisyo.Checked()
                    csTBL.Rows(xColCnt)(5) = textKeisyo.Text
                    csTBL.Rows(xColCnt)(6) = checkMailField.Checked()
                    csTBL.Rows(xColCnt)(7) = False
                    csTBL.Rows(xColCnt)(8) = checkPostalNomal.Checked()
                    csTBL.Rows(xColCnt)(9) = xWide
                    xColCnt += 1
                End If
                '郵便番号を正規化
                If True = checkPostalNomal.Checked Then
                    csTBL.Rows.Add(csTBL.NewRow())
                    csTBL.Rows(xColCnt)(0) = "元の" & Memo
                    csTBL.Rows(xColCnt)(1) = 0
                    csTBL.Rows(xColCnt)(2) = checkPostalBar.Checked()
                    csTBL.Rows(xColCnt)(3) = 0
                    csTBL.Rows(xColCnt)(4) = checkKeisyo.Checked()
                    csTBL.Rows(xColCnt)(5) = textKeisyo.Text
                    csTBL.Rows(xColCnt)(6) = checkMailField.Checked()
                    csTBL.Rows(xColCnt)(7) = False
                    csTBL.Rows(xColCnt)(8) = checkPostalNomal.Checked()
                    csTBL.Rows(xColCnt)(9) = xWide
                    xColCnt += 1
                End If
                Me.DialogResult = Windows.Forms.DialogResult.OK
        End Select

            ' Runs for both Cancel and the OK path, so the form is disposed once the result is
            ' set.
            Me.Dispose()
    End Sub

    ''' <summary>
    ''' Checking fills the text box with the default from the XML, and unchecking clears it. Any
    ''' text the user typed is lost when the box is toggled.
    ''' </summary>
    Private Sub checkKeisyo_CheckedChanged(sender As Object, e As EventArgs) Handles checkKeisyo.CheckedChanged
        If checkKeisyo.Checked() Then
            labelKeisyo.Enabled = True
            textKeisyo.Text = PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage",
                                                   Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("textKeisyo"),
                                                   "Default" & PF_XMLSTRING_INDEX("Kojin")).InnerText
            textKeisyo.Enabled = True
        Else
            labelKeisyo.Enabled = False
            textKeisyo.Text = Nothing
            textKeisyo.Enabled = False
        End If
    End Sub
    ''' <summary>Mono keeps a picked combo item's shown text as the cell's value: the cell takes its Key instead.</summary>
    Private Sub gridList_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles gridList.CellValueChanged
        ' If the new Value equals an Item text, it is replaced with that row's Key. The
        ' replacement raises this event again with an Integer, which no String Item equals, so the
        ' handler stops there.
        If TypeOf gridList.Columns(e.ColumnIndex) Is DataGridViewComboBoxColumn Then
            For Each xRow As DataRow In CType(CType(gridList.Columns(e.ColumnIndex), DataGridViewComboBoxColumn).DataSource, DataTable).Rows
                If xRow("Item").Equals(gridList(e.ColumnIndex, e.RowIndex).Value) Then gridList(e.ColumnIndex, e.RowIndex).Value = xRow("Key")
            Next
        End If
    End Sub
    ''' <summary>Mono shows a combo cell's Key as it is: the cell shows its item instead.</summary>
    Private Sub gridList_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles gridList.CellFormatting
        ' Matches only when e.Value holds the same boxed Integer as a Key. FormattingApplied=True
        ' keeps the grid from formatting the value again.
        If TypeOf gridList.Columns(e.ColumnIndex) Is DataGridViewComboBoxColumn Then
            For Each xRow As DataRow In CType(CType(gridList.Columns(e.ColumnIndex), DataGridViewComboBoxColumn).DataSource, DataTable).Rows
                If xRow("Key").Equals(e.Value) Then e.Value = xRow("Item") : e.FormattingApplied = True
            Next
        End If
    End Sub
    ''' <summary>The kind list shows its Japanese items (PS_COMBOITEMHEIGHT).</summary>
    Private Sub gridList_EditingControlShowing(sender As Object, e As DataGridViewEditingControlShowingEventArgs) Handles gridList.EditingControlShowing
        PS_COMBOITEMHEIGHT(e.Control)
    End Sub
    Private Sub gridList_CellEnter(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles gridList.CellEnter
        Dim dgv As DataGridView = DirectCast(sender, DataGridView)
        '列がComboBoxColumnの時
        If TypeOf dgv(e.ColumnIndex, e.RowIndex) Is DataGridViewComboBoxCell Then
            'すぐ編集モードにする
            dgv.BeginEdit(False)
            ' Mono keeps the item last picked in another cell: the list starts from this cell's own item.
            DirectCast(dgv.EditingControl, ComboBox).SelectedIndex = DirectCast(dgv.EditingControl, ComboBox).FindStringExact(dgv(e.ColumnIndex, e.RowIndex).FormattedValue.ToString)
            'すぐドロップダウンする
            DirectCast(dgv.EditingControl, DataGridViewComboBoxEditingControl).DroppedDown = True
        End If
    End Sub

    Private Sub buttonFile_Click(sender As Object, e As EventArgs) Handles buttonFile.Click
        ' When files were already added, they are listed (with "(sheet)" after each one when sheet
        ' names exist), and No cancels adding more.
        If csFiles IsNot Nothing Then
            sMSG = PF_GETXMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage",
                                Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("buttonFile"), "MsgBox" & PF_XMLSTRING_INDEX("FileAddTo"))
            Dim xStr = ""
            If csSheets IsNot Nothing Then
                'シート名があるとき
                For xI As Integer = 0 To csFiles.Length - 1
                    xStr &= vbNewLine & csFiles(xI) & "(" & csSheets(xI) & ")"
                Next
            Else
                For xI As Integer = 0 To csFiles.Length - 1
                    xStr &= vbNewLine & csFiles(xI)
                Next
            End If
            If MsgBoxResult.No = MsgBox(sMSG.sMSGTEXT & xStr, sMSG.sMSGSTYLE, sMSG.sMSGTITLE) Then
                Return
            End If
        End If
        '追加ファイルの指定をする
        Dim ofdWrite As New OpenFileDialog
        'ダイアログのタイトルを指定する
        ofdWrite.Title = PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage",
                            Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("buttonFile"), "DialogTitle").InnerText
        ofdWrite.InitialDirectory = System.IO.Path.GetDirectoryName(csFILENAME)
        Dim xStr1 = ""
        Dim xStr2 = ""
        ' xStr1 and xStr2 are "|"-joined lists of every registered file and sheet, with the base
        ' file first. Later steps test for duplicates by substring search in them.
        xStr1 = "|" & csFILENAME
        If csSHEET <> Nothing Then
            xStr2 = "|" & csSHEET
        End If
        If csFiles IsNot Nothing Then
            If csSheets IsNot Nothing Then
                'シート名があるとき
                For xI As Integer = 0 To csFiles.Length - 1
                    xStr1 &= "|" & csFiles(xI)
                    xStr2 &= "|" & csSheets(xI)
                Next
            Else
                For xI As Integer = 0 To csFiles.Length - 1
                    xStr1 &= "|" & csFiles(xI)
                Next
            End If
        End If
        Dim xFilter As String
        ' Only ".xls", ".xlsx" and ".txt" get their own filter; every other extension offers CSV
        ' files.
        Select Case System.IO.Path.GetExtension(csFILENAME)
            Case ".xls"
                xFilter = "Excel(*.xls)|*.xls"
            Case ".xlsx"
                xFilter = "Excel(*.xlsx)|*.xlsx"
            Case ".txt"
                xFilter = "UNICodeテキスト(Tab区切り)|*.txt"
            Case Else
                xFilter = "CSV(*.csv)|*.csv"
        End Select
        ofdWrite.Filter = xFilter
        '複数のファイルを選択可能に
        ofdWrite.Multiselect = True

        If ofdWrite.ShowDialog(Me) = DialogResult.OK Then
            Dim xMOZI As String = ""
            For Each xFile As String In ofdWrite.FileNames
                '拡張子が"xls"や"xlsx"ならばファイルを追加
                If "Excel(*.xls)|*.xls" = xFilter Then
                    If "" <> xMOZI Then
                        xMOZI &= "|"
                    End If
                    xMOZI &= xFile
                ElseIf "Excel(*.xlsx)|*.xlsx" = xFilter Then
                    If "" <> xMOZI Then
                        xMOZI &= "|"
                    End If
                    xMOZI &= xFile
                Else
                    If Not xStr1.Contains("|" & xFile) Then
                        If "" <> xMOZI Then
                            xMOZI &= "|"
                        End If
                        xMOZI &= xFile
                    End If
                End If
            Next
            ' If no file survived, Split returns a single empty string.
            Dim xArrFile() As String = xMOZI.Split("|")
            Dim xArrSheet() As String = Nothing
            Dim xSHT As String = ""
            Dim xCnt As Integer = 0
            For xI As Integer = 0 To xArrFile.Length - 1
                xMOZI = ""
                ' A file is kept only when the field list returned by PF_DROPFILECHECK, with its
                ' first character removed, equals the stripped csFIELDNAME. xMOZI is cleared
                ' before the call and, when it comes back non-empty, goes into the sheet list.
                If csFIELDNAME = PF_DROPFILECHECK(xArrFile(xI), xCnt, xMOZI).Substring(1) Then
                    If "" <> xMOZI Then
                        ' The same file with the same sheet is already registered, so it is not
                        ' added again.
                        If xStr1.Contains("|" & xArrFile(xI)) AndAlso xStr2.Contains("|" & xMOZI) Then
                            '登録済み
                            'ファイルを無しにする
                            xArrFile(xI) = ""
                        Else
                            If "" <> xSHT Then
                                xSHT &= "|"
                            End If
                            xSHT &= xMOZI
                        End If
                    End If
                Else
                    xArrFile(xI) = ""
                End If
            Next
            xMOZI = ""
            ' Rejected entries were blanked above; this loop joins only the remaining files, each
            ' with a leading "|".
            For xI As Integer = 0 To xArrFile.Length - 1
                If "" <> xArrFile(xI).ToString Then
                    xMOZI &= "|" & xArrFile(xI)
                End If
            Next
            ' The lists are rebuilt from csFiles and csSheets alone, leaving out the base file, so
            ' that the new files can be appended to them.
            xStr1 = ""
            If csFiles IsNot Nothing Then
                For xI As Integer = 0 To csFiles.Length - 1
                    xStr1 &= "|" & csFiles(xI)
                Next
            End If
            xStr2 = ""
            If csSheets IsNot Nothing Then
                For xI As Integer = 0 To csSheets.Length - 1
                    xStr2 &= "|" & csSheets(xI)
                Next
            End If
            ' For example, csFiles {"a.csv"} and a new "b.csv" give "|a.csv|b.csv", which becomes
            ' {"a.csv","b.csv"}. When both parts are empty, csFiles becomes Nothing.
            If "" <> xStr1 & xMOZI Then
                csFiles = (xStr1 & xMOZI).Substring(1).Split("|")
            Else
                csFiles = Nothing
            End If
            If "" <> xStr2 & xSHT Then
                ' New sheet names are appended after the existing ones, in the same order as their
                ' files. When there are no sheets at all, csSheets becomes Nothing.
                csSheets = (xStr2 & If("" <> xSHT, "|" & xSHT, "")).Substring(1).Split("|")
            Else
                csSheets = Nothing
            End If
        End If
        ' Disposed on both outcomes of ShowDialog.
        ofdWrite.Dispose()
    End Sub

End Class
