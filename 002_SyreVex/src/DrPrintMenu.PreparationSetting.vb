' Prepares a print job for the selected form. Preparetion opens both connections and creates a
' fresh PrintDocument. It copies margins, imposition and orientation from the first SPrinterTable
' row and, in "All" mode, updates the page counter. It then calls LoadPrinterSetting to apply the
' stored driver data and derive paper size and resolution, and loads the layout rows into
' SLayoutTable. Finally it either renders a dot-matrix work bitmap or attaches a PrintPage handler
' chosen by menu code and the print/preview flag, then prints or previews. SNameCheck prepends a
' processed marker to a name column of the rows from SIndexStart to SIndexEnd and writes them
' back.
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports VB = Microsoft.VisualBasic

Partial Public Class DrPrintMenu
    Inherits System.Windows.Forms.Form

    'データ印刷用変数
    '**********************************************************************************
    '**********************************************************************************

    '印刷準備
    '**********************************************************************************
    Private Sub Preparetion(ByVal BolSyori As Boolean)
        ' Used as the Select Case label near the end, so True sends the document to the printer
        ' and any other value goes to preview.
        Const BolTrue As Boolean = True
        Dim i As Integer

        'Connectionの状態をチェックする(DATA)
        '------------------------------------------------------------------------------
        If PD_connection_DATA.State = ConnectionState.Closed Then PD_connection_DATA.Open()
        If PD_connection_WORK.State = ConnectionState.Closed Then PD_connection_WORK.Open()

        '印刷データの生成
        '------------------------------------------------------------------------------
        SPrintDoc = New Printing.PrintDocument With {.DocumentName = SFormName & " [" & PD_APPTITLE & "]"}
        ' These per-document counters are reset here, together with the new SPrintDoc, before any
        ' PrintPage handler is attached to it.
        SHeaderCheck = False
        SPageNumber = 0
        SLinesCount = 0

        '印刷用フォームの設定を反映
        '------------------------------------------------------------------------------
        Dim drPrinter As DataRow
        ' Only the first row of SPrinterTable is read, both here and in LoadPrinterSetting.
        drPrinter = SPrinterTable.Rows(0)

        '印刷設定をドキュメントに反映
        '------------------------------------------------------------------------------
        SPaperMarginLeft = drPrinter("MarginLeft")
        SPaperMarginTop = drPrinter("MarginTop")
        SImpositionV = drPrinter("ImpositionVartical")
        SImpositionH = drPrinter("ImpositionHorizontal")
        ' A multi-label sheet is assumed only when either count exceeds 1. A zero count is then
        ' raised to 1, so the product V*H used as a divisor below is never zero; for example, V=3
        ' and H=0 becomes a 3x1 sheet. Otherwise the layout is one label per sheet, with no label
        ' size or spacing.
        If 1 < SImpositionV OrElse 1 < SImpositionH Then
            If SImpositionV = 0 Then SImpositionV = 1
            If SImpositionH = 0 Then SImpositionH = 1
            SImpositionC = drPrinter("ImpositionCourse")
            SLabelHieght = drPrinter("LabelSizeHeight")
            SLabelWidth = drPrinter("LabelSizeWidth")
            SSpaceV = drPrinter("SpacingVartical")
            SSpaceH = drPrinter("SpacingHorizontal")
        Else
            SImpositionV = 1
            SImpositionH = 1
            SImpositionC = 0
            SLabelHieght = 0
            SLabelWidth = 0
            SSpaceV = 0
            SSpaceH = 0
        End If
        ' The name is set before LoadPrinterSetting, so the PaperSizes and PaperSources it scans
        ' come from this printer.
        SPrintDoc.PrinterSettings.PrinterName = drPrinter("PrinterName").ToString()
        ' The flag is stored as text: only "1" means landscape, and anything else, including
        ' DBNull (which gives ""), means portrait. LoadPrinterSetting later overwrites SLandscape
        ' from the document's page settings.
        If drPrinter("Landscape").ToString = "1" Then
            SLandscape = True
        Else
            SLandscape = False
        End If
        i = 1
        ' Kushizashi of the row selected in GridFormList decides which page-count formula and
        ' start-index formula are used below.
        SKushizashi = Fix(PD_DATATABLE_PRINTMENU.Rows(GridFormList.CurrentCell.RowIndex)("Kushizashi"))
        If CS_Syori = "All" Then

            ' Errors while computing the counter, such as non-numeric TextPages text or a missing
            ' menu item, are ignored so that preparation continues.
            Try
                With FncMenu
                    If SKushizashi = False Then
                        If CheckPageSet.Checked = True Then
                            ' Sheets are the total pages divided by labels per sheet, rounded up.
                            ' For example, with TextPages "2", 25 data rows and a 3x2 sheet:
                            ' 2*25/6 = 8.33, which becomes 9.
                            i = Math.Ceiling(CS_TOTALPAGE / (SImpositionV * SImpositionH))
                        Else
                            i = Math.Ceiling(TextPages.Text * PD_DATATABLE_PRINT.Rows.Count / (SImpositionV * SImpositionH))
                        End If
                        .Items("textPage").Text = SPageCount.ToString() & "/" & i.ToString
                    Else
                        ' In this mode, SKumisu and the imposition counts come from the selected
                        ' menu row and replace the printer-table values read above.
                        SKumisu = Fix(PD_DATATABLE_PRINTMENU.Rows(GridFormList.CurrentCell.RowIndex)("Kumisu"))
                        SImpositionV = Fix(PD_DATATABLE_PRINTMENU.Rows(GridFormList.CurrentCell.RowIndex)("ImpositionVartical"))
                        SImpositionH = Fix(PD_DATATABLE_PRINTMENU.Rows(GridFormList.CurrentCell.RowIndex)("ImpositionHorizontal"))
                        ' Each full block of SKumisu*V*H data rows yields SKumisu pages, and a
                        ' partial block adds at most SKumisu more. With SKumisu=2, V=2, H=1 and 11
                        ' rows: 2*Floor(11/4)=4, leaving 11-8=3 rows; 2<3, so the total is 6. With
                        ' 9 rows, 1 row is left, giving 5.
                        i = SKumisu * Math.Floor(PD_DATATABLE_PRINT.Rows.Count / (SKumisu * SImpositionV * SImpositionH))
                        If SKumisu < (PD_DATATABLE_PRINT.Rows.Count - i * SImpositionV * SImpositionH) Then
                            i += SKumisu
                        Else
                            i += (PD_DATATABLE_PRINT.Rows.Count - i * SImpositionV * SImpositionH)
                        End If
                    End If
                    .Items("textPage").Text = SPageCount.ToString() & "/" & i.ToString
                    ' PageDown stays enabled while the current page is below the total, and PageUp
                    ' is disabled only on page 1.
                    If SPageCount < i Then
                        .Items("PageDown").Enabled = True
                    Else
                        .Items("PageDown").Enabled = False
                    End If

                    If SPageCount = 1 Then
                        .Items("PageUp").Enabled = False
                    Else
                        .Items("PageUp").Enabled = True
                    End If

                End With
            Catch ex As Exception
            End Try
        End If

        'レイアウト取得
        '------------------------------------------------------------------------------
        LoadPrinterSetting(SFormNo, SSettingNo)
        Try
            SLayoutTable = New DataTable

            ' List layouts come from PLImg and others from PPImg, suffixed with the form number
            ' padded to five digits (form 42 gives PPImg00042). Rows are sorted by ImgZOrder
            ' descending, then section, top and left.
            If SListCheck = True Then
                PD_SQLWORK = "Select " & P_PPIMG_FIELD & " From PLImg" & SFormNo.ToString("00000") & " Order By ImgZOrder Desc,ImgSect,ImgTop,ImgLeft"
            Else
                PD_SQLWORK = "Select " & P_PPIMG_FIELD & " From PPImg" & SFormNo.ToString("00000") & " Order By ImgZOrder Desc,ImgSect,ImgTop,ImgLeft"
            End If
            PDADAPTER_DATA = New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
            PDADAPTER_DATA.Fill(SLayoutTable)

            'ダミー印刷項目(制御コード)を追加(’DupSet‘は制御情報をも含んでいる）
            '------------------------------------------------------------------------------
            Dim strDupKoumoku As String = Nothing
            With SLayoutTable
                ' Each index is captured just before its Add, so it equals the new column's
                ' position; with 20 columns, DummySet is 20 and DummyCount is 21.
                PD_IMAGEDATA_DUMMYSET = .Columns.Count
                .Columns.Add("DummySet", Type.GetType("System.Int32"))
                PD_IMAGEDATA_DUMMYCOUNT = .Columns.Count
                .Columns.Add("DummyCount", Type.GetType("System.Int32"))
                For i = 0 To SLayoutTable.Rows.Count - 1
                    strDupKoumoku = .Rows(i).Item("ImgSiki").ToString
                    ' A VB string compared with = Nothing is also true for "", so blank or DBNull
                    ' ImgSiki values get zero counts here.
                    If strDupKoumoku = Nothing Then
                        .Rows(i).Item("DummySet") = 0
                        .Rows(i).Item("DummyCount") = 0
                        Continue For
                    End If
                    If strDupKoumoku.Contains("ダミー印刷") Then          'レガシーコード
                        ' PadRight(4) guarantees at least four characters, so Substring(1, 3)
                        ' cannot run past the end. The three characters after the first are
                        ' parsed, and non-numeric text throws into the ErrLayoutSet handler.
                        .Rows(i).Item("DummySet") = Integer.Parse(strDupKoumoku.PadRight(4).Substring(1, 3))
                        .Rows(i).Item("DummyCount") = 0
                    Else
                        .Rows(i).Item("DummySet") = 0
                        .Rows(i).Item("DummyCount") = 0
                    End If
                Next
            End With

            'DMSeikyuからDMDataを取得
            '------------------------------------------------------------------------------
            If SNnsPrint = False Then

                '出力宛名データにレイアウトの諸定数をセット(DMDataテーブル)
                '------------------------------------------------------------------------------
                PD_SQLWORK = "Select * From DMData Where D_No Is Null"
                ' Fill gives PD_DATATABLE_NINUSHI the DMData columns plus only those rows whose
                ' D_No is null.
                PD_DATATABLE_NINUSHI = New DataTable
                PDADAPTER_DATA = New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
                PDADAPTER_DATA.Fill(PD_DATATABLE_NINUSHI)

            End If

            'インデクスのセット
            '------------------------------------------------------------------------------
            If SArrayID Is Nothing Then
                ' With no SArrayID, the start comes from SIndexStart. In Kushizashi mode the index
                ' is rearranged only when SKumisu does not exceed SIndexStart.
                If SKushizashi = False Then
                    SSetIndex = SIndexStart
                Else
                    '串刺しの場合はアレンジする
                    '---------------------------------------------------------------------
                    If SKumisu > SIndexStart Then
                        SSetIndex = SIndexStart
                    Else
                        ' Whole SKumisu groups jump by a full sheet block. With SKumisu=2, V=2,
                        ' H=1 and SIndexStart=5: 4*(5\2) + 5 Mod 2 = 9.
                        SSetIndex = SKumisu * SImpositionV * SImpositionH * (SIndexStart \ SKumisu) + SIndexStart Mod SKumisu
                    End If
                End If
                SPageNumber = SIndexStart
            Else
                ' SArrayID(0) is one-based. When SArrayID is set outside Kushizashi mode,
                ' SSetIndex and SPageNumber are left unchanged here.
                If SKushizashi = True Then
                    '指定ページから印刷の場合(プレビュー画面での端数選択対応)
                    '-----------------------------------------------------------------
                    If SKumisu > SArrayID(0) Then
                        ' A start below SKumisu maps directly to a zero-based index; 1 gives 0.
                        SSetIndex = SArrayID(0) - 1
                        '基本レイアウトの端数の場合は整数に補正
                    ElseIf SArrayID(0) <> 0 AndAlso SArrayID(0) Mod SKumisu = 0 Then
                        ' An exact multiple ends a group, so it points to the group's last slot.
                        ' With SKumisu=2, V=2, H=1 and SArrayID(0)=4: 4*(2-1)+2-1 = 5.
                        SSetIndex = SKumisu * SImpositionV * SImpositionH * (SArrayID(0) \ SKumisu - 1) + SKumisu - 1
                    Else
                        ' Same block arithmetic, made zero-based: SArrayID(0)=5 with the same
                        ' values gives 4*2 + 1 - 1 = 8.
                        SSetIndex = SKumisu * SImpositionV * SImpositionH * (SArrayID(0) \ SKumisu) + (SArrayID(0) Mod SKumisu) - 1
                    End If
                    SPageNumber = SArrayID(0) - 1
                End If
            End If

            'ドットマトリックス用ワークビットマップの生成
            '------------------------------------------------------------------------------
            If SDotCheck = True Then
                Try
                    Dim TBMP As Bitmap = Nothing
                    Dim TGRP As Graphics = Nothing
                    ' The bitmap uses the SDotWidth/SDotHeight derived in LoadPrinterSetting and
                    ' the printer's resolution, and is filled white before SPrintPage draws into
                    ' it.
                    TBMP = New Bitmap(SDotWidth, SDotHeight)
                    TBMP.SetResolution(SPrinterDPIX, SPrinterDPIY)
                    TGRP = Graphics.FromImage(TBMP)
                    TGRP.FillRectangle(Brushes.White, 0, 0, TGRP.VisibleClipBounds.Width, TGRP.VisibleClipBounds.Height)
                    SPrintPage(TGRP)
                    ' PD_BMPDOT keeps a clone, so it stays usable after the work bitmap and its
                    ' Graphics are disposed.
                    PD_BMPDOT = CType(TBMP.Clone(), Bitmap)
                    TGRP.Dispose()
                    TGRP = Nothing
                    TBMP.Dispose()
                    TBMP = Nothing
                Catch ex As Exception
                    MsgBox("S_PRINTPAGE:TGRP.FillRectangle" & Err.Description)
                End Try
                ' The dot-matrix path ends here, with no PrintPage handler attached and no print
                ' or preview started.
                Exit Sub
            End If

            '印刷イベントハンドラにサブルーチンをセットする
            '------------------------------------------------------------------------------
            Select Case PD_SYORI.sMenuRet
                ' Because SPrintDoc is created anew on each call, handlers do not pile up across
                ' preparations. For menu codes not listed here, no handler is attached.
                Case "MS0101"
                    If BolSyori = True Then
                        AddHandler SPrintDoc.PrintPage, AddressOf SSinglePrintPrint
                    Else
                        AddHandler SPrintDoc.PrintPage, AddressOf SSinglePrintPreview
                    End If
                Case "MS0201", "MS0301", "MS0401"
                    If SListCheck = True Then
                        If BolSyori = True Then
                            AddHandler SPrintDoc.PrintPage, AddressOf SListPrintPrint
                        Else
                            AddHandler SPrintDoc.PrintPage, AddressOf SListPrintPreview
                        End If
                    Else
                        If BolSyori = True Then
                            If CS_Syori = "All" Then
                                AddHandler SPrintDoc.PrintPage, AddressOf SAllPrintPrint
                            Else
                                AddHandler SPrintDoc.PrintPage, AddressOf SSinglePrintPrint
                            End If
                        Else
                            AddHandler SPrintDoc.PrintPage, AddressOf SSinglePrintPreview
                        End If
                    End If
            End Select
        Catch ex As Exception
            ' A layout error is reported, but execution still continues to the print/preview
            ' stage.
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "DrPrintMenu", "Form", "MsgBox" & PF_XMLSTRING_INDEX("ErrLayoutSet"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
        End Try

        'ドキュメントを印刷
        '------------------------------------------------------------------------------
        Try
            Dim pnlHg As Integer
            Dim pnlWd As Integer
            Dim BaseMax As Single
            ' Scroll bar sizes are subtracted from the panel's client size when fitting the file
            ' preview below.
            pnlWd = System.Windows.Forms.SystemInformation.VerticalScrollBarWidth
            pnlHg = System.Windows.Forms.SystemInformation.HorizontalScrollBarHeight
            BaseMax = 0

            Select Case BolSyori
                Case BolTrue
                    SPrintDoc.Print()   'プリントスタート
                Case Else
                    ' Preview only. Value 1 of sPreviewMenu does nothing in this block, 2 renders
                    ' into a bitmap, and other values hand the document to PrtPreview.
                    SCount += 1

                    '表示メニュー 0.非表示    1.モニター  2.ファイル 3.すべて
                    '-----------------------------------------------------------------------------
                    With PD_SYSTEM_SETTING
                        Select Case .sPreviewMenu

                            Case 1   '1.モニター
                            Case 2   '2.ファイル
                                ' Pixel size is the paper size in millimetres divided by
                                ' PD_PIXELSMM_X, for both width and height.
                                SBitmap = New Bitmap(CInt(SPaperSizeWidth / PD_PIXELSMM_X), CInt(SPaperSizeHeight / PD_PIXELSMM_X))
                                ' Set before drawing and read again afterwards; NotImageFile is
                                ' shown only if it is False after drawing and SPrintOrPreview is
                                ' False.
                                SFileCheck = True
                                Dim GraphF As Graphics = Graphics.FromImage(SBitmap)
                                If SListCheck = True Then
                                    SListPage(GraphF)
                                Else
                                    SPrintPage(GraphF)
                                End If
                                ' The dimension with less spare room decides the scale. For a
                                ' 500x900 panel, a 400x300 preview extent and 17-pixel scroll
                                ' bars, width spare 100 < height spare 600, so BaseMax =
                                ' (500-17)/400 ≈ 1.21.
                                If (PanelPicture.ClientSize.Width - (SPreviewRight - SPreviewLeft)) < _
                                    (PanelPicture.ClientSize.Height - (SPreviewBottom - SPreviewTop)) Then
                                    BaseMax = (PanelPicture.ClientSize.Width - pnlWd) / (SPreviewRight - SPreviewLeft)
                                Else
                                    BaseMax = (PanelPicture.ClientSize.Height - pnlHg) / (SPreviewBottom - SPreviewTop)
                                End If
                                PicturePrint.Image = FixedAspectRatioResizing(SBitmap.Width * BaseMax, _
                                                                              SBitmap.Height * BaseMax)
                                If SPrintOrPreview = False Then
                                    If SFileCheck = False Then PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "MsgBox" & PF_XMLSTRING_INDEX("NotImageFile"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                                End If
                            Case Else   '3.すべて
                                PrtPreview.Document = SPrintDoc
                                ' InvalidatePreview makes PrtPreview render the document again,
                                ' which raises the PrintPage handler attached above.
                                PrtPreview.InvalidatePreview()
                        End Select
                    End With
            End Select
        Catch ex As Win32Exception
            ' No message is shown for native code 63; any other Win32 failure shows ErrPrinting.
            If ex.NativeErrorCode = 63 Then
                '操作はキャンセルされた・・Open以降
            Else
                PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "DrPrintMenu", "Form", "MsgBox" & PF_XMLSTRING_INDEX("ErrPrinting"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            End If
        Catch ex As Exception
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "DrPrintMenu", "Form", "MsgBox" & PF_XMLSTRING_INDEX("ErrLayoutSet"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
        End Try
    End Sub
    '**********************************************************************************

    '印刷用フォームの設定を反映
    '**********************************************************************************
    Private Sub LoadPrinterSetting(ByVal intFormNo As Integer, ByVal intSettingNo As Integer)

        Dim bytHdevmode() As Byte
        Dim hDevmode As IntPtr
        Dim pgSetX As Single
        Dim pgSetY As Single
        Dim prnDoc As Printing.PrintDocument
        ' SNumberling is reset on every load, even when SPrinterTable has no rows.
        SNumberling = 0

        ' The method works directly on SPrintDoc, so Preparetion must create the new document
        ' before calling it.
        prnDoc = SPrintDoc
        hDevmode = IntPtr.Zero
        pgSetX = 0
        pgSetY = 0

        ' With no printer rows, neither the document nor the paper, margin or resolution fields
        ' are touched.
        If SPrinterTable.Rows.Count > 0 Then
            Try
                ' The stored DriverData bytes are copied into unmanaged memory because SetHdevmode
                ' takes a handle, not a byte array.
                bytHdevmode = CType(SPrinterTable.Rows(0)("DriverData"), Byte())
                hDevmode = Marshal.AllocHGlobal(bytHdevmode.Length)
                Marshal.Copy(bytHdevmode, 0, hDevmode, bytHdevmode.Length)
                prnDoc.PrinterSettings.SetHdevmode(hDevmode)
                With prnDoc.DefaultPageSettings
                    pgSetX = .HardMarginX + .PrintableArea.X + .PrintableArea.Width
                    pgSetY = .HardMarginY + .PrintableArea.Y + .PrintableArea.Height
                End With
            Catch ex As Exception
                ' The question is asked once per PFormNo, and repeat failures on the same form
                ' fall straight through to the name matching. Yes calls RetPrinter and leaves
                ' before resolution and paper size are set. Where SetHdevmode is not implemented
                ' (Mono) no DEVMODE is ever applied, so the named settings are used unasked.
                If SMessagePropety = SPrinterTable.Rows(0)("PFormNo") OrElse TypeOf ex Is NotImplementedException Then
                Else
                    ' The form number is recorded before asking, so the next failure on the same
                    ' form skips the question.
                    SMessagePropety = SPrinterTable.Rows(0)("PFormNo")
                    If MsgBoxResult.Yes = PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "MsgBox" & PF_XMLSTRING_INDEX("PropetySize"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing) Then
                        RetPrinter()
                        Exit Sub
                    End If
                End If

                Dim strPrinterInfo As String

                Dim pp As Printing.PaperSize
                ' Paper size and source are matched by their stored names and set on the
                ' document's own page settings. A paper name the printer does not list gets the
                ' stored size in millimetres (PaperWidht/PaperHeight); no source match keeps the
                ' driver default.
                strPrinterInfo = SPrinterTable.Rows(0)("papername").ToString
                ' Stored millimetres are converted to hundredths of an inch by dividing by 0.254;
                ' 210 mm gives 826.77, which rounds to 827.
                prnDoc.DefaultPageSettings.PaperSize = New Printing.PaperSize(strPrinterInfo, CInt(SPrinterTable.Rows(0)("PaperWidht") / 0.254F), CInt(SPrinterTable.Rows(0)("PaperHeight") / 0.254F))
                For Each pp In prnDoc.PrinterSettings.PaperSizes
                    If pp.PaperName = strPrinterInfo Then
                        prnDoc.DefaultPageSettings.PaperSize = pp
                        Exit For
                    End If
                Next

                strPrinterInfo = SPrinterTable.Rows(0)("sourcename").ToString
                Dim pps As Printing.PaperSource
                For Each pps In prnDoc.PrinterSettings.PaperSources
                    If pps.SourceName = strPrinterInfo Then
                        prnDoc.DefaultPageSettings.PaperSource = pps
                        Exit For
                    End If
                Next
                ' The same "1" rule as in Preparetion applies when the driver data could not be
                ' used.
                prnDoc.DefaultPageSettings.Landscape = (SPrinterTable.Rows(0)("Landscape").ToString = "1")
                With prnDoc.DefaultPageSettings
                    pgSetX = .HardMarginX + .PrintableArea.X + .PrintableArea.Width
                    pgSetY = .HardMarginY + .PrintableArea.Y + .PrintableArea.Height
                End With
            End Try

            With prnDoc.DefaultPageSettings
                SLandscape = .Landscape
                SPrinterDPIX = .PrinterResolution.X
                ' A Y resolution of 0 is treated as square, reusing the X value.
                If .PrinterResolution.Y = 0 Then
                    SPrinterDPIY = SPrinterDPIX

                Else
                    SPrinterDPIY = .PrinterResolution.Y
                End If
                ' Hundredths of an inch times 0.254 gives millimetres; for example, 827 becomes
                ' 210.06 mm.
                SHardMarginX = .HardMarginX * 0.254F
                SHardMarginY = .HardMarginY * 0.254F
                ' In landscape, width and height are swapped, so SPaperSizeWidth is the horizontal
                ' size of the page as printed.
                If SLandscape = True Then
                    SPaperSizeWidth = .PaperSize.Height * 0.254F
                    SPaperSizeHeight = .PaperSize.Width * 0.254F
                Else
                    SPaperSizeWidth = .PaperSize.Width * 0.254F
                    SPaperSizeHeight = .PaperSize.Height * 0.254F
                End If
            End With
            If SDotCheck = True Then
                ' Millimetres go to pixels through PD_PIXELSMM_X/Y, then are scaled by the printer
                ' DPI over PD_SIZE_DPIX/Y; Fix drops the fraction.
                SDotWidth = CInt(Fix(SPaperSizeWidth / PD_PIXELSMM_X * SPrinterDPIX / PD_SIZE_DPIX))
                SDotHeight = CInt(Fix(SPaperSizeHeight / PD_PIXELSMM_Y * SPrinterDPIY / PD_SIZE_DPIY))
            End If
        End If

    End Sub
    '**********************************************************************************

    '印刷時に宛名に差出人の帳票名をセット(単票のみ)
    '**********************************************************************************
    Private Sub SNameCheck()
        Dim SFApos As String
        Dim SFName As String

        ' A blank layout-name setting means nothing is marked.
        If PD_SYSTEM_SETTING.sPrintLayoutName = Nothing Then Exit Sub
        SFApos = PD_SYSTEM_SETTING.sPrintLayoutName
        ' The prefix text is read from the message XML entry selected by "Processed".
        SFName = PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "Text" & PF_XMLSTRING_INDEX("Processed"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing).InnerText
        Try
            Select Case PD_SYORI.sMenuRet
                Case "MS0201"         '宛  名
                    ' Rows SIndexStart through SIndexEnd inclusive get the prefix prepended to the
                    ' column named by sPrintLayoutName.
                    For I = SIndexStart To SIndexEnd
                        PD_DATATABLE_DATA.Rows(I)(SFApos) = SFName & PD_DATATABLE_DATA.Rows(I)(SFApos).ToString
                    Next
                    PD_DATATABLE_DATA.Rows(0).EndEdit()
                    ' The command builder supplies the UPDATE command that PD_adapter_WORK needs
                    ' to write the changed rows back; it is disposed afterwards.
                    Dim CB As New OleDb.OleDbCommandBuilder(PD_adapter_WORK)
                    PD_adapter_WORK.Update(PD_DATATABLE_DATA)
                    CB.Dispose()


                Case "MS0101"         '予  約
                    ' A missing or empty reserve table leaves nothing to mark.
                    If PD_DATATABLE_RESERVE Is Nothing Then Exit Sub
                    If PD_DATATABLE_RESERVE.Rows.Count = 0 Then Exit Sub
                    For I = SIndexStart To SIndexEnd
                        PD_DATATABLE_RESERVE.Rows(I)(SFApos) = SFName & PD_DATATABLE_RESERVE.Rows(I)(SFApos).ToString
                    Next
                    PD_DATATABLE_RESERVE.Rows(0).EndEdit()
                    ' As above, the builder supplies the update commands for PDADAPTER_RESERVE.
                    ' Any error in either branch is silently ignored by the empty Catch.
                    Dim CB As New OleDb.OleDbCommandBuilder(PDADAPTER_RESERVE)
                    PDADAPTER_RESERVE.Update(PD_DATATABLE_RESERVE)
                    CB.Dispose()

            End Select

        Catch ex As Exception

        End Try
    End Sub
    '**********************************************************************************

End Class
