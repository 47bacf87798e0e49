' Saves a dated reservation copy of the current record, switches the card between its default and
' custom layouts, and opens a pick list when a text box is entered. The reservation path saves
' pending edits through SDataTableAdd or SDataTableUpdate before it copies the working row from
' PD_DATATABLE_WORK into DYData, and then its detail lines into DYDataLines under one shared
' Update_No. The layout switch removes handlers, disposes every control, rebuilds the form and
' shows the row again, with SBolForm recording which layout is on screen. The pick-list path fills
' PD_DATATABLE_HOJYO from one of several sources and shows DrReference as a child window while
' this form and the main menu stay disabled.
Option Explicit On

Imports System.ComponentModel
Imports System.Data.OleDb
Imports System.Runtime.CompilerServices
Imports SyreVex.basXML

Partial Friend Class FRCard
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs only for menu code "MS0101". It checks the record number, adds any missing history
    ''' columns or tables, saves the current edits, asks for a date and memo, inserts the history
    ''' rows and reports completion. The order matters: the edits must be saved before the copy, or
    ''' the history row would miss them.
    ''' </summary>
    Private Sub SRetSaveRESERVE()
        If "MS0101" <> BasConst.PD_SYORI.sMenuRet Then Exit Sub

        Dim SIntDataNo As Integer = 0
        Dim FrmP As dRSaveReserve
        Dim SBaseXmlMsgbox As basXML.PD_XML_MSGBOX_TYPE

        ' An empty record number or "0" stops here with the NotMaster message, before any table is
        ' changed or saved.
        With CType(Me.Controls("textD_No"), TextBox)
            If .Text = "" OrElse .Text = "0" Then
                basXML.PF_XMLMSGBOX(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function",
                    "Item" & basXML.PF_XMLSTRING_INDEX("SaveReserve"), "MsgBox" & basXML.PF_XMLSTRING_INDEX("NotMaster"),
                    Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                Exit Sub
            End If
            SIntDataNo = Integer.Parse(.Text)
        End With

        ' The schema checks and every later command use this shared connection, so it must be open
        ' first.
        If PD_connection_DATA.State = ConnectionState.Closed Then PD_connection_DATA.Open()
        ' Update_No numbers each reservation, so it is added to DYData on first use, with 0 as the
        ' default for existing rows.
        If basOledb.PF_TABLE_FIELDCHECK("DYData", "Update_No", 0, Nothing) = False Then
            PD_command_DATA.CommandText = "Alter Table DYData Add Column Update_No Integer Default 0"
            PD_command_DATA.ExecuteNonQuery()
        End If

        If PD_SYSTEM_SETTING.sLinesCheck = True Then
            If PD_SYSTEM_SETTING.sLinesCheck = True Then
                ' When DYDataLines is missing, it is created by SELECT INTO from DMDataLines,
                ' copying only rows whose AutoNo is null. AutoNo is then made its primary key.
                If basOledb.PF_TABLEEXISTS("DYDataLines", 0, Nothing, True) = True Then
                Else
                    PD_command_DATA.CommandText = "SELECT DMDataLines.* INTO DYDataLines FROM DMDataLines WHERE (((DMDataLines.AutoNo) Is Null));"
                    PD_command_DATA.ExecuteNonQuery()
                    PD_SQLWORK = "ALTER TABLE DYDataLines ADD CONSTRAINT AutoNo PRIMARY KEY(AutoNo)"
                    basOledb.PF_EXECUTENONQUERY(PD_SQLWORK, 0, False)
                End If
                ' Update_No is added to DYDataLines as well, because the copied lines are tied to
                ' their DYData row by this number.
                If basOledb.PF_TABLE_FIELDCHECK("DYDataLines", "Update_No", 0, Nothing) = False Then
                    PD_command_DATA.CommandText = "Alter Table DYDataLines Add Column Update_No Integer Default 0"
                    PD_command_DATA.ExecuteNonQuery()
                End If
            End If
        End If


        '現在のデータをDYDATAに登録しておく
        If PD_SYORI.sCurrentRow = -1 Then
            ' A current row of -1 means the record has not been stored yet, so it is added.
            ' Otherwise the existing row is updated.
            SDataTableAdd(False)
        Else
            SDataTableUpdate(False)
        End If

        'メッセージDLへ
        FrmP = New dRSaveReserve

        ' Only OK goes on to copy the data. Any other result skips straight to disposing the
        ' dialog and resetting the menu.
        If FrmP.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            Dim DateCondition As Date
            ' The chosen date becomes Update_Date and is also shown in the completion message. The
            ' memo text becomes Update_Text.
            DateCondition = FrmP.customDate
            Dim Memo As String
            Memo = FrmP.customText
            Dim SStrFldname As String = ""
            Dim SStrFldvalue As String = ""

            '条件を満たすデータをDYDATAにコピーする

            Dim SStrFld As String = ""
            Dim SIntRowNo As Integer = PD_SYORI.sCurrentRow
            Dim SIntNextNo As Integer = 0
            PD_SQLWORK = ""

            Dim DtWork As DataTable
            DtWork = PD_DATATABLE_WORK
            Try
                IEnd_i = DtWork.Columns.Count - 1

                ' Builds two parallel lists, each item starting with ", ": the column names and
                ' their SQL literals. AutoNo, W_No and Print_Date are left out. For example,
                ' D_No=12, Name=O'Neil and an empty Boolean Flag give ", D_No, Name, Flag" and ",
                ' 12, 'O''Neil', false".
                For I = 0 To IEnd_i
                    SStrFld = DtWork.Columns(I).ColumnName
                    Select Case DtWork.Columns(I).ColumnName
                        Case "AutoNo", "W_No", "Print_Date"
                        Case Else

                            SStrFldname = SStrFldname & ", " & SStrFld

                            ' A null field's ToString is empty, so nulls come here. An empty
                            ' Boolean is written as false; any other empty value is written as
                            ' null.
                            If "" = DtWork.Rows(SIntRowNo).Item(I).ToString Then
                                If DtWork.Columns(I).DataType.Name = "Boolean" Then
                                    SStrFldvalue &= ", false"
                                Else
                                    SStrFldvalue &= ", null"
                                End If
                            Else
                                Select Case DtWork.Columns(I).DataType.Name
                                    Case "String"
                                        ' Doubling each single quote keeps a quote inside the text
                                        ' from ending the SQL string early.
                                        SStrFldvalue &= ", '" & DtWork.Rows(SIntRowNo).Item(I).ToString.Replace("'", "''") & "'"
                                    Case "DateTime", "Date"
                                        ' Dates go between # delimiters in the current culture's
                                        ' ToString form. Other non-text types are written bare, as
                                        ' numbers.
                                        SStrFldvalue &= ", #" & DtWork.Rows(SIntRowNo).Item(I).ToString & "#"
                                    Case Else
                                        SStrFldvalue &= ", " & DtWork.Rows(SIntRowNo).Item(I).ToString
                                End Select
                            End If

                    End Select
                Next

                ' The next reservation number is max(Update_No)+1, or 1 when DYData has no
                ' numbered rows. For example, a max of 4 gives 5. The lines copied below reuse
                ' this same number.
                PD_command_DATA.CommandText = "select iif(isnull(max([Update_No])), 1, max([Update_No]) + 1) as MxNo from DYData"
                ' DirectCast needs the scalar to come back as a boxed Integer.
                SIntNextNo = DirectCast(PD_command_DATA.ExecuteScalar, Integer)
                ' Substring(1) drops the leading comma of each list. Update_No, the dialog date,
                ' the memo with its quotes doubled, and today's date as Set_Date are added after
                ' the copied fields.
                PD_command_DATA.CommandText = "Insert Into  DYData (" & SStrFldname.Substring(1) & ", Update_No, Update_Date, Update_Text, Set_Date) " &
                                        "Values(" & SStrFldvalue.Substring(1) & "," & SIntNextNo.ToString & ", #" & DateCondition.ToString("yyyy/MM/dd") &
                                        "#, '" & Memo.Replace("'", "''") & "', #" & Today.ToString("yyyy/MM/dd") & "#) "
                PD_command_DATA.ExecuteNonQuery()

            Catch ex As Exception
                ' Any failure while building or inserting shows Err.Description, disposes the
                ' dialog, resets the menu and returns. The line copy and the completion message
                ' are then skipped. Schema changes and the saved edits made earlier remain.
                MsgBox("追加エラー" & Err.Description)
                FrmP.Dispose()
                SGetMenuStrip("SearchStandard")
                Exit Sub
            End Try
            DtWork = Nothing
            'マスターのデータの登録削除
            If PD_SYSTEM_SETTING.sLinesCheck = True Then
                Dim datatableL As DataTable = New DataTable
                Dim datatableL_Next As DataTable = New DataTable
                Dim SIntLinesCount As Integer = 0
                ' A row with no W_No takes its lines from DMDataLines by D_No. Otherwise they come
                ' from DWDataLines in the work database file, selected by the W_No text box. In
                ' both cases the lines are stamped with the new Update_No and ordered by L_No.
                If "" = PD_DATATABLE_WORK.Rows(SIntRowNo)("W_No").ToString Then
                    PD_command_DATA.CommandText = "INSERT INTO DYDataLines ( D_No, L_No, " & PD_MASKLIST_LINE & ",Update_No) Select D_No, L_No, " & PD_MASKLIST_LINE & ", " & SIntNextNo.ToString & " as Update_No From DMDataLines Where D_No = " & SIntDataNo.ToString & " Order By L_No"
                    PD_command_DATA.ExecuteNonQuery()

                Else
                    PD_command_DATA.CommandText = "INSERT INTO DYDataLines ( D_No, L_No, " & PD_MASKLIST_LINE & ", Update_No) Select D_No, L_No, " &
                    PD_MASKLIST_LINE & ", " & SIntNextNo.ToString & " as Update_No from DWDataLines In '" & PD_SYSTEM_SETTING.sWorkFolder & "_work.mdb' Where W_No = " & Integer.Parse(CType(Me.Controls("textW_No"), TextBox).Text).ToString & " Order by L_No"
                    PD_command_DATA.ExecuteNonQuery()
                End If
                ' Counts the lines just stored under this Update_No, to find out whether padding
                ' is needed.
                PD_command_DATA.CommandText = "Select Count([AutoNo]) As CT From DYDataLines Where Update_No = " & SIntNextNo.ToString
                SIntLinesCount = DirectCast(PD_command_DATA.ExecuteScalar, Integer)
                ' Fewer lines than sLinesCount are padded with blank lines numbered from count+1
                ' up to the limit. For example, a limit of 10 with 7 copied lines inserts L_No 8,
                ' 9 and 10.
                If PD_SYSTEM_SETTING.sLinesCount > DirectCast(PD_command_DATA.ExecuteScalar, Integer) Then
                    SIntLinesCount += 1
                    ' {0} is filled with each line number by String.Format in the loop. Only D_No,
                    ' L_No and Update_No are set.
                    PD_SQLWORK = "INSERT INTO DYDataLines ( D_No, L_No, Update_No) Values(" & Integer.Parse(DirectCast(CType(Me.Controls("textD_No"), Object), TextBox).Text).ToString & ", {0}, " & SIntNextNo.ToString & ")"

                    For I = SIntLinesCount To PD_SYSTEM_SETTING.sLinesCount
                        PD_command_DATA.CommandText = String.Format(PD_SQLWORK, I.ToString)
                        PD_command_DATA.ExecuteNonQuery()
                    Next
                End If
            End If

            '完了メッセージ
            SBaseXmlMsgbox = basXML.PF_GETXMLMSGBOX(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function", "Item" & basXML.PF_XMLSTRING_INDEX("SaveReserve"), "MsgBox" & basXML.PF_XMLSTRING_INDEX("Complete"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            ' The _DATE_ token in the message text is replaced by the reservation date.
            SBaseXmlMsgbox.sMSGTEXT = SBaseXmlMsgbox.sMSGTEXT.Replace("_DATE_", DateCondition.ToString("yyyy/MM/dd"))
            MsgBox(SBaseXmlMsgbox.sMSGTEXT, SBaseXmlMsgbox.sMSGSTYLE, SBaseXmlMsgbox.sMSGTITLE)
        End If
        ' Reached after the dialog closes with any result except the error path. The dialog is
        ' disposed and the menu strip returns to "SearchStandard".
        FrmP.Dispose()

        SGetMenuStrip("SearchStandard")
    End Sub

    ''' <summary>
    ''' Closes the first owned form named "DrReference", which is the pick list TextBox_Enter opens
    ''' with Owner set to this form. If none is open, nothing happens.
    ''' </summary>
    Private Sub SRetEscape()
        '照会画面を閉じる
        For Each FomRef As Form In OwnedForms
            If "DrReference" <> FomRef.Name Then Continue For
            FomRef.Close()
            Exit For
        Next
    End Sub

    ''' <summary>
    ''' Toggles the layout. True for SBolForm means the custom layout is on screen, so the default
    ''' is loaded. Otherwise the custom layout is loaded, but only when sOriginalForm is on. The
    ''' current row is captured first so the same record is shown again afterwards.
    ''' </summary>
    Private Sub SRetFormChange()
        Dim SIntRowNo As Integer = PD_SYORI.sCurrentRow
        If SBolForm = True Then 'シンプル画面
            ' Types are matched by name, so only these exact classes have their handlers removed.
            ' Handlers come off before the controls are disposed and cleared from the form.
            For Each C As Control In Controls
                ' Text boxes whose names start with "check" carry Enter and Click handlers. The
                ' other text boxes carry key, leave, validating and text-change handlers, so each
                ' kind has its own set removed.
                Dim SStrTypeName As String = C.GetType().Name

                Select Case SStrTypeName
                    Case "CS_MaxByteTextBox"
                        Dim T As TextBox = CType(C, TextBox)
                        If Microsoft.VisualBasic.Left(T.Name, 5) = "check" Then
                            RemoveHandler T.Enter, AddressOf CtlBox_Enter
                            RemoveHandler T.Click, AddressOf CtlCheckBox_Click
                        Else
                            RemoveHandler T.KeyPress, AddressOf TextBox_KeyPress
                            RemoveHandler T.Leave, AddressOf TextBox_Validated
                            RemoveHandler T.Validating, AddressOf TextBox_Validating
                            RemoveHandler T.TextChanged, AddressOf TextBox_TextChanged 'check用     
                        End If
                        T = Nothing
                    Case "Label"
                        Dim L As Label = CType(C, Label)
                        RemoveHandler L.MouseDoubleClick, AddressOf Label_MouseDoubleClick
                        L = Nothing
                    Case "ComboBox"
                        Dim CMB As ComboBox = CType(C, ComboBox)
                        RemoveHandler CMB.Enter, AddressOf CtlBox_Enter
                        CMB = Nothing
                    Case "CS_DATAGRIDVIEW"
                        Dim GRD As DataGridView = CType(C, DataGridView)
                        RemoveHandler GRD.DataError, AddressOf GridView_DataError
                        RemoveHandler GRD.CellPainting, AddressOf GridView_CellPainting
                        RemoveHandler GRD.CellEnter, AddressOf GridView_CellEnter
                        RemoveHandler GRD.EditingControlShowing, AddressOf GridView_EditingControlShowing
                        RemoveHandler GRD.CellValidating, AddressOf GridView_CellValidating
                        RemoveHandler GRD.CellValidated, AddressOf GridView_CellValidated
                        GRD = Nothing
                End Select
            Next

            ' Disposing a control removes it from Controls, so the loop runs backwards to keep the
            ' remaining indexes valid.
            For SIntIdx As Integer = Me.Controls.Count - 1 To 0 Step -1
                Me.Controls(SIntIdx).Dispose()
            Next
            Me.Controls.Clear()
            '基本のフォームをこの処理に合わせて配置する
            '合わせて、各コントロールに合わせる
            PF_FORMDEFAULT_LOAD(Me, True)

            ' The default layout is loaded first, then the saved row is shown in it, and SBolForm
            ' records that the default layout is active.
            SRecodeDsp(SIntRowNo, False)
            SBolForm = False
        Else
            '独自レイアウトフォーム
            If PD_SYSTEM_SETTING.sOriginalForm = True Then

                ' Handler removal and disposal follow the same rules as the default-layout branch
                ' above.
                For Each C As Control In Me.Controls
                    Dim SStrTypeName As String = C.GetType().Name
                    Select Case SStrTypeName
                        Case "CS_MaxByteTextBox"
                            Dim T As TextBox = CType(C, TextBox)
                            If Microsoft.VisualBasic.Left(T.Name, 5) = "check" Then
                                RemoveHandler T.Enter, AddressOf CtlBox_Enter
                                RemoveHandler T.Click, AddressOf CtlCheckBox_Click
                            Else
                                RemoveHandler T.KeyPress, AddressOf TextBox_KeyPress
                                RemoveHandler T.Leave, AddressOf TextBox_Validated
                                RemoveHandler T.Validating, AddressOf TextBox_Validating
                                RemoveHandler T.TextChanged, AddressOf TextBox_TextChanged 'check用 
                            End If
                            T = Nothing
                        Case "Label"
                            Dim L As Label = CType(C, Label)
                            RemoveHandler L.MouseDoubleClick, AddressOf Label_MouseDoubleClick
                            L = Nothing
                        Case "ComboBox"
                            Dim CMB As ComboBox = CType(C, ComboBox)
                            RemoveHandler CMB.Enter, AddressOf CtlBox_Enter
                            CMB = Nothing
                        Case "CS_DATAGRIDVIEW"
                            Dim GRD As DataGridView = CType(C, DataGridView)
                            RemoveHandler GRD.DataError, AddressOf GridView_DataError
                            RemoveHandler GRD.CellPainting, AddressOf GridView_CellPainting
                            RemoveHandler GRD.CellEnter, AddressOf GridView_CellEnter
                            RemoveHandler GRD.EditingControlShowing, AddressOf GridView_EditingControlShowing
                            RemoveHandler GRD.CellValidating, AddressOf GridView_CellValidating
                            RemoveHandler GRD.CellValidated, AddressOf GridView_CellValidated
                            GRD = Nothing
                    End Select
                Next
                For SIntIdx As Integer = Me.Controls.Count - 1 To 0 Step -1
                    Me.Controls(SIntIdx).Dispose()
                Next
                Me.Controls.Clear()

                ' The paint flag is reset before the custom layout is built.
                SBolPaintCheck = False

                ' With sOriginalLine on, SRetLinesDataup runs before the custom layout is loaded.
                If PD_SYSTEM_SETTING.sOriginalLine = True Then
                    SRetLinesDataup()
                End If

                PF_FORMORIGINAL_LOAD(Me, True)


                'グリッドのセルを罫線にする
                SControlBorder()
                ' The grid borders are set before the saved row is shown, and SBolForm then marks
                ' the custom layout as active.
                SRecodeDsp(SIntRowNo, False)
                SBolForm = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Entering the same box again does nothing. The name is stored before any check, so if loading
    ''' a list fails, the list is not tried again until another box has been entered.
    ''' </summary>
    Private Sub TextBox_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If SStrControlName = CType(sender, TextBox).Name Then Exit Sub
        SStrControlName = CType(sender, TextBox).Name

        'TextBox.Enter イベントの基本的な処理。
        Dim WStrValue As String
        Dim WList As Integer
        Dim SBaseXmlMsgbox As basXML.PD_XML_MSGBOX_TYPE

        With CType(sender, CS_MaxByteTextBox)
            ' The Tag holds the control's index into PD_CARD_CONTROL, which supplies its IME mode,
            ' input support code and pick-list position, size and font.
            WList = CInt(.Tag.ToString)
            WStrValue = .Text
            SIntTab = .TabIndex
        End With

        '数量の時、ImeMode を設定する  数値の時 
        '上記以外、デフォルトの設定を行う
        With CType(sender, CS_MaxByteTextBox)
            .ImeMode = PD_CARD_CONTROL(WList).sIntIMEMODE
            .SelectionStart = 0
            .SelectionLength = 255
        End With

        ' A control without an input support code only gets its IME mode and text selection.
        If PD_CARD_CONTROL(WList).sINPUTSUPPORT Is Nothing Then
            Exit Sub
        End If
        Dim WStrInputSupport As String = PD_CARD_CONTROL(WList).sINPUTSUPPORT

        'マスタ ('A')データ選択，一覧
        If Me.Enabled = False Then Exit Sub

        ' The first character of the code picks the source: 2 reads SHFDataList, 3 or 5 read an
        ' outside source, and 4 reads DMData. Other codes do nothing. PadRight makes sure
        ' Substring always has a character to read.
        Select Case WStrInputSupport.PadRight(1).Substring(0, 1)
            Case "2", "3", "4", "5"

                Try

                    SBaseXmlMsgbox = New PD_XML_MSGBOX_TYPE      '共通様式
                    Dim WStrTableName As String
                    Dim WStrSQL As String = ""
                    Dim WIntFldLen As Integer
                    ' Characters 5 to 7 give the number of fields, and a blank field count means
                    ' 200. For example, "2012030" means source 2, list 12 and 30 fields.
                    If "   " = WStrInputSupport.PadRight(7).Substring(4, 3) Then
                        WIntFldLen = 200
                    Else
                        WIntFldLen = CInt(WStrInputSupport.PadRight(7).Substring(4, 3))
                    End If
                    Select Case WStrInputSupport.PadRight(1).Substring(0, 1)
                        Case "2" '出荷1で使用
                            '総レース取得
                            For I As Integer = 1 To WIntFldLen
                                ' Builds the column list DSF_001 to DSF_n with three-digit
                                ' numbers.
                                WStrSQL &= ", DSF_" & I.ToString("000")
                            Next
                            ' Keeps the rows of this list number, drops rows whose DSF_001 equals
                            ' the fixed marker text (rows where DSF_001 is null stay), and sorts
                            ' by DSF_001.
                            WStrSQL = "SELECT " & WStrSQL.Substring(1) & " FROM SHFDataList" &
                                " WHERE ListNo=" & CInt(WStrInputSupport.Substring(1, 3)).ToString & " And (DSF_001 Is Null Or Not DSF_001 = '-Torbenor-DummyData-Torbenor-DummyData-')" &
                                " ORDER BY DSF_001"


                            PDADAPTER_HOJYO = New OleDbDataAdapter(WStrSQL, PDCONNECTION_HOJYO)
                            'データテーブルの作成  
                            PD_DATATABLE_HOJYO = New DataTable '出荷用
                            '' データのインポート
                            PDADAPTER_HOJYO.Fill(PD_DATATABLE_HOJYO)
                        Case "3", "5"
                            Dim DrsHeader() As DataRow
                            ' Looks up the outside source by its number. If the number is missing,
                            ' FileCheck is "False", or the .mdb file is absent from the data
                            ' folder, a message is shown, the reference flag is cleared and no
                            ' list opens.
                            DrsHeader = PD_DATATABLE_OUTSIDE.Select("OutSideNo='" & CInt(WStrInputSupport.Substring(1, 3)).ToString & "'")
                            If DrsHeader.Length = 0 Then
                                Visible = True
                                PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form",
                                                            "MsgBox" & basXML.PF_XMLSTRING_INDEX("ErrOutsideName"),
                                                            Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                                PD_SYORI.sReferenceOpen = False
                                Exit Sub
                            End If

                            WStrTableName = DrsHeader(0)("OutsideName").ToString
                            If "False" = DrsHeader(0)("FileCheck").ToString Then
                                Visible = True
                                PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form",
                                                        "MsgBox" & basXML.PF_XMLSTRING_INDEX("ErrOutsideName"),
                                                        Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                                PD_SYORI.sReferenceOpen = False
                                Exit Sub
                            End If


                            If PF_FILEEXISTS(PD_SYSTEM_SETTING.sDataFolder & WStrTableName & ".mdb") = False Then
                                Visible = True
                                PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form",
                                                        "MsgBox" & basXML.PF_XMLSTRING_INDEX("ErrOutsideFileLost"),
                                                        Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                                PD_SYORI.sReferenceOpen = False
                                Exit Sub
                            End If
                            ' For outside sources the query text itself is stored in the
                            ' definition's getsql column.
                            WStrSQL = DrsHeader(0)("getsql").ToString

                            PDADAPTER_DATA = New OleDbDataAdapter(WStrSQL, PD_connection_DATA) '
                            PD_DATATABLE_HOJYO = New DataTable
                            ' データのインポート
                            PDADAPTER_DATA.Fill(PD_DATATABLE_HOJYO)
                        Case "4"
                            ' For lists 001 and 003, D_No comes first, followed by F001 to F(n-1).
                            ' Other lists get F001 to Fn followed by D_No. For example, n=3 with
                            ' list 001 gives "D_No, F001, F002".
                            Select Case Mid(WStrInputSupport, 2, 3)
                                Case "001", "003"
                                    WStrSQL = "D_No"
                                    For I As Integer = 1 To WIntFldLen - 1 '最後はスキップ
                                        WStrSQL &= ", F" & I.ToString("000")
                                    Next
                                Case Else
                                    For I As Integer = 1 To WIntFldLen
                                        WStrSQL &= ", F" & I.ToString("000")
                                    Next
                                    WStrSQL &= ",D_No"
                                    WStrSQL = WStrSQL.Substring(1)
                            End Select

                            Dim WStrSelect As String
                            ' The sort uses the text before the second comma, which covers the
                            ' first two columns. For example, "D_No, F001, F002" sorts by "D_No,
                            ' F001". With one comma only the first column is used; with none, the
                            ' whole text.
                            If -1 < WStrSQL.IndexOf(","c) Then
                                If -1 < WStrSQL.Substring(WStrSQL.IndexOf(","c) + 1).IndexOf(","c) Then
                                    WStrSelect = WStrSQL.Substring(0, WStrSQL.IndexOf(","c) + WStrSQL.Substring(WStrSQL.IndexOf(","c) + 1).IndexOf(","c) + 1)
                                Else
                                    WStrSelect = WStrSQL.Substring(0, WStrSQL.IndexOf(","c))
                                End If
                            Else
                                WStrSelect = WStrSQL.Substring(0)
                            End If

                            WStrSQL = "Select " & WStrSQL.Substring(0) & " From DMData Order By " & WStrSelect
                            PDADAPTER_DATA = New OleDbDataAdapter(WStrSQL, PD_connection_DATA) '
                            PD_DATATABLE_HOJYO = New DataTable
                            ' データのインポート
                            PDADAPTER_DATA.Fill(PD_DATATABLE_HOJYO)

                    End Select

                    ' An empty result shows ErrGetList, clears the reference flag and opens no
                    ' list.
                    If PD_DATATABLE_HOJYO.Rows.Count = 0 Then
                        PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "DrReference", "Form",
                                                    "MsgBox" & basXML.PF_XMLSTRING_INDEX("ErrGetList"),
                                                    Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                        PD_SYORI.sReferenceOpen = False
                        Exit Sub
                    End If

                Catch ex As Exception
                    ' Any failure while loading shows the same ErrGetList message and leaves the
                    ' list closed.
                    Visible = True
                    PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "DrReference", "Form",
                                                    "MsgBox" & basXML.PF_XMLSTRING_INDEX("ErrGetList"),
                                                    Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                    PD_SYORI.sReferenceOpen = False
                    Exit Sub
                End Try
                ' The pick list gets the code, the current text as its search, the target text
                ' box, its size and position from the control settings, and its own copy of the
                ' table, so reloading PD_DATATABLE_HOJYO later leaves it untouched.
                FrmR = New DrReference
                With FrmR
                    .TopMost = True
                    .CustomSansyo = WStrInputSupport
                    .CustomSearch = WStrValue
                    .CustomOwnerForm = Me
                    .CustomCardCheck = False
                    .CsImeMode = CType(sender, CS_MaxByteTextBox).ImeMode
                    .CsCtlWidth = CType(sender, CS_MaxByteTextBox).Width
                    .CustomLeft = CInt(PD_CARD_CONTROL(WList).sREFERENCELEFT)
                    .CustomTop = CInt(PD_CARD_CONTROL(WList).sREFERENCETOP)
                    .CustomWidth = CInt(PD_CARD_CONTROL(WList).sREFERENCEWIDTH)
                    .CustomHeight = CInt(PD_CARD_CONTROL(WList).sREFERENCEHEIGHT)
                    .CustomFont = PD_CARD_CONTROL(WList).sREFERENCEFONT
                    .CsTextBox = CType(sender, TextBox)

                    .Owner = Me
                    .CsDataTable = PD_DATATABLE_HOJYO.Copy
                End With
                ' The reference flag is set, and the main menu and this form are disabled while
                ' the list is shown, without blocking, as an MDI child of FMMain.
                PD_SYORI.sReferenceOpen = True
                FMMain.FncMenu.Enabled = False
                Enabled = False

                FrmR.MdiParent = FMMain
                FrmR.Show() 'ダイアログ表示
                FrmR.Activate()


        End Select


    End Sub


End Class
