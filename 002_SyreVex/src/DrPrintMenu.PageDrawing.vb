' Draws the sheets of a print run and its preview onto a Graphics in millimetres, and handles the
' print menu's buttons, grid, page-count box and preview clicks. SPrintPage draws a repeating
' layout once per imposition slot. SListPage draws a list layout section by section until the page
' height runs out. Both read the items from SLayoutTable, get each item's text from
' PF_PRINTDATAGET, evaluate formulas with PF_PRINTCALCU, and send each item by type to the image,
' graphic, barcode or string routine. The form fields they update (record index, serial number,
' remaining copies, section state) carry the run from one call to the next. The handlers either
' start printing or refresh the preview.
Partial Public Class DrPrintMenu
    Inherits System.Windows.Forms.Form

#Region "記憶領域"

    'プリント用

    '一覧印刷用

    '採番（連番）
    '採番(連番以外)
    '署名・捺印

    'スキャナー用

    'プリンパフォーマンス

    '印刷プレビュー拡大用

    '点取りチェック用

    '２行作成用

#End Region


#Region "印刷処理"

    Private Sub SPrintPage(ByRef grpwrk As Drawing.Graphics)

        'プリント用レイアウト一時格納用
        Dim DtiPrintDataNo As Integer
        Dim DtiPrintLineNo As Integer
        Dim DstPrintSiki As String = ""
        Dim DblPrintTop As Single
        Dim DblPrintLeft As Single
        Dim DblPrintHeight As Single
        Dim DblPrintWidth As Single
        Dim IntImageType As Integer

        '用紙余白
        Dim SglPrintPaperMarginTop As Single = SPaperMarginTop
        Dim SglPrintPaperMarginLeft As Single = SPaperMarginLeft

        '印刷座標初期化
        Dim SglPrintTop As Single = SPaperMarginTop
        Dim SglPrintLeft As Single = SPaperMarginLeft

        'プレビュー余白計算前処理
        SPreviewTop = 999
        SPreviewBottom = 0
        SPreviewLeft = 999
        SPreviewRight = 0
        If SPrintOrPreview = True Then
            'プリント時のみ　ハードマージン減算
            If 0 > SglPrintTop - SHardMarginY Then
                SglPrintTop = 0
            Else
                SglPrintTop -= SHardMarginY
            End If
            If 0 > SglPrintLeft - SHardMarginX Then
                SglPrintLeft = 0
            Else
                SglPrintLeft -= SHardMarginX
            End If
        End If

        ' Millimetre units make the layout coordinates, spacings and margins all read as mm.
        grpwrk.PageUnit = Drawing.GraphicsUnit.Millimeter
        '面付け数
        IEnd_i = SImpositionV * SImpositionH
        '現用紙上限
        IEnd_ii = SLayoutTable.Rows.Count - 1
        '面付数
        For I = 1 To IEnd_i
            '該当日付・順のデータ行取得
            Try
                If SKushizashi = False Then
                    PD_DATAROW_PRINT = PD_DATATABLE_PRINT.Rows(SSetIndex)
                Else
                    If 1 = I Then
                        If PD_DATATABLE_PRINT.Rows.Count - 1 >= SSetIndex Then
                            PD_DATAROW_PRINT = PD_DATATABLE_PRINT.Rows(SSetIndex)
                        Else
                            If SPrintRenban <> 0 Then
                                If SRenbanStep <> 0 Then
                                    ''倍数加算
                                    If (SKushizashi = True) Then
                                        SPrintRenban += SKumisu
                                    End If
                                End If
                            End If

                            ' A skipped copy still counts against SPrintPages and still adds
                            ' SKumisu to the serial. Continue For also bypasses the slot advance
                            ' and the SNumberling increment at the end of the loop body.
                            SPrintPages -= 1
                            Continue For
                        End If
                    Else
                        If PD_DATATABLE_PRINT.Rows.Count - 1 >= SSetIndex + ((I - 1) * SKumisu) Then
                            PD_DATAROW_PRINT = PD_DATATABLE_PRINT.Rows(SSetIndex + ((I - 1) * SKumisu))
                        Else
                            If SPrintRenban <> 0 Then
                                If SRenbanStep <> 0 Then
                                    ''倍数加算
                                    If SKushizashi = True Then
                                        SPrintRenban += SKumisu
                                    End If
                                End If
                            End If
                            SPrintPages -= 1
                            Continue For
                        End If
                    End If
                End If

                ' Same row rule as above, used to decide whether the signature and ruled-line data
                ' must be reloaded.
                Dim IntNnsRowIndex As Integer = SSetIndex
                If SKushizashi = True Then IntNnsRowIndex = SSetIndex + ((I - 1) * SKumisu)
                'NNS署名、罫線印刷情報
                If SCheckIndex <> IntNnsRowIndex Then
                    SCheckIndex = IntNnsRowIndex
                    'NNS印刷データ設定
                    If SNnsPrint = True Then
                        ' A fixed SNnsCode takes precedence. Otherwise the code comes from the row
                        ' column named by sNinusiNoField. If neither gives one,
                        ' PD_DATATABLE_NINUSHI is set to Nothing.
                        If SNnsCode <> "" Then
                            PS_PRINTNNSGET(SNnsCode)
                        Else
                            If PD_SYSTEM_SETTING.sNinusiNoField <> "" Then '担当者NO項目定義があるなら
                                If PD_DATATABLE_PRINT.Rows(IntNnsRowIndex).Item(PD_SYSTEM_SETTING.sNinusiNoField).ToString <> "" Then '担当者NOがNULLじゃないならNNS取得
                                    PS_PRINTNNSGET(PD_DATATABLE_PRINT.Rows(IntNnsRowIndex).Item(PD_SYSTEM_SETTING.sNinusiNoField).ToString)
                                Else '担当者NoがNULLならNULLクリア（連続使用対策
                                    PD_DATATABLE_NINUSHI = Nothing
                                End If
                            Else '担当者項目定義なしならNULLクリア（連続使用対策
                                PD_DATATABLE_NINUSHI = Nothing
                            End If
                        End If
                    Else
                        'NNSフラグFALSEならNULLクリア（連続使用対策
                        PD_DATATABLE_NINUSHI = Nothing
                    End If

                    '罫線印刷データ取得
                    If PD_SYSTEM_SETTING.sLinesCheck = True Then
                        PS_PRINTLINEGET()
                    End If
                End If
            Catch ex As Exception
                ' After a failure here, drawing continues with whatever PD_DATAROW_PRINT held
                ' before.
                MsgBox("S_PRINTPAGE_DATAROWGET" & Err.Description)
            End Try

            '現用紙内 1ページ
            '現データ上限
            For II = 0 To IEnd_ii
                'データ取得
                Dim dr As DataRow = SLayoutTable.Rows(II)


                ' Reset for each item so a failed cast below leaves 0 and not the previous item's
                ' value.
                DtiPrintDataNo = 0
                DtiPrintLineNo = 0

                '２枚目以降は共通を印刷しない
                If I <> 1 Then
                    ' Items whose section is "1" are drawn only with the first copy on the sheet.
                    If dr.Item(PD_IMAGEDATA_SECTION).ToString = "1" Then
                        Continue For
                    End If
                End If

                Try
                    'DBエラー回避
                    Try
                        ' DirectCast needs a boxed Integer, so DBNull or any other stored type
                        ' throws and the value falls back to 0.
                        DtiPrintDataNo = DirectCast(dr.Item(PD_IMAGEDATA_DATANO), Integer) '紐付けDBNo
                    Catch ex As Exception
                        DtiPrintDataNo = 0
                    End Try
                    Try
                        DtiPrintLineNo = DirectCast(dr.Item(PD_IMAGEDATA_LINENO), Integer) '紐付け行No
                    Catch ex As Exception
                        DtiPrintLineNo = 0
                    End Try


                    'データ取得

                    DstPrintSiki = Nothing
                    ' This call passes section 0 and no group table, unlike the list path. It also
                    ' passes the imposition count and SPages so the data routine can number pages.
                    DstPrintSiki = PF_PRINTDATAGET(dr, DtiPrintDataNo, DtiPrintLineNo, SPrintRenban, SRenbanStart, SPrintOrPreview, 0, Nothing, Nothing, SPageNumber, 0, 0, SLayoutTable, SFileCheck, SImpositionV * SImpositionH, SPages)
                Catch ex As Exception
                    MsgBox("S_PRINTPAGE_STRINGGET:" & Err.Description)
                End Try

                Try
                    '指示・確定無し印刷無し又は印刷データなし
                    If dr.Item(PD_IMAGEDATA_SIKI).ToString = "" Then
                        If Nothing = DstPrintSiki Then
                            Continue For
                        End If
                    Else

                        'ImgType == 1 ,2 ,3 ,5 ,8 ,21-29
                        'を書き換えた
                        Select Case DirectCast(dr.Item("ImgType"), Integer)
                            ' Only these types have their formula evaluated. Under SKushizashi the
                            ' evaluation receives the serial minus 1 in place of SNumberling.
                            Case 1, 2, 3, 5, 8 _
                                 , 21, 22, 23, 24, 25, 26, 27, 28, 29

                                '一行↓SKushizashi判定
                                'Kushiパターン複行
                                If SKushizashi = False Then
                                    DstPrintSiki = PF_PRINTCALCU(DstPrintSiki, DirectCast(dr.Item(PD_IMAGEDATA_SIKI), String), dr.Item("ImgType").ToString, SNumberling, 0, DtiPrintLineNo, DtiPrintDataNo)
                                Else
                                    ''一行↓SKushizashi=Trueで計算時はPrintRenban-1を渡す
                                    DstPrintSiki = PF_PRINTCALCU(DstPrintSiki, DirectCast(dr.Item(PD_IMAGEDATA_SIKI), String), dr.Item("ImgType").ToString, SPrintRenban - 1, 0, DtiPrintLineNo, DtiPrintDataNo)
                                End If

                                '計算不正ならそのまま返ってくるのでここで文字列そのままに
                                If "Torbenor-CalcuErr" = DstPrintSiki Then
                                    ' On the calculation-error marker the raw formula text is
                                    ' printed as it stands.
                                    DstPrintSiki = DirectCast(dr.Item(PD_IMAGEDATA_SIKI), String)
                                End If

                                '1.2.0.44 データ、計算結果ともにnullなら印刷しない
                                If Nothing = DstPrintSiki Then Continue For
                            ' Other types keep the fetched text unevaluated and are dropped only
                            ' when it is Nothing or "".
                            Case Else
                                '1.2.0.44 データ、計算結果ともにnullなら印刷しない
                                If Nothing = DstPrintSiki Then Continue For
                        End Select
                    End If
                Catch ex As Exception
                    ' The message is shown and the item is still drawn with the current text.
                    MsgBox("S_PRINTPAGE_SALCU:" & Err.Description)
                End Try


                'レイアウトデータ例外回避代入
                Try
                    ' DirectCast to Single needs the column stored as Single; any other stored
                    ' type falls back to 0.
                    DblPrintLeft = DirectCast(dr.Item(PD_IMAGEDATA_LEFT), Single)
                Catch ex As Exception
                    DblPrintLeft = 0
                End Try
                Try
                    DblPrintTop = DirectCast(dr.Item(PD_IMAGEDATA_TOP), Single)
                Catch ex As Exception
                    DblPrintTop = 0
                End Try
                Try
                    DblPrintHeight = DirectCast(dr.Item(PD_IMAGEDATA_HEIGHT), Single)
                Catch ex As Exception
                    DblPrintHeight = 0
                End Try
                Try
                    DblPrintWidth = DirectCast(dr.Item(PD_IMAGEDATA_WIDTH), Single)
                Catch ex As Exception
                    DblPrintWidth = 0
                End Try


                ' Only the first copy widens the preview bounds, measured from the current origin.
                ' With origin (5,5), an item at top 10 and height 20 offers a top of 15 and a
                ' bottom of 35.
                If I = 1 Then
                    'プレビューｶｯｺ確定用
                    If SPreviewTop > SglPrintTop + DblPrintTop Then SPreviewTop = SglPrintTop + DblPrintTop
                    If SPreviewLeft > SglPrintLeft + DblPrintLeft Then SPreviewLeft = SglPrintLeft + DblPrintLeft
                    If SPreviewBottom < SglPrintTop + DblPrintTop + DblPrintHeight Then SPreviewBottom = SglPrintTop + DblPrintTop + DblPrintHeight
                    If SPreviewRight < SglPrintLeft + DblPrintLeft + DblPrintWidth Then SPreviewRight = SglPrintLeft + DblPrintLeft + DblPrintWidth
                End If

                ' This cast sits outside any Try, so a null or non-Integer type escapes the method
                ' as an exception.
                IntImageType = DirectCast(dr.Item(PD_IMAGEDATA_TYPE), Integer)
                Try
                    Select Case IntImageType

                        ' Ruled items are drawn from their text with width and height, at origin
                        ' plus item offset.
                        Case 6, 7 '罫線処理
                            '罫線は文字データのみで印刷
                            PS_PRINTGRAPHIC(grpwrk, dr, DstPrintSiki, SglPrintLeft + DblPrintLeft, SglPrintTop + DblPrintTop, DblPrintWidth, DblPrintHeight, Nothing, SDotCheck)

                        ' Type 12 is drawn only in preview. Type 11 is drawn in both modes and is
                        ' the only call given the unadjusted paper margins.
                        Case 11, 12
                            If SPrintOrPreview = True AndAlso 12 = IntImageType Then Continue For
                            PS_PRINTIMAGE(grpwrk, dr, DstPrintSiki, SglPrintLeft + DblPrintLeft, SglPrintTop + DblPrintTop, SPrintOrPreview, Nothing, SglPrintPaperMarginLeft, SglPrintPaperMarginTop, SDotCheck, True, True)

                        Case Else '文字列、網線処理
                            ' Transparent string, hatch and image items are skipped only when
                            ' printing.
                            If SPrintOrPreview = True Then
                                If DirectCast(dr.Item(PD_IMAGEDATA_TRANSPARENT), Boolean) Then
                                    '透明ならスキップ
                                    'プリンタでは画像を消すが背景が透明なプレビューでは文字だけ表示されているので
                                    '印刷を真っ白にするためスキップ
                                    Continue For
                                End If
                            End If
                            ' The three centre/middle alignments are drawn as images with zero
                            ' margins. Other alignments go to the barcode routine when the bar
                            ' type is non-zero, otherwise to the string routine with the hard
                            ' margins.
                            Select Case DirectCast(dr.Item(PD_IMAGEDATA_ALIGN), Byte)
                                Case IMAGEALIGN_TYPE.IMAGE_CENTER, IMAGEALIGN_TYPE.IMAGE_CENTER_MIDDLE, IMAGEALIGN_TYPE.IMAGE_MIDDLE '画像
                                    PS_PRINTIMAGE(grpwrk, dr, DstPrintSiki, SglPrintLeft + DblPrintLeft, SglPrintTop + DblPrintTop, SPrintOrPreview, Nothing, 0, 0, SDotCheck, True, True)
                                Case Else 'バーコード、その他
                                    If DirectCast(dr.Item(PD_IMAGEDATA_BARTYPE), Byte) <> 0 Then
                                        BarcodeApi.PS_PRINTBARCODE(grpwrk, dr, DstPrintSiki, SglPrintLeft + DblPrintLeft, SglPrintTop + DblPrintTop, DblPrintWidth, DblPrintHeight, SPrinterDPIX, SPrinterDPIY, Nothing, SDotCheck, 0, 0, True, True)
                                    Else
                                        PS_PRINTSTRING(grpwrk, dr, DstPrintSiki, SglPrintLeft + DblPrintLeft, SglPrintTop + DblPrintTop, DblPrintWidth, DblPrintHeight, 0, Nothing, SDotCheck, SHardMarginX, SHardMarginY, False, SPrintOrPreview, DtiPrintDataNo, DtiPrintLineNo)
                                    End If
                            End Select

                    End Select
                Catch ex As Exception
                    MsgBox("S_PRINTPAGE_DROWS:" & Err.Description)
                End Try

                'プリンタハードオブジェクトへの設定キャッシュをクリアしてから、次のプリントデータを設定
                grpwrk.ResetTransform()


            Next

            ' With SImpositionC 0, slots fill across first. With SImpositionH 3, copies 1 and 2
            ' step right by SSpaceH, and copy 3 returns to the left margin and steps down by
            ' SSpaceV. Otherwise slots fill down first, stepping by SImpositionV.
            If SImpositionC = 0 Then
                If (I Mod SImpositionH) <> 0 Then
                    '面付横印刷開始位置 ＝ 現在のグルーピングレイアウトLeft位置 ＋ 面付間隔（横）
                    SglPrintLeft += SSpaceH
                Else
                    If SPrintOrPreview = True Then
                        ' The return to the margin uses the same clamped hard-margin subtraction
                        ' as the initial origin.
                        SglPrintLeft = Math.Max(0.0F, SPaperMarginLeft - SHardMarginX)
                    Else
                        SglPrintLeft = SPaperMarginLeft
                    End If
                    SglPrintTop += SSpaceV
                End If
            Else
                If (I Mod SImpositionV) <> 0 Then
                    '面付縦印刷開始位置 ＝ 現在のグルーピングレイアウトTop位置 ＋ 面付間隔（縦）
                    SglPrintTop += SSpaceV
                Else
                    If SPrintOrPreview = True Then
                        SglPrintTop = Math.Max(0.0F, SPaperMarginTop - SHardMarginY)
                    Else
                        SglPrintTop = SPaperMarginTop
                    End If
                    SglPrintLeft += SSpaceH
                End If
            End If

            'NNS.印鑑用
            SNumberling += 1
            '採番なしなら加算不要
            If SPrintRenban <> 0 Then
                '面取りしないなら1ずつ加算
                If SRenbanStep <> 0 Then
                    ' The serial advances only when both it and the step are non-zero: by
                    ' SRenbanStep normally, or by SKumisu under SKushizashi.
                    If SKushizashi = False Then
                        '1デフォで加算(デフォは1)
                        SPrintRenban += SRenbanStep
                    Else
                        ''倍数加算
                        SPrintRenban += SKumisu
                    End If
                End If
            End If
            '印刷ページ－１
            SPrintPages -= 1
            ' When the current record's copies are used up outside SKushizashi, the next record is
            ' chosen. With the page-set box checked, PF_PRINTPAGEGET decides. Without it, the next
            ' index up to SIndexEnd is used, or the next SArrayID entry when an ID list exists,
            ' and the copy count comes from TextPages with empty meaning 1. A result of 0 ends the
            ' sheet, leaving the remaining slots empty.
            If SPrintPages < 1 Then
                If SKushizashi = False Then
                    If CheckPageSet.Checked = True Then
                        SPrintPages = PF_PRINTPAGEGET(SArrayID, SSetIndex, SIndexStart, SIndexEnd, TextPages.Text)
                    Else
                        If SArrayID Is Nothing Then
                            If SSetIndex < SIndexEnd Then
                                '単一印刷の場合
                                SSetIndex += 1
                                SPrintPages = If("" = TextPages.Text, 1, Integer.Parse(TextPages.Text))
                            Else
                                SPrintPages = 0
                            End If
                        Else
                            If SIndexStart < SIndexEnd Then
                                SIndexStart += 1
                                SSetIndex = SArrayID(SIndexStart)
                                SPrintPages = If("" = TextPages.Text, 1, Integer.Parse(TextPages.Text))
                            Else
                                SPrintPages = 0
                            End If
                        End If
                    End If
                    If SPrintPages = 0 Then
                        Exit For
                    End If
                End If
            End If
        Next
        '2行作成＿連番加算
        If SPrintRenban <> 0 Then
            If SRenbanStep <> 0 Then
                If (SKushizashi = True) Then
                    ' Under SKushizashi every copy added SKumisu to the serial, and this pulls it
                    ' back for the next sheet. With SKumisu 4, three slots and a serial of 10, the
                    ' serial reaches 22. If SPageNumber mod 4 ≠ 0 it becomes 22 + 1 − 12 = 11; if
                    ' it is 0 it becomes 22 + 1 − 4 = 19.
                    If SPageNumber Mod SKumisu = 0 Then

                        ''(粒数ー面付横横ー面付横縦　＋　１だとその用紙の余分が戻らない)
                        SPrintRenban += 1 - SKumisu
                    Else
                        SPrintRenban += 1 - (SKumisu * SImpositionH * SImpositionV)
                    End If
                End If
            End If
        End If
        'プレビュー枠座標計算
        SPreviewTop = SPreviewTop / PD_PIXELSMM_Y
        ' The mm bounds are divided by the PD_PIXELSMM factors so the automatic zoom below can
        ' compare them with the control's client size.
        SPreviewLeft = SPreviewLeft / PD_PIXELSMM_X
        SPreviewBottom = SPreviewBottom / PD_PIXELSMM_Y
        SPreviewRight = SPreviewRight / PD_PIXELSMM_X

        ' Printing needs no zoom; the rest applies to the preview only.
        If SPrintOrPreview = True Then Exit Sub

        Dim ScrBarW As Integer
        Dim ScrBarH As Integer
        ' Scroll bar sizes are taken off the client size so the fitted content is not hidden under
        ' a bar.
        ScrBarW = SystemInformation.VerticalScrollBarWidth
        ScrBarH = SystemInformation.HorizontalScrollBarHeight


        ' Zoom is set only when sPreviewMenu is 0. Size 1 fits the whole page and size 2 uses zoom
        ' 1. Any other size fits along the side with less spare room: a client of 800×600 with
        ' bounds right 700 and bottom 300 has spare 100 < 300, so zoom = (800 − bar width) / 700.
        Select Case PD_SYSTEM_SETTING.sPreviewMenu

            Case 0
                '初期表示拡大
                Select Case PD_SYSTEM_SETTING.sPreviewSize

                    Case 1 ' ページ全体表示
                        PrtPreview.AutoZoom = True

                    Case 2 ' ２階幅表示
                        PrtPreview.Zoom = 1

                    Case Else ' 自動判定
                        Dim DblZoom2 As Double
                        If PrtPreview.ClientSize.Width - SPreviewRight < PrtPreview.ClientSize.Height - SPreviewBottom Then
                            ' A zero bound would divide by zero, so zoom 1 is used.
                            If SPreviewRight = 0 Then
                                DblZoom2 = 1
                            Else
                                DblZoom2 = (PrtPreview.ClientSize.Width - ScrBarW) / SPreviewRight
                            End If
                        Else
                            If SPreviewBottom = 0 Then
                                DblZoom2 = 1
                            Else
                                DblZoom2 = (PrtPreview.ClientSize.Height - ScrBarH) / SPreviewBottom
                            End If
                        End If
                        PrtPreview.Zoom = DblZoom2
                End Select

        End Select
    End Sub

    ''' <summary>
    ''' Draws one page of a list layout, where items carry section numbers in ImgSect. Sections are
    ''' drawn from the current top until PF_PRINTSECTION reports the end or the next section plus
    ''' section 13 no longer fits. The section to resume from is left in SSectionCurrent and
    ''' SSectionSave for the next call.
    ''' </summary>
    Private Sub SListPage(ByRef grpwrk As Drawing.Graphics)
        Dim SglPrintPagesMarginTop As Single
        Dim SglPrintPagesMarginLeft As Single
        Dim SglPrintPShardY As Single
        Dim SglPrintPagesHeight As Single

        Dim IntPrintPages As Integer

        SglPrintPagesMarginTop = SPaperMarginTop
        SglPrintPagesMarginLeft = SPaperMarginLeft

        '余白の計算
        SglPrintPagesHeight = SPaperSizeHeight - (SHardMarginY * 2)
        ' Here the hard margin is subtracted without the clamp at 0 that SPrintPage applies.
        If SPrintOrPreview = True Then
            'プリント時のみ　ハードマージン減算
            SglPrintPagesMarginTop -= SHardMarginY
            SglPrintPShardY = SHardMarginY
            SglPrintPagesMarginLeft -= SHardMarginX
        End If

        'nns.印鑑 座標初期化
        Dim SglPrintTop As Single = SglPrintPagesMarginTop
        Dim SglPrintLeft As Single = SglPrintPagesMarginLeft

        'グラフィック設定
        grpwrk.PageUnit = Drawing.GraphicsUnit.Millimeter

        ' The first call draws section 0 and sets SHeaderCheck, so every later call starts at
        ' section 1.
        If SHeaderCheck = True Then
            SSectionCurrent = 1
        Else
            SSectionCurrent = 0
            SHeaderCheck = True
        End If

        Dim DrPrint() As DataRow
        ' DataTable.Select filters the layout rows to the items of the current section.
        DrPrint = SLayoutTable.Select("ImgSect = " & CStr(SSectionCurrent))

        '現用紙内 1ページ
        'データがなくなる or 用紙印刷が終わる
        Do
            ' PF_PRINTSECTION works on the section, group and index state; True means there is
            ' nothing more to draw on this page.
            If PF_PRINTSECTION(SLayoutTable, SSectionCurrent, SSectionSave, STableGroup, SRowIndexGroup, SSetIndex, SRowsGroup, DrPrint, SArrayID, SIndexEnd, SIndexStart, SListEndCheck) = True Then
                Exit Do
            End If

            ' The section fits if top + its height + section 13's height is below the usable
            ' height. With 277 usable and heights 20 and 15, a top of 240 gives 275 and draws,
            ' while a top of 245 gives 280 and stops, saving the section for the next page.
            If Not (SglPrintPagesHeight > SglPrintPShardY + SglPrintTop + SSectionHeight(SSectionCurrent) + SSectionHeight(13)) Then
                '次の呼び出し用のセクションを設定
                SSectionSave = SSectionCurrent
                SSectionCurrent = 1
                SListEndCheck = False
                Exit Do
            End If

            'グルーピングしている場合、レコードとnnsデータ一緒に改行する
            If SRowsGroup.Length > SSetIndex Then
                PD_DATAROW_PRINT = SRowsGroup(SSetIndex)

                'NNS署名、罫線印刷情報
                If SCheckIndex <> SSetIndex Then
                    SCheckIndex = SSetIndex
                    'NNS印刷データ設定
                    If SNnsPrint = True Then
                        If SNnsCode <> "" Then
                            PS_PRINTNNSGET(SNnsCode)
                        Else
                            If PD_SYSTEM_SETTING.sNinusiNoField <> "" Then '担当者NO項目定義があるなら
                                If PD_DATATABLE_PRINT.Rows(SSetIndex).Item(PD_SYSTEM_SETTING.sNinusiNoField).ToString <> "" Then '担当者NOがNULLじゃないならNNS取得
                                    PS_PRINTNNSGET(PD_DATATABLE_PRINT.Rows(SSetIndex).Item(PD_SYSTEM_SETTING.sNinusiNoField).ToString)
                                Else '担当者NoがNULLならNULLクリア（連続使用対策
                                    PD_DATATABLE_NINUSHI = Nothing
                                End If
                            Else '担当者項目定義なしならNULLクリア（連続使用対策
                                PD_DATATABLE_NINUSHI = Nothing
                            End If
                        End If
                    End If

                    '罫線印刷データ取得
                    If PD_SYSTEM_SETTING.sLinesCheck = True Then
                        SCheckIndex = SSetIndex
                        PS_PRINTLINEGET()
                    End If
                End If
            End If

            Dim DblPrintLeft As Single
            Dim dblPrintTop As Single
            Dim dblPrintHeight As Single
            Dim dblPrintWidth As Single
            Dim DStrWrk As String

            Dim DtiPrintDataNo As Integer
            Dim DtiPrintLineNo As Integer
            Dim DstPrintSiki As String

            ' Draws every item of the current section at the shared origin plus its own offset.
            For IntPrintPages = 0 To DrPrint.Length - 1
                '箇条書き対象の２行目以降
                If SLinesCount > 1 Then
                    If DirectCast(DrPrint(IntPrintPages).Item("ImgLine"), Integer) > 0 Then Continue For
                End If

                '描画座標一時代入
                DblPrintLeft = 0
                dblPrintTop = 0
                dblPrintHeight = 0
                dblPrintWidth = 0
                DtiPrintDataNo = 0
                DtiPrintLineNo = 0

                ' DBNull.ToString gives "", which equals Nothing under VB string comparison, so
                ' empty cells keep 0. Other text must parse with CSng or CInt.
                DStrWrk = DrPrint(IntPrintPages).Item("ImgLeft").ToString
                If Nothing <> DStrWrk Then DblPrintLeft = CSng(DStrWrk)
                DStrWrk = DrPrint(IntPrintPages).Item("ImgTop").ToString
                If Nothing <> DStrWrk Then dblPrintTop = CSng(DStrWrk)
                DStrWrk = DrPrint(IntPrintPages).Item("ImgHeight").ToString
                If Nothing <> DStrWrk Then dblPrintHeight = CSng(DStrWrk)
                DStrWrk = DrPrint(IntPrintPages).Item("ImgWidth").ToString
                If Nothing <> DStrWrk Then dblPrintWidth = CSng(DStrWrk)
                DStrWrk = DrPrint(IntPrintPages).Item("ImgDataNo").ToString
                If Nothing <> DStrWrk Then DtiPrintDataNo = CInt(DStrWrk)
                DStrWrk = DrPrint(IntPrintPages).Item("ImgLine").ToString
                If Nothing <> DStrWrk Then DtiPrintLineNo = CInt(DStrWrk)
                If 0 > DtiPrintLineNo Then
                    If 7 = SSectionCurrent Then
                        If 0 = SLinesCount Then SLinesCount = 1
                    Else
                        SLinesCount = 0
                        DtiPrintLineNo = -DtiPrintLineNo
                    End If
                End If
                ' Passes the section, the group table and row index, and the line count, with one
                ' copy per sheet.
                DstPrintSiki = PF_PRINTDATAGET(DrPrint(IntPrintPages), DtiPrintDataNo, DtiPrintLineNo, SPrintRenban, SRenbanStart, SPrintOrPreview, SSectionCurrent, STableGroup, SRowIndexGroup, SPageNumber, SLinesCount, 0, Nothing, SFileCheck, 1, 1)
                Try
                    '指示・確定無し印刷無し又は印刷データなし
                    If Nothing = DrPrint(IntPrintPages).Item("ImgSiki").ToString Then
                        If Nothing = DstPrintSiki Then
                            Continue For
                        End If
                    Else

                        If False = DrPrint(IntPrintPages).Item("ImgSiki").ToString.Contains("複行") Then
                            DstPrintSiki = PF_PRINTCALCU(DstPrintSiki, DrPrint(IntPrintPages).Item("ImgSiki").ToString, DrPrint(IntPrintPages).Item("ImgType").ToString, 1, 0, DtiPrintLineNo, 0)
                        End If
                        If Nothing = DstPrintSiki Then Continue For
                    End If
                Catch ex As Exception
                End Try

                ' Only type 7 goes to the graphic routine here; type 6 falls to the string path.
                Select Case CInt(DrPrint(IntPrintPages).Item("ImgType"))

                    Case 7 '罫線処理
                        PS_PRINTGRAPHIC(grpwrk, DrPrint(IntPrintPages), DstPrintSiki, SglPrintLeft + DblPrintLeft, SglPrintTop + dblPrintTop, dblPrintWidth, dblPrintHeight, Nothing, False)

                    Case 11, 12
                        If SPrintOrPreview = True AndAlso 12 = DirectCast(DrPrint(IntPrintPages).Item("ImgType"), Integer) Then Continue For
                        ' Images here are always drawn with the print flag True, zero margins and
                        ' dot check False, whatever SPrintOrPreview is.
                        PS_PRINTIMAGE(grpwrk, DrPrint(IntPrintPages), DstPrintSiki, SglPrintLeft + DblPrintLeft, SglPrintTop + dblPrintTop, True, Nothing, 0, 0, False, True, True)

                    Case Else '文字列、網線処理

                        Select Case CInt(DrPrint(IntPrintPages).Item("ImgAlign"))
                            Case IMAGEALIGN_TYPE.IMAGE_CENTER, IMAGEALIGN_TYPE.IMAGE_CENTER_MIDDLE, IMAGEALIGN_TYPE.IMAGE_MIDDLE '画像
                                PS_PRINTIMAGE(grpwrk, DrPrint(IntPrintPages), DstPrintSiki, SglPrintLeft + DblPrintLeft, SglPrintTop + dblPrintTop, True, Nothing, 0, 0, False, True, True)
                            Case Else 'バーコード、その他
                                ' An empty ImgBarType goes straight to the string routine.
                                ' Otherwise a non-zero bar type draws a barcode, and the string
                                ' routine receives SLinesCount for line layout.
                                If Nothing <> DrPrint(IntPrintPages).Item("ImgBarType").ToString Then
                                    If DirectCast(DrPrint(IntPrintPages).Item("ImgBarType"), Byte) <> 0 Then
                                        BarcodeApi.PS_PRINTBARCODE(grpwrk, DrPrint(IntPrintPages), DstPrintSiki, SglPrintLeft + DblPrintLeft, SglPrintTop + dblPrintTop, dblPrintWidth, dblPrintHeight, SPrinterDPIX, SPrinterDPIY, Nothing, False, 0, 0, True, True)
                                    Else
                                        PS_PRINTSTRING(grpwrk, DrPrint(IntPrintPages), DstPrintSiki, SglPrintLeft + DblPrintLeft, SglPrintTop + dblPrintTop, dblPrintWidth, dblPrintHeight, SLinesCount, Nothing, False, 0, 0, True, True, DtiPrintDataNo, DtiPrintLineNo)
                                    End If
                                Else
                                    PS_PRINTSTRING(grpwrk, DrPrint(IntPrintPages), DstPrintSiki, SglPrintLeft + DblPrintLeft, SglPrintTop + dblPrintTop, dblPrintWidth, dblPrintHeight, SLinesCount, Nothing, False, 0, 0, True, True, DtiPrintDataNo, DtiPrintLineNo)
                                End If
                        End Select
                End Select

                'プリンタハードオブジェクトへの設定キャッシュをクリアしてから、次のプリントデータを設定
                grpwrk.ResetTransform()

            Next

            ' PF_PRINTLISTNEXT moves the top and the section/row state forward. True draws another
            ' section on the same page, and anything else ends the page.
            If PF_PRINTLISTNEXT(SglPrintTop, SSectionHeight, SSectionCurrent, SArrayID, SGroupListCheck, SIndexEnd, SSetIndex, SSectionSave, SRowsGroup, SglPrintPagesHeight, SglPrintPShardY, SIndexStart, SRowIndexGroup, STableGroup, SNewPageGroup, SLinesCount, SListEndCheck) = True Then
                Continue Do
            End If

            Exit Do

        Loop

        ' A count of 1 becomes 0 and is set back to 1, so this method never leaves SPrintPages at
        ' 0.
        SPrintPages -= 1
        If SPrintPages = 0 Then SPrintPages = 1

    End Sub

