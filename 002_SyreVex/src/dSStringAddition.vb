''' <summary>
''' Dialog that edits a leading and a trailing string kept in PD_PRINTIMAGE_SET.sSTRINGBEGIN and
''' sSTRINGEND, each stored as a one-character flag ("1" when its checkbox is ticked, "0" otherwise)
''' followed by the text. On load it localizes its caption and controls from the XML in
''' PD_SYSTEM_SETTING.sDspMessageXML, then splits the stored values back into checkbox and text box.
''' OK writes both values back. Cancel leaves them untouched, and any close resets the status via
''' PS_SETSTATUS.
''' </summary>
Public Class dSStringAddition

	<System.Security.Permissions.UIPermission(System.Security.Permissions.SecurityAction.Demand, Window:=System.Security.Permissions.UIPermissionWindow.AllWindows)>
	Protected Overrides Function ProcessDialogKey(ByVal keyData As Keys) As Boolean
		' With a button focused, Enter keeps its normal handling so it presses that button.
		If TypeOf Me.ActiveControl Is Button Then
			Return MyBase.ProcessDialogKey(keyData)

		ElseIf (keyData And Keys.KeyCode) = Keys.Enter AndAlso (keyData And (Keys.Control Or Keys.Alt)) = 0 Then
			'(Return)キーが押された時、Tabキーを押した時と同じ動作を行う
			Me.ProcessTabKey((keyData And Keys.Shift) <> Keys.Shift)
			' Returning True marks the key handled; with Shift held, ProcessTabKey gets False and
			' focus moves backward.
			Return True
		End If
		Return MyBase.ProcessDialogKey(keyData)
	End Function

	Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonOK.Click
		' Empty text stores an empty value with no flag, so Load skips it next time; otherwise
		' ticked "ABC" becomes "1ABC" and unticked becomes "0ABC".
		If textBegin.Text = "" Then
			PD_PRINTIMAGE_SET.sSTRINGBEGIN = ""
		Else
			If checkBegin.Checked = True Then
				PD_PRINTIMAGE_SET.sSTRINGBEGIN = "1" & textBegin.Text
			Else
				PD_PRINTIMAGE_SET.sSTRINGBEGIN = "0" & textBegin.Text
			End If
		End If
		If textEnd.Text = "" Then
			PD_PRINTIMAGE_SET.sSTRINGEND = ""
		Else
			If checkEnd.Checked = True Then
				PD_PRINTIMAGE_SET.sSTRINGEND = "1" & textEnd.Text
			Else
				PD_PRINTIMAGE_SET.sSTRINGEND = "0" & textEnd.Text
			End If
		End If
		Me.DialogResult = System.Windows.Forms.DialogResult.OK
		Me.Close()
	End Sub

	Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonCancel.Click
		Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.Close()
	End Sub

	Private Sub dSStringAddition_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
		' Runs whether the dialog closed through OK, Cancel or the window frame.
		PS_SETSTATUS(0, "")
	End Sub

	Private Sub dSStringAddition_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = PF_GETXMLSTRING(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Form", "Text", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
        Font = PD_FONT_POPUP
        Try
            ' Only direct children of the form are visited, and group boxes are skipped, so
            ' controls inside a group box are not localized here.
            For Each AS_CONTROL As Control In Me.Controls
                If TypeOf AS_CONTROL Is GroupBox Then
                    'none
                Else
                    Debug.Print(AS_CONTROL.Name)
                    Dim AS_NODELIST As System.Xml.XmlNodeList = PF_GETXMLSELECTNODELIST(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX(AS_CONTROL.Name), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                    ' Only the first matching node is read; its Text, ToolTip and ComboBoxList
                    ' children are applied, each list item using its Index attribute.
                    If AS_NODELIST.Count > 0 Then
                        For I As Integer = 0 To AS_NODELIST(0).ChildNodes.Count - 1
                            Select Case AS_NODELIST(0).ChildNodes(I).Name
                                Case "Text"
                                    AS_CONTROL.Text = AS_NODELIST(0).ChildNodes(I).InnerText
                                Case "ToolTip"
                                    ToolTip1.SetToolTip(AS_CONTROL, AS_NODELIST(0).ChildNodes(I).InnerText)
                                Case "ComboBoxList"
                                    Dim AS_XMLELEMENT As System.Xml.XmlElement
                                    For iII As Integer = 0 To AS_NODELIST(0).ChildNodes(I).ChildNodes.Count - 1
                                        AS_XMLELEMENT = AS_NODELIST(0).ChildNodes(I).ChildNodes(iII)
                                        DirectCast(AS_CONTROL, ComboBox).Items.Add(New CL_COMBOCOLUMN(CInt(AS_XMLELEMENT.GetAttribute("Index")), AS_NODELIST(0).ChildNodes(I).ChildNodes(iII).InnerText))
                                    Next
                            End Select
                        Next
                    End If
                End If
            Next
        Catch ex As Exception
            ' Any failure just shows the message and loading continues with the stored values.
            MsgBox(Err.Description)
        End Try
        Me.KeyPreview = True
		'-- 登録情報表示  -------------------------------------------------------------
		'
		If P_SJis.GetByteCount(PD_PRINTIMAGE_SET.sSTRINGBEGIN) <> 0 Then
			If Strings.Left(PD_PRINTIMAGE_SET.sSTRINGBEGIN, 1) = "1" Then
				Me.checkBegin.Checked = True
			End If
			Me.textBegin.Text = Mid(PD_PRINTIMAGE_SET.sSTRINGBEGIN, 2)
		End If
		If P_SJis.GetByteCount(PD_PRINTIMAGE_SET.sSTRINGEND) <> 0 Then
			If Strings.Left(PD_PRINTIMAGE_SET.sSTRINGEND, 1) = "1" Then
				Me.checkEnd.Checked = True
			End If
			Me.textEnd.Text = Mid(PD_PRINTIMAGE_SET.sSTRINGEND, 2)
		End If
	End Sub

End Class
