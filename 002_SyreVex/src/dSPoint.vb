''' <summary>
''' A dialog that shows the current top and left point values and collects new ones. The caller sets
''' singlePointTop and singlePointLeft, stored at ten times the displayed value with -999 meaning no
''' value, plus the margins and csBackImge, before showing it. Load shows the current values divided
''' by ten to three decimals. The two entry boxes keep numeric input and three-decimal formatting.
''' Validating rejects entries below the matching margin unless csBackImge is set. OK writes the
''' entries back scaled by ten, with -999 for a blank box.
''' </summary>
Public Class dSPoint

    Public Property singlePointTop As Single = 0
    Public Property singlePointLeft As Single = 0
    Public Property csMarginTop As Single = 0
    Public Property csMarginLeft As Single = 0
    Public Property csBackImge As Boolean = False

    <System.Security.Permissions.UIPermission(System.Security.Permissions.SecurityAction.Demand, Window:=System.Security.Permissions.UIPermissionWindow.AllWindows)> _
    Protected Overrides Function ProcessDialogKey(ByVal keyData As Keys) As Boolean
        ' A focused button keeps the default Enter behaviour, so Enter still clicks it.
        If TypeOf Me.ActiveControl Is Button Then
            Return MyBase.ProcessDialogKey(keyData)
        ElseIf (keyData And Keys.KeyCode) = Keys.Enter AndAlso (keyData And (Keys.Control Or Keys.Alt)) = 0 Then
            Me.ProcessTabKey(Not CBool(keyData And Keys.Shift))
            Return True
        Else
            Return MyBase.ProcessDialogKey(keyData)
        End If
    End Function

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonOK.Click

        If Me.textAfterTop.Text <> "" Then
            ' The entry is stored at ten times its value, e.g. "1.500" becomes 15, matching the
            ' 0.1 factor Load uses to display it.
            singlePointTop = CSng(Me.textAfterTop.Text) * 10
        Else
            ' A blank box stores the -999 sentinel, which Load treats as no value and leaves the
            ' box empty.
            singlePointTop = -999
        End If
        If Me.textAfterLeft.Text <> "" Then
            singlePointLeft = CSng(Me.textAfterLeft.Text) * 10
        Else
            singlePointLeft = -999
        End If

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub dSPoint_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Me.KeyPreview = True

        'フォームキャプションの表示
        Me.Text = PF_GETXMLSTRING(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Form", "Text")
        Me.Font = PD_FONT_POPUP 'フォント

        ' コントロール初期設定
        Try
            PF_FORMCONTROLSET(PD_SYSTEM_SETTING.sDspMessageXML, _
                              Me.Name, _
                              Me, _
                              Me.ToolTip1)

        Catch ex As Exception

        End Try
        ' Mono draws no text on a label or button too low for its line of Japanese text, as these were (16 and 23 px, the
        ' text 17 and 27 with the button's margins): they take the height of their text, the buttons both キャンセル's.
        For Each C As Control In {labelBeforeTop, labelBeforeLeft, labelAfterTop, labelAfterLeft, labelUnit} : C.Height = C.PreferredSize.Height : Next
        buttonOK.Height = buttonCancel.PreferredSize.Height : buttonCancel.Height = buttonOK.Height

        ' A stored 15 is shown as "1.500"; the -999 sentinel leaves the box empty.
        If singlePointTop <> -999.0 Then
            textBeforeTop.Text = (singlePointTop * 0.1).ToString("0.000")
        End If
        If singlePointLeft <> -999.0 Then
            textBeforeLeft.Text = (singlePointLeft * 0.1).ToString("0.000")
        End If

        ' 数値入力チェック
        With textAfterTop
            ' These handlers are attached in Load, so they only run once the form has loaded.
            AddHandler .LostFocus, AddressOf txtBox_LostFocus
            AddHandler .KeyPress, AddressOf txtBox_KeyPress
        End With

        ' 数値入力チェック
        With textAfterLeft
            AddHandler .LostFocus, AddressOf txtBox_LostFocus
            AddHandler .KeyPress, AddressOf txtBox_KeyPress
        End With

    End Sub

    Private Sub txtBox_LostFocus(ByVal sender As Object, ByVal e As EventArgs)
        'テキストボックスの内容が "" の場合は処理を行わない
        If "" = (DirectCast(sender, TextBox)).Text Then Exit Sub
        With DirectCast(sender, TextBox)
            ' Reformats to three decimals, e.g. "1.2" becomes "1.200"; text that is not a number is cleared.
            Dim value As Single
            If Single.TryParse(.Text, value) Then
                .Text = value.ToString("0.000")
            Else
                .Text = ""
            End If
        End With
    End Sub

    Private Sub txtBox_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
        ' Setting Handled to the result of the DEC_NO check from PF_KEYPRESS discards the
        ' keystroke when that check returns True.
        e.Handled = PF_KEYPRESS(PD_TYPECHECK.DEC_NO, e.KeyChar)
    End Sub

    Private Sub textAfterTop_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles textAfterTop.Validating
        'テキストボックスの内容が "" の場合は処理を行わない
        If "" = (DirectCast(sender, TextBox)).Text Then Exit Sub

        ' With csBackImge set, any parsable value is accepted without the margin check.
        If csBackImge Then
            Return
        End If

        Dim topValue As Single
        ' Text that does not parse is not checked here; the LostFocus handler clears it instead.
        If Not Single.TryParse((DirectCast(sender, TextBox)).Text, topValue) Then Return
        ' The typed value is compared unscaled, and equal values pass: with csMarginTop 2, "2" is
        ' accepted and "1.5" is rejected.
        If csMarginTop > topValue Then
            Call PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, _
                              "Form", _
                              "MsgBox" & _
                              PF_XMLSTRING_INDEX("Outside"))
            ' Cancelling keeps focus in the box until the entry meets the margin, is cleared, or
            ' is unparsable.
            e.Cancel = True
            Return
        End If

    End Sub

    Private Sub textAfterLeft_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles textAfterLeft.Validating
        'テキストボックスの内容が "" の場合は処理を行わない
        If "" = (DirectCast(sender, TextBox)).Text Then Exit Sub

        If csBackImge Then
            Return
        End If

        Dim leftValue As Single
        If Not Single.TryParse((DirectCast(sender, TextBox)).Text, leftValue) Then Return
        ' Mirrors the top check against csMarginLeft: with csMarginLeft 2, "1.5" is rejected and
        ' "2" is accepted.
        If csMarginLeft > leftValue Then
            Call PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, _
                              "Form", _
                              "MsgBox" & _
                              PF_XMLSTRING_INDEX("Outside"))
            ' Cancelling keeps focus here, so OK cannot be reached by moving focus out of the box
            ' while the entry is below the margin.
            e.Cancel = True
            Return
        End If

    End Sub

End Class
