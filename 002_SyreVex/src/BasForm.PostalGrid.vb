' Fills data grid cells from a postal dictionary table YBNO_ALL, using the module's shared OLE DB
' command, adapter and table. With setSyori starting "2" it finds a postal code for an address;
' otherwise it finds an address for a postal code. In the second mode, one match, or the row the
' user picks in dRPostalAddressSelect when several match, is written to column F plus the
' three-digit setID. Street and company-name parts can also spread over extra columns listed in
' opStr. The result is True only when a match stays unresolved.
Imports System.Data.OleDb
Imports Microsoft.VisualBasic.FileIO

Partial Module BasForm


	''' <summary>郵便番号から住所補正(郵便番号辞書検索)</summary>
	''' <param name="setGrid">ﾃﾞｰﾀｸﾞﾘｯﾄﾞビュｰコントロール</param>
	''' <param name="getStr">データ文字列</param>
	''' <param name="setID">住所(住所補正時は郵便番号)をセットするグリッド項目</param>
	''' <param name="setSyori">住所補正処理(0:住所合体　1:番地のみ＋方書　2(住所補正時))</param>
	''' <param name="opStr">追加する住所項目の項目番号(3桁ずつ)</param>
	''' <returns>True:該当が複数あり確定できなかった場合　False:それ以外</returns>
	''' <remarks>郵便番号から住所をデータグリッドに補完する関数</remarks>
	Public Function PF_POSTALSUPPOTGRID(ByRef setGrid As CS_DATAGRIDVIEW, ByVal getStr As String, ByVal setID As Integer, ByVal setSyori As String, Optional ByVal opStr As String = "") As Boolean

		' True only when several dictionary rows match and none is settled; every other outcome,
		' caught errors included, returns False.
		Dim PL_RET As Boolean = False			'戻り値
		Dim PL_MSG As basXML.PD_XML_MSGBOX_TYPE = Nothing
		Dim wyID As String = ""
		Dim wADR1 As String = ""				'県名
		Dim wADR2 As String = ""				'市区郡
		Dim wADR3 As String = ""				'町名
		Dim wADR4 As String = ""				'番地
		'----------オプション変数---------
		Dim wSyaName As String = ""				'社名
		Dim wOption As String = ""				'住所マスター設定マスク文字列
		'---------------------------------
		Dim wStr As String = ""					'住所指定文字列

		Dim wFilter As String = ""
		Dim wRec As Integer = 0					'グリッドの現在行インデックス
		Dim wCol As Integer = 0					'グリッドの現在列インデックス

		' The postal-code branch writes back to this row and cell, while the reverse branch writes
		' to PD_SYORI.sCurrentRow instead.
		wRec = setGrid.CurrentRow.Index			'グリッドの現在行を取得
		wCol = setGrid.CurrentCell.ColumnIndex	'グリッドの現在列を取得

		' Fill adds rows to whatever the table already holds, so a fresh table per call keeps the
		' row counts tested below limited to this lookup.
		PDADAPTER_POST = New OleDbDataAdapter(PDCOMMAND_POST)
		PD_DATATABLE_POST = New DataTable

		' Only the first character of setSyori picks the mode: "2" means address to postal code,
		' anything else means postal code to address.
		If "2" = setSyori.Substring(0, 1) Then
			'***** 住所指定文字列 *****
			wStr = getStr

			If wStr = "" Then Return False
			'都道府県名を取得
			Select Case Left(wStr, 3)
				Case "愛知県", "愛媛県", "茨城県", "岡山県", "沖縄県", "岩手県", "岐阜県", "宮崎県", "宮城県", _
					"京都府", "熊本県", "群馬県", "広島県", "香川県", "高知県", "佐賀県", "埼玉県", "三重県", _
					"山形県", "山口県", "山梨県", "滋賀県", "秋田県", "新潟県", "青森県", "静岡県", "石川県", _
					"千葉県", "大阪府", "大分県", "長崎県", "長野県", "鳥取県", "島根県", "東京都", "徳島県", _
					"栃木県", "奈良県", "富山県", "福井県", "福岡県", "福島県", "兵庫県", "北海道"
					wADR1 = wStr.Substring(0, 3)
				Case Else
					Select Case Left(wStr, 4)
						Case "和歌山県", "神奈川県", "鹿児島県"
							wADR1 = wStr.Substring(0, 4)
						Case Else
							wADR1 = Nothing
					End Select
			End Select

			' Comparing a string with Nothing treats Nothing as empty, so this holds only when a
			' prefecture was recognised. The prefecture is then cut off, e.g. "東京都港区芝" becomes
			' "港区芝".
			If Nothing <> wADR1 Then
				If wStr.Length > wADR1.Length Then
					wStr = wStr.Substring(wADR1.Length)
				End If
				' With sYBDICNEW set, rows carrying a company name are left out of the search.
				If PD_SYSTEM_SETTING.sYBDICNEW = True Then
					wFilter = "SELECT * FROM YBNO_ALL WHERE SYANM Is Null And ADR1 = '" & wADR1 & "' AND Fadr = '"
				Else
					wFilter = "SELECT * FROM YBNO_ALL WHERE ADR1 = '" & wADR1 & "' AND Fadr = '"
				End If
			Else
				If PD_SYSTEM_SETTING.sYBDICNEW = True Then
					wFilter = "SELECT * FROM YBNO_ALL WHERE SYANM Is Null And Fadr = '"
				Else
					wFilter = "SELECT * FROM YBNO_ALL WHERE Fadr = '"

				End If
			End If

			Try
				' Longest-prefix search: for "港区芝公園" it queries "港区芝公園", then "港区芝公", then "港区芝",
				' and so on. It stops at the first prefix that returns any rows; if none match,
				' the grid is untouched and False is returned.
				IEnd_i = wStr.Length
				For I = IEnd_i To 1 Step -1
					' Single quotes are doubled so the address stays inside the SQL literal.
					PDCOMMAND_POST.CommandText = wFilter & wStr.Substring(0, I).Replace("'", "''") & "'"
					PDADAPTER_POST.Fill(PD_DATATABLE_POST)
					If 0 < PD_DATATABLE_POST.Rows.Count Then
						' One hit writes YBNO split after its third character, e.g. "1050011"
						' becomes "105-0011".
						If 1 = PD_DATATABLE_POST.Rows.Count Then

							'***** 郵便番号をセット *****
							'グリッドに郵便番号をセット
							setGrid.Rows(PD_SYORI.sCurrentRow).Cells("F" & setID.ToString("000")).Value = PD_DATATABLE_POST.Rows(0).Item("YBNO").ToString.Substring(0, 3) & "-" & PD_DATATABLE_POST.Rows(0).Item("YBNO").ToString.Substring(3)
							PL_RET = False
							Exit For
						Else
							' Several rows for the same prefix cannot be settled, so nothing is
							' written and True is returned.
							PL_RET = True
							Exit For
						End If
					End If
				Next I
			Catch ex As Exception
				' The message text comes from the error-message XML, with the exception
				' description appended; the function then returns the current PL_RET.
				PL_MSG = basXML.PF_GETXMLMSGBOX(PD_SYSTEM_SETTING.sErrMessageXML, "ErrMessage", "MsgBox" & basXML.PF_XMLSTRING_INDEX("PostalSupportErrAddress"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
				MsgBox(PL_MSG.sMSGTEXT + Err.Description, CType(PL_MSG.sMSGSTYLE, MsgBoxStyle), PL_MSG.sMSGTITLE)
			End Try
		Else
			'***** 郵便番号文字列 *****
			wStr = getStr
			' Comparing with Nothing also catches an empty string, so both return False without
			' touching the grid.
			If wStr = Nothing Then Return False

			' Removing hyphens makes "105-0011" and "1050011" query the same key. The cleaned code
			' is then written back to the current cell with a hyphen after the third character.
			wStr = wStr.Replace("-", "")

			Try
			If wStr <> Nothing Then
				' This is inside the Try. Input with fewer than three characters left after
				' hyphen removal throws here.
				setGrid.Rows(wRec).Cells(wCol).Value = wStr.Substring(0, 3) + "-" + wStr.Substring(3)
			End If
				'***** 郵便辞書引き／住所項目取得 *****
				PD_SQLWORK = "SELECT * FROM YBNO_ALL WHERE YBNO='" & wStr.Replace("'", "''") & "'"
				PDCOMMAND_POST.CommandText = PD_SQLWORK
				PDADAPTER_POST.Fill(PD_DATATABLE_POST)

				' No match leaves the address alone, one match fills it directly, and several make
				' the user choose.
				Select Case PD_DATATABLE_POST.Rows.Count
					Case 0										'***** 該当データなし *****
						PD_DATATABLE_POST.Dispose()
						PL_RET = False
					Case 1										'***** 該当データあり *****
						wADR1 = PD_DATATABLE_POST.Rows(0)("ADR1").ToString
						wADR2 = PD_DATATABLE_POST.Rows(0)("ADR2").ToString
						wADR3 = PD_DATATABLE_POST.Rows(0)("ADR3").ToString
						' ADR4 and SYANM are used only when the SYANM column exists and is
						' non-empty, so plain area rows never fill the extra columns.
						If True = PF_DATATABLE_FIELDCHECK("SYANM", PD_DATATABLE_POST) Then
							If "" = PD_DATATABLE_POST.Rows(0)("SYANM").ToString Then
								wADR4 = ""
								wSyaName = ""
							Else
								wADR4 = PD_DATATABLE_POST.Rows(0)("ADR4").ToString
								wSyaName = PD_DATATABLE_POST.Rows(0)("SYANM").ToString
							End If
						Else
							wADR4 = ""
							wSyaName = ""
						End If

						PD_SYSTEM_SETTING.sYbAdCk = wADR2 + wADR3

						'27.04.09 番地ﾁｪｯｸの追加
						With setGrid
							' Reading the target cell first keeps an address the user already
							' typed from being overwritten.
							wStr = setGrid.Rows(.CurrentRow.Index).Cells("F" & setID.ToString("000")).Value.ToString
						End With

						' Mode "0" checks whether the cell contains prefecture+city+town, and
						' other modes check city+town only. On a hit the function returns False
						' and writes nothing.
						If "" <> wStr Then
							'グリッドの項目に入力されているデータに郵便番号のキーワードが含まれているかをチェックする
							If "0" = setSyori.Substring(0, 1) Then
								If 0 <= wStr.IndexOf(wADR1 + wADR2 + wADR3) Then
									'郵便番号のキーワードが既に入力されている場合終了
									PL_RET = False
									Exit Function
								End If
							Else
								If 0 <= wStr.IndexOf(wADR2 + wADR3) Then
									'郵便番号のキーワードが既に入力されている場合終了
									PL_RET = False
									Exit Function
								End If
							End If
						End If

						' Mode "1" stores city and town only; every other mode prefixes the
						' prefecture.
						Select Case setSyori.Substring(0, 1)
							Case "1"
								'***** 番地と建物名称をセットする場合 *****
								'変換された住所をグリッドにセット（番地と建物名称のみ）
								setGrid.Rows(wRec).Cells("F" & setID.ToString("000")).Value = wADR2 + wADR3

							Case Else
								'***** 都道府県から建物名称をセットする場合 *****
								'変換された住所をグリッドにセット（都道府県から建物名称）
								setGrid.Rows(wRec).Cells("F" & setID.ToString("000")).Value = wADR1 + wADR2 + wADR3

						End Select
						If "" <> wSyaName Then
							If "" <> opStr Then
								Dim wLeng As Integer = 0
								Dim wNo As Integer = 0
								With setGrid
									'***** 追加する住所項目設定 *****
									IEnd_i = CInt(opStr.Length / 3) - 1
									IEnd_ii = PD_DATATABLE_MASKALL.Rows.Count - 1

									For I = 0 To IEnd_i
										wLeng = 0
										wNo = CInt(opStr.Substring(0 + (I * 3), 3))
										If 0 <> wNo Then
											' Column width comes from PD_DATATABLE_MASKALL by
											' matching F_No, and the last matching row wins. A
											' width of 0 or no match leaves that column untouched.
											For II = 0 To IEnd_ii
												If wNo = DirectCast(PD_DATATABLE_MASKALL.Rows(II).Item("F_No"), Integer) Then
													wLeng = DirectCast(PD_DATATABLE_MASKALL.Rows(II).Item("F_Leng"), Short)
												End If
											Next II

											If 0 <> wLeng Then
												' Slot 0 gets ADR4 cut to its width. Slot 1 gets the
												' start of the company name, which is then replaced
												' by PF_STRINGMID from position wLeng+1, so slot 2
												' gets the rest. For example, with width 20 in slot
												' 1, slot 2 gets the text from the 21st character
												' on. Groups after the third are ignored.
												Select Case I

													Case 0
														.Rows(wRec).Cells("F" & opStr.Substring(0 + (I * 3), 3)).Value = PF_STRINGMID(wADR4, 1, wLeng)

													Case 1
														.Rows(wRec).Cells("F" & opStr.Substring(0 + (I * 3), 3)).Value = PF_STRINGMID(wSyaName, 1, wLeng)
														wSyaName = PF_STRINGMID(wSyaName, wLeng + 1, 255)

													Case 2
														.Rows(wRec).Cells("F" & opStr.Substring(0 + (I * 3), 3)).Value = wSyaName

												End Select
											End If
										End If
									Next I
								End With
							End If
						End If
						PL_RET = False
						Exit Select
					Case Else									'***** 該当データ複数あり *****
						' The dialog shows a copy of the table, and the chosen index is applied to
						' the original, which relies on the copy keeping the same row order.
						Using frmPostalSelect As New dRPostalAddressSelect
						frmPostalSelect.CS_TBL = PD_DATATABLE_POST.Copy
						frmPostalSelect.StartPosition = FormStartPosition.CenterParent
						frmPostalSelect.CS_OPT = ""

						' Only Yes applies the chosen row, with the same steps as the single-match
						' case. Any other close leaves the grid as it is and returns True.
						If Windows.Forms.DialogResult.Yes = frmPostalSelect.ShowDialog Then
							Dim PI_INDEX As Integer
							PI_INDEX = frmPostalSelect.CS_SELECT_ROWINDEX
							'***** ★住所を結合 *****
							wADR1 = PD_DATATABLE_POST.Rows(PI_INDEX)("ADR1").ToString
							wADR2 = PD_DATATABLE_POST.Rows(PI_INDEX)("ADR2").ToString
							wADR3 = PD_DATATABLE_POST.Rows(PI_INDEX)("ADR3").ToString
							If True = PF_DATATABLE_FIELDCHECK("SYANM", PD_DATATABLE_POST) Then
								If "" = PD_DATATABLE_POST.Rows(PI_INDEX)("SYANM").ToString Then
									wADR4 = ""
									wSyaName = ""
								Else
									wADR4 = PD_DATATABLE_POST.Rows(PI_INDEX)("ADR4").ToString
									wSyaName = PD_DATATABLE_POST.Rows(PI_INDEX)("SYANM").ToString
								End If
							Else
								wADR4 = ""
								wSyaName = ""
							End If

							PD_SYSTEM_SETTING.sYbAdCk = wADR2 + wADR3

							PD_SYSTEM_SETTING.sYbAdCk = wADR2 + wADR3

							'27.04.09 番地ﾁｪｯｸの追加
							With setGrid
								wStr = setGrid.Rows(.CurrentRow.Index).Cells("F" & setID.ToString("000")).Value.ToString
							End With

							If "" <> wStr Then
								'グリッドの項目に入力されているデータに郵便番号のキーワードが含まれているかをチェックする
								If "0" = setSyori.Substring(0, 1) Then
									If 0 <= wStr.IndexOf(wADR1 + wADR2 + wADR3) Then
										'郵便番号のキーワードが既に入力されている場合終了
										PL_RET = False
										Exit Function
									End If
								Else
									If 0 <= wStr.IndexOf(wADR2 + wADR3) Then
										'郵便番号のキーワードが既に入力されている場合終了
										PL_RET = False
										Exit Function
									End If
								End If
							End If

							Select Case setSyori.Substring(0, 1)
								Case "1"
									'***** 番地と建物名称をセットする場合 *****
									'変換された住所をグリッドにセット（番地と建物名称のみ）
									setGrid.Rows(wRec).Cells("F" & setID.ToString("000")).Value = wADR2 + wADR3

								Case Else
									'***** 都道府県から建物名称をセットする場合 *****
									'変換された住所をグリッドにセット（都道府県から建物名称のみ）
									setGrid.Rows(wRec).Cells("F" & setID.ToString("000")).Value = wADR1 + wADR2 + wADR3

							End Select
							If "" <> wSyaName Then
								If "" <> opStr Then
									Dim wLeng As Integer = 0
									Dim wNo As Integer = 0
									With setGrid
										'***** 追加する住所項目設定 *****
										IEnd_i = CInt(opStr.Length / 3) - 1
										IEnd_ii = PD_DATATABLE_MASKALL.Rows.Count - 1
										For I = 0 To IEnd_i

											wLeng = 0
											wNo = CInt(opStr.Substring(0 + (I * 3), 3))
											If 0 <> wNo Then
												For II = 0 To IEnd_ii
													If wNo = DirectCast(PD_DATATABLE_MASKALL.Rows(II).Item("F_No"), Integer) Then
														wLeng = DirectCast(PD_DATATABLE_MASKALL.Rows(II).Item("F_Leng"), Short)
													End If
												Next II

												If 0 <> wLeng Then
													Select Case I

														Case 0
															.Rows(wRec).Cells("F" & opStr.Substring(0 + (I * 3), 3)).Value = PF_STRINGMID(wADR4, 1, wLeng)

														Case 1
															.Rows(wRec).Cells("F" & opStr.Substring(0 + (I * 3), 3)).Value = PF_STRINGMID(wSyaName, 1, wLeng)
															wSyaName = PF_STRINGMID(wSyaName, wLeng + 1, 255)

														Case 2
															.Rows(wRec).Cells("F" & opStr.Substring(0 + (I * 3), 3)).Value = wSyaName

													End Select
												End If
											End If
										Next I
									End With
								End If
							End If

							PL_RET = False
						Else
							PL_RET = True
						End If
						End Using
				End Select
			Catch ex As Exception
				' The postal-code branch shows a different message key from the address branch, so
				' the two failures can be told apart.
				PL_MSG = basXML.PF_GETXMLMSGBOX(PD_SYSTEM_SETTING.sErrMessageXML, "ErrMessage", "MsgBox" & basXML.PF_XMLSTRING_INDEX("PostalSupportErrCode"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
				MsgBox(PL_MSG.sMSGTEXT + Err.Description, CType(PL_MSG.sMSGSTYLE, MsgBoxStyle), PL_MSG.sMSGTITLE)
			End Try
		End If
		Return PL_RET
	End Function

End Module
