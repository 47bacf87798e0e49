' Saves the report-selection screen's state and keeps a shared connection counter, and fills in
' default values for slip header and detail rows from the mask definition tables.
' PS_SECTIONDATASAVE copies each work table from the _work.mdb into a matching Save_ table over
' PD_connection_DATA and writes the FRSelectBox conditions into Save_UserCondition. It then sets
' PD_SYORI.sMenuRet to "MM0101" on every path except when the user declines the work-data prompt.
' PS_CONNECTION_COUNT keeps CONNECT_COUNT in row 0 of PD_DATATABLE_SYSTEM in step with SSSetting.
' PS_DATADEFAULT evaluates F_Def expressions as SQL through PF_EXECUTESCALAR, while PS_LINEDEFAULT
' works out date offsets in .NET or hands the expression to basKeisan.PF_ORIGINALKANSU.
Option Explicit On
Imports System.Data.OleDb
Partial Module BasForm

	''' <summary>
	''' Acts only when the previous menu is MS0201, and branches on PD_DATATABLE_DATA: a PrintNo
	''' column leads to the save-selection prompt, otherwise rows lead to the work-data prompt, and
	''' an empty or missing table just sets the return menu.
	''' </summary>
	Public Sub PS_SECTIONDATASAVE()
		If PD_SYORI.sPreviousMenu = "MS0201" Then '選択帳票
			If PD_DATATABLE_DATA Is Nothing = False Then
				' The PrintNo column check wins over the row count, so the ElseIf below is reached
				' only when that column is absent.
				If PD_DATATABLE_DATA.Columns.Contains("PrintNo") = True Then
					'帳票データなし
					If MsgBoxResult.Yes = PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "FRSelectBox", "Function" & PF_XMLSTRING_INDEX("Select"), "Item" & PF_XMLSTRING_INDEX("Close"), "MsgBox" & PF_XMLSTRING_INDEX("SectionData")) Then
						'帳票情報の保存

						'■条件テーブルの内容を保存　UserConditionテーブルは使用されている可能性が有り、同じテーブルを書き込むと、
						'　エラーになるので、別テーブル（Save_UserCondition）に書き込み
						Dim blnDWData As Boolean = False
						Dim blnDWDataLines As Boolean = False
						Dim blnMailData As Boolean = False
						Dim blnMailDataSort As Boolean = False
						Dim blnMailTotal As Boolean = False
						Dim blnMailTotalSort As Boolean = False
						Dim blnSectionSet As Boolean = False
						Dim blnWSELECTSTRING As Boolean = False
						Dim blnUserCondition As Boolean = False
						' Each flag follows its table name and is read below to decide whether a
						' Drop must run first, because Jet's SELECT INTO fails when the target
						' table already exists.
						PF_TABLEEXISTSFOR(0, "Save_DWData", blnDWData, "Save_DWDataLines", blnDWDataLines, "Save_MailData", blnMailData, "Save_MailDataSort", blnMailDataSort, "Save_MailTotal", blnMailTotal, "Save_MailTotalSort", blnMailTotalSort, "Save_SectionSet", blnSectionSet, "Save_WSELECTSTRING", blnWSELECTSTRING, "Save_UserCondition", blnUserCondition)
						'帳票テーブルの内容を保存
						Dim blnDWDataLine As Boolean = False
						Dim blnDWDataLine2 As Boolean = False
						' Only the second flag is read afterwards; it decides whether DWDataLines
						' is copied at all.
						PF_TABLEEXISTSFOR(1, "DWDataLines", blnDWDataLine, "DWDataLines", blnDWDataLine2)

						If PD_connection_DATA.State = ConnectionState.Closed Then PD_connection_DATA.Open()

						If blnDWData = True Then
							PD_command_DATA.CommandText = "Drop Table Save_DWData"
							PD_command_DATA.ExecuteNonQuery()
						End If
						' {0} takes the table name, and the bracketed path makes Jet read from the
						' external work database; "DWData" becomes SELECT DWData.* INTO
						' Save_DWData From [<folder>_work.mdb].DWData.
						PD_SQLWORK = "SELECT {0}.* INTO Save_{0} From [" & PD_SYSTEM_SETTING.sWorkFolder & "_work.mdb].{0} "
						PD_command_DATA.CommandText = String.Format(PD_SQLWORK, "DWData")
						PD_command_DATA.ExecuteNonQuery()

						' Unlike the other tables, DWDataLines is copied only when the second
						' existence check set its flag.
						If blnDWDataLine2 = True Then
							If blnDWDataLines = True Then
								PD_command_DATA.CommandText = "Drop Table Save_DWDataLines"
								PD_command_DATA.ExecuteNonQuery()
							End If
							PD_command_DATA.CommandText = String.Format(PD_SQLWORK, "DWDataLines")
							PD_command_DATA.ExecuteNonQuery()
						End If

						If blnMailData = True Then
							PD_command_DATA.CommandText = "Drop Table Save_MailData"
							PD_command_DATA.ExecuteNonQuery()
						End If
						PD_command_DATA.CommandText = String.Format(PD_SQLWORK, "MailData")
						PD_command_DATA.ExecuteNonQuery()
						If blnMailDataSort = True Then
							PD_command_DATA.CommandText = "Drop Table Save_MailDataSort"
							PD_command_DATA.ExecuteNonQuery()
						End If
						PD_command_DATA.CommandText = String.Format(PD_SQLWORK, "MailDataSort")
						PD_command_DATA.ExecuteNonQuery()
						If blnMailTotal = True Then
							PD_command_DATA.CommandText = "Drop Table Save_MailTotal"
							PD_command_DATA.ExecuteNonQuery()
						End If
						PD_command_DATA.CommandText = String.Format(PD_SQLWORK, "MailTotal")
						PD_command_DATA.ExecuteNonQuery()
						If blnMailTotalSort = True Then
							PD_command_DATA.CommandText = "Drop Table Save_MailTotalSort"
							PD_command_DATA.ExecuteNonQuery()
						End If
						PD_command_DATA.CommandText = String.Format(PD_SQLWORK, "MailTotalSort")
						PD_command_DATA.ExecuteNonQuery()
						If blnWSELECTSTRING = True Then
							PD_command_DATA.CommandText = "Drop Table Save_WSELECTSTRING"
							PD_command_DATA.ExecuteNonQuery()
						End If
						PD_command_DATA.CommandText = String.Format(PD_SQLWORK, "WSELECTSTRING")
						PD_command_DATA.ExecuteNonQuery()
						' Save_SectionSet is dropped whenever it exists but is recreated only when
						' a section-set table is loaded.
						If blnSectionSet = True Then
							PD_command_DATA.CommandText = "Drop Table Save_SectionSet"
							PD_command_DATA.ExecuteNonQuery()
						End If
						If PD_DATATABLE_SECTIONSET Is Nothing = False Then
							With PD_DATATABLE_SECTIONSET
								' Builds a one-row SELECT INTO from row 0, so the table needs at
								' least one row; text fields are wrapped in quotes, while
								' SectionUnity, SectionMove, DocBarCode, DocXXDsp, DocDiscount and
								' SectionNumOfKuwake go in bare and must read as SQL literals.
								PD_SQLWORK = "Select '" & .Rows(0)("SectionItem").ToString & "' As SectionItem, '" & .Rows(0)("SectionClass").ToString & "' As SectionClass, '" & .Rows(0)("SectionRule").ToString & "' As SectionRule, '" &
								.Rows(0)("SectionOrder").ToString & "' As SectionOrder, " & .Rows(0)("SectionUnity").ToString & " As SectionUnity, " & .Rows(0)("SectionMove").ToString & " As SectionMove, " &
								.Rows(0)("DocBarCode").ToString & " As DocBarCode, " & .Rows(0)("DocXXDsp").ToString & " As DocXXDsp, " & .Rows(0)("DocDiscount").ToString & " As DocDiscount, " &
								.Rows(0)("SectionNumOfKuwake").ToString & " As SectionNumOfKuwake, '" & .Rows(0)("SectionKugiriMoji").ToString & "' As SectionKugiriMoji, '" & .Rows(0)("SectionKugiriPos").ToString &
								"' As SectionKugiriPos Into Save_SectionSet "
							End With
							PD_command_DATA.CommandText = PD_SQLWORK
							PD_command_DATA.ExecuteNonQuery()
							' Cleared once saved, so the closing check at the end of the Sub has
							' nothing left to clear on this path.
							PD_DATATABLE_SECTIONSET = Nothing
						End If

						If blnUserCondition = True Then
							PD_command_DATA.CommandText = "Drop Table Save_UserCondition"
							PD_command_DATA.ExecuteNonQuery()
						End If
						' Copies the column layout of UserCondition, taking only rows whose ID is
						' null, into a fresh table; the primary key added next gives the adapter's
						' command builder key information.
						PD_command_DATA.CommandText = "Select * Into Save_UserCondition From UserCondition Where ID Is Null"
						PD_command_DATA.ExecuteNonQuery()
						PD_command_DATA.CommandText = "ALTER TABLE Save_UserCondition ADD CONSTRAINT ID PRIMARY KEY(ID)"
						PD_command_DATA.ExecuteNonQuery()
						' The connection is closed first; Fill and Update open a closed connection
						' themselves and close it again afterwards.
						PD_connection_DATA.Close()
						Dim adapter As New OleDbDataAdapter("Select * From Save_UserCondition", PD_connection_DATA)

						Dim tbl As New DataTable
						adapter.Fill(tbl)

						'条件の書き込み：新規レコード追加
						Dim rw As DataRow = tbl.NewRow
						' The new row is created once and added only if an FRSelectBox form is
						' open; with no such form, Save_UserCondition stays as just created.
						Dim strNo As String = Nothing
						Dim buf As String = Nothing
						' Only the first open form named FRSelectBox is read; Exit For ends the
						' scan after its row is saved.
						For Each frm As Form In My.Application.OpenForms
							If frm.Name <> "FRSelectBox" Then Continue For
							With frm
								rw("Conditions") = CType(.Controls("comboANDOR"), ComboBox).Text.ToString '抽出条件(AND/OR)
								' Slots 1 to 10 expect controls comboField, textWhere and
								' comboWhere with that suffix; a missing control makes CType yield
								' Nothing and .Text throw.
								For I = 1 To 10 '条件の数だけ繰り返し
									strNo = I.ToString
									buf = CType(.Controls("comboField" & strNo), ComboBox).Text.ToString '登録時の項目で登録
									' In VB a string compared with Nothing is treated as empty, so
									' an empty combo text counts as an unused slot.
									If buf <> Nothing Then
										'抽出項目を記録：項目は欄外出力と項目の検索
										rw("ItemNo" & strNo) = CType(.Controls("comboField" & strNo), ComboBox).SelectedIndex 'コンボボックスの選択番号(0～66)

										'検索値(今の所２パターンあり)
										buf = CType(.Controls("textWhere" & strNo), TextBox).Text.ToString '登録時の項目
										' An empty search box is stored as DBNull rather than an
										' empty string.
										If buf <> Nothing Then
											rw("SelectWord" & strNo) = buf
										Else
											rw("SelectWord" & strNo) = DBNull.Value
										End If

										'検索名称(文字)抽出演算子
										buf = CType(.Controls("comboWhere" & strNo), ComboBox).Text.ToString '登録時の項目
										If buf <> Nothing Then
											rw("Operator" & I) = buf
										Else
											rw("Operator" & I) = DBNull.Value
										End If
									Else
										' An unused slot clears all three of its columns, so no
										' old values carry over.
										rw("ItemNo" & I) = DBNull.Value
										rw("SelectWord" & I) = DBNull.Value
										rw("Operator" & I) = DBNull.Value
									End If
								Next
							End With
							' The row is in the Added state, so Update sends it as an INSERT built
							' by the command builder.
							tbl.Rows.Add(rw)
							'OLEDBのコマンドビルダー作成　行ステータスを認識させるため
							Dim builder As New OleDbCommandBuilder(adapter)
							Dim Results As Integer = adapter.Update(tbl)
							builder.Dispose()
							adapter.Dispose()
							Exit For
						Next

					End If
					' Whether the user answered Yes or No, control returns to menu MM0101.
					PD_SYORI.sMenuRet = "MM0101"
				ElseIf 0 < PD_DATATABLE_DATA.Rows.Count Then
					' When the return menu is already MM0101 the work-data prompt is skipped.
					If PD_SYORI.sMenuRet <> "MM0101" Then
						'帳票データあり
						If MsgBoxResult.Yes = PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "FRSelectBox", "Function" & PF_XMLSTRING_INDEX("Select"), "Item" & PF_XMLSTRING_INDEX("Close"), "MsgBox" & PF_XMLSTRING_INDEX("WorkData")) Then
							'帳票データの変更を保存
							PD_SYORI.sMenuRet = "MM0101"
						Else
							' Answering No leaves without setting the return menu and without
							' clearing PD_DATATABLE_SECTIONSET.
							Exit Sub
						End If
					End If
					PD_SYORI.sMenuRet = "MM0101"
				Else
					PD_SYORI.sMenuRet = "MM0101"
				End If
			Else
				PD_SYORI.sMenuRet = "MM0101"
			End If
		Else
			PD_SYORI.sMenuRet = "MM0101"
		End If

		' Reached on every path except the early exit, so a loaded section set never outlives this
		' call.
		If PD_DATATABLE_SECTIONSET Is Nothing = False Then PD_DATATABLE_SECTIONSET = Nothing
	End Sub
	''' <summary>
	''' 日次処理用の接続数を更新する処理<br/>
	''' </summary>
	''' <param name="bolInOut">[False]:デクリメント　[True]:インクリメント</param>
	Public Sub PS_CONNECTION_COUNT(bolInOut As Boolean)
		' Without the system table there is no counter to adjust, so nothing is written.
		If PD_DATATABLE_SYSTEM Is Nothing = True Then Exit Sub
		Dim intCount As Integer = 0

		With PD_DATATABLE_SYSTEM
			'接続数の求値
			If .Rows(0)("CONNECT_COUNT").ToString = Nothing Then
				intCount = 0
			Else
				' DirectCast needs a boxed Integer; a value stored as any other numeric type
				' throws InvalidCastException.
				intCount = DirectCast(.Rows(0)("CONNECT_COUNT"), Integer)
			End If

			'接続数の増減処理
			If bolInOut = True Then
				' With sldbChck off every increment resets the count to 1; with it on, 3 becomes 4
				' and 0 becomes 1.
				If Not PD_SYSTEM_SETTING.sldbChck Then intCount = 1 Else If intCount = 0 Then intCount = 1 Else intCount += 1
			Else
				' There is no lower bound, so decrementing 0 gives -1.
				intCount -= 1
			End If

			'データテーブルの書き換えをAcceptChange
			.Rows(0)("CONNECT_COUNT") = intCount
			' AcceptChanges marks the edited row as unchanged, so the table holds no pending
			' change.
			.AcceptChanges()

			'SSSettingの更新
			If PD_connection_DATA.State = ConnectionState.Closed Then PD_connection_DATA.Open()
			' Any failure of the UPDATE is swallowed, leaving the in-memory count changed even if
			' SSSetting was not; the connection is left open.
			Try
				' Has no Where clause, so every SSSetting row receives the same count.
				PD_command_DATA.CommandText = "UPDATE SSSetting SET CONNECT_COUNT = " & .Rows(0)("CONNECT_COUNT").ToString
				PD_command_DATA.ExecuteNonQuery()
			Catch ex As Exception
			End Try
		End With
	End Sub

	''' <summary>
	''' Fills header columns from PD_DATATABLE_MASKBAS and, when detail rows are passed, detail
	''' columns from PD_DATATABLE_MASKDBL; each default is evaluated as "Select &lt;expr&gt; As A1"
	''' on the work connection.
	''' </summary>
	Public Sub PS_DATADEFAULT(ByRef rowKihon As DataRow, Optional ByRef rowLines() As DataRow = Nothing)
		'*****************************************************************************************************
		'*処 理 概 要：各項目のデフォルト値を設定する
		'*パ ラ メ タ：引数１(INP)     :DataRow  伝票ヘッダー行
		'*パ ラ メ タ:  引数２(INP)     :DataRow  伝票明細行
		'*復    帰    値：NOTHING
		'*機 能 説 明：フォーム分割用
		'*備          考：
		'*****************************************************************************************************
		Dim strManji As String = ""
		Dim intFormat As Byte = 1 'フォーマット指定 1:数値 2:日付 3:チェック　0:未定義
		Dim strTest As String
		Dim work As String = ""
		Dim intNo As Integer = 0 '対象項目番号
		Dim kansu As Integer '山括弧位置
		'明細ヘッダー項目数分繰返す
		For I = 0 To basMask.Pb_MaskBasRow
			With PD_DATATABLE_MASKBAS
				' Blank defaults are skipped, so the Substring(0, 1) calls below never meet an
				' empty string.
				If Nothing = .Rows(I).Item("F_Def").ToString Then Continue For
				'項目フォーマットを求める
				intFormat = 1
				strTest = .Rows(I).Item("F_Type").ToString
				Select Case strTest
					Case "数値"
						intFormat = 1
					Case "日付", "日時"
						intFormat = 2
					Case "チェック"
						intFormat = 3
					Case Else
						intFormat = 0
				End Select
				' Rows flagged F_Section get no default; DirectCast needs a Boolean, so a null
				' flag throws.
				If DirectCast(.Rows(I).Item("F_Section"), Boolean) = True Then
				Else
					strManji = .Rows(I).Item("F_Def").ToString

					'先頭が＝の時、''で括られていないマンションを''で括る
					If strManji.Substring(0, 1) = "=" Then '先頭が＝
						' Every "=" is removed, not only the leading one; "=Year()+1" becomes
						' Year()+1, evaluated as an expression.
						strManji = strManji.Replace("=", "")
					ElseIf (strManji.Substring(0, 1) = ControlChars.Quote) And (strManji.Substring(strManji.Length - 1, 1) = ControlChars.Quote) _
						Or (strManji.Substring(0, 1) = "'") And (strManji.Substring(strManji.Length - 1, 1) = "'") Then
					Else
						' Unquoted text becomes a SQL string literal, e.g. ABC becomes 'ABC'; text
						' already wrapped in matching quotes is left alone.
						strManji = "'" & strManji & "'"
					End If

					'DAY()の置換
					kansu = strManji.ToLower.IndexOf("day()")
					' Only the first occurrence is replaced, and the search runs on a lowercase
					' copy so any casing matches; "Day()" becomes Day(Date()). Both cases build
					' the same string.
					Select Case True
						Case kansu = 0
							strManji = "Day(Date())" & strManji.Substring(5)
						Case kansu > 0
							strManji = strManji.Substring(0, kansu) & "Day(Date())" & strManji.Substring(kansu + 5)
					End Select
					'MONTH()の置換
					kansu = strManji.ToLower.IndexOf("month()")
					Select Case True
						Case kansu = 0
							strManji = "Month(Date())" & strManji.Substring(7)
						Case kansu > 0
							strManji = strManji.Substring(0, kansu) & "Month(Date())" & strManji.Substring(kansu + 7)
					End Select
					'YEAR()の置換
					kansu = strManji.ToLower.IndexOf("year()")
					Select Case True
						Case kansu = 0
							strManji = "Year(Date())" & strManji.Substring(6)
						Case kansu > 0
							strManji = strManji.Substring(0, kansu) & "Year(Date())" & strManji.Substring(kansu + 6)
					End Select

					' F_No must be a boxed Integer; it is padded to three digits, so 7 targets
					' column F007.
					intNo = DirectCast(.Rows(I).Item("F_No"), Integer)
					If PD_connection_WORK.State = ConnectionState.Closed Then PD_connection_WORK.Open()

					' The header column receives the scalar result directly.
					rowKihon("F" & intNo.ToString("000")) = PF_EXECUTESCALAR(" Select " & strManji & " As A1", 1, True)

				End If
			End With
		Next
		' With no detail rows passed, only the header row is filled.
		If rowLines Is Nothing Then
		Else
			'明細項目数分繰り返し
			IEnd_ii = rowLines.Length - 1

			' Each expression is evaluated once per mask row and the single result is copied to
			' every detail row.
			For I = 0 To basMask.Pb_MaskLinRow
				With PD_DATATABLE_MASKDBL
					If Nothing = .Rows(I).Item("F_Def").ToString Then
						Continue For
					End If
					'項目フォーマットを求める
					intFormat = 1
					strTest = .Rows(I).Item("F_Type").ToString
					Select Case strTest
						Case "数値"
							intFormat = 1
						Case "日付", "日時"
							intFormat = 2
						Case "チェック"
							intFormat = 3
						Case Else
							intFormat = 0
					End Select
					If DirectCast(.Rows(I).Item("F_Section"), Boolean) = True Then
					Else
						strManji = .Rows(I).Item("F_Def").ToString
						'先頭が＝の時、''で括られていないマンションを''で括る
						If strManji.Substring(0, 1) = "=" Then '先頭が＝
							strManji = strManji.Replace("=", "")
						ElseIf (strManji.Substring(0, 1) = ControlChars.Quote) And (strManji.Substring(strManji.Length - 1, 1) = ControlChars.Quote) _
							Or (strManji.Substring(0, 1) = "'") And (strManji.Substring(strManji.Length - 1, 1) = "'") Then
						Else
							strManji = "'" & strManji & "'"
						End If

						intNo = DirectCast(.Rows(I).Item("F_No"), Integer)
						'DAY()の置換
						kansu = strManji.ToLower.IndexOf("day()")
						Select Case True
							Case kansu = 0
								strManji = "Day(Date())" & strManji.Substring(5)
							Case kansu > 0
								strManji = strManji.Substring(0, kansu) & "Day(Date())" & strManji.Substring(kansu + 5)
						End Select
						'MONTH()の置換
						kansu = strManji.ToLower.IndexOf("month()")
						Select Case True
							Case kansu = 0
								strManji = "Month(Date())" & strManji.Substring(7)
							Case kansu > 0
								strManji = strManji.Substring(0, kansu) & "Month(Date())" & strManji.Substring(kansu + 7)
						End Select
						'YEAR()の置換
						kansu = strManji.ToLower.IndexOf("year()")
						Select Case True
							Case kansu = 0
								strManji = "Year(Date())" & strManji.Substring(6)
							Case kansu > 0
								strManji = strManji.Substring(0, kansu) & "Year(Date())" & strManji.Substring(kansu + 6)
						End Select

						If PD_connection_WORK.State = ConnectionState.Closed Then PD_connection_WORK.Open()
						work = PF_EXECUTESCALAR(" Select " & strManji & " As A1", 1, True)

						For II = 0 To IEnd_ii
							' A Nothing result is written as DBNull so the column ends up null
							' rather than empty.
							If work Is Nothing Then
								rowLines(II).Item("F" & intNo.ToString("000")) = DBNull.Value
							Else
								rowLines(II).Item("F" & intNo.ToString("000")) = work
							End If
						Next II
					End If
				End With
			Next
		End If
	End Sub
	'''	<summary>
	''' 伝票明細項目のデフォルト値設定関数
	'''	</summary>
	Public Sub PS_LINEDEFAULT(ByRef tblLines As DataTable)
		'*****************************************************************************************************
		'*処 理 概 要：明細項目のデフォルト値を設定する
		'*パ ラ メ タ：引数１(INP)     :DataTable  伝票明細
		'*復    帰    値：NOTHING
		'*機 能 説 明：フォーム分割用
		'*備          考：
		'*****************************************************************************************************
		Dim strManji As String = ""
		Dim intFormat As Byte = 1 'フォーマット指定 1:数値 2:日付 3:チェック　0:未定義
		Dim strTest As String
		Dim work As String = ""

		' IEnd_ii is shared module state; an empty table gives -1, so the write loop below does
		' nothing.
		IEnd_ii = tblLines.Rows.Count - 1

		'明細項目数分繰り返し
		For I = 0 To basMask.Pb_MaskLinRow
			With PD_DATATABLE_MASKDBL
				If Nothing = .Rows(I).Item("F_Def").ToString Then
					Continue For
				End If
				'項目フォーマットを求める
				intFormat = 1
				strTest = .Rows(I).Item("F_Type").ToString
				Select Case strTest
					Case "数値"
						intFormat = 1
					Case "日付", "日時"
						intFormat = 2
					Case "チェック"
						intFormat = 3
					Case Else
						intFormat = 0
				End Select

				If DirectCast(.Rows(I).Item("F_Section"), Boolean) = True Then
				Else
					strManji = .Rows(I).Item("F_Def").ToString
					'先頭が＝の時、''で括られていないマンションを''で括る
					If strManji.Substring(0, 1) = "=" Then '先頭が＝
						strManji = strManji.Replace("=", "")
					ElseIf (strManji.Substring(0, 1) = ControlChars.Quote) And (strManji.Substring(strManji.Length - 1, 1) = ControlChars.Quote) _
						Or (strManji.Substring(0, 1) = "'") And (strManji.Substring(strManji.Length - 1, 1) = "'") Then
					Else
						strManji = "'" & strManji & "'"
					End If
					'DAY()+3 の置換
					If strManji.IndexOf("+") > -1 Then
						' The offset is the text after the first "+" with trailing quotes trimmed;
						' "'Date()+3'" yields 3, today plus three days as yyyy/MM/dd.
						If strManji.IndexOf("DATE()", StringComparison.OrdinalIgnoreCase) > -1 Then
							Dim dt As Date
							dt = Date.Today
							dt = dt.AddDays(CInt(strManji.Substring(strManji.IndexOf("+") + 1).TrimEnd("'"c, """"c)))
							work = dt.ToString("yyyy/MM/dd")
						ElseIf strManji.IndexOf("DAY()", StringComparison.OrdinalIgnoreCase) > -1 Then
							Dim dt As Date
							dt = Date.Today
							dt = dt.AddDays(CInt(strManji.Substring(strManji.IndexOf("+") + 1).TrimEnd("'"c, """"c)))
							work = dt.ToString("dd")
						ElseIf strManji.IndexOf("MONTH()", StringComparison.OrdinalIgnoreCase) > -1 Then
							Dim dt As Date
							dt = Date.Today
							' AddMonths and AddYears receive the offset text and convert it
							' implicitly; "Month()+2" gives the month two months ahead as MM.
							dt = dt.AddMonths(strManji.Substring(strManji.IndexOf("+") + 1).TrimEnd("'"c, """"c))
							work = dt.ToString("MM")
						ElseIf strManji.IndexOf("YEAR()", StringComparison.OrdinalIgnoreCase) > -1 Then
							Dim dt As Date
							dt = Date.Today
							dt = dt.AddYears(strManji.Substring(strManji.IndexOf("+") + 1).TrimEnd("'"c, """"c))
							work = dt.ToString("yyyy")
						Else
							' With a "+" but no date keyword, the whole expression goes to
							' PF_ORIGINALKANSU along with the format code found above.
							work = basKeisan.PF_ORIGINALKANSU(strManji, intFormat)
						End If
					ElseIf strManji.IndexOf("-") > -1 Then
						If strManji.IndexOf("DATE()", StringComparison.OrdinalIgnoreCase) > -1 Then
							Dim dt As Date
							dt = Date.Today
							' The substring starts at "-", so the sign is kept: "Date()-2" gives
							' "-2", two days before today.
							dt = dt.AddDays(CInt(strManji.Substring(strManji.IndexOf("-"))))
							work = dt.ToString("yyyy/MM/dd")
						ElseIf strManji.IndexOf("DAY()", StringComparison.OrdinalIgnoreCase) > -1 Then
							Dim dt As Date
							dt = Date.Today
							dt = dt.AddDays(CInt(strManji.Substring(strManji.IndexOf("-"))))
							work = dt.ToString("dd")
						ElseIf strManji.IndexOf("MONTH()", StringComparison.OrdinalIgnoreCase) > -1 Then
							Dim dt As Date
							dt = Date.Today
							dt = dt.AddMonths(strManji.Substring(strManji.IndexOf("-")))
							work = dt.ToString("MM")
						ElseIf strManji.IndexOf("YEAR()", StringComparison.OrdinalIgnoreCase) > -1 Then
							Dim dt As Date
							dt = Date.Today
							dt = dt.AddYears(strManji.Substring(strManji.IndexOf("-")))
							work = dt.ToString("yyyy")
						Else
							work = basKeisan.PF_ORIGINALKANSU(strManji, intFormat)
						End If
					Else
						' Without "+" or "-", every keyword is replaced case-insensitively by
						' today's value; Day gives unpadded text such as 5, unlike the dd format
						' above.
						strManji = Replace(strManji, "DAY()", Date.Today.Day.ToString, 1, -1, CompareMethod.Text)
						strManji = Replace(strManji, "MONTH()", Date.Today.Month.ToString, 1, -1, CompareMethod.Text)
						strManji = Replace(strManji, "YEAR()", Date.Today.Year.ToString, 1, -1, CompareMethod.Text)
						strManji = Replace(strManji, "DATE()", Date.Today.Date.ToString("yyyy/MM/dd"), 1, -1, CompareMethod.Text) '2019/05/21に追加
						work = basKeisan.PF_ORIGINALKANSU(strManji, intFormat)

					End If

					For II = 0 To IEnd_ii

						' Every detail row gets the same value, in the column named from F_No
						' padded to three digits.
						tblLines.Rows(II).Item("F" & DirectCast(.Rows(I).Item("F_No"), Integer).ToString("000")) = work
					Next
				End If
			End With
		Next

	End Sub

End Module
