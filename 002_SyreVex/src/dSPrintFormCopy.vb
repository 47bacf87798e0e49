' Shows a dialog where the user enters a number and a name for a record, then chooses to change it
' or copy it. The caller sets customFormNo, customFormName and customClass before showing the
' form, and reads customSyori, customFormNo and customFormName back after an OK result. On load,
' the title and the control settings come from the display-message XML, keyed by the form name and
' customClass, and a key filter is attached to the number box. Both action buttons check the
' entries first: the number must not be empty, must not be "0" and must not already exist in the
' database, and the name must not be empty. Only then do they store the results and close with OK.
Option Explicit On


Public Class dSPrintFormCopy
    ''' <summary>
    ''' Holds the message text, style and title read from the error-message XML; only the Load
    ''' handler fills and shows it.
    ''' </summary>
    Dim sMsg As New PD_XML_MSGBOX_TYPE
    ''' <summary>
    ''' Carries the starting number into the dialog, and after OK the number the user entered; it is
    ''' also the baseline Change uses to decide whether a duplicate check is needed.
    ''' </summary>
    Public Property customFormNo() As Integer = 0
    Public Property customFormName() As String = ""
    ''' <summary>
    ''' Set to "Change" or "Copy" by the matching button; Cancel leaves whatever value the caller
    ''' set.
    ''' </summary>
    Public Property customSyori() As String = ""
    ''' <summary>
    ''' Selects the control settings and message entries in the XML; the value "Linkage" also moves
    ''' the duplicate check from the form tables to SWDataLinkage.
    ''' </summary>
    Public Property customClass() As String = "Format"

    ''' <summary>
    ''' Makes Enter act like Tab so focus moves through the fields, and Shift+Enter moves backwards;
    ''' a focused button keeps normal Enter so it can still be pressed, and Ctrl or Alt combinations
    ''' pass through unchanged.
    ''' </summary>
    <System.Security.Permissions.UIPermission(System.Security.Permissions.SecurityAction.Demand, Window:=System.Security.Permissions.UIPermissionWindow.AllWindows)> _
    Protected Overrides Function ProcessDialogKey(ByVal keyData As Keys) As Boolean
        '   改行キーでボタン以外でタブを移動させる
        If (TypeOf Me.ActiveControl Is System.Windows.Forms.Button) Then
            Return MyBase.ProcessDialogKey(keyData)
        ElseIf ((keyData And Keys.KeyCode) = Keys.Enter) AndAlso _
               ((keyData And (Keys.Control Or Keys.Alt)) = Keys.None) Then
            ' The argument is True (forward) unless Shift is held; returning True marks the key as
            ' handled, so the default dialog handling of Enter does not also run.
            ProcessTabKey((keyData And Keys.Shift) <> Keys.Shift)
            Return True
        Else
            Return MyBase.ProcessDialogKey(keyData)
        End If
    End Function
    Private Sub dSPrintFormCopy_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        '   XML文字取得
        Me.Text = PF_GETXMLSTRING(PD_SYSTEM_SETTING.sDspMessageXML, _
                                                         "DspMessage", _
                                                         Me.Name, _
                                                         "Form", _
                                                         "Text", _
                                                         Nothing, _
                                                         Nothing, _
                                                         Nothing, _
                                                         Nothing, _
                                                         Nothing, _
                                                         Nothing, _
                                                         Nothing)
        Me.Font = PD_FONT_POPUP
        '   フォームコントロール設定
        If PF_FORMCONTROLSET(PD_SYSTEM_SETTING.sDspMessageXML, _
                                    Me.Name, Me, Me.ToolTip1, customClass) = False Then
            ' A failed control setup only produces a warning, with the form name appended to the
            ' title, and loading continues.
            sMsg = PF_GETXMLMSGBOX(PD_SYSTEM_SETTING.sErrMessageXML, _
                                         "ErrMessage", _
                                         "MsgBox" + PF_XMLSTRING_INDEX("FormControlSetErr"), _
                                         Nothing, _
                                         Nothing, _
                                         Nothing, _
                                         Nothing, _
                                         Nothing, _
                                         Nothing, _
                                         Nothing, _
                                         Nothing, _
                                         Nothing)
            MsgBox(sMsg.sMSGTEXT, sMsg.sMSGSTYLE, sMsg.sMSGTITLE & "(" & Me.Name & ")")
        End If

        ' Walks only the form's direct child controls, matching by name, so the filter is attached
        ' to textFormNo only if it sits directly on the form.
        For Each control As Control In Me.Controls
            Select Case control.Name
                Case "textFormNo"
                    AddHandler control.KeyPress, AddressOf textControl_KeyPress
            End Select
        Next
        '---テキスト設定--------------------------------------------------------------------------------------------------
        textFormNo.Text = customFormNo.ToString
        textFormName.Text = customFormName
    End Sub
    ''' <summary>
    ''' A True result from PF_KEYPRESS means the character is rejected; setting Handled stops it
    ''' from reaching the text box.
    ''' </summary>
    Private Sub textControl_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
        Select Case CType(sender, TextBox).Name
            Case "textFormNo"
                If PF_KEYPRESS(PD_TYPECHECK.NUM, e.KeyChar) = True Then        '１：漢字　２：半角数字　３：半角英数（記号含む）
                    e.Handled = True
                End If
            Case Else
                If PF_KEYPRESS(PD_TYPECHECK.DEC_NO, e.KeyChar) = True Then        '１：漢字　２：半角数字　３：半角英数（記号含む）
                    e.Handled = True
                End If
        End Select
    End Sub
    Private Sub buttonChange_Click(sender As Object, e As EventArgs) Handles buttonChange.Click
        ' Form numbers are checked in PLTable when the menu return code is "MS8201", and in
        ' PPTable otherwise.
        Dim table As String = "PPTable"
        If PD_SYORI.sMenuRet = "MS8201" Then table = "PLTable"


        ' In VB, comparing a String with Nothing is also True for an empty string, so a blank box
        ' takes this branch.
        If textFormNo.Text = Nothing Then
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML, _
                         "DspMessage", _
                         Me.Name, _
                         "Control" + PF_XMLSTRING_INDEX(customClass), _
                         "Item" + PF_XMLSTRING_INDEX("textFormNo"), _
                         "MsgBox" + PF_XMLSTRING_INDEX("Null"), _
                         Nothing, _
                         Nothing, _
                         Nothing, _
                         Nothing, _
                         Nothing, _
                         Nothing)
            Exit Sub
        ElseIf textFormNo.Text = "0" Then
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML, _
                         "DspMessage", _
                         Me.Name, _
                         "Control" + PF_XMLSTRING_INDEX(customClass), _
                         "Item" + PF_XMLSTRING_INDEX("textFormNo"), _
                         "MsgBox" + PF_XMLSTRING_INDEX("Zero"), _
                         Nothing, _
                         Nothing, _
                         Nothing, _
                         Nothing, _
                         Nothing, _
                         Nothing)
            Exit Sub
        ElseIf textFormNo.Text <> customFormNo.ToString Then                     ' 書式Noが処理前と異なる場合、重複なのでチェック
            If "Linkage" = customClass Then
                ' Passing the text through CInt and back writes a normalised integer into the SQL;
                ' for example "007" becomes "7".
                PD_SQLWORK = "Select Count(ID) as 件数 From SWDataLinkage" & " Where LinkageNo = " & CInt(textFormNo.Text).ToString
            Else
                PD_SQLWORK = "Select Count(FormNo) as 件数 From " & table & " Where FormNo = " & CInt(textFormNo.Text).ToString
            End If
            ' The scalar is the row count from the query above; any value above zero means the
            ' number is already taken and the dialog stays open.
            If CInt(PF_EXECUTESCALAR(PD_SQLWORK, 0, False)) > 0 Then
                PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML, _
                             "DspMessage", _
                             Me.Name, _
                             "Control" + PF_XMLSTRING_INDEX(customClass), _
                             "Item" + PF_XMLSTRING_INDEX("textFormNo"), _
                             "MsgBox" + PF_XMLSTRING_INDEX("Overlap"), _
                             Nothing, _
                             Nothing, _
                             Nothing, _
                             Nothing, _
                             Nothing, _
                             Nothing)
                Exit Sub
            End If
        End If
        If textFormName.Text = Nothing Then
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML, _
                         "DspMessage", _
                         Me.Name, _
                         "Control" + PF_XMLSTRING_INDEX(customClass), _
                         "Item" + PF_XMLSTRING_INDEX("textFormName"), _
                         "MsgBox" + PF_XMLSTRING_INDEX("Null"), _
                         Nothing, _
                         Nothing, _
                         Nothing, _
                         Nothing, _
                         Nothing, _
                         Nothing)
            Exit Sub
        End If
        '---登録---------------------------------------------------------------------------------------------------------------
        customSyori = "Change"
        customFormNo = CInt(textFormNo.Text)
        customFormName = textFormName.Text
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
        Return
    End Sub

    ''' <summary>
    ''' Uses the same checks as Change, except that the duplicate query always runs, even when the
    ''' number equals the original, because a copy must get a number that is not already used.
    ''' </summary>
    Private Sub buttonCopy_Click(sender As Object, e As EventArgs) Handles buttonCopy.Click
        Dim table As String = "PPTable"
        If PD_SYORI.sMenuRet = "MS8201" Then table = "PLTable"


        If textFormNo.Text = Nothing Then
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML, _
                         "DspMessage", _
                         Me.Name, _
                         "Control" + PF_XMLSTRING_INDEX(customClass), _
                         "Item" + PF_XMLSTRING_INDEX("textFormNo"), _
                         "MsgBox" + PF_XMLSTRING_INDEX("Null"), _
                         Nothing, _
                         Nothing, _
                         Nothing, _
                         Nothing, _
                         Nothing, _
                         Nothing)
            Exit Sub
        ElseIf textFormNo.Text = "0" Then
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML, _
                         "DspMessage", _
                         Me.Name, _
                         "Control" + PF_XMLSTRING_INDEX(customClass), _
                         "Item" + PF_XMLSTRING_INDEX("textFormNo"), _
                         "MsgBox" + PF_XMLSTRING_INDEX("Zero"), _
                         Nothing, _
                         Nothing, _
                         Nothing, _
                         Nothing, _
                         Nothing, _
                         Nothing)
            Exit Sub
        Else
            ' With no "unchanged" shortcut, keeping the original number for a copy always finds at
            ' least the source row (when it exists in that table) and shows the overlap message.
            If "Linkage" = customClass Then
                PD_SQLWORK = "Select Count(ID) as 件数 From SWDataLinkage" & " Where LinkageNo = " & CInt(textFormNo.Text).ToString
            Else
                PD_SQLWORK = "Select Count(FormNo) as 件数 From " & table & " Where FormNo = " & CInt(textFormNo.Text).ToString
            End If
            If CInt(PF_EXECUTESCALAR(PD_SQLWORK, 0, False)) > 0 Then
                PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML, _
                             "DspMessage", _
                             Me.Name, _
                             "Control" + PF_XMLSTRING_INDEX(customClass), _
                             "Item" + PF_XMLSTRING_INDEX("textFormNo"), _
                             "MsgBox" + PF_XMLSTRING_INDEX("Overlap"), _
                             Nothing, _
                             Nothing, _
                             Nothing, _
                             Nothing, _
                             Nothing, _
                             Nothing)
                Exit Sub
            End If
        End If

        ' The name check comes after the number checks, so a blank name is reported only once the
        ' number is valid.
        If textFormName.Text = Nothing Then
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML, _
                         "DspMessage", _
                         Me.Name, _
                         "Control" + PF_XMLSTRING_INDEX(customClass), _
                         "Item" + PF_XMLSTRING_INDEX("textFormName"), _
                         "MsgBox" + PF_XMLSTRING_INDEX("Null"), _
                         Nothing, _
                         Nothing, _
                         Nothing, _
                         Nothing, _
                         Nothing, _
                         Nothing)
            Exit Sub
        End If
        ' The caller tells a copy from a change only through customSyori, because both buttons
        ' close with the same OK result.
        customSyori = "Copy"
        customFormNo = CInt(textFormNo.Text)
        customFormName = textFormName.Text
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
        Return

    End Sub

    ''' <summary>
    ''' Closes with Cancel and leaves all the custom properties as the caller set them, so the
    ''' caller should read them only after an OK result.
    ''' </summary>
    Private Sub buttonCancel_Click(sender As Object, e As EventArgs) Handles buttonCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
        Return
    End Sub

End Class
