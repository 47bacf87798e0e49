''' <summary>
''' A choice dialog. On load it sets its font, title, captions and tooltips from the run-message
''' XML. Enter moves focus like Tab. OK turns the checked radio button in groupSelect into a code in
''' csSyori, and Cancel resets that code to 0. Both buttons set DialogResult and then dispose the
''' form, so the result leaves through csSyori and DialogResult.
''' </summary>
Public Class dRDropSelect
    ''' <summary>
    ''' Holds 0 after Cancel, or a code from 1 to 5 after OK.
    ''' </summary>
    Public Property csSyori As Integer = 0

    Dim sMsg As PD_XML_MSGBOX_TYPE = Nothing

    <System.Security.Permissions.UIPermission(System.Security.Permissions.SecurityAction.Demand, Window:=System.Security.Permissions.UIPermissionWindow.AllWindows)>
    Protected Overrides Function ProcessDialogKey(ByVal keyData As Keys) As Boolean
        'Enterキーの時、SHIFTキーが押されている場合は逆順にする
        If TypeOf Me.ActiveControl Is Button Then
            Return MyBase.ProcessDialogKey(keyData)

        ElseIf (keyData And Keys.KeyCode) = Keys.Enter AndAlso
                (keyData And (Keys.Alt Or Keys.Control)) = 0 Then
            ProcessTabKey((keyData And Keys.Shift) <> Keys.Shift)
            Return True
        Else
            Return MyBase.ProcessDialogKey(keyData)
        End If
    End Function


    Private Sub dRDropSelect_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            'フォントの初期設定
            Me.Font = PD_FONT_POPUP

            'フォームテキストセット
            Me.Text = PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage",
                                            Me.Name, "Form", "Text").InnerText

            'フォームコントロールのテキスト及びToolTipTextをセット
            If Not PF_FORMCONTROLSET(PD_SYSTEM_SETTING.sRunMessageXML, Me.Name,
                                     Me, ToolTip1) Then
                'メッセージ
                sMsg = PF_GETXMLMSGBOX(PD_SYSTEM_SETTING.sErrMessageXML, "ErrMessage",
                                       "MsgBox" & PF_XMLSTRING_INDEX("FormControlSetErr"))
                ' The form name is added to the title to show which form failed setup.
                MsgBox(sMsg.sMSGTEXT, sMsg.sMSGSTYLE, sMsg.sMSGTITLE & "(" & Me.Name & ")")
            End If

        Catch ex As Exception
            ' Setup errors are ignored so the dialog still opens with its designer text.
            Exit Try
        End Try

    End Sub


    Private Sub buttonCancel_Click(sender As Object, e As EventArgs) Handles buttonCancel.Click
        csSyori = 0
        Me.DialogResult = DialogResult.Cancel
        Me.Dispose()

    End Sub

    Private Sub buttonOK_Click(sender As Object, e As EventArgs) Handles buttonOK.Click
        'チェックされているラジオボタンに応じて返却値をセット
        For Each c As Control In groupSelect.Controls
            ' Controls in the group other than radio buttons are skipped.
            If Not TypeOf c Is RadioButton Then Continue For
            Dim r As RadioButton = DirectCast(c, RadioButton)
            If r.Checked Then
                Select Case c.Name
                    Case "radioMaster"
                        csSyori = 1
                    Case "radioSelect"
                        csSyori = 2
                    Case "radioDropSelect"
                        csSyori = 4
                    Case "radioDropAddTo"
                        csSyori = 5
                    ' Any other radio button name gives code 3.
                    Case Else
                        csSyori = 3
                End Select
            End If
        Next

        Me.DialogResult = DialogResult.OK
        Me.Dispose()

    End Sub
End Class
