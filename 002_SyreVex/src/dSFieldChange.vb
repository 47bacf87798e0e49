''' <summary>
''' Lets the user pick one print field and stores the choice in the shared PD_PRINTIMAGE_SET. The
''' caller sets customClass before showing the form. On load, column headers come from the display
''' XML, and the lists are filled from database tables according to customClass: the field-mask
''' lists for 0, or numbered sequences for 1 and 2. The current choice is read back from
''' PD_PRINTIMAGE_SET into textCurrent. On OK, the selected row is converted into a new
''' PC_PRINTIMAGE_CONTEXT that replaces PD_PRINTIMAGE_SET, and the dialog closes with OK.
''' </summary>
Public Class dSFieldChange
    Inherits System.Windows.Forms.Form

	''' <summary>
	''' Picks the mode read by both Load and OK: 0 shows the field tabs, 1 lists SMDtCnt numbers
	''' (field number plus 300), and 2 lists SHFdCnt numbers (field number plus 400). It must be set
	''' before the form loads.
	''' </summary>
	Public Property customClass As Byte = 0


	'==============================================================================
	'処 理 名：ProcessDialogKey
	'機能概要：Enterキーでフォーカスを移動する
	'戻り
	'　　　値：True:処理済み
	'備　　考：
	'==============================================================================
	<System.Security.Permissions.UIPermission(System.Security.Permissions.SecurityAction.Demand, Window:=System.Security.Permissions.UIPermissionWindow.AllWindows)>
	Protected Overrides Function ProcessDialogKey(ByVal keyData As Keys) As Boolean
		' When a button has focus, Enter goes to the base handling, so the button is still clicked
		' instead of focus moving on.
		If TypeOf Me.ActiveControl Is Button Then
			Return MyBase.ProcessDialogKey(keyData)
		ElseIf (keyData And Keys.KeyCode) = Keys.Return AndAlso (keyData And (Keys.Control Or Keys.Alt)) = Keys.None Then
			' Enter without Ctrl or Alt moves focus like Tab. With Shift held, ProcessTabKey gets
			' False and focus moves backwards.
			Me.ProcessTabKey(Not ((keyData And Keys.Shift) = Keys.Shift))
			Return True
		Else
			Return MyBase.ProcessDialogKey(keyData)
		End If
	End Function


	'==============================================================================
	'処 理 名：OK_Button_Click
	'機能概要：OKクリック処理
	'戻り
	'　　　値：なし
	'備　　考：
	'==============================================================================
	Private Sub OK_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles buttonOK.Click

		' A new context is built on every OK, so any member not assigned below keeps its default
		' instead of the previous setting's value.
		Dim fieldData As BasConst.PC_PRINTIMAGE_CONTEXT = New BasConst.PC_PRINTIMAGE_CONTEXT	'印字イメージワーク

		' 現在のレコードの選択項目に選択したフィールド番号とタイトルを設定する ---------
		Dim lstDFld As ListView = New ListView()
		Dim lstDFldNumber As Integer = 0	'フィールド番号
		Dim lstDFldText As String = ""		'タイトル
		Dim lstDFldLen As Integer = 0		'桁数
		Dim lstDFldType As Integer = 0		'タイプ
		Dim lstDFldCustom As Integer = 0		'カスタムクラス

		' In mode 0 the active tab picks the list and the data-type code (1 basic, 2 multi-line, 3
		' shipper). Any nonzero mode uses listNumber with code 5.
		If customClass = 0 Then
			'[20130502] 添字設定から単票印刷到達の最後の要素数を指定
			' 荷主項目は６行まで設定可能なため以下の場合分けに荷主情報を加えた
			Select Case tabList.SelectedTab.Name
				Case "tabPage1" '基本項目
					fieldData.sLinesCountE = 0
					lstDFld = listKihon
					lstDFldCustom = 1
				Case "tabPage2" '複行
					'[20131121] 添字設定で複行を入力できるようにした際に行数を10行超えた数字が入っていると文字化けする
					Dim myForm As dSFieldChangeLine = New dSFieldChangeLine()
					myForm.Tag = Me.Text                 'フォーム名の設定を依頼先へ渡す
					' Cancelling the line dialog leaves this form open and PD_PRINTIMAGE_SET
					' untouched.
					If DialogResult.Cancel = myForm.ShowDialog() Then Return

					' The line count is read from PD_PRINTIMAGE_SET after the line dialog returns,
					' and later becomes the bracket suffix on the title.
					fieldData.sLinesCountE = PD_PRINTIMAGE_SET.sLinesCountE
					lstDFld = listLine
					lstDFldCustom = 2
				Case "tabPage3" '荷主項目
					fieldData.sLinesCountE = 0
					lstDFld = listDA
					lstDFldCustom = 3
			End Select
		Else
			fieldData.sLinesCountE = 0
			lstDFld = listNumber
			lstDFldCustom = 5
		End If

		' With no row selected, the dialog closes as Cancel and nothing is written to
		' PD_PRINTIMAGE_SET.
		If lstDFld.SelectedItems.Count = 0 Then
			Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
			Me.Close()
			Return
		End If

		Dim lst As ListView = lstDFld
		Select Case customClass
			Case 1
				' Column 0 holds the sequence number. For example, a selected "5" gives field
				' number 305 and title "D連番5".
				lstDFldNumber = CInt(lst.Items.Item(lst.SelectedItems.Item(0).Index).SubItems(0).Text) + 300
				lstDFldText = "D連番" + lst.Items.Item(lst.SelectedItems.Item(0).Index).SubItems(0).Text
			Case 2
				lstDFldNumber = CInt(lst.Items.Item(lst.SelectedItems.Item(0).Index).SubItems(0).Text) + 400
				lstDFldText = "S連番" + lst.Items.Item(lst.SelectedItems.Item(0).Index).SubItems(0).Text
			Case Else
				' The work-sequence row shows the mask row count plus one in column 0, but it is
				' always stored as field number 999.
				If lst.Items.Item(lst.SelectedItems.Item(0).Index).SubItems(1).Text = "作業連番" Then
					lstDFldNumber = 999
					lstDFldText = lst.Items.Item(lst.SelectedItems.Item(0).Index).SubItems(1).Text
				Else
					lstDFldNumber = CInt(lst.Items.Item(lst.SelectedItems.Item(0).Index).SubItems(0).Text)
					lstDFldText = lst.Items.Item(lst.SelectedItems.Item(0).Index).SubItems(1).Text
				End If
		End Select

		' Column 2 must hold an integer digit count, or CInt throws.
		lstDFldLen = CInt(lst.Items.Item(lst.SelectedItems.Item(0).Index).SubItems(2).Text)

		' The type column text maps to a code that is stored in sALIGNMENT: string 0, number 1,
		' date 2, memo image 4 (full-width or half-width spelling), and anything else 0.
		Select Case lst.Items.Item(lst.SelectedItems.Item(0).Index).SubItems(3).Text
			Case "文字列"
				lstDFldType = 0
			Case "数値"
				lstDFldType = 1
			Case "日付"
				lstDFldType = 2
			Case "メモ画像", "ﾒﾓ画像"
				lstDFldType = 4
				fieldData.sIMAGEFILE = lst.Items.Item(lst.SelectedItems.Item(0).Index).SubItems(3).Text
			Case Else
				lstDFldType = 0
		End Select

		fieldData.sDATATYPE = lstDFldCustom
		fieldData.sFILDSNO = lstDFldNumber
		' Multi-line fields carry their line count in the title. For example, a title "品名" with
		' count 3 becomes "品名[3]".
		If fieldData.sLinesCountE = 0 Then
			fieldData.sTEXT = lstDFldText
		Else
			fieldData.sTEXT = lstDFldText + "[" + CStr(fieldData.sLinesCountE) + "]"
		End If
		fieldData.sLENG = lstDFldLen
		fieldData.sALIGNMENT = lstDFldType

		' Replaces the shared setting as a whole; the caller reads the result from there after
		' DialogResult OK.
		PD_PRINTIMAGE_SET = fieldData
		' ----------------------------------------------------------------------------------

		Me.DialogResult = System.Windows.Forms.DialogResult.OK
		Me.Close()

	End Sub


	'==============================================================================
	'処 理 名：Cancel_Button_Click
	'機能概要：キャンセルボタン押下処理
	'戻り
	'　　　値：なし
	'備　　考：
	'==============================================================================
	Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonCancel.Click
        ' Closes without touching PD_PRINTIMAGE_SET.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub dSFieldChange_Load(sender As Object, e As EventArgs) Handles Me.Load

        Dim intDigit As Integer
        Dim strText As String

        ' キー設定
        KeyPreview = True

		' ＸＭＬよりタイトルテキストの取得
		Me.Text = PF_GETXMLSTRING(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Form", "Text")

		'[20150525] フォント変更対応
		Me.Font = PD_FONT_POPUP

		' ＸＭＬよりコントロールの設定
		Try
			'[20150519]フォント変更対応
			If Not BasForm.PF_FORMCONTROLSET(PD_SYSTEM_SETTING.sDspMessageXML, Me.Name, Me, ToolTip1) Then
				' A false result from the control setup shows an XML error message. Any exception
				' thrown during setup is caught and ignored, so loading continues.
				PF_XMLMSGBOX(PD_SYSTEM_SETTING.sErrMessageXML, "ErrMessage",
							 "MsgBox" + PF_XMLSTRING_INDEX("FormControlSetErr"))
			End If
		Catch ep As Exception

		End Try

		' データ取得
		strText = ""
		Dim lst As ListView = Nothing
		Dim lstName As String = Nothing

		' Iterates over the four lists in a fixed order so each can take its column headers from
		' the XML entry named after it.
		For lstLoop As Integer = 0 To 3

            Select Case lstLoop
                Case 0
                    lst = listKihon
                    lstName = "listKihon"
                Case 1
                    lst = listLine
                    lstName = "listLine"
                Case 2
                    lst = listDA
                    lstName = "listDA"
                Case 3
                    lst = listNumber
                    lstName = "listNumber"
            End Select

			Dim xmlNodeList As Xml.XmlNodeList
			xmlNodeList = PF_GETXMLSELECTNODELIST(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name,
												  "ListView" & PF_XMLSTRING_INDEX(lstName), "Field")

			' Each Field node sets one column, in order. strText and intDigit are not reset
			' between nodes, so a node lacking Text or Digit reuses the previous node's value.
			If xmlNodeList.Count > 0 Then
				For columnLoop As Integer = 0 To xmlNodeList.Count - 1
					For subColumnLoop As Integer = 0 To xmlNodeList(columnLoop).ChildNodes.Count - 1
						Dim xmlNd As Xml.XmlNode = xmlNodeList(columnLoop)
						Select Case xmlNd.ChildNodes(subColumnLoop).Name
							Case "Text"
								strText = xmlNd.ChildNodes(subColumnLoop).InnerText
							Case "Digit"
								intDigit = CInt(xmlNd.ChildNodes(subColumnLoop).InnerText)
						End Select
					Next
					lst.Columns(columnLoop).Text = strText
					' A Digit of 0 hides the column by giving it zero width.
					If intDigit = 0 Then
						lst.Columns(columnLoop).Width = 0
					End If
				Next
			End If
		Next

		' リストアイテム作成
		Dim strNumber As String = Nothing, strFldName As String = Nothing, strDigit As String = Nothing,
			strType As String = Nothing, strDisp As String = Nothing
		Dim count As Integer = 0

		Dim liItem As ListViewItem = New ListViewItem()
		Dim dtAdapter As OleDb.OleDbDataAdapter = New OleDb.OleDbDataAdapter()
		Dim dt As DataTable = New DataTable()

		Select Case customClass
			Case 1 'D連番の場合
				' Only the tab holding listNumber is left.
				tabList.Controls.Remove(tabPage1)
				tabList.Controls.Remove(tabPage2)
				tabList.Controls.Remove(tabPage3)

				' データ取得
				PD_SQLWORK = "SELECT * FROM SMDtCnt ORDER BY DtNo"
				dtAdapter = New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
				dt = New DataTable()
				dtAdapter.Fill(dt)

				' リスト作成
				If dt.Rows.Count > 0 Then
					' The list is cleared only when rows were found; an empty table leaves
					' listNumber as designed.
					listNumber.Items.Clear()
					For rowCnt As Integer = 0 To dt.Rows.Count - 1
						liItem = New ListViewItem()

						With liItem
							.Text = dt.Rows(rowCnt).Item("DtNo").ToString()
							.SubItems.Add("データ別連番" + dt.Rows(rowCnt).Item("DtNo").ToString())
							.SubItems.Add("6")
							.SubItems.Add("数値")
							.SubItems.Add("True")
						End With

						listNumber.Items.Add(liItem)
					Next
				End If
				dtAdapter.Dispose()

				'[20140526] 単票印刷のタイトル取得先を後発のSQL結果ではない為にキャッシュへ切り替えた
				With PD_PRINTIMAGE_SET
					' Shows the current choice without the 300 offset. For example, sFILDSNO 302
					' displays "2:データ別連番2".
					textCurrent.Text = CStr(.sFILDSNO - 300) + ":データ別連番" + CStr(.sFILDSNO - 300)
				End With
			Case 2 'システム連番の場合
				tabList.Controls.Remove(tabPage1)
				tabList.Controls.Remove(tabPage2)
				tabList.Controls.Remove(tabPage3)

				' データ取得
				PD_SQLWORK = "SELECT * FROM SHFdCnt ORDER BY FdNo"
				dtAdapter = New OleDb.OleDbDataAdapter(PD_SQLWORK, PDCONNECTION_HOJYO)
				dt = New DataTable()
				dtAdapter.Fill(dt)

				' リスト作成
				If dt.Rows.Count > 0 Then
					listNumber.Items.Clear()
					For rowCnt As Integer = 0 To dt.Rows.Count - 1
						liItem = New ListViewItem()

						With liItem
							.Text = dt.Rows(rowCnt).Item("FdNo").ToString()
							.SubItems.Add("システム別連番" + dt.Rows(rowCnt).Item("FdNo").ToString())
							.SubItems.Add("6")
							.SubItems.Add("数値")
							.SubItems.Add("True")
						End With

						listNumber.Items.Add(liItem)
					Next
				End If
				dtAdapter.Dispose()

				'[20140526] 単票印刷のタイトル取得先を後発のSQL結果ではない為にキャッシュへ切り替えた
				With PD_PRINTIMAGE_SET
					' Same as the D case but with a 400 offset. For example, 401 displays
					' "1:システム別連番1".
					textCurrent.Text = CStr(.sFILDSNO - 400) + ":システム別連番" + CStr(.sFILDSNO - 400)
				End With
			Case Else
				' Mode 0 and any other value hide the sequence tab and use the three field tabs.
				tabList.Controls.Remove(TabPage4)

				'初期データ作成
				With liItem
					' Both listKihon and listDA start with a fixed row numbered 0.
					.Text = "0"
					.SubItems.Add("登録番号")
					.SubItems.Add("6")
					.SubItems.Add("数値")
					.SubItems.Add("True")
				End With
				listKihon.Items.Clear()
				listKihon.Items.Add(liItem)

				liItem = New ListViewItem()
				With liItem
					.Text = "0"
					.SubItems.Add("登録番号")
					.SubItems.Add("6")
					.SubItems.Add("数値")
					.SubItems.Add("True")
				End With
				listDA.Items.Clear()
				listDA.Items.Add(liItem)

				'基本と荷主項目
				PD_SQLWORK = "SELECT * FROM SMMask Where F_Dnp = False ORDER BY F_NO"
				dtAdapter = New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
				dt = New DataTable()
				dtAdapter.Fill(dt)

				With dt
					For rowCnt As Integer = 0 To .Rows.Count - 1
						strNumber = .Rows(rowCnt).Item("F_No").ToString()
						strFldName = .Rows(rowCnt).Item("F_Name").ToString()
						strDigit = .Rows(rowCnt).Item("F_Leng").ToString()
						strType = .Rows(rowCnt).Item("F_Type").ToString()
						strDisp = .Rows(rowCnt).Item("F_Section").ToString()

						liItem = New ListViewItem()
						With liItem
							.Text = strNumber
							.SubItems.Add(strFldName)
							.SubItems.Add(strDigit)
							.SubItems.Add(strType)
						End With
						listKihon.Items.Add(liItem)

						' F_Section is compared as text, so only a value whose ToString is exactly
						' "True" qualifies.
						If strDisp = "True" Then
							liItem = New ListViewItem()
							With liItem
								.Text = strNumber
								.SubItems.Add(strFldName)
								.SubItems.Add(strDigit)
								.SubItems.Add(strType)
							End With
							listDA.Items.Add(liItem)
						End If
					Next
				End With

				dt.Dispose()
				dtAdapter.Dispose()

				' 複行項目
				PD_SQLWORK = "SELECT * FROM SMMask Where F_Dnp = True ORDER BY F_NO"
				dtAdapter = New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
				dt = New DataTable()

				Debug.Print(PD_SQLWORK)
				dtAdapter.Fill(dt)

				' When sLinesCheck is off, the multi-line query still runs, but its rows are
				' discarded and the tab is removed.
				If PD_SYSTEM_SETTING.sLinesCheck = True Then
					With dt
						For rowCnt As Integer = 0 To .Rows.Count - 1
							strNumber = .Rows(rowCnt).Item("F_No").ToString()
							strFldName = .Rows(rowCnt).Item("F_Name").ToString()
							strDigit = .Rows(rowCnt).Item("F_Leng").ToString()
							strType = .Rows(rowCnt).Item("F_Type").ToString()

							liItem = New ListViewItem()
							With liItem
								.Text = strNumber
								.SubItems.Add(strFldName)
								.SubItems.Add(strDigit)
								.SubItems.Add(strType)
							End With

							listLine.Items.Add(liItem)
						Next
					End With
				Else
					tabList.Controls.Remove(tabPage2)
				End If

				dt.Dispose()
				dtAdapter.Dispose()

				' The work-sequence row is numbered one past the row count of
				' PD_DATATABLE_MASKALL. OK ignores this number and stores 999.
				strNumber = (PD_DATATABLE_MASKALL.Rows.Count + 1).ToString()

				liItem = New ListViewItem()
				With liItem
					.Text = strNumber
					.SubItems.Add("作業連番")
					.SubItems.Add("6")
					.SubItems.Add("数値")
					.SubItems.Add("True")
				End With
				listKihon.Items.Add(liItem)

				'[20140526] 単票印刷のタイトル取得先を後発のSQL結果ではない為にキャッシュへ切り替えた
				With PD_PRINTIMAGE_SET
					' In field mode the current choice is shown as the stored number and title,
					' e.g. "12:品名".
					textCurrent.Text = CStr(.sFILDSNO) + ":" + .sTEXT
				End With
		End Select

		' Widens the client area to whichever reaches further right, the hint label or the tab
		' control, plus a 10-pixel margin.
		Dim MaxRight As Integer = labelHint.Right
		If tabList.Right > MaxRight Then
			MaxRight = tabList.Right
		End If
		ClientSize = New Size(MaxRight + 10, ClientSize.Height)
	End Sub

End Class
