Partial Public Class Drprogres
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Appends one line to an error list CSV (the _ErrCheck files of the imports), in Shift_JIS.
    ''' </summary>
    Private Sub Stextrec(ByVal sFileName As String, ByVal sLine As String)
        System.IO.File.AppendAllText(sFileName, sLine & vbCrLf, System.Text.Encoding.GetEncoding("Shift_JIS"))
    End Sub

    ''' <summary>
    ''' Runs PD_command_WORK's insert for file row intRow. A failed insert is a row error in the error
    ''' list sFileName: the row's text once (intErrRow keeps the last row written, intErrCount counts the
    ''' rows), then the message.
    ''' </summary>
    Private Sub SInsertRow(ByVal sFileName As String, ByVal intRow As Integer, ByVal sLine As String, ByVal sRowText As String, ByRef intErrRow As Integer, ByRef intErrCount As Integer)
        Try
            PD_command_WORK.ExecuteNonQuery()
        Catch exExec As Exception
            If intRow <> intErrRow Then
                Stextrec(sFileName, (intRow + 1).ToString & sLine & "," & sRowText)
                intErrRow = intRow
                intErrCount += 1
            End If
            Stextrec(sFileName, (intRow + 1).ToString & sLine & ",," & exExec.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Copies the checked import rows of WInport (sColumns, every column but AutoNo) into the menu's
    ''' table: DRData (MS0101, the reserve list FRFind opens), DWData (MS0201), DSData (MS0601) in the
    ''' work database; DHData (MS0301), DYData (MS6701) or DMData (MS0401) in the data database. With
    ''' lines on, WInportLines goes to the table's Lines, and every line no field was mapped to
    ''' (bLineUse False) gets its empty row, as a new card's lines do. The callers leave both
    ''' connections open.
    ''' </summary>
    Private Sub SGetAddRcd(ByVal dtField As DataTable, ByVal sColumns As String, ByVal bLines As Boolean, ByVal bLineUse() As Boolean, ByVal adpLines As OleDb.OleDbDataAdapter, ByVal dtLines As DataTable)
        Dim sTable As String = "DMData"
        Dim iMdb As Byte = giNM
        Select Case PD_SYORI.sMenuRet
            Case "MS0101" : sTable = "DRData" : iMdb = giGR
            Case "MS0201" : sTable = "DWData" : iMdb = giGR
            Case "MS0601" : sTable = "DSData" : iMdb = giGR
            Case "MS0301" : sTable = "DHData"
            Case "MS6701" : sTable = "DYData"
        End Select
        ' The data database reads the work tables by file name, as the duplicate check does.
        Dim sFrom As String = If(iMdb = giGR, "", "[" & PD_SYSTEM_SETTING.sWorkFolder & "_work.mdb].")
        PF_EXECUTENONQUERY("INSERT INTO " & sTable & " (" & sColumns & ") SELECT " & sColumns & " FROM " & sFrom & "WInport ORDER BY AutoNo", iMdb, True)
        If Not bLines Then Exit Sub

        Dim sLineColumns As String = ""
        Dim sKeys As String = ""
        For Each col As DataColumn In dtLines.Columns
            Select Case col.ColumnName
                Case "AutoNo"
                    Continue For
                Case "D_No", "W_No", "Update_No"
                    sKeys &= "," & col.ColumnName
            End Select
            sLineColumns &= "," & col.ColumnName
        Next
        If sLineColumns = "" Then Exit Sub
        sLineColumns = sLineColumns.Substring(1)
        PF_EXECUTENONQUERY("INSERT INTO " & sTable & "Lines (" & sLineColumns & ") SELECT " & sLineColumns & " FROM " & sFrom & "WInportLines", iMdb, True)
        For iLine As Integer = 1 To bLineUse.Length - 1
            If Not bLineUse(iLine) Then
                PF_EXECUTENONQUERY("INSERT INTO " & sTable & "Lines (L_No" & sKeys & ") SELECT " & iLine & sKeys & " FROM " & sFrom & "WInport", iMdb, True)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Recalculate all (FRReserve "AllSum"): the formulas of CustomDatatable (SMKeisan) over the rows
    ''' of the reserve, as Sretrecalucu does over the selection. FRReserve saves them.
    ''' </summary>
    Private Sub Sretallsum()
        Dim dtData As DataTable = PD_DATATABLE_DATA
        PD_DATATABLE_DATA = PD_DATATABLE_RESERVE
        Sretrecalucu()
        PD_DATATABLE_DATA = dtData
    End Sub

    ''' <summary>
    ''' The cleansing result (DrDataCleanResult "DataOutput"): PD_DATATABLE_DATACLEAN under the columns
    ''' of the owner's grid, to .csv (.txt tab-separated) or to Excel (.xls, .xlsx) on a sheet named
    ''' by the screen's title.
    ''' </summary>
    Private Sub SretdatacleanOUTPUT()
        CS_DGV = CType(CustomOwnerForm.Controls("DgvData"), DataGridView)
        CustomDatatable = PD_DATATABLE_DATACLEAN
        CustomSetSheetName = CustomOwnerForm.Text
        Sgridsave(IO.Path.GetExtension(CustomSetFileName).ToLower.StartsWith(".xls"))
    End Sub

    ' The reference data (MS6201, SHFDataList) and the selection data (MS6101, SHFDropList): the
    ' list on the screen (CustomDatatable) out and in.
    Private Sub Sretreferencesaveexcel()
        Sgridsave(True)
    End Sub

    Private Sub Sretreferencesavetext()
        Sgridsave(False)
    End Sub

    Private Sub Sretreferencegettext()
        Slistget(False)
    End Sub

    Private Sub Sretreferencegetexcel()
        Slistget(True)
    End Sub

    Private Sub Sretcombosaveexcel()
        Sgridsave(True)
    End Sub

    Private Sub Sretcombosavetext()
        Sgridsave(False)
    End Sub

    Private Sub Sretcombogettext()
        Slistget(False)
    End Sub

    Private Sub SretcombogetexcelL()
        Slistget(True)
    End Sub

    ''' <summary>
    ''' Writes the rows of CustomDatatable under the visible columns of the grid CS_DGV (the header row
    ''' holds their texts) through the export of Drdatareadwrite: Sretsaveexcel, or Sretsavetext as
    ''' quoted Shift_JIS text, comma-separated (tab-separated for a .txt file).
    ''' </summary>
    Private Sub Sgridsave(ByVal bExcel As Boolean)
        Dim dtData As DataTable = PD_DATATABLE_DATA
        ' Rows deleted on the screen and not saved yet stay out.
        PD_DATATABLE_DATA = New DataView(CustomDatatable).ToTable
        CustomDatatable = New DataTable
        With CustomDatatable.Columns
            .Add("FDsp") : .Add("FName") : .Add("FType") : .Add("FLine", GetType(Integer))
        End With
        For Each col As DataGridViewColumn In CS_DGV.Columns.Cast(Of DataGridViewColumn).OrderBy(Function(c) c.DisplayIndex)
            If col.Visible AndAlso col.DataPropertyName <> "" Then CustomDatatable.Rows.Add(col.HeaderText, col.DataPropertyName, "", 0)
        Next
        CustomHeaderCheck = True
        If bExcel Then
            Sretsaveexcel()
        Else
            CustomKugiriMoji = If(IO.Path.GetExtension(CustomSetFileName).ToLower = ".txt", vbTab, ",")
            CustomQuotation = """"
            CustomEncode = "Shift_JIS"
            Sretsavetext()
        End If
        PD_DATATABLE_DATA = dtData
    End Sub

    ''' <summary>
    ''' Reads a file that Sgridsave wrote (the sheet CustomSetSheetName of an Excel file) into the list
    ''' on the screen, CustomDatatable, which the screen saves: the first row is the header, the values
    ''' go in order into the columns after ID, ListNo and ListNam, and each row gets the list's number
    ''' and name.
    ''' </summary>
    Private Sub Slistget(ByVal bExcel As Boolean)
        Dim lRows As New List(Of String())
        Try
            If bExcel Then
                Dim dtSheet As New DataTable
                Dim sExt As String = If(CustomSetFileName.ToLower.EndsWith(".xlsx"), "Excel 12.0 Xml", "Excel 8.0")
                Using oConnectionE As New OleDb.OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & CustomSetFileName & ";Extended Properties=""" & sExt & ";HDR=No""")
                    Call New OleDb.OleDbDataAdapter("Select * From [" & CustomSetSheetName & "$]", oConnectionE).Fill(dtSheet)
                End Using
                For Each dr As DataRow In dtSheet.Rows
                    lRows.Add(dr.ItemArray.Select(Function(o) o.ToString).ToArray)
                Next
            Else
                Using tfp As New FileIO.TextFieldParser(CustomSetFileName, System.Text.Encoding.GetEncoding("Shift_JIS"))
                    tfp.SetDelimiters(If(IO.Path.GetExtension(CustomSetFileName).ToLower = ".txt", vbTab, ","))
                    tfp.HasFieldsEnclosedInQuotes = True
                    While Not tfp.EndOfData
                        lRows.Add(tfp.ReadFields)
                    End While
                End Using
            End If

            progressBar1.Maximum = lRows.Count
            progressBar1.Visible = True
            For i As Integer = 1 To lRows.Count - 1
                Dim dr As DataRow = CustomDatatable.NewRow
                dr("ListNo") = CustomBunruiNo
                dr("ListNam") = CustomBunruiTitle
                For j As Integer = 0 To Math.Min(lRows(i).Length, CustomDatatable.Columns.Count - 3) - 1
                    If lRows(i)(j) <> "" Then dr(j + 3) = lRows(i)(j)
                Next
                CustomDatatable.Rows.Add(dr)
                progressBar1.Value = i + 1
            Next
        Catch ex As Exception
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "MsgBox" & PF_XMLSTRING_INDEX(If(bExcel, "ErrExcelFileOpen", "ErrTextFileOpen")))
            CustomSet = clsdRProgres.CustomSet.Stop_
        End Try
        Me.Close()
    End Sub

    ''' <summary>
    ''' The backup: every file of the data folder (its sub-folders too) is copied into the folder
    ''' sFolder + the "BackUp" text + yyyyMMdd, which FMMain.FBackupChk reads back (a second backup on
    ''' the same day replaces the first); of those folders the newest CustomCount stay.
    ''' </summary>
    Private Sub Sretbackup(ByVal sFolder As String)
        Dim sSection As String = PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Text" & PF_XMLSTRING_INDEX("BackUp")).InnerText
        Dim sBackup As String = IO.Path.Combine(sFolder, sSection & Now.ToString("yyyyMMdd"))
        Try
            Dim sFiles() As String = IO.Directory.GetFiles(PD_SYSTEM_SETTING.sDataFolder, "*", IO.SearchOption.AllDirectories)
            progressBar1.Maximum = sFiles.Length
            progressBar1.Visible = True
            If IO.Directory.Exists(sBackup) Then IO.Directory.Delete(sBackup, True)
            For Each sFile As String In sFiles
                Application.DoEvents()
                If S_CANCEL = True Then
                    IO.Directory.Delete(sBackup, True)
                    Exit Sub
                End If
                labelFileName.Text = IO.Path.GetFileName(sFile)
                Dim sTo As String = IO.Path.Combine(sBackup, sFile.Substring(PD_SYSTEM_SETTING.sDataFolder.Length))
                IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(sTo))
                IO.File.Copy(sFile, sTo, True)
                progressBar1.Value += 1
            Next
            Dim sDirs() As String = IO.Directory.GetDirectories(sFolder, sSection & "*")
            Array.Sort(sDirs)
            For i As Integer = 0 To sDirs.Length - CustomCount - 1
                IO.Directory.Delete(sDirs(i), True)
            Next
        Catch ex As Exception
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "MsgBox" & PF_XMLSTRING_INDEX("ErrBackUp"))
            CustomSet = clsdRProgres.CustomSet.Stop_
        Finally
            Me.Close()
        End Try
    End Sub

    ''' <summary>
    ''' The Excel export of Drdatareadwrite, as Sretsavetext does for text: the header row of FDsp, then
    ''' one row per record of PD_DATATABLE_DATA (a field with FLine n from the record's n-th detail
    ''' line) on the sheet CustomSetSheetName, whose other sheets an existing workbook keeps. Values
    ''' keep their type. ClosedXML writes the Excel 2007 format only, so an .xls name gets that too
    ''' (Excel opens it after a warning; the imports read it).
    ''' </summary>
    Private Sub Sretsaveexcel()
        Dim sKey As String = If(PD_SYORI.sMenuRet = "MS0401", "D_No", "W_No")
        Dim dtLines As New DataTable
        If 0 < CustomDatatable.Select("FLine > 0").Length Then
            Select Case PD_SYORI.sMenuRet
                Case "MS0401"
                    Call New OleDb.OleDbDataAdapter("Select * From DMDataLines", PD_connection_DATA).Fill(dtLines)
                Case "MS0301"
                    Call New OleDb.OleDbDataAdapter("Select * From DHDataLines", PD_connection_DATA).Fill(dtLines)
                Case Else
                    Call New OleDb.OleDbDataAdapter("Select * From DWDataLines", PD_connection_WORK).Fill(dtLines)
            End Select
        End If

        progressBar1.Maximum = PD_DATATABLE_DATA.Rows.Count + 1
        progressBar1.Visible = True
        Try
            Dim wb As ClosedXML.Excel.XLWorkbook
            Try
                wb = New ClosedXML.Excel.XLWorkbook(New IO.MemoryStream(IO.File.ReadAllBytes(CustomSetFileName)))
            Catch ex As Exception
                ' No file yet, or one of Excel 97-2003 that ClosedXML cannot read.
                wb = New ClosedXML.Excel.XLWorkbook
            End Try
            Using wb
                Dim sSheet As String = CustomSetSheetName.TrimEnd("$"c)
                If wb.Worksheets.Contains(sSheet) Then wb.Worksheets.Delete(sSheet)
                Dim ws As ClosedXML.Excel.IXLWorksheet = wb.Worksheets.Add(sSheet)
                For j As Integer = 0 To CustomDatatable.Rows.Count - 1
                    ws.Cell(1, j + 1).Value = CustomDatatable.Rows(j)("FDsp").ToString
                Next
                For i As Integer = 0 To PD_DATATABLE_DATA.Rows.Count - 1
                    If i Mod 100 = 0 Then Application.DoEvents()
                    If S_CANCEL = True Then Exit Sub
                    Dim lineRows() As DataRow = Nothing
                    If dtLines.Columns.Contains(sKey) Then lineRows = dtLines.Select(sKey & " = " & PD_DATATABLE_DATA.Rows(i)(sKey).ToString, "L_No")
                    For j As Integer = 0 To CustomDatatable.Rows.Count - 1
                        Dim sSource As String = CustomDatatable.Rows(j)("FName").ToString
                        Dim iLine As Integer = CInt(CustomDatatable.Rows(j)("FLine")) - 1
                        Dim oValue As Object = Nothing
                        If iLine < 0 Then
                            oValue = PD_DATATABLE_DATA.Rows(i)(sSource)
                        ElseIf iLine < lineRows.Length Then
                            oValue = lineRows(iLine)(sSource)
                        End If
                        If Not IsDBNull(oValue) Then ws.Cell(i + 2, j + 1).Value = ClosedXML.Excel.XLCellValue.FromObject(oValue)
                    Next
                    progressBar1.Value = i + 2
                Next
                Using st As IO.FileStream = IO.File.Create(CustomSetFileName)
                    wb.SaveAs(st)
                End Using
            End Using
        Catch ex As Exception
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "MsgBox" & PF_XMLSTRING_INDEX("ErrExcelFileSave"))
            CustomSet = clsdRProgres.CustomSet.Stop_
        Finally
            Me.Close()
        End Try
    End Sub

End Class
