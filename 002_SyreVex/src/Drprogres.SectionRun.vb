' Runs the sectioning step for the owner form's records. It picks a sort mode from the section
' type and print order, sizes the progress bar from message-list counts, drops the work tables
' left by any earlier run, and hands the work to Ssectiondowork on a background task. After that
' task it adds the section columns to the owner's dgvSelect grid, copies each record's print order
' from MailData into DWData, and rebinds the grid to a query that marks section boundaries. Normal
' completion, cancellation and a failed final query all end at dpEND, which closes and disposes
' this dialog with DialogResult set to OK or Cancel.
Imports SyreVex.BasForm

Partial Public Class Drprogres
    Inherits System.Windows.Forms.Form

    Private Async Function Sretsectionrun() As Task
        '   ＳＱＬ文字列を作成

        Dim ybno_field As String = YbnoField
        Dim iStartNo As Integer = 0
        Dim work As String = Ybkuwake
        Dim stargetid As String = ""
        Dim targetid As String
        ' Substring(5) drops the first five characters, so "radioMailKeso" becomes "MailKeso" and
        ' the message lookup and Ssectiondowork both get the bare section name.
        If work.Contains("radio") Then
            targetid = work.Substring(5)
        Else
            targetid = work
        End If
        Dim xmlList As Xml.XmlNodeList = basXML.PF_GETXMLSELECTNODELIST(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "DrSection", "Source" & basXML.PF_XMLSTRING_INDEX(targetid), "Text", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
        ' S_STEPS is added to rather than assigned, so the progress maximum also keeps whatever
        ' count it held before this call, plus a fixed 14 on top of this list's count.
        S_STEPS += xmlList.Count + 14
        ' Each branch pairs an sMODE value with the Sort message list named in it. The section
        ' type is tested before PrintOrderby, so MailKeso with radioPages still gets mode 6, not
        ' 3. A MailYamato type tests only for radioPages, so any other order gives mode 2.
        Dim sMODE As Integer = 0
        If Ybkuwake.Contains("MailYamato") Then
            If "radioPages" = PrintOrderby Then
                sMODE = 1
                xmlList = basXML.PF_GETXMLSELECTNODELIST(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "DrSection", "Source" & basXML.PF_XMLSTRING_INDEX("SortYMTPages"), "Text", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            Else
                sMODE = 2
                xmlList = basXML.PF_GETXMLSELECTNODELIST(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "DrSection", "Source" & basXML.PF_XMLSTRING_INDEX("SortYMTNumber"), "Text", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            End If
        ElseIf Ybkuwake = "MailKeso" OrElse Ybkuwake = "radioMailKeso" Then
            sMODE = 6
            xmlList = basXML.PF_GETXMLSELECTNODELIST(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "DrSection", "Source" & basXML.PF_XMLSTRING_INDEX("SortKesoNumber"), "Text", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
        ElseIf Ybkuwake = "MailZipSiwake" OrElse Ybkuwake = "radioMailZipSiwake" Then
            sMODE = 7
            xmlList = basXML.PF_GETXMLSELECTNODELIST(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "DrSection", "Source" & basXML.PF_XMLSTRING_INDEX("SortZipSiwakeNumber"), "Text", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
        Else
            Select Case PrintOrderby
                Case "radioPages"
                    sMODE = 3
                    xmlList = basXML.PF_GETXMLSELECTNODELIST(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "DrSection", "Source" & basXML.PF_XMLSTRING_INDEX("SortPages"), "Text", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                Case "radioLevel"
                    sMODE = 4
                    xmlList = basXML.PF_GETXMLSELECTNODELIST(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "DrSection", "Source" & basXML.PF_XMLSTRING_INDEX("SortBunrui"), "Text", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                Case "radioKeso"
                    sMODE = 6
                    xmlList = basXML.PF_GETXMLSELECTNODELIST(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "DrSection", "Source" & basXML.PF_XMLSTRING_INDEX("SortKesoNumber"), "Text", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                Case Else
                    sMODE = 5
                    xmlList = basXML.PF_GETXMLSELECTNODELIST(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "DrSection", "Source" & basXML.PF_XMLSTRING_INDEX("SortNumber"), "Text", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            End Select
        End If
        ' Only the mode's Sort list is counted here; the target's own message count was already
        ' added above.
        S_STEPS += xmlList.Count
        labelBackup.Text = "区分作業中"

        ' The connection is opened only when closed, because opening an already open
        ' OleDbConnection throws.
        If PD_connection_WORK.State = ConnectionState.Closed Then
            PD_connection_WORK.Open()                                      'データベース接続
        End If
        Dim pintCnt As Integer = 0
        PD_SQLWORK = "Select Count([D_No]) As 件数 From DWData Where ([" & ybno_field & "] Is Null)"
        pintCnt = CInt(basOledb.PF_EXECUTESCALAR(PD_SQLWORK, giGR, True))

        Me.Cursor = Cursors.WaitCursor
        ' The bar runs from 1 to the accumulated S_STEPS, and ProgressBar throws if Value is set
        ' outside that range.
        Me.progressBar1.Minimum = 1
        Me.progressBar1.Maximum = S_STEPS
        Me.progressBar1.Value = 1
        Me.progressBar1.Visible = True

        '-----テーブル存在チェック
        If basOledb.PF_TABLEEXISTS("MailData", giGR, Nothing, True) = True Then
            '削除
            PD_SQLWORK = "Drop Table MailData"
            ' The six work tables are dropped so that nothing from an earlier run survives.
            ' MailData is read back after the work step by the PrintNo update and by the grid
            ' query.
            basOledb.PF_EXECUTENONQUERY(PD_SQLWORK, giGR, True)
        End If

        '-----テーブル存在チェック
        If basOledb.PF_TABLEEXISTS("MailTotal", giGR, Nothing, True) = True Then
            '削除
            PD_SQLWORK = "Drop Table MailTotal"
            basOledb.PF_EXECUTENONQUERY(PD_SQLWORK, giGR, True)
        End If

        '-----テーブル存在チェック
        If basOledb.PF_TABLEEXISTS("MailDataSort", giGR, Nothing, True) = True Then
            '削除
            PD_SQLWORK = "Drop Table MailDataSort"
            basOledb.PF_EXECUTENONQUERY(PD_SQLWORK, giGR, True)

        End If

        '-----テーブル存在チェック
        If basOledb.PF_TABLEEXISTS("MailTotalSort", giGR, Nothing, True) = True Then
            '削除
            PD_SQLWORK = "Drop Table MailTotalSort"
            basOledb.PF_EXECUTENONQUERY(PD_SQLWORK, giGR, True)

        End If

        '-----テーブル存在チェック
        If basOledb.PF_TABLEEXISTS("wKuwakeNoSet", giGR, Nothing, True) = True Then
            '削除
            PD_SQLWORK = "Drop Table wKuwakeNoSet"
            basOledb.PF_EXECUTENONQUERY(PD_SQLWORK, giGR, True)

        End If
        '-----テーブル存在チェック
        If basOledb.PF_TABLEEXISTS("wPageSet", giGR, Nothing, True) = True Then
            '削除
            PD_SQLWORK = "Drop Table wPageSet"
            basOledb.PF_EXECUTENONQUERY(PD_SQLWORK, giGR, True)

        End If

        ' Comparing a String with Nothing treats Nothing as an empty string, so the work, grid and
        ' rebinding run only when Ybkuwake is not empty. Otherwise the method goes straight to the
        ' completion message.
        If Nothing <> work Then
            Dim adapter As OleDb.OleDbDataAdapter
            Dim datatable As DataTable

            ' When YbkuwakeRule is on and MailSectionMove exists on the auxiliary connection, each
            ' non-null MoveNumber adds a clause to stargetid that Ssectiondowork receives.
            If YbkuwakeRule = True Then
                If basOledb.PF_TABLEEXISTS("MailSectionMove", 2, Nothing, False) = True Then
                    adapter = New OleDb.OleDbDataAdapter("Select * From MailSectionMove Where MoveNumber Is Not Null", PDCONNECTION_HOJYO)

                    datatable = New DataTable
                    adapter.Fill(datatable)


                    If 0 < datatable.Rows.Count Then
                        For IopNo As Integer = 0 To datatable.Rows.Count - 1
                            ' Each clause excludes Digit5 values ending in that number. For
                            ' example, MoveNumber 12 appends " And Digit5 Not Like '%12'". Single
                            ' quotes are doubled to stay inside the SQL literal.
                            stargetid += " And Digit5 Not Like '%" & datatable.Rows(IopNo).Item("MoveNumber").ToString.Replace("'", "''") & "'"
                        Next
                    End If

                    datatable.Dispose()
                    adapter.Dispose()

                End If
            End If

            '補助情報の一意属性を取得し補助情報の更新
            Dim progress As New Progress(Of Integer)(AddressOf Sprogress)
            ' The work runs on a pool thread so the dialog stays responsive. Progress(Of Integer)
            ' was created on the UI thread, so its Sprogress callbacks are posted back there and
            ' may touch controls.
            Dim ret As Integer = Await Task.Run(Of Integer)(
                Function()
                    Return Ssectiondowork(progress, Me.S_TOKEN, 1, iStartNo, stargetid, targetid, ybno_field, sMODE, PrNumOfKuwake)
                End Function)
            ' A cancelled run skips the grid and table updates entirely and leaves through dpEND
            ' with DialogResult Cancel.
            If Me.S_TOKEN.IsCancellationRequested Then
                Me.DialogResult = DialogResult.Cancel
                GoTo dpEND
            End If

            Try
                ' Missing columns are inserted at fixed positions on the left of the owner's grid.
                ' Their DataPropertyName matches the fields of the query below, so they fill once
                ' the grid is rebound.
                Dim dgvView As CS_DATAGRIDVIEW = CustomOwnerForm.Controls("dgvSelect")
                Dim fontstyle = dgvView.Font
                If dgvView.Columns.Contains("PrintNo") = False Then
                    Dim findcol As New DataGridViewTextBoxColumn()
                    With findcol
                        .Name = "PrintNo"
                        .HeaderText = "印刷順番"
                        .DataPropertyName = "PrintNo"
                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                        .Width = PF_FORM_STRINGSIZE(FRSelectBox, fontstyle, 9, Nothing).Width
                        .ReadOnly = True
                        .SortMode = DataGridViewColumnSortMode.Automatic
                    End With
                    dgvView.Columns.Insert(0, findcol)
                End If

                If dgvView.Columns.Contains("KuwakeNo") = False Then
                    Dim findcol As New DataGridViewTextBoxColumn()

                    With findcol
                        .Name = "KuwakeNo"
                        .HeaderText = "区分番号"
                        .DataPropertyName = "KuwakeNo"
                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                        .Width = PF_FORM_STRINGSIZE(FRSelectBox, fontstyle, 9, Nothing).Width
                        .ReadOnly = True
                        .SortMode = DataGridViewColumnSortMode.Automatic
                    End With
                    dgvView.Columns.Insert(1, findcol)
                End If
                ' Only the first row of PD_DATATABLE_SECTIONSET is read, so that table needs at
                ' least one row. The Kugiri column is added only when its SectionKugiriPos is not
                ' "0".
                If "0" <> BasConst.PD_DATATABLE_SECTIONSET.Rows(0).Item("SectionKugiriPos").ToString Then
                    If dgvView.Columns.Contains("Kugiri") = False Then

                        Dim findcol As New DataGridViewTextBoxColumn()
                        With findcol
                            .Name = "Kugiri"
                            .HeaderText = "区分区切"
                            .DataPropertyName = "Kugiri"
                            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                            .Width = PF_FORM_STRINGSIZE(FRSelectBox, fontstyle, 9, Nothing).Width
                            .ReadOnly = True
                            .SortMode = DataGridViewColumnSortMode.Automatic
                        End With
                        dgvView.Columns.Insert(2, findcol)
                    End If
                End If
                If dgvView.Columns.Contains("KuwakeKubun") = False Then
                    Dim findcol As New DataGridViewTextBoxColumn()
                    With findcol
                        .Name = "KuwakeKubun"
                        .HeaderText = "区分分類"
                        .DataPropertyName = "KuwakeKubun"
                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                        .Width = PF_FORM_STRINGSIZE(FRSelectBox, fontstyle, 9, Nothing).Width
                        .ReadOnly = True
                        .SortMode = DataGridViewColumnSortMode.Automatic
                    End With
                    ' The position shifts by one when Kugiri exists. For example, with Kugiri
                    ' present the order is PrintNo, KuwakeNo, Kugiri, KuwakeKubun and then
                    ' YamatoCode.
                    If dgvView.Columns.Contains("Kugiri") = False Then
                        dgvView.Columns.Insert(2, findcol)
                    Else
                        dgvView.Columns.Insert(3, findcol)
                    End If
                End If
                If Ybkuwake.Contains("MailYamato") OrElse Ybkuwake.Contains("MailZipSiwake") Then
                    If dgvView.Columns.Contains("YamatoCode") = False Then
                        Dim findcol As New DataGridViewTextBoxColumn()
                        With findcol
                            .Name = "YamatoCode"
                            .HeaderText = "着店/仕分CD"
                            .DataPropertyName = "YamatoCode"
                            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                            .Width = PF_FORM_STRINGSIZE(FRSelectBox, fontstyle, 12, Nothing).Width
                            .ReadOnly = True
                            .SortMode = DataGridViewColumnSortMode.Automatic
                        End With
                        If dgvView.Columns.Contains("Kugiri") = False Then
                            dgvView.Columns.Insert(3, findcol)
                        Else
                            dgvView.Columns.Insert(4, findcol)
                        End If
                    End If
                End If
                dgvView = Nothing
            Catch ex As Exception
                ' A failure while adding columns is only written to the console, and the run
                ' continues to the table update.
                Console.WriteLine("Grid:" & ex.Message.ToString)

            End Try
            ' Fill appends to existing rows, so the table is cleared first to keep rows from an
            ' earlier run out of the grid.
            PD_DATATABLE_DATA.Clear()
            Try
                ' PrintNo is added to DWData when missing. The inner join then updates only
                ' records that have a MailData row, so the others keep their previous PrintNo or
                ' stay Null.
                If True = basOledb.PF_TABLE_FIELDCHECK("DWData", "PrintNo", 1, Nothing) Then
                Else
                    PD_SQLWORK = "Alter Table DWData Add Column PrintNo Integer Null"
                    basOledb.PF_EXECUTENONQUERY(PD_SQLWORK, giGR, False)
                End If
                PD_SQLWORK = "UPDATE DWData INNER JOIN MailData ON DWData.D_No = MailData.Mail_D_No SET DWData.PrintNo = [MailData].[PrintNo]"
                basOledb.PF_EXECUTENONQUERY(PD_SQLWORK, giGR, False)
                Dim kugiriTxt1 As String = ""
                Dim kugiriTxt2 As String = ""
                Dim kugiriflag As String = "+"

                ' kugiriTxt1 is the Kugiri text when the neighbouring row has the same section
                ' number, and kugiriTxt2 is the text when it differs. Positions 1 and 2 mark only
                ' boundaries, 3 and 4 use the first and second characters of CustomKugiriMoji, and
                ' a blank setting shows the section number itself. Mid past the end returns an
                ' empty string, so a one-character setting gives '' as the second text.
                Select Case CustomKugiriPos
                    Case 0
                        '区切り無し
                        kugiriTxt1 = "''"
                        kugiriTxt2 = "''"
                    Case 1, 2
                        kugiriTxt1 = "''"
                        If "" = CustomKugiriMoji.ToString Then
                            kugiriTxt2 = "MailData.kuwakeNo"
                        Else
                            kugiriTxt2 = "'" & CustomKugiriMoji.ToString.Replace("'", "''") & "'"
                        End If
                        If 1 = CustomKugiriPos Then
                            kugiriflag = "-"

                        Else
                            kugiriflag = "+"
                        End If
                    Case 3, 4
                        If "" = CustomKugiriMoji.ToString Then
                            kugiriTxt1 = "''"
                            kugiriTxt2 = "MailData.kuwakeNo"
                        Else
                            kugiriTxt1 = "'" & Mid(CustomKugiriMoji.ToString, 1, 1).Replace("'", "''") & "'"
                            kugiriTxt2 = "'" & Mid(CustomKugiriMoji.ToString, 2, 1).Replace("'", "''") & "'"
                        End If
                        If 3 = CustomKugiriPos Then
                            kugiriflag = "-"
                        Else
                            kugiriflag = "+"
                        End If
                End Select
                ' TB1 is the neighbour row whose PrintNo is one more ("+1") or one less ("-1").
                ' For example, at position 2 with "*", row 5 in section 3 is compared with row 6
                ' in section 4 and gets "*", marking a section's last row; "-" marks its first row
                ' instead. The first or last row has no neighbour, so the comparison with Null
                ' falls to kugiriTxt2.
                PD_SQLWORK = "Select DWData.*, MailData.KuwakeNo, MailData.KuwakeKubun, MailData.YamatoCode, IIF(TB1.kuwakeNo = MailData.kuwakeNo, " & kugiriTxt1 & ", " & kugiriTxt2 & ") As Kugiri From MailData As TB1 Right Join (DWData Inner Join MailData On DWData.D_No=MailData.Mail_D_No) On TB1.PrintNo = MailData.PrintNo " & kugiriflag & 1
                PD_SQLWORK += " Order By MailData.PrintNo, D_No"
                ' The adapter uses the work connection opened before the run, and the rows come
                ' out in print order, with D_No breaking ties.
                PD_adapter_WORK = New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_WORK)
                PD_adapter_WORK.Fill(PD_DATATABLE_DATA)
                Dim dgvView As CS_DATAGRIDVIEW = CustomOwnerForm.Controls("dgvSelect")
                ' Unbound first: Mono's grid binds the columns that Fill adds to its table only on a new data source.
                dgvView.DataSource = Nothing
                dgvView.DataSource = PD_DATATABLE_DATA
                dgvView = Nothing
            Catch ex As Exception
                Console.WriteLine("Table:" & ex.Message.ToString)
                ' A failed update or query cancels the dialog instead of showing the completion
                ' message.
                Me.DialogResult = DialogResult.Cancel
                GoTo dpEND
            End Try
        End If
        Me.Cursor = Cursors.Default
        Me.progressBar1.Visible = False
        'メッセージ表示
        Call basXML.PF_XMLMSGBOX(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "DrSection", "MsgBox" & basXML.PF_XMLSTRING_INDEX("Complete"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
        ' Only buttons placed directly on the owner form are re-enabled; buttons nested inside
        ' containers are not in this collection.
        For Each ctl As Control In CustomOwnerForm.Controls
            If TypeOf (ctl) Is Button Then
                ctl.Enabled = True
            End If
        Next
        ' After OK is set, execution falls through to dpEND, so success also closes and disposes
        ' this dialog.
        Me.DialogResult = Windows.Forms.DialogResult.OK

dpEND:
        Me.Close()
        Me.Dispose()
    End Function

End Class
