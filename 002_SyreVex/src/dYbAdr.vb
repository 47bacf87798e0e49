''' <summary>
''' Lets the user pick an entry from the postal table loaded into a list, then writes the chosen
''' postal code or address back into a text field of the form that opened it. The caller passes
''' everything through Tag: the first two characters give the field whose successor gets focus
''' afterwards, characters 3 and 4 the target field number, character 5 which value to write, and
''' the text from character 9 the caller's name. Enter, double-click and OK all run btnOk_Click,
''' while Cancel only re-enables the caller. Both paths close the form.
''' </summary>
Friend Class dYbAdr
	Inherits System.Windows.Forms.Form
	'***********************************************************************************
	'機能　【住所検索】キャンセル
	'***********************************************************************************
	Private Sub btnCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnCancel.Click
		On Error Resume Next
		Dim RowCaller As String
		RowCaller = CStr(Tag)
		Select Case Mid(RowCaller, 9)
			Case "FRCard"
				'FRCardメニューへ復帰
				With FRCard
					.Enabled = True
					' & binds more loosely than +, so the number is incremented before it is
					' joined to the name: a Tag starting "05" focuses txtField6.
					.Controls("txtField" & CInt(Strings.Left(RowCaller, 2)) + 1).Focus()
				End With
			Case "fgGrid"
				'fgGridメニューへ復帰
				FRGrid.Enabled = True
		End Select
		Close()
	End Sub
	Private Sub dYbAdr_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated
		On Error Resume Next
		ListAdr.Focus()
	End Sub
	Private Sub dYbAdr_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		On Error Resume Next
		Dim TmpY(4) As String
		Dim MyDataX As DataTable = PD_DATATABLE_POST
		For ix As Integer = 0 To (MyDataX.Rows.Count - 1)
			TmpY(0) = MyDataX.Rows(ix).Item("YBNO").ToString
			TmpY(1) = MyDataX.Rows(ix).Item("ADR1").ToString
			TmpY(2) = MyDataX.Rows(ix).Item("ADR2").ToString
			TmpY(3) = MyDataX.Rows(ix).Item("ADR3").ToString
			TmpY(4) = MyDataX.Rows(ix).Item("ADR4").ToString
			' The postal code becomes the item text at SubItems index 0, so the three sub-items
			' added below sit at indexes 1 to 3.
			ListAdr.Items.Add(TmpY(0), ix)
			With ListAdr.Items(ix)
				.SubItems.Add(TmpY(1) & TmpY(2) & TmpY(3) & TmpY(4))
				.SubItems.Add(TmpY(1) & TmpY(2) & TmpY(3))
				.SubItems.Add(TmpY(2) & TmpY(3))
			End With
		Next
		' Centers the fixed 536 by 242 window within the main form's size.
		Me.SetBounds((PD_SIZE_MAINFORM.Width - 536) \ 2, (PD_SIZE_MAINFORM.Height - 242) \ 2, 536, 242)
	End Sub
	Private Sub ListAdr_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ListAdr.DoubleClick
		On Error Resume Next
		btnOk_Click(btnOK, New System.EventArgs())
	End Sub
	Private Sub ListAdr_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles ListAdr.KeyDown
		Dim KeyCode As Integer = eventArgs.KeyCode
		Dim Shift As Integer = eventArgs.KeyData \ &H10000

		On Error Resume Next
		Select Case KeyCode
			Case System.Windows.Forms.Keys.Return 'ＯＫボタン処理
				'ノーマルイベント発生阻止
				eventArgs.Handled = True
				btnOk_Click(btnOK, New System.EventArgs())
		End Select
	End Sub
	'***********************************************************************************
	'機能　【住所検索】確定
	'***********************************************************************************
	Private Sub btnOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnOK.Click
		On Error Resume Next
		Dim TargetKey As Integer
		Dim TmpSts(1) As String
		Dim Tmp As Boolean
		Dim TempG As String
		Dim TmpY(2) As String

		TmpSts(0) = CStr(Tag)
		TargetKey = CInt(Mid(TmpSts(0), 3, 2))
		With ListAdr.FocusedItem
			TmpY(0) = .Text
			TmpY(1) = .SubItems.Item(1).Text
			TmpY(2) = .SubItems.Item(2).Text
		End With
		Select Case Mid(TmpSts(0), 9)
			Case "FRCard"
				With FRCard
					TmpSts(1) = .Controls("txtField" & TargetKey).Text
					' An address is written only when the field is empty or does not already
					' contain the ADR1 to ADR3 text, so an address the user has already extended
					' by hand is kept.
					If TmpSts(1) = "" Then
						Tmp = True
					Else
						If InStr(TmpSts(1), TmpY(2)) = 0 Then
							Tmp = True
						Else
							Tmp = False
						End If
					End If
					Select Case Mid(TmpSts(0), 5, 1)
						Case "1"
							' Inserts a hyphen after the third character, so "1234567" becomes
							' "123-4567".
							TmpSts(1) = Strings.Left(TmpY(0), 3) & "-" & Mid(TmpY(0), 4)
						Case "2"
							If Tmp Then TmpSts(1) = TmpY(1)
						Case "3"
							If Tmp Then TmpSts(1) = TmpY(2)
					End Select
					' In modes 2 and 3 with Tmp False, this writes the field's own text back,
					' leaving it unchanged.
					.Controls("txtField" & TargetKey).Text = TmpSts(1)
					.Enabled = True
					.Controls("txtField" & CInt(Strings.Left(TmpSts(0), 2)) + 1).Focus()
				End With
			Case "fgGrid"
				TempG = "DataF" & TargetKey
		End Select
		Close()
	End Sub
End Class
