' Two long-running database jobs for this progress form, both working through the shared BasConst
' connection and settings. Sretworknoset renumbers the DHData rows to 1..N in their current W_No
' order and carries the new numbers into DHDataLines. It then stores the next free number in
' SSSetting and closes the form with OK, setting CustomSet to Complete or Stop_. Ssectiondowork
' runs a fixed series of SQL statements read from the run-message XML, then a section-specific
' list and a sort list chosen by order number. It reports a running step counter after each
' statement and can stop between statements on cancellation, and it overwrites BasConst.PD_SQLWORK
' for every statement it runs.
Imports System.Threading
Imports System.Xml

Partial Public Class Drprogres
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Loads all DHData rows into memory, gives each its row position plus one as the new W_No, and
    ''' moves matching DHDataLines rows to the same number. The changes are written back through the
    ''' adapter in batches, and the progress bar advances one step per row.
    ''' </summary>
    Private Sub Sretworknoset()
        Try
            Dim sSQL As String = ""
                Dim dtData As New DataTable
                ' The DRData and DRDataLines deletes run only when the DRData table exists.
                ' DRDataLines is cleared only if sLinesCheck is also set.
                If PF_TABLEEXISTS("DRData", giGR, Nothing, False) = True Then
                    sSQL = "Delete * From DRData"
                    PF_EXECUTENONQUERY(sSQL, giGR, False)
                    If PD_SYSTEM_SETTING.sLinesCheck = True Then
                        sSQL = "Delete * From DRDataLines"
                        PF_EXECUTENONQUERY(sSQL, giGR, False)
                    End If
                End If
                ' Ordering by W_No keeps the relative order, so old numbers 5, 9 and 12 become 1,
                ' 2 and 3.
                sSQL = "Select * From DHData Order By W_No"
                Dim daData As New OleDb.OleDbDataAdapter(sSQL, PD_connection_DATA)
                daData.Fill(dtData)

                Dim llwrkno As Integer = 0
                Dim w_no As Integer = 0
                Dim SaveCnt As Integer = 0

                Me.labelBackup.Text = "作業連番再設定中"
                With Me.progressBar1
                    .Minimum = 0
                    ' Maximum equals the row count and Value rises by one per row, so the bar ends
                    ' exactly full. With no rows it stays at 0.
                    .Maximum = dtData.Rows.Count
                    .Value = 0
                    .Visible = True
                End With
                Application.DoEvents()

                ' The adapter's Update calls use PD_connection_DATA, so the connection is opened
                ' here if needed and closed again after the loop.
                If Not (PD_connection_DATA.State = System.Data.ConnectionState.Closed) Then

                Else
                    PD_connection_DATA.Open()
                End If

                ' The command builder supplies the UPDATE command that daData.Update needs. For
                ' that reason it is disposed only after the final Update below.
                With New OleDb.OleDbCommandBuilder(daData)
                    'データベースに更新を反映する
                    For w_no = 0 To dtData.Rows.Count - 1
                        ' A row with an empty W_No is still given its new number, but it has no
                        ' lines to move.
                        If Not (dtData.Rows(w_no)("W_No").ToString() = "") Then
                            ' The string is converted implicitly to Integer. A non-numeric W_No
                            ' throws, which ends the whole job through the Catch block.
                            llwrkno = dtData.Rows(w_no)("W_No").ToString()

                            'DHDataLines
                            'データベースないの情報を書き換え
                            sSQL = "Update DHDataLines Set W_No=" & -(w_no + 1) & " Where W_No=" & llwrkno
                            ' For example, the row at index 1 with old W_No 9 moves its lines from
                            ' 9 to -2. They stay negative until the statement after the loop flips
                            ' them.
                            PF_EXECUTENONQUERY(sSQL, giNM, True)
                        End If
                        dtData.Rows(w_no)("W_No") = w_no + 1
                        SaveCnt += 1
                        ' Every 2000 changed rows are flushed to the database. The rows after the
                        ' last full batch are written by the final Update after the loop.
                        If SaveCnt = 2000 Then
                            SaveCnt = 0
                            daData.Update(dtData)
                        End If
                        Me.progressBar1.Value += 1
                    Next

                    ' Lines were moved to negated numbers in the loop so that no line is matched
                    ' twice; they are turned back to the new positive numbers here.
                    sSQL = "Update DHDataLines Set W_No=-W_No Where W_No<0"
                    PF_EXECUTENONQUERY(sSQL, giNM, True)

                    ' Complete is set before the final Update and the SSSetting write. If either
                    ' of those throws, the Catch block replaces it with Stop_.
                    Me.CustomSet = clsdRProgres.CustomSet.Complete
                    daData.Update(dtData)
                    .Dispose()
                    dtData = Nothing
                    daData.Dispose()
                    ' After the For loop finishes, w_no equals the row count, so the stored value
                    ' is count + 1. Three rows store 4, and an empty table stores 1.
                    sSQL = "Update SSSetting Set WORKNO_COUNT=" & w_no + 1
                    PF_EXECUTENONQUERY(sSQL, giNM, True)
                End With
                If PD_connection_DATA.State = System.Data.ConnectionState.Open Then
                    PD_connection_DATA.Close()
                End If
        Catch ex As Exception
            ' On any failure the state becomes Stop_. Batches already flushed and DHDataLines
            ' updates already executed are not undone here.
            Me.CustomSet = clsdRProgres.CustomSet.Stop_
            If BasConst.PD_connection_DATA.State = System.Data.ConnectionState.Open Then
                BasConst.PD_connection_DATA.Close()
            End If
        End Try
        ' The dialog closes with OK on both success and failure. Callers have to read CustomSet to
        ' tell the two apart.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' Writes the value straight to the bar. A value outside Minimum..Maximum makes the ProgressBar
    ''' throw ArgumentOutOfRangeException.
    ''' </summary>
    Private Sub Sprogress(ByVal percent As Integer)
        Me.progressBar1.Value = percent
    End Sub

    ''' <summary>
    ''' Runs each statement in turn against giGR: 14 fixed steps, then the statements for sSection,
    ''' then the sort statements for iOrderNo. After each statement it reports n1 and increments it.
    ''' The return value is the next unused counter value, whether the run finished, was cancelled
    ''' or failed.
    ''' </summary>
    Private Function Ssectiondowork(ByVal progress As System.IProgress(Of Integer), ByVal ct As System.Threading.CancellationToken,
                                             ByVal n1 As Integer, ByVal n2 As Integer, ByVal sExclude As String, ByVal sSection As String,
                                   ByVal stritemname As String, ByVal iOrderNo As Integer, ByVal NumOfKuwake As String) As Integer
        Try
                ' Each step looks up the statement text under DspMessage/DrSection using the key
                ' "Source" plus the index returned for the given name.
                BasConst.PD_SQLWORK = PF_GETXMLSELECTNODES(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", _
                                                                 "DrSection", "Source" & PF_XMLSTRING_INDEX("MailData"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing).InnerText
                PF_EXECUTENONQUERY(BasConst.PD_SQLWORK, giGR, True)
                ' The check comes after the statement has already run. Exit Try skips all
                ' remaining steps and the Catch block and goes straight to Return n1.
                If ct.IsCancellationRequested Then
                    Exit Try
                End If
                ' Reporting before incrementing means n1 always holds the next value to report.
                progress.Report(n1)
                n1 = n1 + 1

                BasConst.PD_SQLWORK = PF_GETXMLSELECTNODES(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", _
                                                                 "DrSection", "Source" & PF_XMLSTRING_INDEX("MailTotal"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing).InnerText
                PF_EXECUTENONQUERY(BasConst.PD_SQLWORK, giGR, True)
                If ct.IsCancellationRequested Then
                    Exit Try
                End If
                progress.Report(n1)
                n1 = n1 + 1

                BasConst.PD_SQLWORK = PF_GETXMLSELECTNODES(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", _
                                                                 "DrSection", "Source" & PF_XMLSTRING_INDEX("MailDataSort"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing).InnerText
                PF_EXECUTENONQUERY(BasConst.PD_SQLWORK, giGR, True)
                If ct.IsCancellationRequested Then
                    Exit Try
                End If
                progress.Report(n1)
                n1 = n1 + 1

                BasConst.PD_SQLWORK = PF_GETXMLSELECTNODES(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", _
                                                                 "DrSection", "Source" & PF_XMLSTRING_INDEX("MailTotalSort"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing).InnerText
                PF_EXECUTENONQUERY(BasConst.PD_SQLWORK, giGR, True)
                If ct.IsCancellationRequested Then
                    Exit Try
                End If
                progress.Report(n1)
                n1 = n1 + 1

                ' DataInsert1 is the only fixed step that also receives the _MAILNO_ substitution.
                BasConst.PD_SQLWORK = PF_GETXMLSELECTNODES(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", _
                                                                 "DrSection", "Source" & PF_XMLSTRING_INDEX("DataInsert1"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing).InnerText _
                                                                         .Replace("_NumOfKuwake_", NumOfKuwake)
                ' The item name is wrapped in square brackets so it stands as one identifier in
                ' the Access SQL, even if it contains spaces.
                BasConst.PD_SQLWORK = Replace(BasConst.PD_SQLWORK, "_MAILNO_", "[" & stritemname & "]")
                PF_EXECUTENONQUERY(BasConst.PD_SQLWORK, giGR, True)
                If ct.IsCancellationRequested Then
                    Exit Try
                End If
                progress.Report(n1)
                n1 = n1 + 1

                BasConst.PD_SQLWORK = PF_GETXMLSELECTNODES(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", _
                                                                 "DrSection", "Source" & PF_XMLSTRING_INDEX("DataInsert2"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing).InnerText _
                                                                         .Replace("_NumOfKuwake_", NumOfKuwake)
                PF_EXECUTENONQUERY(BasConst.PD_SQLWORK, giGR, True)
                If ct.IsCancellationRequested Then
                    Exit Try
                End If
                progress.Report(n1)
                n1 = n1 + 1

                ' The fixed steps run in this order: MailData, MailTotal, MailDataSort,
                ' MailTotalSort, then DataInsert1, 2, 2.5 and 3 to 9. That is 14 steps, so n1
                ' grows by 14 before the section list.
                BasConst.PD_SQLWORK = PF_GETXMLSELECTNODES(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", _
                                                                 "DrSection", "Source" & PF_XMLSTRING_INDEX("DataInsert2.5"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing).InnerText _
                                                                         .Replace("_NumOfKuwake_", NumOfKuwake)
                PF_EXECUTENONQUERY(BasConst.PD_SQLWORK, giGR, True)
                If ct.IsCancellationRequested Then
                    Exit Try
                End If
                progress.Report(n1)
                n1 = n1 + 1

                BasConst.PD_SQLWORK = PF_GETXMLSELECTNODES(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", _
                                                                 "DrSection", "Source" & PF_XMLSTRING_INDEX("DataInsert3"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing).InnerText _
                                                                         .Replace("_NumOfKuwake_", NumOfKuwake)
                PF_EXECUTENONQUERY(BasConst.PD_SQLWORK, giGR, True)
                If ct.IsCancellationRequested Then
                    Exit Try
                End If
                progress.Report(n1)
                n1 = n1 + 1

                BasConst.PD_SQLWORK = PF_GETXMLSELECTNODES(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", _
                                                                 "DrSection", "Source" & PF_XMLSTRING_INDEX("DataInsert4"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing).InnerText _
                                                                         .Replace("_NumOfKuwake_", NumOfKuwake)
                PF_EXECUTENONQUERY(BasConst.PD_SQLWORK, giGR, True)
                If ct.IsCancellationRequested Then
                    Exit Try
                End If
                progress.Report(n1)
                n1 = n1 + 1

                BasConst.PD_SQLWORK = PF_GETXMLSELECTNODES(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", _
                                                                 "DrSection", "Source" & PF_XMLSTRING_INDEX("DataInsert5"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing).InnerText _
                                                                         .Replace("_NumOfKuwake_", NumOfKuwake)
                PF_EXECUTENONQUERY(BasConst.PD_SQLWORK, giGR, True)
                If ct.IsCancellationRequested Then
                    Exit Try
                End If
                progress.Report(n1)
                n1 = n1 + 1

                BasConst.PD_SQLWORK = PF_GETXMLSELECTNODES(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", _
                                                                 "DrSection", "Source" & PF_XMLSTRING_INDEX("DataInsert6"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing).InnerText _
                                                                         .Replace("_NumOfKuwake_", NumOfKuwake)
                PF_EXECUTENONQUERY(BasConst.PD_SQLWORK, giGR, True)
                If ct.IsCancellationRequested Then
                    Exit Try
                End If
                progress.Report(n1)
                n1 = n1 + 1

                BasConst.PD_SQLWORK = PF_GETXMLSELECTNODES(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", _
                                                                 "DrSection", "Source" & PF_XMLSTRING_INDEX("DataInsert7"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing).InnerText _
                                                                         .Replace("_NumOfKuwake_", NumOfKuwake)
                PF_EXECUTENONQUERY(BasConst.PD_SQLWORK, giGR, True)
                If ct.IsCancellationRequested Then
                    Exit Try
                End If
                progress.Report(n1)
                n1 = n1 + 1

                BasConst.PD_SQLWORK = PF_GETXMLSELECTNODES(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", _
                                                                 "DrSection", "Source" & PF_XMLSTRING_INDEX("DataInsert8"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing).InnerText _
                                                                         .Replace("_NumOfKuwake_", NumOfKuwake)
                PF_EXECUTENONQUERY(BasConst.PD_SQLWORK, giGR, True)
                If ct.IsCancellationRequested Then
                    Exit Try
                End If
                progress.Report(n1)
                n1 = n1 + 1

                BasConst.PD_SQLWORK = PF_GETXMLSELECTNODES(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", _
                                                                 "DrSection", "Source" & PF_XMLSTRING_INDEX("DataInsert9"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing).InnerText _
                                                                         .Replace("_NumOfKuwake_", NumOfKuwake)
                PF_EXECUTENONQUERY(BasConst.PD_SQLWORK, giGR, True)
                If ct.IsCancellationRequested Then
                    Exit Try
                End If
                progress.Report(n1)
                n1 = n1 + 1

                ' The section list is a node list, so each section can supply any number of
                ' statements, and each one becomes one progress step.
                Dim lNodeList As XmlNodeList
                lNodeList = PF_GETXMLSELECTNODELIST(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", _
                                                                 "DrSection", "Source" & PF_XMLSTRING_INDEX(sSection), "Text", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                ' S_STEPS holds the number of section statements only. It does not include the 14
                ' fixed steps or the sort statements.
                S_STEPS = lNodeList.Count
                For i As Integer = 0 To lNodeList.Count - 1
                    BasConst.PD_SQLWORK = lNodeList(i).InnerText _
                                                                         .Replace("_NumOfKuwake_", NumOfKuwake)

                    If BasConst.PD_SQLWORK.Contains("_MAILMDB_") Then
                        ' _MAILMDB_ becomes the bracketed path of _MailFile.mdb in the work
                        ' folder, so statements can refer to that separate database file.
                        BasConst.PD_SQLWORK = Replace(BasConst.PD_SQLWORK, "_MAILMDB_", "[" & BasConst.PD_SYSTEM_SETTING.sWorkFolder & "_MailFile.mdb]").Replace("_NumOfKuwake_", NumOfKuwake)
                    End If
                    If BasConst.PD_SQLWORK.Contains("_EXCLUDE_") Then
                        ' The exclusion text is inserted with a leading space so it does not run
                        ' into the preceding SQL word.
                        BasConst.PD_SQLWORK = Replace(BasConst.PD_SQLWORK, "_EXCLUDE_", " " & sExclude)
                    End If
                    PF_EXECUTENONQUERY(BasConst.PD_SQLWORK, giGR, True)
                    If ct.IsCancellationRequested Then
                        Exit Try
                    End If
                    progress.Report(n1)
                    n1 = n1 + 1
                Next
                ' Order numbers 1 to 4, 6 and 7 pick their own sort list. Any other value,
                ' including 5, uses SortNumber.
                Select Case iOrderNo
                    Case 1
                        lNodeList = PF_GETXMLSELECTNODELIST(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", _
                                                                         "DrSection", "Source" & PF_XMLSTRING_INDEX("SortYMTPages"), "Text", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                    Case 2
                        lNodeList = PF_GETXMLSELECTNODELIST(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", _
                                                                         "DrSection", "Source" & PF_XMLSTRING_INDEX("SortYMTNumber"), "Text", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                    Case 3
                        lNodeList = PF_GETXMLSELECTNODELIST(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", _
                                                                         "DrSection", "Source" & PF_XMLSTRING_INDEX("SortPages"), "Text", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                    Case 4
                        lNodeList = PF_GETXMLSELECTNODELIST(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", _
                                                                         "DrSection", "Source" & PF_XMLSTRING_INDEX("SortBunrui"), "Text", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                    Case 6
                        lNodeList = PF_GETXMLSELECTNODELIST(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", _
                                                                         "DrSection", "Source" & PF_XMLSTRING_INDEX("SortKesoNumber"), "Text", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                    Case 7
                        lNodeList = PF_GETXMLSELECTNODELIST(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", _
                                                                         "DrSection", "Source" & PF_XMLSTRING_INDEX("SortZipSiwakeNumber"), "Text", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                    Case Else
                        lNodeList = PF_GETXMLSELECTNODELIST(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", _
                                                                         "DrSection", "Source" & PF_XMLSTRING_INDEX("SortNumber"), "Text", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                End Select
                ' Each sort statement runs and reports progress the same way as the section
                ' statements.
                For i As Integer = 0 To lNodeList.Count - 1
                    BasConst.PD_SQLWORK = lNodeList(i).InnerText
                    If BasConst.PD_SQLWORK.Contains("_MAILMDB_") Then
                        BasConst.PD_SQLWORK = Replace(BasConst.PD_SQLWORK, "_MAILMDB_", "[" & BasConst.PD_SYSTEM_SETTING.sWorkFolder & "_MailFile.mdb]").Replace("_NumOfKuwake_", NumOfKuwake)
                    End If
                    PF_EXECUTENONQUERY(BasConst.PD_SQLWORK, giGR, True)
                    If ct.IsCancellationRequested Then
                        Exit Try
                    End If
                    progress.Report(n1)
                    n1 = n1 + 1
                Next
        Catch ex As Exception
            ' The error is only shown to the user. The function still returns the counter reached,
            ' so the caller cannot tell a failure from completion by the return value alone.
            MsgBox(Err.Description, vbOKOnly, "区分作業")
        End Try
        ' Starting from 0 with 5 section statements and 3 sort statements, a full run reports 0 to
        ' 21 and returns 22.
        Return n1
    End Function
End Class
