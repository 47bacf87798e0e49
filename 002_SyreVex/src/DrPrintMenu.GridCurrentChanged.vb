' When the current row of the print-menu grid changes, Grid_CurrentChanged loads that row's form
' settings into shared form-level fields and on-screen controls, and ends by calling
' Preparetion(False) to build a preview page. Rows are read from PD_DATATABLE_PRINTMENU, and
' printer choices come from PLPrinter or PPPrinter through PD_connection_DATA. For list-style
' forms (SListCheck) it also builds a sort order, section heights and grouped or total DataTables
' that later page building reads. Re-selecting a row with the same FormNo returns early, so the
' settings already loaded and any edits stay in place. Any exception is reported in one message
' box, and the state stays as far as it got.
Imports System.Data.OleDb
Partial Public Class DrPrintMenu
    Inherits System.Windows.Forms.Form



    'プレビュー印刷に必要なもの

    'Print用変数

    'DataTable用の変数

    '-------------------------------------------------------

    '頻繁に使うインデックス
    '=====================================================================================
    '         カーソル移動で、帳票詳細表示                                              　'
    '===================================================================================
    Private Sub Grid_CurrentChanged(ByVal IntIndex As Integer)
        ' Nothing happens while SLoadOut is False, so cursor moves before that flag is raised load
        ' no form details.
        If Not SLoadOut Then
            Exit Sub
        End If
        '1行も無ければ処理しない
        If PD_DATATABLE_PRINTMENU.Rows.Count = 0 Then
            Exit Sub
        End If
        ' These three resets run before the same-form check at the FormNo comparison, so they
        ' happen even when the rest of the routine is skipped.
        SPreview = True
        SSetIndex = 0
        PD_FONTNOTHING = ""
        Try
            If PD_DATATABLE_PRINTMENU.Rows.Count < 1 Then
                Exit Sub
            End If
            Dim DRROW As DataRow
            ' IntIndex must be a valid row index. An out-of-range value throws, and the outer
            ' Catch reports it.
            DRROW = PD_DATATABLE_PRINTMENU.Rows(IntIndex)

            '帳票№の一致？を調べて、異なれば詳細データを読み込む。
            If SFormNo = CShort(DRROW.Item("FormNo")) Then
                Exit Sub
            End If
            SFormNo = CShort(DRROW.Item("FormNo"))
            TextFormNo.Text = SFormNo.ToString
            SFormName = DRROW.Item("FormName").ToString

            ' Cleared so the sort string holds only this form's keys, not ones appended for an
            ' earlier form.
            SListSort = ""
            ' List-style forms build a sort order from the group items. Other forms take their
            ' page count and print options from the row.
            If SListCheck Then '一覧表の時（2013.0912)'
                'True　ならGroupItemに-1が入っている。  
                Dim DtListCheck As Boolean = True
                For I = 1 To 5
                    If DRROW.Item("Group" & I.ToString & "Item").ToString <> "-1" Then
                        DtListCheck = False
                        Exit For
                    End If
                Next
                If DtListCheck Then
                    For I = 1 To 5
                        If DRROW.Item("TotalItem" & I.ToString).ToString <> "0" Then
                            DtListCheck = False
                            Exit For
                        End If
                    Next
                End If

                ' Each non-empty group item adds a sort key: 0 adds D_No, -1 adds nothing, 501
                ' adds W_No, and any other number adds a zero-padded F column. Example: items 0,
                ' 12, 501, -1, -1 give ", D_No Asc, F012 Asc, W_No Asc". A non-numeric value makes
                ' CInt throw into the outer Catch.
                For I = 1 To 5
                    If DRROW.Item("Group" & I.ToString & "Item").ToString <> "" Then
                        Select Case CInt(DRROW.Item("Group" & I.ToString & "Item"))
                            Case 0 : SListSort &= ", D_No Asc"
                            Case -1
                                'なにもしない
                            Case 501 : SListSort &= ", W_No Asc"
                            Case Else : SListSort &= ", F" & CInt(DRROW.Item("Group" & I.ToString & "Item")).ToString("000") & " Asc"
                        End Select
                    End If
                Next
                If SListSort <> "" Then
                    ' Mid from position 2 drops the leading comma, and AutoNo is always appended
                    ' as the final key. When no group key exists, CS_LISTORDER is used if set, and
                    ' AutoNo alone otherwise.
                    SListSort = Mid(SListSort, 2) & ", AutoNo Asc"
                ElseIf CS_LISTORDER <> "" Then
                    SListSort = CS_LISTORDER & ", AutoNo Asc"
                Else
                    SListSort = "AutoNo Asc"
                End If
                ' For list forms SNnsPrint follows RepNNS directly: "0" turns it off and any other
                ' value turns it on.
                If DRROW.Item("RepNNS").ToString = "0" Then
                    SNnsPrint = False
                Else
                    SNnsPrint = True
                End If
                SPages = CS_TOTALPAGE
            Else
                ' FormPcnt 0 means the page count comes from CS_PrintPage when that is positive,
                ' and otherwise the box is left blank. SPages then takes CS_TOTALPAGE.
                If CInt(DRROW.Item("FormPcnt")) = 0 Then
                    CheckPageSet.Checked = True

                    If 0 < CS_PrintPage Then
                        TextPages.Text = CS_PrintPage.ToString
                    Else
                        TextPages.Text = Nothing
                    End If
                    SPages = CS_TOTALPAGE
                Else
                    ' A non-zero FormPcnt is pages per print row. For example, 12 rows in
                    ' PD_DATATABLE_PRINT with FormPcnt 2 give SPages = 24.
                    CheckPageSet.Checked = False
                    TextPages.Text = DRROW.Item("FormPcnt").ToString
                    If TextPages.Text = "" Then
                        SPages = PD_DATATABLE_PRINT.Rows.Count
                    Else
                        SPages = PD_DATATABLE_PRINT.Rows.Count * CInt(DRROW.Item("FormPcnt"))
                    End If
                End If
                ' A true Kushizashi value forces the page box to "1" and locks it. An empty value,
                ' or one that cannot be read as Boolean, leaves SKushizashi False.
                Try
                    If DRROW.Item("Kushizashi").ToString <> "" Then
                        If DRROW.Item("Kushizashi") Then
                            TextPages.Text = "1"
                            TextPages.Enabled = False
                            SKushizashi = True
                        Else
                            TextPages.Enabled = True
                            SKushizashi = False
                        End If
                    Else
                        SKushizashi = False
                    End If
                Catch ex As Exception
                    SKushizashi = False
                End Try

                ' SKumisu defaults to 1 when the column is empty or its value cannot be assigned.
                Try
                    If DRROW.Item("Kumisu").ToString <> "" Then
                        SKumisu = DRROW.Item("Kumisu")
                    Else
                        SKumisu = 1
                    End If
                Catch ex As Exception
                    SKumisu = 1
                End Try

                ' Read after the FormPcnt branch has set the checkbox, so it reflects this form's
                ' setting.
                SPageSet = CheckPageSet.Checked
                ' With the page box blank, the count comes from the first print row's configured
                ' field only when CS_Syori is "All" and that field name is set. No rows or a
                ' non-integer value fall back to 1.
                If TextPages.Text = Nothing Then
                    If CS_Syori = "All" Then
                        If PD_SYSTEM_SETTING.sPrintPagesField = "" Then
                            SPrintPages = 1
                        Else
                            Try
                                SPrintPages = Integer.Parse(PD_DATATABLE_PRINT.Rows(0)(PD_SYSTEM_SETTING.sPrintPagesField).ToString)
                            Catch ex As Exception
                                SPrintPages = 1
                            End Try
                        End If
                    Else
                        SPrintPages = 1
                    End If
                Else
                    ' User-typed page text is parsed strictly. Non-numeric input throws to the
                    ' outer Catch, and the printer setup and preview are skipped.
                    SPrintPages = Integer.Parse(TextPages.Text)
                End If
                '印刷する対象の荷主№又は荷主名を取得
                If DRROW.Item("RepNNS").ToString = "0" Then
                    SNnsPrint = False
                    TextNinusiNo.Enabled = False
                Else
                    If Not SNnsPrint Then '1回印刷したものに対しては何もしない。
                        SNnsCode = TextNinusiNo.Text
                        If SNnsCode = "" Then
                            PD_DATATABLE_NINUSHI = Nothing
                        Else

                            PS_PRINTNNSGET(SNnsCode)

                        End If

                    End If
                    SNnsPrint = True
                    TextNinusiNo.Enabled = True

                End If

                '通番の設定がなされていればそのまま使う。
                If DRROW.Item("Renban").ToString = Nothing Then
                    TextStart.Text = "1"
                    TextStep.Text = "1"
                    TextStart.Enabled = False
                    TextStep.Enabled = False
                Else

                    TextStart.Enabled = True
                    TextStep.Enabled = True
                End If
                '履歴チェック変更の有効	無効 Select Case があらゆるところに散らばってる。
                Select Case PD_SYORI.sMenuRet
                    Case "MS0401", "MS0301"
                        CheckHistory.Checked = False     '変更、再発行メニューの時は変更できないようにしてみる。
                    Case Else
                        If DRROW.Item("FormUpdate") Then
                            CheckHistory.Checked = True
                        Else
                            CheckHistory.Checked = False
                        End If
                End Select

                SHistoryCheck = CheckHistory.Checked '履歴を記録するかどうかを保持　Sub Preparation()で使用する
                '次に印刷する帳票がある場合は次に印刷する帳票をロード
                If DRROW.Item("NextPrintNo").ToString = "" Then
                    CheckNext.Checked = False
                    SNextFormNo = 0
                    SNextMessage = False
                Else
                    If CInt(DRROW.Item("NextPrintNo")) = 0 Then
                        CheckNext.Checked = False
                        SNextFormNo = 0
                        SNextMessage = False
                    Else
                        CheckNext.Checked = True
                        SNextFormNo = DRROW.Item("NextPrintNo")
                        SNextMessage = DRROW.Item("NextPrintCheck") '----ここにＤＢアクセスはいらないはず。
                    End If
                End If
                Dim SClass As String
                ' Each menu reads a different character of Class. With MS0101 and FRReserve, the
                ' first character sets SEndCheck. With MS0101 otherwise, the third character sets
                ' only CheckSearch. With MS0201, the second character sets SEndCheck. Example:
                ' Class "FTT" gives SEndCheck False under FRReserve, and True under MS0201. A
                ' Class string too short for the position makes Substring throw. Menus not listed
                ' leave SEndCheck as it was.
                SClass = DRROW.Item("Class").ToString '全てが同じ
                If SClass = "" Then
                    SEndCheck = False
                Else
                    Select Case PD_SYORI.sMenuRet
                        Case "MS0101"
                            '通常出荷　、　FRReserve　そのままで対応
                            If CS_OwnerName = "FRReserve" Then
                                CheckSearch.Checked = False '----新規のメニュー用
                                If SClass.Substring(0, 1) = "T" Then
                                    CheckPrintCheck.Checked = True
                                    SEndCheck = True
                                Else
                                    SEndCheck = False
                                    CheckPrintCheck.Checked = False

                                End If

                            Else
                                If SClass.Substring(2, 1) = "T" Then
                                    CheckSearch.Checked = True '----新規のメニュー用
                                Else
                                    CheckSearch.Checked = False '----新規のメニュー用
                                End If
                            End If
                        Case "MS0201" '移動梱包

                            If SClass.Substring(1, 1) = "T" Then
                                SEndCheck = True
                                CheckPrintCheck.Checked = True
                            Else
                                SEndCheck = False
                                CheckPrintCheck.Checked = False
                            End If
                        Case Else
                    End Select
                End If


            End If

            'プリンター関連----ここから
            If PD_connection_DATA.State() = ConnectionState.Closed Then
                PD_connection_DATA.Open()
            End If

            Dim DtbPrinter As New DataTable
            ' List forms read PLPrinter and other forms read PPPrinter. The query builds Display
            ' as printer name, paper name in parentheses, then source name.
            If SListCheck Then
                PD_SQLWORK = "SELECT SettingNo,PrinterName & '(' & PaperName & ')' & SourceName As Display FROM PLPrinter Where PFormNo=" & SFormNo.ToString & " ORDER BY SettingNo"
            Else
                PD_SQLWORK = "SELECT SettingNo,PrinterName & '(' & PaperName & ')' & SourceName As Display FROM PPPrinter Where PFormNo=" & SFormNo.ToString & " ORDER BY SettingNo"
            End If

            SWorkAdapter = New OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
            SWorkAdapter.Fill(DtbPrinter)
            ' The printer combo is selectable only when the form has more than one printer
            ' setting.
            If DtbPrinter.Rows.Count > 1 Then
                ComboPrinter.Enabled = True
            Else
                ComboPrinter.Enabled = False
            End If

            With ComboPrinter
                .DropDownStyle = ComboBoxStyle.DropDownList
                .DataSource = DtbPrinter
                .ValueMember = "SettingNo"

                ' The drop-down width becomes the widest Display text plus "999" of padding, plus
                ' 10 pixels. It is never narrower than the control itself.
                Dim G As Graphics = .CreateGraphics()
                Dim F As Font = .Font
                Dim W As Single = .Width
                Dim SZ As SizeF
                IEnd_i = DtbPrinter.Rows.Count - 1
                For I = 0 To IEnd_i
                    SZ = G.MeasureString(DtbPrinter.Rows(I)("Display").ToString & "999", F) '大
                    W = Math.Max(W, SZ.Width)
                Next
                .DropDownWidth = CInt(W + 10)
                G.Dispose()
            End With

            If SListCheck Then
                ' Looks up the setting flagged DefaultCheck for this form. Only the first matching
                ' row is used.
                PD_SQLWORK = "SELECT * FROM PLPrinter Where PFormNo=" & SFormNo.ToString & " And DefaultCheck = True"
            Else
                PD_SQLWORK = "SELECT * FROM PPPrinter Where PFormNo=" & SFormNo.ToString & " And DefaultCheck = True"
            End If
            SPrinterTable = New DataTable

            SWorkAdapter = New OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
            SWorkAdapter.Fill(SPrinterTable)
            ' When a default exists, SSettingNo and a new PrintDocument aimed at its printer are
            ' set up. TextPrinter shows the Display text of the matching combo row.
            If SPrinterTable.Rows.Count > 0 Then
                SSettingNo = SPrinterTable.Rows(0)("SettingNo")
                SPrintDoc = New Printing.PrintDocument
                SPrintDoc.PrinterSettings.PrinterName = SPrinterTable.Rows(0)("PrinterName").ToString

                ComboPrinter.SelectedValue = SSettingNo

                IEnd_i = DtbPrinter.Rows.Count - 1
                For I = 0 To IEnd_i
                    If DtbPrinter.Rows(I)("SettingNo").ToString() = SSettingNo.ToString Then
                        TextPrinter.Text = DtbPrinter.Rows(I)("Display").ToString
                        Exit For
                    End If
                Next

                ' If the default printer fails PF_PRINTERCHECK, a message is shown and the routine
                ' returns before the preview is built.
                If Not PF_PRINTERCHECK(SPrinterTable.Rows(0)("PrinterName").ToString) Then
                    PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "MsgBox" & PF_XMLSTRING_INDEX("PrinterNot"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                    Exit Sub
                End If

                Try
                    ' An empty DriverData, or an error while reading it, shows the settings-error
                    ' message and also returns before the preview.
                    If SPrinterTable.Rows(0)("DriverData").ToString = Nothing Then 'ここで空白だとエラー
                        PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "MsgBox" & PF_XMLSTRING_INDEX("ErrPrinterSettingGet"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                        Exit Sub
                    End If
                Catch ex As Exception
                    PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "MsgBox" & PF_XMLSTRING_INDEX("ErrPrinterSettingGet"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                    Exit Sub
                End Try
            Else
                ' With no default setting, the first listed setting is shown. If the form has no
                ' printer rows at all, Rows(0) throws into the outer Catch.
                ComboPrinter.SelectedValue = DtbPrinter.Rows(0)("SettingNo").ToString
                TextPrinter.Text = DtbPrinter.Rows(0)("Display").ToString
            End If

            SWorkAdapter.Dispose()

            'プリンター関連　---------ここまで----------------------------------------------------------------------------

            SPageCount = 1 '頁数初期化、総頁数は、Prepareトンで加算する。
            SPageData = 0 'カウントの再スタート

            If SListCheck Then

                '1.DataTableを表の行数分作成　（空）
                '2.必要なら今までの処理。
                '		1.フィールド名を作成（あればより軽い）
                '		2.SELECTT文を作成
                '		3.作成されたSELECT文よりデータ取得（なければから）
                '		4.DataTableを埋める　（なければから）
                '	全て完了していればスキップ（なければから）に戻る


                Dim SWorkAdapterList As New OleDbDataAdapter
                ' List forms keep their rows in SRowsGroup, filtered on AutoNo and ordered by the
                ' SListSort string built above.
                SSectionSave = -1 'ベースセクションを保持
                SListEndCheck = False
                SGroupListCheck = False
                SRowsGroup = PD_DATATABLE_PRINT.Select("AutoNo>'0'", SListSort) '帳票中のデータ
                With PD_DATATABLE_PRINTMENU

                    ' Section heights are laid out in nested order. Group N header is at index N+1
                    ' and its footer at index 13-N, so group 1 uses 2 and 12, and group 5 uses 6
                    ' and 8.
                    SSectionHeight(0) = .Rows(IntIndex)("AllHead")
                    SSectionHeight(1) = .Rows(IntIndex)("PageHead")
                    SSectionHeight(2) = .Rows(IntIndex)("Group1Head")
                    SSectionHeight(3) = .Rows(IntIndex)("Group2Head")
                    SSectionHeight(4) = .Rows(IntIndex)("Group3Head")
                    SSectionHeight(5) = .Rows(IntIndex)("Group4Head")
                    SSectionHeight(6) = .Rows(IntIndex)("Group5Head")
                    SSectionHeight(7) = .Rows(IntIndex)("Details")
                    SSectionHeight(8) = .Rows(IntIndex)("Group5Foot")
                    SSectionHeight(9) = .Rows(IntIndex)("Group4Foot")
                    SSectionHeight(10) = .Rows(IntIndex)("Group3Foot")
                    SSectionHeight(11) = .Rows(IntIndex)("Group2Foot")
                    SSectionHeight(12) = .Rows(IntIndex)("Group1Foot")
                    SSectionHeight(13) = .Rows(IntIndex)("PageFoot")
                    SSectionHeight(14) = .Rows(IntIndex)("AllFoot")

                    ' SNewPageGroup(0) to (4) hold the per-group page settings for groups 1 to 5.
                    SNewPageGroup(0) = .Rows(IntIndex)("Group1Page")
                    SNewPageGroup(1) = .Rows(IntIndex)("Group2Page")
                    SNewPageGroup(2) = .Rows(IntIndex)("Group3Page")
                    SNewPageGroup(3) = .Rows(IntIndex)("Group4Page")
                    SNewPageGroup(4) = .Rows(IntIndex)("Group5Page")

                    ' Slots 0 to 4 receive the aggregate tables for groups 1 to 5, and slot 5
                    ' receives the grand totals. Resetting them to Nothing leaves unused groups
                    ' empty.
                    STableGroup(0) = Nothing
                    STableGroup(1) = Nothing
                    STableGroup(2) = Nothing
                    STableGroup(3) = Nothing
                    STableGroup(4) = Nothing
                    STableGroup(5) = Nothing

                    SRowIndexGroup(0) = 0
                    SRowIndexGroup(1) = 0
                    SRowIndexGroup(2) = 0
                    SRowIndexGroup(3) = 0
                    SRowIndexGroup(4) = 0

                    Dim TotalItem As String = Nothing
                    Dim GroupItem As String = Nothing
                    Dim TableSelect As String = Nothing
                    Dim FieldName As String = Nothing
                    ' The source table depends on the menu. MS0201 reads DWData, which is queried
                    ' through the work connection further down. MS0301 reads DHData, and every
                    ' other menu reads DMData.
                    Select Case PD_SYORI.sMenuRet
                        Case "MS0201"
                            TableSelect = "DWData"
                        Case "MS0301"
                            TableSelect = "DHData"
                        Case Else
                            TableSelect = "DMData"
                    End Select

                    ' Builds the aggregate column list. Values 0 and -1 are skipped, 999 becomes a
                    ' count of AutoNo aliased S999, and other numbers become a Sum of the F column
                    ' aliased S plus the number. Example: 5 then 999 give " Sum([F005]) As S005,
                    ' Count([AutoNo]) As S999". A number already present is skipped.
                    For I = 1 To 5

                        If Not .Rows(IntIndex)("TotalItem" & I.ToString).ToString = Nothing Then
                            If .Rows(IntIndex)("TotalItem" & I.ToString).ToString = "0" Then
                            ElseIf .Rows(IntIndex)("TotalItem" & I.ToString).ToString = "-1" Then
                            Else
                                FieldName = CInt(.Rows(IntIndex)("TotalItem" & I.ToString)).ToString("000")
                                If Not TotalItem = Nothing Then '最初の1回はスルー
                                    If TotalItem.Contains(FieldName) Then
                                        '既にフィールドがあればスルー
                                        GoTo TotalItemContinue
                                    End If
                                End If

                                If Not TotalItem = Nothing Then
                                    TotalItem &= ","
                                End If
                                If FieldName = "999" Then
                                    TotalItem &= " Count([AutoNo]) As S999"
                                Else
                                    TotalItem &= " Sum([F" & FieldName & "]) As S" & FieldName
                                End If
                            End If
                        End If

TotalItemContinue:
                    Next

                    For I = 1 To 5

                        If Not .Rows(IntIndex)("Group" & I.ToString & "Item").ToString = Nothing Then
                            If .Rows(IntIndex)("Group" & I.ToString & "Item").ToString = "-1" Then
                                GoTo GroupItemEndIf
                            Else
                                SGroupListCheck = True
                                FieldName = CInt(.Rows(IntIndex)("Group" & I.ToString & "Item")).ToString("000")

                                If Not GroupItem = Nothing Then
                                    If GroupItem.Contains(FieldName) Then
                                        GoTo GroupItemEndIf
                                    Else
                                        If FieldName = "000" Then
                                            If GroupItem.Contains("D_No") Then
                                                GoTo GroupItemEndIf
                                            End If
                                        End If
                                    End If
                                End If

                                If Not GroupItem = Nothing Then
                                    GroupItem &= ","
                                End If
                                If FieldName = "000" Then
                                    GroupItem &= "D_No"
                                Else
                                    GroupItem &= "F" & FieldName
                                End If

                                ' The table is created before the height test. A group whose
                                ' header plus footer height is 0 keeps an empty, unqueried table,
                                ' but its column still joins GroupItem for deeper groups.
                                STableGroup(I - 1) = New DataTable

                                Select Case I
                                    Case 1
                                        If 0 >= SSectionHeight(2) + SSectionHeight(12) Then
                                            GoTo GroupItemEndIf
                                        End If
                                    Case 2
                                        If 0 >= SSectionHeight(3) + SSectionHeight(11) Then
                                            GoTo GroupItemEndIf
                                        End If
                                    Case 3
                                        If 0 >= SSectionHeight(4) + SSectionHeight(10) Then
                                            GoTo GroupItemEndIf
                                        End If
                                    Case 4
                                        If 0 >= SSectionHeight(5) + SSectionHeight(9) Then
                                            GoTo GroupItemEndIf
                                        End If
                                    Case Else
                                        If 0 >= SSectionHeight(6) + SSectionHeight(8) Then
                                            GoTo GroupItemEndIf
                                        End If
                                End Select


                                ' The query shape is Select columns[,totals] From table [Where
                                ' sSelectString] Group By columns, so each group value gets one
                                ' row with its sums.
                                If TotalItem = Nothing Then
                                    PD_SQLWORK = "Select " & GroupItem & " From " & TableSelect
                                Else
                                    PD_SQLWORK = "Select " & GroupItem & "," & TotalItem & " From " & TableSelect
                                End If

                                If PD_SYORI.sSelectString = Nothing Then
                                    PD_SQLWORK &= " Group By " & GroupItem
                                Else
                                    PD_SQLWORK &= " Where " & PD_SYORI.sSelectString & " Group By " & GroupItem
                                End If

                                ' DWData lives on the work connection. The other tables are read
                                ' through the data connection.
                                Select Case TableSelect
                                    Case "DWData"
                                        SWorkAdapterList = New OleDbDataAdapter(PD_SQLWORK, PD_connection_WORK)
                                    Case Else
                                        SWorkAdapterList = New OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
                                End Select

                                SWorkAdapterList.Fill(STableGroup(I - 1)) 'ここでもTableの定義は必要

                            End If

                        End If
GroupItemEndIf:

                    Next

                    ' Without Group By, this query returns one row of grand totals for the whole
                    ' selection. TotalItem already begins with a space, which separates it from
                    ' "Select".
                    If Not TotalItem = Nothing Then
                        PD_SQLWORK = "Select" & TotalItem & " From " & TableSelect
                        If Not PD_SYORI.sSelectString = Nothing Then
                            PD_SQLWORK &= " Where " & PD_SYORI.sSelectString

                        End If
                        Select Case TableSelect
                            Case "DWData"
                                SWorkAdapterList = New OleDbDataAdapter(PD_SQLWORK, PD_connection_WORK)
                            Case Else
                                SWorkAdapterList = New OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
                        End Select

                        STableGroup(5) = New DataTable
                        SWorkAdapterList.Fill(STableGroup(5))

                    End If

                End With
                ' Forms that are not list forms zero all fifteen section heights instead.
                SWorkAdapterList.Dispose()
            Else
                SSectionHeight(0) = 0
                SSectionHeight(1) = 0
                SSectionHeight(2) = 0
                SSectionHeight(3) = 0
                SSectionHeight(4) = 0
                SSectionHeight(5) = 0
                SSectionHeight(6) = 0
                SSectionHeight(7) = 0
                SSectionHeight(8) = 0
                SSectionHeight(9) = 0
                SSectionHeight(10) = 0
                SSectionHeight(11) = 0
                SSectionHeight(12) = 0
                SSectionHeight(13) = 0
                SSectionHeight(14) = 0

            End If
            '指定により、後で消すプレビューメニューを装飾するものである。
            SPrintOrPreview = False '印刷ーＴｒｕｅ　プレビュー-False

            ' Preparetion(False) runs only after every setting above has loaded. Any early Exit
            ' Sub skips it.
            Preparetion(False) '次の頁作成
        Catch ex As Exception
            ' Every failure in the routine ends here. Fields and controls already changed keep
            ' their new values.
            MsgBox("gridFormList_CurrentCellChanged Err / " & Err.Description)
        End Try
    End Sub
End Class
