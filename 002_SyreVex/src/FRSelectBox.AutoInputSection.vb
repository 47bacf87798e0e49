' Holds the form's auto-import, condition-reset, sectioning, sort-order and condition-table
' maintenance routines for FRSelectBox. The import reads the default SWInOut setting and its
' SWInOutList fields. It hands them to the dRProgres dialog, told to run "TextInput" or
' "ExcelInput". It then reloads only the newly numbered rows into the shared PD_DATATABLE_DATA and
' binds it to the grid named by CDGV. Sectioning runs the DrSection dialog with the grid's
' handlers detached, then checks the resulting columns to decide whether the data is now read-only
' sectioned data. The sort routines share SODERBY, and the WSELECTSTRING work table carries the
' active filter text.
Imports System.IO
Imports System.IO.Compression
Imports System.Xml.XPath
Imports System.Text.Encoding
Imports Microsoft.VisualBasic.PowerPacks
Imports System.Drawing.Printing
Partial Public Class FRSelectBox
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' 条件設定解除
    ''' </summary>
    Private Sub RET_AUTOINPUT()
        ' Reads the default import definition and checks the source file and field list. It runs
        ' the import through dRProgres, then refreshes the grid with rows numbered from the first
        ' imported row onward.
        Dim pbDGV As CS_DATAGRIDVIEW
        Dim pbSQLSTRING As String
        Dim pbINOUT As New DataTable
        Dim pbINOUTLIST As New DataTable
        Dim SADAPTER As OleDb.OleDbDataAdapter
        Dim pbINOUTDNO As Boolean
        Dim pbINPUTNO As Integer
        Dim pbINDATATABLE As DataTable
        Dim clsdrProgres As dRProgres
        Dim pbSTARTDNO As Integer
        Dim pbSTARTWNO As Integer
        'フィールド情報
        pbSQLSTRING = ""
        ' Only the first SWInOut row with DefaultCheck set is used; its MenuRet and InOutNo select
        ' the field list, and its columns supply every import option below.
        SADAPTER = New OleDb.OleDbDataAdapter("Select * From SWInOut Where DefaultCheck=True", PD_connection_DATA)
        SADAPTER.Fill(pbINOUT)
        ' The InOutOrder ordering fixes the order of the field map handed to the import dialog.
        pbSQLSTRING = "Select * From SWInOutList Where MenuRet=? And InOutNo=? Order By InOutOrder"
        SADAPTER = New OleDb.OleDbDataAdapter(pbSQLSTRING, PD_connection_DATA)
        SADAPTER.SelectCommand.Parameters.AddWithValue("@MenuRet", pbINOUT.Rows(0)("MenuRet").ToString)
        SADAPTER.SelectCommand.Parameters.AddWithValue("@InOutNo", pbINOUT.Rows(0)("InOutNo"))
        SADAPTER.Fill(pbINOUTLIST)
        Dim pbFILENAME As String
        pbFILENAME = pbINOUT.Rows(0)("InOutFile").ToString
        ' A file dropped onto the form replaces the configured InOutFile; VB string comparison
        ' treats Nothing and "" as equal here, so an empty CsDropFile counts as no drop.
        If CsDropFile <> Nothing Then
            pbFILENAME = CsDropFile
        End If
        ' A missing file name and a path that does not exist both show the same FileNothing
        ' message and stop before any dialog opens.
        If pbFILENAME = Nothing Then
            Call PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "dRDataReadWrite", "MsgBox" & PF_XMLSTRING_INDEX("FileNothing"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            Exit Sub
        End If
        If Not PF_FILEEXISTS(pbFILENAME) Then
            Call PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "dRDataReadWrite", "MsgBox" & PF_XMLSTRING_INDEX("FileNothing"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            Exit Sub
        End If
        ' Without field rows there is nothing to map, so the import stops with FieldSetNothing.
        If pbINOUTLIST.Rows.Count = 0 Then
            Call PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "dRDataReadWrite", "MsgBox" & PF_XMLSTRING_INDEX("FieldSetNothing"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            Exit Sub
        End If
        pbINPUTNO = 0
        pbINOUTDNO = CBool(pbINOUT.Rows(0)("InOutDNoAdd").ToString)
        ' Confirmation is asked only for the configured file; a dropped file starts importing
        ' without a prompt.
        If CsDropFile = "" Then
            If PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function" & PF_XMLSTRING_INDEX("Select"), "Item" & PF_XMLSTRING_INDEX("AutoInput"), "MsgBox" & PF_XMLSTRING_INDEX("Run"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing) = MsgBoxResult.No Then
                Exit Sub
            End If
        End If
        '取り込みファイル毎の処理
        Select Case pbINOUT.Rows(0)("InOutType").ToString
            ' InOutType maps to a reader code: TextCsv 1, TextTab 2, Excel 3, ShiftTab 4; an
            ' unlisted type leaves 0.
            Case "TextCsv"
                pbINPUTNO = 1
            Case "TextTab"
                pbINPUTNO = 2
            Case "ShiftTab"
                pbINPUTNO = 4
            Case "Excel"
                pbINPUTNO = 3
        End Select
        ' For a dropped file the extension decides instead of InOutType: .CSV gives 1, .TXT gives
        ' 2, and any other extension is treated as Excel, e.g. "data.xlsx" gives 3.
        If CsDropFile <> Nothing Then
            Select Case Path.GetExtension(CsDropFile).ToUpper
                Case ".CSV"
                    pbINPUTNO = 1
                Case ".TXT"
                    pbINPUTNO = 2
                Case Else
                    pbINPUTNO = 3
            End Select
        End If
        ' Clearing the drop path here means the next call falls back to the configured file and
        ' asks for confirmation again.
        CsDropFile = Nothing
        pbINDATATABLE = New DataTable
        ' Field map passed to the dialog, one row per SWInOutList entry in import order.
        With pbINDATATABLE
            .Columns.Add("OrderNo", GetType(System.Int32))
            .Columns.Add("FDsp", GetType(System.String))
            .Columns.Add("FName", GetType(System.String))   'フィールド
            .Columns.Add("FType", GetType(System.String))
            .Columns.Add("FLine", GetType(System.Int32))     '行数（クロス時）
            .Columns.Add("FLeng", GetType(System.Int32))     '桁数(取込みフィールドのバイト数
        End With
        For J As Integer = 0 To pbINOUTLIST.Rows.Count - 1
            pbINDATATABLE.Rows.Add(pbINOUTLIST.Rows(J)("InOutOrder"), pbINOUTLIST.Rows(J)("InOutDsp"), pbINOUTLIST.Rows(J)("InOutName"), pbINOUTLIST.Rows(J)("InOutType"), pbINOUTLIST.Rows(J)("InOutLines"), pbINOUTLIST.Rows(J)("InOutLeng"))
        Next
        ' The dialog receives all its options from the SWInOut row; a dropped sheet name overrides
        ' InOutSheet just as the dropped file overrode the file name.
        clsdrProgres = New dRProgres
        clsdrProgres.CustomOwnerForm = Me
        clsdrProgres.CustomHeaderCheck = CBool(pbINOUT.Rows(0)("InOutHeader"))
        clsdrProgres.CustomSetFileName = pbFILENAME
        clsdrProgres.CustomSetSheetName = pbINOUT.Rows(0)("InOutSheet").ToString
        If CsDropSheet <> Nothing Then
            clsdrProgres.CustomSetSheetName = CsDropSheet
        End If
        clsdrProgres.CustomKugiriMoji = pbINOUT.Rows(0)("InOutKugiriMoji").ToString
        clsdrProgres.CustomQuotation = pbINOUT.Rows(0)("InOutQuotation").ToString
        clsdrProgres.CustomEncode = pbINOUT.Rows(0)("InOutEncode").ToString
        clsdrProgres.CustomDNoCheck = pbINOUTDNO
        clsdrProgres.CustomFileDelete = CBool(pbINOUT.Rows(0)("InOutFileDelete"))
        clsdrProgres.CustomBlankLine = CBool(pbINOUT.Rows(0)("InOutBlankLine"))
        ' InOutMatch is read only when that column exists in the SWInOut result, so setting tables
        ' without it still import.
        If PF_DATATABLE_FIELDCHECK("InOutMatch", pbINOUT) Then
            clsdrProgres.CustomMatchField = pbINOUT.Rows(0)("InOutMatch").ToString
        End If
        clsdrProgres.CustomSpaceCut = CBool(pbINOUT.Rows(0)("InOutSpaceCut"))
        clsdrProgres.CustomDigitCut = CBool(pbINOUT.Rows(0)("InOutDigitCut"))
        clsdrProgres.CustomFieldCut = CBool(pbINOUT.Rows(0)("InOutFieldCut"))
        ' The dialog gets its own copy of the field map, so disposing the local table right after
        ' does not empty what the dialog reads.
        clsdrProgres.CustomDatatable = pbINDATATABLE.Copy
        pbINDATATABLE.Dispose()
        ' Codes 1, 2 and 4 all select text processing and 3 selects Excel; code 0 assigns no
        ' processing name.
        Select Case pbINPUTNO
            Case 1, 2, 4
                clsdrProgres.CustomSyori = "TextInput"
            Case 3
                clsdrProgres.CustomSyori = "ExcelInput"
        End Select
        ' ShowDialog blocks until the dialog closes; the starting D_No and W_No it reports mark
        ' where the newly imported rows begin.
        clsdrProgres.ShowDialog()
        pbSTARTDNO = clsdrProgres.CustomDno
        pbSTARTWNO = clsdrProgres.CustomWno
        ' CustomSet 0 is the completed case; any other value only shows InputCancel and skips the
        ' reload.
        Select Case clsdrProgres.CustomSet
            Case 0
                Call PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "dRDataReadWrite", "MsgBox" & PF_XMLSTRING_INDEX("InputComplete"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                '作業テーブル更新
                Select Case PD_SYORI.sMenuRet
                    ' Each menu reloads only rows numbered from the import's start. For example, a
                    ' start W_No of 120 gives "Select * From DWData Where W_No >= 120 Order By
                    ' W_No" and the filter text "[W_No] >= 120". MS0201 reads DWData on the work
                    ' connection; MS0401 reads DMData on the data connection.
                    Case "MS0201"
                        pbSQLSTRING = "[W_No] >= " & pbSTARTWNO.ToString
                        PD_SQLWORK = "Select * From DWData Where W_No >= " & pbSTARTWNO.ToString & " Order By W_No"
                        PD_adapter_WORK = New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_WORK)
                    Case "MS0401"
                        pbSQLSTRING = "[D_No] >= " & pbSTARTDNO.ToString
                        PD_SQLWORK = "Select * From DMData Where D_No >= " & pbSTARTDNO.ToString & " Order By D_No"
                        PD_adapter_WORK = New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
                End Select
                PD_DATATABLE_DATA = New DataTable
                PD_adapter_WORK.Fill(PD_DATATABLE_DATA)
                ' The filter text is stored as SELECT_ID 1 in WSELECTSTRING, enclosed in double
                ' quotes inside the SQL, so later selections start from the imported range.
                PD_SQLWORK = "INSERT INTO WSELECTSTRING (SELECT_ID,SELECT_STRING) "
                PD_SQLWORK = PD_SQLWORK & "Values(1,""" & pbSQLSTRING & """)"
                Call PF_EXECUTENONQUERY(PD_SQLWORK, 1, False)
                ' The lines table is refreshed the same way only when WInportLines exists. For
                ' MS0401 it is filled from DMData with the same D_No range.
                If PF_TABLEEXISTS("WInportLines", 1, Nothing, False) Then
                    '作業テーブル更新
                    Select Case PD_SYORI.sMenuRet
                        Case "MS0201"
                            pbSQLSTRING = "[W_No] >= " & pbSTARTWNO.ToString
                            PD_SQLWORK = "Select * From DWDataLines Where W_No >= " & pbSTARTWNO.ToString & " Order By W_No"
                            PDADAPTER_LINES = New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_WORK)
                        Case "MS0401"
                            pbSQLSTRING = "[D_No] >= " & pbSTARTDNO.ToString
                            PD_SQLWORK = "Select * From DMData Where D_No >= " & pbSTARTDNO.ToString & " Order By D_No"
                            PDADAPTER_LINES = New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
                    End Select
                    PD_DATATABLE_LINES = New DataTable
                    PDADAPTER_LINES.Fill(PD_DATATABLE_LINES)
                End If
                ' This binding is replaced further down by PD_DATATABLE_DATA whenever that table
                ' is set.
                CType(Me.Controls(CDGV), CS_DATAGRIDVIEW).DataSource = PD_DATATABLE_WORK
            Case Else
                Call PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "dRDataReadWrite", "MsgBox" & PF_XMLSTRING_INDEX("InputCancel"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
        End Select
        'データセットした場合
        If PD_DATATABLE_DATA Is Nothing Then
            Exit Sub
        End If
        Dim dgv1 As CS_DATAGRIDVIEW
        dgv1 = CType(Me.Controls(CDGV), CS_DATAGRIDVIEW)
        With dgv1
            .DataSource = PD_DATATABLE_DATA
            ' Print_Date stays in the bound data but is hidden from the grid.
            For I As Integer = 0 To .ColumnCount - 1
                Select Case .Columns(I).DataPropertyName
                    Case "Print_Date"
                        .Columns(I).Visible = False
                End Select
            Next
            ' Row header width follows the digits of the row count: PF_STRINGWIDTH is asked for 4
            ' with 99 rows, 5 with 250 rows, 6 with 5000 rows. With 10000 or more rows the width
            ' is left as it was.
            Select Case PD_DATATABLE_DATA.Rows.Count
                Case Is < 100
                    .RowHeadersWidth = PF_STRINGWIDTH(.Font, "", 4)
                Case Is < 1000
                    .RowHeadersWidth = PF_STRINGWIDTH(.Font, "", 5)
                Case Is < 10000
                    .RowHeadersWidth = PF_STRINGWIDTH(.Font, "", 6)
            End Select
        End With
        ' Button states are re-evaluated against the new data before focus returns to the grid.
        Call SFuncEnabled()
        CType(Me.Controls(CDGV), CS_DATAGRIDVIEW).Focus()
    End Sub

    ''' <summary>
    ''' 条件絞込み
    ''' </summary>
    Private Sub RET_REFINESELECT()
        ' Resets the ten condition rows for narrowing, so conditions entered next combine with "
        ' And ". Row 1's field combo is set to 指定なし, enabled and focused. The other field combos
        ' and every value box and operator combo are cleared and disabled.
        PD_SYORI.sSelectOperator = " And "
        Dim comboField As ComboBox
        Dim textWhere As TextBox
        Dim comboWhere As ComboBox
        For I As Integer = 1 To 10
            If I = 1 Then
                comboField = CType(Me.Controls("comboField" & I.ToString), ComboBox)
                comboField.Text = "指定なし"
                comboField.Enabled = True
                comboField.Focus()
            Else
                comboField = CType(Me.Controls("comboField" & I.ToString), ComboBox)
                comboField.Text = ""
                comboField.Enabled = False
            End If
            textWhere = CType(Me.Controls("textWhere" & I.ToString), TextBox)
            textWhere.Text = ""
            textWhere.Enabled = False
            comboWhere = CType(Me.Controls("comboWhere" & I.ToString), ComboBox)
            comboWhere.Text = ""
            comboWhere.Enabled = False
        Next
    End Sub

    ''' <summary>
    ''' 条件追加
    ''' </summary>
    Private Sub RET_ADDSELECT()
        ' Same reset as RET_REFINESELECT, except that conditions entered next combine with " Or "
        ' to widen the selection.
        PD_SYORI.sSelectOperator = " Or "
        Dim comboField As ComboBox
        Dim textWhere As TextBox
        Dim comboWhere As ComboBox
        For I As Integer = 1 To 10
            If I = 1 Then
                comboField = CType(Me.Controls("comboField" & I.ToString), ComboBox)
                comboField.Text = "指定なし"
                comboField.Enabled = True
                comboField.Focus()
            Else
                comboField = CType(Me.Controls("comboField" & I.ToString), ComboBox)
                comboField.Text = ""
                comboField.Enabled = False
            End If
            textWhere = CType(Me.Controls("textWhere" & I.ToString), TextBox)
            textWhere.Text = ""
            textWhere.Enabled = False
            comboWhere = CType(Me.Controls("comboWhere" & I.ToString), ComboBox)
            comboWhere.Text = ""
            comboWhere.Enabled = False
        Next
    End Sub

    ''' <summary>
    ''' 区分け処理
    ''' </summary>
    Private Sub RET_SECTIONWORK()
        ' Runs the sectioning dialog, then decides from the grid's columns whether the data is now
        ' sectioned. Each Condition flag records that a column exists in the grid; each List flag
        ' records that its label already exists in the field combos.
        Dim prDrSection As DrSection
        Dim prWordCondition As Boolean '印刷順番の列があるかをチェック
        Dim prWordList As Boolean '条件に印刷順番があるかをチェック
        Dim prSnoCondition As Boolean '区分番号の列があるかをチェック
        Dim prSnoList As Boolean '条件に区分番号があるかをチェック
        Dim prHaCondition As Boolean '区分分類の列があるかをチェック
        Dim prHaList As Boolean '条件に区分分類があるかをチェック
        Dim prKbCondition As Boolean '着店/仕分CDの列があるかをチェック
        Dim prKbList As Boolean '条件に着店/仕分CDがあるかをチェック
        Dim comboField As ComboBox
        Dim dgv As DataGridView
        Dim kt As CS_DATAGRIDVIEW
        ' Editing and validation handlers are detached while DrSection runs, so changes it makes
        ' to the grid do not trigger them; all are reattached at the end.
        kt = CType(Me.Controls(CDGV), CS_DATAGRIDVIEW)
        RemoveHandler kt.DataError, AddressOf GridView_DataError
        RemoveHandler kt.CellEnter, AddressOf DgvSelect_CellEnter
        RemoveHandler kt.CellValueChanged, AddressOf GridView_CellValueChanged
        RemoveHandler kt.CellValidated, AddressOf GridView_CellValidated
        RemoveHandler kt.CellValidating, AddressOf GridView_CellValidating
        RemoveHandler kt.EditingControlShowing, AddressOf GridView_EditingControlShowing
        RemoveHandler kt.RowValidating, AddressOf GridView_RowValidating
        kt = Nothing
        prDrSection = New DrSection
        prDrSection.CsOwnerForm = Me
        prDrSection.Owner = Me
        ' An empty SODERBY stays empty; otherwise D_No is appended, e.g. "KuwakeNo," becomes
        ' "KuwakeNo,D_No", which matches the trailing comma RET_CONDITIONREC leaves.
        prDrSection.CsOrderby = If(SODERBY = "", SODERBY, SODERBY & "D_No")
        prDrSection.ShowDialog()
        '背景色の設定
        Dim ca As CS_DATAGRIDVIEW
        ' CellPainting is detached only after the dialog closes, and reattached with the other
        ' handlers below.
        ca = CType(Me.Controls(CDGV), CS_DATAGRIDVIEW)
        RemoveHandler ca.CellPainting, AddressOf DgvSelect_CellPainting
        ca = Nothing
        prWordCondition = False
        prWordList = False
        prSnoCondition = False
        prSnoList = False
        prHaCondition = False
        prHaList = False
        prKbCondition = False
        prKbList = False
        Dim cb As System.Windows.Forms.DataGridView
        cb = CType(Me.Controls(CDGV), DataGridView)
        ' The scan stops early once all four sectioning columns have been found.
        For H As Integer = 0 To cb.ColumnCount - 1
            If prWordCondition AndAlso prSnoCondition AndAlso prHaCondition AndAlso prKbCondition Then Exit For
            If "KuwakeNo" = cb.Columns(H).Name Then prSnoCondition = True
            If "KuwakeKubun" = cb.Columns(H).Name Then prHaCondition = True
            If "PrintNo" = cb.Columns(H).Name Then prWordCondition = True
            If "YamatoCode" = cb.Columns(H).Name Then prKbCondition = True
        Next
        cb = Nothing
        ' Sectioning counts as done only when the grid has a PrintNo column. Without it (no run, or
        ' 区分解除) the selection is a plain one again; the combos and selection table are left unchanged.
        If prWordCondition Then
            ' Only comboField1's items are checked; the result is applied to all ten combos, so a
            ' label is added to every combo only when comboField1 lacks it.
            comboField = CType(Me.Controls("comboField1"), ComboBox)
            For H As Integer = 0 To comboField.Items.Count - 1
                If prWordList AndAlso prSnoList AndAlso prHaList AndAlso prKbList Then Exit For
                If "区分番号" = comboField.Items(H).ToString Then prSnoList = True
                If "区分分類" = comboField.Items(H).ToString Then prHaList = True
                If "印刷順番" = comboField.Items(H).ToString Then prWordList = True
                If "着店/仕分CD" = comboField.Items(H).ToString Then prKbList = True
            Next
            For H As Integer = 1 To 10
                comboField = CType(Me.Controls("comboField" & H.ToString), ComboBox)
                If prWordCondition AndAlso prWordList = False Then comboField.Items.Add("印刷順番")
                If prSnoCondition AndAlso prSnoList = False Then comboField.Items.Add("区分番号")
                If prHaCondition AndAlso prHaList = False Then comboField.Items.Add("区分分類")
                If prKbCondition AndAlso prKbList = False Then comboField.Items.Add("着店/仕分CD")
            Next
            '区分設定済みに設定
            SSECTIONCHECK = True
            ' Missing status text falls back to ten spaces. The _ROWCOUNT_ and _SELECTCOUNT_
            ' placeholders become the data row count and 0.
            SSTATUSTEXT = PF_GETXMLSELECTNODESINNERTEXT(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "StatusText" & PF_XMLSTRING_INDEX("Section"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            If SSTATUSTEXT = Nothing Then SSTATUSTEXT = Space(10)
            Call PS_SETSTATUS(0, SSTATUSTEXT.Replace("_ROWCOUNT_", PD_DATATABLE_DATA.Rows.Count.ToString).Replace("_SELECTCOUNT_", "0"))
            ' Stored selections other than SELECT_ID 1 are deleted and that row's text is cleared,
            ' so sectioned data starts with no active filter; sSelectString takes the scalar
            ' result of the update.
            PD_SQLWORK = "Delete From WSELECTSTRING Where SELECT_ID > " & 1
            Call PF_EXECUTENONQUERY(PD_SQLWORK, 1, False)
            PD_SQLWORK = "Update WSELECTSTRING Set SELECT_STRING = Null "
            PD_SYORI.sSelectString = PF_EXECUTESCALAR(PD_SQLWORK, 1, False)
            dgv = CType(Me.Controls(CDGV), DataGridView)
            ' Sectioned data is made read-only, and the tooltip tells the user why editing is
            ' refused.
            dgv.ReadOnly = True
            dgv = Nothing
            '処理後メッセージ等を表示するツールチップを設定
            Call ToolTip1.SetToolTip(CType(Me.Controls(CDGV), DataGridView), "区分け済みデータは編集できません")
        ElseIf PD_DATATABLE_DATA IsNot Nothing Then
            SSECTIONCHECK = False
            SSTATUSTEXT = PF_GETXMLSELECTNODESINNERTEXT(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "StatusText" & PF_XMLSTRING_INDEX("Select"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            Call PS_SETSTATUS(0, SSTATUSTEXT.Replace("_ROWCOUNT_", PD_DATATABLE_DATA.Rows.Count.ToString).Replace("_SELECTCOUNT_", PF_EXECUTESCALAR("Select Max(SELECT_ID) From WSELECTSTRING", 1, False)))
        End If
        Call SFuncEnabled()
        kt = CType(Me.Controls(CDGV), CS_DATAGRIDVIEW)
        ' Each handler is removed before being added, so repeated calls do not stack a second copy
        ' of a handler that is already attached once.
        RemoveHandler kt.DataError, AddressOf GridView_DataError
        AddHandler kt.DataError, AddressOf GridView_DataError
        RemoveHandler kt.CellPainting, AddressOf DgvSelect_CellPainting
        AddHandler kt.CellPainting, AddressOf DgvSelect_CellPainting
        RemoveHandler kt.CellEnter, AddressOf DgvSelect_CellEnter
        AddHandler kt.CellEnter, AddressOf DgvSelect_CellEnter
        RemoveHandler kt.CellValueChanged, AddressOf GridView_CellValueChanged
        AddHandler kt.CellValueChanged, AddressOf GridView_CellValueChanged
        RemoveHandler kt.CellValidated, AddressOf GridView_CellValidated
        AddHandler kt.CellValidated, AddressOf GridView_CellValidated
        RemoveHandler kt.CellValidating, AddressOf GridView_CellValidating
        AddHandler kt.CellValidating, AddressOf GridView_CellValidating
        RemoveHandler kt.EditingControlShowing, AddressOf GridView_EditingControlShowing
        AddHandler kt.EditingControlShowing, AddressOf GridView_EditingControlShowing
        RemoveHandler kt.RowValidating, AddressOf GridView_RowValidating
        AddHandler kt.RowValidating, AddressOf GridView_RowValidating
        kt = Nothing
    End Sub

    Private Sub RET_CONDITIONREC()
        ' Shows the sort-condition dialog with the current order and takes back whatever order it
        ' returns, then shows it through SOrderByDsp.
        Dim prDrCondition As New dRCondition
        prDrCondition.Owner = Me
        prDrCondition.customOwnerForm = Me
        prDrCondition.customOrderby = SODERBY
        prDrCondition.ShowDialog()
        SODERBY = prDrCondition.customOrderby
        ' A trailing ",D_No" is cut back to a trailing comma, e.g. "KuwakeNo,D_No" becomes
        ' "KuwakeNo,", so D_No is not doubled when RET_SECTIONWORK appends it again.
        If Strings.Right(SODERBY, 5) = ",D_No" Then SODERBY = Strings.Left(SODERBY, Len(SODERBY) - 4)
        SOrderByDsp()
    End Sub
    Private Sub RET_CONDITIONEDIT()
        ' Rebuilds UserCondition with a new schema while keeping its rows: copy to
        ' OldUserCondition, drop, recreate, copy back, drop the copy. Every statement runs with
        ' connection index 0.
        Dim pbSQLSTRING As String = ""
        ' An OldUserCondition left from an earlier run is dropped first, since Select Into needs
        ' the target name free.
        If PF_TABLEEXISTS("OldUserCondition", 0, Nothing, False) Then
            pbSQLSTRING = "Drop Table OldUserCondition"
            Call PF_EXECUTENONQUERY(pbSQLSTRING, 0, False)
        End If
        pbSQLSTRING = "Select * Into OldUserCondition From UserCondition"
        Call PF_EXECUTENONQUERY(pbSQLSTRING, 0, False)
        pbSQLSTRING = "Drop Table UserCondition"
        Call PF_EXECUTENONQUERY(pbSQLSTRING, 0, False)
        ' The new table has an identity ID, MenuRet, ten ItemNo/SelectWord/Operator triples built
        ' by the loop, then UserName and OrderBy.
        pbSQLSTRING = "CREATE TABLE UserCondition (ID INTEGER IDENTITY(1,1) PRIMARY KEY,MenuRet NVARCHAR(20) NULL,SelectNo Integer Null,SelectTitle Nvarchar(50) Null,DefaultCheck BIT DEFAULT 0,Conditions Nvarchar(30) Null"
        For J As Integer = 1 To 10
            pbSQLSTRING = pbSQLSTRING & ",ItemNo" & J.ToString & " Integer Null,SelectWord" & J.ToString & " Nvarchar(255) Null,Operator" & J.ToString & " Nvarchar(30) Null"
        Next
        pbSQLSTRING = pbSQLSTRING & ",UserName Nvarchar(255) Null, OrderBy Nvarchar(255) Null)"
        Call PF_EXECUTENONQUERY(pbSQLSTRING, 0, False)
        ' ID, MenuRet and OrderBy are not in the column list, so copied rows are numbered afresh
        ' and their MenuRet and OrderBy stay null.
        pbSQLSTRING = "INSERT INTO UserCondition ( SelectNo, SelectTitle, DefaultCheck, Conditions, ItemNo1, SelectWord1, Operator1, ItemNo2, SelectWord2, Operator2, ItemNo3, SelectWord3, Operator3, ItemNo4, SelectWord4, Operator4, ItemNo5, SelectWord5, Operator5, ItemNo6, SelectWord6, Operator6, ItemNo7, SelectWord7, Operator7, ItemNo8, SelectWord8, Operator8, ItemNo9, SelectWord9, Operator9, ItemNo10, SelectWord10, Operator10, UserName ) SELECT SelectNo, SelectTitle, DefaultCheck, Conditions, ItemNo1, SelectWord1, Operator1, ItemNo2, SelectWord2, Operator2, ItemNo3, SelectWord3, Operator3, ItemNo4, SelectWord4, Operator4, ItemNo5, SelectWord5, Operator5, ItemNo6, SelectWord6, Operator6, ItemNo7, SelectWord7, Operator7, ItemNo8, SelectWord8, Operator8, ItemNo9, SelectWord9, Operator9, ItemNo10, SelectWord10, Operator10, UserName FROM OldUserCondition;"
        Call PF_EXECUTENONQUERY(pbSQLSTRING, 0, False)
        ' The backup table is dropped once its rows have been copied back into UserCondition.
        pbSQLSTRING = "Drop Table OldUserCondition"
        Call PF_EXECUTENONQUERY(pbSQLSTRING, 0, False)
    End Sub

End Class
