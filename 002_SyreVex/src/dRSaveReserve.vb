' Dialog that collects a date and a memo text, returning them through customDate and customText
' with DialogResult OK, or Cancel otherwise. A caller can set customDate before showing the form;
' Load shows it in the date box, and validation uses it as the earliest allowed date. Enter moves
' focus between fields like Tab. The date box keeps focus until it holds a valid date, and OK also
' requires both boxes to be non-empty.
Option Explicit On

Imports System.Security.Permissions

Public Class dRSaveReserve
    ''' <summary>
    ''' Defaults to tomorrow. It is both the date first shown and the minimum accepted.
    ''' </summary>
    Property customDate As Date = Date.Today.AddDays(1)
    Property customText As String = ""

    ''' <summary>
    ''' Holds the error message box data used when control setup fails in Load.
    ''' </summary>
    Dim sMsg As PD_XML_MSGBOX_TYPE = Nothing

    '***************************************************************************************************
    ' * 機能    : ユーザーキー他取得
    ' ***************************************************************************************************
    <UIPermissionAttribute(SecurityAction.Demand, Window:=UIPermissionWindow.AllWindows)>
    Protected Overrides Function ProcessDialogKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean

        ' On the two buttons, Enter goes to default handling, so it activates the focused button.
        Select Case ActiveControl.Name
            Case "buttonOK", "buttonCancel"
            Case Else
                ' Enter without Ctrl or Alt moves focus forward; with Shift it moves backward.
                If (keyData And Keys.KeyCode) = Keys.Return AndAlso (keyData And (Keys.Control Or Keys.Alt)) = Keys.None Then
                    Call Me.ProcessTabKey(Not ((keyData And Keys.Shift) = Keys.Shift))
                    Return True
                End If
        End Select
        Return MyBase.ProcessDialogKey(keyData)
    End Function

    Private Sub dRSaveReserve_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        'フォームの初期化
        Me.Name = "dRSaveReserve"

        '２．フォームテキスト取得
        Text = PF_GETXMLSTRING(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "Text")

        'キーイベント用KeyPreviewプロパティ設定
        KeyPreview = True
        Font = PD_FONT_POPUP

        ' A failed control setup only shows an error; loading continues.
        If Not PF_FORMCONTROLSET(PD_SYSTEM_SETTING.sRunMessageXML, Me.Name, Me, ToolTip1) Then
            sMsg = PF_GETXMLMSGBOX(PD_SYSTEM_SETTING.sErrMessageXML, "ErrMessage", "MsgBox" & PF_XMLSTRING_INDEX("FormControlSetErr"))
            MsgBox(sMsg.sMSGTEXT, sMsg.sMSGSTYLE, sMsg.sMSGTITLE & "(" & Me.Name & ")")
        End If


        ' Repeats the OK button's left margin on the right and bottom, e.g. margin 10 and cancel
        ' right edge 200 give width 210.
        ClientSize = New Size(buttonCancel.Right + buttonOK.Left, buttonCancel.Bottom + buttonOK.Left)
        textDate.Text = customDate.ToString("yyyy/MM/dd")

    End Sub

    Private Sub buttonCancel_Click(sender As Object, e As EventArgs) Handles buttonCancel.Click
        DialogResult = DialogResult.Cancel
        Me.Close()
        Me.Dispose()
    End Sub

    Private Sub textDate_KeyPress(sender As Object, e As KeyPressEventArgs) Handles textDate.KeyPress
        ' Keys for which PF_KEYPRESS returns True in mode 4 are discarded.
        If PF_KEYPRESS(4, e.KeyChar) Then e.Handled = True
    End Sub

    Private Sub textDate_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles textDate.Validating
        If Not IsDate(textDate.Text) Then
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("textDate"), "MsgBox" & PF_XMLSTRING_INDEX("NotDate"))
            ' Cancelling keeps focus in the date box, so empty or invalid text cannot be left.
            e.Cancel = True
        Else
            ' A date equal to customDate is accepted; only earlier ones are rejected.
            If CType(textDate.Text, Date) < customDate Then
                PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("textDate"), "MsgBox" & PF_XMLSTRING_INDEX("DateSmall"))
                e.Cancel = True
            Else
                ' Rewrites any accepted date input in the same yyyy/MM/dd form as Load.
                textDate.Text = CType(textDate.Text, Date).ToString("yyyy/MM/dd")
            End If
        End If
    End Sub

    Private Sub buttonOK_Click(sender As Object, e As EventArgs) Handles buttonOK.Click
        If "" = textDate.Text Then
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("textDate"), "MsgBox" & PF_XMLSTRING_INDEX("TextNull"))
        ElseIf "" = textMemo.Text Then
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("textMemo"), "MsgBox" & PF_XMLSTRING_INDEX("TextNull"))
        Else
            ' キャッシュ
            customDate = CType(textDate.Text, Date)
            customText = textMemo.Text
            DialogResult = DialogResult.OK
            Me.Close()
            Me.Dispose()
        End If
    End Sub

End Class
