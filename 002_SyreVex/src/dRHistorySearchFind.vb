''' <summary>
''' A search-condition dialog that lets the user pick a field, a comparison operator and a search
''' value, then hands them back through three properties. When shown, it builds the field list: two
''' fixed entries, one entry per row of PD_DATATABLE_MASKALL, and a trailing W_No entry. Changing
''' the field sets S_TYPE and reloads the operator list from the message XML. OK checks the input
''' against S_TYPE and normalises it before returning DialogResult.OK. The caller should read
''' customField, customString and customEnzan only after an OK result.
''' </summary>
Public Class dRHistorySearchFind

    ''' <summary>
    ''' Before showing, this holds a field's GetName, which preselects it. On OK it is overwritten
    ''' with the combo's displayed text, not the GetName value.
    ''' </summary>
    Property customField As String = ""
    Property customString As String = ""
    Property customEnzan As String = ""

    ''' <summary>
    ''' Value kind of the selected field: 0 string, 1 numeric, 2 date, 3 check. Set in
    ''' comboField_SelectedIndexChanged and read in buttonOK_Click.
    ''' </summary>
    Dim S_TYPE As Byte = 0

    '**********************************************************
    'キーイベント（コントロール毎）
    '**********************************************************
    <System.Security.Permissions.UIPermission(System.Security.Permissions.SecurityAction.Demand, Window:=System.Security.Permissions.UIPermissionWindow.AllWindows)>
    Protected Overrides Function ProcessDialogKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean
        'リターンキーならタブキーへの置き換え
        If Not TypeOf Me.ActiveControl Is Button AndAlso (keyData And Keys.KeyCode) = Keys.Enter AndAlso (keyData And (Keys.Control Or Keys.Alt)) = Nothing Then
            'Shiftキーが押されていればShift+Tab(逆順)
            'それ以外はTabキー(順方向)としてProcessTabKeyをコールしています
            Me.ProcessTabKey((keyData And Keys.Shift) <> Keys.Shift)
            ' Returning True marks Enter as handled, so the base class does not also run its
            ' default Enter action.
            Return True
        Else
            Return MyBase.ProcessDialogKey(keyData)
        End If
    End Function

    '************************************************************
    'フォームイベント
    '************************************************************
    Private Sub Cancel_Button_Click(sender As Object, e As EventArgs) Handles buttonCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub dRHistorySearchFind_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Title and control texts come from the message XML, keyed by this form's Name.
        Me.Text = PF_GETXMLSTRING(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "Text")

        '**********************************************************
        'テキストフォントの設定
        '**********************************************************
        Me.Font = PD_FONT_POPUP

        Try
            Call PF_FORMCONTROLSET(PD_SYSTEM_SETTING.sRunMessageXML, Me.Name, Me, ToolTip1)
        Catch ex As Exception
            ' A failure while setting up controls only shows a message, so the form still opens.
            MsgBox(Err.Description)
        End Try

    End Sub

    Private Sub dRHistorySearchFind_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown

        Dim Dt As New DataTable

        '検索条件項目
        Dt.Columns.Add("DspName", GetType(System.String))
        ' Columns are added with mixed-case names but filled as "dspname"/"Getname"; DataRow
        ' column lookup by name ignores case, so both refer to the same columns.
        Dt.Columns.Add("GetName", GetType(System.String))

        Dim DR As DataRow = Dt.NewRow

        DR("dspname") = "印刷日時"
        DR("Getname") = "Print_Date"
        Dt.Rows.Add(DR)

        DR = Dt.NewRow
        DR("dspname") = "登録番号"
        DR("Getname") = "D_No"
        Dt.Rows.Add(DR)


        ' The mask rows must stay between the two fixed rows and W_No, because the index
        ' arithmetic in the selection handlers depends on that order.
        With PD_DATATABLE_MASKALL
            For i As Integer = 0 To .Rows.Count - 1 Step 1
                DR = Dt.NewRow
                DR("dspname") = .Rows(i).Item("F_Name").ToString
                ' Builds the value from the field number padded to three digits, e.g. F_No 7 gives
                ' "F007".
                DR("Getname") = "F" & CInt(.Rows(i).Item("F_No").ToString).ToString("000")
                Dt.Rows.Add(DR)
            Next
        End With

        DR = Dt.NewRow
        DR("dspname") = "作業連番"
        DR("Getname") = "W_No"
        Dt.Rows.Add(DR)

        With comboField
            .ValueMember = "GetName"
            .DisplayMember = "DspName"
            ' DataSource is assigned last, after ValueMember and DisplayMember, so the first
            ' SelectedIndexChanged already sees the right members.
            .DataSource = Dt
        End With

        Dim Index As Integer = 0

        Select Case customField
            Case "D_No"
                Index = 1
            Case "Print_Date"
                Index = 0
            Case "W_No"
                Index = Dt.Rows.Count - 1
            Case Else
                ' Expects a name of the form "F" plus digits and offsets it by the two fixed rows,
                ' e.g. "F003" gives 3 + 1 = 4.
                Index = CInt(customField.Substring(1)) + 1
        End Select

        comboField.SelectedIndex = Index

    End Sub

    '**********************************************************
    'コンボボックスSelectedIndexChanged
    '
    'タイトル：比較式の設定
    '処理概要：
    '**********************************************************
    Private Sub comboField_SelectedIndexChanged(sender As Object, e As EventArgs) Handles comboField.SelectedIndexChanged

        Dim s As String = ""
        Dim Node As Xml.XmlNodeList

        Select Case comboField.SelectedIndex

            Case 0
                s = "Date"
                S_TYPE = 2

            Case 1
                s = "Numeric"
                S_TYPE = 1
            Case Else

                ' The last item is always W_No, which is compared as a number.
                If comboField.SelectedIndex = comboField.Items.Count - 1 Then
                    s = "Numeric"
                    S_TYPE = 1
                    Exit Select
                End If

                ' Subtract the two fixed rows to reach the mask row, e.g. SelectedIndex 4 reads
                ' row 2.
                Dim TypeStr As String = PD_DATATABLE_MASKALL.Rows(comboField.SelectedIndex - 2).Item("F_Type").ToString

                Select Case TypeStr
                    Case "数値"
                        s = "Numeric"
                        S_TYPE = 1

                    Case "日付"
                        s = "Date"
                        S_TYPE = 2

                    Case "日時"
                        s = "Date"
                        S_TYPE = 2

                    Case "チェック"
                        s = "Check"
                        S_TYPE = 3
                    Case Else
                        '文字列（デフォルト）
                        s = "String"
                        S_TYPE = 0

                End Select
        End Select

        ' Each value kind has its own operator list in the XML. The shown text of each operator is
        ' the first child of its Item node.
        Node = PF_GETXMLSELECTNODELIST(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "ComboBoxList" & PF_XMLSTRING_INDEX(s), "Item")

        With Me.comboEnzan
            .Items.Clear()
            For i As Integer = 0 To Node.Count - 1
                .Items.Add(Node.Item(i).FirstChild.InnerText)
            Next
            ' Selecting the first operator means comboEnzan never stays empty after a field
            ' change.
            .SelectedIndex = 0
        End With

    End Sub

    '**********************************************************
    'ボタンイベント
    '
    'タイトル：検索条件を保持するグローバル変数に設定
    '処理概要：保持変数に設定してOK返し
    '**********************************************************
    Private Sub buttonOK_Click(sender As Object, e As EventArgs) Handles buttonOK.Click

        ' Each of the three inputs must be non-empty. Checks run in order and stop at the first
        ' missing one, with its XML message.
        If Nothing = comboField.Text Then
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("comboField"), "MsgBox" & PF_XMLSTRING_INDEX("Nothing"))
            Exit Sub
        ElseIf Nothing = textFind.Text Then
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("textFind"), "MsgBox" & PF_XMLSTRING_INDEX("Nothing"))
            Exit Sub

        ElseIf Nothing = comboEnzan.Text Then
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("comboEnzan"), "MsgBox" & PF_XMLSTRING_INDEX("Nothing"))
            Exit Sub
        End If

        Dim strFind As String = Nothing
        '型変換が上手くいくか確認
        Select Case S_TYPE
            Case 1
                Try
                    strFind = CDbl(textFind.Text).ToString
                Catch ex As Exception
                    PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("textFind"), "MsgBox" & PF_XMLSTRING_INDEX("OutString"))
                    Exit Sub
                End Try
            Case 2
                Try
                    ' The time part is dropped; only year/month/day is kept.
                    strFind = CDate(textFind.Text).ToString("yyyy/MM/dd")
                Catch ex As Exception
                    PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("textFind"), "MsgBox" & PF_XMLSTRING_INDEX("OutString"))
                    Exit Sub
                End Try
            Case 3
                Try
                    ' Text that CBool cannot convert shows the OutString message instead.
                    strFind = CBool(textFind.Text).ToString
                Catch ex As Exception
                    PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("textFind"), "MsgBox" & PF_XMLSTRING_INDEX("OutString"))
                    Exit Sub
                End Try
            Case Else
                ' String fields are returned exactly as typed.
                strFind = textFind.Text
        End Select

        ' DialogResult is set before the properties are filled; both take place before Close
        ' returns control to the caller.
        Me.DialogResult = DialogResult.OK

        Me.customField = comboField.Text
        Me.customString = strFind
        Me.customEnzan = comboEnzan.Text

        Me.Close()

    End Sub

End Class
