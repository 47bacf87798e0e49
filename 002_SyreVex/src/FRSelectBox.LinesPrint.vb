Imports System.Data.OleDb
Partial Public Class FRSelectBox
    Inherits System.Windows.Forms.Form
#Region "VAL定数指定"
#End Region
#Region "VAL型指定"
#End Region
#Region "明細更新処理"
    ''' <summary>
    ''' 明細更新処理
    ''' </summary>
    Private Sub RET_LINESDATAUP()
        ' Makes sure the current record has line rows numbered 1 to sLinesCount, inserting any
        ' that are missing. It then loads them into PD_DATATABLE_LINES through a new
        ' PDADAPTER_LINES. Tables and key columns depend on the menu code.
        If PD_SYSTEM_SETTING.sLinesCheck = True Then
            Dim LDNO As Long = 0
            Dim LHNO As Long = 0
            Dim IOLD As Boolean = False
            Try
                ' The row is found through the grid row's DataBoundItem, so its index in
                ' PD_DATATABLE_DATA is correct even when the grid is sorted.
                Dim IROW As Integer = PD_DATATABLE_DATA.Rows.IndexOf(CType(CType(Me.Controls(CDGV), CS_DATAGRIDVIEW).CurrentRow.DataBoundItem, DataRowView).Row)
                ' An empty or non-numeric D_No makes this conversion throw, which reaches the
                ' Catch and its message.
                LDNO = CType(PD_DATATABLE_DATA.Rows(IROW).Item("D_No").ToString, Integer)
                Dim LKENSU As Integer = 0
                Select Case PD_SYORI.sMenuRet
                    Case Is = "MS0401"
                        'データ
                        PD_SQLWORK = "Select Count(D_No) as 件数 From DMDataLines Where D_No=" & PD_DATATABLE_DATA.Rows(IROW).Item("D_No").ToString
                        LKENSU = CInt(PF_EXECUTESCALAR(PD_SQLWORK, 0, False))
                        ' The full scan runs only when the count is below sLinesCount. For
                        ' example, with a limit of 5 and L_No 1, 2 and 4, the count is 3, so L_No
                        ' 3 and 5 are inserted. Rows 1, 2, 4, 6 and 7 give a count of 5, so the
                        ' scan is skipped.
                        If LKENSU < PD_SYSTEM_SETTING.sLinesCount Then
                            For Ib As Integer = 1 To PD_SYSTEM_SETTING.sLinesCount
                                PD_SQLWORK = "Select Count(D_No) as 件数 From DMDataLines Where D_No=" & PD_DATATABLE_DATA.Rows(IROW).Item("D_No").ToString & " And L_No=" & Ib
                                If CInt(PF_EXECUTESCALAR(PD_SQLWORK, 0, False)) = 0 Then
                                    ' Each inserted row carries only D_No and L_No.
                                    PD_SQLWORK = "INSERT INTO DMDataLines (D_No,L_No) Values(" & LDNO & "," & Ib & ")"
                                    PF_EXECUTENONQUERY(PD_SQLWORK, 0, False)
                                End If
                            Next
                        End If
                        PD_SQLWORK = "Select * From DMDataLines Where D_No=" & PD_DATATABLE_DATA.Rows(IROW).Item("D_No").ToString & " Order By L_No"
                        PD_DATATABLE_LINES = New DataTable
                        PDADAPTER_LINES = New OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
                        PDADAPTER_LINES.Fill(PD_DATATABLE_LINES)
                        PintSubCol = 3
                    Case Is = "MS0301"
                        '発注データ
                        LHNO = CType(PD_DATATABLE_DATA.Rows(IROW).Item("W_No").ToString, Integer)
                        PD_SQLWORK = "Select Count(W_No) as 件数 From DHDataLines Where W_No=" & PD_DATATABLE_DATA.Rows(IROW).Item("W_No").ToString
                        LKENSU = CInt(PF_EXECUTESCALAR(PD_SQLWORK, 0, False))
                        If LKENSU < PD_SYSTEM_SETTING.sLinesCount Then
                            For Ib As Integer = 1 To PD_SYSTEM_SETTING.sLinesCount
                                PD_SQLWORK = "Select Count(D_No) as 件数 From DHDataLines Where W_No=" & PD_DATATABLE_DATA.Rows(IROW).Item("W_No").ToString & " And L_No=" & Ib
                                If CInt(PF_EXECUTESCALAR(PD_SQLWORK, 0, False)) = 0 Then
                                    PD_SQLWORK = "INSERT INTO DHDataLines (D_No,L_No,W_NO) Values(" & LDNO & "," & Ib & "," & LHNO & ")"
                                    PF_EXECUTENONQUERY(PD_SQLWORK, 0, False)
                                End If
                            Next
                        End If
                        PD_SQLWORK = "Select * From DHDataLines Where W_No=" & LHNO & " Order By L_No"
                        PD_DATATABLE_LINES = New DataTable
                        PDADAPTER_LINES = New OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
                        PDADAPTER_LINES.Fill(PD_DATATABLE_LINES)
                        PintSubCol = 4
                    ' This branch uses connection index 1 and PD_connection_WORK, which it opens
                    ' here. The connection is closed again both before the Fill and in Finally.
                    Case Is = "MS0201"
                        LHNO = CType(PD_DATATABLE_DATA.Rows(IROW).Item("W_No").ToString, Integer)
                        If PD_connection_WORK.State = ConnectionState.Closed Then
                            PD_connection_WORK.Open()
                        End If
                        PD_SQLWORK = "Select Count(W_No) as 件数 From DWDataLines Where W_No=" & PD_DATATABLE_DATA.Rows(IROW).Item("W_No").ToString
                        ' A scalar result that cannot be parsed as an integer is treated as zero
                        ' existing lines.
                        If Not Integer.TryParse(PF_EXECUTESCALAR(PD_SQLWORK, 1, True), LKENSU) Then
                            LKENSU = 0
                        End If
                        ' When the count equals the limit, nothing is inserted. Otherwise line
                        ' rows are copied and then gaps are filled.
                        If LKENSU = PD_SYSTEM_SETTING.sLinesCount Then
                        Else
                            If LKENSU < PD_SYSTEM_SETTING.sLinesCount Then
                                ' The columns in PD_MASKLIST_LINE are copied from DMDataLines in
                                ' the .mdb file named by the settings, using the [file].[table]
                                ' syntax. Only L_No above the current count is copied, so a count
                                ' of 2 copies L_No 3 onward.
                                PD_SQLWORK = "INSERT INTO DWDataLines (D_No,L_No,W_NO," & PD_MASKLIST_LINE & ") "
                                PD_SQLWORK = PD_SQLWORK & " SELECT D_No, L_No, " & PD_DATATABLE_DATA.Rows(IROW).Item("W_No").ToString & " AS W_NO, " & PD_MASKLIST_LINE & " "
                                PD_SQLWORK = PD_SQLWORK & "FROM [" & PD_SYSTEM_SETTING.sDataFolder & PD_SYSTEM_SETTING.sMdbName & ".mdb].[DMDataLines] WHERE D_No=" & LDNO & " And L_No>" & LKENSU
                                PF_EXECUTENONQUERY(PD_SQLWORK, 1, True)
                            End If
                            ' The lines are recounted after the copy, and any remaining gaps up to
                            ' sLinesCount are filled with rows holding only keys.
                            PD_SQLWORK = "Select Count(W_No) as 件数 From DWDataLines Where W_No=" & PD_DATATABLE_DATA.Rows(IROW).Item("W_No").ToString
                            If Not Integer.TryParse(PF_EXECUTESCALAR(PD_SQLWORK, 1, True), LKENSU) Then
                                LKENSU = 0
                            End If
                            If LKENSU < PD_SYSTEM_SETTING.sLinesCount Then
                                For Ib As Integer = 1 To PD_SYSTEM_SETTING.sLinesCount
                                    PD_SQLWORK = "Select Count(W_No) as 件数 From DWDataLines Where W_No=" & PD_DATATABLE_DATA.Rows(IROW).Item("W_No").ToString & " And L_No=" & Ib
                                    If CInt(PF_EXECUTESCALAR(PD_SQLWORK, 0, False)) = 0 Then
                                        PD_SQLWORK = "INSERT INTO DWDataLines (D_No,L_No,W_NO) Values(" & LDNO & "," & Ib & "," & LHNO & ")"
                                        PF_EXECUTENONQUERY(PD_SQLWORK, 1, True)
                                    End If
                                Next
                            End If
                            ' PS_DEFAULTUPDATESQL_LINE receives the W_No whenever the count was
                            ' not exactly the limit, including when it was above it.
                            PS_DEFAULTUPDATESQL_LINE(LHNO)
                        End If
                        ' The connection is closed before the Fill. Fill opens a closed connection
                        ' itself and closes it again afterwards.
                        If PD_connection_WORK.State = ConnectionState.Open Then
                            PD_connection_WORK.Close()
                        End If
                        PD_SQLWORK = "Select * " & " From DWDataLines Where W_No=" & LHNO & " Order By L_No"
                        PD_DATATABLE_LINES = New DataTable
                        PDADAPTER_LINES = New OleDbDataAdapter(PD_SQLWORK, PD_connection_WORK)
                        PDADAPTER_LINES.Fill(PD_DATATABLE_LINES)
                        PintSubCol = 4
                End Select
            Catch ex As Exception
                ' Any failure is reported with a fixed prefix plus the exception text, and the
                ' method returns normally.
                MsgBox("明細更新処理エラー/" & ex.Message)
            Finally
                ' For MS0201 the work connection is closed even after an error.
                If PD_SYORI.sMenuRet = "MS0201" AndAlso PD_connection_WORK.State = ConnectionState.Open Then
                    PD_connection_WORK.Close()
                End If
            End Try
        End If
    End Sub
#End Region
#Region "LINESOPEN"
    ''' <summary>
    ''' Focuses the grid, refreshes the current record's line rows, then opens FRLines as an MDI
    ''' child owned by this form. FRLines receives the DataTable index of the current record. This
    ''' form stays disabled while it is open.
    ''' </summary>
    Private Sub RET_LINES()
        If PD_SYSTEM_SETTING.sLinesCheck = True Then
            MyBase.Select()
            CType(Me.Controls(CDGV), DataGridView).Select()
            CType(Me.Controls(CDGV), DataGridView).Focus()
            RET_LINESDATAUP()
            ' sDblFrm is set before FRLines opens.
            PD_SYORI.sDblFrm = True
            Try
                ' The form caption is changed to "LinesOpen" before the lines form is created.
                Me.Text = "LinesOpen"
                Dim LINES As New FRLines With {
                    .CustomOwnerName = Me.Name,
                    .CustomOwnerForm = Me,
                    .CustomOwnerIndex = PD_DATATABLE_DATA.Rows.IndexOf(CType(CType(Me.Controls(CDGV), CS_DATAGRIDVIEW).CurrentRow.DataBoundItem, DataRowView).Row),
                    .Owner = Me
                }
                Me.Enabled = False
                ' The parent set before Show, as for FRList in FMMenu.SMenuRet.
                LINES.MdiParent = FMMain
                LINES.Show()
            Catch ex As Exception
                ' If creating or showing the lines form fails, the GridOpen message is shown.
                PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "FRLines", "Form", "MsgBox" & PF_XMLSTRING_INDEX("GridOpen"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            End Try
        End If
    End Sub

#End Region
#Region "単印刷（単票）処理"
    ''' <summary>
    ''' Opens the print menu for the current record only, so the start and end index are the same.
    ''' It returns False when no "Single" layout exists. When an exception is caught it also returns
    ''' the default False.
    ''' </summary>
    Private Function RET_SINGLEPRINT() As Boolean
        If PF_LAYOUTLISTCHECK("Single") = False Then
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "DrPrintMenu", "Form", "MsgBox" & PF_XMLSTRING_INDEX("NotFormList"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            RET_SINGLEPRINT = False
            Exit Function
        End If
        PD_DATATABLE_PRINTMENU = New DataTable
        PS_PRINTMENUSET("Single")
        PS_PRINTMEMORYSET()
        Dim ObjPrintMenue As New DrPrintMenu
        Dim LSTSET As String = Nothing
        Dim INUM As Integer = 0
        Try
            RET_LINETABLEPRINT()
            ' PD_DATATABLE_PRINT is set to the same table object as PD_DATATABLE_DATA, not to a
            ' copy.
            PD_DATATABLE_PRINT = PD_DATATABLE_DATA
            PS_PRINTFIELDID()
            INUM = PD_DATATABLE_DATA.Rows.IndexOf(CType(CType(Me.Controls(CDGV), DataGridView).CurrentRow.DataBoundItem, DataRowView).Row)
            ObjPrintMenue.CS_IndexStart = INUM
            ObjPrintMenue.CS_IndexEnd = INUM
            ObjPrintMenue.CS_OwnerForm = Me
            ' The lines table is loaded for the current record before the print menu is shown.
            RET_LINESDATAUP()
            ObjPrintMenue.CS_Syori = "Single"
            ObjPrintMenue.CS_OwnerName = Me.Name
            If "" <> PD_SYSTEM_SETTING.sPrintLayoutName Then
                ObjPrintMenue.CS_LayoutName = PD_DATATABLE_DATA.Rows(INUM).Item(PD_SYSTEM_SETTING.sPrintLayoutName).ToString
            End If
            If "" <> PD_SYSTEM_SETTING.sPrintPagesField Then
                ' A page count is used only when the record's value is numeric, and it also
                ' becomes the total page count.
                If IsNumeric(PD_DATATABLE_DATA.Rows(INUM).Item(PD_SYSTEM_SETTING.sPrintPagesField).ToString) Then
                    ObjPrintMenue.CS_PrintPage = CType(PD_DATATABLE_DATA.Rows(INUM).Item(PD_SYSTEM_SETTING.sPrintPagesField).ToString, Integer)
                    ObjPrintMenue.CS_TOTALPAGE = ObjPrintMenue.CS_PrintPage
                End If
            End If
            If "" <> PD_SYSTEM_SETTING.sNinusiNoField Then
                ' A non-numeric value for this field becomes -1.
                If IsNumeric(PD_DATATABLE_DATA.Rows(INUM).Item(PD_SYSTEM_SETTING.sNinusiNoField)) = True Then
                    ObjPrintMenue.CS_NinusiNo = CType(PD_DATATABLE_DATA.Rows(INUM).Item(PD_SYSTEM_SETTING.sNinusiNoField).ToString, Integer)
                Else
                    ObjPrintMenue.CS_NinusiNo = -1
                End If
            End If
            If "" <> PD_SYSTEM_SETTING.sNinusiCDField Then
                ' Mid(…, 2) drops the first character of the setting to get the column name. For
                ' example, a setting of "XCode" reads column "Code".
                ObjPrintMenue.CS_NinusiCD = PD_DATATABLE_DATA.Rows(INUM).Item(Mid(PD_SYSTEM_SETTING.sNinusiCDField, 2)).ToString
            End If
            Me.Enabled = False
            ' The parent set before Show, as for FRList in FMMenu.SMenuRet.
            ObjPrintMenue.MdiParent = FMMain
            ObjPrintMenue.Show()
            ' Show does not block, so this returns CS_Search as it is right after the menu opens.
            Return ObjPrintMenue.CS_Search
        Catch ex As Exception
            MsgBox("単印刷処理エラー/" & Err.Description)
        End Try
    End Function
#End Region
#Region "データ№の設定処理"
    ''' <summary>
    ''' Needs at least one DMData row. It confirms with the RunDM message when sSyskbn is 2 and with
    ''' the Run message otherwise. It then runs the progress dialog for "DataNoSet" and reloads the
    ''' grid from DMData.
    ''' </summary>
    Private Sub RET_DATANOSET()
        Dim ITOTAL As Integer = CInt(PF_EXECUTESCALAR("Select Count(AutoNo) As Cnt From DMData", 0, False))
        If ITOTAL = 0 Then
            '明細処理なし
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function" & PF_XMLSTRING_INDEX(SMENU), "Item" & PF_XMLSTRING_INDEX("Other"), "DropDownItem" & PF_XMLSTRING_INDEX("DataNoSet"), "MsgBox" & PF_XMLSTRING_INDEX("Nothing"), Nothing, Nothing, Nothing, Nothing, Nothing)
            Exit Sub
        End If
        If PD_SYSTEM_SETTING.sSyskbn = 2 Then
            If PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function" & PF_XMLSTRING_INDEX(SMENU), "Item" & PF_XMLSTRING_INDEX("Other"), "DropDownItem" & PF_XMLSTRING_INDEX("DataNoSet"), "MsgBox" & PF_XMLSTRING_INDEX("RunDM"), Nothing, Nothing, Nothing, Nothing, Nothing) = MsgBoxResult.No Then
                Exit Sub
            End If
        Else
            If PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function" & PF_XMLSTRING_INDEX(SMENU), "Item" & PF_XMLSTRING_INDEX("Other"), "DropDownItem" & PF_XMLSTRING_INDEX("DataNoSet"), "MsgBox" & PF_XMLSTRING_INDEX("Run"), Nothing, Nothing, Nothing, Nothing, Nothing) = MsgBoxResult.No Then
                Exit Sub
            End If
        End If
        Dim DRPROGRESS As New dRProgres With {
            .CustomOwnerForm = Me,
            .CustomSyori = "DataNoSet"
        }
        ' ShowDialog blocks until the progress form closes, so CustomSet is read only after the
        ' operation has finished.
        DRPROGRESS.ShowDialog()
        If DRPROGRESS.CustomSet = clsdRProgres.CustomSet.Complete Then
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function" & PF_XMLSTRING_INDEX(SMENU), "Item" & PF_XMLSTRING_INDEX("Other"), "DropDownItem" & PF_XMLSTRING_INDEX("DataNoSet"), "MsgBox" & PF_XMLSTRING_INDEX("Complet"), Nothing, Nothing, Nothing, Nothing, Nothing)
        Else
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function" & PF_XMLSTRING_INDEX(SMENU), "Item" & PF_XMLSTRING_INDEX("Other"), "DropDownItem" & PF_XMLSTRING_INDEX("DataNoSet"), "MsgBox" & PF_XMLSTRING_INDEX("Err"), Nothing, Nothing, Nothing, Nothing, Nothing)
        End If
        With CType(Me.Controls(CDGV), CS_DATAGRIDVIEW)
            ' The grid is reloaded whether or not the operation succeeded, but only if it had
            ' rows.
            If 0 < .RowCount Then
                PD_SQLWORK = "SELECT * FROM DMData"
                If PD_SYORI.sSelectString <> "" Then
                    PD_SQLWORK = PD_SQLWORK & " Where " & PD_SYORI.sSelectString
                End If
                PD_SQLWORK = PD_SQLWORK & " Order By D_No"
                PD_DATATABLE_DATA = New DataTable
                ' A new adapter replaces PD_adapter_WORK, so later Update calls in RET_DELETE use
                ' this reloaded SELECT.
                PD_adapter_WORK = New OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
                PD_adapter_WORK.Fill(PD_DATATABLE_DATA)
                .DataSource = PD_DATATABLE_DATA
                For Cou As Integer = 0 To .ColumnCount - 1
                    ' The Print_Date column is hidden again after rebinding, because the new data
                    ' source regenerates the columns.
                    If .Columns(Cou).DataPropertyName = "Print_Date" Then
                        .Columns(Cou).Visible = False
                    End If
                Next
            End If
        End With
    End Sub
#End Region
#Region "発注No№の設定処理"
    ''' <summary>
    ''' Works the same way as RET_DATANOSET, but on DHData: it runs the progress dialog for
    ''' "WorkNoSet" and reloads ordered by W_No. It always uses the Run confirmation.
    ''' </summary>
    Private Sub RET_WORKNOSET()
        Dim ITOTAL As Integer = CInt(PF_EXECUTESCALAR("Select Count(AutoNo) As Cnt From DHData", 0, False))
        If ITOTAL = 0 Then
            '明細処理なし
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function" & PF_XMLSTRING_INDEX(SMENU), "Item" & PF_XMLSTRING_INDEX("Other"), "DropDownItem" & PF_XMLSTRING_INDEX("WorkNoSet"), "MsgBox" & PF_XMLSTRING_INDEX("Nothing"), Nothing, Nothing, Nothing, Nothing, Nothing)
            Exit Sub
        End If
        If PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function" & PF_XMLSTRING_INDEX(SMENU), "Item" & PF_XMLSTRING_INDEX("Other"), "DropDownItem" & PF_XMLSTRING_INDEX("WorkNoSet"), "MsgBox" & PF_XMLSTRING_INDEX("Run"), Nothing, Nothing, Nothing, Nothing, Nothing) = MsgBoxResult.No Then
            Exit Sub
        End If
        Dim DRPROGRESS As New dRProgres With {
            .CustomOwnerForm = Me,
            .CustomSyori = "WorkNoSet"
        }
        DRPROGRESS.ShowDialog()
        If DRPROGRESS.CustomSet = clsdRProgres.CustomSet.Complete Then
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function" & PF_XMLSTRING_INDEX(SMENU), "Item" & PF_XMLSTRING_INDEX("Other"), "DropDownItem" & PF_XMLSTRING_INDEX("WorkNoSet"), "MsgBox" & PF_XMLSTRING_INDEX("Complet"), Nothing, Nothing, Nothing, Nothing, Nothing)
        Else
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function" & PF_XMLSTRING_INDEX(SMENU), "Item" & PF_XMLSTRING_INDEX("Other"), "DropDownItem" & PF_XMLSTRING_INDEX("WorkNoSet"), "MsgBox" & PF_XMLSTRING_INDEX("Err"), Nothing, Nothing, Nothing, Nothing, Nothing)
        End If
        With CType(Me.Controls(CDGV), CS_DATAGRIDVIEW)
            If 0 < .RowCount Then
                PD_SQLWORK = "SELECT * FROM DHData"
                If PD_SYORI.sSelectString <> "" Then
                    PD_SQLWORK = PD_SQLWORK & " Where " & PD_SYORI.sSelectString
                End If
                PD_SQLWORK = PD_SQLWORK & " Order By W_No"
                PD_DATATABLE_DATA = New DataTable
                PD_adapter_WORK = New OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
                PD_adapter_WORK.Fill(PD_DATATABLE_DATA)
                .DataSource = PD_DATATABLE_DATA
                For Cou As Integer = 0 To .ColumnCount - 1
                    If .Columns(Cou).DataPropertyName = "Print_Date" Then
                        .Columns(Cou).Visible = False
                    End If
                Next
            End If
        End With
    End Sub
#End Region
#Region "リスト印刷（単票）処理"
    ''' <summary>
    ''' Opens the print menu in "List" mode over every row of PD_DATATABLE_PRINT, after the print
    ''' tables are prepared. It exits when no "List" layout exists.
    ''' </summary>
    Private Sub RET_LISTPRINT()
        If PF_LAYOUTLISTCHECK("List") = False Then
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "DrPrintMenu", "Form", "MsgBox" & PF_XMLSTRING_INDEX("NotListList"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            Exit Sub
        End If
        PD_DATATABLE_PRINTMENU = New DataTable
        PS_PRINTMENUSET("List")
        PS_PRINTMEMORYSET()
        SPrintData()
        RET_LINETABLEPRINT()
        PS_PRINTFIELDID()
        Dim ObjPrintMenue As New DrPrintMenu
        Dim LSTSET As String = Nothing
        Dim INUM As Integer = 0
        ' D_No is appended directly to SODERBY, so a non-empty SODERBY must end with a separator.
        ' For example, "Name, " gives "Name, D_No", while an empty SODERBY stays "".
        ObjPrintMenue.CS_LISTORDER = If(SODERBY = "", SODERBY, SODERBY & "D_No")
        Me.Refresh()
        Try
            Me.Text = "PrintOpen"
            ObjPrintMenue.CS_IndexStart = 0
            ' The index range covers the whole print table. An empty table gives an end index of
            ' -1.
            ObjPrintMenue.CS_IndexEnd = PD_DATATABLE_PRINT.Rows.Count - 1
            ObjPrintMenue.CS_OwnerForm = Me
            RET_LINESDATAUP()
            ObjPrintMenue.CS_Syori = "List"
            ObjPrintMenue.CS_OwnerName = Me.Name
            Me.Enabled = False
            ' The parent set before Show, as for FRList in FMMenu.SMenuRet.
            ObjPrintMenue.MdiParent = FMMain
            ObjPrintMenue.Show()
        Catch ex As Exception
            MsgBox("リスト処理エラー/" & Err.Description)
        End Try
    End Sub
#End Region
#Region "全印刷（単票）処理"
    ''' <summary>
    ''' Opens the print menu in "All" mode over every print row. It first works out the total page
    ''' count: one page per row when no page field is set or present, and otherwise the sum of the
    ''' field.
    ''' </summary>
    Private Function RET_ALLPRINT() As Boolean
        If PF_LAYOUTLISTCHECK("All") = False Then
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "DrPrintMenu", "Form", "MsgBox" & PF_XMLSTRING_INDEX("NotFormList"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            RET_ALLPRINT = False
            Exit Function
        End If
        PD_DATATABLE_PRINTMENU = New DataTable
        PS_PRINTMENUSET("All")
        PS_PRINTMEMORYSET()
        SPrintData()
        RET_LINETABLEPRINT()
        PS_PRINTFIELDID()
        Dim ObjPrintMenue As New DrPrintMenu
        Try
            ObjPrintMenue.CS_IndexStart = 0
            ObjPrintMenue.CS_IndexEnd = PD_DATATABLE_PRINT.Rows.Count - 1
            If "" = PD_SYSTEM_SETTING.sPrintPagesField Then
                ObjPrintMenue.CS_TOTALPAGE = PD_DATATABLE_PRINT.Rows.Count
            Else
                If PD_DATATABLE_PRINT.Columns.Contains(PD_SYSTEM_SETTING.sPrintPagesField) = True Then
                    Dim ISET As Integer = 0
                    ' DoEvents lets pending UI messages run before the summing loop.
                    Application.DoEvents()
                    For Cou As Integer = 0 To PD_DATATABLE_PRINT.Rows.Count - 1
                        ' A blank page value counts as one page. For example, "2", "" and "3"
                        ' total 6.
                        If "" = PD_DATATABLE_PRINT.Rows(Cou).Item(PD_SYSTEM_SETTING.sPrintPagesField).ToString Then
                            ISET += 1
                        Else
                            ' A non-numeric page value makes this conversion throw, and the error
                            ' is handled in the Catch.
                            ISET += CType(PD_DATATABLE_PRINT.Rows(Cou).Item(PD_SYSTEM_SETTING.sPrintPagesField).ToString, Integer)
                        End If
                    Next
                    ObjPrintMenue.CS_TOTALPAGE = ISET
                Else
                    ObjPrintMenue.CS_TOTALPAGE = PD_DATATABLE_PRINT.Rows.Count
                End If
            End If
            ObjPrintMenue.CS_OwnerForm = Me
            RET_LINESDATAUP()
            ObjPrintMenue.CS_Syori = "All"
            ObjPrintMenue.CS_OwnerName = Me.Name
            ' NinusiNo is -1 for a print of all records.
            ObjPrintMenue.CS_NinusiNo = -1
            Me.Enabled = False
            ' The parent set before Show, as for FRList in FMMenu.SMenuRet.
            ObjPrintMenue.MdiParent = FMMain
            ObjPrintMenue.Show()
            Return ObjPrintMenue.CS_Search
        Catch ex As Exception
            ' An error raised by the print menu once it is shown leaves the menu open; only an
            ' error that keeps it from opening is reported.
            If Not ObjPrintMenue.Visible Then MsgBox("全印刷処理エラー/" & ex.Message)
        End Try
    End Function
#End Region
#Region "前回リセット"
    ''' <summary>
    ''' Undoes the latest search. WSELECTSTRING holds filter strings by SELECT_ID, so the highest
    ''' entry is deleted and the one below it becomes the filter again. The data is then reselected
    ''' and rebound, and the status bar is updated.
    ''' </summary>
    Private Sub RET_RELEASE()
        Dim ISEARCHNO As Integer = 0
        PD_SQLWORK = "Select Max([SELECT_ID]) As IDMAX From WSELECTSTRING"
        ISEARCHNO = CInt(PF_EXECUTESCALAR(PD_SQLWORK, 1, False))
        PD_SQLWORK = "Delete From WSELECTSTRING Where SELECT_ID = " & ISEARCHNO
        PF_EXECUTENONQUERY(PD_SQLWORK, 1, False)
        ' For example, with IDs 1, 2 and 3, entry 3 is deleted and entry 2's string is restored.
        ISEARCHNO -= 1
        PD_SQLWORK = "Select SELECT_STRING From WSELECTSTRING Where SELECT_ID = " & ISEARCHNO
        PD_SYORI.sSelectString = PF_EXECUTESCALAR(PD_SQLWORK, 1, False)
        ' The operator is " And" only while SDATASELECT runs and is cleared straight afterwards.
        PD_SYORI.sSelectOperator = " And"
        SDATASELECT()
        PD_SYORI.sSelectOperator = ""
        CType(Me.Controls(CDGV), CS_DATAGRIDVIEW).DataSource = PD_DATATABLE_DATA
        ' With SSECTIONCHECK set, the shown search count is one less. For example, 2 is shown as
        ' 1.
        If SSECTIONCHECK = True Then
            ISEARCHNO -= 1
        End If
        ' The placeholders _ROWCOUNT_ and _SELECTCOUNT_ in SSTATUSTEXT are replaced with the
        ' loaded row count and the search level.
        PS_SETSTATUS(0, SSTATUSTEXT.Replace("_ROWCOUNT_", PD_DATATABLE_DATA.Rows.Count.ToString).Replace("_SELECTCOUNT_", ISEARCHNO.ToString))
        SFuncEnabled()
    End Sub
#End Region
#Region "最初に戻す"
    ''' <summary>
    ''' Returns to the first search. Every WSELECTSTRING entry above ID 1 is deleted, ID 1's filter
    ''' is restored, and the data is reselected. The shown search count becomes 1, or 0 when
    ''' SSECTIONCHECK is set.
    ''' </summary>
    Private Sub RET_ALLRELEASE()
        Dim ISEARCHNO As Integer = 1
        PD_SQLWORK = "Delete From WSELECTSTRING Where SELECT_ID > " & ISEARCHNO
        PF_EXECUTENONQUERY(PD_SQLWORK, 1, False)
        PD_SQLWORK = "Select SELECT_STRING From WSELECTSTRING Where SELECT_ID = " & ISEARCHNO
        PD_SYORI.sSelectString = PF_EXECUTESCALAR(PD_SQLWORK, 1, False)
        PD_SYORI.sSelectOperator = " And"
        SDATASELECT()
        PD_SYORI.sSelectOperator = ""
        CType(Me.Controls(CDGV), CS_DATAGRIDVIEW).DataSource = PD_DATATABLE_DATA
        If SSECTIONCHECK = True Then
            ISEARCHNO -= 1
        End If
        PS_SETSTATUS(0, SSTATUSTEXT.Replace("_ROWCOUNT_", PD_DATATABLE_DATA.Rows.Count.ToString).Replace("_SELECTCOUNT_", ISEARCHNO.ToString))
        SFuncEnabled()
    End Sub
#End Region
End Class
