' Edits a border width in a dialog. The caller sets customWidth, the form shows it in a text box
' with three decimals, and OK writes the text back to customWidth before closing and disposing the
' form. Enter moves focus between controls the way Tab does. The text box filters keystrokes,
' rejects text that doesn't parse or exceeds 2.5 while allowing it to be empty, and rewrites
' accepted text in 0.000 form.
Imports System.ComponentModel
Public Class dSCBorderWidth
    Public Property customWidth As Single = 0.07
    ''' <summary>
    ''' When a button has focus, keys take the default path, so Enter presses it. Elsewhere, plain
    ''' Enter moves focus forward and Shift+Enter moves it back, while Alt or Ctrl combinations pass
    ''' through unchanged.
    ''' </summary>
    <System.Security.Permissions.UIPermissionAttribute(System.Security.Permissions.SecurityAction.Demand, Window:=System.Security.Permissions.UIPermissionWindow.AllWindows)> _
    Protected Overrides Function ProcessDialogKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean
        If TypeOf Me.ActiveControl Is System.Windows.Forms.Button Then
            Return MyBase.ProcessDialogKey(keyData)
        Else
            If (keyData And System.Windows.Forms.Keys.KeyCode) = System.Windows.Forms.Keys.Enter AndAlso (keyData And (System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.Control)) = System.Windows.Forms.Keys.None Then
                Me.ProcessTabKey((keyData And System.Windows.Forms.Keys.Shift) <> System.Windows.Forms.Keys.Shift)
                Return True
            Else
                Return MyBase.ProcessDialogKey(keyData)
            End If
        End If
    End Function
    Private Sub dSCBorderWidth_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        Me.Name = "dSCBorderWidth"
        Text = basXML.PF_GETXMLSTRING(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Form", "Text")
        Me.Font = PD_FONT_POPUP
        If PF_FORMCONTROLSET(PD_SYSTEM_SETTING.sDspMessageXML, Me.Name, Me, ToolTip1) = False Then

        End If
        textBorderWidth.Text = customWidth.ToString("0.000")
        ' Cancel skips validation, so it can close the form even while the text box holds a
        ' rejected value.
        buttonCancel.CausesValidation = False

    End Sub

    Private Sub buttonOK_Click(sender As Object, e As EventArgs) Handles buttonOK.Click
        Me.DialogResult = DialogResult.OK
        ' Validation runs as focus leaves the text box for OK, so by now the text is either the
        ' 0.264 default or a three-decimal number that the implicit conversion to Single reads.
        customWidth = textBorderWidth.Text
        Me.Close()
        MyBase.Dispose()
    End Sub
    Private Sub Cancel_Button_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles buttonCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
        MyBase.Dispose()

    End Sub

    Private Sub textBorderWidth_KeyPress(sender As Object, e As KeyPressEventArgs) Handles textBorderWidth.KeyPress
        PF_KEYPRESS(basApRule.CS_FORMAT.DbCs03, e.KeyChar)
    End Sub
    Private Sub textBorderWidth_Validated(sender As Object, e As EventArgs) Handles textBorderWidth.Validated
        If "" = textBorderWidth.Text Then
            ' Empty text passes Validating and is replaced here, so an empty entry falls back to
            ' 0.264.
            textBorderWidth.Text = "0.264"
        Else
            ' For example, 1.5 is rewritten as 1.500.
            textBorderWidth.Text = CSng(textBorderWidth.Text).ToString("0.000")
        End If
    End Sub

    Private Sub textBorderWidth_Validating(sender As Object, e As CancelEventArgs) Handles textBorderWidth.Validating
        If "" <> textBorderWidth.Text Then
            Dim width As Double
            ' Setting Cancel keeps focus in the text box until an acceptable value is typed or the
            ' text is cleared.
            If Not Double.TryParse(textBorderWidth.Text, width) Then
                e.Cancel = True
            ElseIf 2.5 < width Then
                'XXｍｍを超えて指定する事は出来ません
                basXML.PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("textWidth"), "MsgBox" & PF_XMLSTRING_INDEX("Over"))
                e.Cancel = True
            End If
        End If

    End Sub
End Class
