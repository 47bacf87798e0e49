' Saves the current card row as a reservation, recalls a history record into that row, and handles
' per-field text entry on the form. SRetReserve first commits the row through SDataTableAdd or
' SDataTableUpdate. It then writes the row into DRData on PD_connection_WORK and, when detail
' lines are enabled, copies or pads the lines in DRDataLines before switching to FRFind.
' TextBox_TextChanged and TextBox_Validating both use a control's Tag as an index into
' PD_CARD_CONTROL, and both do nothing while SBolMove is True. SRetHistoryCearch reads a chosen
' W_No record from DHData over PD_connection_DATA, overwrites the current work row, and then
' refreshes every bound TextBox and ComboBox.
Imports System.ComponentModel
Imports SyreVex.basOledb
Imports SyreVex.basXML
Imports System.Data.OleDb

Partial Friend Class FRCard
    Inherits System.Windows.Forms.Form

    '========================================================================================
    ' TextBox_TextChanged  文字変更
    '========================================================================================
    '========================================================================================
    ' SBolSupportIn サポート会社判定
    '========================================================================================

    ' メッセージ用
    ' 移動中フラグ


    '========================================================================================
    ' SRetReserve()　予約
    '========================================================================================
    Private Sub SRetReserve()

        '**************
        ' 処理開始
        '**************

        ' 行自動の場合、新規行追加

        ' 行確定
        If PD_SYSTEM_SETTING.sPrintLayoutName = Nothing Then Exit Sub
        ' A value of -1 for sCurrentRow takes the add path; otherwise the existing row is updated.
        ' The row index is read only after this commit, so the insert below copies the row as
        ' committed.
        If PD_SYORI.sCurrentRow = -1 Then
            SDataTableAdd(True)
        Else
            SDataTableUpdate(True)
        End If


        Dim intRow As Integer
        intRow = PD_SYORI.sCurrentRow

        ' Noジャンプのケースを踏まえて 一度 D_No と D-ID を取得
        Dim lngDNO As Integer
        ' D_No and W_No are taken from the work row once, before any SQL runs; the detail-line
        ' copy and the padding steps further down use these two values.
        lngDNO = PD_DATATABLE_WORK.Rows(intRow)("D_No")
        Dim lngWNO As Integer
        lngWNO = PD_DATATABLE_WORK.Rows(intRow)("W_No")
        ' PD_SQLWORK is cleared here and later reused as the String.Format template for the blank
        ' detail lines.
        PD_SQLWORK = ""

        '----------------------------------------------------------
        ' 予約テーブルへのインサート 
        '----------------------------------------------------------
        If PD_connection_WORK.State = ConnectionState.Closed Then
            ' The connection is opened only if it is closed. Both the insert-error branch and the
            ' end of the method close it again.
            PD_connection_WORK.Open()
        End If
        ' When DRData is missing, it is made with a SELECT INTO from DHData in the file built from
        ' sDataFolder & sMdbName & ".mdb". The W_No Is Null filter limits the copied rows to those
        ' whose W_No is Null, so the new table takes DHData's column layout.
        If PF_TABLEEXISTS("DRData", 1, Nothing, True) = False Then
            PD_command_WORK.CommandText =
                "SELECT DHData.* INTO DRData FROM DHData IN '" & PD_SYSTEM_SETTING.sDataFolder & PD_SYSTEM_SETTING.sMdbName & ".mdb' WHERE W_No Is Null"
            PD_command_WORK.ExecuteNonQuery()

            ' A make-table query gives the new table only columns and no keys, so the Autono
            ' primary key is added in a separate statement.
            PD_command_WORK.CommandText = "Alter Table DRData Add Constraint Autono Primary Key(Autono)"
            PD_command_WORK.ExecuteNonQuery()
        End If

        ' データテーブルで更新
        With PD_DATATABLE_WORK
            Try
                IEnd_i = .Columns.Count - 1
                Dim strFields As String
                Dim strValues As String
                Dim strFieldname As String
                strFields = ""
                strValues = ""

                ' Both lists are built with a leading ", " that Substring(1) removes later. For
                ' example, D_No=5, F001="a'b" and an empty Boolean F002 give fields " D_No, F001,
                ' F002" and values " 5, 'a''b', false".
                For I = 0 To IEnd_i
                    strFieldname = .Columns(I).ColumnName

                    Select Case .Columns(I).ColumnName
                        ' AutoNo is left out of the column list, so the inserted row takes no
                        ' value from the work row for that column.
                        Case "AutoNo"
                            ' AutoNoは無視
                            Continue For
                        Case Else
                            ' An empty value is omitted from the insert, except for a Boolean
                            ' column, which is written as false. Every other empty column gets
                            ' whatever the table gives by default.
                            If "" = .Rows(intRow)(I).ToString Then
                                If "Boolean" = .Columns(I).DataType.Name Then
                                    strFields = strFields & ", " & strFieldname
                                    strValues = strValues & ", false"
                                End If
                            Else
                                strFields = strFields & ", " & strFieldname
                                Select Case .Columns(I).DataType.Name
                                    Case "String"
                                        ' Strings are quoted, and each embedded single quote is
                                        ' doubled so the literal stays intact.
                                        strValues = strValues & ", '" & .Rows(intRow)(I).ToString.Replace("'", "''") & "'"
                                    Case "DateTime", "Date"
                                        ' Dates are wrapped in # as Jet date literals, using the
                                        ' DateTime's ToString text for the current culture.
                                        strValues = strValues & ", #" & .Rows(intRow)(I).ToString & "#"
                                    Case Else
                                        ' Numbers and other types are written unquoted, exactly as
                                        ' their ToString text.
                                        strValues = strValues & ", " & .Rows(intRow)(I).ToString
                                End Select
                            End If
                    End Select
                Next
                ' If no column produced a value, strFields is empty and Substring(1) raises an
                ' error, which goes to the Catch below.
                PD_command_WORK.CommandText =
                    "Insert Into  DRData (" & strFields.Substring(1) & ") Values(" & strValues.Substring(1) & ")"

                PD_command_WORK.ExecuteNonQuery()
            Catch ex As Exception
                ' Processing stops after this message, so no detail lines are written and the
                ' form stays open.
                MsgBox("追加エラー" & Err.Description)
                ' On any failure the message is shown, the connection is closed and the method
                ' returns, so FRFind is not opened and sReserveCount is not updated.
                If PD_connection_WORK.State = ConnectionState.Open Then
                    PD_connection_WORK.Close()
                End If
                Exit Sub
            End Try
        End With


        ' Everything in this block runs only when detail lines are enabled in the system settings.
        If PD_SYSTEM_SETTING.sLinesCheck Then
            ' エクセル明細有り
            '----------------------------------------------------------
            ' 予約明細テーブル存在チェック
            '----------------------------------------------------------

            If PF_TABLEEXISTS("DRDataLines", 1, Nothing, True) = False Then
                ' DRDataLines is created the same way as DRData, from DHDataLines in the external
                ' file, with its key added afterwards.
                PD_command_WORK.CommandText =
                    "SELECT DHDataLines.* INTO DRDataLines FROM DHDataLines IN '" &
                    PD_SYSTEM_SETTING.sDataFolder & PD_SYSTEM_SETTING.sMdbName & ".mdb' WHERE W_No Is Null"
                PD_command_WORK.ExecuteNonQuery()

                PD_command_WORK.CommandText = "Alter Table DRDataLines Add Constraint Autono Primary Key(Autono)"
                PD_command_WORK.ExecuteNonQuery()
            End If

            ' 明細データ登録 該当行があればWDの行を移動 無ければDMDからの行を登録
            '----------------------------------------------------------
            Dim intMCount As Integer

            Dim strFields As String


            strFields = ""

            ' フォーマットデータ出力用の列名を参照
            IEnd_i = PD_DATATABLE_MASKDBL.Rows.Count - 1
            For I = 0 To IEnd_i

                ' Each F_No in PD_DATATABLE_MASKDBL becomes an F-prefixed three-digit column name.
                ' For example, F_No 7 and 12 give ", F007, F012", and Substring(1) then trims that
                ' to " F007, F012".
                strFields = strFields & ", F" & CInt(PD_DATATABLE_MASKDBL.Rows(I)("F_No")).ToString("000")
            Next
            strFields = strFields.Substring(1)
            ' The count of working lines for this W_No decides where the reservation lines are
            ' copied from.
            PD_command_WORK.CommandText = "Select Count(W_No) as CNT From DWDataLines Where W_No = " & lngWNO
            intMCount = PD_command_WORK.ExecuteScalar
            ' With no working lines, the lines come from DMDataLines in the external file, matched
            ' by D_No. lngWNO is stamped into each of them as W_No.
            If intMCount = 0 Then
                IEnd_i = PD_DATATABLE_MASKDBL.Rows.Count - 1
                PD_command_WORK.CommandText =
                    "INSERT INTO DRDataLines (D_No,L_No,W_No," & strFields & ") Select D_No,L_No," & lngWNO.ToString &
                    " As W_No," & strFields &
                    " FROM DMDataLines In '" & PD_SYSTEM_SETTING.sDataFolder & PD_SYSTEM_SETTING.sMdbName &
                    ".mdb' WHERE D_No = " &
                    lngDNO.ToString & " Order By L_No"
                PD_command_WORK.ExecuteNonQuery()
            Else
                ' Otherwise the existing working lines for this W_No are copied across as they
                ' are, in L_No order.
                PD_command_WORK.CommandText =
                    "INSERT INTO DRDataLines (D_No,L_No,W_No," & strFields & ") SELECT D_No,L_No,W_No," & strFields &
                    " FROM DWDataLines WHERE W_No = " & lngWNO.ToString & " ORDER BY L_No"
                PD_command_WORK.ExecuteNonQuery()
            End If

            '----------------------------------------------------------
            ' 明細追加
            '----------------------------------------------------------
            PD_command_WORK.CommandText = "Select Count(W_No) as CNT From DRDataLines Where W_No = " & lngWNO.ToString
            ' The count now covers every DRDataLines row with this W_No. Blank lines are appended
            ' until it reaches sLinesCount; for example, sLinesCount 10 with 6 lines inserts L_No
            ' 7 through 10.
            intMCount = PD_command_WORK.ExecuteScalar
            If intMCount < PD_SYSTEM_SETTING.sLinesCount Then
                ' The padding assumes the existing lines are numbered 1 to the count, so new L_No
                ' values continue from count + 1.
                intMCount = intMCount + 1
                PD_SQLWORK =
                    "INSERT INTO DRDataLines (D_No,W_No,L_No) Values(" & lngDNO.ToString & "," & lngWNO.ToString &
                    ",{0}) "
                For I = intMCount To PD_SYSTEM_SETTING.sLinesCount
                    ' The {0} placeholder in PD_SQLWORK receives the line number. Each blank line
                    ' carries only D_No, W_No and L_No.
                    PD_command_WORK.CommandText = String.Format(PD_SQLWORK, I.ToString)
                    PD_command_WORK.ExecuteNonQuery()
                Next

            End If

        End If
        ' sReserveCount is set to the total number of rows in DRData, not only the rows for this
        ' card.
        PD_command_WORK.CommandText = "Select Count(AutoNo) As Ct From DRData"

        PD_SYSTEM_SETTING.sReserveCount = PD_command_WORK.ExecuteScalar
        ' The work connection is closed before FRFind is shown and this form closes itself.
        If PD_connection_WORK.State = ConnectionState.Open Then
            PD_connection_WORK.Close()
        End If
        ' 予約画面表示
        FRFind.Show()
        ' 自身をクローズ
        Me.Close()

    End Sub


    '========================================================================================
    ' TextBox_TextChanged 文字列変更
    '========================================================================================
    Private Sub TextBox_TextChanged(sender As Object, e As EventArgs)
        '----------------------------------------------
        ' フォーカス移動時の場合はスルー  
        ' フォーカスアウトでのみバリデーション
        '----------------------------------------------
        If SBolMove = True Then Exit Sub

        ' No text handling runs until the work table exists.
        If PD_DATATABLE_WORK Is Nothing = True Then Exit Sub
        ' スルー処理 不要
        If TypeOf (sender) Is CS_MaxByteTextBox = False Then
            ' Only CS_MaxByteTextBox controls take part in the reading conversion.
            Exit Sub
        End If

        Try
            ' SBolTextBoxChange marks that the user edited a field, but it is not set while
            ' SBolSupportIn is True.
            If SBolSupportIn = False Then
                SBolTextBoxChange = True
            End If


            ' 対象コントロールのTAGからデータ№取得
            Dim intT1 As Integer
            Dim intJNo As Integer
            ' A missing or non-numeric Tag raises an error here, and the empty Catch silently ends
            ' the handler.
            intT1 = Integer.Parse(CType(sender, CS_MaxByteTextBox).Tag.ToString)

            intJNo = 0
            ' ふりがな№取得

            If 0 < PD_CARD_CONTROL(intT1).sFURIKANASET Then
                ' A positive sFURIKANASET holds the number of the target field. For example, 12
                ' makes the loop look for the control named "textField12".
                intJNo = PD_CARD_CONTROL(intT1).sFURIKANASET
                '------------------------------------------------------------
                ' ふりがな変換ルーチン
                '------------------------------------------------------------

                ' 対象コントロールの取得
                For Each objControl As Control In Controls
                    If TypeOf (objControl) Is CS_MaxByteTextBox = True Then
                        If objControl.Name = "textField" & intJNo Then
                            ' PS_FURIKANA receives the edited box as the source and the matched
                            ' box as the target.
                            basMask.PS_FURIKANA(CType(sender, CS_MaxByteTextBox), CType(objControl, CS_MaxByteTextBox))

                            ' Only the first control with the matching name is used.
                            Exit For
                        End If
                    End If
                Next

            End If
        Catch ex As Exception

        End Try
    End Sub


    '========================================================================================
    ' TextBox_Validating 入力チェック
    '========================================================================================
    Private Sub TextBox_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        Dim txtBox As TextBox
        Dim intCtlNo As Integer

        ' 起動時典は画面終了中のErrorは無視する
        If PD_SYORI.sAppEnd = True Then
            ' Validation is skipped entirely while sAppEnd is True.
            Exit Sub
        End If

        '----------------------------------------------
        ' フォーカス移動時の場合はスルー  
        ' フォーカスアウトでのみバリデーション
        '----------------------------------------------
        If SBolMove = True Then Exit Sub
        ' データタイプ
        Dim intTpDT As Integer

        ' The sender is assumed to be a TextBox whose Tag holds its PD_CARD_CONTROL index.
        txtBox = CType(sender, TextBox)

        ' TAGにコントロールNo
        intCtlNo = Integer.Parse(txtBox.Tag.ToString)

        ' 空白チェックは個別処理

        ' 空白チェック
        If CType(sender, TextBox).Text = "" Then
        Else
            '----------------------------------------------
            ' データタイプチェック
            '----------------------------------------------
            intTpDT = PD_CARD_CONTROL(intCtlNo).sDATATYPE
            ' 数字チェック　共通関数
            Select Case intTpDT
                ' For type 1, text that IsNumeric rejects brings up the ErrInput message from the
                ' XML file. Setting e.Cancel keeps the focus in the box.
                Case 1  ' 数値
                    If IsNumeric(txtBox.Text) = False Then
                        PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Name, "Form", "MsgBox" & PF_XMLSTRING_INDEX("ErrInput"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                        e.Cancel = True
                        Exit Sub
                    End If
                ' Types 2 and 4 are checked with IsDate, and a failure blocks the focus in the
                ' same way. An empty box skips all type checks but still reaches the duplicate
                ' check below.
                Case 2, 4 ' 日付、日時
                    If IsDate(txtBox.Text) = False Then
                        PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Name, "Form", "MsgBox" & PF_XMLSTRING_INDEX("ErrInput"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                        e.Cancel = True
                        Exit Sub
                    End If
                Case Else
            End Select
        End If
        '----------------------------------------------
        '----------------------------------------------
        ' 重複チェック
        '----------------------------------------------
        ' 重複チェック対象外（予約状態・複写状態・D_No空白)
        If PD_SYORI.sMenuRet = "MS0301" Then ' LOG
            ' LOG画面はスキップ
            Exit Sub
        End If

        ' A textD_No value of "0" skips the duplicate check. The Controls lookup assumes a TextBox
        ' with that name exists on the form.
        If "0" = (CType(Controls("textD_No"), TextBox)).Text Then
            ' 予約・複写スキップ
            Exit Sub
        End If

        ' 重複チェック対象確定
        Dim intOverlap As Integer

        ' 新規は除外
        intOverlap = PF_OVERLAP_CARD(False, Me, txtBox.Name.ToString)
        ' A positive count from PF_OVERLAP_CARD brings up a warning only. e.Cancel is not set, so
        ' the focus still moves on.
        If intOverlap > 0 Then
            ' メッセージ表示処理
            '//005 ADD ST
            'メッセージ強化 引数にテーブル項目名追加 引数追加 textBoxOverlap
            ' 取得した以下の文字列に _FIELD_ を含め表示する

            SMsg = PF_GETXMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Name, "Form", "MsgBox" & PF_XMLSTRING_INDEX("textBoxOverlap"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)

            ' Starting from Nothing works because VB string concatenation treats Nothing as empty.
            Dim strRow As String = Nothing

            IEnd_i = PD_ROWOVERLAP.Length - 1
            For I = 0 To IEnd_i

                ' The F_Name values from PD_ROWOVERLAP are joined. For example, "Name" and "Tel"
                ' become "(Name,Tel)", which replaces _FIELD_, while the count replaces _NO_.
                strRow = strRow & "," & PD_ROWOVERLAP(I)("F_Name").ToString
            Next
            strRow = "(" & strRow.Substring(1) & ")"

            ' タイトルは仮 変更可
            MsgBox(SMsg.sMSGTEXT.Replace("_NO_", intOverlap.ToString).Replace("_FIELD_", strRow), SMsg.sMSGSTYLE, SMsg.sMSGTITLE)

            '//005 ADD ED
        End If
    End Sub

    '========================================================================================
    ' SRetHistoryCearch  
    '========================================================================================
    Private Sub SRetHistoryCearch()
        ' Recall works only from menu MS0101 and only when a current row exists.
        If "MS0101" <> PD_SYORI.sMenuRet Then Exit Sub

        If PD_SYORI.sCurrentRow = -1 Then
            Exit Sub
        End If

        ' 予約呼び出し画面
        '  引数 No
        Using frmHistory As New dRHistorySearch
        With frmHistory
            ' The current row's D_No goes to the dialog, and on OK the chosen reservation number
            ' is read back from customWNO.
            .customDNO = PD_DATATABLE_WORK.Rows(PD_SYORI.sCurrentRow).Item("D_No")
            ' 予約呼び出し
            If DialogResult.OK = .ShowDialog(Me) Then
                Dim lngWNO As Integer '予約№
                Dim strSQL As String
                Dim adapterMain As OleDbDataAdapter

                lngWNO = .customWNO
                ' データ呼び出し
                '----------------------------------------------------------
                ' データテーブルデータ取得
                '----------------------------------------------------------
                Dim dtMain As New DataTable
                ' The history record is read over PD_connection_DATA, not the work connection used
                ' by SRetReserve.
                strSQL = "Select * From DHData Where W_No=" & lngWNO
                adapterMain = New OleDbDataAdapter(strSQL, PD_connection_DATA)
                adapterMain.Fill(dtMain)
                ' データが存在しない場合、終了
                If dtMain.Rows.Count = 0 Then
                    ' If no record has that W_No, the current row and the controls are left
                    ' untouched.
                    dtMain.Dispose()
                    adapterMain.Dispose()
                    Exit Sub
                End If
                Dim intRow As Integer
                intRow = PD_SYORI.sCurrentRow

                ' データをデータテーブルに保存
                '----------------------------------------------------------
                Dim strFields As String = Nothing
                Dim strFieldname As String = ""
                Dim blnCalculation As Boolean = False

                '//005 ADD ST
                '同時に入力や計算のフィールドが存在する場合対応
                Dim strNotFields As String = ""
                ' Rows flagged F_Section = True in PD_DATATABLE_MASKBAS are excluded from the
                ' copy. Their first column gives the field number, so 5 adds ",F005" to
                ' strNotFields.
                Dim dataRows() As DataRow = PD_DATATABLE_MASKBAS.Select("F_Section = True")

                ' 項目再設定 関連設定
                IEnd_i = dataRows.Length - 1
                For I = 0 To IEnd_i
                    strNotFields = strNotFields & ",F" & CInt(dataRows(I).Item(0)).ToString("000")
                Next
                '//005 ADD ED


                Dim dtColumn As DataColumn
                ' フィールド反映
                IEnd_i = dtMain.Columns.Count - 1
                For I = 0 To IEnd_i
                    dtColumn = dtMain.Columns(I)
                    strFieldname = dtColumn.ColumnName

                    Select Case dtColumn.ColumnName
                        ' The key and bookkeeping columns are skipped, so the work row keeps its
                        ' own D_No, W_No and L_No.
                        Case "AutoNo", "D_No", "L_No", "Print_Date", "W_No"
                            Continue For
                    End Select

                    Try

                        '//005 ADD ST
                        'DRにあって　DWにないフィールドとかあった場合対応
                        '反転や計算、日付等日付入力のタイプはコピーしない

                        If -1 = strNotFields.IndexOf(strFieldname) Then
                            ' Exclusion is a substring test against the comma list. A column that
                            ' the work table lacks raises an error, which the empty Catch absorbs,
                            ' so that field is just skipped.
                            PD_DATATABLE_WORK.Rows(intRow)(strFieldname) = dtMain.Rows(0)(I)
                        End If
                        '//005 ADD ED

                    Catch ex As Exception

                    End Try

                Next
                ' コントロール更新
                Dim intTP As Integer
                Dim strFname As String
                intTP = 0
                strFname = ""
                For Each objControl As Control In Controls
                    If TypeOf (objControl) Is CS_MaxByteTextBox Then
                        With CType(objControl, CS_MaxByteTextBox)

                            ' The control's Tag selects its sDATANO: 0 maps to D_No, 501 maps to
                            ' W_No, and any other value n maps to "F" with three digits, so 23
                            ' becomes F023.
                            intTP = PD_CARD_CONTROL(CType(.Tag, Integer)).sDATANO
                            ' フィールド№変換
                            Select Case intTP
                                Case 0
                                    strFname = "D_No"
                                Case 501
                                    strFname = "W_No"
                                Case Else
                                    strFname = "F" & Format(intTP, "000")
                            End Select

                            ' Controls whose names start with "check" show ✔ when the stored
                            ' value's text is "True" and are blank otherwise.
                            If Strings.Left(.Name, 5) = "check" Then
                                '//005 MOD True/Falseで表示していたが
                                '他で✔か空白なので修正(見た目的に）
                                If PD_DATATABLE_WORK.Rows(intRow)(strFname).ToString = "True" Then
                                    .Text = "✔"
                                Else
                                    .Text = ""
                                End If
                            Else

                                If intTP = 501 Then
                                    ' W_No is shown only when the work table has that column. It
                                    ' is written unformatted.
                                    If PF_DATATABLE_FIELDCHECK(strFname, PD_DATATABLE_WORK) = True Then
                                        .Text = PD_DATATABLE_WORK.Rows(intRow)(strFname).ToString
                                    End If
                                Else
                                    ' A DBNull value clears the box, whether or not a format is
                                    ' set.
                                    If IsDBNull(PD_DATATABLE_WORK.Rows(intRow)(strFname)) = True Then
                                        .Text = ""
                                    Else
                                        ' Without a Format the raw text is shown. Otherwise the
                                        ' control's DataType chooses numeric, date or general
                                        ' formatting.
                                        If .Format = "" Then
                                            .Text = PD_DATATABLE_WORK.Rows(intRow)(strFname).ToString
                                        Else
                                            Try
                                                Select Case .DataType
                                                    Case "数値"
                                                        ' A value that fails IsNumeric or IsDate leaves the
                                                        ' box's previous text in place.
                                                        If IsNumeric(PD_DATATABLE_WORK.Rows(intRow)(strFname).ToString) = True Then
                                                            .Text = CDbl(PD_DATATABLE_WORK.Rows(intRow)(strFname)) _
                                                                            .ToString(.Format)
                                                        End If
                                                    Case "日付", "日時"
                                                        If IsDate(PD_DATATABLE_WORK.Rows(intRow)(strFname).ToString) = True Then
                                                            .Text = CDate(PD_DATATABLE_WORK.Rows(intRow)(strFname)) _
                                                                            .ToString(.Format)
                                                        End If
                                                    Case Else
                                                        .Text = Format(PD_DATATABLE_WORK.Rows(intRow)(strFname).ToString, .Format)

                                                End Select
                                            Catch ex As Exception
                                                ' A formatting failure is reported for this control
                                                ' only; the loop goes on with the next control.
                                                MsgBox("データ表示FormatErr" & Err.Description)
                                            End Try
                                        End If
                                    End If
                                End If
                            End If
                        End With
                    Else
                        If TypeOf (objControl) Is ComboBox Then
                            With CType(objControl, ComboBox)
                                ' Combo boxes use the same field mapping but show the raw value
                                ' with no formatting.
                                intTP = PD_CARD_CONTROL(CType(.Tag, Integer)).sDATANO
                                ' フィールド№変換
                                Select Case intTP
                                    Case 0
                                        strFname = "D_No"
                                    Case 501
                                        strFname = "W_No"
                                    Case Else
                                        strFname = "F" & Format(intTP, "000")
                                End Select
                                .Text = PD_DATATABLE_WORK.Rows(intRow)(strFname).ToString
                            End With
                        End If
                    End If
                Next

                ' Detail lines are recalled only when detail lines are enabled in the system
                ' settings.
                If PD_SYSTEM_SETTING.sLinesCheck = True Then
                    ' 明細更新確定処理
                    SRetLinesDataup()
                    ' データテーブルデータ取得
                    '----------------------------------------------------------
                    ' 予約明細テーブルデータ取得
                    '----------------------------------------------------------

                    dtMain = New DataTable
                    strSQL = "Select * From DHDataLines Where W_No=" & lngWNO & " Order By L_No"
                    adapterMain = New OleDbDataAdapter(strSQL, PD_connection_DATA)
                    adapterMain.Fill(dtMain)
                    '                     「　PD_DATATABLE_LINES　」　へデータコピー



                    ' データをデータテーブルに保存

                    Try
                        IEnd_i = dtMain.Rows.Count - 1
                        IEnd_ii = dtMain.Columns.Count - 1
                        ' If the history has more lines than PD_DATATABLE_LINES, the first
                        ' out-of-range row ends the whole copy inside the Try, and later rows are
                        ' not copied.
                        For I = 0 To IEnd_i
                            For II = 0 To IEnd_ii
                                strFieldname = dtMain.Columns(II).ColumnName
                                Select Case strFieldname
                                    Case "AutoNo", "D_No", "L_No", "Print_Date", "W_No"
                                        Continue For
                                End Select
                                PD_DATATABLE_LINES.Rows(I)(strFieldname) = dtMain.Rows(I)(II)
                            Next
                        Next

                    Catch ex As Exception

                    End Try

                    ' The command builder attaches itself to PDADAPTER_LINES and generates its
                    ' update commands, so Update can write the changed line rows back.
                    Dim bildu As OleDbCommandBuilder = New OleDbCommandBuilder(PDADAPTER_LINES)
                    PDADAPTER_LINES.Update(PD_DATATABLE_LINES)
                End If
            End If
        End With
        End Using
    End Sub

End Class
