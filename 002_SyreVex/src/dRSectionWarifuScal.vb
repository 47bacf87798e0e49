''' <summary>
''' Modal dialog for entering an integer scale. The caller may preset CS_SCAL before showing it, and
''' Load copies that value into the text box. OK writes the text back to CS_SCAL and closes with
''' DialogResult.OK so the caller can read the result. Cancel leaves CS_SCAL unchanged.
''' </summary>
Public Class dRSectionWarifuScal

	Private sMsg As basXML.PD_XML_MSGBOX_TYPE

	Public Property CS_SCAL() As Integer = 1

	''' <summary>
	''' フォームロード 
	''' </summary>
	Private Sub dRSectionWarifuScal_Load(sender As Object, e As EventArgs) Handles Me.Load
		Me.Text = PF_GETXMLSTRING(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "Text")
		'フォントサイズ 
		Me.Font = PD_FONT_POPUP
		If PF_FORMCONTROLSET(PD_SYSTEM_SETTING.sRunMessageXML, Me.Name, Me, ToolTip1) = False Then
			sMsg = PF_GETXMLMSGBOX(PD_SYSTEM_SETTING.sErrMessageXML, "ErrMessage", "MsgBox" + PF_XMLSTRING_INDEX("FormControlSetErr"))
			MsgBox(sMsg.sMSGTEXT, sMsg.sMSGSTYLE, sMsg.sMSGTITLE + "(" + Me.Name + ")")
		End If
		textScal.Text = CS_SCAL.ToString()
	End Sub

	''' <summary>
	''' キャンセルボタンイベント
	''' </summary>
	Private Sub buttonCancel_Click(sender As Object, e As EventArgs) Handles buttonCancel.Click
		Me.DialogResult = DialogResult.Cancel
	End Sub

	''' <summary>
	''' ＯＫボタンイベント
	''' </summary>
	Private Sub buttonOK_Click(sender As Object, e As EventArgs) Handles buttonOK.Click
		' In VB, comparing a string with = to Nothing also matches the empty string, so a cleared
		' box yields 100 rather than the property's default of 1.
		If textScal.Text = Nothing Then
			CS_SCAL = 100
		Else
			CS_SCAL = CInt(textScal.Text)
		End If

		Me.DialogResult = DialogResult.OK
	End Sub

	''' <summary>
	''' テキスト
	''' </summary>
	Private Sub textScal_KeyPress(sender As Object, e As KeyPressEventArgs) _
		Handles textScal.KeyPress
		PF_KEYPRESS(PD_TYPECHECK.NUM, e.KeyChar)
	End Sub
End Class
