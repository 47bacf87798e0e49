' Prepares printing and preview for the form chosen in the print-menu grid. S_GRID_CURRENTCHANGED
' reads the selected row and sets the page count, start page, shipper input, sequence-number,
' history, next-form and check-box state. It then loads that form's printer settings from
' PPPrinter into the printer combo and S_PRINTERTABLE, and passes control to S_PREPARETION.
' S_PREPARETION builds a fresh PrintDocument from row 0 of S_PRINTERTABLE, loads the image layout
' table for the form, and then either renders a dot-printer bitmap, prints, or shows a preview.
' Both methods share the form's S_* fields, so S_PRINTERTABLE, S_FORMNO and S_SETTINGNO must be
' set before S_PREPARETION runs.
Imports System.Drawing.Printing

Partial Public Class DrPrintMenuSimp
    Inherits System.Windows.Forms.Form


    '用紙設定（印字位置）

    '用紙設定（面付け設定）

'===========================================================================================
'画面設定内容　変数
'===========================================================================================

    ''' <summary>
    ''' 印刷メニュー画面：伝票一覧 セルクリック時/ビュー行変更時
    ''' </summary>
    Private Sub S_GRID_CURRENTCHANGED(ByVal intIndex As Integer)
        '印刷物系メニューDrPrintMenuでのイベント(メニュー選択時[Menu名PRxxxx])
        '2020/09/02 イベント追加

        If Not S_LOADOUT = True Then

            ' Grid events that fire while the screen is still loading are ignored; S_LOADOUT must
            ' be True before any row is processed.
            Exit Sub
        End If

        ' With an empty menu table there is no row for intIndex to point at, so nothing is reset
        ' or loaded.
        If PD_DATATABLE_PRINTMENU.Rows.Count = 0 Then
            Exit Sub
        End If

        ' The index and font state are cleared on every accepted call, even when the same form
        ' turns out to be reselected below.
        S_SETINDEX = 0
        PD_FONTNOTHING = ""

        Try
            If PD_DATATABLE_PRINTMENU.Rows.Count < 1 Then
                Exit Sub
            End If

            '行データ取得
            Dim dr As DataRow = PD_DATATABLE_PRINTMENU.Rows(intIndex)
            '帳票選択変更がなかった場合処理終了

            If S_FORMNO = DirectCast(dr("FormNo"), Short) Then
                ' Reselecting the form already loaded leaves every setting and the current preview
                ' untouched. The cast requires the FormNo column to hold a Short.
                Return
            End If

            '画面表示項目読み込み

            '帳票Ｎｏ、名称
            textFormNo.Text = dr("FormNo").ToString

            ' S_FORMNO is stored before the printer queries below, which use it in their PFormNo
            ' filter.
            S_FORMNO = CInt(textFormNo.Text)

            S_FORMNAME = dr("FormName").ToString

            'ページ数設定
            If DirectCast(dr("FormPcnt"), Integer) = 0 Then
                ' A FormPcnt of 0 means the form runs in continuous-page mode. The page box then
                ' shows customPrintPage only when it is positive, and the total is the fixed
                ' CS_TOTALPAGE.
                checkPageSet.Checked = True
                '1帳票１伝票モード帳票複数ページの時の設定
                If 0 < customPrintPage Then
                    textPages.Text = customPrintPage.ToString()
                Else
                    textPages.Text = Nothing
                End If

                ' In this mode S_PAGES does not depend on the number of print rows; S_PREPARETION
                ' also uses CS_TOTALPAGE for the page counter.
                S_PAGES = CS_TOTALPAGE

            Else
                ' A fixed page count per slip is used. Example: 4 print rows with FormPcnt 2 give
                ' S_PAGES = 4 × 2 = 8.
                checkPageSet.Checked = False
                '※S_PAGEは同一伝票枚数＊伝票枚数

                '1帳票複数伝票モード帳票　“空白"の時、伝票枚数を全ページとする
                textPages.Text = dr("FormPcnt").ToString

                If "" = textPages.Text Then
                    S_PAGES = PD_DATATABLE_PRINT.Rows.Count
                Else
                    S_PAGES = PD_DATATABLE_PRINT.Rows.Count * Integer.Parse(textPages.Text)
                End If
            End If

            '帳票選択変更時の処理①
            S_PAGESET = checkPageSet.Checked


            '印刷開始ページ設定 Ver3.0.1.5
            If Nothing = textPages.Text Then
                '制限される帳票の場合
                If customSyori = "All" Then
                    '制限項目はあるか確認
                    If PD_SYSTEM_SETTING.sPrintPagesField = "" Then
                        S_PRINTPAGES = 1
                    Else
                        ' When the page box is empty in "All" mode, the start page is taken from
                        ' the configured field of the first print row. An empty value falls back
                        ' to 1, and a non-numeric value throws into the outer catch.
                        If Nothing = PD_DATATABLE_PRINT.Rows(0)(PD_SYSTEM_SETTING.sPrintPagesField).ToString Then
                            S_PRINTPAGES = 1
                        Else
                            S_PRINTPAGES = Integer.Parse(PD_DATATABLE_PRINT.Rows(0)(PD_SYSTEM_SETTING.sPrintPagesField).ToString)
                        End If
                    End If
                Else
                    S_PRINTPAGES = 1
                End If
            Else
                ' Comparing with Nothing in VB treats Nothing as an empty string, so any non-empty
                ' page text is parsed here as the start page.
                S_PRINTPAGES = Integer.Parse(textPages.Text)
            End If


            'NNS設定時の取り扱い用NNS入力をオフ、もしくはオンに
            If "0" = dr("RepNNS").ToString Then
                ' Forms with RepNNS "0" disable the shipper-number input. S_NNSPRINT False later
                ' makes S_PREPARETION load the dummy shipper table.
                S_NNSPRINT = False
                textNinusiNo.Enabled = False
            Else
                'NNS取得は初回のみ
                If S_NNSPRINT = False Then
                    ' The shipper data is fetched only on the change from off to on, using
                    ' whatever is currently typed in the shipper box. Later selections of NNS
                    ' forms reuse it.
                    S_NNSCODE = textNinusiNo.Text
                    PS_PRINTNNSGET(S_NNSCODE)
                End If
                S_NNSPRINT = True
                textNinusiNo.Enabled = True
            End If

            '連番印字なしなら連番設定をOFFに
            If Nothing = dr("Renban").ToString Then
                ' An empty Renban column forces start 1 and step 1 and locks both boxes, so the
                ' user cannot change numbering that is not printed.
                textStart.Text = "1"
                textStep.Text = "1"
                textStart.Enabled = False
                textStep.Enabled = False
            Else
                textStart.Enabled = True
                textStep.Enabled = True
            End If

            '履歴更新データがあれば履歴チェックボックスを『レ』点灯
            Select Case PD_SYORI.sMenuRet
                ' For these two menus the history box is always cleared, whatever FormUpdate says;
                ' for other menus it mirrors FormUpdate.
                Case "MS0401", "MS0301"
                    checkHistory.Checked = False
                Case Else
                    If DirectCast(dr("FormUpdate"), Boolean) Then
                        checkHistory.Checked = True
                    Else
                        checkHistory.Checked = False
                    End If
            End Select
            ' The check-box state, not the column, is kept in S_HISTORYCHK. The two always match
            ' at this point.
            S_HISTORYCHK = checkHistory.Checked

            'NEXT番号表示が空欄ならその行のnextcheckをオフに
            If "" = dr("NextPrintNo").ToString Then
                ' Both an empty NextPrintNo and a value of 0 mean no follow-on form. S_NEXTFORMNO
                ' 0 and S_NEXTMSGCHK False are then kept together.
                checkNext.Checked = False
                S_NEXTFORMNO = 0
                S_NEXTMSGCHK = False
            Else
                '0なら空欄の時と同じ処理
                If DirectCast(dr("NextPrintNo"), Integer) = 0 Then
                    checkNext.Checked = False
                    S_NEXTFORMNO = 0
                    S_NEXTMSGCHK = False
                Else
                    checkNext.Checked = True
                    ' A non-zero next form number also reads NextPrintCheck, which must then be a
                    ' Boolean column value.
                    S_NEXTFORMNO = DirectCast(dr("NextPrintNo"), Integer)
                    S_NEXTMSGCHK = DirectCast(dr("NextPrintCheck"), Boolean)
                End If
            End If

            '帳票設定から帳票選択時チェックボックス動作設定読み込み ////
            Dim strClass = dr("Class").ToString
            ' An empty Class string clears S_ENDCHECK for every menu. A non-empty one is read by
            ' character position, so it must be long enough for the index each menu reads.
            If "" = strClass Then
                S_ENDCHECK = False

            Else

                '入力システムに合わせて初最終のチェック項目を変更する
                Select Case PD_SYORI.sMenuRet
                    Case "MS0101" 'マニフェスト印刷
                        ' For this owner name, character 0 of Class drives the end check and the
                        ' search box is always cleared.
                        If customOwnerName = "FRReserve" Then
                            'フォワーディングリザーブの場合は予約プリントについている"T"を読み出しチェック
                            checkSearch.Checked = False
                            ' "T" at index 0 sets both the print-check box and S_ENDCHECK;
                            ' anything else clears both.
                            If "T" = strClass.Substring(0, 1) Then
                                checkPrintCheck.Checked = True
                                S_ENDCHECK = True
                            Else
                                S_ENDCHECK = False
                                checkPrintCheck.Checked = False
                            End If
                        Else
                            ' For other owners, character 2 sets only the search box, and
                            ' S_ENDCHECK keeps its previous value.
                            If "T" = strClass.Substring(2, 1) Then
                                checkSearch.Checked = True
                            Else
                                checkSearch.Checked = False
                            End If
                        End If
                    Case "MS0201" '予約一覧表印刷
                        ' For this menu, character 1 of Class drives the end check.
                        If "T" = strClass.Substring(1, 1) Then
                            S_ENDCHECK = True
                            checkPrintCheck.Checked = True
                        Else
                            S_ENDCHECK = False
                            checkPrintCheck.Checked = False
                        End If
                    ' MS0601 always turns the end check on. Menu codes not listed here leave
                    ' S_ENDCHECK and the boxes as they were.
                    Case "MS0601"
                        S_ENDCHECK = True
                        checkPrintCheck.Checked = True
                End Select
            End If
            '//////////////////


            '帳票のプリンター設定選択
            If PD_connection_DATA.State = ConnectionState.Closed Then
                ' The connection is opened once and serves both PPPrinter queries below.
                PD_connection_DATA.Open()
            End If
            Dim d As New DataTable

            ' Each setting is shown as printer name, then paper name in parentheses, then source
            ' name, keyed by SettingNo and ordered by it.
            PD_SQLWORK = "SELECT SettingNo,PrinterName & '(' & PaperName & ')' & SourceName As Display FROM PPPrinter Where PFormNo=" & S_FORMNO & " ORDER BY SettingNo"
            S_ADP = New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
            S_ADP.Fill(d)

            ' The combo is only enabled when the form has more than one printer setting to choose
            ' from.
            If d.Rows.Count > 1 Then
                comboPrinter.Enabled = True
            Else
                comboPrinter.Enabled = False
            End If

            'データソースへ設定
            With Me.comboPrinter
                'アクティビティを固定
                .DropDownStyle = ComboBoxStyle.DropDownList

                ' The table is bound before the width is measured, and the loop reads the same
                ' table to size the drop-down.
                .DataSource = d
                .ValueMember = "SettingNo"

                'DropDown幅を中身に合わせる
                Dim g As Graphics = .CreateGraphics
                Dim f As Font = .Font
                Dim w As Single = .Width
                For i As Integer = 0 To d.Rows.Count - 1
                    ' Each entry is measured with three extra characters as padding. Example: a
                    ' combo 150 px wide whose longest entry measures 210 px gets a drop-down width
                    ' of 220.
                    w = Math.Max(w, g.MeasureString(d.Rows(i)("Display").ToString + "999", f).Width)
                Next i
                g.Dispose()
                ' The 10 px margin is added after the maximum, so an empty table still gives the
                ' combo width plus 10.
                .DropDownWidth = CInt(w + 10)
            End With

            ' Only the setting flagged as default is loaded here. If there is none, the Else
            ' branch falls back to all settings.
            PD_SQLWORK = "SELECT * FROM PPPrinter Where PFormNo=" & S_FORMNO & " And DefaultCheck = True"

            'データーテーブルの定義
            S_PRINTERTABLE = New DataTable

            'Adapterの定義（データベース、テーブル取得）
            S_ADP = New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)

            S_ADP.Fill(S_PRINTERTABLE)

            'デフォールトで選択されたプリンターを設定する
            If S_PRINTERTABLE.Rows.Count > 0 Then
                Dim xmlMSGBOX As PD_XML_MSGBOX_TYPE
                xmlMSGBOX = Nothing

                ' The default row's SettingNo becomes the current setting and is selected in the
                ' combo.
                S_SETTINGNO = DirectCast(S_PRINTERTABLE.Rows(0)("SettingNo"), Integer)

                'プレビュー兼印刷対象を設定
                S_PRINTDOC = New PrintDocument
                S_PRINTDOC.PrinterSettings.PrinterName = S_PRINTERTABLE.Rows(0)("PrinterName").ToString

                ' The loop copies the matching display text into textPrinter, because the combo
                ' value alone does not fill that box.
                comboPrinter.SelectedValue = S_SETTINGNO
                For i As Integer = 0 To d.Rows.Count - 1
                    If d.Rows(i)("SettingNo").ToString = S_SETTINGNO.ToString Then
                        textPrinter.Text = d.Rows(i)("Display").ToString
                        Exit For
                    End If
                Next
                ' If the default printer fails the check, a message is shown and the method exits.
                ' S_PREPARETION is then not called, and the connection stays open.
                If BasInsatu.PF_PRINTERCHECK(S_PRINTERTABLE.Rows(0)("PrinterName").ToString) = False Then
                    PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "MsgBox" + PF_XMLSTRING_INDEX("PrinterNot"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                    Exit Sub

                Else
                    Try
                        ' Empty or unreadable DriverData is treated the same way. The message is
                        ' shown and preparation stops before any preview is built.
                        If Nothing = S_PRINTERTABLE.Rows(0)("DriverData").ToString Then
                            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "MsgBox" + PF_XMLSTRING_INDEX("ErrPrinterSettingGet"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                            Exit Sub
                        End If
                    Catch ex As Exception
                        PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "MsgBox" + PF_XMLSTRING_INDEX("ErrPrinterSettingGet"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                        Exit Sub
                    End Try


                End If
            Else
                ' This branch loads the settings into S_PRINTERTABLE, the first one in row 0, and d
                ' must have at least one row or Rows(0) throws.
                comboPrinter.SelectedValue = d.Rows(0)("SettingNo").ToString
                textPrinter.Text = d.Rows(0)("Display").ToString
                S_ADP = New OleDb.OleDbDataAdapter("SELECT * FROM PPPrinter Where PFormNo=? ORDER BY SettingNo", PD_connection_DATA)
                S_ADP.SelectCommand.Parameters.AddWithValue("@PFormNo", S_FORMNO)
                S_ADP.Fill(S_PRINTERTABLE)
            End If

            'アダプター解除
            S_ADP.Dispose()

            'プレビュー設定
            S_PAGECOUNT = 1                 'ページカウントは1番目
            ' The preview restarts at page 1 with data index 0 every time a new form is selected.
            S_PAGEDATA = 0

            '更新をかけていない場合終了時データベースを切断
            If PD_connection_DATA.State = ConnectionState.Open Then
                ' The connection is closed here. The adapter fills in S_PREPARETION run on the
                ' closed connection, and OleDbDataAdapter.Fill opens and closes a closed
                ' connection by itself. After this, S_FORMNO and S_SETTINGNO are refreshed from
                ' the screen and S_PREPARETION(False) builds the preview.
                PD_connection_DATA.Close()
            End If

            '印刷対象帳票Ｎｏ
            S_FORMNO = Integer.Parse(textFormNo.Text)

            'プリンターコンボの設定値からプリント設定を呼び出し
            S_SETTINGNO = Integer.Parse(comboPrinter.Text)

            '印刷準備変数
            S_PRINTCHECK = False

            '印刷準備処理
            S_PREPARETION(False)

        Catch ex As Exception
            ' Any failure in the steps above ends selection handling with this message, using
            ' Err.Description rather than ex.
            MsgBox("gridFormList_CurrentCellChanged Err / " + Err.Description)
        End Try

    End Sub

#Region "共通処理"
    ''' <summary>
    ''' プレビュー用文書設定共通処理　変数設定
    ''' </summary>
    Private Sub S_PREPARETION(ByVal bolSyori As Boolean)
        ' A True local is used so that the Select Case on bolSyori below can branch on True versus
        ' everything else. True means print and False means preview.
        Dim bolTRUE = True

        'プレビュー兼印刷対象を設定
        S_PRINTDOC = New PrintDocument
        ' A new PrintDocument is created on each call, so PrintPage handlers added to an earlier
        ' document do not carry over.
        S_PRINTDOC.DocumentName = S_FORMNAME + " [" + PD_APPTITLE + "]"

        'ページカウント
        S_PAGENO = 0
        S_COUNTLINES = 0

        '属性
        Dim dr As DataRow = S_PRINTERTABLE.Rows(0)

        '印字位置
        S_PAPERMARGIN_LEFT = dr("MarginLeft")
        ' S_PRINTERTABLE must have at least one row, since margins, imposition, printer name and
        ' orientation all come from row 0.
        S_PAPERMARGIN_TOP = Single.Parse(dr("MarginTop").ToString)

        '面付設定
        S_ImpV = dr("ImpositionVartical")
        S_ImpH = dr("ImpositionHorizontal")

        '複数面付け時
        If S_ImpV > 1 OrElse S_ImpH > 1 Then
            ' When either imposition count exceeds 1, a zero in the other is raised to 1. This
            ' keeps S_ImpV × S_ImpH non-zero for the page-count division below.
            If S_ImpV = 0 Then S_ImpV = 1
            If S_ImpH = 0 Then S_ImpH = 1
            S_ImpC = dr("ImpositionCourse")
            S_SizH = dr("LabelSizeHeight")
            S_SizW = dr("LabelSizeWidth")
            S_SpsV = dr("SpacingVartical")
            S_SpsH = dr("SpacingHorizontal")
        Else
            '１面付け時
            S_ImpV = 1
            S_ImpH = 1
            S_ImpC = 0
            S_SizH = 0
            S_SizW = 0
            S_SpsV = 0
            S_SpsH = 0
        End If

        ' The printer name is set on the new document; the one set on the earlier document in
        ' S_GRID_CURRENTCHANGED is not carried over.
        S_PRINTDOC.PrinterSettings.PrinterName = dr("PrinterName").ToString

        'プリンタの横向き判定
        If dr("Landscape").ToString = "1" Then
            ' Only the exact text "1" selects landscape; any other value, including empty, gives
            ' portrait.
            S_LANDSCAPE = True
        Else
            S_LANDSCAPE = False
        End If

        'プレビューページカウント表示
        If (customSyori = "All") Then
            ' The page counter and page buttons are maintained only in "All" mode. Errors while
            ' updating them are written to the console and do not stop preparation.
            Try
                With Me.fncMenu
                    '連続ページ印刷の時１伝票Ｎ帳票プレビューの時
                    If checkPageSet.Checked = True Then

                        ' Pages are divided among the layouts on each sheet. Example: CS_TOTALPAGE
                        ' 10 with a 2×2 imposition shows "1/3", and PageDown stays enabled because
                        ' 1 < 3.
                        .Items("textPage").Text = S_PAGECOUNT.ToString() + "/" + Math.Ceiling(CS_TOTALPAGE / (S_ImpV * S_ImpH)).ToString

                        'カウントは最大のページカウントより低い時、ページDOWNボタン使用可
                        If S_PAGECOUNT < Math.Ceiling(CS_TOTALPAGE / (S_ImpV * S_ImpH)) Then
                            .Items("PageDown").Enabled = True
                        Else
                            .Items("PageDown").Enabled = False
                        End If

                    Else
                        ' The total here is pages per slip × print rows ÷ layouts per sheet,
                        ' rounded up. An empty page box makes Integer.Parse throw into the catch
                        ' below, so the counter is left unchanged.
                        .Items("textPage").Text = S_PAGECOUNT.ToString() & "/" & Math.Ceiling((Integer.Parse(textPages.Text) * PD_DATATABLE_PRINT.Rows.Count) / (S_ImpV * S_ImpH))

                        'カウントはトータルページより低い時、ページDOWNボタン使用可
                        If S_PAGECOUNT < Math.Ceiling(Integer.Parse(textPages.Text) * PD_DATATABLE_PRINT.Rows.Count / (S_ImpV * S_ImpH)) Then
                            .Items("PageDown").Enabled = True
                        Else
                            .Items("PageDown").Enabled = False
                        End If

                    End If

                    'カウントが１の時、ページUPボタン使用不可
                    If S_PAGECOUNT = 1 Then
                        ' PageUp is disabled only on the first page, and PageDown only once the
                        ' counter reaches the computed total.
                        .Items("PageUp").Enabled = False
                    Else
                        .Items("PageUp").Enabled = True
                    End If
                End With
            Catch ex As Exception
                Console.WriteLine(Err())
            End Try
        End If

        'プリンター設定読み込み
        S_LOADPRINTERSETTING(S_FORMNO, S_SETTINGNO)


        '印刷ファイルの準備
        Try

            'イメージレイアウト読み込み
            S_LAYOUTTABLE = New DataTable
            ' The layout table name comes from the form number padded to five digits. Example:
            ' form 12 reads PPImg00012. Rows are ordered by Z order descending, then section, top
            ' and left.
            PD_SQLWORK = "Select * From PPImg" & S_FORMNO.ToString("00000") & " Order By ImgZOrder" & " Desc,ImgSect,ImgTop,ImgLeft"
            PDADAPTER_DATA = New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
            PDADAPTER_DATA.Fill(S_LAYOUTTABLE)

            'ダミー印字行からダミー印字内容を読み出し
            Dim w_strCODE As String = Nothing
            Dim dtData As DataTable
            dtData = S_LAYOUTTABLE
            ' Each column index is recorded before its column is added, so it equals the previous
            ' column count. Example: with 10 layout columns, DummySet is index 10 and DummyCount
            ' is index 11.
            PD_IMAGEDATA_DUMMYSET = dtData.Columns.Count
            dtData.Columns.Add("DummySet", Type.GetType("System.Int32"))
            PD_IMAGEDATA_DUMMYCOUNT = dtData.Columns.Count
            dtData.Columns.Add("DummyCount", Type.GetType("System.Int32"))
            For i As Integer = 0 To S_LAYOUTTABLE.Rows.Count - 1
                w_strCODE = dtData.Rows(i)("ImgSiki").ToString
                ' Rows with no ImgSiki value get zeros in both new columns, so neither column is
                ' left null for later reads.
                If Nothing = w_strCODE Then
                    dtData.Rows(i)("DummySet") = 0
                    dtData.Rows(i)("DummyCount") = 0
                    Continue For
                End If
                If w_strCODE.Contains("ダミー印刷") Then
                    ' PadRight(4) ensures Substring(1, 3) has three characters to take from a
                    ' short code. Characters 1 to 3 are parsed as the dummy set number, and a
                    ' non-numeric result throws to the layout-error catch.
                    dtData.Rows(i)("DummySet") = Integer.Parse(w_strCODE.PadRight(4).Substring(1, 3))
                    dtData.Rows(i)("DummyCount") = 0
                Else
                    dtData.Rows(i)("DummySet") = 0
                    dtData.Rows(i)("DummyCount") = 0
                End If
            Next

            ' When the form has no shipper input, the shipper table is filled from DMData rows
            ' whose D_No is null.
            If S_NNSPRINT = False Then
                'ダミー荷主情報の取得
                PD_SQLWORK = "Select * From DMData Where D_No Is Null"
                PD_DATATABLE_NINUSHI = New DataTable
                PDADAPTER_DATA = New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
                PDADAPTER_DATA.Fill(PD_DATATABLE_NINUSHI)
            End If

            'インデックスが設定されていないと、S_SETINDEXを初期位置へ
            If S_ARRYID Is Nothing Then
                ' S_SETINDEX is moved to S_IDXSTART only when no index array exists yet.
                S_SETINDEX = S_IDXSTART
            End If

            '印刷文書の展開
            'ドットプリンタへの出力処理
            If S_DOTCHK = True Then
                Try

                    Dim temp_BMPDOT As Bitmap = Nothing
                    Dim temp_TGRPDOT As Graphics = Nothing
                    ' The bitmap takes its dot-printer size and the printer's DPI, so S_PRINTPAGE
                    ' draws at the printer's resolution.
                    temp_BMPDOT = New Bitmap(S_DOTBITWIDTH, S_DOTBITHIGHT)

                    '解像度の設定
                    temp_BMPDOT.SetResolution(S_PRNDPIX, S_PRNDPIY)
                    temp_TGRPDOT = System.Drawing.Graphics.FromImage(temp_BMPDOT)

                    '2022/10/03 白紙印刷対応
                    temp_TGRPDOT.FillRectangle(Brushes.White, 0, 0, temp_TGRPDOT.VisibleClipBounds.Width, temp_TGRPDOT.VisibleClipBounds.Height)

                    ' The white fill before drawing makes unprinted areas white instead of the
                    ' bitmap's default transparent pixels.
                    S_PRINTPAGE(temp_TGRPDOT)

                    '複製する
                    PD_BMPDOT = CType(temp_BMPDOT.Clone, Bitmap)

                    temp_TGRPDOT.Dispose()
                    temp_TGRPDOT = Nothing
                    temp_BMPDOT.Dispose()
                    temp_BMPDOT = Nothing

                Catch ex As Exception
                    MsgBox("S_PRINTPAGE:TGRP.FillRectangle" & Err.Description)
                End Try
                ' The dot-printer path stores its result in PD_BMPDOT and returns. No print or
                ' preview is started and no PrintPage handler is attached.
                Exit Sub
            Else
                '通常印刷
                Select Case PD_SYORI.sMenuRet
                    'マニフェスト印刷
                    Case "MS0101"
                        ' For MS0101 only the single-slip handlers are used, with printing or
                        ' preview chosen by bolSyori.
                        If bolSyori = True Then
                            '印刷オブジェクトに帳票印刷命令を追加
                            AddHandler S_PRINTDOC.PrintPage, AddressOf S_SINGLE_PRINTPRINT
                        Else
                            '印刷オブジェクトに帳票描画命令を追加
                            AddHandler S_PRINTDOC.PrintPage, AddressOf S_SINGLE_PRINTPREVIEW
                        End If

                    ' For these menus, printing in "All" mode uses the all-slips handler; preview
                    ' always uses the single-slip preview handler. Any other menu code attaches no
                    ' handler.
                    Case "MS0201", "MS0301", "MS0401", "MS0601"
                        If bolSyori = True Then
                            '印刷オブジェクトに帳票印刷命令を追加
                            If customSyori = "All" Then
                                AddHandler S_PRINTDOC.PrintPage, AddressOf S_ALL_PRINTPRINT
                            Else
                                AddHandler S_PRINTDOC.PrintPage, AddressOf S_SINGLE_PRINTPRINT
                            End If
                        Else
                            '印刷オブジェクトに帳票描画命令を追加
                            AddHandler S_PRINTDOC.PrintPage, AddressOf S_SINGLE_PRINTPREVIEW
                        End If
                End Select
            End If

        Catch ex As Exception
            ' After a layout error, the print/preview block below is skipped, since this new
            ' PrintDocument may then have no PrintPage handler attached.
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML,
                "DspMessage", "DrPrintMenu", "Form", "MsgBox" + PF_XMLSTRING_INDEX("ErrLayoutSet"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            Exit Sub
        End Try


        Try

            '描画エリアサイズ
            Dim w_intScrollV As Integer = SystemInformation.VerticalScrollBarWidth
            Dim w_intScrollH As Integer = SystemInformation.HorizontalScrollBarHeight

            '描画ベース倍率
            Dim w_dblZoom As Single = 0.0F

            '印刷・プレビュー切り替え
            Select Case bolSyori
                    '印刷
                Case bolTRUE
                    '印刷調整
                    If "AUTORUN" = PD_AUTORUN_SETTING.sAutoRun Then
                        ' In auto-run mode, StandardPrintController sends the job without
                        ' WinForms' printing-status dialog.
                        S_PRINTDOC.PrintController = New System.Drawing.Printing.StandardPrintController()
                    End If

                    '印刷文書の転送　この命令は.NETのPrintDocumentクラスの命令
                    S_PRINTDOC.Print()

                    'プレビュー
                Case Else

                    '帳票プレビューのテストカウンター
                    S_CNT += 1

                    'プレビュー処理
                    With PD_SYSTEM_SETTING
                        ' sPreviewMenu 1 shows no preview, 2 draws into a bitmap in the picture
                        ' box, and any other value uses the print preview control.
                        Select Case .sPreviewMenu
                            Case 1
                            Case 2
                                'ピクチャーボックスへ画像プレビュー
                                Dim w_bmpOld As Image = S_BMP
                                ' Both dimensions are divided by PD_PIXELSMM_X, so the bitmap uses
                                ' one scale on both axes.
                                S_BMP = New Bitmap(CInt(S_PAPERSIZE_WIDTH / PD_PIXELSMM_X), CInt(S_PAPERSIZE_HEIGHT / PD_PIXELSMM_X))
                                S_FILECHECK = True
                                Dim w_grpPicture As Graphics = Graphics.FromImage(S_BMP)
                                S_PRINTPAGE(w_grpPicture)
                                w_grpPicture.Dispose()

                                '表示倍率の算出
                                If panelPicture.ClientSize.Width - (S_PRERIGHT - S_PRELEFT) < panelPicture.ClientSize.Height - (S_PREBOTTOM - S_PRETOP) Then
                                    ' The zoom is set by the axis with less spare room. Example: a
                                    ' 600×800 panel with a 500×500 preview area leaves 100
                                    ' horizontally and 300 vertically, so the width is used: (600
                                    ' − scroll-bar width) ÷ 500.
                                    w_dblZoom = (panelPicture.ClientSize.Width - w_intScrollV) / (S_PRERIGHT - S_PRELEFT)
                                Else
                                    w_dblZoom = (panelPicture.ClientSize.Height - w_intScrollH) / (S_PREBOTTOM - S_PRETOP)
                                End If

                                ' The image is scaled by the same factor on both axes, which keeps
                                ' the paper's proportions.
                                picturePrint.Image = FixedAspectRatioResizing(CInt(S_BMP.Width * w_dblZoom), CInt(S_BMP.Height * w_dblZoom))
                                ' The earlier bitmap is released only if it is not the image now
                                ' displayed, so the picture box never holds a disposed image.
                                If w_bmpOld IsNot Nothing AndAlso w_bmpOld IsNot picturePrint.Image Then w_bmpOld.Dispose()

                                ' S_FILECHECK was set True before drawing, so this message appears
                                ' only when S_PRINTPAGE reset it while no print was under way.
                                If S_PRINTCHECK = False Then
                                    If S_FILECHECK = False Then
                                        PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "MsgBox" + PF_XMLSTRING_INDEX("NotImageFile"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                                    End If
                                End If
                            Case Else
                                'プレビュー描画オブジェクトにPrintDocumentオブジェクトを転送
                                prtPreview.Document = S_PRINTDOC
                                '画面を更新
                                prtPreview.InvalidatePreview()
                        End Select
                    End With

            End Select

        Catch ex As System.ComponentModel.Win32Exception
            ' Every other Win32 error raised while printing or previewing shows the printing-error
            ' message; other exceptions show the layout-error message.
            If 63 = ex.NativeErrorCode Then
                '印刷のキャンセルボタンが押されて時　印刷をキャンセル
            Else
                PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML,
                    "DspMessage", "DrPrintMenu", "Form", "MsgBox" + PF_XMLSTRING_INDEX("ErrPrinting"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            End If

        Catch ex As Exception
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML,
                "DspMessage", "DrPrintMenu", "Form", "MsgBox" + PF_XMLSTRING_INDEX("ErrLayoutSet"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
        End Try

    End Sub

#End Region


End Class
