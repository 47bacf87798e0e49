' Shows a small dialog that asks for a start and end number, validates them, and hands the range
' back as zero-based values in CS_Start and CS_End. The caller sets CS_End to the current upper
' limit and CS_Kushizashi before showing the form. OK then overwrites both values. Load takes the
' caption, font and control texts from the message XML, swaps the labels when CS_Kushizashi is
' set, and attaches key filtering to both text boxes. Enter moves focus like Tab except on
' buttons.
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports VBBarCode4.BarCode
Imports VBBarCode4.Constants

Public Class DrPrintMenuRange
    ''' <summary>
    ''' Result start index, zero-based; only meaningful after OK.
    ''' </summary>
    Public Property CS_Start As Integer = 0

    ''' <summary>
    ''' Read by OK as the upper limit before being replaced with the zero-based end the user
    ''' entered.
    ''' </summary>
    Public Property CS_End As Integer = 0

    ''' <summary>
    ''' Must be set before the form loads, since Load reads it once to choose the label texts.
    ''' </summary>
    Public Property CS_Kushizashi As Boolean = False

    Private SMsg As PD_XML_MSGBOX_TYPE = Nothing

    <System.Security.Permissions.UIPermission(System.Security.Permissions.SecurityAction.Demand, Window:=System.Security.Permissions.UIPermissionWindow.AllWindows)>
    Protected Overrides Function ProcessDialogKey(keyData As Keys) As Boolean
        If TypeOf Me.ActiveControl Is Button Then
            Return MyBase.ProcessDialogKey(keyData)
        Else
            ' Plain Enter moves to the next control and Shift+Enter to the previous one. Alt or
            ' Ctrl combinations, and any key while a button has focus, keep the default handling,
            ' so Enter still presses the button.
            If (keyData And Keys.KeyCode) = Keys.Enter AndAlso (keyData And (Keys.Alt Or Keys.Control)) = 0 Then
                Me.ProcessTabKey((keyData And Keys.Shift) <> Keys.Shift)
                Return True
            Else
                Return MyBase.ProcessDialogKey(keyData)
            End If
        End If
    End Function

    Private Sub buttonOK_Click(sender As Object, e As EventArgs) Handles ButtonOK.Click
        '入力チェック
        If ("" = TextStart.Text) OrElse ("" = TextEnd.Text) Then
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name,
                "Control", "Item" & PF_XMLSTRING_INDEX("ButtonOK"),
                "MsgBox" & PF_XMLSTRING_INDEX("NullString"))
            Return
        End If

        ' Parsing happens only after the empty check.
        Dim iStart As Integer = Integer.Parse(TextStart.Text)
        Dim iEnd As Integer = Integer.Parse(TextEnd.Text)
        If iStart > iEnd Then
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name,
                "Control", "Item" & PF_XMLSTRING_INDEX("ButtonOK"),
                "MsgBox" & PF_XMLSTRING_INDEX("RangeReverse"))
            Return
        End If

        ' The entered start is one-based and CS_End is zero-based. For example, with CS_End = 9, a
        ' start of 10 passes, while 11 is rejected. The end value is not compared here.
        If iStart > CS_End + 1 Then
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name,
                "Control", "Item" & PF_XMLSTRING_INDEX("ButtonOK"),
                "MsgBox" & PF_XMLSTRING_INDEX("RangeOut"))
            Return
        End If

        ' Convert the one-based input to zero-based. For example, an entry of 1–5 becomes 0–4.
        CS_Start = iStart - 1
        CS_End = iEnd - 1

        Me.DialogResult = DialogResult.OK
        Me.Close()
        Me.Dispose()
    End Sub

    Private Sub buttonCancel_Click(sender As Object, e As EventArgs) Handles ButtonCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
        Me.Dispose()
    End Sub


    Private Sub textBox_KeyPress(sender As Object, e As KeyPressEventArgs)
        ' A True result from PF_KEYPRESS marks the key handled, so the character never reaches the
        ' box.
        If PF_KEYPRESS(6, e.KeyChar) Then e.Handled = True
    End Sub

    Private Sub textBox_GotFocus(sender As Object, e As EventArgs)
        DirectCast(sender, TextBox).ImeMode = ImeMode.Off
    End Sub

    Private Sub DrPrintMenuRange_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        'フォームのテキストを設定します
        Me.Text = PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name,
                "Form", "Text").InnerText.ToString

        'フォームフォントを設定します
        Me.Font = PD_FONT_POPUP

        'フォーム上のコントロール値の設定を行います
        If PF_FORMCONTROLSET(PD_SYSTEM_SETTING.sRunMessageXML, Me.Name, Me, Me.ToolTip1) = False Then
            '失敗の時、メッセージの表示を行います
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sErrMessageXML, "ErrMessage",
            "MsgBox" & PF_XMLSTRING_INDEX("FormControlSetErr"))
        End If

        If CS_Kushizashi Then
            Me.LabelStart.Text = PF_GETXMLNODESTRING(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name,
                "Control", "Item" & PF_XMLSTRING_INDEX("KushizashiStart"),
                "Text")
            Me.LabelEnd.Text = PF_GETXMLNODESTRING(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name,
                "Control", "Item" & PF_XMLSTRING_INDEX("KushizashiEnd"),
                "Text")
        End If

        ' Both boxes share these handlers, attached at load instead of through Handles clauses.
        AddHandler TextStart.KeyPress, New KeyPressEventHandler(AddressOf textBox_KeyPress)
        AddHandler TextStart.GotFocus, New EventHandler(AddressOf textBox_GotFocus)
        AddHandler TextEnd.KeyPress, New KeyPressEventHandler(AddressOf textBox_KeyPress)
        AddHandler TextEnd.GotFocus, New EventHandler(AddressOf textBox_GotFocus)
    End Sub

End Class
