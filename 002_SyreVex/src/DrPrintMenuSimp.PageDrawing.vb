' Draws the pages of a print and preview dialog and handles the dialog's controls.
' S_SINGLE_PRINTPRINT and S_ALL_PRINTPRINT are PrintPage handlers that raise S_PAGENO, call
' S_PRINTPAGE for one sheet, and set HasMorePages from the counters they share with it:
' S_PRINTPAGES, S_SETINDEX, S_IDXSTART, S_IDXEND and S_ARRYID. S_PRINTPAGE fills S_ImpV×S_ImpH
' slots per sheet with the layout items of the current data row, and moves to the next row when
' that row's copies run out. It also records a bounding box of the drawn items, which sets the
' preview zoom. The remaining handlers zoom the preview around a click, reload a printer setting,
' and re-prepare the preview when the copy count, form number or NNS code changes.
Partial Public Class DrPrintMenuSimp
    Inherits System.Windows.Forms.Form

#Region " 内部処理 "

    ''' <summary>シングルプリントページセット</summary>
    Private Sub S_SINGLE_PRINTPRINT(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)

        Dim MENU_MSG As basXML.PD_XML_MSGBOX_TYPE

        ' Cleared before drawing, so the check after the Try sees only text added while this page
        ' is drawn.
        PD_FONTNOTHING = ""
        Try
            ' Raised before drawing, because S_PRINTPAGE passes S_PAGENO on to PF_PRINTDATAGET.
            Me.S_PAGENO += 1

            S_PRINTPAGE(e.Graphics)

            ' S_PRINTPAGE lowers S_PRINTPAGES once per slot and refills it when it moves to the
            ' next record. Unless checkPageSet is on, it falls to 0 only after S_SETINDEX or
            ' S_IDXSTART has reached S_IDXEND.
            If 0 < Me.S_PRINTPAGES Then
                e.HasMorePages = True
            Else
                e.HasMorePages = False
            End If
        Catch ex As Exception
            ' HasMorePages defaults to False in PrintPageEventArgs, so an exception thrown before
            ' it is set ends the print job after this message.
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "DrPrintMenu", "Form", "MsgBox" & PF_XMLSTRING_INDEX("ErrSinglePrint"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
        End Try

        ' The missing-font message appears only for preview menu mode 1, once per drawn page that
        ' left text in PD_FONTNOTHING.
        If PD_SYSTEM_SETTING.sPreviewMenu = 1 Then
            If PD_FONTNOTHING <> "" Then
                MENU_MSG = PF_GETXMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Name, "Form", "MsgBox" & PF_XMLSTRING_INDEX("FontNothing"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                MsgBox(MENU_MSG.sMSGTEXT & vbCrLf & PD_FONTNOTHING, MENU_MSG.sMSGSTYLE, MENU_MSG.sMSGTITLE)
            End If
        End If
    End Sub

    ''' <summary>オールプリントページセット</summary>
    Private Sub S_ALL_PRINTPRINT(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)

        Dim MENU_MSG As basXML.PD_XML_MSGBOX_TYPE

        PD_FONTNOTHING = ""

        Try
            Me.S_PAGENO += 1

            S_PRINTPAGE(e.Graphics)

            ' Same rule as the single handler, but a zero count here gets one more chance to
            ' advance to the next record before the job ends.
            If 0 < Me.S_PRINTPAGES Then
                e.HasMorePages = True
            Else

                ' With no S_ARRYID, records form the contiguous range S_SETINDEX..S_IDXEND.
                ' Otherwise S_ARRYID lists row indexes and S_IDXSTART is the position in that
                ' list.
                If (S_ARRYID Is Nothing) Then
                    If (S_SETINDEX >= S_IDXEND) Then
                        e.HasMorePages = False
                    Else
                        S_SETINDEX += 1
                        ' A copy count typed in textPages takes precedence over any per-row
                        ' page-count column.
                        If Nothing <> textPages.Text Then
                            S_PRINTPAGES = Integer.Parse(textPages.Text)
                        Else
                            ' 合計ページ数取得
                            If Nothing <> PD_SYSTEM_SETTING.sPrintPagesField Then
                                ' A blank page-count cell counts as one page.
                                If Nothing = PD_DATATABLE_PRINT.Rows(S_SETINDEX).Item(PD_SYSTEM_SETTING.sPrintPagesField).ToString Then
                                    S_PRINTPAGES = 1
                                Else
                                    ' DirectCast succeeds only if the cell holds a boxed Integer;
                                    ' any other numeric type throws and is reported by the Catch.
                                    S_PRINTPAGES = DirectCast(PD_DATATABLE_PRINT.Rows(S_SETINDEX).Item(PD_SYSTEM_SETTING.sPrintPagesField), Integer)
                                End If
                            Else
                                S_PRINTPAGES = 1
                            End If
                        End If
                        e.HasMorePages = True
                    End If
                Else
                    ' Example: S_ARRYID = {4, 7, 9}, S_IDXSTART = 0 and S_IDXEND = 2 print rows 4,
                    ' 7 and 9, then stop once S_IDXSTART reaches 2.
                    If (S_IDXSTART >= S_IDXEND) Then
                        e.HasMorePages = False
                    Else
                        S_IDXSTART += 1
                        S_SETINDEX = S_ARRYID(S_IDXSTART)

                        If Nothing <> textPages.Text Then
                            S_PRINTPAGES = Integer.Parse(textPages.Text)
                        Else
                            ' 合計ページ数取得
                            If Nothing <> PD_SYSTEM_SETTING.sPrintPagesField Then
                                If Nothing = PD_DATATABLE_PRINT.Rows(S_SETINDEX).Item(PD_SYSTEM_SETTING.sPrintPagesField).ToString Then
                                    S_PRINTPAGES = 1
                                Else
                                    S_PRINTPAGES = DirectCast(PD_DATATABLE_PRINT.Rows(S_SETINDEX).Item(PD_SYSTEM_SETTING.sPrintPagesField), Integer)
                                End If
                            Else
                                S_PRINTPAGES = 1
                            End If
                        End If

                        e.HasMorePages = True
                    End If
                End If
            End If
        Catch ex As Exception
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "DrPrintMenu", "Form", "MsgBox" & PF_XMLSTRING_INDEX("ErrAllPrint"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
        End Try

        If PD_SYSTEM_SETTING.sPreviewMenu = 1 Then
            If PD_FONTNOTHING <> "" Then
                MENU_MSG = PF_GETXMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Name, "Form", "MsgBox" & PF_XMLSTRING_INDEX("FontNothing"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                MsgBox(MENU_MSG.sMSGTEXT & vbCrLf & PD_FONTNOTHING, MENU_MSG.sMSGSTYLE, MENU_MSG.sMSGTITLE)

            End If
        End If

    End Sub

    ''' <summary>印刷ページ設定</summary>
    Private Sub S_PRINTPAGE(ByRef grpwrk As Graphics)

        Dim sIMGKAI As String = vbNullString                                            '改行
        Dim intROW As Integer = 0                                                       ' 行
        ' The X variables hold vertical offsets and the Y variables horizontal ones, both in
        ' millimetres from the top and left margins. The _WK pair moves from slot to slot, while
        ' the _RET pair keeps the starting margins for frame drawing.
        Dim sngOPERATIONX_WK As Single = Me.S_PAPERMARGIN_TOP                           '印刷位置移動用(縦) 
        Dim sngOPERATIONY_WK As Single = Me.S_PAPERMARGIN_LEFT                          '印刷位置移動用(横) 
        Dim sngOPERATIONX_RET As Single = Me.S_PAPERMARGIN_TOP                          '印刷位置移動用(縦) 
        Dim sngOPERATIONY_RET As Single = Me.S_PAPERMARGIN_LEFT                         '印刷位置移動用(横) 
        Dim intDATANO As Integer = 0                                                    'データNO 
        Dim intPRNLINE As Integer = 0                                                   '表示行
        Dim sREVAL As String = ""                                                       '再演算用
        Dim sngINX As Single = 0.0                                                      '位置タテ移動量  
        Dim sngINY As Single = 0.0                                                      '位置ヨコ移動量  
        Dim sngOUTX As Single = 0.0                                                     '項目幅（横）    
        Dim sngOUTY As Single = 0.0                                                     '項目高さ（縦）
        Dim layoutRow As DataRow = Nothing

        ' Bounding box sentinels: the minimums start at 999 and the maximums at 0, and items in
        ' the first slot widen them.
        Me.S_PRETOP = 999.0
        Me.S_PREBOTTOM = 0.0
        Me.S_PRELEFT = 999.0
        Me.S_PRERIGHT = 0.0

        ' On a real printer, the hardware margin is subtracted because the device drawing origin
        ' sits at the printable area. The result is clamped at 0. Example: top margin 5 and hard
        ' margin 4.2 give 0.8, while a hard margin of 6 gives 0.
        If Me.S_PRINTCHECK = True Then
            '印刷
            If (0.0 > (sngOPERATIONX_WK - Me.S_HARDMARGINY)) Then
                sngOPERATIONX_WK = 0.0
            Else
                sngOPERATIONX_WK = sngOPERATIONX_WK - Me.S_HARDMARGINY
            End If

            If (0.0 > (sngOPERATIONY_WK - Me.S_HARDMARGINX)) Then
                sngOPERATIONY_WK = 0.0
            Else
                sngOPERATIONY_WK = sngOPERATIONY_WK - Me.S_HARDMARGINX
            End If
        End If

        ' All positions and sizes below are interpreted as millimetres.
        grpwrk.PageUnit = GraphicsUnit.Millimeter

        '改行(縦) 改段(横)
        Dim sngOUTPUT As Integer = (Me.S_ImpV * Me.S_ImpH)
        Dim intOUTCNT As Integer

        ' One pass per imposition slot. Example: S_ImpV = 2 and S_ImpH = 3 give six slots per
        ' sheet, and the record can change between slots.
        For intOUTCNT = 1 To sngOUTPUT

            Try
                ' The row is re-read for every slot because the end of the previous slot may have
                ' advanced S_SETINDEX.
                PD_DATAROW_PRINT = PD_DATATABLE_PRINT.Rows(Me.S_SETINDEX)               ' 印刷実行データ行設定

                ' S_CHKINDEX remembers the row whose NNS and line data were last loaded, so those
                ' lookups run once per record, not once per slot. Setting it to -1 forces a
                ' reload.
                If Me.S_CHKINDEX <> Me.S_SETINDEX Then
                    Me.S_CHKINDEX = Me.S_SETINDEX
                    'NNS取得処理
                    If Me.S_NNSPRINT = True Then
                        PS_PRINTNNSGET(Me.S_NNSCODE)
                    End If
                    'ライン印刷チェック
                    If PD_SYSTEM_SETTING.sLinesCheck = True Then
                        PS_PRINTLINEGET()
                    End If
                End If
            Catch ex As Exception
                MsgBox("S_PRINTPAGE_DATAROWGET" & Err.Description)
            End Try

            sIMGKAI = ""
            ' Each layout row describes one printable item; all of them are drawn again for every
            ' slot.
            For intROW = 0 To Me.S_LAYOUTTABLE.Rows.Count - 1

                '行数取得
                layoutRow = Me.S_LAYOUTTABLE.Rows(intROW)
                ' Reset per item so a blank column yields 0 instead of the previous item's value.
                sngINY = 0.0
                sngINX = 0.0
                sngOUTY = 0.0
                sngOUTX = 0.0
                intDATANO = 0
                intPRNLINE = 0
                'ヘッダー(FixedSection=1)は、1個目だけ、通常セクションはその都度印刷
                If intOUTCNT <> 1 Then
                    If layoutRow.Item(PD_IMAGEDATA_SECTION).ToString = "1" Then
                        Continue For
                    End If
                End If
                '２．印刷データテーブルよりデータを取得
                Try
                    'データNO
                    If layoutRow.Item(PD_IMAGEDATA_DATANO).ToString <> "" Then
                        ' DirectCast requires the DataNo cell to hold a boxed Integer.
                        intDATANO = DirectCast(layoutRow.Item(PD_IMAGEDATA_DATANO), Integer)
                    End If
                    '行
                    If layoutRow.Item(PD_IMAGEDATA_LINENO).ToString <> "" Then
                        ' LineNo may be stored as Integer or Single. The fallback converts a
                        ' Single with CInt, which rounds halves to even, so 2.5 becomes 2.
                        Try
                            intPRNLINE = DirectCast(layoutRow.Item(PD_IMAGEDATA_LINENO), Integer)
                        Catch ex As Exception
                            intPRNLINE = CInt(DirectCast(layoutRow.Item(PD_IMAGEDATA_LINENO), Single))
                        End Try
                    End If
                    '印刷文字を取得
                    sREVAL = Nothing

                    ' sREVAL was set to Nothing just before, so if PF_PRINTDATAGET throws, the
                    ' item has no text and the checks below skip it.
                    sREVAL = PF_PRINTDATAGET(layoutRow,
                                             intDATANO,
                                             intPRNLINE,       '単キーソースＩ行（元帳用）
                                             Me.S_PRNRENBAN,                 '印刷開始連番
                                             Me.S_PRNRENSTR,
                                             Me.S_PRINTCHECK,                  '印刷区分
                                             0,                  '単キーソース一項目
                                             Nothing,
                                             Nothing,
                                             Me.S_PAGENO,
                                             0,
                                             intROW,
                                             Me.S_LAYOUTTABLE,
                                             Me.S_FILECHECK,                   '単キー判断区分
                                             Me.S_ImpV * Me.S_ImpH,         '掛け算の回数(演算)
                                             Me.S_PAGES)                    '掛け算の回数(ループ数)

                Catch ex As Exception
                    MsgBox("S_PRINTPAGE_STRINGGET:" & Err.Description)
                End Try

                '３．印刷項目計算＆TRUE/FALSE
                Try
                    ' In VB, comparing a String with Nothing is also True for "". An item with no
                    ' formula and empty text is therefore skipped.
                    If layoutRow.Item(PD_IMAGEDATA_SIKI).ToString = "" Then
                        If sREVAL = Nothing Then
                            Continue For
                        End If
                    Else
                        ' Only types 1, 2, 3, 5, 8 and 21–29 go through PF_PRINTCALCU; other types
                        ' keep their text as fetched. Continue For jumps to the next layout item.
                        Select Case DirectCast(layoutRow.Item("ImgType"), Integer)
                            Case 1, 2, 3, 5, 8, 21 To 29
                                sREVAL = PF_PRINTCALCU(sREVAL,
                                                                  DirectCast(layoutRow.Item(PD_IMAGEDATA_SIKI), String),
                                                                  layoutRow.Item("ImgType").ToString,
                                                                  Me.S_NUMBERLING,
                                                                  0,
                                                                  intPRNLINE,
                                                                  0)

                                '演算エラーの時は式をセットする 090219
                                If "Torbenor-CalcuErr" = sREVAL Then
                                    ' The item then prints its formula text in place of the
                                    ' result.
                                    sREVAL = DirectCast(layoutRow.Item(PD_IMAGEDATA_SIKI), String)
                                End If

                                If sREVAL = Nothing Then
                                    Continue For
                                End If
                            Case Else
                                If sREVAL = Nothing Then
                                    Continue For
                                End If
                        End Select
                    End If

                Catch ex As Exception
                    MsgBox("S_PRINTPAGE_SALCU:" & Err.Description)
                End Try
                '位置は先にセット
                '１．項目位置の取得
                Try
                    '印刷項目位置 
                    If layoutRow.Item(PD_IMAGEDATA_LEFT).ToString <> "" Then
                        ' LEFT feeds the horizontal offset sngINY, and TOP feeds the vertical
                        ' offset sngINX, matching the swapped X/Y naming.
                        sngINY = DirectCast(layoutRow.Item(PD_IMAGEDATA_LEFT), Single)
                    End If
                    '
                    If layoutRow.Item(PD_IMAGEDATA_TOP).ToString <> "" Then
                        sngINX = DirectCast(layoutRow.Item(PD_IMAGEDATA_TOP), Single)
                    End If
                    '印刷項目大きさ（高さ）
                    If layoutRow.Item(PD_IMAGEDATA_HEIGHT).ToString <> "" Then
                        sngOUTY = DirectCast(layoutRow.Item(PD_IMAGEDATA_HEIGHT), Single)
                    End If
                    '印刷項目大きさ（幅）
                    If layoutRow.Item(PD_IMAGEDATA_WIDTH).ToString <> "" Then
                        sngOUTX = DirectCast(layoutRow.Item(PD_IMAGEDATA_WIDTH), Single)
                    End If

                    ' The bounding box uses only the first slot's items. Example: a vertical start
                    ' of 0.8, an item top of 10 and a height of 5 make 15.8 a bottom candidate.
                    If intOUTCNT = 1 Then
                        If Me.S_PRETOP > (sngOPERATIONX_WK + sngINX) Then Me.S_PRETOP = (sngOPERATIONX_WK + sngINX)
                        If Me.S_PRELEFT > (sngOPERATIONY_WK + sngINY) Then Me.S_PRELEFT = (sngOPERATIONY_WK + sngINY)
                        If Me.S_PREBOTTOM < (sngOPERATIONX_WK + sngINX + sngOUTY) Then Me.S_PREBOTTOM = (sngOPERATIONX_WK + sngINX + sngOUTY)
                        If Me.S_PRERIGHT < (sngOPERATIONY_WK + sngINY + sngOUTX) Then Me.S_PRERIGHT = (sngOPERATIONY_WK + sngINY + sngOUTX)
                    End If
                Catch ex As Exception
                    MsgBox("S_PRINTPAGE_POSITION:" & Err.Description)
                End Try

                '４．印刷項目タイプの取得
                Dim intIMGTYPE As Integer = DirectCast(layoutRow.Item(PD_IMAGEDATA_TYPE), Integer)
                ' Dispatch on item type. Every call receives the horizontal position first, then
                ' the vertical one, each being the slot offset plus the item offset.
                Try
                    Select Case intIMGTYPE
                        '描画グラフィック(6・7)
                        Case 6, 7
                            PS_PRINTGRAPHIC(grpwrk,
                                            layoutRow,
                                            sREVAL,
                                            sngOPERATIONY_WK + sngINY,
                                            sngOPERATIONX_WK + sngINX,
                                            sngOUTX,
                                            sngOUTY,
                                            Nothing,
                                            Me.S_DOTCHK)
                        '枠(11・12)
                        Case 11, 12
                            '印刷時は枠(12)を印刷しない
                            If Me.S_PRINTCHECK = True Then
                                ' Type 12 frames appear only in the preview and are skipped on
                                ' paper.
                                If 12 = intIMGTYPE Then
                                    Continue For
                                End If
                            End If

                            ' Frames get the starting margins (_RET), not the moving slot origin,
                            ' as their extra offsets.
                            PS_PRINTIMAGE(grpwrk,
                                      layoutRow,
                                      sREVAL,
                                      sngOPERATIONY_WK + sngINY,
                                      sngOPERATIONX_WK + sngINX,
                                      Me.S_PRINTCHECK,
                                      Nothing,
                                      sngOPERATIONY_RET,
                                      sngOPERATIONX_RET,
                                      Me.S_DOTCHK,
                                      True,
                                      True)
                        Case Else
                            'プレビューチェック 
                            If Me.S_PRINTCHECK = True Then
                                ' Transparent items are left off paper but still shown in the
                                ' preview. DirectCast requires a boxed Boolean.
                                If DirectCast(layoutRow.Item(PD_IMAGEDATA_TRANSPARENT), Boolean) = True Then
                                    '透過の時、印刷しない
                                    Continue For
                                End If
                            End If
                            ' Centre and middle alignments go through PS_PRINTIMAGE with zero
                            ' extra offsets. Any other alignment draws a barcode when BARTYPE is
                            ' non-zero, and a text string otherwise. Both columns must hold boxed
                            ' Bytes.
                            Select Case DirectCast(layoutRow.Item(PD_IMAGEDATA_ALIGN), Byte)
                                Case IMAGEALIGN_TYPE.IMAGE_CENTER, IMAGEALIGN_TYPE.IMAGE_CENTER_MIDDLE, IMAGEALIGN_TYPE.IMAGE_MIDDLE
                                    PS_PRINTIMAGE(grpwrk,
                                   layoutRow,
                                   sREVAL,
                                   sngOPERATIONY_WK + sngINY,
                                   sngOPERATIONX_WK + sngINX,
                                   Me.S_PRINTCHECK,
                                   Nothing,
                                   0.0,
                                   0.0,
                                   Me.S_DOTCHK,
                                   True,
                                   True)

                                Case Else
                                    If DirectCast(layoutRow.Item(PD_IMAGEDATA_BARTYPE), Byte) <> 0 Then

                                        'バーコードの印刷

                                        BarcodeApi.PS_PRINTBARCODE(grpwrk,
                                                   layoutRow,
                                                   sREVAL,
                                                   sngOPERATIONY_WK + sngINY,
                                                   sngOPERATIONX_WK + sngINX,
                                                   sngOUTX, sngOUTY,
                                                    Me.S_PRNDPIX, Me.S_PRNDPIY,
                                            Nothing,
                                                    Me.S_DOTCHK, 0, 0, True, True)

                                    Else
                                        'テキストボックスの印刷
                                        PS_PRINTSTRING(grpwrk,
                                                       layoutRow,
                                                       sREVAL,
                                                       sngOPERATIONY_WK + sngINY,
                                                       sngOPERATIONX_WK + sngINX,
                                                       sngOUTX, sngOUTY,
                                                       0,
                                                       Nothing,
                                                       Me.S_DOTCHK,
                                                       Me.S_HARDMARGINX,
                                                       Me.S_HARDMARGINY,
                                                       False,
                                                       Me.S_PRINTCHECK,
                                                       intDATANO,
                                                       intPRNLINE)
                                    End If

                            End Select
                    End Select
                Catch ex As Exception
                    MsgBox("S_PRINTPAGE_DROWS:" & Err.Description)
                End Try
                ' Graphicsを復元
                grpwrk.ResetTransform()
            Next
            'X方向連続
            If Me.S_ImpC = 0 Then
                ' S_ImpC = 0 fills rows. The origin steps right by S_SpsH until S_ImpH slots are
                ' used, then returns to the left margin and steps down by S_SpsV. Example with
                ' S_ImpH = 3: slots 1 and 2 step right, and slot 3 (3 Mod 3 = 0) wraps.
                If intOUTCNT Mod Me.S_ImpH <> 0 Then
                    'X方向
                    sngOPERATIONY_WK += Me.S_SpsH
                Else
                    If Me.S_PRINTCHECK = True Then
                        ' Returns to the left margin with the same hard-margin clamp applied at
                        ' the start, so every row begins where the first did.
                        sngOPERATIONY_WK = Math.Max(0.0F, Me.S_PAPERMARGIN_LEFT - Me.S_HARDMARGINX)
                    Else
                        sngOPERATIONY_WK = Me.S_PAPERMARGIN_LEFT
                    End If
                    sngOPERATIONX_WK += Me.S_SpsV
                End If
                'Y方向連続 
            Else
                ' Column filling: the origin steps down by S_SpsV until S_ImpV slots are used,
                ' then returns to the top and moves right by S_SpsH. Example with S_ImpV = 2: odd
                ' slots step down, even slots wrap.
                If (intOUTCNT Mod Me.S_ImpV) <> 0 Then
                    'Y方向
                    sngOPERATIONX_WK += Me.S_SpsV
                Else
                    If Me.S_PRINTCHECK = True Then
                        sngOPERATIONX_WK = Math.Max(0.0F, Me.S_PAPERMARGIN_TOP - Me.S_HARDMARGINY)
                    Else
                        sngOPERATIONX_WK = Me.S_PAPERMARGIN_TOP
                    End If
                    sngOPERATIONY_WK = sngOPERATIONY_WK + Me.S_SpsH
                End If
            End If
            ' S_NUMBERLING counts slots across pages and is passed to PF_PRINTCALCU.
            Me.S_NUMBERLING += 1
            ' The serial number advances by S_PRNSTEP per slot only when both the serial number
            ' and the step are non-zero.
            If Me.S_PRNRENBAN <> 0 Then
                If Me.S_PRNSTEP <> 0 Then
                    Me.S_PRNRENBAN = Me.S_PRNRENBAN + Me.S_PRNSTEP
                End If
            End If
            ' Copies are counted per slot, not per sheet. Example: with 3 copies on a 2×2 sheet,
            ' record A fills slots 1–3 and record B starts in slot 4.
            Me.S_PRINTPAGES -= 1
            If Me.S_PRINTPAGES < 1 Then
                ' With checkPageSet on, PF_PRINTPAGEGET decides the next count and record.
                If Me.checkPageSet.Checked = True Then
                    Me.S_PRINTPAGES = PF_PRINTPAGEGET(Me.S_ARRYID, Me.S_SETINDEX, Me.S_IDXSTART, Me.S_IDXEND, Me.textPages.Text)
                Else
                    If (Me.S_ARRYID Is Nothing) Then
                        If (Me.S_SETINDEX >= S_IDXEND) Then
                            Me.S_PRINTPAGES = 0                                     ' 次ページなし
                        Else
                            Me.S_SETINDEX += 1
                            ' Here an empty copy count means one page per record; unlike
                            ' S_ALL_PRINTPRINT, this path does not read sPrintPagesField.
                            Me.S_PRINTPAGES = If(Nothing = Me.textPages.Text, 1, CInt(Me.textPages.Text))
                        End If
                    Else
                        If (Me.S_IDXSTART >= S_IDXEND) Then
                            Me.S_PRINTPAGES = 0                                     ' 次ページなし
                        Else
                            Me.S_IDXSTART += 1
                            Me.S_SETINDEX = S_ARRYID(Me.S_IDXSTART)
                            Me.S_PRINTPAGES = If(Nothing = Me.textPages.Text, 1, CInt(Me.textPages.Text))
                        End If
                    End If
                End If

                ' 印刷ページがなくなった時
                If 0 = Me.S_PRINTPAGES Then
                    ' With no records left, the remaining slots stay blank. Both page handlers
                    ' then see 0 and end the job.
                    Exit For
                End If
            End If
        Next
        '１１．印刷座標範囲チェック------------------------------------------------------------------------ 091027

        'ページ外印刷チェック
        Me.S_PRETOP = Me.S_PRETOP / PD_PIXELSMM_Y
        ' The bounding box is divided by the PD_PIXELSMM factors so it can be compared with the
        ' preview client size below.
        Me.S_PRELEFT = Me.S_PRELEFT / PD_PIXELSMM_X
        Me.S_PREBOTTOM = Me.S_PREBOTTOM / PD_PIXELSMM_Y
        Me.S_PRERIGHT = Me.S_PRERIGHT / PD_PIXELSMM_X
        ' The zoom fitting below applies only to the preview.
        If Me.S_PRINTCHECK = True Then
            Exit Sub
        End If
        '縦のスクロールバーの幅
        Dim sngSBWIDTH As Integer = SystemInformation.VerticalScrollBarWidth
        Dim sngSBHEIGHT As Integer = SystemInformation.HorizontalScrollBarHeight

        Dim Zoom As Double = 0.0
        ' Fitting runs only in preview menu mode 0. Size 1 uses AutoZoom, size 2 uses 100%, and
        ' any other value fits the bounding box.
        Select Case PD_SYSTEM_SETTING.sPreviewMenu
            Case 0
                Select Case PD_SYSTEM_SETTING.sPreviewSize
                    Case 1
                        Me.prtPreview.AutoZoom = True
                    Case 2
                        Me.prtPreview.Zoom = 1.0
                    Case Else
                        ' Fits along the axis with less spare room. Example: a client of 800×600
                        ' with right = 700 and bottom = 400 compares 100 < 200 and fits width;
                        ' with a 17-pixel scroll bar the zoom is 783/700 ≈ 1.12.
                        If (Me.prtPreview.ClientSize.Width - Me.S_PRERIGHT) < (Me.prtPreview.ClientSize.Height - Me.S_PREBOTTOM) Then
                            '横については、計算誤差により１行程度はみ出して印刷される場合がある
                            If Me.S_PRERIGHT = 0.0 Then
                                ' An empty bounding box would divide by zero, so 100% is used
                                ' instead.
                                Zoom = 1.0
                            Else
                                Zoom = (Me.prtPreview.ClientSize.Width - sngSBWIDTH) / Me.S_PRERIGHT
                            End If
                        Else
                            If Me.S_PREBOTTOM = 0.0 Then
                                Zoom = 1.0
                            Else
                                Zoom = (Me.prtPreview.ClientSize.Height - sngSBHEIGHT) / Me.S_PREBOTTOM
                            End If
                        End If
                        Me.prtPreview.Zoom = Zoom
                End Select
        End Select

    End Sub

    ''' <summary>Preview MouseClick</summary>
    Private Sub prtPreview_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

        Dim t As Type = GetType(System.Windows.Forms.PrintPreviewControl)
        ' Reads the control's non-public position field by reflection to get the current scroll
        ' offset.
        Dim fi As System.Reflection.FieldInfo = t.GetField("position", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.ExactBinding)

        ' 現在のスクロール位置
        ' Mono's PrintPreviewControl has neither the field position nor SetPositionNoInvalidate (fi and _minfo
        ' are Nothing): there the click only zooms and the scroll position stays.
        Dim scroll As Point = If(fi Is Nothing, Point.Empty, DirectCast(fi.GetValue(prtPreview), Point))

        Dim factor As Double = prtPreview.Zoom
        ' The old zoom later becomes the denominator of the zoom ratio, so 0 and infinity are
        ' replaced with 1.
        If factor = 0 Then
            factor = 1.0          ' ゼロ除算を避ける
        End If

        If Double.IsInfinity(factor) Then
            factor = 1.0          ' clipboard にコピーした際に Zoom が無限大になってしまう
        End If

        ' A left click adds 0.5. Any other button subtracts 0.5, or switches to AutoZoom when the
        ' result would not stay above 0; for example, 0.5 falls back to AutoZoom.
        If e.Button = Windows.Forms.MouseButtons.Left Then
            ' Zoom を 0.5 増やす
            prtPreview.Zoom += 0.5
        Else
            If (prtPreview.Zoom - 0.5) > 0 Then
                prtPreview.Zoom -= 0.5
            Else
                prtPreview.AutoZoom = True
            End If
        End If

        ' 新しい Zoom 値
        Dim newFactor As Double = prtPreview.Zoom
        If Double.IsInfinity(newFactor) Then
            newFactor = 1.0
        End If

        ' Keeps the point under the cursor fixed: new scroll = (scroll + click) × ratio − click.
        ' Example: scroll (100, 0), click (200, 50) and zoom 1 → 1.5 give (300 × 1.5 − 200, 50 ×
        ' 1.5 − 50) = (250, 25).
        If Me._minfo Is Nothing Then Exit Sub
        ' スクロールバーをリセット
        Me._minfo.Invoke(Me.prtPreview, New Object() {New Point(0, 0)})

        ' 倍率の比率 (after/before) を計算する
        factor = newFactor / factor

        ' スクロール位置を変更
        Me._minfo.Invoke(Me.prtPreview, New Object() {New Point(CInt(((scroll.X + e.X) * factor) - e.X), CInt(((scroll.Y + e.Y) * factor) - e.Y))})

    End Sub

    ''' <summary>OKボタン処理(Button)</summary>
    Private Sub buttonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonOK.Click

        ' The click routes through S_FUNCTION_RET with the "PrintGo" command.
        S_FUNCTION_RET("PrintGo")

    End Sub

    ''' <summary>OKボタン処理(Key)</summary>
    Private Sub buttonOK_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles buttonOK.KeyDown

        ' Enter on the OK button is marked handled and calls S_PREPARETION(True) directly, instead
        ' of going through the click path.
        Select Case e.KeyCode
            Case Windows.Forms.Keys.Enter
                e.Handled = True
                S_PREPARETION(True)
        End Select

    End Sub

    ''' <summary>ページ数変更</summary>
    Private Sub textPages_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' Marks an edit so the Validated handler re-prepares only after the copy count actually
        ' changed.
        S_PAGCHANGE = True

    End Sub

    ''' <summary>ページ数変更</summary>
    Private Sub textPages_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' Nothing is recalculated until the form number is numeric.
        If Nothing = Me.textFormNo.Text Then Exit Sub
        If IsNumeric(Me.textFormNo.Text) = False Then Exit Sub
        ' Nor while the copy count is neither empty nor a whole number.
        If Nothing <> Me.textPages.Text AndAlso Integer.TryParse(Me.textPages.Text, Nothing) = False Then Exit Sub

        ' Example: 10 data rows with 3 copies give S_PAGES = 30; an empty box gives 10.
        ' checkPageSet is cleared so per-record counts come from the copy count again.
        If Me.S_PAGCHANGE = True Then
            Me.S_PAGCHANGE = False

            If Nothing = Me.textPages.Text Then
                Me.S_PRINTPAGES = 1
                Me.S_PAGES = PD_DATATABLE_PRINT.Rows.Count
            Else
                ' Cannot fail: the TryParse guard above has already rejected non-integer text.
                Me.S_PRINTPAGES = Integer.Parse(Me.textPages.Text)
                Me.S_PAGES = PD_DATATABLE_PRINT.Rows.Count * S_PRINTPAGES
            End If
            Me.checkPageSet.Checked = False
            S_PREPARETION(False)
        End If

    End Sub

    ''' <summary>Format Move</summary>
    Private Sub textFormNo_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' The box is disabled (designer), so .NET never validates it; Mono validates every child as
        ' the form closes, where the list's (MS0601) grid has no FormNo column.
        If Not textFormNo.Enabled Then Exit Sub

        ' Selects the grid row whose formatted FormNo matches the typed text.
        Dim intRow As Integer
        For intRow = 0 To Me.gridFormList.Rows.Count - 1
            If Me.textFormNo.Text = Me.gridFormList.Rows.Item(intRow).Cells("FormNo").FormattedValue.ToString Then

                Me.gridFormList.CurrentCell = Me.gridFormList.Rows.Item(intRow).Cells("FormNo")

                Exit For
            End If
        Next
        ' 要素が存在しない時
        If Me.gridFormList.Rows.Count <= intRow Then
            ' Reached only without a match: a completed VB For loop leaves intRow equal to
            ' Rows.Count, while Exit For leaves it at the match. An empty grid also returns focus
            ' here.
            Me.textFormNo.Focus()
        End If

    End Sub

    ''' <summary>検索金額、内訳金額画面を出力する</summary>
    Private Sub S_RET_NUMBER(Optional ByVal strData As String = "")

        ' Called with no argument or an empty string, no dialog is shown.
        If "" = strData Then
            Exit Sub
        End If

        ' Opens DrNumberTable modally with strData as its table.
        Dim FORM As DrNumberTable = New DrNumberTable
        FORM.customTable = strData
        FORM.ShowDialog(Me)

    End Sub


    ''' <summary>プリンター再指定</summary>
    Private Sub buttonPrinter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonPrinter.Click

        S_RET_PRINTER()

    End Sub


    ''' <summary>プリンターの設定を開く(再設定)</summary>
    Private Sub S_RET_PRINTER()

        Try
            ' The form index is captured before the modal dialog so every lookup below uses the
            ' same PD_DATATABLE_PRINTMENU row.
            Dim curIdx As Integer = Me.S_FORMIDX
            Dim Form As DsPrintFormNew = New DsPrintFormNew
            Dim intSettingNo As Integer

            ' The combo text must be an integer setting number; otherwise Integer.Parse throws and
            ' the Catch reports it.
            intSettingNo = Integer.Parse(Me.comboPrinter.Text)

            Form.CS_Syori = 1
            Form.CS_Menu = 1
            Form.CS_FormNo = CInt(PD_DATATABLE_PRINTMENU.Rows(curIdx).Item("FormNo"))
            Form.CS_FormName = PD_DATATABLE_PRINTMENU.Rows(curIdx).Item("FormName").ToString
            Form.CS_DataRows = PD_DATATABLE_PRINTMENU.Rows(curIdx)
            Form.CS_SettingNo = intSettingNo

            ' Only OK reloads the setting. PropatyCheck is set only when the dialog's setting
            ' number equals the row's stored SettingNo.
            If System.Windows.Forms.DialogResult.OK = Form.ShowDialog(Me) Then
                ' プリンタ設定更新成功時は設定更新
                If (Form.CS_SettingNo = DirectCast(PD_DATATABLE_PRINTMENU.Rows(curIdx).Item("SettingNo"), Integer)) Then
                    PD_DATATABLE_PRINTMENU.Rows(curIdx).Item("PropatyCheck") = True 'プリンタ変更チェック
                End If
                ' 更新した設定を読み直す
                S_PRINTERTABLE = New DataTable
                ' OleDb binds ? placeholders by position, so the two AddWithValue calls must keep
                ' this order.
                S_ADP = New OleDb.OleDbDataAdapter("SELECT * FROM PPPrinter Where PFormNo=? And SettingNo = ?", PD_connection_DATA)
                S_ADP.SelectCommand.Parameters.AddWithValue("@PFormNo", S_FORMNO)
                S_ADP.SelectCommand.Parameters.AddWithValue("@SettingNo", intSettingNo)
                S_ADP.Fill(S_PRINTERTABLE)
            End If
            Form.Dispose()

            Dim work As New DataTable
            work = DirectCast(Me.comboPrinter.DataSource, DataTable)

            Dim intRow As Integer
            ' The matching combo entry and textPrinter both show "PrinterName(PaperName)" from the
            ' first row of S_PRINTERTABLE. After a cancelled dialog, that row is whatever was
            ' loaded before.
            For intRow = 0 To work.Rows.Count - 1
                If intSettingNo.ToString = work.Rows.Item(intRow).Item("SettingNo").ToString Then
                    work.Rows.Item(intRow).Item("Display") = Me.S_PRINTERTABLE.Rows(0).Item("PrinterName").ToString & "(" & Me.S_PRINTERTABLE.Rows(0).Item("PaperName").ToString & ")"
                    Me.textPrinter.Text = Me.S_PRINTERTABLE.Rows(0).Item("PrinterName").ToString & "(" & Me.S_PRINTERTABLE.Rows(0).Item("PaperName").ToString & ")"
                End If
            Next

            ' comboPrinter_Validated is detached while the combo is rebound and attached again
            ' afterwards, so it does not run during the rebinding.
            RemoveHandler Me.comboPrinter.Validated, AddressOf comboPrinter_Validated

            With Me.comboPrinter
                .DataSource = work
                ' The combo displays the setting number, while the printer and paper text is kept
                ' as its value.
                .DisplayMember = "SettingNo"
                .ValueMember = "Display"
                .Text = intSettingNo.ToString
            End With

            AddHandler Me.comboPrinter.Validated, AddressOf comboPrinter_Validated

            '見出し出力チェック
            Me.S_HEADERCHECK = False
            'セクション
            Me.S_SECTION_SAVE = -1

            ' Together with the header flag and section reset above and S_CHKINDEX = -1 below,
            ' this makes the next drawing pass start fresh and reload per-record data.
            Me.S_LISTEND = False

            ' データ行が変わった事に現在のページ数を取得
            Me.S_CHKINDEX = -1

            ' An empty copy count means one page per record.
            If Nothing = Me.textPages.Text Then
                Me.S_PRINTPAGES = 1
            Else
                Me.S_PRINTPAGES = Integer.Parse(Me.textPages.Text)
            End If

            '印刷項目設定行の設定
            If Nothing = Me.textStart.Text Then
                ' An empty start box starts the serial number at 1.
                Me.S_PRNRENBAN = 1
            Else
                Me.S_PRNRENBAN = Integer.Parse(Me.textStart.Text)
            End If

            S_PREPARETION(False)
        Catch ex As Exception
            MsgBox("buttonPrinter_Click:" & Err.Description)
        End Try

    End Sub

#End Region

#Region " コントロールイベント "

    ''' <summary>入力項目のイベント設定</summary>
    Private Sub textNinusiNo_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' Changes are ignored until the form number is numeric.
        If Nothing = Me.textFormNo.Text Then Exit Sub
        If IsNumeric(Me.textFormNo.Text) = False Then Exit Sub

        ' An unchanged code does nothing; a new one reloads the NNS data, raises S_CNT and
        ' invalidates the preview so the pages are drawn again.
        If Me.S_NNSCODE = Me.textNinusiNo.Text Then
            Exit Sub
        Else
            Me.S_NNSCODE = Me.textNinusiNo.Text
            Me.S_FORMNO = Integer.Parse(Me.textFormNo.Text)
            PS_PRINTNNSGET(Me.S_NNSCODE)
            Try
                Me.S_CNT += 1
                prtPreview.InvalidatePreview()
            Catch ex As Exception
                MsgBox("印刷プレビュードキュメントセットエラー" & Err.Description)
            End Try
        End If

    End Sub

    ''' <summary>入力項目のイベント設定</summary>
    Private Sub textBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)

        ' Enter (13) and Escape (&H1B) are marked handled, so the text box does not process them
        ' as characters.
        If e.KeyChar = Chr(13) OrElse e.KeyChar = Chr(&H1B) Then
            e.Handled = True
        End If

    End Sub

    ''' <summary>入力項目のイベント設定</summary>
    Private Sub textBox_Enter(ByVal sender As Object, ByVal e As System.EventArgs)

        ' Selecting everything on entry lets typing replace the old value.
        CType(sender, TextBox).SelectAll()

    End Sub

#End Region

End Class
