Partial Class FRCard
    Inherits System.Windows.Forms.Form

    '---------------------------------------------------------------------
    '	機能：データＳＯＵＲＣＥ書換
    '---------------------------------------------------------------------
    Private Sub SDataTableUpdate(ByVal bolNo As Boolean)
        Try
            ' With bolNo True and the MS0101 menu, a row that has no W_No is given the next work
            ' number from SSSetting. The counter is read first and then stored plus one, so the
            ' row keeps the value read. For example, a counter of 120 gives the row 120 and leaves
            ' 121 for the next row.
            If bolNo Then
                '作業書の場合
                If PD_SYORI.sMenuRet = "MS0101" Then
                    Dim W_NO As Integer = 0
                    ' DBNull.ToString returns an empty string, so this test catches both a null
                    ' and a blank W_No.
                    If PD_DATATABLE_WORK.Rows(PD_SYORI.sCurrentRow).Item("W_No").ToString = "" Then
                        If PD_connection_DATA.State = ConnectionState.Closed Then PD_connection_DATA.Open()
                        PD_command_DATA.CommandText = "Select WorkNo_Count From SSSetting"
                        ' DirectCast succeeds only when the scalar is a boxed Integer. Any other
                        ' numeric type throws, and the outer Catch reports it.
                        W_NO = DirectCast(PD_command_DATA.ExecuteScalar, Integer)
                        PD_command_DATA.CommandText = "Update SSSetting Set WorkNo_Count = " + (W_NO + 1).ToString
                        PD_command_DATA.ExecuteNonQuery()
                        PD_DATATABLE_WORK.Rows(PD_SYORI.sCurrentRow).Item("W_No") = W_NO
                    Else
                        W_NO = DirectCast(PD_DATATABLE_WORK.Rows(PD_SYORI.sCurrentRow).Item("W_No"), Integer)
                    End If
                    ' If the form has no textW_No control, reading .Text throws. The empty Catch
                    ' ignores that, so the number is still kept in the row.
                    Try
                        CType(Controls("textW_No"), CS_MaxByteTextBox).Text = W_NO.ToString
                    Catch ex As Exception
                    End Try
                End If
            End If
        Catch ex As Exception
            ' A failure in numbering only shows a message. The update below still runs.
            MsgBox("作業連番追加" + Err.Description)
        End Try

        '---- 更新 -------------
        Try
            Dim DataNo As Integer
            Dim sDATANAME As String = ""
            Dim dtRowDATA As DataRow = Nothing
            Dim Component As System.Windows.Forms.Control
            ' Pass 0 writes the controls into the work row. Pass 1 writes them again into
            ' PD_DATATABLE_DATA, but only for MS0201, MS0301 and MS0401. Both tables are indexed
            ' by the same sCurrentRow, so their rows must line up.
            For I = 0 To 1
                If I = 0 Then
                    dtRowDATA = PD_DATATABLE_WORK.Rows(PD_SYORI.sCurrentRow)
                Else
                    Select Case PD_SYORI.sMenuRet
                        Case "MS0201", "MS0301", "MS0401"
                            dtRowDATA = PD_DATATABLE_DATA.Rows(PD_SYORI.sCurrentRow)
                        Case Else
                            Exit For
                    End Select
                End If
                For Each Component In Me.Controls
                    If TypeOf Component Is CS_MaxByteTextBox Then
                        Dim aTextBox As CS_MaxByteTextBox = CType(Component, CS_MaxByteTextBox)
                        '項目に該当するＮｏを取得
                        DataNo = PD_CARD_CONTROL(CInt(aTextBox.Tag)).sDATANO
                        Select Case DataNo
                            Case 0
                                sDATANAME = "D_No"
                            Case 501
                                sDATANAME = "W_No"
                            Case Else
                                sDATANAME = "F" + DataNo.ToString("000")
                        End Select

                        ' PadRight(5) keeps Substring from throwing on names shorter than five
                        ' characters. For a text box whose name starts with check, any text stores
                        ' True and empty text stores False.
                        If aTextBox.Name.PadRight(5).Substring(0, 5) = "check" Then
                            If aTextBox.Text = "" Then
                                dtRowDATA(sDATANAME) = False
                            Else
                                dtRowDATA(sDATANAME) = True
                            End If
                        Else
                            ' Empty text becomes DBNull, so blank input is also accepted by
                            ' non-string columns.
                            If aTextBox.Text = "" Then
                                dtRowDATA(sDATANAME) = DBNull.Value
                            ElseIf dtRowDATA.Table.Columns(sDATANAME).DataType IsNot GetType(String) AndAlso IsNumeric(aTextBox.Text) Then
                                ' A number shown in its format (3,702) goes into a number column as its value.
                                dtRowDATA(sDATANAME) = CDbl(aTextBox.Text)
                            Else
                                ' The DataRow converts the text to the column type. A failed
                                ' conversion throws to the Catch below, which ends both loops, so
                                ' the controls after it are not written.
                                dtRowDATA(sDATANAME) = aTextBox.Text
                            End If
                        End If
                        aTextBox = Nothing

                    ElseIf TypeOf Component Is System.Windows.Forms.ComboBox Then
                        '項目に該当するＮｏを取得
                        Dim aComboBox As System.Windows.Forms.ComboBox = CType(Component, System.Windows.Forms.ComboBox)
                        ' The Tag maps to a column the same way as for text boxes. The combo's
                        ' text is stored as it is, and an empty combo is stored as DBNull.
                        DataNo = PD_CARD_CONTROL(CInt(aComboBox.Tag)).sDATANO
                        Select Case DataNo
                            Case 0
                                sDATANAME = "D_No"
                            Case 501
                                sDATANAME = "W_No"
                            Case Else
                                sDATANAME = "F" + DataNo.ToString("000")
                        End Select

                        '値を更新
                        If aComboBox.Text = "" Then
                            dtRowDATA(sDATANAME) = DBNull.Value
                        Else
                            dtRowDATA(sDATANAME) = aComboBox.Text
                        End If
                        aComboBox = Nothing

                    End If
                Next
            Next
        Catch ex As Exception
            MsgBox("更新エラー" + Err.Description)
        End Try
    End Sub
    '---------------------------------------------------------------------
    '	機能：データ番履歴保存
    '---------------------------------------------------------------------
    Private Sub SRetHistorySave()
        ' Answering No returns before anything is changed.
        If PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name,
                                     "Function" + PF_XMLSTRING_INDEX("History"),
                                     "Item" + PF_XMLSTRING_INDEX("HistorySave"),
                                     "MsgBox" + PF_XMLSTRING_INDEX("EditUpdate")) = vbNo Then
            Exit Sub
        End If
        ' The False argument skips numbering. A row that still has no W_No therefore leaves the
        ' method at the next check without saving.
        SDataTableUpdate(False)

        Dim sName As String = ""
        Dim iPos As Integer = PD_SYORI.sCurrentRow
        Dim WorkNo As Integer
        Dim iCount As Integer

        If PD_DATATABLE_WORK.Rows(iPos).Item("W_No").ToString = "" Then Exit Sub
        ' The W_No value must hold a boxed Integer, or DirectCast throws outside any Try.
        WorkNo = DirectCast(PD_DATATABLE_WORK.Rows(iPos).Item("W_No"), Integer)
        iCount = 0

        With PD_DATATABLE_WORK
            PD_SQLWORK = ""
            If PD_connection_DATA.State = ConnectionState.Closed Then PD_connection_DATA.Open()

            Try
                ' One SET clause is built from every work-table column except AutoNo, W_No and
                ' Print_Date. Empty Boolean values become False and other empty values become
                ' null. Strings are quoted with single quotes doubled, so it's becomes 'it''s'.
                ' Dates go between # signs, and other types use ToString.
                IEnd_i = .Columns.Count - 1
                For I = 0 To IEnd_i
                    sName = .Columns(I).ColumnName
                    'ＤＢにないデータ
                    If sName <> "AutoNo" AndAlso sName <> "W_No" AndAlso sName <> "Print_Date" Then
                        If .Rows(iPos).Item(I).ToString = "" Then
                            Select Case .Columns(I).DataType.Name
                                Case "Boolean"
                                    PD_SQLWORK = PD_SQLWORK + ", " + sName + " = False"
                                Case Else
                                    PD_SQLWORK = PD_SQLWORK + ", " + sName + " = null"
                            End Select
                        Else
                            Select Case .Columns(I).DataType.Name
                                Case "String"
                                    PD_SQLWORK = PD_SQLWORK + ", " + sName + " = '" + .Rows(iPos).Item(I).ToString.Replace("'", "''") + "'"
                                Case "DateTime", "Date"
                                    PD_SQLWORK = PD_SQLWORK + ", " + sName + " = #" + CStr(DirectCast(.Rows(iPos).Item(I), Date)) + "#"
                                Case Else
                                    PD_SQLWORK = PD_SQLWORK + ", " + sName + " = " + .Rows(iPos).Item(I).ToString
                            End Select
                        End If
                    End If
                Next

                ' Substring(1) drops the leading comma. The row is matched on WorkNo. The
                ' completion message appears only if ExecuteNonQuery does not throw.
                PD_command_DATA.CommandText = "Update DHData Set " + PD_SQLWORK.Substring(1) + " Where W_No = " + WorkNo.ToString
                PD_command_DATA.ExecuteNonQuery()
                PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name,
                                      "Function" + PF_XMLSTRING_INDEX("History"),
                                      "Item" + PF_XMLSTRING_INDEX("HistorySave"),
                                      "MsgBox" + PF_XMLSTRING_INDEX("EditEnd"))

            Catch ex As Exception
                MsgBox("更新エラー" + Err.Description)
            End Try
        End With

        '行がない場合は、終わり
        If PD_SYSTEM_SETTING.sLinesCheck = False Then
            ' Without line records, the only step left is to close the data connection.
            If PD_connection_DATA.State = ConnectionState.Open Then PD_connection_DATA.Close()
        Else

            '現在の行履歴番号を持ってくる
            Dim dtLines As New DataTable
            ' Line rows are read from DWDataLines over the work connection and ordered by L_No.
            ' They are written to DHDataLines over the data connection.
            PD_SQLWORK = "SELECT * FROM DWDataLines WHERE W_No=" + PD_DATATABLE_WORK.Rows(iPos).Item("W_No").ToString + " ORDER BY L_No"

            Try
                ' If the read fails, dtLines stays empty and no line rows are written.
                PD_adapter_WORK = New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_WORK)
                PD_adapter_WORK.Fill(dtLines)
            Catch ex As Exception
                MsgBox("読込エラー" + Err.Description)
            End Try

            With dtLines
                If .Rows.Count > 0 Then
                    ' The {0} placeholder is filled with the loop index, not with the row's stored
                    ' L_No. Lines therefore match by position: the third row read (I=2) updates or
                    ' inserts L_No 2.
                    PD_SQLWORK = "SELECT Count(*) as Rcd FROM DHDataLines WHERE (W_No = " + WorkNo.ToString + ") And (L_No = {0})"
                    Dim sList As String
                    Dim sListVal As String
                    IEnd_i = .Rows.Count - 1
                    IEnd_ii = .Columns.Count - 1
                    For I = 0 To IEnd_i
                        sList = ""
                        sListVal = ""
                        PD_command_DATA.CommandText = String.Format(PD_SQLWORK, I.ToString)
                        ' When a DHDataLines row with this W_No and position already exists, it is
                        ' updated. Otherwise a new row is inserted.
                        If DirectCast(PD_command_DATA.ExecuteScalar, Integer) > 0 Then
                            'データがあった場合
                            Try
                                For II = 0 To IEnd_ii
                                    sName = .Columns(II).ColumnName
                                    '空白の場合、nullで書換

                                    If .Rows(I).Item(II).ToString = "" Then
                                        Select Case .Columns(II).DataType.Name
                                            Case "Boolean"
                                                sListVal = sListVal + ", " + sName + " = False"
                                            Case Else
                                                sListVal = sListVal + ", " + sName + " = null"
                                        End Select
                                    Else

                                        'キー項目以外のデータ
                                        If sName <> "AutoNo" AndAlso sName <> "W_No" AndAlso sName <> "D_No" AndAlso sName <> "L_No" Then
                                            Select Case .Columns(II).DataType.Name
                                                Case "String"
                                                    sListVal = sListVal + ", " + sName + " = '" + .Rows(I).Item(II).ToString.Replace("'", "''") + "'"
                                                Case "DateTime", "Date"
                                                    sListVal = sListVal + ", " + sName + " = #" + .Rows(I).Item(II).ToString + "#"
                                                Case Else
                                                    sListVal = sListVal + ", " + sName + " = " + .Rows(I).Item(II).ToString
                                            End Select
                                        End If
                                    End If
                                Next
                                ' Substring(1) removes the leading comma. The row to update is
                                ' chosen by WorkNo and the position I.
                                PD_command_DATA.CommandText = "update DHDataLines set " + sListVal.Substring(1) + " where (W_No = " + WorkNo.ToString + ") and (L_No = " + I.ToString + ")"
                                PD_command_DATA.ExecuteNonQuery()
                            Catch ex As Exception
                                MsgBox("更新エラー" + Err.Description)
                            End Try
                        Else
                            '履歴コードが無い場合
                            Try
                                For II = 0 To IEnd_ii
                                    sName = .Columns(II).ColumnName
                                    ' Empty values are left out of the insert, so those columns
                                    ' get whatever the table supplies.
                                    If .Rows(I).Item(II).ToString = "" Then Continue For
                                    Select Case sName
                                        ' AutoNo is never inserted. W_No takes WorkNo, L_No takes
                                        ' the position I, and D_No is copied unquoted from the
                                        ' row.
                                        Case "AutoNo"
                                        Case "W_No"
                                            sList = sList + ", " + sName
                                            sListVal = sListVal + ", " + WorkNo.ToString
                                        Case "D_No"
                                            sList = sList + ", " + sName
                                            sListVal = sListVal + ", " + .Rows(I).Item(II).ToString
                                        Case "L_No"
                                            sList = sList + ", " + sName
                                            sListVal = sListVal + ", " + I.ToString
                                        Case Else
                                            sList = sList + ", " + sName
                                            Select Case .Columns(II).DataType.Name
                                                Case "String"
                                                    sListVal = sListVal + ", '" + .Rows(I).Item(II).ToString.Replace("'", "''") + "'"
                                                Case "DateTime", "Date"
                                                    sListVal = sListVal + ", #" + .Rows(I).Item(II).ToString + "#"
                                                Case Else
                                                    sListVal = sListVal + ", " + .Rows(I).Item(II).ToString
                                            End Select
                                    End Select
                                Next
                                ' If every value in the row is empty, sList stays empty and
                                ' Substring(1) throws. The Catch below reports that as an add
                                ' error.
                                PD_command_DATA.CommandText = "insert into DHDataLines ( " + sList.Substring(1) + ") values ( " + sListVal.Substring(1) + ") "
                                PD_command_DATA.ExecuteNonQuery()
                            Catch ex As Exception
                                MsgBox("追加エラー" + Err.Description)
                            End Try
                        End If
                    Next
                    ' The data connection is closed here only when line rows were read. The
                    ' earlier close handles the case without line records.
                    If PD_connection_DATA.State = ConnectionState.Open Then PD_connection_DATA.Close()
                End If
            End With
        End If
    End Sub

End Class
