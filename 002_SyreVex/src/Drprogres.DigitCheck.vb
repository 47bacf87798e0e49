' Builds a one-row summary table for a source data table: for each column it keeps the longest
' string, the latest date or the largest number found in any row. It then does the same for the
' matching lines table. The menu code in BasConst.PD_SYORI.sMenuRet picks the DW, DH or DM tables.
' DigitData and DigitDataLines are dropped and recreated from the source's columns, seeded with
' one row, and filled by comparing every source row against that row. The result is written back
' through an OleDbDataAdapter whose OleDbCommandBuilder supplies the UPDATE, with a progress bar
' tracking the rows.
Imports System.Data.OleDb
Partial Public Class Drprogres
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs two independent passes, the main table and then the lines table, each skipped when its
    ''' source has no rows. It ends by closing the form with DialogResult.OK.
    ''' </summary>
    Private Sub Sretdigitcheck()
        Dim comin As System.Data.OleDb.OleDbDataAdapter
        Dim dtbl As New DataTable
        Dim cbDigit As System.Data.OleDb.OleDbCommandBuilder
        Dim st As DataTable
        Dim tRow As DataRow
        ' Only MS0201 reads through the work connection. MS0301 and every other code use the data
        ' connection, and any unrecognised code falls through to DMData.
        Select Case BasConst.PD_SYORI.sMenuRet
            Case "MS0201"
                BasConst.PD_SQLWORK = "Select * From DWData Order By D_No"
                comin = New OleDbDataAdapter(BasConst.PD_SQLWORK, BasConst.PD_connection_WORK)
                comin.Fill(dtbl)
            Case "MS0301"
                BasConst.PD_SQLWORK = "Select * From DHData Order By D_No"
                comin = New OleDbDataAdapter(BasConst.PD_SQLWORK, BasConst.PD_connection_DATA)
                comin.Fill(dtbl)
            Case Else
                BasConst.PD_SQLWORK = "Select * From DMData Order By D_No"
                comin = New OleDbDataAdapter(BasConst.PD_SQLWORK, BasConst.PD_connection_DATA)
                comin.Fill(dtbl)
        End Select
        'DtblとDigitDataテーブルを比較する
        Dim ss As String = Nothing
        ' With an empty source this whole block is skipped, including the drops, so any DigitData
        ' and DigitDataLines from an earlier run are left as they were.
        If 0 < dtbl.Rows.Count Then
            With progressBar1
                .Minimum = 0
                .Maximum = dtbl.Rows.Count
                .Value = 0
                .Visible = True
            End With
            'DigitData に新規登録（DigitData を全消去して１行のみ作成する）
            If (basOledb.PF_TABLEEXISTS("DigitData", giNM, Nothing, False)) Then
                BasConst.PD_SQLWORK = "Drop Table DigitData"
                basOledb.PF_EXECUTENONQUERY(BasConst.PD_SQLWORK, giNM, False)
            End If
            If (basOledb.PF_TABLEEXISTS("DigitDataLines", giNM, Nothing, False)) Then
                BasConst.PD_SQLWORK = "Drop Table DigitDataLines"
                basOledb.PF_EXECUTENONQUERY(BasConst.PD_SQLWORK, giNM, False)
            End If
            If (basOledb.PF_TABLEEXISTS("DigitData", giNM, Nothing, False) = False) Then
                BasConst.PD_SQLWORK = ""
                ' Builds the column list from the source schema. For example, source columns
                ' AutoNo, D_No and Name give "AutoNo  INTEGER IDENTITY(1,1) PRIMARY KEY,D_No
                ' Integer,Name NvarChar(255) Null". Any other column becomes text whatever its
                ' source type, so dates and numbers are stored as strings.
                For i As Integer = 0 To dtbl.Columns.Count - 1
                    If BasConst.PD_SQLWORK <> "" Then
                        BasConst.PD_SQLWORK = BasConst.PD_SQLWORK & ","
                    End If
                    Select Case dtbl.Columns(i).ColumnName()
                        Case "AutoNo"
                            BasConst.PD_SQLWORK = BasConst.PD_SQLWORK & dtbl.Columns(i).ColumnName &
                                  "  INTEGER IDENTITY(1,1) PRIMARY KEY"
                        Case "D_No"
                            BasConst.PD_SQLWORK = BasConst.PD_SQLWORK & dtbl.Columns(i).ColumnName & " Integer"
                        Case Else
                            BasConst.PD_SQLWORK = BasConst.PD_SQLWORK & dtbl.Columns(i).ColumnName & " NvarChar(255) Null"
                    End Select
                Next
                BasConst.PD_SQLWORK = "CREATE TABLE DigitData(" & BasConst.PD_SQLWORK & ")"
                basOledb.PF_EXECUTENONQUERY(BasConst.PD_SQLWORK, giNM, False)
                ' This single seeded row, with D_No = 1, is the row that every comparison below
                ' reads and overwrites.
                BasConst.PD_SQLWORK = "INSERT INTO DigitData ( D_No ) Values (1) "
                basOledb.PF_EXECUTENONQUERY(BasConst.PD_SQLWORK, giNM, False)
            End If

            BasConst.PD_SQLWORK = "Select * From DigitData"
            ' The table was created through giNM but is read through PD_connection_DATA, so both
            ' must reach the same database for the seeded row to be found.
            comin = New OleDbDataAdapter(BasConst.PD_SQLWORK, BasConst.PD_connection_DATA)
            ' The builder supplies the UPDATE that comin.Update(st) uses below; cbDigit is not read
            ' otherwise.
            cbDigit = New OleDbCommandBuilder(comin)
            st = New DataTable
            Call comin.Fill(st)
            ' Reseeds and reloads when the table already existed, so the creation block and its
            ' insert were skipped, and it has no rows. The loop below indexes row 0 and needs it
            ' to exist.
            If st.Rows.Count = 0 Then
                BasConst.PD_SQLWORK = "INSERT INTO DigitData ( D_No ) Values (1)"
                basOledb.PF_EXECUTENONQUERY(BasConst.PD_SQLWORK, giNM, False)

                BasConst.PD_SQLWORK = "Select * From DigitData"
                comin = New OleDbDataAdapter(BasConst.PD_SQLWORK, BasConst.PD_connection_DATA)
                cbDigit = New OleDbCommandBuilder(comin)
                st = New DataTable
                Call comin.Fill(st)
            End If
            For ii As Integer = 0 To dtbl.Rows.Count - 1
                For jj As Integer = 0 To dtbl.Columns.Count - 1
                    ' Null source values are skipped, so a missing value never replaces a stored
                    ' one.
                    If dtbl.Rows(ii).Item(jj) Is DBNull.Value Then Continue For
                    ss = dtbl.Columns(jj).ColumnName()
                    Select Case ss
                        ' AutoNo is left alone because it is the identity key of the summary row.
                        Case ("AutoNo")
                        Case Else
                            ' The first non-null value seen for a column is taken as-is, with no
                            ' comparison.
                            If st.Rows(0).Item(ss) Is DBNull.Value Then
                                st.Rows(0).Item(ss) = dtbl.Rows(ii).Item(jj)
                            Else
                                ' The comparison is chosen by the source column's type, while the
                                ' stored side is read back as text. For strings, a stored "AB" (2
                                ' bytes by P_SJis) loses to "ABCD" (4 bytes). On equal byte counts
                                ' the earlier value stays.
                                Select Case dtbl.Columns(jj).DataType.ToString()
                                    Case "System.String"
                                        If BasConst.P_SJis.GetByteCount(st.Rows(0).Item(ss).ToString) <
                                            BasConst.P_SJis.GetByteCount(dtbl.Rows(ii).Item(jj).ToString) Then
                                            st.Rows(0).Item(ss) = dtbl.Rows(ii).Item(jj)
                                        End If
                                    Case "System.DateTime"
                                        ' The stored text is parsed back with CDate, so the
                                        ' DateTime's string form must round-trip. The later date
                                        ' wins.
                                        If 0 > CDate(st.Rows(0).Item(ss).ToString) _
                                            .CompareTo(CDate(dtbl.Rows(ii).Item(jj).ToString)) Then
                                            st.Rows(0).Item(ss) = dtbl.Rows(ii).Item(jj)
                                        End If
                                    ' Booleans are never compared, so the first non-null Boolean
                                    ' stays.
                                    Case "System.Boolean"

                                    Case Else
                                        ' Other types are compared as Double. A stored "12.5" is
                                        ' kept against 7 and replaced by 20. Text that CDbl cannot
                                        ' parse throws here.
                                        If CDbl(st.Rows(0).Item(ss).ToString) < CDbl(dtbl.Rows(ii).Item(jj).ToString) Then
                                            st.Rows(0).Item(ss) = dtbl.Rows(ii).Item(jj)
                                        End If
                                End Select
                            End If
                    End Select
                Next
                With progressBar1
                    .Value = .Value + 1
                End With
                ' Fires at ii = 0, 200, 400 and so on, letting the form repaint and the progress
                ' bar show while the loop runs on the UI thread.
                If ii Mod 200 = 0 Then
                    Application.DoEvents()
                End If
            Next
            ' EndEdit commits the edits. Update then sends the builder's UPDATE for the one
            ' modified row, located by its AutoNo key.
            st.Rows(0).EndEdit()
            comin.Update(st)
        End If

        ' This pass runs whether or not the DigitData pass ran.
        Dim flg As Boolean = False
        Select Case BasConst.PD_SYORI.sMenuRet
            Case "MS0201"
                flg = basOledb.PF_TABLEEXISTS("DWDataLines", giNM, Nothing, False)
            Case "MS0301"
                flg = basOledb.PF_TABLEEXISTS("DHDataLines", giNM, Nothing, False)
            Case Else
                flg = basOledb.PF_TABLEEXISTS("DMDataLines", giNM, Nothing, False)
        End Select
        If flg Then
            dtbl = New DataTable
            Select Case BasConst.PD_SYORI.sMenuRet
                Case "MS0201"
                    BasConst.PD_SQLWORK = "Select * From DWDataLines Order By D_No"
                    comin = New OleDbDataAdapter(BasConst.PD_SQLWORK, BasConst.PD_connection_WORK)
                    comin.Fill(dtbl)
                Case "MS0301"
                    BasConst.PD_SQLWORK = "Select * From DHDataLines Order By D_No"
                    comin = New OleDbDataAdapter(BasConst.PD_SQLWORK, BasConst.PD_connection_DATA)
                    comin.Fill(dtbl)
                Case Else
                    BasConst.PD_SQLWORK = "Select * From DMDataLines Order By D_No"
                    comin = New OleDbDataAdapter(BasConst.PD_SQLWORK, BasConst.PD_connection_DATA)
                    comin.Fill(dtbl)
            End Select
            If 0 < dtbl.Rows.Count Then
                ' The label text comes from the run-message XML, looked up by this form's name,
                ' the labelBackup item and the DigitCheckLines text entry.
                labelBackup.Text = basXML.PF_GETXMLSELECTNODES(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Control",
                                                               "Item" & basXML.PF_XMLSTRING_INDEX("labelBackup"),
                                                               "Text" & basXML.PF_XMLSTRING_INDEX("DigitCheckLines"),
                                                               Nothing, Nothing, Nothing, Nothing, Nothing, Nothing).InnerText
                With progressBar1
                    .Minimum = 0
                    .Maximum = dtbl.Rows.Count
                    .Value = 0
                    .Visible = True
                End With
                ' DigitDataLines is dropped again here because the earlier drop happens only when
                ' the main source had rows.
                If (basOledb.PF_TABLEEXISTS("DigitDataLines", giNM, Nothing, False)) Then
                    BasConst.PD_SQLWORK = "Drop Table DigitDataLines"
                    basOledb.PF_EXECUTENONQUERY(BasConst.PD_SQLWORK, giNM, False)
                End If
                'DigitDataLines が無ければ作成する
                If (basOledb.PF_TABLEEXISTS("DigitDataLines", giNM, Nothing, False) = False) Then
                    BasConst.PD_SQLWORK = ""
                    For i As Integer = 0 To dtbl.Columns.Count - 1
                        If BasConst.PD_SQLWORK <> "" Then
                            BasConst.PD_SQLWORK = BasConst.PD_SQLWORK & ","
                        End If
                        Select Case dtbl.Columns(i).ColumnName()
                            Case "AutoNo"
                                BasConst.PD_SQLWORK = BasConst.PD_SQLWORK & dtbl.Columns(i).ColumnName &
                                  "  INTEGER IDENTITY(1,1) PRIMARY KEY"
                            ' In the lines table, W_No is also kept as an integer alongside D_No.
                            Case "D_No", "W_No"
                                BasConst.PD_SQLWORK = BasConst.PD_SQLWORK & dtbl.Columns(i).ColumnName & " Integer"
                            Case Else
                                BasConst.PD_SQLWORK = BasConst.PD_SQLWORK & dtbl.Columns(i).ColumnName & " NvarChar(255) Null"
                        End Select
                    Next
                    BasConst.PD_SQLWORK = "CREATE TABLE DigitDataLines(" & BasConst.PD_SQLWORK & ")"
                    basOledb.PF_EXECUTENONQUERY(BasConst.PD_SQLWORK, giNM, False)
                End If

                BasConst.PD_SQLWORK = "Select * From DigitDataLines"
                comin = New OleDbDataAdapter(BasConst.PD_SQLWORK, BasConst.PD_connection_DATA)
                cbDigit = New OleDbCommandBuilder(comin)
                st = New DataTable
                Call comin.Fill(st)
                If st.Rows.Count = 0 Then
                    ' Unlike DigitData, this seed row is added through the adapter. It sets D_No
                    ' and L_No, so the source lines table must have both columns or these
                    ' assignments throw.
                    tRow = st.NewRow
                    tRow("D_No") = 1
                    tRow("L_No") = 1
                    st.Rows.Add(tRow)
                    comin.Update(st)

                    ' Reloads so that row 0 carries the AutoNo the database generated. The
                    ' builder's UPDATE needs that key to locate the row when writing back below.
                    BasConst.PD_SQLWORK = "Select * From DigitDataLines"
                    comin = New OleDbDataAdapter(BasConst.PD_SQLWORK, BasConst.PD_connection_DATA)
                    cbDigit = New OleDbCommandBuilder(comin)
                    st = New DataTable
                    Call comin.Fill(st)
                End If
                ' Same keep-the-widest rules as the DigitData loop: nulls and AutoNo are skipped,
                ' first values are taken, and strings, dates and numbers are compared as above.
                For ii As Integer = 0 To dtbl.Rows.Count - 1
                    For jj As Integer = 0 To dtbl.Columns.Count - 1
                        If dtbl.Rows(ii).Item(jj) Is DBNull.Value Then Continue For
                        ss = dtbl.Columns(jj).ColumnName()
                        Select Case ss
                            Case ("AutoNo")
                            Case Else
                                If st.Rows(0).Item(ss) Is DBNull.Value Then
                                    st.Rows(0).Item(ss) = dtbl.Rows(ii).Item(jj)
                                Else
                                    Select Case dtbl.Columns(jj).DataType.ToString()
                                        Case "System.String"
                                            If BasConst.P_SJis.GetByteCount(st.Rows(0).Item(ss).ToString) <
                                                BasConst.P_SJis.GetByteCount(dtbl.Rows(ii).Item(jj).ToString) Then
                                                st.Rows(0).Item(ss) = dtbl.Rows(ii).Item(jj)
                                            End If
                                        Case "System.DateTime"
                                            If 0 > CDate(st.Rows(0).Item(ss).ToString) _
                                            .CompareTo(CDate(dtbl.Rows(ii).Item(jj).ToString)) Then
                                                st.Rows(0).Item(ss) = dtbl.Rows(ii).Item(jj)
                                            End If
                                        Case "System.Boolean"

                                        Case Else
                                            If CDbl(st.Rows(0).Item(ss).ToString) < CDbl(dtbl.Rows(ii).Item(jj).ToString) Then
                                                st.Rows(0).Item(ss) = dtbl.Rows(ii).Item(jj)
                                            End If
                                    End Select
                                End If
                        End Select
                    Next
                    With progressBar1
                        .Value = .Value + 1
                    End With
                    If ii Mod 200 = 0 Then
                        Application.DoEvents()
                    End If
                Next
                st.Rows(0).EndEdit()
                ' Writes the accumulated lines summary row back in one UPDATE after all source
                ' rows are scanned.
                comin.Update(st)
            End If
        End If
        ' Returns OK even when both sources were empty and nothing was written.
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub
End Class
