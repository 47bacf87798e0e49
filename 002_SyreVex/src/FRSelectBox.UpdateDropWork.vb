' Writes the grid's edits back to the databases and rebuilds the grid from the work table.
' RET_SAVE commits the pending grid edit and pushes PD_DATATABLE_DATA through PD_adapter_WORK.
' Then, depending on PD_SYORI.sMenuRet, it copies DWData and DWDataLines rows from the work file
' into DMData, DMDataLines or DHDataLines with Jet UPDATE…JOIN and INSERT…SELECT statements.
' RET_DROPWORK moves saved rows into DWData, numbers their W_No from SSSetting.WorkNo_Count and
' refills the grid. The two methods share PD_adapter_WORK and PD_DATATABLE_DATA: RET_DROPWORK
' replaces both, and RET_SAVE sends the edited table back through that adapter.
Imports SyreVex.BasConst
Imports VBBarCode4.BarCode._4
Partial Public Class FRSelectBox
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Nothing is saved while the grid is read-only. For a menu code outside the listed cases no
    ''' data is written, yet the completion message still shows when sSaveComplet is set.
    ''' </summary>
    Private Sub RET_SAVE()
        If DirectCast(Me.Controls.Item(CDGV), CS_DATAGRIDVIEW).ReadOnly Then Return
        Dim SUPDATE As String = ""
        Select Case PD_SYORI.sMenuRet
            Case "MS0401", "MS0301"
                ' The user is asked to confirm; answering No returns before any table is written.
                If vbNo = PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name,
                                       "Function" & PF_XMLSTRING_INDEX(SMENU),
                                       "Item" & PF_XMLSTRING_INDEX("Update"),
                                       "MsgBox" & PF_XMLSTRING_INDEX("Run"),
                                       Nothing, Nothing, Nothing, Nothing, Nothing, Nothing) Then Return
                ' The grid's cell edit is committed first and then the DataRow's edit is ended, so
                ' the pending value is in PD_DATATABLE_DATA before Update runs; the grid row index
                ' is used directly as the DataTable row index.
                Dim iEditRow As Integer = DirectCast(Me.Controls.Item(CDGV), CS_DATAGRIDVIEW).CurrentCell.RowIndex
                DirectCast(Me.Controls.Item(CDGV), CS_DATAGRIDVIEW).EndEdit()
                PD_DATATABLE_DATA.Rows(iEditRow).EndEdit()

                ' An OleDbCommandBuilder attached to the adapter lets Update generate INSERT,
                ' UPDATE and DELETE commands from its SELECT; it is disposed only after Update has
                ' run.
                Dim PDcommandBuilder As New System.Data.OleDb.OleDbCommandBuilder(PD_adapter_WORK)
                PD_adapter_WORK.Update(PD_DATATABLE_DATA)
                PDcommandBuilder.Dispose()
                ' When sLinesCheck is on and DWDataLines is empty, the method ends here, before
                ' the completion message.
                If PD_SYSTEM_SETTING.sLinesCheck = True Then
                    PD_SQLWORK = "Select Count(AutoNo) as 件数 From DWDataLines"
                    If "0" = PF_EXECUTESCALAR(PD_SQLWORK, 1, False) Then Exit Sub
                    PD_SQLWORK = "Select * From DWDataLines"
                    PDADAPTER_LINES = New System.Data.OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_WORK)
                    PDADAPTER_LINES.Fill(PD_DATATABLE_LINES)
                    If 0 < PD_DATATABLE_LINES.Rows.Count Then
                        ' Target lines table: DHDataLines for MS0301, DMDataLines for MS0401.
                        Dim SLINESTABLE As String = "DMDataLines"
                        If PD_SYORI.sMenuRet = "MS0301" Then
                            SLINESTABLE = "DHDataLines"
                        End If
                        SUPDATE = ""
                        Dim CLOOP As Integer
                        ' Builds the SET list from every lines column except AutoNo, D_No and
                        ' W_No; e.g. columns AutoNo, D_No, L_No, Qty give "DMDataLines.L_No =
                        ' [DWDataLines].[L_No],DMDataLines.Qty = [DWDataLines].[Qty]".
                        For CLOOP = 0 To PD_DATATABLE_LINES.Columns.Count - 1
                            Dim sColumnname As String = PD_DATATABLE_LINES.Columns(CLOOP).ColumnName
                            Select Case sColumnname
                                Case "AutoNo", "D_No", "W_No"
                                Case Else
                                    If SUPDATE <> "" Then SUPDATE &= ","
                                    SUPDATE &= SLINESTABLE & "." & PD_DATATABLE_LINES.Columns(CLOOP).ColumnName &
                                             " = [DWDataLines].[" & PD_DATATABLE_LINES.Columns(CLOOP).ColumnName & "]"
                            End Select
                        Next
                        Select Case PD_SYORI.sMenuRet
                            Case "MS0301"
                                ' The bracketed file name makes Jet read DWDataLines from the work
                                ' database. MS0301 matches lines on W_No and L_No, the other
                                ' branch on D_No and L_No, so only lines already present in the
                                ' target are updated.
                                PD_SQLWORK = "Update DHDataLines Inner Join [" & PD_SYSTEM_SETTING.sWorkFolder & "_work.mdb]" &
                                                ".[DWDataLines] On (DHDataLines.W_No = DWDataLines.W_No) And (DHDataLines.L_No = DWDataLines.L_No) Set " & SUPDATE
                                PF_EXECUTENONQUERY(PD_SQLWORK, 0, False)
                            Case Else
                                PD_SQLWORK = "Update DMDataLines Inner Join [" & PD_SYSTEM_SETTING.sWorkFolder & "_work.mdb]" &
                                     ".[DWDataLines] On (DMDataLines.D_No = DWDataLines.D_No) And (DMDataLines.L_No = DWDataLines.L_No) Set " & SUPDATE
                                PF_EXECUTENONQUERY(PD_SQLWORK, 0, False)
                        End Select
                    End If
                End If
            ' MS0201 updates existing DMData rows, inserts new ones, resets the data-number
            ' counter, then repeats the update/insert pair for lines.
            Case "MS0201"
                If vbNo = PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name,
                                       "Function" & PF_XMLSTRING_INDEX(SMENU),
                                       "Item" & PF_XMLSTRING_INDEX("Update"),
                                       "MsgBox" & PF_XMLSTRING_INDEX("Run"),
                                       Nothing, Nothing, Nothing, Nothing, Nothing, Nothing) Then Return
                Dim iEditRow As Integer = DirectCast(Me.Controls.Item(CDGV), CS_DATAGRIDVIEW).CurrentCell.RowIndex
                DirectCast(Me.Controls.Item(CDGV), CS_DATAGRIDVIEW).EndEdit()
                PD_DATATABLE_DATA.Rows(iEditRow).EndEdit()


                Dim PDcommandBuilder As New System.Data.OleDb.OleDbCommandBuilder(PD_adapter_WORK)
                PD_adapter_WORK.Update(PD_DATATABLE_DATA)
                PDcommandBuilder.Dispose()

                Dim CLOOP As Integer

                SUPDATE = ""
                Dim SINSERT As String = ""
                For CLOOP = 0 To PD_DATATABLE_DATA.Columns.Count - 1
                    Dim sColumnname As String = PD_DATATABLE_DATA.Columns(CLOOP).ColumnName
                    Select Case sColumnname
                        ' The SET list skips AutoNo, the D_No join key, W_No, Print_Date, KuwakeNo
                        ' and PrintNo, so those master values are never overwritten from DWData.
                        Case "AutoNo", "D_No", "W_No", "Print_Date", "KuwakeNo", "PrintNo"
                        Case Else
                            If SUPDATE <> "" Then SUPDATE &= ","
                            SUPDATE &= "DMData" & "." & PD_DATATABLE_DATA.Columns(CLOOP).ColumnName &
                            " = [DWData].[" & PD_DATATABLE_DATA.Columns(CLOOP).ColumnName & "]"
                    End Select
                Next
                PD_SQLWORK = "Update DMData Inner Join [" & PD_SYSTEM_SETTING.sWorkFolder & "_work.mdb]" &
                                ".[DWData] On DMData.D_No = DWData.D_No Set " & SUPDATE
                PF_EXECUTENONQUERY(PD_SQLWORK, 0, False)
                Dim SWHERECNT As String = ""
                SUPDATE = ""
                For CLOOP = 0 To PD_DATATABLE_DATA.Columns.Count - 1
                    Dim sColumnname As String = PD_DATATABLE_DATA.Columns(CLOOP).ColumnName
                    Select Case sColumnname
                        ' The insert column list keeps D_No, so inserted DMData rows carry the
                        ' work row's D_No; AutoNo is left for the database to assign.
                        Case "AutoNo", "W_No", "Print_Date", "KuwakeNo", "PrintNo"
                        Case Else
                            If SUPDATE <> "" Then SUPDATE &= ","
                            If SWHERECNT <> "" Then SWHERECNT &= ","
                            SUPDATE &= PD_DATATABLE_DATA.Columns(CLOOP).ColumnName
                            SWHERECNT &= "DWData" & "." & PD_DATATABLE_DATA.Columns(CLOOP).ColumnName
                    End Select
                Next
                ' The right join with AutoNo Is Null picks only DWData rows whose D_No has no
                ' DMData row, so rows already present are not inserted again.
                SUPDATE = "Insert Into DMData (" & SUPDATE & ")" &
                        " Select " & SWHERECNT &
                        " From DMData Right Join [" & PD_SYSTEM_SETTING.sWorkFolder & "_work.mdb].DWData" &
                        " On DMData.D_No = DWData.D_No WHERE DMData.AutoNo Is Null"
                PF_EXECUTENONQUERY(SUPDATE, 0, False)

                Dim iDataNo As String
                ' The counter is set one past the largest D_No: a maximum of 57 stores 58, and an
                ' empty scalar from an empty DMData becomes 1 and stores 2.
                iDataNo = PF_EXECUTESCALAR("Select Max(D_No) As Mx From DMData", 0, False)
                If iDataNo = "" Then iDataNo = "1"
                PF_EXECUTENONQUERY("Update SSSetting Set DATANO_COUNT = " & (CInt(iDataNo) + 1).ToString, 0, False)

                If PD_SYSTEM_SETTING.sLinesCheck = True Then
                    PD_SQLWORK = "Select Count(AutoNo) as 件数 From DWDataLines"
                    If "0" = PF_EXECUTESCALAR(PD_SQLWORK, 1, False) Then Exit Sub
                    PD_SQLWORK = "Select * From DWDataLines"
                    PDADAPTER_LINES = New System.Data.OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_WORK)
                    ' A new DataTable is filled, so rows from an earlier fill of
                    ' PD_DATATABLE_LINES are not mixed in.
                    PD_DATATABLE_LINES = New System.Data.DataTable
                    PDADAPTER_LINES.Fill(PD_DATATABLE_LINES)
                    If 0 < PD_DATATABLE_LINES.Rows.Count Then
                        Dim SLINESTABLE As String = "DMDataLines"
                        If PD_SYORI.sMenuRet = "MS0301" Then
                            SLINESTABLE = "DHDataLines"
                        End If
                        SUPDATE = ""
                        For CLOOP = 0 To PD_DATATABLE_LINES.Columns.Count - 1
                            Dim sColumnname As String = PD_DATATABLE_LINES.Columns(CLOOP).ColumnName
                            Select Case sColumnname
                                ' L_No is skipped along with the keys. The uppercase W_NO spelling
                                ' is listed so a column spelled that way is excluded as well.
                                Case "AutoNo", "D_No", "W_No", "L_No", StrConv("W_No", VbStrConv.Uppercase)
                                Case Else
                                    If SUPDATE <> "" Then SUPDATE &= ","
                                    SUPDATE &= SLINESTABLE & "." & PD_DATATABLE_LINES.Columns(CLOOP).ColumnName &
                                        " = [DWDataLines].[" & PD_DATATABLE_LINES.Columns(CLOOP).ColumnName & "]"
                            End Select
                        Next
                        PD_SQLWORK = "Update DMDataLines Inner Join [" & PD_SYSTEM_SETTING.sWorkFolder & "_work.mdb]" &
                                ".[DWDataLines] On (DMDataLines.D_No = DWDataLines.D_No) And (DMDataLines.L_No = DWDataLines.L_No) Set " & SUPDATE
                        PF_EXECUTENONQUERY(PD_SQLWORK, 0, False)
                    End If

                    ' This insert sits outside the row-count check above, so it runs whenever
                    ' DWDataLines had a nonzero count. Every column but AutoNo and W_No is copied,
                    ' so D_No and L_No are kept.
                    SWHERECNT = ""
                    SUPDATE = ""
                    For CLOOP = 0 To PD_DATATABLE_LINES.Columns.Count - 1
                        Dim sColumnname As String = PD_DATATABLE_LINES.Columns(CLOOP).ColumnName
                        Select Case sColumnname
                            Case "AutoNo", "W_No", StrConv("W_No", VbStrConv.Uppercase)
                            Case Else
                                If SUPDATE <> "" Then SUPDATE &= ","
                                If SWHERECNT <> "" Then SWHERECNT &= ","
                                SUPDATE &= PD_DATATABLE_LINES.Columns(CLOOP).ColumnName
                                SWHERECNT &= "DWDataLines" & "." & PD_DATATABLE_LINES.Columns(CLOOP).ColumnName
                        End Select
                    Next
                    ' The match is on D_No and L_No, so a work line is inserted only when
                    ' DMDataLines has no line with the same D_No and L_No yet.
                    SUPDATE = "Insert Into DMDataLines (" & SUPDATE & ")" &
                        " Select " & SWHERECNT &
                        " From DMDataLines Right Join [" & PD_SYSTEM_SETTING.sWorkFolder & "_work.mdb].DWDataLines" &
                        " On (DMDataLines.D_No = DWDataLines.D_No) And (DMDataLines.L_No = DWDataLines.L_No) WHERE DMDataLines.AutoNo Is Null"
                    PF_EXECUTENONQUERY(SUPDATE, 0, False)

                End If
        End Select
        ' Reached only when no earlier Return or Exit Sub was taken.
        If PD_SYSTEM_SETTING.sSaveComplet = True Then PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name,
                "Function" & PF_XMLSTRING_INDEX(SMENU),
                "Item" & PF_XMLSTRING_INDEX("Update"),
                "MsgBox" & PF_XMLSTRING_INDEX("Complet"),
                Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
    End Sub
    ''' <summary>
    ''' Moves rows from Save_DWData into the work DWData, gives them W_No values and rebinds the
    ''' grid. The grid handlers are removed first so rebinding the DataSource does not raise
    ''' validation, painting or change events on the grid being rebuilt; they are added back at the
    ''' end.
    ''' </summary>
    Private Sub RET_DROPWORK()
        Dim SFIELDS As String
        Dim iStartNo As Integer
        Dim iCountNo As Integer
        Dim iEndNo1 As Integer
        With DirectCast(Me.Controls.Item(CDGV), CS_DATAGRIDVIEW)
            RemoveHandler .DataError, AddressOf GridView_DataError
            RemoveHandler .CellPainting, AddressOf DgvSelect_CellPainting
            RemoveHandler .CellEnter, AddressOf DgvSelect_CellEnter
            RemoveHandler .CellValueChanged, AddressOf GridView_CellValueChanged
            RemoveHandler .CellValidated, AddressOf GridView_CellValidated
            RemoveHandler .CellValidating, AddressOf GridView_CellValidating
            RemoveHandler .EditingControlShowing, AddressOf GridView_EditingControlShowing
            RemoveHandler .RowValidating, AddressOf GridView_RowValidating
        End With
        SFIELDS = "D_No," & PD_MASKLIST_CARD
        ' IN '<folder>_work.mdb' sends the insert to the work database. Ordering by D_No appends
        ' the rows in D_No order. Save_DWData is dropped right after the copy.
        PD_SQLWORK = "INSERT INTO DWData (" & SFIELDS & ") In '" & PD_SYSTEM_SETTING.sWorkFolder & "_work.mdb' "
        PD_SQLWORK = PD_SQLWORK & " SELECT " & SFIELDS & " FROM Save_DWData "
        PD_SQLWORK = PD_SQLWORK & " Order By D_No"
        PF_EXECUTENONQUERY(PD_SQLWORK, 0, False)

        PD_SQLWORK = "Drop Table Save_DWData"
        PF_EXECUTENONQUERY(PD_SQLWORK, 0, False)

        ' iStartNo is the first AutoNo of rows still lacking a W_No, and iCountNo is how many
        ' there are; each falls back to 1 when the scalar comes back empty.
        iStartNo = 1
        If "" <> PF_EXECUTESCALAR("Select Min(AutoNo) As MinNo From DWData Where W_No Is Null", 1, False) Then
            iStartNo = CInt(PF_EXECUTESCALAR("Select Min(AutoNo) As MinNo From DWData Where W_No Is Null", 1, False))
        End If
        iCountNo = 1
        If "" <> PF_EXECUTESCALAR("Select Count(AutoNo) As CntNo From DWData Where W_No Is Null", 1, False) Then
            iCountNo = CInt(PF_EXECUTESCALAR("Select Count(AutoNo) As CntNo From DWData Where W_No Is Null", 1, False))
        End If

        ' The counter is advanced by iCountNo before numbering; e.g. WorkNo_Count 101 with 3
        ' pending rows stores 104.
        iEndNo1 = CInt(PF_EXECUTESCALAR("Select WorkNo_Count From SSSetting", 0, False))
        PD_SQLWORK = "Update SSSetting Set WorkNo_Count = " & iEndNo1 + iCountNo
        PF_EXECUTENONQUERY(PD_SQLWORK, 0, False)

        ' W_No is AutoNo shifted by (iEndNo1 - iStartNo), so the first pending row gets the old
        ' counter value: with iStartNo 5 and iEndNo1 101 the SQL is "W_No = AutoNo+96", giving
        ' 101, 102 and 103 for AutoNo 5 to 7. There is no WHERE, so every DWData row is shifted by
        ' the same offset; when the two numbers are equal, W_No simply equals AutoNo.
        PD_SQLWORK = "Update DWData Set W_No = AutoNo"
        If Not iStartNo = iEndNo1 Then
            If iEndNo1 > iStartNo Then
                PD_SQLWORK = PD_SQLWORK & "+" & CStr(iEndNo1 - iStartNo)
            Else
                PD_SQLWORK = PD_SQLWORK & "-" & CStr(iStartNo - iEndNo1)
            End If
        End If
        PF_EXECUTENONQUERY(PD_SQLWORK, 1, False)

        PD_DATATABLE_DATA = New System.Data.DataTable
        ' SODERBY is placed before D_No, so it must be empty or end with a comma. The new adapter
        ' replaces PD_adapter_WORK, through which RET_SAVE later writes the edited table.
        PD_SQLWORK = "Select * From DWData Order By " & SODERBY & "D_No"
        PD_adapter_WORK = New System.Data.OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_WORK)
        PD_adapter_WORK.Fill(PD_DATATABLE_DATA)
        With DirectCast(Me.Controls.Item(CDGV), CS_DATAGRIDVIEW)
            .DataSource = PD_DATATABLE_DATA
            Dim CDATACOUNT As Integer
            ' Print_Date stays bound but is hidden.
            For CDATACOUNT = 0 To .ColumnCount - 1
                Select Case .Columns(CDATACOUNT).DataPropertyName
                    Case "Print_Date"
                        .Columns(CDATACOUNT).Visible = False
                End Select
            Next
            ' The row header widens in steps as the row count grows: under 100 passes 4, under
            ' 1000 passes 5, under 10000 passes 6; at 10000 rows or more the width is left as it
            ' was.
            Select Case PD_DATATABLE_DATA.Rows.Count
                Case Is < 100
                    .RowHeadersWidth = BasForm.PF_STRINGWIDTH(.Font, "", 4)
                Case Is < 1000
                    .RowHeadersWidth = BasForm.PF_STRINGWIDTH(.Font, "", 5)
                Case Is < 10000
                    .RowHeadersWidth = BasForm.PF_STRINGWIDTH(.Font, "", 6)
                Case Else
            End Select
            .ScrollBars = ScrollBars.Both
        End With

        ' Stores the selection condition "D_No >= D_No of the first row" under SELECT_ID 1. That
        ' first row has the smallest D_No only when SODERBY is empty.
        PD_SQLWORK = "INSERT INTO WSELECTSTRING (SELECT_ID,SELECT_STRING) "
        PD_SQLWORK = PD_SQLWORK & "Values(1,""[DMData].[D_No] >= " _
            & PD_DATATABLE_DATA.Rows(0)("D_No").ToString & """)"
        PF_EXECUTENONQUERY(PD_SQLWORK, 1, False)

        Me.Cursor = Cursors.Default
        ' SELECTCOUNT is 1, or 0 when SSECTIONCHECK is set, and it replaces the _SELECTCOUNT_
        ' placeholder in the status text beside the row count.
        Dim SELECTCOUNT As Integer = 1
        If SSECTIONCHECK Then SELECTCOUNT -= 1
        BasForm.PS_SETSTATUS(0, SSTATUSTEXT.Replace("_ROWCOUNT_", PD_DATATABLE_DATA.Rows.Count.ToString) _
              .Replace("_SELECTCOUNT_", SELECTCOUNT.ToString))
        ' The selection operator is cleared and SFuncEnabled runs before the grid handlers are
        ' attached again.
        PD_SYORI.sSelectOperator = ""
        SFuncEnabled()
        With DirectCast(Me.Controls.Item(CDGV), CS_DATAGRIDVIEW)
            AddHandler .DataError, AddressOf GridView_DataError
            AddHandler .CellPainting, AddressOf DgvSelect_CellPainting
            AddHandler .CellEnter, AddressOf DgvSelect_CellEnter
            AddHandler .CellValueChanged, AddressOf GridView_CellValueChanged
            AddHandler .CellValidated, AddressOf GridView_CellValidated
            AddHandler .CellValidating, AddressOf GridView_CellValidating
            AddHandler .EditingControlShowing, AddressOf GridView_EditingControlShowing
            AddHandler .RowValidating, AddressOf GridView_RowValidating
        End With
    End Sub
End Class