#End Region

#Region "マウスアクション"

    ''' <summary>
    ''' The OK button click and the grid double-click both call FunctionRet with "PrintGo".
    ''' </summary>
    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        FunctionRet("PrintGo")
    End Sub

    Private Sub GridFormList_CellDoubleClick(ByVal Sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
        FunctionRet("PrintGo")
    End Sub

    ''' <summary>
    ''' Ignored until SLoadOut is set. CurrentCell can be Nothing, and the resulting exception is
    ''' swallowed.
    ''' </summary>
    Private Sub GridFormList_CurrentCellChanged(ByVal Sender As System.Object, ByVal e As System.EventArgs)
        If Not SLoadOut Then Exit Sub

        Dim rowno As Integer
        Dim ex2 As Exception
        Try
            rowno = CType(Sender, DataGridView).CurrentCell.RowIndex
            Me.Grid_CurrentChanged(rowno)
            '** ESC対策
        Catch ex2
        End Try
    End Sub

    ''' <summary>
    ''' Enter moves focus to the page count box, and marking it handled stops the grid's own Enter
    ''' handling.
    ''' </summary>
    Private Sub GridFormList_KeyDown(ByVal Sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles GridFormList.KeyDown
        Select Case e.KeyCode
            Case Keys.Enter
                e.Handled = True
                Me.TextPages.Focus()
        End Select
    End Sub

    ''' <summary>
    ''' Enter on OK calls Preparetion(True), not the FunctionRet path used by a click.
    ''' </summary>
    Private Sub ButtonOK_KeyDown(ByVal Sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ButtonOK.KeyDown
        Select Case e.KeyCode
            Case Keys.Enter
                e.Handled = True
                Call Preparetion(True)
        End Select
    End Sub

    ''' <summary>
    ''' Marks an edit so Validated rebuilds the preview only after a real change.
    ''' </summary>
    Private Sub TextPages_TextChanged(ByVal Sender As System.Object, ByVal e As System.EventArgs)
        SPagChange = True
    End Sub

    ''' <summary>
    ''' Runs only with a numeric form number and an edited page count. Empty means 1 copy and SPages
    ''' = row count. Otherwise "3" with 25 rows gives SPrintPages 3 and SPages 75. The page-set box
    ''' is unchecked before Preparetion(False).
    ''' </summary>
    Private Sub TextPages_Validated(ByVal Sender As System.Object, ByVal e As System.EventArgs)
        If "" = Me.TextFormNo.Text Then Exit Sub
        If Not IsNumeric(Me.TextFormNo.Text) Then Exit Sub
        ' A copy count that is neither empty nor a whole number leaves the preview as it is.
        If "" <> Me.TextPages.Text AndAlso Not Integer.TryParse(Me.TextPages.Text, Nothing) Then Exit Sub
        If Not SPagChange Then Exit Sub

        SPagChange = False
        If "" = Me.TextPages.Text Then
            SPrintPages = 1
            SPages = PD_DATATABLE_PRINT.Rows.Count
        Else
            SPrintPages = Integer.Parse(Me.TextPages.Text)
            SPages = PD_DATATABLE_PRINT.Rows.Count * SPrintPages
        End If
        CheckPageSet.Checked = False
        Call Preparetion(False)
    End Sub

    ''' <summary>
    ''' Selects the first grid row whose formatted FormNo equals the typed text. If none matches,
    ''' focus returns to the box.
    ''' </summary>
    Private Sub TextFormNo_Validated(ByVal Sender As System.Object, ByVal e As System.EventArgs)
        For I = 0 To GridFormList.Rows.Count - 1
            If Me.TextFormNo.Text = GridFormList.Rows(I).Cells("FormNo").FormattedValue.ToString Then
                GridFormList.CurrentCell = GridFormList.Rows(I).Cells("FormNo")
                Exit Sub
            End If
        Next
        Me.TextFormNo.Focus()
    End Sub

    ''' <summary>
    ''' A left click zooms in by 0.5. Other buttons zoom out by 0.5, or switch to AutoZoom when that
    ''' would not stay above 0. The point under the cursor is then kept in place: new scroll = (old
    ''' scroll + click) × new/old zoom − click, so scroll 100, click 200 and zoom 1→1.5 give 300 ×
    ''' 1.5 − 200 = 250.
    ''' </summary>
    Private Sub PrtPreview_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim tp As System.Type = GetType(PrintPreviewControl)
        'フィールド情報を取得
        Dim finfo As System.Reflection.FieldInfo = tp.GetField("position", System.Reflection.BindingFlags.NonPublic Or System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.ExactBinding)
        '現在のスクロールバーの値を取得
        ' Mono's PrintPreviewControl has neither the field position nor SetPositionNoInvalidate (finfo and _Minfo
        ' are Nothing): there the click only zooms and the scroll position stays.
        Dim pos As Point = If(finfo Is Nothing, Point.Empty, CType(finfo.GetValue(PrtPreview), Point))
        ' Zero or infinite zoom is treated as 1 so the zoom ratio below stays finite.
        Dim dblz1 As Double = PrtPreview.Zoom
        If dblz1 = 0 Then dblz1 = 1
        If Double.IsInfinity(dblz1) Then dblz1 = 1

        If e.Button = Windows.Forms.MouseButtons.Left Then
            'ズームイン（拡大表示）
            PrtPreview.Zoom += 0.5
        Else
            'ズームアウト（縮小表示）
            '「PrintPreviewControl.Zoom は 0 より大きくなければなりません。」の例外対策
            If PrtPreview.Zoom - 0.5 > 0 Then
                PrtPreview.Zoom -= 0.5
            Else
                PrtPreview.AutoZoom = True

            End If
        End If

        Dim dblz2 As Double = PrtPreview.Zoom
        If Double.IsInfinity(dblz2) Then dblz2 = 1

        ' _Minfo is invoked first with the origin and then with the scaled position. Without it
        ' the click only changes the zoom.
        If _Minfo Is Nothing Then Exit Sub
        'UpdatePreviewを実行して再描画＆倍率・スクロールバーを更新する
        _Minfo.Invoke(PrtPreview, New Object() {New Point(0, 0)})

        '変更後の倍率をもとにスクロールバーの状態を再現する
        _Minfo.Invoke(PrtPreview, New Object() {New Point(CInt((pos.X + e.X) * (dblz2 / dblz1) - e.X), CInt((pos.Y + e.Y) * (dblz2 / dblz1) - e.Y))})
    End Sub

#End Region

End Class
