' Lets the user choose a backup folder and a count of copies to keep, then runs the backup through
' a progress dialog. Load fills the folder and count from PD_SYSTEM_SETTING and sizes the window.
' The Run button, or F5, calls RET_RUN, which checks the folder, asks for confirmation, and passes
' the folder and count to dRProgres with the operation "Backup". Message text comes from the XML
' message files through basXML.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports SyreVex.basXML

Friend Class FRBackup
	
	''' <summary>
	''' Holds the message text, style and title fetched in Load when control setup fails.
	''' </summary>
	Dim sMsg As basXML.PD_XML_MSGBOX_TYPE
	
	Private Sub ButtonFolder_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) _
		Handles buttonFolder.Click
		
		Dim fb As New FolderBrowserDialog
		
		fb.RootFolder = Environment.SpecialFolder.Desktop
		
		' Opens the browser at the folder already entered, if there is one.
		If textBackupFolder.Text <> "" Then
			
			fb.SelectedPath = textBackupFolder.Text
			
		End If
		
		If fb.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
			
			' Makes the stored path end with a backslash, so "C:\Backup" becomes "C:\Backup\"
			' while "D:\" stays as is.
			If VB.Right(fb.SelectedPath.ToString(), 1) = "\" Then
				
				textBackupFolder.Text = fb.SelectedPath.ToString()
				
			Else
				
				textBackupFolder.Text = fb.SelectedPath.ToString() & "\"
				
			End If
			
		End If
		
		
	End Sub

	Private Sub RET_RUN()
		

		' The checks run in order: empty folder, missing folder, then confirmation; the backup
		' starts only when all three pass.
		If vbNullString = textBackupFolder.Text Then
			
			Call basXML.PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Control", "Item" & basXML.PF_XMLSTRING_INDEX("textBackuoFolder"), "MsgBox" & basXML.PF_XMLSTRING_INDEX("TextNull"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
			
		ElseIf PF_FOLDEREXISTS(textBackupFolder.Text) = False Then
			'保存場所
			Call basXML.PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "MsgBox" & basXML.PF_XMLSTRING_INDEX("BackUpFolderNothing"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
			
		Else
			
			' Answering No in the confirmation box returns without starting the backup.
			If MsgBoxResult.No = basXML.PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Control", "Item" & basXML.PF_XMLSTRING_INDEX("buttonRun"), "MsgBox" & basXML.PF_XMLSTRING_INDEX("Run"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing) Then Exit Sub
			
			' The dialog is modal, so the lines below run only after it closes; the count text is
			' passed exactly as typed.
			Dim frmProgres As New dRProgres With {.CustomFolder = textBackupFolder.Text, .CustomCount = textSaveCount.Text, .CustomOwnerForm = Me, .CustomSyori = "Backup", .StartPosition = FormStartPosition.CenterScreen} : frmProgres.ShowDialog()
			
			' Any result other than Complete or Stop_ shows no message.
			Select Case frmProgres.CustomSet
				Case clsdRProgres.CustomSet.Complete
					'完了
					Call basXML.PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Control", "Item" & basXML.PF_XMLSTRING_INDEX("buttonRun"), "MsgBox" & basXML.PF_XMLSTRING_INDEX("Complete"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
				Case clsdRProgres.CustomSet.Stop_
					'中止
					Call basXML.PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Control", "Item" & basXML.PF_XMLSTRING_INDEX("buttonRun"), "MsgBox" & basXML.PF_XMLSTRING_INDEX("Cancel"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
			End Select
			' The form is disposed only after CustomSet has been read from it.
			frmProgres.Dispose()
			
		End If
		
	End Sub
	
	
	Private Sub FUNCTION_RET(Optional ByVal strRetSyori As String = vbNullString)
		
		On Error GoTo ErrHandler
		Select Case strRetSyori
			Case "Run"
				Call RET_RUN() '実行
			Case "Cancel" '取消し
			Case "Close" '閉じる
				Me.Close()
				Me.Dispose()
		End Select
		Exit Sub
ErrHandler:
	End Sub

	Private Sub FRBackup_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed

		'ウィンドウの状態を通常に戻す
		Me.WindowState = System.Windows.Forms.FormWindowState.Normal
		' Clears the shared PD_PRINTIMAGE_COPY value whenever this form closes.
		PD_PRINTIMAGE_COPY = vbNullString

	End Sub
	
	''' <summary>
	''' KeyPreview, set in Load, lets F5 and F12 reach the form even when a child control has focus.
	''' </summary>
	Private Sub FRBackup_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
		Select Case e.KeyCode
			Case System.Windows.Forms.Keys.F5 '実行
				buttonRun.PerformClick()
			Case System.Windows.Forms.Keys.F12 '終了
				buttonClose.PerformClick()
		End Select
	End Sub
	
	
	Private Sub FRBackup_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		
		' The name is set first because it is the key for this form's entries in the XML lookups
		' below.
		Me.Name = "FRBackup"
		Me.Text = PF_GETXMLSTRING(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "Text", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
		Me.KeyPreview = True
		Me.Font = PD_FONT_POPUP
		
		' If control setup from the XML fails, an error box is shown with the form name added to
		' its title, and loading still continues.
		If PF_FORMCONTROLSET(PD_SYSTEM_SETTING.sRunMessageXML, Me.Name, Me, ToolTip1, Nothing) = False Then
			sMsg = PF_GETXMLMSGBOX(PD_SYSTEM_SETTING.sErrMessageXML, "ErrMessage", "MsgBox" & basXML.PF_XMLSTRING_INDEX("FormControlSetErr"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
			VB.MsgBox(sMsg.sMSGTEXT, sMsg.sMSGSTYLE, (sMsg.sMSGTITLE & "(" & Me.Name & ")"))
		End If
		
		
		' Sizes the client area to reach 20 pixels past the Close button's right edge and the Run
		' button's bottom.
		Me.ClientSize = New System.Drawing.Size(Me.buttonClose.Right + 20, Me.buttonRun.Bottom + 20)

		If PD_SYSTEM_SETTING.sBackDir <> "" Then
			textBackupFolder.Text = PD_SYSTEM_SETTING.sBackDir
		End If

		' A stored count of zero or less falls back to 1.
		If PD_SYSTEM_SETTING.sBackupCount > 0 Then
			textSaveCount.Text = PD_SYSTEM_SETTING.sBackupCount
		Else
			textSaveCount.Text = 1
		End If

	End Sub

    Private Sub ButtonRun_Click(ByVal sender As Object, ByVal e As EventArgs) Handles buttonRun.Click
        RET_RUN()
	End Sub
	
    Private Sub ButtonClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles buttonClose.Click
        Me.Close()
		Me.Dispose()
	End Sub

    Private Sub TextSaveCount_KeyPress(sender As Object, e As KeyPressEventArgs) Handles textSaveCount.KeyPress
        ' Setting Handled to True, as decided by PF_KEYPRESS in mode 2, keeps the typed character
        ' out of the box.
        e.Handled = PF_KEYPRESS(2, e.KeyChar)
    End Sub

End Class
