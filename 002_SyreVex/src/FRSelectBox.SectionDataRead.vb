' Restores a saved working state from the data database into the work database, then rebuilds the
' selection grid from it, and also renders the current sort order as a label. SSectionDataRead
' copies each Save_ table into the work database with SELECT INTO, re-adds its primary key, and
' drops the saved copy. It then reads the section settings row before dropping that table too. It
' uses that row to build a self-joined query whose Kugiri column marks section boundaries, binds
' the result to the grid, and adds captions to the field combo boxes. SOrderByDsp turns SODERBY
' into readable text using PD_DATATABLE_MASKALL.
Imports System.Data.OleDb

Partial Public Class FRSelectBox
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns False without changing anything when the menu is not MS0201 or when
    ''' F_SAVETABLEEXISTS reports False. It returns True only after every restore, drop and grid
    ''' step has run.
    ''' </summary>
    Private Function SSectionDataRead() As Boolean
        SSectionDataRead = False

        ' Lets pending window messages run before the long, cursor-blocking database work starts.
        System.Windows.Forms.Application.DoEvents()

        If PD_SYORI.sMenuRet <> "MS0201" Then
            Exit Function
        Else
            If Not F_SAVETABLEEXISTS() Then Exit Function

            Me.Cursor = Cursors.WaitCursor

            Dim TBL_WORK As New DataTable
            Dim VIEW_WORK As New DataView
            Dim TBL_DATA As New DataTable
            Dim VIEW_DATA As New DataView
            ' Each connection is opened only when closed, because calling Open on a connection
            ' that is already open raises InvalidOperationException.
            If PD_connection_WORK.State = ConnectionState.Closed Then PD_connection_WORK.Open()
            If PD_connection_DATA.State = ConnectionState.Closed Then PD_connection_DATA.Open()

            ' The fourth restriction, TABLE_TYPE = "TABLE", limits the schema list to user tables.
            ' Both lists are snapshots taken here, so every later RowFilter check reflects which
            ' tables existed before this method began creating and dropping any.
            TBL_WORK = PD_connection_WORK.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, "TABLE"})
            VIEW_WORK = TBL_WORK.DefaultView
            TBL_DATA = PD_connection_DATA.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, "TABLE"})
            VIEW_DATA = TBL_DATA.DefaultView

            With VIEW_WORK
                ' SELECT INTO creates its target table and fails if that table already exists, so
                ' any old work copy is dropped first.
                .RowFilter = "Table_Name='DWData'"
                If .Count > 0 Then
                    PD_SQLWORK = "Drop Table DWData"
                    PD_command_WORK.CommandText = PD_SQLWORK
                    PD_command_WORK.ExecuteNonQuery()
                End If
            End With

            ' The bracketed path makes Jet read the table straight from another .mdb file. The
            ' path is plain concatenation, so sDataFolder must end with a separator: folder "X\"
            ' and name "Y" give [X\Y.mdb].
            PD_SQLWORK = "SELECT Save_DWData.* INTO DWData From [" & PD_SYSTEM_SETTING.sDataFolder & PD_SYSTEM_SETTING.sMdbName & ".mdb].Save_DWData"
            PD_command_WORK.CommandText = PD_SQLWORK
            PD_command_WORK.ExecuteNonQuery()
            ' SELECT INTO copies data but no keys, so the primary key is added again here.
            ' Duplicate AutoNo values in the saved table would make this statement fail.
            PD_SQLWORK = "ALTER TABLE DWData ADD CONSTRAINT AutoNo PRIMARY KEY(AutoNo)"
            PD_command_WORK.CommandText = PD_SQLWORK
            PD_command_WORK.ExecuteNonQuery()
            ' The saved copy is removed from the data database only after the work copy and its
            ' key exist.
            PD_SQLWORK = "Drop Table Save_DWData"
            PD_command_DATA.CommandText = PD_SQLWORK
            PD_command_DATA.ExecuteNonQuery()

            With VIEW_DATA
                ' DWDataLines is the one table restored only when its saved copy exists. The other
                ' tables are copied without a check, so their Save_ versions must exist.
                .RowFilter = "Table_Name='Save_DWDataLines'"
                If .Count > 0 Then
                    ' VIEW_WORK's filter is switched here. Each later block sets its own filter
                    ' again before checking Count.
                    VIEW_WORK.RowFilter = "Table_Name='DWDataLines'"
                    If VIEW_WORK.Count > 0 Then
                        PD_SQLWORK = "Drop Table DWDataLines"
                        PD_command_WORK.CommandText = PD_SQLWORK
                        PD_command_WORK.ExecuteNonQuery()
                    End If
                    PD_SQLWORK = "SELECT Save_DWDataLines.* INTO DWDataLines From [" & PD_SYSTEM_SETTING.sDataFolder & PD_SYSTEM_SETTING.sMdbName & ".mdb].Save_DWDataLines"
                    PD_command_WORK.CommandText = PD_SQLWORK
                    PD_command_WORK.ExecuteNonQuery()
                    PD_SQLWORK = "ALTER TABLE DWDataLines ADD CONSTRAINT AutoNo PRIMARY KEY(AutoNo)"
                    PD_command_WORK.CommandText = PD_SQLWORK
                    PD_command_WORK.ExecuteNonQuery()
                    PD_SQLWORK = "Drop Table Save_DWDataLines"
                    PD_command_DATA.CommandText = PD_SQLWORK
                    PD_command_DATA.ExecuteNonQuery()
                End If
            End With

            With VIEW_WORK
                .RowFilter = "Table_Name='MailData'"
                If .Count > 0 Then
                    PD_SQLWORK = "Drop Table MailData"
                    PD_command_WORK.CommandText = PD_SQLWORK
                    PD_command_WORK.ExecuteNonQuery()
                End If
            End With

            PD_SQLWORK = "SELECT Save_MailData.* INTO MailData From [" & PD_SYSTEM_SETTING.sDataFolder & PD_SYSTEM_SETTING.sMdbName & ".mdb].Save_MailData"
            PD_command_WORK.CommandText = PD_SQLWORK
            PD_command_WORK.ExecuteNonQuery()
            PD_SQLWORK = "ALTER TABLE MailData ADD CONSTRAINT ID PRIMARY KEY(ID)"
            PD_command_WORK.CommandText = PD_SQLWORK
            PD_command_WORK.ExecuteNonQuery()
            PD_SQLWORK = "Drop Table Save_MailData"
            PD_command_DATA.CommandText = PD_SQLWORK
            PD_command_DATA.ExecuteNonQuery()

            With VIEW_WORK
                .RowFilter = "Table_Name='MailDataSort'"
                If .Count > 0 Then
                    PD_SQLWORK = "Drop Table MailDataSort"
                    PD_command_WORK.CommandText = PD_SQLWORK
                    PD_command_WORK.ExecuteNonQuery()
                End If
            End With

            PD_SQLWORK = "SELECT Save_MailDataSort.* INTO MailDataSort From [" & PD_SYSTEM_SETTING.sDataFolder & PD_SYSTEM_SETTING.sMdbName & ".mdb].Save_MailDataSort"
            PD_command_WORK.CommandText = PD_SQLWORK
            PD_command_WORK.ExecuteNonQuery()
            PD_SQLWORK = "ALTER TABLE MailDataSort ADD CONSTRAINT ID PRIMARY KEY(ID)"
            PD_command_WORK.CommandText = PD_SQLWORK
            PD_command_WORK.ExecuteNonQuery()
            PD_SQLWORK = "Drop Table Save_MailDataSort"
            PD_command_DATA.CommandText = PD_SQLWORK
            PD_command_DATA.ExecuteNonQuery()

            With VIEW_WORK
                .RowFilter = "Table_Name='MailTotal'"
                If .Count > 0 Then
                    PD_SQLWORK = "Drop Table MailTotal"
                    PD_command_WORK.CommandText = PD_SQLWORK
                    PD_command_WORK.ExecuteNonQuery()
                End If
            End With
            PD_SQLWORK = "SELECT Save_MailTotal.* INTO MailTotal From [" & PD_SYSTEM_SETTING.sDataFolder & PD_SYSTEM_SETTING.sMdbName & ".mdb].Save_MailTotal"
            PD_command_WORK.CommandText = PD_SQLWORK
            PD_command_WORK.ExecuteNonQuery()
            PD_SQLWORK = "ALTER TABLE MailTotal ADD CONSTRAINT ID PRIMARY KEY(ID)"
            PD_command_WORK.CommandText = PD_SQLWORK
            PD_command_WORK.ExecuteNonQuery()
            PD_SQLWORK = "Drop Table Save_MailTotal"
            PD_command_DATA.CommandText = PD_SQLWORK
            PD_command_DATA.ExecuteNonQuery()

            With VIEW_WORK
                .RowFilter = "Table_Name='MailTotalSort'"
                If .Count > 0 Then
                    PD_SQLWORK = "Drop Table MailTotalSort"
                    PD_command_WORK.CommandText = PD_SQLWORK
                    PD_command_WORK.ExecuteNonQuery()
                End If
            End With

            PD_SQLWORK = "SELECT Save_MailTotalSort.* INTO MailTotalSort From [" & PD_SYSTEM_SETTING.sDataFolder & PD_SYSTEM_SETTING.sMdbName & ".mdb].Save_MailTotalSort"
            PD_command_WORK.CommandText = PD_SQLWORK
            PD_command_WORK.ExecuteNonQuery()
            PD_SQLWORK = "ALTER TABLE MailTotalSort ADD CONSTRAINT ID PRIMARY KEY(ID)"
            PD_command_WORK.CommandText = PD_SQLWORK
            PD_command_WORK.ExecuteNonQuery()
            PD_SQLWORK = "Drop Table Save_MailTotalSort"
            PD_command_DATA.CommandText = PD_SQLWORK
            PD_command_DATA.ExecuteNonQuery()

            With VIEW_WORK
                .RowFilter = "Table_Name='WSELECTSTRING'"
                If .Count > 0 Then
                    PD_SQLWORK = "Drop Table WSELECTSTRING"
                    PD_command_WORK.CommandText = PD_SQLWORK
                    PD_command_WORK.ExecuteNonQuery()
                End If
            End With
            ' Unlike the other restored tables, WSELECTSTRING gets no primary key after the copy.
            PD_SQLWORK = "SELECT Save_WSELECTSTRING.* INTO WSELECTSTRING From [" & PD_SYSTEM_SETTING.sDataFolder & PD_SYSTEM_SETTING.sMdbName & ".mdb].Save_WSELECTSTRING"
            PD_command_WORK.CommandText = PD_SQLWORK
            PD_command_WORK.ExecuteNonQuery()
            PD_SQLWORK = "Drop Table Save_WSELECTSTRING"
            PD_command_DATA.CommandText = PD_SQLWORK
            PD_command_DATA.ExecuteNonQuery()

            VIEW_WORK.Dispose()
            TBL_WORK.Dispose()
            VIEW_DATA.Dispose()
            TBL_DATA.Dispose()

            ' Both connections are closed here. OleDbDataAdapter.Fill opens a closed connection
            ' for the read and closes it again afterwards.
            PD_connection_DATA.Close()
            PD_connection_WORK.Close()

            ' Save_SectionSet is loaded into memory before the table is dropped, so the settings
            ' survive the drop. Only row 0 is used below, so the table must hold at least one row.
            PD_SQLWORK = "Select * From Save_SectionSet"
            PDADAPTER_DATA = New OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
            PD_DATATABLE_SECTIONSET = New DataTable
            PDADAPTER_DATA.Fill(PD_DATATABLE_SECTIONSET)

            'SECTIONSET〔削除開始〕
            PD_SQLWORK = "Drop Table Save_SectionSet"
            PF_EXECUTENONQUERY(PD_SQLWORK, 0, False)
            ' Save_UserCondition is dropped only when it exists, so a missing table does not cause
            ' an error.
            If PF_TABLEEXISTS("Save_UserCondition", 0, Nothing, False) Then
                PD_SQLWORK = "Drop Table Save_UserCondition"
                PF_EXECUTENONQUERY(PD_SQLWORK, 0, False)
            End If
            'SECTIONSET〔削除終了〕

            'SECTIONSET〔作成開始〕
            Dim wSectionKugiriMoji1 As String = ""
            Dim wSectionKugiriMoji2 As String = ""
            Dim wKugiriKigou As String = "+"

            ' SectionKugiriPos picks the two IIF results and the sign of the neighbour offset.
            ' With "0", both results are empty literals and Kugiri is always blank. With "1" or
            ' "2", the first result is blank and the second is the separator text, or KuwakeNo
            ' when no text is set. With "3" or "4", the separator text is split into two single
            ' characters. Positions 1 and 3 pair each row with the previous print number; 2 and 4
            ' pair it with the next.
            Select Case PD_DATATABLE_SECTIONSET.Rows(0)("SectionKugiriPos").ToString

                Case "0"
                    wSectionKugiriMoji1 = "''"
                    wSectionKugiriMoji2 = "''"

                Case "1", "2"
                    wSectionKugiriMoji1 = "''"
                    If "" = PD_DATATABLE_SECTIONSET.Rows(0)("SectionKugiriMoji").ToString Then
                        wSectionKugiriMoji2 = "MailData.kuwakeNo"
                    Else
                        ' Single quotes are doubled so the text stays a valid SQL literal: A'B
                        ' becomes 'A''B'.
                        wSectionKugiriMoji2 = "'" & PD_DATATABLE_SECTIONSET.Rows(0)("SectionKugiriMoji").ToString.Replace("'", "''") & "'"
                    End If
                    If "1" = PD_DATATABLE_SECTIONSET.Rows(0)("SectionKugiriPos").ToString Then
                        wKugiriKigou = "-"
                    Else
                        wKugiriKigou = "+"
                    End If

                Case "3", "4"
                    If "" = PD_DATATABLE_SECTIONSET.Rows(0)("SectionKugiriMoji").ToString Then
                        wSectionKugiriMoji1 = "''"
                        wSectionKugiriMoji2 = "MailData.kuwakeNo"
                    Else
                        ' Mid is 1-based, so the text "<>" gives '<' as the first result and '>'
                        ' as the second. A one-character text gives an empty second literal.
                        wSectionKugiriMoji1 = "'" & Mid(PD_DATATABLE_SECTIONSET.Rows(0)("SectionKugiriMoji").ToString, 1, 1).Replace("'", "''") & "'"
                        wSectionKugiriMoji2 = "'" & Mid(PD_DATATABLE_SECTIONSET.Rows(0)("SectionKugiriMoji").ToString, 2, 1).Replace("'", "''") & "'"
                    End If
                    If "3" = PD_DATATABLE_SECTIONSET.Rows(0)("SectionKugiriPos").ToString Then
                        wKugiriKigou = "-"
                    Else
                        wKugiriKigou = "+"
                    End If
            End Select

            ' TB1 is the MailData row whose PrintNo is one away from the current row. Kugiri takes
            ' the first value when that neighbour has the same KuwakeNo, and the second when it
            ' differs. With position 2 and separator "|", PrintNo 5 with KuwakeNo 10 is paired
            ' with PrintNo 6 with KuwakeNo 11; the numbers differ, so row 5 gets '|'. The Right
            ' Join keeps rows that have no neighbour. For them TB1.kuwakeNo is Null, the
            ' comparison is not true, and the second value is used.
            PD_SQLWORK = "Select DWData.*, MailData.KuwakeNo, MailData.KuwakeKubun, MailData.YamatoCode, " _
             & "IIF(TB1.kuwakeNo = MailData.kuwakeNo, " & wSectionKugiriMoji1 & ", " & wSectionKugiriMoji2 & ") As Kugiri " _
             & "From MailData As TB1 Right Join (DWData Inner Join MailData On DWData.D_No=MailData.Mail_D_No) On TB1.PrintNo = MailData.PrintNo " & wKugiriKigou & " 1 "

            ' Sorting by PrintNo and then D_No keeps grid rows in print order. Rows that share a
            ' print number keep a fixed order.
            PD_SQLWORK &= " Order By MailData.PrintNo, D_No"
            'SECTIONSET〔作成終了〕

            PD_DATATABLE_DATA = New DataTable
            ' The query runs against the work database, where the restored tables now live.
            PD_adapter_WORK = New OleDbDataAdapter(PD_SQLWORK, PD_connection_WORK)
            PD_adapter_WORK.Fill(PD_DATATABLE_DATA)

            With CType(Me.Controls(CDGV), CS_DATAGRIDVIEW)
                ' Grid handlers are detached while columns and the data source are rebuilt, so
                ' binding does not fire validation, painting or edit events. They are attached
                ' again before the method returns.
                RemoveHandler .DataError, AddressOf GridView_DataError
                RemoveHandler .CellPainting, AddressOf DgvSelect_CellPainting
                RemoveHandler .CellEnter, AddressOf DgvSelect_CellEnter
                RemoveHandler .CellValueChanged, AddressOf GridView_CellValueChanged
                RemoveHandler .CellValidated, AddressOf GridView_CellValidated
                RemoveHandler .CellValidating, AddressOf GridView_CellValidating
                RemoveHandler .EditingControlShowing, AddressOf GridView_EditingControlShowing
                RemoveHandler .RowValidating, AddressOf GridView_RowValidating
            End With

            Dim SECTIONCOUNT As Integer = PF_EXECUTESCALAR("Select Count(ID) As Ct From MailData Where YamatoCode Is Not Null", 1, False)

            With CType(Me.Controls(CDGV), CS_DATAGRIDVIEW)
                Dim wFont As Font = .Font

#Region "印刷順番TextBox設定"
                ' Each extra column is created only when missing, so calling this again does not
                ' add duplicates. Their DataPropertyName values match the query's field names, so
                ' they bind to those fields.
                If Not .Columns.Contains("PrintNo") Then
                    Dim wPrintNo1 As New DataGridViewTextBoxColumn
                    With wPrintNo1
                        .Name = "PrintNo"
                        .HeaderText = "印刷順番"
                        .DataPropertyName = "PrintNo"
                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                        .Width = PF_FORM_STRINGSIZE(Me, wFont, 9, Nothing).Width
                        .ReadOnly = True
                        .SortMode = DataGridViewColumnSortMode.Automatic
                    End With
                    .Columns.Insert(0, wPrintNo1)

                End If
#End Region

                If Not .Columns.Contains("KuwakeNo") Then
                    Dim wKuwakeNo1 As New DataGridViewTextBoxColumn
                    With wKuwakeNo1
                        .Name = "KuwakeNo"
                        .HeaderText = "区分番号"
                        .DataPropertyName = "KuwakeNo"
                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                        .Width = PF_FORM_STRINGSIZE(Me, wFont, 9, Nothing).Width
                        .ReadOnly = True
                        .SortMode = DataGridViewColumnSortMode.Automatic
                    End With
                    .Columns.Insert(1, wKuwakeNo1)

                End If

                ' The Kugiri column appears only when a separator position other than "0" is set.
                If "0" <> PD_DATATABLE_SECTIONSET.Rows(0)("SectionKugiriPos").ToString Then
                    If Not .Columns.Contains("Kugiri") Then
                        Dim wKugiri1 As New DataGridViewTextBoxColumn
                        With wKugiri1
                            .Name = "Kugiri"
                            .HeaderText = "区分区切"
                            .DataPropertyName = "Kugiri"
                            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                            .Width = PF_FORM_STRINGSIZE(Me, wFont, 9, Nothing).Width
                            .ReadOnly = True
                            .SortMode = DataGridViewColumnSortMode.Automatic
                        End With
                        .Columns.Insert(2, wKugiri1)
                    End If
                End If

                If Not .Columns.Contains("KuwakeKubun") Then
                    Dim wKuwakeKubun1 As New DataGridViewTextBoxColumn
                    With wKuwakeKubun1
                        .Name = "KuwakeKubun"
                        .HeaderText = "区分分類"
                        .DataPropertyName = "KuwakeKubun"
                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                        .Width = PF_FORM_STRINGSIZE(Me, wFont, 9, Nothing).Width
                        .ReadOnly = True
                        .SortMode = DataGridViewColumnSortMode.Automatic
                    End With
                    ' Column positions shift when Kugiri is present. With position "0",
                    ' KuwakeKubun goes to index 2 and YamatoCode to 3; otherwise they go to 3 and
                    ' 4.
                    If Not .Columns.Contains("Kugiri") Then
                        .Columns.Insert(2, wKuwakeKubun1)
                    Else
                        .Columns.Insert(3, wKuwakeKubun1)
                    End If
                End If

                ' The YamatoCode column is shown only when SectionRule is "MailYamato".
                If "MailYamato" = PD_DATATABLE_SECTIONSET.Rows(0)("SectionRule").ToString Then
                    If Not .Columns.Contains("YamatoCode") Then
                        Dim wYamatoCode1 As New DataGridViewTextBoxColumn
                        With wYamatoCode1
                            .Name = "YamatoCode"
                            .HeaderText = "着店/仕分CD"
                            .DataPropertyName = "YamatoCode"
                            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                            .Width = PF_FORM_STRINGSIZE(Me, wFont, 9, Nothing).Width
                            .ReadOnly = True
                            .SortMode = DataGridViewColumnSortMode.Automatic
                        End With
                        If Not .Columns.Contains("Kugiri") Then
                            .Columns.Insert(3, wYamatoCode1)
                        Else
                            .Columns.Insert(4, wYamatoCode1)
                        End If
                    End If
                End If

                .DataSource = PD_DATATABLE_DATA

                ' The Print_Date field stays in the bound data but is hidden from view.
                For i As Integer = 0 To .ColumnCount - 1
                    If "Print_Date" = .Columns(i).DataPropertyName Then
                        .Columns(i).Visible = False
                    End If
                Next

                ' The row header is widened according to how many digits the row count has. For
                ' example, 250 rows use width argument 5. With 10000 or more rows, the current
                ' width is left as it is.
                Select Case PD_DATATABLE_DATA.Rows.Count
                    Case Is < 100
                        .RowHeadersWidth = PF_STRINGWIDTH(.Font, "", 4)
                    Case Is < 1000
                        .RowHeadersWidth = PF_STRINGWIDTH(.Font, "", 5)
                    Case Is < 10000
                        .RowHeadersWidth = PF_STRINGWIDTH(.Font, "", 6)
                End Select

                .ScrollBars = ScrollBars.Both
                .ReadOnly = True

                Dim chPrintNo As Boolean = False
                Dim chDwPrintNo As Boolean = False
                Dim chKuwakeNo As Boolean = False
                Dim chDwKuwakeNo As Boolean = False
                Dim chKuwakeKubun As Boolean = False
                Dim chDwKuwakeKubun As Boolean = False
                Dim chVLC As Boolean = False
                Dim chDwVLC As Boolean = False

                With CType(Me.Controls(CDGV), DataGridView)
                    ' Records which of the four added columns are present in the grid, and stops
                    ' as soon as all four are found.
                    For ii As Integer = 0 To .ColumnCount - 1
                        If chPrintNo AndAlso chKuwakeNo AndAlso chKuwakeKubun AndAlso chVLC Then
                            Exit For
                        End If

                        If "KuwakeNo" = .Columns(ii).Name Then chKuwakeNo = True
                        If "KuwakeKubun" = .Columns(ii).Name Then chKuwakeKubun = True
                        If "PrintNo" = .Columns(ii).Name Then chPrintNo = True
                        If "YamatoCode" = .Columns(ii).Name Then chVLC = True

                    Next
                End With
                ' Only comboField1 is checked for existing captions. The result is used for all
                ' ten combo boxes, which assumes they all hold the same items.
                With CType(Me.Controls("comboField1"), ComboBox)
                    For ii As Integer = 0 To .Items.Count - 1
                        If chDwPrintNo AndAlso chDwKuwakeNo AndAlso chDwKuwakeKubun AndAlso chDwVLC Then
                            Exit For
                        End If

                        If "区分番号" = .Items(ii).ToString Then chDwKuwakeNo = True
                        If "区分分類" = .Items(ii).ToString Then chDwKuwakeKubun = True
                        If "印刷順番" = .Items(ii).ToString Then chDwPrintNo = True
                        If "着店/仕分CD" = .Items(ii).ToString Then chDwVLC = True

                    Next
                End With
                ' Adds each present column's caption to comboField1 through comboField10, unless
                ' comboField1 already has it, so repeated calls do not duplicate items.
                For ii As Integer = 1 To 10
                    Dim wComboField As ComboBox = CType(Me.Controls("comboField" & ii), ComboBox)

                    If chPrintNo AndAlso Not chDwPrintNo Then wComboField.Items.Add("印刷順番")
                    If chKuwakeNo AndAlso Not chDwKuwakeNo Then wComboField.Items.Add("区分番号")
                    If chKuwakeKubun AndAlso Not chDwKuwakeKubun Then wComboField.Items.Add("区分分類")
                    If chVLC AndAlso Not chDwVLC Then wComboField.Items.Add("着店/仕分CD")
                Next
            End With

            Me.Cursor = Cursors.Default

            Dim SELECTCOUNT As Integer = 0

            ' The highest SELECT_ID is used as the selection count. When the helper returns an
            ' empty string, the count stays 0; otherwise the string is converted to an Integer.
            PD_SQLWORK = "Select Max([SELECT_ID]) As IDMAX From WSELECTSTRING"
            Dim SELECTMAXS As String = PF_EXECUTESCALAR(PD_SQLWORK, 1, False)
            If SELECTMAXS <> "" Then SELECTCOUNT = SELECTMAXS

            ' When SSECTIONCHECK is already True, the shown count is one less than the maximum ID:
            ' a maximum of 5 shows 4. The flag is set to True just below, so it takes effect on
            ' later calls.
            If SSECTIONCHECK Then SELECTCOUNT -= 1
            ' Fills the _ROWCOUNT_ and _SELECTCOUNT_ placeholders in SSTATUSTEXT with the bound
            ' row count and the selection count.
            PS_SETSTATUS(0, SSTATUSTEXT.Replace("_ROWCOUNT_", PD_DATATABLE_DATA.Rows.Count.ToString).Replace("_SELECTCOUNT_", SELECTCOUNT.ToString))
            PD_SYORI.sSelectOperator = ""
            SSECTIONCHECK = True

            SFuncEnabled()

            With CType(Me.Controls(CDGV), CS_DATAGRIDVIEW)
                ' Reattaches the handlers that were removed before the rebuild. Each RemoveHandler
                ' is matched by one AddHandler, so handlers do not pile up over repeated calls.
                AddHandler .DataError, AddressOf GridView_DataError
                AddHandler .CellPainting, AddressOf DgvSelect_CellPainting
                AddHandler .CellEnter, AddressOf DgvSelect_CellEnter
                AddHandler .CellValueChanged, AddressOf GridView_CellValueChanged
                AddHandler .CellValidated, AddressOf GridView_CellValidated
                AddHandler .CellValidating, AddressOf GridView_CellValidating
                AddHandler .EditingControlShowing, AddressOf GridView_EditingControlShowing
                AddHandler .RowValidating, AddressOf GridView_RowValidating
            End With

            Me.Cursor = Cursors.Default

            Return True

        End If

    End Function

    ''' <summary>
    ''' Builds the sort-order label from SODERBY, a comma-separated list. D_No and W_No entries get
    ''' fixed captions. Any other entry is read as a field number and looked up in
    ''' PD_DATATABLE_MASKALL to find its F_Name. An entry containing "Asc" is shown as ascending;
    ''' any other entry is shown as descending.
    ''' </summary>
    Private Sub SOrderByDsp()

        ' In VB, comparing a String with Nothing treats Nothing as "", so both an empty SODERBY
        ' and Nothing show "なし".
        If SODERBY <> Nothing Then
            Dim wFieldno As String = Nothing
            Dim wFieldname As String = Nothing
            Dim wOrderStr() As String = SODERBY.Split(","c)
            For j As Integer = 0 To wOrderStr.Length - 1
                ' Empty entries, such as the one left by a trailing comma, are skipped, and a
                ' comma is added only before the second and later captions.
                If wOrderStr(j) = Nothing Then Continue For
                If wFieldname <> Nothing Then
                    wFieldname &= ","
                End If
                If wOrderStr(j).Contains("D_No") Then
                    If wOrderStr(j).Contains("Asc") Then
                        wFieldname &= "登録番号 [昇順]"
                    Else
                        wFieldname &= "登録番号 [降順]"
                    End If
                ElseIf wOrderStr(j).Contains("W_No") Then
                    If wOrderStr(j).Contains("Asc") Then
                        wFieldname &= "作業連番 [昇順]"
                    Else
                        wFieldname &= "作業連番 [降順]"
                    End If
                Else
                    ' Characters two to four of the trimmed entry are the field number. "F005 Asc"
                    ' gives "005", which CInt turns into 5 and then "5" to compare with F_No.
                    ' Entries shorter than four characters, or without digits there, raise an
                    ' exception.
                    wFieldno = CInt(wOrderStr(j).Trim.Substring(1, 3)).ToString
                    For i As Integer = 0 To PD_DATATABLE_MASKALL.Rows.Count - 1
                        If wFieldno = PD_DATATABLE_MASKALL.Rows(i)("F_No").ToString Then
                            If wOrderStr(j).Contains("Asc") Then
                                wFieldname &= PD_DATATABLE_MASKALL.Rows(i)("F_Name").ToString & " [昇順]"
                            Else
                                wFieldname &= PD_DATATABLE_MASKALL.Rows(i)("F_Name").ToString & " [降順]"
                            End If
                            Exit For
                        End If
                    Next
                End If
            Next
            ' The captions are joined with commas, in the same order as the entries in SODERBY.
            Me.labelOrderby.Text = "並替指定：" & wFieldname
        Else
            Me.labelOrderby.Text = "並替指定：なし"
        End If

    End Sub

End Class
