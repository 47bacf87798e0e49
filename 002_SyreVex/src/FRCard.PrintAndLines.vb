' Handles the card form's menu actions: copying the current record, opening the single-record
' print menu or the data-linkage dialog, going back to the grid, select or search screens, loading
' and opening the lines, and building a new work row from the card's controls. All of them work on
' PD_DATATABLE_WORK at index PD_SYORI.sCurrentRow, and PD_SYORI.sMenuRet picks the branch for each
' mode (MS0101, MS0201, MS0301, MS0401). Before printing or opening the lines, SRetLinesDataup
' saves the card first, through SDataTableAdd or SDataTableUpdate. It then rebuilds
' PD_DATATABLE_LINES and PDADAPTER_LINES for that row, and later SCardGridUpdate or the print code
' reads them. New work numbers come from SSSetting.WorkNo_Count, which is read and then raised by
' one.
Imports System.Data.OleDb
Partial Friend Class FRCard
	Inherits Form

	''' <summary>
	''' カード・コピー
	''' </summary>
	''' <remarks></remarks>
	Private Sub SRetPrintCopy()
		' Copying works only in MS0101 mode and needs a current row.
		If ("MS0101" = PD_SYORI.sMenuRet) = False Then Exit Sub
        If PD_SYORI.sCurrentRow = -1 Then Exit Sub
        Dim s_W_No As Integer = 0
        Dim n_W_No As Integer
        Dim s_D_No As Integer = 0

        Dim copyData As DataTable = PD_DATATABLE_WORK.Copy
        Try
            ' An empty ToString means the cell holds DBNull. DirectCast would fail on that, so the
            ' number stays 0.
            If "" <> copyData.Rows(PD_SYORI.sCurrentRow).Item("D_No").ToString Then
                s_D_No = DirectCast(copyData.Rows(PD_SYORI.sCurrentRow).Item("D_No"), Integer)
            End If
            If "" <> copyData.Rows(PD_SYORI.sCurrentRow).Item("W_No").ToString Then
                s_W_No = DirectCast(copyData.Rows(PD_SYORI.sCurrentRow).Item("W_No"), Integer)
            End If
            ' The appended row starts with the source row's D_No, W_No and field values. Only W_No
            ' is replaced below.
            PD_DATATABLE_WORK.ImportRow(copyData.Rows(PD_SYORI.sCurrentRow))
            copyData.Dispose()
            PD_SYORI.sCurrentRow = PD_DATATABLE_WORK.Rows.Count - 1

            If PD_connection_DATA.State = ConnectionState.Closed Then PD_connection_DATA.Open()
            If PD_connection_WORK.State = ConnectionState.Closed Then PD_connection_WORK.Open()
            ' The next work number is read, and the counter is raised by one. Example:
            ' WorkNo_Count 120 gives the copy W_No 120 and leaves 121 in the setting.
            PD_command_DATA.CommandText = "Select WorkNo_Count From SSSetting"
            n_W_No = DirectCast(PD_command_DATA.ExecuteScalar(), Integer)
            PD_command_DATA.CommandText = "Update SSSetting Set WorkNo_Count = " & (n_W_No + 1).ToString
            PD_command_DATA.ExecuteNonQuery()
            PD_DATATABLE_WORK.Rows(PD_SYORI.sCurrentRow).Item("W_No") = n_W_No
            'Insert実行
            If PD_SYSTEM_SETTING.sLinesCheck = True Then
                ' This is a template. {0} is an optional IN clause naming the target database, {1}
                ' the source lines table, {2} the key column and {3} its value. Every source line
                ' is copied under the new work number.
                PD_SQLWORK = ("INSERT INTO DWDataLines (D_No,L_No,W_NO," & (PD_MASKLIST_LINE + ") {0} SELECT D_No, L_No, " + (n_W_No.ToString + (" AS W_NO, " + (PD_MASKLIST_LINE + (" FROM {1} WHERE {2} = {3} Order By L_No" & ""))))))
                ' A source with a work number copies its lines inside the work database. Otherwise
                ' a master-only source copies from DMDataLines over the data connection, inserting
                ' into the work mdb through the IN clause. If the source has neither number, no
                ' lines are copied.
                If s_W_No Then
                    PD_command_WORK.CommandText = String.Format(PD_SQLWORK, "", "DWDataLines", "W_No", s_W_No.ToString)
                    PD_command_WORK.ExecuteNonQuery()
                ElseIf s_D_No Then
                    PD_command_DATA.CommandText = String.Format(PD_SQLWORK, "In '" & PD_SYSTEM_SETTING.sWorkFolder & "_work.mdb'", "DMDataLines", "D_No", s_D_No.ToString)
                    PD_command_DATA.ExecuteNonQuery()
                End If
            End If
            ' Both connections are closed on the success path and again in the Catch, so neither
            ' stays open after the copy.
            If PD_connection_DATA.State = ConnectionState.Open Then PD_connection_DATA.Close()
            If PD_connection_WORK.State = ConnectionState.Open Then PD_connection_WORK.Close()
        Catch ex As Exception
            If PD_connection_DATA.State = ConnectionState.Open Then PD_connection_DATA.Close()
            If PD_connection_WORK.State = ConnectionState.Open Then PD_connection_WORK.Close()
            MsgBox(Err.Description, , "CFRCard_SRetPrintCopy")
        End Try
        SRecodeDsp(PD_SYORI.sCurrentRow, False)
    End Sub

    '''-----------------------------------------------------------------------------
    ''' <summary>
    '''     単票印刷メニュー作成 </summary>
    ''' <remarks>
    '''   </remarks>
    '''-----------------------------------------------------------------------------
    Private Function SRetPrintMenu() As Boolean
        '伝票指定のあるファイルが存在しない時メッセージを表示して帰る
        If Not PF_LAYOUTLISTCHECK("Single") Then
            ' With no single-form layout listed, the function returns False and no print menu
            ' opens.
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "DrPrintMenu", "Form", "MsgBox" & PF_XMLSTRING_INDEX("NotFormList"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            Return False
        End If

        'パラメータテーブル
        PD_DATATABLE_PRINTMENU = New DataTable
        '印刷メニュー項目設定
        PS_PRINTMENUSET("Single")
        'プリント条件設定
        PS_PRINTMEMORYSET()

        ' The card's values are saved before printing. A standard form goes through
        ' SRetLinesDataup, which also reloads the lines. A custom layout with a lines grid adds or
        ' updates the row and writes the grid's lines back.
        If PD_SYSTEM_SETTING.sOriginalForm = False Then
            SRetLinesDataup()
        Else
            'ラインフォームで無い時（グリッドコントロールがない時）
            If Controls.IndexOfKey(CN_CARDGRID) = -1 Then
                SRetLinesDataup()
            Else
                '更新
                If PD_SYORI.sCurrentRow = -1 Then
                    SDataTableAdd(False)
                Else
                    SDataTableUpdate(False)
                End If
                SCardGridUpdate()
            End If
        End If

        ' Start and end index are both the current row, so the menu prints just this one record.
        Dim printMenu As New DrPrintMenu
        printMenu.CS_Syori = "Single"
        printMenu.CS_OwnerName = Name
        printMenu.CS_IndexStart = PD_SYORI.sCurrentRow
        printMenu.CS_IndexEnd = PD_SYORI.sCurrentRow
        printMenu.CS_OwnerForm = Me
        Dim drParent As DrPrintMenu = printMenu
        Dim strGaibu As String = Nothing
        Try
            ' PD_DATATABLE_PRINT ends up pointing at the work table itself; the new empty
            ' DataTable is replaced at once. Printing therefore reads the live work rows.
            PD_ADAPTER_PRINT = PD_adapter_WORK
            PD_DATATABLE_PRINT = New DataTable
            PD_DATATABLE_PRINT = PD_DATATABLE_WORK
            ''印刷用空データテーブル確定
            PS_PRINTFIELDID()
            Dim drCurrent As DataRow = PD_DATATABLE_WORK.Rows(PD_SYORI.sCurrentRow)
            ' In VB string comparison Nothing equals "", so each of these tests means "this
            ' setting names a field".
            If CType(Nothing, String) <> PD_SYSTEM_SETTING.sPrintLayoutName Then
                drParent.CS_LayoutName = drCurrent.Item(PD_SYSTEM_SETTING.sPrintLayoutName).ToString
            End If
            If CType(Nothing, String) <> PD_SYSTEM_SETTING.sPrintPagesField Then
                ' An empty page-count field prints 1 page. Any other value goes through CInt.
                If CType(Nothing, String) = drCurrent.Item(PD_SYSTEM_SETTING.sPrintPagesField).ToString Then
                    drParent.CS_PrintPage = 1
                Else
                    drParent.CS_PrintPage = CInt(drCurrent.Item(PD_SYSTEM_SETTING.sPrintPagesField))
                End If
            End If
            If CType(Nothing, String) <> PD_SYSTEM_SETTING.sNinusiNoField Then
                ' A non-numeric or empty value, or no configured field, gives -1.
                If IsNumeric(drCurrent.Item(PD_SYSTEM_SETTING.sNinusiNoField).ToString) Then
                    drParent.CS_NinusiNo = CInt(drCurrent.Item(PD_SYSTEM_SETTING.sNinusiNoField))
                Else
                    drParent.CS_NinusiNo = -1
                End If
            Else
                drParent.CS_NinusiNo = -1
            End If
            If CType(Nothing, String) <> PD_SYSTEM_SETTING.sNinusiCDField Then
                ' The column read is the setting's value with its first character dropped.
                drParent.CS_NinusiCD = drCurrent.Item(PD_SYSTEM_SETTING.sNinusiCDField.Substring(1)).ToString
            End If
        Catch ex As Exception
            MsgBox("単印刷処理エラー(FRCard:SRetPrintMenu)/" & Err.Description)
        End Try
        ' The card stays disabled while the modeless print menu is open inside the main MDI
        ' window.
        Enabled = False
        drParent.MdiParent = FMMain
        drParent.Show()
    End Function

    '''-----------------------------------------------------------------------------
    ''' <summary>
    ''' データ連動
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    '''-----------------------------------------------------------------------------
    Private Function SRetDataLinkage() As Boolean
        ' This shares the work table and adapter with the print globals in the same way
        ' SRetPrintMenu does. The dialog is modal and is disposed once it closes.
        PD_ADAPTER_PRINT = PD_adapter_WORK
        PD_DATATABLE_PRINT = New DataTable
        PD_DATATABLE_PRINT = PD_DATATABLE_WORK
        Dim dataLinkage As New dRDataLinkage
        dataLinkage.customSyori = "Single"
        dataLinkage.ShowDialog()
        dataLinkage.Dispose()
    End Function
    ''' <summary>
    ''' グリッドに戻る
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ' The lines grid of a custom layout (CN_CARDGRID) writes its lines table back (the print menu and the save read the
    ' lines from the work table).
    Private Sub SCardGridUpdate()
        Dim showGrid As CS_DATAGRIDVIEW = CType(Controls.Item(CN_CARDGRID), CS_DATAGRIDVIEW)
        ' EndEdit commits a cell still being edited in the grid into its bound lines table before
        ' the save.
        showGrid.EndEdit()
        showGrid = Nothing

        ' Row 0 must exist, so this assumes the lines table is not empty.
        PD_DATATABLE_LINES.Rows(0).EndEdit()
        ' The builder derives the insert, update and delete commands from the adapter's select. It
        ' must stay alive until Update has run.
        Dim lineBulder As New OleDb.OleDbCommandBuilder(PDADAPTER_LINES)
        PDADAPTER_LINES.Update(PD_DATATABLE_LINES)
        lineBulder.Dispose()
    End Sub

    Private Sub SRetGrid()
        ' Errors are skipped, so the card always closes even if saving or showing the next form
        ' fails.
        On Error Resume Next
        SDataTableUpdate(False)
        Select Case PD_SYORI.sMenuRet
            Case "MS0101"
                ' MS0101 returns to the grid form. The other modes show the custom form again,
                ' with Text "CardClose" as the marker.
                FRGrid.Show()
            Case "MS0201", "MS0301", "MS0401"
                If IsNothing(CustomForm) = False Then
                    CustomForm.Text = "CardClose"
                    CustomForm.Visible = True
                End If
        End Select
        Me.Close()
        Me.Dispose()
    End Sub

    ''' <summary>
    ''' 単票選択
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Private Sub SRetSelect()
        ' Errors are skipped, so the card always closes.
        On Error Resume Next
        SDataTableUpdate(False)
        Select Case PD_SYORI.sMenuRet
            Case "MS0201", "MS0301", "MS0401"
                ' In these modes the work and data tables are emptied before control goes back to
                ' the custom form.
                PD_DATATABLE_WORK.Clear()
                PD_DATATABLE_DATA.Clear()
                If IsNothing(CustomForm) = False Then
                    CustomForm.Text = "CardClose"
                    CustomForm.Visible = True
                End If
        End Select
        Me.Close()
        Me.Dispose()
    End Sub
    ''' <summary>
    ''' 単票検索
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Private Sub SRetSearch()
        On Error Resume Next
        ' The find form opens and the card closes. No save is done first.
        FRFind.Show()
        Me.Close()
    End Sub
    ''' <summary>
    ''' ラインフォーム
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Private Sub SRetLinesDataup()
        Dim D_No As Integer = 0
        Dim bolNo As Boolean
        Try
            '連番追加
            If CType(Me.Controls.Item("textW_No"), CS_MaxByteTextBox).Text = "" Then
                bolNo = True
            Else
                bolNo = False
            End If
        Catch ex As Exception
            bolNo = True
        End Try

        '新規作業
        If PD_SYORI.sCurrentRow = -1 Then
            SDataTableAdd(bolNo)
        Else
            SDataTableUpdate(bolNo)
        End If

        If PD_SYSTEM_SETTING.sLinesCheck = True Then
            Dim ddrWork As DataRow = PD_DATATABLE_WORK.Rows(PD_SYORI.sCurrentRow)
            Dim W_No As Integer = 0
            ' An empty D_No, meaning the record has no master, is treated as 0.
            If ddrWork.Item("D_No").ToString = "" Then
                D_No = 0
            Else
                D_No = DirectCast(ddrWork.Item("D_No"), Integer)
            End If

            ' MS0401 rows are not expected to carry a work number, so W_No is not read there.
            If "MS0401" <> PD_SYORI.sMenuRet Then
                W_No = DirectCast(ddrWork.Item("W_No"), Integer)
            End If
            '印刷メニュからの単印刷
            Select Case PD_SYORI.sMenuRet
                Case "MS0401"
                    '連動データ
                    If PD_connection_DATA.State = ConnectionState.Closed Then PD_connection_DATA.Open()
                    PD_command_DATA.CommandText = "Select Count(D_No) as 件数 From DMDataLines Where D_No=" & PD_DATATABLE_WORK.Rows(PD_SYORI.sCurrentRow).Item("D_No").ToString
                    Dim D_SiziLinesCount As Integer = DirectCast(PD_command_DATA.ExecuteScalar(), Integer) + 1
                    If D_SiziLinesCount <= PD_SYSTEM_SETTING.sLinesCount Then
                        PD_SQLWORK = "INSERT INTO DMDataLines (D_No,L_No) Values(" & D_No.ToString & ", "
                        For I = D_SiziLinesCount To PD_SYSTEM_SETTING.sLinesCount
                            PD_command_DATA.CommandText = PD_SQLWORK & I.ToString & ")"
                            PD_command_DATA.ExecuteNonQuery()
                        Next
                    End If
                    ' Only lines up to sLinesCount are loaded, over the data connection.
                    PD_SQLWORK = "Select * From DMDataLines Where D_No=" & D_No.ToString & " And L_No<=" & PD_SYSTEM_SETTING.sLinesCount.ToString & " Order By L_No"
                    PD_DATATABLE_LINES = New DataTable
                    PDADAPTER_LINES = New OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
                    PDADAPTER_LINES.Fill(PD_DATATABLE_LINES)
                    If PD_connection_DATA.State = ConnectionState.Open Then PD_connection_DATA.Close()
                    PintSubCol = 3
                Case "MS0101", "MS0201"
                    '段落更新
                    Try
                        ' Pending edits in the previously loaded lines table are written back
                        ' before it is replaced. Failures are reported.
                        If Not (PDADAPTER_LINES Is Nothing) Then
                            If Not (PD_DATATABLE_LINES Is Nothing) Then
                                PDADAPTER_LINES.Update(PD_DATATABLE_LINES)
                            End If
                        End If
                    Catch ex As Exception
                        MsgBox(Err.Description, , "CFRCard_SRetLinesDataup")
                    End Try

                    'ワーク段落作成
                    If PD_connection_WORK.State = ConnectionState.Closed Then PD_connection_WORK.Open()
                    ' The work database's lines for this work number are counted.
                    PD_command_WORK.CommandText = "Select Count(W_No) as 件数 From DWDataLines Where W_No=" & PD_DATATABLE_WORK.Rows(PD_SYORI.sCurrentRow).Item("W_No").ToString
                    Dim D_SiziLinesCount As Integer = DirectCast(PD_command_WORK.ExecuteScalar(), Integer)
                    ' Nothing is inserted unless the count differs from sLinesCount. If the work
                    ' lines are fewer and a master record exists, the master lines numbered above
                    ' the count are copied from the master mdb by its bracketed path. The table is
                    ' then recounted and padded with blank lines. Example: 10 wanted, 4 work lines
                    ' and 7 master lines copy L_No 5 to 7, then insert 8 to 10.
                    If D_SiziLinesCount <> PD_SYSTEM_SETTING.sLinesCount Then
                        'マスターの行数のほうが少ない時
                        If D_SiziLinesCount < PD_SYSTEM_SETTING.sLinesCount Then
                            '行データをコピー
                            If D_No <> 0 Then
                                'マスター段落作成
                                PD_command_WORK.CommandText = "INSERT INTO DWDataLines (D_No,L_No,W_NO," & PD_MASKLIST_LINE + ") " &
                                vbCrLf + "SELECT D_No, L_No, " + (PD_DATATABLE_WORK.Rows(PD_SYORI.sCurrentRow).Item("W_No").ToString + " AS W_NO, " + PD_MASKLIST_LINE & " " &
                                vbCrLf + "FROM [" + PD_SYSTEM_SETTING.sDataFolder + PD_SYSTEM_SETTING.sMdbName + ".mdb].[DMDataLines] WHERE D_No = " + D_No.ToString + " And L_No > " + D_SiziLinesCount.ToString)
                                PD_command_WORK.ExecuteNonQuery()
                            End If
                        End If
                        'マスター段落作成
                        PD_command_WORK.CommandText = "Select Count(W_No) as 件数 From DWDataLines Where W_No=" & PD_DATATABLE_WORK.Rows(PD_SYORI.sCurrentRow).Item("W_No").ToString
                        D_SiziLinesCount = DirectCast(PD_command_WORK.ExecuteScalar(), Integer) + 1
                        If D_SiziLinesCount <= PD_SYSTEM_SETTING.sLinesCount Then
                            ' The column order here is D_No, W_NO, L_No, so the loop appends only
                            ' L_No.
                            PD_SQLWORK = "INSERT INTO DWDataLines (D_No,W_NO,L_No) Values(" & D_No.ToString + ", " + W_No.ToString + ", "
                            For I = D_SiziLinesCount To PD_SYSTEM_SETTING.sLinesCount
                                PD_command_WORK.CommandText = PD_SQLWORK & I.ToString & ")"
                                PD_command_WORK.ExecuteNonQuery()
                            Next
                        End If
                        PS_DEFAULTUPDATESQL_LINE(W_No)
                    End If

                    ' All lines for the work number are loaded, with no L_No limit, unlike the
                    ' MS0401 branch.
                    PD_SQLWORK = "Select * From DWDataLines Where W_No=" & W_No.ToString & " Order By L_No"
                    PD_DATATABLE_LINES = New DataTable
                    PDADAPTER_LINES = New OleDbDataAdapter(PD_SQLWORK, PD_connection_WORK)
                    PDADAPTER_LINES.Fill(PD_DATATABLE_LINES)
                    If PD_connection_WORK.State = ConnectionState.Open Then PD_connection_WORK.Close()
                    'メニューグリッドの連番を設定
                    PintSubCol = 4
                Case "MS0301"
                    '履歴段落作成
                    If PD_connection_DATA.State = ConnectionState.Closed Then PD_connection_DATA.Open()
                    ' The history lines in DHDataLines are padded up to sLinesCount with blank
                    ' rows, in the same way as the other branches.
                    PD_command_DATA.CommandText = "Select Count(D_No) as 件数 From DHDataLines Where W_No=" & PD_DATATABLE_WORK.Rows(PD_SYORI.sCurrentRow).Item("W_No").ToString
                    Dim lngWork As Integer = DirectCast(PD_command_DATA.ExecuteScalar(), Integer)
                    Dim InsertNo As Integer
                    If lngWork < PD_SYSTEM_SETTING.sLinesCount Then
                        Dim L_No As Integer = lngWork + 1
                        For InsertNo = L_No To PD_SYSTEM_SETTING.sLinesCount
                            PD_SQLWORK = "INSERT INTO DHDataLines (D_No,L_No,W_NO) Values(" & D_No & "," & InsertNo & "," & W_No & ")"
                            PF_EXECUTENONQUERY(PD_SQLWORK, 0, False)
                        Next InsertNo
                    End If
                    PD_SQLWORK = "Select * From DHDataLines Where W_No=" & PD_DATATABLE_WORK.Rows(PD_SYORI.sCurrentRow).Item("W_No").ToString & " Order By L_No"
                    PD_DATATABLE_LINES = New DataTable
                    PDADAPTER_LINES = New OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
                    PDADAPTER_LINES.Fill(PD_DATATABLE_LINES)
                    If PD_connection_DATA.State = ConnectionState.Open Then PD_connection_DATA.Close()
                    PintSubCol = 4
            End Select
        End If
    End Sub
    ''' <summary>
    ''' 保存 & 新規
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Private Sub SRetSaveAddNew()
        ' Only MS0101 has save-and-new. The record is saved, then a new card is prepared from it.
        If "MS0101" <> PD_SYORI.sMenuRet Then Exit Sub
        SRetSave()
        SRetCopyAddNew()
    End Sub

    ''' <summary>
    ''' 段落ﾃｰﾌﾞﾙの読込み
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Private Sub SRetLines()
        ' Nothing happens when lines are turned off in the settings.
        If PD_SYSTEM_SETTING.sLinesCheck = False Then Exit Sub
        ' The card row is saved and the lines table reloaded before the lines form opens.
        SRetLinesDataup()
        PD_SYORI.sDblFrm = True
        Try
            ' The card's Text is set to "LinesOpen" as a marker while the lines form is shown.
            Text = "LinesOpen"
            FrmL = New FRLines
            FrmL.CustomOwnerName = Name.ToString
            FrmL.CustomOwnerForm = Me
            FrmL.CustomOwnerIndex = PD_SYORI.sCurrentRow
            Dim ctl As Control
            ' The lines form is given the name of the control whose numeric Tag equals
            ' SIntActiveControlID. Labels and controls with non-numeric Tags are skipped.
            For Each ctl In Controls
                With ctl
                    If TypeOf ctl Is Label Then
                        Continue For
                    End If
                    If IsNumeric(ctl.Tag) = False Then Continue For
                    If SIntActiveControlID = Integer.Parse(ctl.Tag.ToString) Then
                        FrmL.CustomCTLNAME = ctl.Name
                        Exit For
                    End If
                End With
            Next
            ' The card stays disabled while the lines form is open. The Catch enables it again if
            ' opening fails.
            Enabled = False
            FrmL.Owner = Me
            CustomSearch = False
            FrmL.MdiParent = FMMain
            FrmL.Show()
        Catch ex As Exception
            Enabled = True
            MsgBox(Err.Description, , "CFRCard_SRetLines")
        End Try
    End Sub

    ''' <summary>
    ''' データTABLEに追加
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Private Sub SDataTableAdd(ByVal bolNo As Boolean)
        Dim W_No As Integer
        Try
            W_No = 0
            '連番追加
            Dim bolget As Boolean
            ' A new work number is fetched only in MS0101 mode, with bolNo True, and when there is
            ' no current row or the current row's W_No is empty. In every other case W_No stays 0
            ' and textW_No is left as it is.
            If bolNo = True Then
                If PD_SYORI.sMenuRet = "MS0101" Then
                    If -1 = PD_SYORI.sCurrentRow Then
                        bolget = True
                    ElseIf CType(Nothing, String) = PD_DATATABLE_WORK.Rows(PD_SYORI.sCurrentRow).Item("W_No").ToString Then
                        bolget = True
                    End If
                End If
                If bolget Then
                    If PD_connection_DATA.State = ConnectionState.Closed Then PD_connection_DATA.Open()
                    PD_command_DATA.CommandText = "Select WorkNo_Count From SSSetting"
                    W_No = DirectCast(PD_command_DATA.ExecuteScalar(), Integer)
                    ' The number is written into textW_No so the loop below stores it in the W_No
                    ' column, whose DataNo is 501.
                    CType(Controls.Item("textW_No"), CS_MaxByteTextBox).Text = W_No.ToString
                    PD_command_DATA.CommandText = "Update SSSetting Set WorkNo_Count = " & (W_No + 1).ToString
                    PD_command_DATA.ExecuteNonQuery()
                End If
            End If
        Catch ex As Exception
            MsgBox("作業連番追加" + Err.Description)
        End Try

        Dim drWork As DataRow
        Try
            Dim DataNo As Integer = 0
            Dim DataDef As String = ""
            ' The new row is built from the controls. Each control's Tag indexes PD_CARD_CONTROL,
            ' and sDATANO picks the column: 0 is D_No, 501 is W_No, and any other value becomes
            ' "F" plus three digits, such as 7 to F007.
            drWork = PD_DATATABLE_WORK.NewRow()
            Dim getCtl As Control
            For Each getCtl In Controls
                Select Case True
                    Case TypeOf getCtl Is CS_MaxByteTextBox
                        Dim getTextBox As CS_MaxByteTextBox
                        getTextBox = CType(getCtl, CS_MaxByteTextBox)
                        DataNo = PD_CARD_CONTROL(CInt(getTextBox.Tag)).sDATANO
                        Select Case DataNo
                            Case 0
                                DataDef = "D_No"
                            Case 501
                                DataDef = "W_No"
                            Case Else
                                DataDef = "F" & DataNo.ToString("000")
                        End Select
                        ' Text boxes whose names start with "check" store a Boolean: empty gives
                        ' False and any text gives True. PadRight keeps Substring from failing on
                        ' names shorter than five characters.
                        If getTextBox.Name.PadRight(5).Substring(0, 5) = "check" Then
                            If getTextBox.Text = "" Then
                                drWork.Item(DataDef) = False
                            Else
                                drWork.Item(DataDef) = True
                            End If
                        Else
                            If getTextBox.Text = "" Then
                                ' An empty D_No is stored as "0" and shown as 0 on the card. Other
                                ' empty fields are stored as DBNull.
                                If DataNo = 0 Then
                                    drWork.Item(DataDef) = "0"
                                    getTextBox.Text = "0"
                                Else
                                    drWork.Item(DataDef) = DBNull.Value
                                End If
                            Else
                                drWork.Item(DataDef) = getTextBox.Text
                            End If
                        End If
                        getTextBox = Nothing
                    Case TypeOf getCtl Is ComboBox
                        Dim getCombo As ComboBox
                        getCombo = CType(getCtl, ComboBox)
                        DataNo = PD_CARD_CONTROL(CInt(getCombo.Tag)).sDATANO
                        Select Case DataNo
                            Case 0
                                DataDef = "D_No"
                            Case 501
                                DataDef = "W_No"
                            Case Else
                                DataDef = "F" & DataNo.ToString("000")
                        End Select
                        If getCombo.Text = "" Then
                            drWork.Item(DataDef) = DBNull.Value
                        Else
                            drWork.Item(DataDef) = getCombo.Text
                        End If
                        getCombo = Nothing
                End Select
            Next
            ' The appended row becomes the current row.
            PD_DATATABLE_WORK.Rows.Add(drWork)
            PD_SYORI.sCurrentRow = PD_DATATABLE_WORK.Rows.Count - 1
        Catch ex As Exception
            MsgBox("データテーブル追加" + Err.Description)
        End Try
        With FMMain.FncMenu
            ' The Grid menu item is enabled only when the work table has at least 2 rows.
            If 2 > PD_DATATABLE_WORK.Rows.Count Then
                .Items("Grid").Enabled = False
            Else
                .Items("Grid").Enabled = True
            End If
        End With
    End Sub

End Class
