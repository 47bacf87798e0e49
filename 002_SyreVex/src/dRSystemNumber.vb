' Dialog for viewing and resetting the two running counters kept in the SSSetting table, the data
' number and the work number. Load reads the first row into two text boxes, showing 1 when the
' table is empty or a column is blank, and attaches shared digit-only input and select-on-focus
' handlers to both boxes. The run button asks for confirmation, parses both boxes as Long and
' writes them back with a single UPDATE, while cancel closes with No. Enter in any control other
' than a button moves focus the way Tab does.
Imports System.Data.OleDb

Friend Class dRSystemNumber
	Inherits System.Windows.Forms.Form

	Private sMsg As basXML.PD_XML_MSGBOX_TYPE

	<System.Security.Permissions.UIPermission(System.Security.Permissions.SecurityAction.Demand, Window:=System.Security.Permissions.UIPermissionWindow.AllWindows)> _
	Protected Overrides Function ProcessDialogKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean
		' Enter without Ctrl or Alt moves focus to the next control, and Shift+Enter moves it to
		' the previous one. When a button has focus, the key keeps its normal meaning, so Enter
		' still clicks that button.
		If TypeOf Me.ActiveControl Is Button Then
			'ボタンの場合
			Return MyBase.ProcessDialogKey(keyData)
		ElseIf (keyData And Keys.KeyCode) = Keys.Enter AndAlso (keyData And (Keys.Control Or Keys.Alt)) = Keys.None Then
			ProcessTabKey((keyData And Keys.Shift) <> Keys.Shift)
			Return True
		Else
			Return MyBase.ProcessDialogKey(keyData)
		End If
	End Function
    ' ===============================================================================
    '   処 理 名 : Form Load
    '   関 数 名 : dRSystemNumber_Load
    '   説    明 : 
    '   引    数 : ByVal eventSender As System.Object
    '   　  　 　: ByVal eventArgs As System.EventArgs
    '   戻 り 値 : 
    '   機能説明 : 
    '   備    考 : 
    ' ===============================================================================
    Private Sub dRSystemNumber_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Me.Text = PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sRunMessageXML, _
                                "DspMessage", Me.Name, "Form", _
                                "Text").InnerText
        Me.Font = PD_FONT_POPUP
        If PF_FORMCONTROLSET(PD_SYSTEM_SETTING.sRunMessageXML, Me.Name, Me, ToolTip1) = False Then
            sMsg = PF_GETXMLMSGBOX(PD_SYSTEM_SETTING.sErrMessageXML, "ErrMessage", "MsgBox" + PF_XMLSTRING_INDEX("FormControlSetErr"))
            MsgBox(sMsg.sMSGTEXT, sMsg.sMSGSTYLE, sMsg.sMSGTITLE + "(" + Me.Name + ")")
        End If
        '初期化
        Dim strSQL As String = ""
        strSQL = "Select * From SSSetting"
        Dim dbcSSSetting As DataTable = New DataTable
        Dim dasSSSetting As OleDbDataAdapter = New OleDbDataAdapter(strSQL, PD_connection_DATA)
        dasSSSetting.Fill(dbcSSSetting)
        ' Only the first row is read. A NULL column converts to an empty string through ToString,
        ' so it shows 1 just like a blank value does.
        If dbcSSSetting.Rows.Count > 0 Then
            '作業連番
            If dbcSSSetting.Rows(0)("WORKNO_COUNT").ToString = "" Then
                textWNo.Text = "1"
            Else
                textWNo.Text = dbcSSSetting.Rows(0)("WORKNO_COUNT").ToString
            End If
            '登録番号
            If dbcSSSetting.Rows(0)("DATANO_COUNT").ToString = "" Then
                textDNo.Text = "1"
            Else
                textDNo.Text = dbcSSSetting.Rows(0)("DATANO_COUNT").ToString
            End If
        Else
            textDNo.Text = "1"
            textWNo.Text = "1"
        End If
        dbcSSSetting.Dispose()
        dasSSSetting.Dispose()
        '共通イベントの設定（数値入力）
        With textDNo
            AddHandler .Enter, AddressOf txtNo_Enter
            AddHandler .KeyPress, AddressOf txtNo_KeyPress
        End With
        With textWNo
            AddHandler .Enter, AddressOf txtNo_Enter
            AddHandler .KeyPress, AddressOf txtNo_KeyPress
        End With


    End Sub

    '=========================================================
    'テキスト　フォーカス取得
    '=========================================================
    Private Sub txtNo_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Dim Index As Integer = CInt(CType(eventSender, TextBox).Tag.ToString)
        With CType(eventSender, TextBox)
            ' Selecting from the start highlights the existing number, so the first typed digit
            ' replaces it instead of being appended.
            .SelectionStart = 0
            .SelectionLength = 22
        End With
    End Sub

    '=========================================================
    'テキスト　キー制御
    '=========================================================
    Private Sub txtNo_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs)
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        On Error GoTo EventExit
        ' Only Backspace and digits get through; any other key, the period included, becomes code 0
        ' and is marked handled, so the box never receives it.
        Select Case KeyAscii
            Case 8  'Back Space
            Case 46 'Period
                KeyAscii = 0
            Case 48 To 57 '0～9
            Case Else
                KeyAscii = 0
        End Select
EventExit:
        ' Typing '7' (code 55) falls in 48 To 57, so KeyAscii is left unchanged and the same
        ' character is written back and accepted.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
        Exit Sub
    End Sub


    '中止ボタン
    Private Sub buttonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonCancel.Click
        ' No, not Cancel, is what tells the caller the dialog was abandoned. Dispose follows
        ' Close, so this instance cannot be shown again.
        Me.DialogResult = Windows.Forms.DialogResult.No
        Me.Close()
        Me.Dispose()
    End Sub
    '登録する(終了)ボタン
    Private Sub buttonRun_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonRun.Click
        ' Leaves without saving when the user answers No to the confirmation text taken from the
        ' message XML.
        If (MsgBoxResult.No = _
        PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, _
                    "DspMessage", Me.Name, "Control", "Item" + PF_XMLSTRING_INDEX("buttonRun"), _
                    "MsgBox" + PF_XMLSTRING_INDEX("Run"))) Then
            Exit Sub
        End If

        '数値以外はSQLに渡さない
        Dim lngDNo As Long
        Dim lngWNo As Long
        ' If either box is empty or not a whole number, nothing is saved and the dialog stays
        ' open. The SQL is built from the parsed Long values, so only digits reach it.
        If Not Long.TryParse(textDNo.Text, lngDNo) OrElse Not Long.TryParse(textWNo.Text, lngWNo) Then
            Exit Sub
        End If

        Dim strSQL As String
        ' There is no WHERE clause, so every row of SSSetting receives both counters. For example,
        ' boxes holding 120 and 7 give DATANO_COUNT=120,WORKNO_COUNT=7.
        strSQL = "Update SSSetting Set DATANO_COUNT=" + lngDNo.ToString + ",WORKNO_COUNT=" + lngWNo.ToString
        PF_EXECUTENONQUERY(strSQL, 0, False)

        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
        Me.Dispose()
    End Sub
End Class
