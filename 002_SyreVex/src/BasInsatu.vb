' Measures printed text, registers custom paper forms with a printer through the Windows spooler,
' checks stored printer settings, maps print-data column positions and logs print jobs.
' MeasureStringPrecisely draws the text onto an off-screen bitmap and hands it to
' MeasureForegroundArea, which finds the smallest box around the inked pixels. PS_RAKUSOPAPER
' reads paper definitions from the message XML and passes each one to PF_PAPERADD, which opens the
' printer, skips names that already exist and calls AddForm. PS_PRINTFIELDID fills PD_FNO and the
' D_No/W_No/L_No ordinals from the print and lines tables, so it must run after those tables are
' loaded.
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices

Partial Module BasInsatu
    '印字処理関連モジュール
    Private Const CPtToMm As Single = 0.3528F
    ''' <summary>
    ''' Both point-conversion factors are declared for the module but are not read by any of the
    ''' procedures shown here.
    ''' </summary>
    Private Const CPtToPx As Single = 1.3333F

    ''' <summary>
    ''' 印字エリアを取得します
    ''' </summary>
    ''' <param name="g">印字するグラフィックス</param>
    ''' <param name="text">印字する文字列</param>
    ''' <param name="font">印字するフォント</param>
    ''' <param name="proposedSize">印字予定領域のサイズ</param>
    ''' <returns>印字エリア</returns>
    Public Function MeasureStringPrecisely(g As Graphics, _
        text As String, font As Font, proposedSize As System.Drawing.Size) As Rectangle
        '画像にDrawingする
        Dim bmp As New Bitmap( _
                CInt((proposedSize.Width / (25.4F / g.DpiX)) * PD_PIXELSMM_X), _
                CInt((proposedSize.Height / (25.4F / g.DpiY) * PD_PIXELSMM_Y)), _
                g)
        ' The copy takes the caller's rendering hint, contrast and pixel offset mode, so the
        ' glyphs drawn here match what g itself would draw.
        Dim g2 As Graphics = Graphics.FromImage(bmp)
        g2.TextRenderingHint = g.TextRenderingHint
        g2.TextContrast = g.TextContrast
        g2.PixelOffsetMode = g.PixelOffsetMode

        '描画に使われる背景色を取得
        Dim backColor As Color = bmp.GetPixel(0, 0)

        '文字列を描画
        Dim sf As New StringFormat()
        ' The empty StringFormat draws with default layout, so the text is placed from the
        ' bitmap's top-left corner.
        g2.DrawString(text, font, Brushes.Black, 0, 0, sf)

        ' The drawing surface is released before the pixels are scanned, so the scan reads the
        ' finished image.
        g2.Dispose()

        '描画されている範囲を計測
        Dim r As Rectangle
        ' The colour passed in was read from pixel (0,0) before any drawing, so anything different
        ' from it counts as ink.
        r = MeasureForegroundArea(bmp, backColor)
        '後始末
        bmp.Dispose()
        ' The rectangle is in bitmap pixels of the scaled image. Its origin is the ink's offset
        ' from the draw point, and it is Rectangle.Empty when nothing visible was drawn.
        Return r
    End Function
    ''' <summary>
    ''' Scans in four passes: leftmost inked column, rightmost column, then top and bottom rows
    ''' limited to the columns between them. Each pass stops at its first hit, so only the bounds
    ''' are found and the pixels are not counted.
    ''' </summary>
    Private Function MeasureForegroundArea(bmp As Bitmap, backColor As Color) As Rectangle
        '描画に使われている色を調べ、範囲を絞り込む
        Dim bcArgb As Integer = backColor.ToArgb()
        Dim bmpWidth As Integer = bmp.Width
        Dim bmpHeight As Integer = bmp.Height

        Dim x As Integer, y As Integer
        '左端を検索
        Dim minX As Integer = -1
        ' Columns run left to right and rows top to bottom, so minX is the first column that holds
        ' any pixel differing from the background.
        For x = 0 To bmpWidth - 1
            For y = 0 To bmpHeight - 1
                If bmp.GetPixel(x, y).ToArgb() <> bcArgb Then
                    '黒を発見
                    minX = x
                    Exit For
                End If
            Next y
            If 0 <= minX Then
                Exit For
            End If
        Next x

        ' If no column differs, the image is blank and the remaining passes are skipped.
        If minX < 0 Then
            Return Rectangle.Empty
        End If

        '右端を検索
        Dim maxX As Integer = -1
        For x = bmpWidth - 1 To minX + 1 Step -1
            For y = 0 To bmpHeight - 1
                If bmp.GetPixel(x, y).ToArgb() <> bcArgb Then
                    '黒を発見
                    maxX = x
                    Exit For
                End If
            Next y
            If 0 <= maxX Then
                Exit For
            End If
        Next x
        If maxX < 0 Then
            maxX = minX
        End If

        '上端を検索
        Dim minY As Integer = -1
        For y = 0 To bmpHeight - 1
            ' Only columns minX..maxX are tested, because no ink exists outside them.
            For x = minX To maxX
                If bmp.GetPixel(x, y).ToArgb() <> bcArgb Then
                    '黒を発見
                    minY = y
                    Exit For
                End If
            Next x
            If 0 <= minY Then
                Exit For
            End If
        Next y
        If minY < 0 Then
            Return Rectangle.Empty
        End If

        '下端を検索
        Dim maxY As Integer = -1
        ' The same fallback applies to rows: if ink sits in only one row, maxY stays -1 and is set
        ' to minY.
        For y = bmpHeight - 1 To minY + 1 Step -1
            For x = minX To maxX
                If bmp.GetPixel(x, y).ToArgb() <> bcArgb Then
                    '黒を発見
                    maxY = y
                    Exit For
                End If
            Next x
            If 0 <= maxY Then
                Exit For
            End If
        Next y
        If maxY < 0 Then
            maxY = minY
        End If

        ' Width and height are the differences between the edge coordinates. For example, ink in
        ' columns 3 to 10 and rows 2 to 9 gives (3, 2, 7, 7).
        Return New Rectangle(minX, minY, maxX - minX, maxY - minY)
    End Function
    Public Function PF_YouonChange(SgSet As String) As String
        '小さい文字を大きくする
        Dim iP As Integer, Sgre As String
        Sgre = ""
        For iP = 0 To SgSet.Length - 1
            ' Each character is looked up in the small-kana list. A hit copies the character at
            ' the same position in the large-kana list, which is laid out in the same order, so
            ' "きゃ" becomes "きや". Any other character is copied unchanged.
            Select Case "ぁぃぅぇぉっゃゅょァィゥェォッャュョ".IndexOf(SgSet.Substring(iP, 1))
                Case -1 : Sgre &= SgSet.Substring(iP, 1)
                Case Else : Sgre &= "あいうえおつやゆよアイウエオツヤユヨ".Substring("ぁぃぅぇぉっゃゅょァィゥェォッャュョ".IndexOf(SgSet.Substring(iP, 1)), 1)
            End Select
        Next
        Return Sgre
    End Function
    ''' <summary>
    ''' プリンターに新しい用紙を登録します
    ''' </summary>
    ''' <param name="strPrinter">プリンター</param>
    ''' <param name="strPaper">用紙名</param>
    ''' <param name="intWidth">用紙幅</param>
    ''' <param name="intHeight">用紙高さ</param>
    ''' <returns>登録結果</returns>
    Function PF_PAPERADD(strPrinter As String, strPaper As String, intWidth As Integer, intHeight As Integer) As Long
        ' Returns -3 when no default printer name is available, -2 when the printer cannot be
        ' opened, -1 when the paper name already exists, -4 when AddForm throws, and otherwise
        ' AddForm's own result.
        Dim objPrintDoc As New PrintDocument
        Dim objPaperSize As PaperSize = Nothing

        Dim lngResult As Integer = 0
        Dim strPrnName As String = strPrinter
        Dim ilevel As Integer = 1
        Dim hprinter As IntPtr = IntPtr.Zero
        Dim formInfo As New FORM_INFO_1
        Dim pForm As IntPtr = IntPtr.Zero
        Dim bolExists As Boolean = False
        '登録チェック'''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Dim PrinterName As String

        '指定されたプリンターを選択
        PrinterName = objPrintDoc.PrinterSettings.PrinterName.ToString
        If PrinterName = Nothing Then
            objPrintDoc.Dispose()
            Return -3
        End If

        'プリンターをオープン
        If OpenPrinter(strPrnName, hprinter, IntPtr.Zero) = False Then
            objPrintDoc.Dispose()
            Return -2
        End If
        '用紙サイズの設定を変更する
        objPrintDoc.PrinterSettings.PrinterName = strPrnName
        'すでに登録されているか確認する
        For Each objPaperSize In objPrintDoc.PrinterSettings.PaperSizes
            ' The comparison is exact and case-sensitive, and it checks against the paper list of
            ' strPrinter, because the printer name was assigned just above.
            If objPaperSize.PaperName = strPaper Then
                bolExists = True
                Exit For
            End If
        Next objPaperSize
        If bolExists Then
            objPrintDoc.Dispose()
            ClosePrinter(hprinter)
            Return -1
        End If
        '登録''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        '設定値のセット
        formInfo.Flags = 0
        formInfo.pName = strPaper
        ' FORM_INFO_1 sizes are in thousandths of a millimetre, so the caller must pass its width
        ' and height in those units.
        formInfo.Size.cx = intWidth
        formInfo.Size.cy = intHeight
        ' The imageable area covers the whole sheet, with no margins.
        formInfo.ImageableArea.left = 0
        formInfo.ImageableArea.top = 0
        formInfo.ImageableArea.right = intWidth
        formInfo.ImageableArea.bottom = intHeight

        ' The structure is copied into unmanaged memory because AddForm takes a raw pointer. The
        ' Finally block frees the memory and closes the printer handle on both the success and the
        ' exception path.
        pForm = Marshal.AllocHGlobal(Marshal.SizeOf(GetType(FORM_INFO_1)))
        Marshal.StructureToPtr(formInfo, pForm, False)

        Try
            objPrintDoc.Dispose()
            Return AddForm(hprinter, ilevel, pForm)
        Catch ex As Exception
            objPrintDoc.Dispose()
            Return -4
        Finally
            Marshal.DestroyStructure(pForm, GetType(FORM_INFO_1))
            Marshal.FreeHGlobal(pForm)
            ClosePrinter(hprinter)
        End Try

    End Function
    ''' <summary>
    ''' 帳票用紙の登録をします
    ''' </summary>
    ''' <remarks>現在のプリンターに登録されている用紙名かどうか判断する</remarks>
    Public Sub PS_RAKUSOPAPER()
        Dim objPrintDoc As New PrintDocument
        ' Forms are registered on the machine's default printer, whose name is read from a fresh
        ' PrintDocument.
        Dim strPrinter As String = objPrintDoc.PrinterSettings.PrinterName
        Dim intPjJ As Integer
        Dim xnPap As System.Xml.XmlNodeList
        objPrintDoc.Dispose()
        Dim xmlPr As System.Xml.XmlElement
        Dim strPaperName As String
        Dim intPaperWidth As Integer
        Dim intPaperHeight As Integer
        Dim lngPAPResult As Long
        xnPap = basXML.PF_GETXMLNODELIST(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", "AddPaperSize", "Item", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)

        '用紙毎に登録する
        For intPjJ = 0 To xnPap.Count - 1
            intPaperWidth = 0
            intPaperHeight = 0
            ' Each Item node supplies the form name in its Index attribute and its size in Width
            ' and Height child elements. A non-numeric size makes CInt throw.
            xmlPr = xnPap(intPjJ)
            strPaperName = xmlPr.GetAttribute("Index")

            For i As Integer = 0 To xnPap(intPjJ).ChildNodes.Count - 1
                Select Case xnPap(intPjJ).ChildNodes(i).Name
                    Case "Width" : intPaperWidth = CInt(xnPap(intPjJ).ChildNodes(i).InnerText)
                    Case "Height" : intPaperHeight = CInt(xnPap(intPjJ).ChildNodes(i).InnerText)
                End Select
            Next i

            ' An item with no name or with a zero width or height is skipped without being
            ' registered.
            If strPaperName = "" Or intPaperWidth = 0 Or intPaperHeight = 0 Then

            Else
                lngPAPResult = PF_PAPERADD(strPrinter, strPaperName, intPaperWidth, intPaperHeight)
                ' The result code from PF_PAPERADD is only written to the console, and a failure
                ' does not stop the remaining items.
                Console.WriteLine(lngPAPResult.ToString)
            End If
        Next intPjJ

    End Sub
    ''' <summary>
    ''' 印刷設定が可能か判断する
    ''' </summary>
    ''' <param name="bPropety">プリンター設定</param>
    ''' <param name="sPrnNam">プリンター名</param>
    ''' <returns>設定可能ならTrue</returns>
    Public Function PF_PROPETYSIZE(bPropety As Byte(), sPrnNam As String) As Boolean
        ' With no stored settings, there is nothing to apply and the function reports False.
        If bPropety Is Nothing = True Then
            PF_PROPETYSIZE = False
            Exit Function
        End If
        Dim psize As Integer = 0
        Dim hPrinter As IntPtr = IntPtr.Zero
        Dim pDoc As New PrintDocument
        pDoc.PrinterSettings.PrinterName = sPrnNam
        '選択したプリンターを開く
        Try
            If OpenPrinter(sPrnNam, hPrinter, IntPtr.Zero) = False Then
                '開けなかった場合はエラー I:172
                Return False
            End If
        Catch ex As DllNotFoundException
            ' No winspool on this host (Mono): the printer cannot be opened, so callers take their
            ' non-DEVMODE branch (paper and tray by name).
            Return False
        End Try

        ' Passing a null output buffer with mode 0 makes DocumentProperties return the number of
        ' bytes the driver's DEVMODE requires, not fill a structure.
        Dim dm_out As IntPtr = IntPtr.Zero
        'dm_outの必要バイト数を取得
        psize = DocumentProperties(FMMain.Handle, hPrinter, sPrnNam, dm_out, IntPtr.Zero, 0)
        'プリンタを閉じる
        ClosePrinter(hPrinter)

        'PMDataの大きさが一致しているか
        If bPropety.Length > psize Then
            ' Stored bytes longer than the driver's DEVMODE are rejected, while equal or shorter
            ' data is accepted. For example, 1000 stored bytes pass against a required size of
            ' 1200.
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' 印字データの列番号を取得する
    ''' </summary>
    Public Sub PS_PRINTFIELDID()
        Dim intCnt As Integer = PD_DATATABLE_MASKALL.Rows.Count
        ' PD_FNO gets indexes 0 to intCnt, one more than the rows in the full mask table. A field
        ' number above that range throws, which is caught below.
        ReDim PD_FNO(intCnt)
        Dim sNo As String
        Dim stNm As String = ""
        Try
            For Each dcPrint As DataColumn In PD_DATATABLE_PRINT.Columns
                stNm = dcPrint.ColumnName
                Select Case stNm
                    Case "D_No" : PD_DATAFIELD_DNO = dcPrint.Ordinal
                    Case "W_No" : PD_DATAFIELD_WNO = dcPrint.Ordinal
                    Case Else
                        ' Only four-character names such as "F012" are mapped, and "F012" stores
                        ' its ordinal at PD_FNO(12). Names with a non-numeric tail are ignored.
                        If stNm.Length = 4 AndAlso stNm.Substring(0, 1) = "F" Then
                            sNo = stNm.Substring(1)
                            If IsNumeric(sNo) Then PD_FNO(Integer.Parse(sNo)) = dcPrint.Ordinal
                        End If
                End Select
            Next
        Catch ex As Exception
            ' An exception stops the mapping at the current column. The message shows the column
            ' name, and later columns are left unmapped.
            MsgBox("PS_PRINTFIELDID(Parent:ID_CNT=" & intCnt & ":stNm=" & stNm & ")/" & Err.Description, MsgBoxStyle.OkOnly)
        End Try

        ' Line columns are mapped only when a lines table exists and the double mask has rows.
        If PD_DATATABLE_LINES IsNot Nothing Then
            If PD_DATATABLE_MASKDBL.Rows.Count > 0 Then
                Try
                    For Each dcLines As DataColumn In PD_DATATABLE_LINES.Columns
                        stNm = dcLines.ColumnName
                        Select Case stNm
                            Case "L_No" : PD_DATAFIELD_LNO = dcLines.Ordinal
                            Case Else
                                If stNm.Length = 4 AndAlso stNm.Substring(0, 1) = "F" Then
                                    sNo = stNm.Substring(1)
                                    ' Line columns write into the same PD_FNO array, so a field
                                    ' number present in both tables ends with the lines-table
                                    ' ordinal.
                                    If IsNumeric(sNo) Then PD_FNO(Integer.Parse(sNo)) = dcLines.Ordinal
                                End If
                        End Select
                    Next
                Catch ex As Exception
                    MsgBox("PS_PRINTFIELDID(Child:ID_CNT=" & intCnt & ":stNm=" & stNm & ")/" & Err.Description, MsgBoxStyle.OkOnly)
                End Try
            End If
        End If
    End Sub
    ''' <summary>
    ''' 背景色以外のドット数を表示する
    ''' </summary>
    ''' <param name="bmp">対象の画像</param>
    ''' <param name="backColor">背景色</param>
    Public Sub PS_DOTCOUNT(bmp As Bitmap, backColor As Color)
        ' Every pixel is checked, so the cost grows with the bitmap's area.
        Dim bcArgb As Integer = backColor.ToArgb()
        Dim bmpWidth As Integer = bmp.Width
        Dim bmpHeight As Integer = bmp.Height
        Dim x As Integer, y As Integer
        Dim intDot As Integer = 0
        For x = 0 To bmpWidth - 1
            For y = 0 To bmpHeight - 1
                If bmp.GetPixel(x, y).ToArgb() <> bcArgb Then
                    intDot += 1
                End If
            Next y
        Next x
        ' The "#,000" format pads to at least three digits and groups thousands, so 5 shows as
        ' "005" and 12345 shows as "12,345".
        MsgBox("ドット数は " & intDot.ToString("#,000") & " です。", MsgBoxStyle.OkOnly)
    End Sub
    ''' <summary>
    ''' レイアウトが登録されているか判断する
    ''' </summary>
    ''' <param name="sKubun">区分</param>
    ''' <returns>登録されていればTrue</returns>
    Public Function PF_LAYOUTLISTCHECK(sKubun As String) As Boolean
        Try
            Dim sTable As String = "PPTable"
            ' "List" checks PLTable, and any other value checks PPTable.
            If sKubun = "List" Then sTable = "PLTable"
            Dim sSQLst As String = "Select Count([ID]) As ct From " & sTable
            ' The shared connection is opened only if it is closed, and it is left open
            ' afterwards.
            If PD_connection_DATA.State = ConnectionState.Closed Then PD_connection_DATA.Open()
            Dim intCnt As Integer = CInt(basOledb.PF_EXECUTESCALAR(sSQLst, 0, True))
            If intCnt > 0 Then
                Return True
            End If
            Return False
        Catch ex As Exception
            ' A failed query is treated the same as an empty table.
            Return False
        End Try
    End Function
#Region " DocumentPropertyの設定項目 "
    '--------------------------------------------------------------
    ' printer API構造体
    '--------------------------------------------------------------
    Private Structure FORM_INFO_1                   ' 用紙構造体
        ' --
        Public Flags As Integer                    '   用紙指定
        ''' <summary>
        ''' This marshals pName as a pointer to a string in the platform character set. With the
        ''' Unicode AddFormW used here, that is UTF-16.
        ''' </summary>
        <MarshalAs(UnmanagedType.LPTStr)> _
        Public pName As String            ' 用紙名称
        ''' <summary>
        ''' SIZEL and RECTL are used as Win32 size and rectangle structures, with cx/cy and
        ''' left/top/right/bottom fields.
        ''' </summary>
        Public Size As SIZEL              ' 用紙サイズ（マイクロン単位）
        Public ImageableArea As RECTL     ' 印刷可能範囲（マイクロン単位）
        ' -- 指定なし
        Public pKeyword As Integer          ' 未サポート (IntPtr.Zero)
        ''' <summary>
        ''' The trailing fields stay at zero, so the form is registered without a keyword, resource
        ''' or display name.
        ''' </summary>
        Public StringType As Integer        ' 未サポート (STRTYPE_ENCODED == 0)
        Public pMuiDll As Integer           ' 未サポート (IntPtr.Zero)
        Public dwResourceID As Integer      ' 未サポート (0)
        Public pDisplayName As Integer      ' 未サポート (IntPtr.Zero)
        Public wLangID As Short             ' 未サポート (0)
    End Structure

#End Region
#Region " printer API宣言 "
    '--------------------------------------------------------------
    ' printer API宣言
    '--------------------------------------------------------------
    '------------------------------------------------------
    Private Declare Unicode Function OpenPrinter Lib "winspool.drv" Alias _
        "OpenPrinterW" (ByVal pPrinterName As String, _
        ByRef phPrinter As IntPtr, ByVal pDefault As IntPtr) As Boolean
    '------------------------------------------------------
    Private Declare Unicode Function ClosePrinter Lib "winspool.Drv" ( _
        ByVal hPrinter As IntPtr) As Boolean

    '------------------------------------------------------
    Private Declare Unicode Function DocumentProperties Lib "winspool.Drv" _
        Alias "DocumentPropertiesW" _
        (ByVal hWnd As IntPtr, _
        ByVal hPrinter As IntPtr, _
        <MarshalAs(UnmanagedType.LPTStr)> ByVal pDeviceName As String, _
        ByVal pDevModeOutput As IntPtr, _
        ByVal pDevModeInput As IntPtr, _
        ByVal fMode As Integer) As Int32
    '------------------------------------------------------
    Private Declare Unicode Function AddForm Lib "winspool.Drv" Alias _
        "AddFormW" (ByVal hPrinter As IntPtr, _
        ByVal Level As Int32, ByVal pForm As IntPtr) As Int32
#End Region

    ''' <summary>
    ''' PrntJobテーブルにレコードを登録する
    ''' </summary>
    ''' <param name="sPrinterName">プリンタ名</param>
    ''' <param name="sDocName">書類名</param>
    ''' <param name="sStartTime">開始時刻</param>
    Public Sub PS_PRINTJOBUP(sPrinterName As String, sDocName As String, sStartTime As Date)
        ' When the setting is off, neither the insert nor the process launch takes place.
        If PD_SYSTEM_SETTING.sPrnJob = False Then
            '会社マスタのprintJobが"0"なら処理を終了
            Exit Sub
        End If
        Dim sSQLst As String
        ' The two ? markers are positional parameters filled in the order they are added below.
        ' The start time goes straight into a #...# date literal, using the date's string form.
        sSQLst = "INSERT INTO PrintJob ( PrinterName, " _
                    & "JobName, " _
                    & "StartTime " _
                & ")  " _
                & "Values(?," _
                & "?,#" & sStartTime & "#" _
                & ")"

        If PDCONNECTION_PJOB.State = ConnectionState.Closed Then
            PDCONNECTION_PJOB.Open()
        End If
        PDCOMMAND_PJOB.CommandText = sSQLst
        ' Parameters are cleared first because the command object is shared and may still hold
        ' values from an earlier use.
        PDCOMMAND_PJOB.Parameters.Clear()
        Dim prmPrinter As IDbDataParameter = PDCOMMAND_PJOB.CreateParameter()
        prmPrinter.Value = If(sPrinterName, "")
        PDCOMMAND_PJOB.Parameters.Add(prmPrinter)
        Dim prmDoc As IDbDataParameter = PDCOMMAND_PJOB.CreateParameter()
        prmDoc.Value = If(sDocName, "")
        PDCOMMAND_PJOB.Parameters.Add(prmDoc)
        PDCOMMAND_PJOB.ExecuteNonQuery()
        ' The parameters are cleared again so that later users of the shared command start with an
        ' empty collection, and the connection is closed after each insert.
        PDCOMMAND_PJOB.Parameters.Clear()
        PDCONNECTION_PJOB.Close()
        'Torbenor-JBの起動
        Dim psp As Process() = Process.GetProcessesByName("Torbenor-JB")
        If psp.Length = 0 Then
            ' The folder quoted, its closing \ doubled: Mono splits the arguments as a shell does, where a closing \ is an unfinished escape (Windows reads the same folder).
            Dim psi As New ProcessStartInfo(My.Application.Info.DirectoryPath & "\Torbenor-JB.exe", """" & PD_SYSTEM_SETTING.sWorkFolder & "\""")
            ' The helper is launched from the application's own folder, receives the work folder
            ' as its argument, and runs without a visible window.
            psi.WindowStyle = ProcessWindowStyle.Hidden         'ウィンドウを表示しない
            Process.Start(psi)
        End If
    End Sub
End Module
