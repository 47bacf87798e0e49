' A dialog that collects two whole numbers, a wrap digit count and a display line count, and hands
' them back through its two properties. On load it localizes its title and controls, wires its
' handlers and pre-fills each box from a property above zero. OK writes both properties only when
' both boxes hold numbers, then closes with OK. Cancel closes with Cancel and leaves the
' properties unchanged.
Imports System.Windows.Forms
Public Class dSCMultiLine
    Public Property intMultiDigit As Integer
    Public Property intMultiLines As Integer

    <System.Security.Permissions.UIPermission(System.Security.Permissions.SecurityAction.Demand, Window:=System.Security.Permissions.UIPermissionWindow.AllWindows)> _
    Protected Overrides Function ProcessDialogKey(ByVal keyData As Keys) As Boolean
        ' A focused button gets standard handling, so Enter still presses that button.
        If TypeOf ActiveControl Is System.Windows.Forms.Button Then
            Return MyBase.ProcessDialogKey(keyData)
        ElseIf (keyData And Keys.KeyCode) = Keys.Enter Then
            ' Plain Enter acts like Tab, and Shift+Enter moves focus backward; returning True
            ' keeps the default accept handling from running. Ctrl or Alt with Enter falls through
            ' to the base class.
            If (keyData And (Keys.Control Or Keys.Alt)) = 0 Then
                Me.ProcessTabKey(Not ((keyData And Keys.Shift) = Keys.Shift))
                Return True
            Else
                Return MyBase.ProcessDialogKey(keyData)
            End If
        End If
        Return MyBase.ProcessDialogKey(keyData)
    End Function

    ' キャンセルボタンの制御
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ' OKボタンの制御
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' 折り返し桁数の有無
        If Not IsNumeric(textDigit.Text) Then
            Call PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "MsgBox" & PF_XMLSTRING_INDEX("txtDigitNull"))
            ' 表示行数の有無
        ElseIf Not IsNumeric(textLines.Text) Then
            Call PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "MsgBox" & PF_XMLSTRING_INDEX("txtLinesNull"))
        Else
            ' The checks above reject a blank box and text that is not a number, such as pasted
            ' letters; the properties change only on this path.
            intMultiDigit = CInt(textDigit.Text)
            intMultiLines = CInt(textLines.Text)
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            ' フォームのクローズ
            Me.Close()
        End If
    End Sub

    ' テキストボックスのキー制御
    Private Sub txtBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        ' Setting Handled to True drops the keystroke, so PF_KEYPRESS decides which characters
        ' reach both boxes.
        e.Handled = PF_KEYPRESS(PD_TYPECHECK.NUM, e.KeyChar)
    End Sub

    Private Sub dSCMultiLine_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Text = PF_GETXMLSTRING(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Form", "Text")

        Me.Font = PD_FONT_POPUP
        PF_FORMCONTROLSET(PD_SYSTEM_SETTING.sDspMessageXML, Me.Name, Me, ToolTip1)
        AddHandler textDigit.KeyPress, AddressOf Me.txtBox_KeyPress
        AddHandler textLines.KeyPress, AddressOf Me.txtBox_KeyPress
        AddHandler Me.buttonOK.Click, AddressOf Me.OK_Button_Click
        AddHandler Me.buttonCancel.Click, AddressOf Me.Cancel_Button_Click

        ' A value of zero or below leaves the box as designed, so callers set the properties
        ' before showing the dialog to pre-fill it.
        If intMultiDigit > 0 Then textDigit.Text = intMultiDigit.ToString
        If intMultiLines > 0 Then textLines.Text = intMultiLines.ToString
    End Sub
End Class
