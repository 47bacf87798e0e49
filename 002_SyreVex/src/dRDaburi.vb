' A dialog that lets the user pick up to ten fields and builds a SQL condition selecting DMData
' rows whose combined values in those fields occur more than once. Load fills gridField from the
' mask tables. Double-clicking a field copies it into gridCheck, and double-clicking a gridCheck
' row removes it. Run joins the chosen columns into customFLD and customSQL and closes with OK.
Option Strict Off
Option Explicit On

Imports System.Data.OleDb

Friend Class dRDaburi

	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Holds the text, style and title shown when form control setup fails.
	''' </summary>
	Dim sMsg As basXML.PD_XML_MSGBOX_TYPE
	'******************************************************************************
	'処理名　：重複検索条件の指定
	'
	'説明　　：データメンテナンスで検索条件に指定する項目を選択するのに使用する
	'        ：
	'　　　　　選択した項目に重複した行が他にあるか調べてそれらが有る場合抽出するためのSQLを作成
	'*******************************************************************************

	Public Property customSQL As String = ""
	Public Property customFLD As String = ""

	Private Sub buttonClear_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles buttonClear.Click
		gridCheck.Rows.Clear()
	End Sub

	Private Sub dRDaburi_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Dim iRow As Integer

		Me.Text = basXML.PF_GETXMLSELECTNODES(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "Text").InnerText

		'フォームのフォントを設定
		Me.Font = BasConst.PD_FONT_POPUP

		'サブルーチンの呼び出し
		If Not (BasForm.PF_FORMCONTROLSET(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, Me.Name, Me, Me.ToolTip1)) Then
			sMsg = basXML.PF_GETXMLMSGBOX(BasConst.PD_SYSTEM_SETTING.sErrMessageXML, "ErrMessage", "MsgBox" & basXML.PF_XMLSTRING_INDEX("FormControlSetErr"))
			MsgBox(sMsg.sMSGTEXT, sMsg.sMSGSTYLE, sMsg.sMSGTITLE & "(" & Me.Name & ")")
		End If

		iRow = 0
		With Me.gridField
			'グリッドに項目名を設定
			For i = 0 To BasConst.PD_DATATABLE_MASKBAS.Rows.Count - 1
				' Under Option Strict Off the F_Section string converts implicitly to Boolean.
				' Rows are filtered by MASKBAS, but number and name are read from MASKALL at the
				' same index, so both tables must keep matching row order.
				If BasConst.PD_DATATABLE_MASKBAS.Rows(i).Item("F_Section").ToString Then
					.Rows.Add()
					iRow = .Rows.Count - 1
					.Rows(iRow).Cells(0).Value = BasConst.PD_DATATABLE_MASKALL.Rows(i).Item("F_No").ToString
					.Rows(iRow).Cells(1).Value = BasConst.PD_DATATABLE_MASKALL.Rows(i).Item("F_Name").ToString
				End If
			Next
		End With
	End Sub
	Private Sub gridField_CellMouseDoubleClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles gridField.CellMouseDoubleClick
		If e.RowIndex < 0 Then Exit Sub
		' Ten rows already present trips this check, so at most ten fields can be chosen.
		If 9 < gridCheck.Rows.Count Then
			basXML.PF_XMLMSGBOX(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Control", "Item" & basXML.PF_XMLSTRING_INDEX("gridCheck"), "MsgBox" & basXML.PF_XMLSTRING_INDEX("Over"))
			Exit Sub
		End If
		For i As Integer = 0 To gridCheck.Rows.Count - 1 Step 1
			' Compares field numbers as text, so the same field cannot be added twice.
			If gridCheck.Rows(i).Cells("FNo").Value.ToString = gridField.Rows(e.RowIndex).Cells("F_No").Value.ToString Then
				'すでに登録されています
				basXML.PF_XMLMSGBOX(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Control", "Item" & basXML.PF_XMLSTRING_INDEX("gridCheck"), "MsgBox" & basXML.PF_XMLSTRING_INDEX("Overlap"))
				Exit Sub
			End If
		Next
		Dim iRow As Integer
		iRow = 0
		gridCheck.Rows.Add()
		iRow = gridCheck.Rows.Count - 1
		With Me.gridCheck
			' The sequence column gets the new row count, so the third field added shows 3.
			.Rows(iRow).Cells(0).Value = .Rows.Count
			.Rows(iRow).Cells(1).Value = Me.gridField.Rows(e.RowIndex).Cells("F_Name").Value
			.Rows(iRow).Cells(2).Value = Me.gridField.Rows(e.RowIndex).Cells("F_No").Value
		End With
	End Sub
	Private Sub gridCheck_CellMouseDoubleClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles gridCheck.CellMouseDoubleClick
		If gridCheck.Rows.Count = 0 OrElse e.RowIndex < 0 Then Exit Sub
		gridCheck.Rows.RemoveAt(e.RowIndex)
	End Sub
	Private Sub buttonRun_Click(sender As Object, e As EventArgs) Handles buttonRun.Click
		If gridCheck.Rows.Count = 0 Then
			basXML.PF_XMLMSGBOX(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Control", "Item" & basXML.PF_XMLSTRING_INDEX("buttonRun"), "MsgBox" & basXML.PF_XMLSTRING_INDEX("Nothing"))
			Exit Sub
		End If

		Dim sFLD As String = ""
		For i As Integer = 0 To gridCheck.Rows.Count - 1 Step 1
			If sFLD <> "" Then
				sFLD = sFLD & " & "
			End If
			' The field number is padded to three digits, so 7 becomes [F007]. With 7 and 12
			' chosen, sFLD is "[F007] & [F012]", where & concatenates them into one key.
			sFLD = sFLD & "[F" & CInt(gridCheck.Rows(i).Cells(2).FormattedValue).ToString("000") & "]"
		Next
		customFLD = sFLD
		' The subquery groups DMData by the concatenated key and keeps keys with more than one
		' AutoNo. The outer condition then matches every row that carries such a key.
		customSQL = sFLD & " In (SELECT " & sFLD & " As FLD FROM DMData GROUP BY " & sFLD & " HAVING Count([AutoNo])>1)"
		Me.DialogResult = Windows.Forms.DialogResult.OK
		Me.Close()
		Me.Dispose()
	End Sub
	Private Sub buttonCancel_Click(sender As Object, e As EventArgs) Handles buttonCancel.Click
		' Cancel leaves customSQL and customFLD unchanged, which is empty unless they were set
		' earlier.
		Me.DialogResult = Windows.Forms.DialogResult.Cancel
		Me.Close()
		Me.Dispose()
	End Sub

End Class
