Imports VB = Microsoft.VisualBasic

Partial Public Class FRSelectBox
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the selection screen's data loading, printing and menu state, using PD_ globals shared
    ''' with the rest of the program and PD_SQLWORK as one reused SQL buffer. SDATASELECT fills
    ''' PD_DATATABLE_DATA according to PD_SYORI.sMenuRet; for MS0201 it builds or narrows a working
    ''' copy in DWData from the DMData tables of the configured .mdb and gives new rows W_No values
    ''' that continue the counter kept in SSSetting. SFuncEnabled should run after a load, because
    ''' it enables the main form's function menu from the loaded row count, the grid's columns and
    ''' the highest SELECT_ID in WSELECTSTRING. SPrintData turns the grid's selection or its current
    ''' sort into PD_DATATABLE_PRINT, and the remaining handlers track text box input type, filter
    ''' keys and paint row numbers.
    ''' </summary>
    Private Sub SFuncEnabled()
        '+++++++++++++++++++++++++++++++++++++++++++++++++++235
        '   'ファンクション制御
        '-----------------------------------------------------235
        If PD_DATATABLE_DATA Is Nothing Then Exit Sub
        ' Set to True when the grid has a column named KuwakeNo; the final block then applies its
        ' restrictions on top of both branches below.
        Dim wOrder As Boolean = False
        With CType(Me.Controls.Item(CDGV), CS_DATAGRIDVIEW)
            For i As Integer = 0 To .Columns.Count - 1
                If "KuwakeNo" = .Columns.Item(i).Name Then
                    wOrder = True
                End If
            Next
        End With
        ' wCnt is the highest SELECT_ID in WSELECTSTRING, or 0 when the count is "0"; the count is
        ' checked first so that Max is only read when rows exist.
        Dim wCnt As Integer
        wCnt = 0
        PD_SQLWORK = "Select Count(SELECT_ID) From WSELECTSTRING"
        If "0" = PF_EXECUTESCALAR(PD_SQLWORK, 1, False) Then
            wCnt = 0
        Else
            PD_SQLWORK = "Select Max(SELECT_ID) From WSELECTSTRING"
            wCnt = CInt(PF_EXECUTESCALAR(PD_SQLWORK, 1, False))
        End If
        ' With rows loaded, Release and AllRelease need wCnt of at least 2 and FarstRelease at
        ' least 3; for example wCnt = 2 enables Release and AllRelease but not FarstRelease.
        If 0 < PD_DATATABLE_DATA.Rows.Count Then
            For Each itm As ToolStripMenuItem In FMMain.FncMenu.Items
                Select Case itm.Name
                    Case "OrSearch"
                        itm.Enabled = False
                    Case "Release"
                        If 1 < wCnt Then
                            itm.Enabled = True
                        Else
                            itm.Enabled = False
                        End If
                    Case "AutoInput"
                        itm.Enabled = False
                    Case Else
                        itm.Enabled = True
                        Debug.Print(itm.Name)
                End Select
                ' Drop-down items are set on their own rules whatever their parent item was just
                ' set to.
                For j As Integer = 0 To itm.DropDownItems.Count - 1
                    Select Case itm.DropDownItems(j).Name
                        Case "DataInput", "DuplicateSearch"
                            itm.DropDownItems(j).Enabled = False
                        Case "FarstRelease"
                            If 2 < wCnt Then
                                itm.DropDownItems(j).Enabled = True
                            Else
                                itm.DropDownItems(j).Enabled = False
                            End If
                        Case "AllRelease"
                            If 1 < wCnt Then
                                itm.DropDownItems(j).Enabled = True
                            Else
                                itm.DropDownItems(j).Enabled = False
                            End If
                        Case "AddSelect"
                            If wOrder Then
                                itm.DropDownItems(j).Enabled = False
                            Else
                                itm.DropDownItems(j).Enabled = True
                            End If
                        Case Else
                            itm.DropDownItems(j).Enabled = True
                    End Select
                Next
            Next
            CType(Me.Controls.Item(CDGV), CS_DATAGRIDVIEW).Focus()
        Else
            ' With no rows, only Close, ConditionRec and Other stay enabled at the top level, and
            ' among drop-downs only DataInput, DuplicateSearch and NumberEdit.
            For Each itm As ToolStripMenuItem In FMMain.FncMenu.Items
                Select Case itm.Name
                    Case "Close", "ConditionRec", "Other"
                        itm.Enabled = True
                    Case Else
                        Debug.Print(itm.Name)
                        itm.Enabled = False
                End Select
                For j As Integer = 0 To itm.DropDownItems.Count - 1
                    Select Case itm.DropDownItems(j).Name
                        Case "DataInput", "DuplicateSearch", "NumberEdit"
                            itm.DropDownItems(j).Enabled = True
                        Case Else
                            itm.DropDownItems(j).Enabled = False
                    End Select
                Next
            Next
            CType(Me.Controls.Item(CDGV), CS_DATAGRIDVIEW).Focus()
        End If
        ' Applied last so it overrides both branches: Update is disabled and every drop-down
        ' except LayoutSave, LayoutReset and DataOutput is turned off; the empty Case leaves those
        ' three as set above.
        If wOrder Then
            ' The key is checked first so Enabled is never set through a lookup for an item the
            ' menu does not contain.
            If FMMain.FncMenu.Items.ContainsKey("Update") Then
                FMMain.FncMenu.Items("Update").Enabled = False
            End If
            For Each itm As ToolStripMenuItem In FMMain.FncMenu.Items
                For j As Integer = 0 To itm.DropDownItems.Count - 1
                    Select Case itm.DropDownItems(j).Name
                        Case "LayoutSave", "LayoutReset", "DataOutput"
                        Case Else
                            itm.DropDownItems(j).Enabled = False
                    End Select
                Next
            Next
        End If
    End Sub
    ''' <summary>
    ''' Fills PD_DATATABLE_DATA for the current menu. For MS0201 without a section check, an empty
    ''' operator rebuilds DWData, an operator containing "And" filters the existing DWData, and any
    ''' other operator appends matching DMData rows not yet in DWData; a section check instead joins
    ''' DWData with MailData.
    ''' </summary>
    Private Sub SDATASELECT()
        '+++++++++++++++++++++++++++++++++++++++++++++++++++235
        '   '作業ファイルの作成
        '-----------------------------------------------------235
        Dim wOLEDB1 As String = "In '" & PD_SYSTEM_SETTING.sDataFolder & PD_SYSTEM_SETTING.sMdbName & ".mdb'"
        ' Bracketed path prefix such as [folder\name.mdb]. that lets these queries address DMData
        ' and DMDataLines inside the .mdb named by the settings.
        Dim wMData As String = "[" & PD_SYSTEM_SETTING.sDataFolder & PD_SYSTEM_SETTING.sMdbName & ".mdb]."

        Select Case PD_SYORI.sMenuRet
            Case "MS0201"

                If SSECTIONCHECK = False Then

                    Dim wStopwatch As Stopwatch = Stopwatch.StartNew

                    If PD_connection_WORK.State = ConnectionState.Closed Then PD_connection_WORK.Open()
                    If PD_connection_DATA.State = ConnectionState.Closed Then PD_connection_DATA.Open()

                    ' An empty operator means a fresh selection, so the working tables are emptied
                    ' before the copy.
                    If PD_SYORI.sSelectOperator = "" Then

                        ' Errors while emptying are ignored; DWDataLines is only cleared when the
                        ' table exists.
                        Try

                            PD_SQLWORK = "Delete From DWData"
                            Call PF_EXECUTENONQUERY(PD_SQLWORK, 1, True)

                            If PF_TABLEEXISTS("DWDataLines", 1, Nothing, True) Then

                                PD_SQLWORK = "Delete From DWDataLines"
                                Call PF_EXECUTENONQUERY(PD_SQLWORK, 1, True)

                            End If

                        Catch ex As Exception
                        End Try

                        ' The same column list, D_No plus the mask columns, is used for both
                        ' INSERT and SELECT so the columns line up by position.
                        Dim wMask As String = "D_No," & PD_MASKLIST_CARD
                        PD_SQLWORK = "INSERT INTO DWData (" & wMask & ") "
                        PD_SQLWORK &= "SELECT " & wMask & " FROM " & wMData & "[DMData] "

                        If Not PD_SYORI.sSelectString = "" Then

                            ' With line checking, the condition is evaluated over DMData
                            ' left-joined to DMDataLines so it may use line columns, and D_No IN
                            ' keeps one copy per D_No however many lines match.
                            If PD_SYSTEM_SETTING.sLinesCheck Then
                                PD_SQLWORK &= " Where D_No in (SELECT DMData.D_No FROM " & wMData & "[DMData] Left JOIN " & wMData & "[DMDataLines] ON DMData.D_No = DMDataLines.D_No WHERE " & PD_SYORI.sSelectString & ")"
                            Else
                                PD_SQLWORK &= " Where " & PD_SYORI.sSelectString
                            End If
                        End If
                        PD_SQLWORK &= " Order By D_No"
                        Call PF_EXECUTENONQUERY(PD_SQLWORK, 1, True)
                        '番号付け
                        Dim wMin As Integer = 0
                        ' wMin is the lowest AutoNo among rows not yet numbered; if the scalar
                        ' does not parse as an integer it falls back to 1.
                        If Integer.TryParse(PF_EXECUTESCALAR("Select Min(AutoNo) As MinNo From DWData Where W_No Is Null", 1, True), wMin) = False Then
                            wMin = 1
                        End If
                        Dim wCnt As Integer = 0
                        ' wCnt is how many rows were just inserted and still lack a W_No; it falls
                        ' back to 1 when the result does not parse.
                        If Integer.TryParse(PF_EXECUTESCALAR("Select Count(AutoNo) As CntNo From DWData Where W_No Is Null", 1, True), wCnt) = False Then
                            wCnt = 1
                        End If
                        Dim wWorkNo_Count As Integer = 0
                        ' The stored counter is read here and advanced by wCnt before numbering; a
                        ' result that does not parse leaves it at 0.
                        Integer.TryParse(PF_EXECUTESCALAR("Select WorkNo_Count From SSSetting", 0, True), wWorkNo_Count)
                        PD_SQLWORK = "Update SSSetting Set WorkNo_Count = " & (wWorkNo_Count + wCnt)
                        PF_EXECUTENONQUERY(PD_SQLWORK, 0, True)

                        ' W_No becomes AutoNo + (counter - wMin), so the first new row gets the
                        ' old counter; for example counter 100, AutoNo 1 to 5 gives W_No 100 to
                        ' 104 and a stored counter of 105. No Where is needed because DWData was
                        ' emptied first.
                        PD_SQLWORK = "Update DWData Set W_No = AutoNo"

                        If wMin <> wWorkNo_Count Then
                            If wWorkNo_Count > wMin Then
                                '番号付け前の数がそれまでの数を上回っていた場合
                                PD_SQLWORK &= "+" & (wWorkNo_Count - wMin).ToString
                            Else
                                PD_SQLWORK &= "-" & (wMin - wWorkNo_Count).ToString
                            End If
                        End If
                        Call PF_EXECUTENONQUERY(PD_SQLWORK, 1, True)

                        ' Copies the line rows of every DWData row into DWDataLines under its new
                        ' W_No; each F_No from PD_DATATABLE_MASKDBL becomes a three-digit column
                        ' name, so F_No 7 gives F007.
                        If PD_SYSTEM_SETTING.sLinesCheck Then
                            Dim wF_NO As String = ""
                            For i As Integer = 0 To PD_DATATABLE_MASKDBL.Rows.Count - 1
                                wF_NO &= ",F" & DirectCast(PD_DATATABLE_MASKDBL.Rows.Item(i).Item("F_No"), Integer).ToString("000")
                            Next
                            PD_SQLWORK = "INSERT INTO DWDataLines ( W_No,D_No,L_No" & wF_NO & ") "
                            PD_SQLWORK &= "SELECT W_No,DWData.D_NO,L_No" & wF_NO &
                                " FROM DWData INNER JOIN [" & PD_SYSTEM_SETTING.sDataFolder & PD_SYSTEM_SETTING.sMdbName & ".mdb].[DMDataLines] ON DWData.D_No = DMDataLines.D_No;"

                            Call PF_EXECUTENONQUERY(PD_SQLWORK, 1, True)

                        End If

                        Call PS_DEFAULTUPDATESQL()

                        ' The connections are closed before the fill; OleDbDataAdapter.Fill opens
                        ' a closed connection itself and closes it afterwards.
                        If PD_connection_WORK.State = ConnectionState.Open Then PD_connection_WORK.Close()
                        If PD_connection_DATA.State = ConnectionState.Open Then PD_connection_DATA.Close()

                        PD_DATATABLE_DATA = New DataTable

                        ' SODERBY is prefixed to D_No, so a non-empty value must end with a
                        ' separator, as in "Name," giving Order By Name,D_No.
                        If SODERBY = "" Then
                            PD_SQLWORK = "Select * From DWData Order By D_No"

                        Else
                            PD_SQLWORK = "Select * From DWData Order By " & SODERBY & "D_No"

                        End If

                        PD_adapter_WORK = New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_WORK)
                        PD_adapter_WORK.Fill(PD_DATATABLE_DATA)


                    ElseIf PD_SYORI.sSelectOperator.Contains("And") Then

                        ' Narrows the existing working copy without changing it: DMData references
                        ' in the condition are rewritten to DWData, and no line table is joined
                        ' here.
                        PD_DATATABLE_DATA = New DataTable

                        PD_SQLWORK = "Select * From DWData" &
                            If(PD_SYORI.sSelectString = "", "", " Where ") &
                                PD_SYORI.sSelectString.Replace("DMData", "DWData") & " Order By " & SODERBY & "D_No"

                        PD_adapter_WORK = New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_WORK)
                        PD_adapter_WORK.Fill(PD_DATATABLE_DATA)

                    Else

                        ' Any other operator adds to the working copy: DMData rows matching the
                        ' condition are appended unless their D_No is already in DWData, so rows
                        ' already there keep their W_No.
                        If PD_connection_WORK.State = ConnectionState.Closed Then PD_connection_WORK.Open()
                        If PD_connection_DATA.State = ConnectionState.Closed Then PD_connection_DATA.Open()

                        Dim wMask As String = "D_No," & PD_MASKLIST_CARD
                        PD_SQLWORK = "INSERT INTO DWData (" & wMask & ") "
                        PD_SQLWORK &= " SELECT " & wMask & " FROM " & wMData & "[DMData] "

                        If Not PD_SYORI.sSelectString = "" Then

                            If PD_SYSTEM_SETTING.sLinesCheck Then

                                PD_SQLWORK &= " Where (D_No in (SELECT DMData.D_No FROM " & wMData & "[DMData] Left JOIN " & wMData & "[DMDataLines] ON DMData.D_No = DMDataLines.D_No WHERE " & PD_SYORI.sSelectString & "))  And (DMData.D_No Not In (Select D_No From DWData))"

                            Else

                                PD_SQLWORK &= " Where (" & PD_SYORI.sSelectString & ") And (D_No Not In (Select D_No From DWData))"

                            End If

                        End If
                        PD_SQLWORK &= " Order By D_No"

                        Call PF_EXECUTENONQUERY(PD_SQLWORK, 1, True)
                        '番号付け
                        Dim wMin As Integer = 0
                        If Integer.TryParse(PF_EXECUTESCALAR("Select Min(AutoNo) As MinNo From DWData Where W_No Is Null", 1, True), wMin) = False Then
                            wMin = 1
                        End If

                        Dim wCnt As Integer = 0
                        If Integer.TryParse(PF_EXECUTESCALAR("Select Count(AutoNo) As CntNo From DWData Where W_No Is Null", 1, True), wCnt) = False Then
                            wCnt = 1
                        End If

                        ' Unlike the fresh-selection branch, CInt throws if the stored counter is
                        ' not numeric.
                        Dim wWorkNo_Count As Integer = CInt(PF_EXECUTESCALAR("Select WorkNo_Count From SSSetting", 0, True))
                        PD_SQLWORK = "Update SSSetting Set WorkNo_Count = " & (wWorkNo_Count + wCnt)
                        PF_EXECUTENONQUERY(PD_SQLWORK, 0, True)

                        PD_SQLWORK = "Update DWData Set W_No = AutoNo"
                        If wMin <> wWorkNo_Count Then
                            If wWorkNo_Count > wMin Then
                                '番号付け前の数がそれまでの数を上回っていた場合
                                PD_SQLWORK &= "+" & (wWorkNo_Count - wMin).ToString
                            Else
                                PD_SQLWORK &= "-" & (wMin - wWorkNo_Count).ToString
                            End If
                        End If
                        ' Restricts the renumbering to the rows just appended, so earlier W_No
                        ' values are left as they were.
                        PD_SQLWORK &= " Where W_No Is Null"
                        Call PF_EXECUTENONQUERY(PD_SQLWORK, 1, True)

                        Call PS_DEFAULTUPDATESQL()

                        If PD_connection_WORK.State = ConnectionState.Open Then PD_connection_WORK.Close()
                        If PD_connection_DATA.State = ConnectionState.Open Then PD_connection_DATA.Close()

                        PD_DATATABLE_DATA = New DataTable

                        ' The reload applies the latest condition again, so the table shows only
                        ' rows that match it, not the whole accumulated working copy.
                        PD_SQLWORK = "Select * From DWData Where " & PD_SYORI.sSelectString.Replace("DMData", "DWData") &
                                                   " Order By " & SODERBY & "D_No"

                        PD_adapter_WORK = New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_WORK)
                        PD_adapter_WORK.Fill(PD_DATATABLE_DATA)

                    End If

                Else
                    '通函区分別に入力したデータを削除する場合
                    Dim wSSTRING = PD_SYORI.sSelectString

                    ' The column list is built from the columns PD_DATATABLE_DATA already has, so
                    ' the table must have been loaded before this branch runs.
                    PD_SQLWORK = ""
                    For k As Integer = 0 To PD_DATATABLE_DATA.Columns.Count - 1

                        Select Case PD_DATATABLE_DATA.Columns(k).ColumnName
                            ' These section columns are taken from MailData; every other column
                            ' comes from DWData.
                            Case "KuwakeNo", "KuwakeKubun", "YamatoCode"
                                PD_SQLWORK &= "MailData." & PD_DATATABLE_DATA.Columns(k).ColumnName & ","
                            ' Kugiri compares each row with its neighbour TB1: it is empty when
                            ' both share a kuwakeNo; otherwise it holds SectionKugiriMoji, or the
                            ' row's own kuwakeNo when SectionKugiriPos is "0".
                            Case "Kugiri"
                                If "0" <> PD_DATATABLE_SECTIONSET.Rows(0).Item("SectionKugiriPos").ToString Then
                                    PD_SQLWORK &= "IIF(TB1.kuwakeNo = MailData.kuwakeNo, '', '" & PD_DATATABLE_SECTIONSET.Rows(0).Item("SectionKugiriMoji").ToString & "') As Kugiri,"
                                Else
                                    PD_SQLWORK &= "IIF(TB1.kuwakeNo = MailData.kuwakeNo, '', MailData.kuwakeNo) As Kugiri,"
                                End If

                            Case Else
                                PD_SQLWORK &= "DWData." & PD_DATATABLE_DATA.Columns(k).ColumnName & ","
                        End Select

                    Next
                    ' Substring drops the trailing comma. The right join keeps rows that have no
                    ' neighbour; their comparison is Null, which IIF treats as false, so they get
                    ' a marker.
                    PD_SQLWORK = "Select " & PD_SQLWORK.Substring(0, PD_SQLWORK.Length - 1) & " From MailData As TB1 Right Join (DWData Inner Join MailData On DWData.D_No=MailData.Mail_D_No) On "
                    ' Position "2" compares with the next PrintNo, marking the last row of a
                    ' group; otherwise the previous one, marking the first. With PrintNo 5 in
                    ' group A and 6 in group B, "2" marks row 5, otherwise row 6.
                    If "2" = PD_DATATABLE_SECTIONSET.Rows(0).Item("SectionKugiriPos").ToString Then
                        PD_SQLWORK &= "TB1.PrintNo = MailData.PrintNo + 1 "
                    Else
                        PD_SQLWORK &= "TB1.PrintNo = MailData.PrintNo - 1 "
                    End If
                    ' In Visual Basic an empty string compares equal to Nothing, so an empty
                    ' condition also skips the Where clause.
                    If wSSTRING <> Nothing Then
                        wSSTRING = wSSTRING.Replace("DMData", "DWData")
                        If PD_SYSTEM_SETTING.sLinesCheck Then
                            PD_SQLWORK &= " Where W_No in (SELECT DWData.W_No FROM (DWData INNER JOIN MailData ON DWData.D_No = MailData.Mail_D_No) Left JOIN DWDataLines ON DWData.W_No = DWDataLines.W_No WHERE " & wSSTRING & ")"
                        Else
                            PD_SQLWORK &= " Where " & wSSTRING
                        End If
                    End If
                    PD_SQLWORK &= " Order By DWData.PrintNo"
                    PD_DATATABLE_DATA = New DataTable
                    PD_adapter_WORK = New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_WORK)
                    PD_adapter_WORK.Fill(PD_DATATABLE_DATA)

                End If

            ' MS0301 reads DHData directly over the data connection, keyed and finally ordered by
            ' W_No.
            Case "MS0301"
                PD_SQLWORK = "SELECT * FROM DHData"
                If Not PD_SYORI.sSelectString = "" Then

                    If PD_SYSTEM_SETTING.sLinesCheck Then
                        PD_SQLWORK &= " Where W_No in (SELECT DHData.W_No FROM DHData Left JOIN DHDataLines ON DHData.W_No = DHDataLines.W_No WHERE " & PD_SYORI.sSelectString & ")"
                    Else
                        PD_SQLWORK &= " Where " & PD_SYORI.sSelectString
                    End If

                End If
                PD_SQLWORK &= " Order By " & SODERBY & "W_No"
                PD_DATATABLE_DATA = New DataTable
                PD_adapter_WORK = New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
                PD_adapter_WORK.Fill(PD_DATATABLE_DATA)

            ' MS0401 reads the master DMData directly, using the same line-table filter and
            ' ordered by D_No.
            Case "MS0401"
                PD_SQLWORK = "SELECT * FROM DMData"
                If Not PD_SYORI.sSelectString = "" Then

                    If PD_SYSTEM_SETTING.sLinesCheck Then
                        PD_SQLWORK &= " Where D_No in (SELECT DMData.D_No FROM DMData Left JOIN DMDataLines ON DMData.D_No = DMDataLines.D_No WHERE " & PD_SYORI.sSelectString & ")"
                    Else
                        PD_SQLWORK &= " Where " & PD_SYORI.sSelectString
                    End If

                End If
                PD_SQLWORK &= " Order By " & SODERBY & "D_No"
                PD_DATATABLE_DATA = New DataTable
                PD_adapter_WORK = New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
                PD_adapter_WORK.Fill(PD_DATATABLE_DATA)

        End Select

    End Sub
    ''' <summary>
    ''' Produces PD_DATATABLE_PRINT from the grid: selected rows when several are chosen and the
    ''' user does not answer No, otherwise the whole table in the grid's current sort order.
    ''' </summary>
    Private Sub SPrintData()
        '+++++++++++++++++++++++++++++++++++++++++++++++++++235
        '   'データグリッドビューから印刷用データテーブル作成
        '-----------------------------------------------------235
        Try
            With CType(Me.Controls.Item(CDGV), CS_DATAGRIDVIEW)
                ' If there is no current cell this throws, and the Catch shows the error text.
                Dim wRow As Integer = .CurrentCell.RowIndex
                ' Ends the grid edit and then the row edit so a value still being typed reaches
                ' the data row before it is copied.
                .EndEdit()
                PD_DATATABLE_DATA.Rows(wRow).EndEdit()

                Dim RetCode As MsgBoxResult
                If .SelectedRows.Count > 0 Then

                    RetCode = PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name,
                                                  "Function" & PF_XMLSTRING_INDEX(SMENU),
                                                  "Item" & PF_XMLSTRING_INDEX("AllPrint"),
                                                  "MsgBox" & PF_XMLSTRING_INDEX("MultiSelect"),
                                                  Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                    If RetCode <> MsgBoxResult.No Then

                        PD_DATATABLE_PRINT = New DataTable
                        PD_DATATABLE_PRINT = PD_DATATABLE_DATA.Clone

                        ' Rows go into a clone of the data table's schema, imported from the last
                        ' index of SelectedRows to the first.
                        For i As Integer = .SelectedRows.Count - 1 To 0 Step -1

                            PD_DATATABLE_PRINT.ImportRow(CType(.SelectedRows(i).DataBoundItem, DataRowView).Row)

                        Next

                        Exit Sub

                    End If

                End If

                ' When the grid is unsorted the print table is the same object as the data table,
                ' not a copy, so later changes to either show in both.
                Dim dvPrint As New DataView
                If CType(Me.Controls.Item(CDGV), DataGridView).SortOrder.ToString = "None" Then

                    PD_DATATABLE_PRINT = PD_DATATABLE_DATA

                Else
                    dvPrint = New DataView(PD_DATATABLE_DATA)
                    If CType(Me.Controls.Item(CDGV), DataGridView).SortOrder.ToString = "Descending" Then

                        ' Assumes the grid column's Name matches a DataTable column, because
                        ' DataView.Sort takes data column names.
                        dvPrint.Sort = CType(Me.Controls.Item(CDGV), DataGridView).SortedColumn.Name & " DESC"

                    Else
                        dvPrint.Sort = CType(Me.Controls.Item(CDGV), DataGridView).SortedColumn.Name & " ASC"

                    End If
                    PD_DATATABLE_PRINT = dvPrint.ToTable

                End If

            End With

        Catch ex As Exception
            MsgBox(Err.Description)

        End Try

    End Sub
    ''' <summary>
    ''' PF_KEYPRESS, called with mode 1, decides from the typed character whether to swallow it;
    ''' returning True stops the character reaching the box.
    ''' </summary>
    Private Sub CtlTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        '+++++++++++++++++++++++++++++++++++++++++++++++++++235
        'Textboxキー押した時
        '-----------------------------------------------------235
        e.Handled = PF_KEYPRESS(1, e.KeyChar)

    End Sub
    Private Sub CtlTextBox_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        '+++++++++++++++++++++++++++++++++++++++++++++++++++235
        'Textboxフォーカス取得
        '-----------------------------------------------------235
        If CType(sender, TextBox).Tag Is Nothing Then Exit Sub
        ' An empty Tag string also counts as Nothing in the check below, so only a non-empty Tag
        ' updates PD_INPUT_TYPE.
        Dim wStr As String = CType(sender, TextBox).Tag.ToString

        If wStr = Nothing Then

            Exit Sub

        End If

        PD_INPUT_TYPE = wStr

    End Sub
    Private Sub DgvSelect_CellPainting(sender As Object, e As System.Windows.Forms.DataGridViewCellPaintingEventArgs)
        '+++++++++++++++++++++++++++++++++++++++++++++++++++235
        '
        '-----------------------------------------------------235

        ' When the application is ending, the grid is not painted
        If PD_SYORI.sAppEnd Then Exit Sub

        ' Handles only row header cells of data rows; a negative row index is the column header
        ' row.
        If e.ColumnIndex < 0 And e.RowIndex >= 0 Then '行見出し

            'セルを描画
            e.Paint(e.ClipBounds, DataGridViewPaintParts.All)

            '描画する範囲を決定する
            Dim indexRect As Rectangle = e.CellBounds
            ' Shrinks the text area by 2 pixels on each side so the number keeps clear of the
            ' header border.
            indexRect.Inflate(-2, -2)
            '行番号を描画する
            TextRenderer.DrawText(e.Graphics, (e.RowIndex + 1).ToString(),
                e.CellStyle.Font, indexRect, e.CellStyle.ForeColor,
                TextFormatFlags.Right Or TextFormatFlags.VerticalCenter)

            ' Marks the cell as handled so the grid's default painting does not draw over the row
            ' number.
            e.Handled = True

        End If

    End Sub

End Class
