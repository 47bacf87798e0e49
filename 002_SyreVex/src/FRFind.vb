''' <summary>
''' Drives the search screen that opens inside the main MDI window: each filled text box becomes one
''' condition in a WHERE clause on DMData, and the number of matching rows decides where control
''' goes next. No match shows a message. One match is copied into the DWData work table and opened
''' on the card form, and several matches open FRGrid with an ORDER BY built from the same fields.
''' The function-key menu on FMMain is rebuilt by SFUNCSET, and FncMenu_Click then dispatches by
''' item Tag. From this screen the user can also add a new record, import a file, run the default
''' automatic input or close. State moves between handlers through form fields, such as the active
''' control index and the built SQL fragments, and through shared PD_ globals.
''' </summary>
Friend Class FRFind
    '------------------------------------------------------------------------------------------------------------------------------
    '　機能：コンストラクタ
    ' 引数：なし   戻値：なし
    '------------------------------------------------------------------------------------------------------------------------------
    Public Sub New()
        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()
        '表示位置調整
        Me.MdiParent = FMMain
        ' Showing FMMain here makes sure the MDI parent is visible before this child is loaded
        ' into it.
        FMMain.Show()
    End Sub

    '------------------------------------------------------------------------------------------------------------------------------
    '　機能：メンバー変数定義
    '------------------------------------------------------------------------------------------------------------------------------
    '選択コントロールTAG退避
    Private SACTIVECONTROLID As Integer = -1
    '検索索結果文字退避
    Private SSTRINGWHERE As String = ""
    ''' <summary>
    ''' SSTRINGWHERE and SSTRINGORDER hold the results of SWHERESTRING, and RET_SEARCH reads them
    ''' right after that call; on a failed build both are reset to empty.
    ''' </summary>
    Private SSTRINGORDER As String = ""
    Private SPAINTCHECK As Boolean = False '一度だけPaintメソッドを処理するフラグ
    ''' <summary>
    ''' SWHERESTRING sets this when input could not be turned into a condition, and RET_SEARCH
    ''' checks it before querying.
    ''' </summary>
    Private SERRORFLAG As Boolean = False
    '検索フィールドデータ有無抽出
    Private i As Integer = 0
    ''' <summary>
    ''' Like the field i above, these are form-level loop bounds shared by several methods. i is
    ''' reused as the loop counter in SWHERESTRING, FRFind_Paint, FRFind_Load's tab-order pass and
    ''' RET_GETRESERVE.
    ''' </summary>
    Private iEndWrk As Integer = 0
    '一覧データ抽出
    Private iEndRow As Integer = 0

    '------------------------------------------------------------------------------------------------------------------------------
    ' 機能：チェックボックスコントロール以外の OnKeyPress を無効にする
    '------------------------------------------------------------------------------------------------------------------------------
    Private Sub CtlBox_KeyPressOut(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        ' Setting Handled stops the character from reaching the control, so a box with this
        ' handler attached takes no typed text.
        e.Handled = True
    End Sub

    '------------------------------------------------------------------------------------------------------------------------------
    ' 機能：TextBoxEnterイベント
    '------------------------------------------------------------------------------------------------------------------------------
    Private Sub CtlBox_Enter(ByVal sender As Object, ByVal e As EventArgs)
        '選択されたコントロール番号を退避
        SACTIVECONTROLID = CType(CType(sender, System.Windows.Forms.Control).Tag, Integer)
        ' The Tag becomes the index into PD_CARD_CONTROL that TextBox_KeyPress uses to find the
        ' input mask. Because Enter fires before any key press in the newly focused box, the index
        ' always matches the box being typed in. Only text boxes get their IME mode switched.
        If TypeOf sender Is TextBox Then
            With CType(sender, TextBox)
                '入力モード変更
                PS_CHANGEIMEMODE(.Handle, .ImeMode, True)
            End With
        End If
    End Sub

    '----------------------------------------------------------------------------------------------------------------------------
    ' 機能：CHECKBOXのClickイベント
    '       Spaceにてチェック状態が変わる
    '----------------------------------------------------------------------------------------------------------------------------
    Private Sub CtlCheckBox_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Boxes whose names begin with "check" act as check boxes: a click toggles the text
        ' between a check mark and empty.
        With CType(sender, System.Windows.Forms.TextBox)
            If .Text = "" Then
                .Text = "✔"
            Else
                .Text = ""
            End If
        End With
    End Sub

    '---------------------------------------------------------------------------------
    ' 機能 : WHERE,ORDER文作成
    ' 機能説明 :  各コントロール値からWHERE文を作成  
    '---------------------------------------------------------------------------------
    Private Sub SWHERESTRING()
        ' Walks every text box on the form and appends one condition per non-empty box, joined
        ' with " And ". Each field name is also added, with a trailing comma, to the ORDER list.
        ' Any exception jumps to PE_ERROR_PROC.
        On Error GoTo PE_ERROR_PROC
        SERRORFLAG = False
        Dim WHERESTR As String = Nothing
        Dim ORDERSTR As String = Nothing
        Dim DataType As String = Nothing
        Dim ctl As Control
        '場所・TAGナンバー・フィールド型・繰り返し変数
        Dim NdxStr As String = Nothing
        Dim iNdxNo As Integer = 0
        Dim FindType As String = Nothing
        '再表示
        Refresh()
        ' Conditions and ORDER fields come out in the order of the form's Controls collection, so
        ' that order fixes the sort priority of the result grid.
        For Each ctl In Controls
            If TypeOf ctl Is TextBox Then
                With CType(ctl, TextBox)
                    ' In Visual Basic a string equal to Nothing also matches "", so empty boxes
                    ' are skipped and add neither a condition nor a sort field.
                    NdxStr = .Text.ToString '一旦文字列にする
                    'コントロールに入力がなければ無視
                    If NdxStr = Nothing Then
                        Continue For
                    Else
                        '文字列がNOT NULLならば"AND"を追加
                        If WHERESTR <> Nothing Then
                            WHERESTR += " And "
                        End If
                    End If
                    ' The Tag must hold an integer. Otherwise Integer.Parse throws, and the error
                    ' path clears the strings and sets SERRORFLAG.
                    iNdxNo = Integer.Parse(.Tag.ToString)
                    ' Data number 0 maps to the D_No column and 999 to W_No, both compared as
                    ' numbers. Any other number n maps to a column "F" plus n padded to three
                    ' digits; for example 5 gives F005. Its type and search style then come from
                    ' the matching mask row.
                    Select Case PD_CARD_CONTROL(iNdxNo).sDATANO
                        Case 0
                            WHERESTR += "D_No"
                            ORDERSTR += "D_No,"
                            DataType = "数値"
                        Case 999
                            WHERESTR += "W_No"
                            ORDERSTR += "W_No,"
                            DataType = "数値"
                        Case Else
                            WHERESTR += "F" + PD_CARD_CONTROL(iNdxNo).sDATANO.ToString("000")
                            ORDERSTR += "F" + PD_CARD_CONTROL(iNdxNo).sDATANO.ToString("000") + ","
                            ' This scans PD_DATATABLE_MASKBAS for the row whose F_No equals the
                            ' data number. F_Type selects numeric, date or text comparison, and
                            ' F_Find selects the LIKE pattern.
                            iEndWrk = PD_DATATABLE_MASKBAS.Rows.Count - 1
                            For i = 0 To iEndWrk
                                If PD_CARD_CONTROL(iNdxNo).sDATANO = DirectCast(PD_DATATABLE_MASKBAS.Rows(i).Item("F_No"), Integer) Then
                                    DataType = PD_DATATABLE_MASKBAS.Rows(i).Item("F_Type").ToString
                                    FindType = PD_DATATABLE_MASKBAS.Rows(i).Item("F_Find").ToString
                                    Exit For
                                End If
                            Next
                    End Select
                    ' For example, data number 5 with type text, F_Find "2" and input ab'c gives
                    ' F005 Like '%ab''c%'. Doubling the single quote keeps the literal closed.
                    Select Case DataType
                        Case "数値"
                            ' The input is parsed with the current culture but written with the
                            ' invariant culture, so "1,5" in a comma-decimal locale is written as
                            ' 1.5 in the SQL. Text that does not parse throws and goes to the
                            ' error path.
                            WHERESTR += "=" + Decimal.Parse(.Text).ToString(Globalization.CultureInfo.InvariantCulture)
                        Case "日付"
                            ' Dates are written as year/month/day between # delimiters, the date
                            ' literal form used by the OLE DB database here.
                            WHERESTR += " = #" + Date.Parse(.Text).ToString("yyyy/MM/dd", Globalization.CultureInfo.InvariantCulture) + "#"
                        Case Else
                            ' F_Find "1" matches text ending in the input, "2" text containing it
                            ' and "3" the exact text. Any other value, including empty, matches
                            ' text starting with the input.
                            Select Case FindType
                                Case "1"
                                    WHERESTR += " Like '%" + .Text.Replace("'", "''") + "'"
                                Case "2"
                                    WHERESTR += " Like '%" + .Text.Replace("'", "''") + "%'"
                                Case "3"
                                    WHERESTR += " Like '" + .Text.Replace("'", "''") + "'"
                                Case Else
                                    WHERESTR += " Like '" + .Text.Replace("'", "''") + "%'"
                            End Select
                    End Select
                End With
            End If
        Next
        ' With inputs D_No 12 and F005 "ab" under the default pattern, WHERE becomes D_No=12 And
        ' F005 Like 'ab%' and ORDER becomes D_No,F005, with a trailing comma.
        SSTRINGWHERE = WHERESTR
        SSTRINGORDER = ORDERSTR
        Exit Sub
' Any parse or lookup error clears both strings and sets SERRORFLAG, so RET_SEARCH stops.
PE_ERROR_PROC:
        MsgBox(Err.Description)
        MsgBox("検索データ入力を確認してください", MsgBoxStyle.Exclamation)
        SSTRINGWHERE = ""
        SSTRINGORDER = ""
        SERRORFLAG = True
    End Sub

    '------------------------------------------------------------------------------------------------------------------------------
    ' 機能：検索処理実行
    '------------------------------------------------------------------------------------------------------------------------------
    Private Sub RET_SEARCH()
        Dim ItemCount As Integer
        Dim AgainStr As String = Nothing
        ' Both connections are opened on demand, because the count query runs on the data
        ' connection and the work table is cleared and filled on the work connection.
        If PD_connection_DATA.State = ConnectionState.Closed Then
            PD_connection_DATA.Open()
        End If
        If PD_connection_WORK.State = ConnectionState.Closed Then
            PD_connection_WORK.Open()
        End If
        'ワーク削除
        PD_command_WORK.CommandText = "Delete From DWData"
        ' The previous work rows are cleared before searching. If this delete fails, the search
        ' stops with the error message before any filter is built.
        Try
            PD_command_WORK.ExecuteNonQuery()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
            Exit Sub
        End Try
        ' DWDataLines is cleared only when line data is turned on in the settings. This delete is
        ' not guarded, so its exception propagates to the caller.
        If PD_SYSTEM_SETTING.sLinesCheck = True Then
            PD_command_WORK.CommandText = "Delete From DWDataLines"
            PD_command_WORK.ExecuteNonQuery()
        End If
        ' The work tables are already empty at this point, so a search that stops on an input
        ' error still leaves them cleared.
        SWHERESTRING()
        If SERRORFLAG Then
            Exit Sub
        End If
        ' With no filled boxes SSTRINGWHERE stays empty, no WHERE is added, and every DMData row
        ' is counted.
        PD_SQLWORK = "Select Count(AutoNo) As cc From DMData"
        If SSTRINGWHERE <> Nothing Then
            PD_SQLWORK += " WHERE " + SSTRINGWHERE
        End If
        PD_command_DATA.CommandText = PD_SQLWORK
        ItemCount = DirectCast(PD_command_DATA.ExecuteScalar, Integer)
        PD_SQLWORK = "Select * From DMData"
        If SSTRINGWHERE <> Nothing Then
            PD_SQLWORK += " WHERE " + SSTRINGWHERE
        End If
        ' The row count picks the next screen: 0 shows a not-found message and stays here, 1 opens
        ' the record directly, and anything larger opens the list.
        Select Case ItemCount
            Case 0
                PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function", "Item" + PF_XMLSTRING_INDEX("FindRun"), "MsgBox" + PF_XMLSTRING_INDEX("NotFind"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            Case 1
                ' The single match is read into PD_DATATABLE_DATA, and DWData is loaded into
                ' PD_DATATABLE_WORK. DWData was emptied above, so the row added next is the only
                ' work row.
                PD_DATATABLE_DATA = New DataTable
                PDADAPTER_DATA = New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
                PDADAPTER_DATA.Fill(PD_DATATABLE_DATA)
                PD_DATATABLE_WORK = New DataTable
                PD_adapter_WORK = New OleDb.OleDbDataAdapter("SELECT * FROM DWData", PD_connection_WORK)
                PD_adapter_WORK.Fill(PD_DATATABLE_WORK)
                PD_DATATABLE_WORK.Rows.Add()
                With PD_DATATABLE_DATA
                    Dim column As DataColumn
                    For Each column In .Columns
                        ' AutoNo is not copied; every other DMData column is written into the
                        ' same-named work column, so DWData needs a column for each of them.
                        If "AutoNo" <> column.ColumnName Then
                            PD_DATATABLE_WORK.Rows(0).Item(column.ColumnName) = .Rows(0).Item(column.ColumnName)
                        End If
                    Next
                End With
                ' Once its values are in the work row, the temporary data table and adapter are
                ' released.
                PD_DATATABLE_DATA.Clear()
                PD_DATATABLE_DATA.Dispose()
                PDADAPTER_DATA.Dispose()
                ' Defaults are applied to the new work row, and sCurrentRow points at it for the
                ' card form about to open.
                PS_DATADEFAULT(PD_DATATABLE_WORK.Rows(PD_DATATABLE_WORK.Rows.Count - 1), Nothing)
                PD_SYORI.sCurrentRow = PD_DATATABLE_WORK.Rows.Count - 1
                ' A setting of 3 selects the simple card form; any other value selects the full
                ' card form.
                If PD_SYSTEM_SETTING.sSyskbn = 3 Then
                    Dim OBJ_FRCARD As FRCardSimp
                    OBJ_FRCARD = New FRCardSimp
                    OBJ_FRCARD.Show()
                Else
                    Dim OBJ_FRCARD As FRCard
                    OBJ_FRCARD = New FRCard
                    OBJ_FRCARD.Show()
                End If
                Me.Close()
                Me.Dispose()
            Case Else
                ' The ORDER list always ends in a comma, so D_No is appended to close it. Inputs
                ' on D_No and F005 give Order By D_No,F005,D_No. PD_SQLWORK holds this full query
                ' when FRGrid is created.
                PD_SQLWORK += " Order By " + SSTRINGORDER + "D_No"
                PD_SYORI.sCurrentRow = 0 'カーソル位置
                Dim OBJ_FRGRID As FRGrid
                OBJ_FRGRID = New FRGrid
                OBJ_FRGRID.Show()
                Me.Close()
                Me.Dispose()
        End Select
    End Sub

    '------------------------------------------------------------------------------------------------------------------------------
    ' 機能：Closeボタン選択処理実行
    '------------------------------------------------------------------------------------------------------------------------------
    Private Sub RET_CLOSE()
        ' In system mode 3 closing this screen closes the main window. Otherwise control returns
        ' to the menu.
        If PD_SYSTEM_SETTING.sSyskbn = 3 Then
            FMMain.Close()
        Else
            Select Case PD_SYORI.sMenuRet
                Case "MS0101"
                    If PD_connection_WORK.State = ConnectionState.Closed Then
                        PD_connection_WORK.Open()
                    End If
                    ' When the menu return code is MS0101, pending rows in DRData are counted
                    ' before leaving. The count is stored in sReserveCount, which FRFind_Load
                    ' reads to enable the Reserve item.
                    PD_command_WORK.CommandText = "Select Count(AutoNo) As 件数 From DRData"
                    PD_SYSTEM_SETTING.sReserveCount = DirectCast(PD_command_WORK.ExecuteScalar, Integer)
                    If PD_SYSTEM_SETTING.sReserveCount > 0 Then
                        ' The pending rows, and their DRDataLines rows if that table exists, are
                        ' deleted only when the user answers Yes. Any other answer keeps them and
                        ' the count.
                        If MsgBoxResult.Yes = PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function", "Item" + PF_XMLSTRING_INDEX("Close"), "MsgBox" + PF_XMLSTRING_INDEX("Reserve"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing) Then
                            PD_SYSTEM_SETTING.sReserveCount = 0
                            PD_command_WORK.CommandText = "Delete * From DRData"
                            PD_command_WORK.ExecuteNonQuery()
                            If PF_TABLEEXISTS("DRDataLines", 1, Nothing, True) Then
                                PD_command_WORK.CommandText = "Delete * From DRDataLines"
                                PD_command_WORK.ExecuteNonQuery()
                            End If
                        End If
                    End If
                Case Else
            End Select
            ' FRFind_FormClosed runs its cleanup and shows the menu again only when this code is
            ' set, so it must be assigned before Close.
            PD_SYORI.sMenuRet = "MM0101"
            Me.Close()
            Me.Dispose()
        End If
    End Sub

    '---------------------------------------------------------------------------------
    ' 機能：テキストボックス入力文字制限処理（Text_Box_KeyPressイベント）
    ' 機能：テキストボックス以外に入力の禁止される文字列を表示
    ' 備考：全てのテキストボックス内で使用
    '---------------------------------------------------------------------------------
    Private Sub TextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)

        ' Enter is swallowed here so it never inserts a line break; FRFind_KeyDown handles Enter
        ' as the search key.
        If e.KeyChar = vbCr Then
            '改行
            e.Handled = True
        Else
            ' The mask of the box set as active in CtlBox_Enter picks the character class checked
            ' by PF_KEYPRESS: masks 1 and 4 use class 2, mask 2 uses class 3 and mask 3 uses class
            ' 4. Characters that PF_KEYPRESS flags are discarded, and other masks accept every
            ' character.
            Select Case PD_CARD_CONTROL(SACTIVECONTROLID).sINPUTMASK
                Case 1, 4
                    If PF_KEYPRESS(2, e.KeyChar) Then
                        e.Handled = True
                    End If
                Case 2
                    If PF_KEYPRESS(3, e.KeyChar) Then
                        e.Handled = True
                    End If
                Case 3
                    If PF_KEYPRESS(4, e.KeyChar) Then
                        e.Handled = True
                    End If
            End Select
        End If

    End Sub

    '------------------------------------------------------------------------------------------------------------------------------
    ' 機能：最終行改行コード除去
    '------------------------------------------------------------------------------------------------------------------------------
    Private Sub TextBox_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        Dim s As String
        ' Empty text is left unchanged.
        With CType(sender, CS_MaxByteTextBox)
            s = .Text
            If s = "" Then
                Exit Sub
            End If
            ' Only one trailing CR LF pair is removed; for example "abc" followed by two pairs
            ' keeps one pair.
            If s.EndsWith(vbCrLf) Then
                .Text = s.Substring(0, s.Length - 2)
            End If
        End With

    End Sub
    '------------------------------------------------------------------------------------------------------------------------------
    ' 機能：使用可能になったとき
    ' 機能説明: ファンクションキー,ヘッダー内容変更
    '------------------------------------------------------------------------------------------------------------------------------
    Private Sub FRFind_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.EnabledChanged
        ' The menu and header are set up again each time the form becomes enabled. Mono also disables and enables
        ' the form around every message box and dialog: the strip is then still this screen's, as Load set it.
        If Me.Enabled AndAlso Not FMMain.FncMenu.Items.ContainsKey("FindRun") Then
            SFUNCSET()
        End If
    End Sub
    '------------------------------------------------------------------------------------------------------------------------------
    ' 機能：カーソル移動キーよる制御
    '　機能説明：キー押下を検知
    '------------------------------------------------------------------------------------------------------------------------------
    Private Sub FRFind_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Enter without Shift in a filled text box starts the search. Enter in an empty box, and
        ' every other key, goes to the shared PS_FORMKEYDOWN handling. KeyPreview lets the form
        ' see these keys before the control does.
        If Not e.Shift AndAlso (e.KeyCode = Keys.Return Or e.KeyCode = Keys.Return) Then
            If TypeOf Me.ActiveControl Is TextBox Then
                ' The box is looked up by name among the form's top-level controls, so the active
                ' control must be a direct child of the form.
                With CType(Me.Controls.Item(Me.ActiveControl.Name), TextBox)
                    Dim NdxStr As String = .Text.ToString '一旦文字列にする
                    'コントロールに入力がなければ無視
                    If NdxStr = Nothing Then
                        '従来的動作を行う
                        PS_FORMKEYDOWN(e, Me)
                    Else
                        RET_SEARCH()
                    End If
                End With
            End If
        Else
            '基本処理
            PS_FORMKEYDOWN(e, Me)
        End If
    End Sub

    '------------------------------------------------------------------------------------------------------------------------------
    ' 機能：フォームロード処理
    '------------------------------------------------------------------------------------------------------------------------------
    Private Sub FRFind_Load(ByVal Sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Sets up this MDI child, builds the function menu and closes the main menu form. It lays
        ' out and wires the input boxes, sets the starting focus and tab order, and then adjusts
        ' menu items. Any failure outside the focus block is shown in a message box, and the form
        ' stays open.
        Try
            Dim FlagReadDef As Boolean
            ' Both row pointers start at -1 so that no earlier record or grid row is taken as
            ' selected.
            PD_SYORI.sCurrentRow = -1
            PD_SYORI.sGridRow = -1
            Me.Name = "FRFind"
            Me.MdiParent = FMMain
            Me.KeyPreview = True
            Me.FormBorderStyle = Windows.Forms.FormBorderStyle.None '移動、サイズ調整、閉じるボタン不可
            Me.Dock = DockStyle.Fill
            Me.Text = PF_GETXMLSTRING(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "Text", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            Me.Font = PD_FONT_CARD
            'ファンクションキー・ヘッダーテキスト設定
            SFUNCSET()
            'MENUを閉じて破棄
            FMMenu.Close()
            FMMenu.Dispose()
            ' The original layout is used only when enabled and outside system mode 3, so simple
            ' mode always gets the default layout.
            If PD_SYSTEM_SETTING.sOriginalForm AndAlso PD_SYSTEM_SETTING.sSyskbn <> 3 Then
                PF_FORMORIGINAL_LOAD(Me, True)
            Else
                PF_FORMDEFAULT_LOAD(Me, True)
            End If
            Dim MyCtrl As Control
            ' Real CheckBox controls get no handlers. CS_MaxByteTextBox boxes named with a leading
            ' "check" get only the click toggle, and all other boxes get the Enter, Validating and
            ' KeyPress handlers.
            For Each MyCtrl In Me.Controls
                If TypeOf MyCtrl Is CheckBox Then
                ElseIf TypeOf MyCtrl Is CS_MaxByteTextBox Then
                    With CType(MyCtrl, CS_MaxByteTextBox)
                        If Microsoft.VisualBasic.Left(.Name, 5) = "check" Then
                            AddHandler .Click, AddressOf CtlCheckBox_Click
                        Else
                            AddHandler .Enter, AddressOf CtlBox_Enter
                            AddHandler .Validating, AddressOf TextBox_Validating
                            AddHandler .KeyPress, AddressOf TextBox_KeyPress
                        End If
                    End With
                End If
            Next

            ' This loop declares its own i, so the form-level i is not touched here. Focus goes to
            ' the control named by the first PD_CARD_CONTROL entry, from 0 to 999, whose type is
            ' non-zero.
            For i As Integer = 0 To 999
                If PD_CARD_CONTROL(i).sTYPE <> 0 Then
                    Me.Controls(PD_CARD_CONTROL(i).sCONTROLNAME).Focus()
                    Exit For
                End If
            Next
            FlagReadDef = False
            With FMMain.FncMenu
                ' With no print layout name, the Reserve, AutoInput and Other items are hidden.
                ' With a layout, Reserve is disabled when no reserved rows are pending, and
                ' AutoInput is enabled exactly when sReadDef is set. This overrides the AutoInput
                ' state set by SFUNCSET.
                If "" = PD_SYSTEM_SETTING.sPrintLayoutName Then
                    Dim MyItem As ToolStripMenuItem
                    For Each MyItem In .Items
                        Select Case MyItem.Tag.ToString
                            Case "Reserve", "AutoInput", "Other"
                                MyItem.Visible = False
                        End Select
                    Next
                Else
                    If PD_SYSTEM_SETTING.sReadDef Then
                        FlagReadDef = True
                    End If
                    Dim MyItem As ToolStripMenuItem
                    For Each MyItem In .Items
                        Select Case MyItem.Tag.ToString
                            Case "Reserve"
                                If PD_SYSTEM_SETTING.sReserveCount = 0 Then
                                    MyItem.Enabled = False
                                End If
                            Case "AutoInput"
                                MyItem.Enabled = FlagReadDef
                        End Select
                    Next
                End If
            End With
            '検索に直接移動する場合
            Try
                ' The find method picks the starting box: 1 focuses textField0, 2 reorders the tab
                ' stops, and any other value focuses textField1. A missing control throws and is
                ' swallowed by the surrounding Try.
                Select Case PD_SYSTEM_SETTING.sFindMethod
                    Case 1
                        With CType(Me.Controls("textField0"), TextBox)
                            .Focus()
                            PS_CHANGEIMEMODE(.Handle, .ImeMode, True)
                        End With
                    Case 2
                        ' For method 2, searchable fields, those with a non-empty F_Find, get tab
                        ' indexes 0, 1, 2 and so on in mask-table order, and the first of them
                        ' takes the focus. Other fields are numbered from 601 so they come after
                        ' them.
                        Dim TabIndexContinue As Integer = 0     '検索項目のあるTabIndex
                        Dim TabIndexNo As Integer = 601         '検索項目のないTabIndex
                        ' For example, F_No 3 with F_Find "1", F_No 4 with F_Find empty and F_No 5
                        ' with F_Find "2" give textField3 tab 0 with focus, textField5 tab 1 and
                        ' textField4 tab 601. A field without a matching text box is skipped by
                        ' its own Try.
                        For i = 0 To Pb_MaskBasRow
                            If "" <> PD_DATATABLE_MASKBAS.Rows(i).Item("F_Find").ToString Then
                                Try
                                    With CType(Me.Controls("textField" + PD_DATATABLE_MASKBAS.Rows(i).Item("F_No").ToString), TextBox)
                                        .TabIndex = TabIndexContinue
                                        If TabIndexContinue = 0 Then
                                            .Focus()
                                            PS_CHANGEIMEMODE(.Handle, .ImeMode, True)
                                        End If
                                        TabIndexContinue += 1
                                    End With
                                Catch ex As Exception
                                End Try
                            Else
                                Try
                                    With CType(Me.Controls("textField" + PD_DATATABLE_MASKBAS.Rows(i).Item("F_No").ToString), TextBox)
                                        .TabIndex = TabIndexNo
                                        TabIndexNo += 1
                                    End With
                                Catch ex As Exception
                                End Try
                            End If
                        Next
                    Case Else
                        With CType(Me.Controls("textField1"), TextBox)
                            .Focus()
                            PS_CHANGEIMEMODE(.Handle, .ImeMode, True)
                        End With
                End Select
            Catch ex As Exception
            End Try
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try
    End Sub
    '------------------------------------------------------------------------------------------------------------------------------
    ' 機能：フォームアンロード処理
    '------------------------------------------------------------------------------------------------------------------------------
    Private Sub FRFind_FormClosed(ByVal Sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Cleanup runs only when sMenuRet holds MM0101, the value RET_CLOSE stores. When leaving
        ' for the card, grid or reserve screens, the code is left unchanged, so the work table and
        ' adapter remain for the next form.
        Me.WindowState = FormWindowState.Normal
        If PD_SYORI.sMenuRet = "MM0101" Then
            Try
                If Not PD_DATATABLE_WORK Is Nothing Then
                    PD_DATATABLE_WORK.Clear()
                    PD_DATATABLE_WORK.Reset()
                    PD_DATATABLE_WORK.Dispose()
                End If
                If Not PD_DATATABLE_DATA Is Nothing Then
                    PD_DATATABLE_DATA = Nothing
                End If
                If Not PD_adapter_WORK Is Nothing Then
                    PD_adapter_WORK.Dispose()
                End If
            Catch ex As Exception

            End Try
            ' The function keys are reset to the shared set before the menu form is shown again.
            PS_FORM_FUNCTIONSET()
            FMMenu.Show()
        End If
    End Sub

    '------------------------------------------------------------------------------------------------------------------------------
    ' 機能：ファンクションキー、ヘッダー内容設定
    '------------------------------------------------------------------------------------------------------------------------------
    Private Sub SFUNCSET()
        ' Rebuilds FMMain's function menu for this screen and hooks every top-level and drop-down
        ' item to FncMenu_Click. AutoInput is enabled only when at least one default SWInOut entry
        ' exists.
        Dim COUNTID As Integer
        If PD_connection_DATA.State = ConnectionState.Closed Then
            PD_connection_DATA.Open()
        End If
        PD_command_DATA.CommandText = "SELECT Count(ID) as cnt FROM SWInOut WHERE DefaultCheck=True"
        COUNTID = DirectCast(PD_command_DATA.ExecuteScalar(), Integer)
        Dim MenuType As String = "Standard"
        ' System mode 3 loads the Simple menu definition; every other mode loads Standard.
        If 3 = PD_SYSTEM_SETTING.sSyskbn Then
            MenuType = "Simple"
        End If
        PF_MENUSTRIPSET(PD_SYSTEM_SETTING.sRunMessageXML, Me.Name, MenuType, FMMain.FncMenu, True)
        With FMMain.FncMenu
            Dim MyMenu As System.Windows.Forms.ToolStripMenuItem
            ' Each dropdown entry is hooked as well, so a submenu choice is routed by its Tag just
            ' like a top-level key.
            For Each MyMenu In .Items
                AddHandler MyMenu.Click, AddressOf FncMenu_Click
                Dim MyDropDownMenu As ToolStripDropDownItem
                For Each MyDropDownMenu In MyMenu.DropDownItems
                    AddHandler MyDropDownMenu.Click, AddressOf FncMenu_Click
                Next
            Next
            If .Items.ContainsKey("AutoInput") Then
                ' Compared with Nothing, an Integer equals 0, so the item is disabled exactly when
                ' no default import setting is found.
                If COUNTID = Nothing Then
                    .Items("AutoInput").Enabled = False
                Else
                    .Items("AutoInput").Enabled = True
                End If
            End If
        End With
    End Sub

    '------------------------------------------------------------------------------------------------------------------------------
    ' 機能：ファンクションキーサブメニュー押下処理（共通）
    '------------------------------------------------------------------------------------------------------------------------------
    Private Sub FncMenu_Click(ByVal Sender As System.Object, ByVal e As System.EventArgs)
        ' The clicked item's Tag string is the command name that FUNCTION_RET dispatches on.
        FUNCTION_RET(CType(Sender, System.Windows.Forms.ToolStripMenuItem).Tag.ToString)
    End Sub

    '------------------------------------------------------------------------------------------------------------------------------
    ' 機能：フィールドPАINTイベント
    '      このフォームでは1度発生
    '------------------------------------------------------------------------------------------------------------------------------
    Private Sub FRFind_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        ' Border rectangles are drawn only for the original layout, only when control definitions
        ' exist, and only on the first paint. SPAINTCHECK blocks later passes, so shapes are added
        ' to the form just once.
        If PD_SYSTEM_SETTING.sOriginalForm = False Then
            Exit Sub
        End If
        If IsNothing(PD_CARD_CONTROL) Then
            Exit Sub
        End If
        If SPAINTCHECK Then
            Exit Sub
        End If
        ' A single ShapeContainer, added to the form's controls, holds every rectangle built
        ' below.
        Dim SC As New Microsoft.VisualBasic.PowerPacks.ShapeContainer
        Me.Controls.Add(SC)
        For i = 0 To 998
            ' Entry 501 is always skipped. In system mode 3, entries whose data number has no
            ' simple-mode field, where PF_SIMPLEFIELD returns 0, are skipped too.
            If i = 501 Then
                Continue For
            ElseIf PD_SYSTEM_SETTING.sSyskbn = 3 AndAlso
                   PD_CARD_CONTROL(i).sDATANO <> 0 AndAlso
                   PF_SIMPLEFIELD(PD_CARD_CONTROL(i).sDATANO) = 0 Then
                Continue For
            Else
                With PD_CARD_CONTROL(i)
                    If .sUSE Then
                        ' A rectangle is built only for used entries whose border color differs
                        ' from SystemColors.Control. It uses the entry's position, size, border
                        ' and fill.
                        If .sBORDERCOLOR <> SystemColors.Control Then
                            Dim oRectangle1 As New Microsoft.VisualBasic.PowerPacks.RectangleShape
                            oRectangle1.BorderColor = .sBORDERCOLOR
                            oRectangle1.BorderWidth = .sBORDERWIDTH
                            oRectangle1.BackColor = .sBACKCOLOR
                            oRectangle1.BackStyle = Microsoft.VisualBasic.PowerPacks.BackStyle.Opaque
                            oRectangle1.Location = New System.Drawing.Point(.sCTLLEFT, .sCTLTOP)
                            oRectangle1.Size = New System.Drawing.Size(.sCTLWIDTH, .sCTLHEIGHT)
                            ' Each rectangle is disabled and sent to the back so it stays behind
                            ' the input controls.
                            oRectangle1.Enabled = False
                            SC.Shapes.Add(oRectangle1)
                            oRectangle1.SendToBack()
                        End If
                    End If
                End With
            End If
        Next
        SPAINTCHECK = True
    End Sub
    '------------------------------------------------------------------------------------------------------------------------------
    ' 機能：ファンクションキーによる制御
    '------------------------------------------------------------------------------------------------------------------------------
    Private Sub FUNCTION_RET(Optional ByVal strRetSyori As String = Nothing)
        ' Tags not listed here are ignored. Reserve and AutoInput may move to the reserve screen,
        ' and FindRun, AddNew and Close follow the paths in their methods.
        Select Case strRetSyori
            Case "AddNew"
                RET_ADDNEW()
            Case "Reserve"
                FRReserve.Show()
                Me.Close()
                Me.Dispose()
            Case "FindRun"
                RET_SEARCH()
            Case "FileInput"
                RET_DATAINPUT()
            Case "AutoInput"
                RET_GETRESERVE()
            Case "Close"
                RET_CLOSE()
        End Select
    End Sub
    '------------------------------------------------------------------------------------------------------------------------------
    ' 機能：ファイル入力処理実行
    '------------------------------------------------------------------------------------------------------------------------------
    Private Sub RET_DATAINPUT()
        ' The import dialog runs modally with this form as owner. Afterwards the Reserve and
        ' AutoInput items are brought up to date with its result.
        Dim DataReadWrite As Drdatareadwrite
        DataReadWrite = New Drdatareadwrite With {.CustomOwnerForm = Me, .CustomInOut = True}
        DataReadWrite.ShowDialog()
        ' When DRData exists, Reserve is enabled only if it holds at least one row. Without the
        ' table Reserve stays disabled. In both cases AutoInput follows the sReadDef setting.
        If PF_TABLEEXISTS("DRData", 1, Nothing, False) Then
            If PD_connection_WORK.State = ConnectionState.Closed Then
                PD_connection_WORK.Open()
            End If
            PD_command_WORK.CommandText = "Select Count(AutoNo) As Cnt From DRData"
            Dim CNT As Integer = DirectCast(PD_command_WORK.ExecuteScalar, Integer)
            With FMMain.FncMenu
                Dim MyItem As System.Windows.Forms.ToolStripMenuItem
                For Each MyItem In .Items
                    Select Case MyItem.Tag.ToString
                        Case "Reserve"
                            If CNT = 0 Then
                                MyItem.Enabled = False
                            Else
                                MyItem.Enabled = True
                            End If
                        Case "AutoInput"
                            If PD_SYSTEM_SETTING.sReadDef Then
                                MyItem.Enabled = True
                            Else
                                MyItem.Enabled = False
                            End If
                    End Select
                Next
            End With
        Else
            With FMMain.FncMenu
                Dim MyItem As System.Windows.Forms.ToolStripMenuItem
                For Each MyItem In .Items
                    Select Case MyItem.Tag.ToString
                        Case "Reserve"
                            MyItem.Enabled = False
                        Case "AutoInput"
                            If PD_SYSTEM_SETTING.sReadDef Then
                                MyItem.Enabled = True
                            Else
                                MyItem.Enabled = False
                            End If
                    End Select
                Next
            End With
        End If
    End Sub

    '------------------------------------------------------------------------------------------------------------------------------
    ' 機能：自動入力予約機能選択処理実行処理
    '------------------------------------------------------------------------------------------------------------------------------
    Private Sub RET_GETRESERVE()
        Dim InputFileName As String
        ' Runs the default import without the file dialog, after the user confirms. Answering No
        ' leaves at once.
        If MsgBoxResult.No = PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function", "Item" + PF_XMLSTRING_INDEX("AutoInput"), "MsgBox" + PF_XMLSTRING_INDEX("Run"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing) Then
            Exit Sub
        End If
        Dim AdapterSWInOut As OleDb.OleDbDataAdapter
        ' The first SWInOut row marked as default supplies the file name and every import option
        ' below.
        AdapterSWInOut = New OleDb.OleDbDataAdapter("Select * From SWInOut Where DefaultCheck = True", PD_connection_DATA)
        Dim DataTableSWInOut As DataTable
        DataTableSWInOut = New DataTable
        AdapterSWInOut.Fill(DataTableSWInOut)
        InputFileName = DataTableSWInOut.Rows(0).Item("InOutFile").ToString()
        ' When the file is missing, a message is shown and the method exits after releasing the
        ' settings table and adapter.
        If Not PF_FILEEXISTS(InputFileName) Then
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "MsgBox" + PF_XMLSTRING_INDEX("FileNothing"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            DataTableSWInOut.Clear()
            DataTableSWInOut.Dispose()
            AdapterSWInOut.Dispose()
            Exit Sub
        End If
        ' The field list for the default entry is filtered by its MenuRet, with single quotes
        ' doubled, and its InOutNo, and read in InOutOrder order. The same adapter variable is
        ' reused for this query.
        AdapterSWInOut = New OleDb.OleDbDataAdapter("Select * From SWInOutList Where MenuRet = '" + DataTableSWInOut.Rows(0).Item("MenuRet").ToString.Replace("'", "''") + "' And InOutNo = " + DataTableSWInOut.Rows(0).Item("InOutNo").ToString + " Order By InOutOrder", PD_connection_DATA)
        Dim DataTableSWInOutList As DataTable
        DataTableSWInOutList = New DataTable
        AdapterSWInOut.Fill(DataTableSWInOutList)
        ' The list is copied into a table with the column names the progress dialog expects:
        ' OrderNo, FDsp, FName, FType, FLine and FLeng.
        Dim DT_SWInOutList As New DataTable
        With DT_SWInOutList
            .Columns.Add("OrderNo", GetType(Integer))
            .Columns.Add("FDsp", GetType(String))
            .Columns.Add("FName", GetType(String))
            .Columns.Add("FType", GetType(String))
            .Columns.Add("FLine", GetType(Integer))
            .Columns.Add("FLeng", GetType(Integer))
        End With
        iEndRow = DataTableSWInOutList.Rows.Count - 1
        For i = 0 To iEndRow
            DT_SWInOutList.Rows.Add(DirectCast(DataTableSWInOutList.Rows(i).Item("InOutOrder"), Integer),
                                    DataTableSWInOutList.Rows(i).Item("InOutDsp").ToString,
                                    DataTableSWInOutList.Rows(i).Item("InOutName").ToString,
                                    DataTableSWInOutList.Rows(i).Item("InOutType").ToString,
                                    DirectCast(DataTableSWInOutList.Rows(i).Item("InOutLines"), Integer),
                                    DirectCast(DataTableSWInOutList.Rows(i).Item("InOutLeng"), Integer))
        Next
        DataTableSWInOutList.Clear()
        DataTableSWInOutList.Dispose()
        Dim OBJ_DRProgres As dRProgres
        OBJ_DRProgres = New dRProgres
        OBJ_DRProgres.CustomOwnerForm = Me
        ' The boolean options are read with DirectCast, so those SWInOut columns must hold Boolean
        ' values. A null there throws.
        OBJ_DRProgres.CustomHeaderCheck = DirectCast(DataTableSWInOut.Rows(0).Item("InOutHeader"), Boolean)
        OBJ_DRProgres.CustomSetFileName = InputFileName
        OBJ_DRProgres.CustomSetSheetName = DataTableSWInOut.Rows(0).Item("InOutSheet").ToString()
        OBJ_DRProgres.CustomKugiriMoji = DataTableSWInOut.Rows(0).Item("InOutKugiriMoji").ToString()
        OBJ_DRProgres.CustomQuotation = DataTableSWInOut.Rows(0).Item("InOutQuotation").ToString()
        OBJ_DRProgres.CustomEncode = DataTableSWInOut.Rows(0).Item("InOutEncode").ToString()
        OBJ_DRProgres.CustomDNoCheck = DirectCast(DataTableSWInOut.Rows(0).Item("InOutDNoAdd"), Boolean)
        OBJ_DRProgres.CustomFileDelete = DirectCast(DataTableSWInOut.Rows(0).Item("InOutFileDelete"), Boolean)
        OBJ_DRProgres.CustomDatatable = DT_SWInOutList.Copy
        OBJ_DRProgres.CustomSpaceCut = DirectCast(DataTableSWInOut.Rows(0).Item("InOutSpaceCut"), Boolean)
        OBJ_DRProgres.CustomDigitCut = DirectCast(DataTableSWInOut.Rows(0).Item("InOutDigitCut"), Boolean)
        OBJ_DRProgres.CustomFieldCut = DirectCast(DataTableSWInOut.Rows(0).Item("InOutFieldCut"), Boolean)
        ' An input type of "Excel" runs the Excel import; every other type runs the text import.
        Select Case DataTableSWInOut.Rows(0).Item("InOutType").ToString
            Case "Excel"
                OBJ_DRProgres.CustomSyori = "ExcelInput"
            Case Else
                OBJ_DRProgres.CustomSyori = "TextInput"
        End Select
        'FileInputと異なる点
        If PF_DATATABLE_FIELDCHECK("InOutMatch", DataTableSWInOut) Then
            ' The match field is passed only when the settings table has an InOutMatch column.
            OBJ_DRProgres.CustomMatchField = DataTableSWInOut.Rows(0).Item("InOutMatch").ToString()
        End If
        ' The dialog is given a copy of the field list, so the local table and the settings table
        ' can be released before it runs.
        DT_SWInOutList.Dispose()
        DataTableSWInOut.Clear()
        DataTableSWInOut.Dispose()
        AdapterSWInOut.Dispose()
        OBJ_DRProgres.ShowDialog()
        Dim CustomDno As Integer = OBJ_DRProgres.CustomDno
        Dim CustomWno As Integer = OBJ_DRProgres.CustomWno
        Dim CustomMsg As String = ""
        ' Only a Complete result shows the completion message and then checks DRData. Every other
        ' result shows the cancel message and stays on this screen.
        Select Case OBJ_DRProgres.CustomSet
            Case clsdRProgres.CustomSet.Complete
                If PD_connection_WORK.State = ConnectionState.Closed Then
                    PD_connection_WORK.Open()
                End If
                PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "MsgBox" + PF_XMLSTRING_INDEX("InputComplete"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                PD_command_WORK.CommandText = "Select Count(AutoNo) From DRData"
                ' The form moves to the reserve screen only when the import left rows in DRData.
                If 0 < DirectCast(PD_command_WORK.ExecuteScalar, Integer) Then
                    FRReserve.Show()
                    Me.Close()
                    Me.Dispose()
                End If
            Case Else
                PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "MsgBox" + PF_XMLSTRING_INDEX("InputCancel"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
        End Select
    End Sub
    '------------------------------------------------------------------------------------------------------------------------------
    ' 機能：新規登録処理実行
    '------------------------------------------------------------------------------------------------------------------------------
    Private Sub RET_ADDNEW()
        ' The row pointer is reset before the work table is replaced, so nothing points into the
        ' old table.
        PD_SYORI.sCurrentRow = -1
        PD_DATATABLE_WORK = New DataTable
        ' The query gives a table with DWData's columns and only the rows whose AutoNo is null.
        PD_adapter_WORK = New OleDb.OleDbDataAdapter("SELECT * FROM DWData Where AutoNo Is Null", PD_connection_WORK)
        PD_adapter_WORK.Fill(PD_DATATABLE_WORK)
        Dim RowDefault As DataRow
        RowDefault = PD_DATATABLE_WORK.NewRow
        ' The new row starts with D_No 0 and is appended as the last row of the work table.
        RowDefault.Item("D_No") = 0
        PD_DATATABLE_WORK.Rows.Add(RowDefault)
        ' sCurrentRow points at the appended row, and PS_DATADEFAULT fills its defaults before the
        ' card form opens on it.
        PD_SYORI.sCurrentRow = PD_DATATABLE_WORK.Rows.Count - 1
        PS_DATADEFAULT(PD_DATATABLE_WORK.Rows(PD_SYORI.sCurrentRow), Nothing)
        ' The full card form opens here whatever the system mode, and this screen then closes.
        FRCard.Show()
        Me.Close()
    End Sub
End Class
